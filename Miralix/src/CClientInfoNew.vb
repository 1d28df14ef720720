''' <summary>
''' The members of a stream as memberList.php gives them: table "usrinfo" with usrid, usrname,
''' usrimgpath and usrtype ("O" for the owner).
''' </summary>
Public Class CClientInfoNew

    Public Class Member
        Public ID As String
        Public Name As String
        Public ImgPath As String
        Public Type As String
    End Class

    Public Members As New List(Of Member)

    ''' <summary>
    ''' A null DataSet returns at once and leaves Members as it was, while the DataTable overload
    ''' below clears the list first.
    ''' </summary>
    Public Sub SetInfo(ByVal dsUserInfo As DataSet)
        If dsUserInfo Is Nothing Then Exit Sub
        SetInfo(dsUserInfo.Tables("usrinfo"))
    End Sub

    Public Sub SetInfo(ByVal usrTable As DataTable)
        ' Members is cleared before the null check, so a null table empties the list. Rows with an
        ' empty or missing usrid are dropped.
        Members.Clear()
        If usrTable Is Nothing Then Exit Sub
        For Each row As DataRow In usrTable.Rows
            Dim m As New Member
            m.ID = ColumnText(row, "usrid")
            m.Name = ColumnText(row, "usrname")
            m.ImgPath = ColumnText(row, "usrimgpath")
            m.Type = ColumnText(row, "usrtype")
            If Not String.IsNullOrEmpty(m.ID) Then Members.Add(m)
        Next
    End Sub

    ''' <summary>
    ''' A missing column and a DBNull value both give "". A table without a usrid column therefore
    ''' yields no members.
    ''' </summary>
    Private Shared Function ColumnText(ByVal row As DataRow, ByVal sColumn As String) As String
        If Not row.Table.Columns.Contains(sColumn) OrElse IsDBNull(row(sColumn)) Then Return ""
        Return row(sColumn).ToString
    End Function
End Class
