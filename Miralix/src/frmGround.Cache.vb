Partial Public Class frmGround
    ''' <summary>
    ''' Closes the book on the board: the canvas and the page previews are cleared and every page
    ''' is removed. With bKeepBook the board keeps its book (id, name, file and stream settings)
    ''' and only loses its pages; otherwise a new book of one empty page, without a file, takes its
    ''' place.
    ''' </summary>
    Public Sub CloseAllPage(Optional ByVal bKeepBook As Boolean = False)
        AllClearObject()
        ThumbnailImgList.Clear()
        If BoardSave Is Nothing Then BoardSave = New CRedo(Me)
        BoardSave.DeleteAllPage()
        If Not bKeepBook Then
            ' A new book starts with one empty page.
            BoardSave = New CRedo(Me)
            PushBoardSave()
            m_szOPenFileName = String.Empty
        End If
        m_bModified = False
    End Sub

    ''' <summary>
    ''' Renews the current page's cached screen shot (DEFAULT_PATH\Cache), which the previews and
    ''' exports draw from, after the page was edited.
    ''' </summary>
    Public Sub SaveCache()
        Dim ws As CWorkSheet = BoardSave.GetCurrentWorkSheet()
        If ws Is Nothing Then Exit Sub
        ws.DeleteCache()
        Dim bmp As Bitmap = BoardSave.MakeScreenShot(BoardSave.OffSet, picMain.Width, picMain.Height, m_GrMain)
        If bmp IsNot Nothing Then bmp.Dispose()
    End Sub
End Class
