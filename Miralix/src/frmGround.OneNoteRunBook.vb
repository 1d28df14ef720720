Partial Public Class frmGround

    ''' <summary>
    ''' Whether the open book's pages are queued for OneNote: with OneNote signed in, either every collection is a
    ''' source or the book is one of the chosen sources.
    ''' </summary>
    Public Sub SetOneNoteRunBook()
        Dim sAll As String = SqliteHelper.SelectOneNoteCollectionAll()
        m_IsOneNoteSyncBook = bOnenoteLogin AndAlso BoardSave IsNot Nothing AndAlso
            (Not (sAll = "" Or sAll = "NONE") OrElse SqliteHelper.SelectOneNoteSrcCollection(BoardSave.bookId))
    End Sub

End Class
