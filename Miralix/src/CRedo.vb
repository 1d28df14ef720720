' CRedo keeps a book's pages as an ordered list of CWorkSheet objects, with OffSet as the index of
' the current page, and handles page navigation, insertion, deletion and reordering. Each add,
' insert or delete moves OffSet to a page the change touched, or to -1 when no page is left. It
' also builds page thumbnails that are cached as PNG files named from bookId and the sheet id, and
' only saved when a page has at least three figures. It finds the latest update date across the
' pages and writes the page rows through SqliteHelper.
Imports BizCom

<Serializable()> _
Public Class CRedo
    Implements IDisposable

    ''' <summary>
    ''' Set only when the constructor receives a form that is not Nothing.
    ''' </summary>
    Private m_frmGr As frmGround
    ''' <summary>
    ''' Holds CWorkSheet objects in page order, and OffSet indexes into it. Add and both Insert
    ''' overloads set each new sheet's Parent to this object.
    ''' </summary>
    Public WorkSheets As ArrayList = New ArrayList
    Public bookName As String

    Public revision As String

    Public bookId As Long
    Public bookCoverIdx As Integer

    Public coverVersion As Integer

    ''' <summary>
    ''' Index of the current page. It is -1 from construction until Add or Insert runs, and again
    ''' after the last page is deleted.
    ''' </summary>
    Public OffSet As Integer
    Public m_dZoomRate As Double
    Public m_WorkAreaOrg As Size
    Public m_WorkAreaCur As Size
    Public m_WorkAreaSave As Size

    Public m_nPageOrient As Single

    Public delImageFile As List(Of String()) = New List(Of String())

    ''' <summary>
    ''' The join and stream fields from here to sStreamIP are copied as one group by
    ''' CopyStreamValueTo.
    ''' </summary>
    Public sJoinID As String
    Public sJoinPwd As String
    Public nJoinType As Integer
    Public sJoinName As String
    Public sJoinFilePath As String
    Public sJoinCode As String
    Public sJoinCookie As String

    Public bIsPaper As Boolean
    Public sStreamName As String
    Public sStreamIP As String

    ''' <summary>
    ''' Every new book gets a random bookId and starts with no current page.
    ''' </summary>
    Public Sub New(Optional ByVal _frmGr As frmGround = Nothing)
        If _frmGr IsNot Nothing Then
            m_frmGr = _frmGr
        End If

        Call InitMemberValue()
    End Sub

    ''' <summary>
    ''' Disposes each sheet but leaves the entries in WorkSheets, then sets OffSet to 0 and the zoom
    ''' back to 1.0.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each worksheet As CWorkSheet In WorkSheets
            worksheet.Dispose()
        Next
        OffSet = 0
        m_dZoomRate = 1.0
    End Sub

    ''' <summary>
    ''' OffSet -1 means no current page, so Insert(worksheet) puts the first sheet at index 0.
    ''' </summary>
    Private Sub InitMemberValue()
        OffSet = -1
        Me.bookCoverIdx = 0
        Me.coverVersion = 2
        Me.bookId = RandomID()
        Me.revision = "0"
        Me.bookName = String.Empty
        Me.m_dZoomRate = 1.0
    End Sub

    ''' <summary>
    ''' Copies only the join and stream settings; pages, ids and view state stay as they are on the
    ''' target.
    ''' </summary>
    Public Sub CopyStreamValueTo(ByRef targetBoard As CRedo)
        targetBoard.sJoinID = sJoinID
        targetBoard.sJoinPwd = sJoinPwd
        targetBoard.nJoinType = nJoinType
        targetBoard.sJoinName = sJoinName
        targetBoard.sJoinFilePath = sJoinFilePath
        targetBoard.sJoinCode = sJoinCode
        targetBoard.sJoinCookie = sJoinCookie

        targetBoard.bIsPaper = bIsPaper
        targetBoard.sStreamName = sStreamName
        targetBoard.sStreamIP = sStreamIP
    End Sub

#Region "CopySheet paste"
    Public Sub ResetPasteCnt()
        For Each redo As CWorkSheet In WorkSheets
            redo.PasteCnt = 0
        Next
    End Sub
    ''' <summary>
    ''' Works on the current page. With OffSet at -1, ArrayList.Item throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub AddPasteCnt()
        AddPasteCnt(OffSet)
    End Sub
    Public Sub AddPasteCnt(ByVal idx As Integer)
        Dim obj As CWorkSheet = WorkSheets.Item(idx)
        obj.PasteCnt += 1
    End Sub
    Public Function GetPasteCnt() As Integer
        Return GetPasteCnt(OffSet)
    End Function
    Public Function GetPasteCnt(ByVal idx As Integer) As Integer
        Dim obj As CWorkSheet = WorkSheets.Item(idx)
        Return obj.PasteCnt
    End Function
#End Region

    ''' <summary>
    ''' Same pattern as the paste counters above, but for the PasteInkCnt counter on each sheet.
    ''' </summary>
    Public Sub ResetPasteInkCnt()
        For Each redo As CWorkSheet In WorkSheets
            redo.PasteInkCnt = 0
        Next
    End Sub
    Public Sub AddPasteInkCnt()
        AddPasteInkCnt(OffSet)
    End Sub
    Public Sub AddPasteInkCnt(ByVal idx As Integer)
        Dim obj As CWorkSheet = WorkSheets.Item(idx)
        obj.PasteInkCnt += 1
    End Sub
    Public Function GetPasteInkCnt() As Integer
        Return GetPasteInkCnt(OffSet)
    End Function
    Public Function GetPasteInkCnt(ByVal idx As Integer) As Integer
        Dim obj As CWorkSheet = WorkSheets.Item(idx)
        Return obj.PasteInkCnt
    End Function

    ''' <summary>
    ''' False on the first page and also when there is no current page (-1).
    ''' </summary>
    Public Function IsPrev() As Boolean
        If OffSet <= 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' With 3 pages, OffSet 2 gives 2 &gt;= 2, so the result is False. An empty book gives -1 &gt;=
    ''' -1, also False.
    ''' </summary>
    Public Function IsNext() As Boolean
        If OffSet >= (Cnt() - 1) Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' An index outside 0 to Cnt()-1 is ignored and the current page stays as it was.
    ''' </summary>
    Public Sub SetOffSet(ByVal f As Integer)
        If f < 0 Or f >= Cnt() Then Exit Sub
        Me.OffSet = f
    End Sub

    ''' <summary>
    ''' Moves relative to the current page and does not clamp. From OffSet 1, a move of -2 gives -1,
    ''' which is rejected, so OffSet stays 1.
    ''' </summary>
    Public Sub MoveOffSet(ByVal f As Integer)
        Dim total As Integer = Me.OffSet + f
        If total >= Cnt() Or total < 0 Then Exit Sub
        Me.OffSet = total
    End Sub

    Public Function Cnt() As Integer
        Return Me.WorkSheets.Count
    End Function

    ''' <summary>
    ''' Inserts right after the current page and makes the new sheet current. With OffSet -1 it goes
    ''' to index 0 and OffSet becomes 0.
    ''' </summary>
    Public Sub Insert(ByVal worksheet As CWorkSheet)
        WorkSheets.Insert(OffSet + 1, worksheet)
        worksheet.Parent = Me
        OffSet = OffSet + 1
    End Sub

    Public Sub Add(ByVal worksheet As CWorkSheet)
        WorkSheets.Add(worksheet)
        worksheet.Parent = Me
        OffSet = Cnt() - 1
    End Sub

    ''' <summary>
    ''' Makes idx current before deleting it, so afterwards the page that followed becomes current,
    ''' or the new last page if idx was the last one.
    ''' </summary>
    Public Sub Delete(ByVal idx As Integer)
        If idx < 0 Or idx >= Cnt() Then Exit Sub

        OffSet = idx
        Delete()
    End Sub

    ''' <summary>
    ''' The sheet is disposed before it is removed. OffSet is then clamped: with 3 pages, deleting
    ''' index 2 leaves 2 pages and OffSet 1, and deleting the only page leaves OffSet -1.
    ''' </summary>
    Public Sub Delete()
        Dim worksheet As CWorkSheet = GetCurrentWorkSheet()
        If worksheet IsNot Nothing Then
            worksheet.Dispose()
            WorkSheets.RemoveAt(OffSet)

            If OffSet > Cnt() - 1 Then OffSet = Cnt() - 1
        End If
    End Sub

    Public Sub DeleteCache()
        For Each worksheet As CWorkSheet In WorkSheets
            worksheet.DeleteCache()
        Next
    End Sub

    ''' <summary>
    ''' Deletes from the back so every index passed to Delete is still valid. Three pages go 2, 1,
    ''' 0, and OffSet ends at -1.
    ''' </summary>
    Public Sub DeleteAllPage()
        Dim nCount As Integer = Cnt()

        For nIdx As Integer = nCount - 1 To 0 Step -1
            Delete(nIdx)
        Next
    End Sub

    ''' <summary>
    ''' A negative index is ignored and an index at or past the end appends. In both other cases the
    ''' new sheet becomes current.
    ''' </summary>
    Public Sub Insert(ByVal targetIdx As Integer, ByVal worksheet As CWorkSheet)
        If targetIdx < 0 Then Exit Sub

        Dim nCount As Integer = Cnt()

        If targetIdx >= nCount Then
            WorkSheets.Add(worksheet)
            OffSet = Cnt() - 1
        Else
            WorkSheets.Insert(targetIdx, worksheet)
            OffSet = targetIdx
        End If

        worksheet.Parent = Me
    End Sub

    ''' <summary>
    ''' Moves the sheets at changeIndexes so they sit together starting at nStart, in ascending
    ''' order of their old positions. nStart counts positions in the list after the removals. The
    ''' caller's list is sorted and then reversed in place, so it comes back in descending order.
    ''' Example: pages A B C D E, indexes {3,1}, nStart 0. The copies are B and D, the list after
    ''' removal is A C E, and the result is B D A C E with A current.
    ''' </summary>
    Public Sub ChangeWorksheetIndex(ByVal nStart As Integer, ByVal changeIndexes As List(Of Integer))
        Dim changeSheets As New ArrayList

        changeIndexes.Sort()

        For Each changeIndex As Integer In changeIndexes
            Dim worksheet As New CWorkSheet

            CType(WorkSheets(changeIndex), CWorkSheet).CopyTo(worksheet)
            ' A moved page stays the same page: its rows, tags and sound keep its id.
            worksheet.workSheetId = CType(WorkSheets(changeIndex), CWorkSheet).workSheetId
            changeSheets.Add(worksheet)
        Next

        ' Removes from the highest index down so that earlier removals do not shift the indexes
        ' still to be removed.
        changeIndexes.Reverse()

        For Each changeIndex As Integer In changeIndexes
            WorkSheets.RemoveAt(changeIndex)
        Next

        For Each changeSheet As CWorkSheet In changeSheets
            WorkSheets.Insert(nStart, changeSheet)
            nStart = nStart + 1
        Next
        changeSheets.Clear()

        ' nStart is now one past the last moved sheet. If that is past the end, SetOffSet ignores
        ' it and the current page does not change.
        SetOffSet(nStart)
    End Sub

    ''' <summary>
    ''' The default value 9999 means the current page. Any exception is passed to the caller, and
    ''' the caller owns the returned bitmap.
    ''' </summary>
    Public Function MakeScreenShot(ByVal cWidth As Integer, _
                                          ByVal cHeight As Integer, _
                                          ByVal gr As Graphics, Optional ByVal sheetOff As Integer = 9999) As Bitmap
        Dim srcImg As Bitmap
        Dim worksheet As CWorkSheet

        If sheetOff = 9999 Then
            worksheet = WorkSheets(OffSet)
        Else
            worksheet = WorkSheets(sheetOff)
        End If

        ' There is one cache file per book and sheet id, so a moved page that keeps its id reuses
        ' its thumbnail.
        Dim sCacheFilePath As String = String.Format(CBizCom.DEFAULT_PATH & "\Cache\{0}_{1}.png", Me.bookId, worksheet.workSheetId)

        Dim bgImage As Image

        srcImg = Nothing
        Dim nFigCnt As Integer = worksheet.GetCurrentDrawings.GetFigureCount
        If IO.File.Exists(sCacheFilePath) Then
            ConsoleWriteLine("makesceenshot by cache {0}", sCacheFilePath)
            Dim cacheBmp As Bitmap

            ' Starts from a transparent canvas the size of the cached image and draws the
            ' background stretched over it.
            cacheBmp = Bitmap.FromFile(sCacheFilePath)
            srcImg = New Bitmap(cacheBmp.Width, cacheBmp.Height)
            Dim gp As Graphics = Graphics.FromImage(srcImg)
            gp.Clear(Color.Transparent)

            bgImage = worksheet.GetCurrentDrawings.GetBKImage

            If bgImage IsNot Nothing Then
                gp.DrawImage(bgImage, New RectangleF(0, 0, srcImg.Width, srcImg.Height))
                bgImage.Dispose()
            End If

            ' With fewer than three figures only the background is drawn and the cached figure
            ' layer is left out.
            If nFigCnt >= 3 Then
                gp.DrawImage(cacheBmp, New Point(0, 0))
            End If

            ' Bitmap.FromFile keeps the file open until the bitmap is disposed, so this must come
            ' before the delete below.
            cacheBmp.Dispose()

            ' A cache file for a page now under three figures is deleted. A failed delete is only
            ' logged.
            If nFigCnt < 3 Then
                Try
                    ConsoleWriteLine("Invalid figure delete file {0}", sCacheFilePath)
                    System.IO.File.Delete(sCacheFilePath)
                Catch ex As Exception
                    ConsoleWriteLine(ex.Message)
                End Try
            End If

            gp.Dispose()
        Else
            ConsoleWriteLine("Cache not found make screen shot {0}", sCacheFilePath)
            ' Without a cache, the page is rendered at the requested size onto a white base.
            Dim orgImg As Bitmap = worksheet.GetCurrentDrawings.MakeScreenShot(cWidth, cHeight, gr, False)

            srcImg = New Bitmap(orgImg.Width, orgImg.Height)
            Dim gp As Graphics = Graphics.FromImage(srcImg)
            gp.Clear(Color.White)

            bgImage = worksheet.GetCurrentDrawings.GetBKImage

            If bgImage IsNot Nothing Then
                gp.DrawImage(bgImage, New RectangleF(0, 0, srcImg.Width, srcImg.Height))
                bgImage.Dispose()
            End If

            If nFigCnt >= 3 Then
                gp.DrawImage(orgImg, New Point(0, 0))
            End If
            orgImg.Dispose()


            ' Only pages with at least three figures get a cache file, which matches the delete
            ' rule on the cached path.
            If nFigCnt >= 3 Then
                If Not IO.Directory.Exists(CBizCom.DEFAULT_PATH & "\Cache\") Then
                    IO.Directory.CreateDirectory(CBizCom.DEFAULT_PATH & "\Cache\")
                End If

                srcImg.Save(sCacheFilePath)
            End If
            gp.Dispose()
        End If

        Return srcImg

    End Function


    ''' <summary>
    ''' Same flow as the overload above, with two differences. Here the cached path clears to white
    ''' and a fresh render clears to transparent. Any exception is logged and the method returns
    ''' Nothing instead of throwing.
    ''' </summary>
    Public Function MakeScreenShot(ByVal idx As Integer, ByVal cWidth As Integer, _
                                          ByVal cHeight As Integer, _
                                          ByVal gr As Graphics) As Bitmap

        Dim worksheet As CWorkSheet = WorkSheets.Item(idx)

        Try
            Dim sCacheFilePath As String = String.Format(CBizCom.DEFAULT_PATH & "\Cache\{0}_{1}.png", Me.bookId, worksheet.workSheetId)

            Dim bgImage As Image

            Dim srcImg As Bitmap = Nothing
            Dim nFigCnt As Integer = worksheet.GetCurrentDrawings.GetFigureCount
            If IO.File.Exists(sCacheFilePath) Then
                ConsoleWriteLine("makesceenshot by cache {0}", sCacheFilePath)
                Dim cacheBmp As Bitmap

                cacheBmp = Bitmap.FromFile(sCacheFilePath)
                srcImg = New Bitmap(cacheBmp.Width, cacheBmp.Height)
                Dim gp As Graphics = Graphics.FromImage(srcImg)
                gp.Clear(Color.White)

                bgImage = worksheet.GetCurrentDrawings.GetBKImage

                If bgImage IsNot Nothing Then
                    ' The source rectangle in pixels maps the whole background image onto the
                    ' canvas, whatever the image's resolution.
                    gp.DrawImage(bgImage, New RectangleF(0, 0, srcImg.Width, srcImg.Height), New RectangleF(0, 0, bgImage.Width, bgImage.Height), GraphicsUnit.Pixel)
                    bgImage.Dispose()
                End If

                If nFigCnt >= 3 Then
                    gp.DrawImage(cacheBmp, New Point(0, 0))
                End If

                cacheBmp.Dispose()

                If nFigCnt < 3 Then
                    Try
                        ConsoleWriteLine("Invalid figure delete file {0}", sCacheFilePath)
                        System.IO.File.Delete(sCacheFilePath)
                    Catch ex As Exception
                        ConsoleWriteLine(ex.Message)
                    End Try
                End If

                gp.Dispose()
            Else
                Dim orgImg As Bitmap = worksheet.GetCurrentDrawings.MakeScreenShot(cWidth, cHeight, gr, False)

                srcImg = New Bitmap(orgImg.Width, orgImg.Height)
                Dim gp As Graphics = Graphics.FromImage(srcImg)
                gp.Clear(Color.Transparent)

                bgImage = worksheet.GetCurrentDrawings.GetBKImage

                If bgImage IsNot Nothing Then
                    gp.DrawImage(bgImage, New RectangleF(0, 0, srcImg.Width, srcImg.Height), New RectangleF(0, 0, bgImage.Width, bgImage.Height), GraphicsUnit.Pixel)
                    bgImage.Dispose()
                End If

                If nFigCnt >= 3 Then
                    gp.DrawImage(orgImg, New Point(0, 0))
                End If

                orgImg.Dispose()

                If nFigCnt >= 3 Then
                    If Not IO.Directory.Exists(CBizCom.DEFAULT_PATH & "\Cache\") Then
                        IO.Directory.CreateDirectory(CBizCom.DEFAULT_PATH & "\Cache\")
                    End If

                    srcImg.Save(sCacheFilePath)
                End If
                gp.Dispose()
            End If

            Return srcImg
        Catch exp As Exception
            ConsoleWriteLine("MakeScreenShot:" & exp.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' GetCurrentWorkSheet returns Nothing when there is no current page, so this call then raises
    ''' a NullReferenceException.
    ''' </summary>
    Public Function GetCurrentDrawings() As CDrawings
        Return GetCurrentWorkSheet.GetCurrentDrawings
    End Function

    ''' <summary>
    ''' Only the upper bound is checked. A negative index goes on to ArrayList.Item, which throws.
    ''' </summary>
    Public Function GetWorkSheet(ByVal nIndex As Integer) As CWorkSheet
        If nIndex >= Cnt() Then
            ConsoleWriteLineErr("Worksheet index error - over [targetIdx : {0} / Current Count : {1}]", nIndex, Cnt)
            Return Nothing
        End If

        Return WorkSheets.Item(nIndex)
    End Function

    ''' <summary>
    ''' Compares the id text exactly (ordinal, case-sensitive) and returns the first match, or
    ''' Nothing.
    ''' </summary>
    Public Function GetWorkSheet(ByVal sID As String) As CWorkSheet
        For Each worksheet As CWorkSheet In WorkSheets
            If worksheet.workSheetId.ToString.Equals(sID) = True Then
                Return worksheet
            End If
        Next

        Return Nothing
    End Function

    Public Function GetCurrentWorkSheet() As CWorkSheet
        If OffSet >= 0 And OffSet <= (WorkSheets.Count - 1) Then
            Return WorkSheets.Item(OffSet)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' An out-of-range index makes GetWorkSheet return Nothing, and reading its id then throws.
    ''' </summary>
    Public Function GetWorkSheetID(ByVal nIndex As Integer) As String
        Return GetWorkSheet(nIndex).workSheetId.ToString
    End Function

    ''' <summary>
    ''' Returns the position of the first sheet whose id text matches, or -1.
    ''' </summary>
    Public Function GetWorkSheetWithID(ByVal sID As String) As Integer
        For Each worksheet As CWorkSheet In WorkSheets
            If worksheet.workSheetId.ToString.Equals(sID) = True Then
                Return WorkSheets.IndexOf(worksheet)
            End If
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Goes through the pages in order, keeping the latest date. An empty book returns
    ''' String.Empty.
    ''' </summary>
    Public Function GetLastUpdateDate() As String
        Dim lastDate As String = String.Empty

        For Each worksheet As CWorkSheet In WorkSheets
            lastDate = GetLastUpdateDate(lastDate, worksheet.szLastUpdateDate)
        Next

        Return lastDate
    End Function

    ''' <summary>
    ''' Keeps the later of two date strings. When the first slash is past position 4, the four
    ''' characters before it and everything after are kept. A kept value of 10 characters or fewer
    ''' is read as MM/dd/yyyy and rewritten as "yyyy/MM/dd 00:00:00". An empty or Nothing
    ''' date on the first page throws, and later values must pass Date.Parse.
    ''' </summary>
    Private Function GetLastUpdateDate(ByVal baseDate As String, ByVal compareDate As String) As String
        Dim lastDate As String = String.Empty

        ' Example: a slash at index 6 keeps the text from index 2, which drops a two-character
        ' prefix.
        Dim nSlashPos As Integer = compareDate.IndexOf("/")

        If nSlashPos > 4 Then
            lastDate = compareDate.Substring(nSlashPos - 4)
        Else
            lastDate = compareDate
        End If

        If String.IsNullOrEmpty(baseDate) Then
            If lastDate.Length > 10 Then
                baseDate = lastDate
            Else
                baseDate = String.Format("{0}/{1}/{2} 00:00:00", lastDate.Substring(6, 4), lastDate.Substring(0, 2), lastDate.Substring(3, 2))
            End If
        Else
            ' Both values go through Date.Parse with the current culture. Only a strictly later
            ' date replaces the base, so on equal dates the earlier page's value is kept.
            Dim dBaseDate As Date = Date.Parse(baseDate)
            Dim dCompare As Date = Date.Parse(lastDate)

            If Date.Compare(dBaseDate, dCompare) < 0 Then
                If lastDate.Length > 10 Then
                    baseDate = lastDate
                Else
                    baseDate = String.Format("{0}/{1}/{2} 00:00:00", lastDate.Substring(6, 4), lastDate.Substring(0, 2), lastDate.Substring(3, 2))
                End If
            End If
        End If

        Return baseDate
    End Function

    ''' <summary>
    ''' Nothing is written when szOpen is empty or does not contain DEFAULT_PATH. The stored path is
    ''' szOpen without its first DEFAULT_PATH.Length characters.
    ''' </summary>
    Public Sub InsertModifiedFile(ByVal targetSheet As CWorkSheet, ByVal szOpen As String)
        Dim szOpenPath As String = String.Empty

        If String.IsNullOrEmpty(szOpen) Then Exit Sub

        If szOpen.IndexOf(CBizCom.DEFAULT_PATH) < 0 Then Exit Sub

        szOpenPath = szOpen.Substring(CBizCom.DEFAULT_PATH.Length)

        ' An untitled sheet gets string resource 1135 as its title, and that title is saved on the
        ' sheet as well as in the row.
        If IsNoTitleText(targetSheet.title) Then
            targetSheet.title = CBizCom.PSMGetString(1135)
        End If

        SqliteHelper.InsertFileTable(szOpenPath, bookCoverIdx, bookId, targetSheet.workSheetId, Me.revision, True, bookName, targetSheet.revision, "True", targetSheet.title, False, False)
    End Sub

    ''' <summary>
    ''' Writes one file-table row per page, all with the same relative path and book revision.
    ''' szFile is assumed to start with DEFAULT_PATH.
    ''' </summary>
    Public Sub SaveAllDB(ByVal szFile As String)
        Dim szOpenPath As String = String.Empty

        szOpenPath = szFile.Substring(CBizCom.DEFAULT_PATH.Length)

        For Each worksheet As CWorkSheet In WorkSheets
            If IsNoTitleText(worksheet.title) Then
                worksheet.title = CBizCom.PSMGetString(1135)
            End If
            SqliteHelper.InsertFileTable(szOpenPath, bookCoverIdx, bookId, worksheet.workSheetId, Me.revision, True, bookName, worksheet.revision, "True", worksheet.title, False, False)
        Next
    End Sub

    ''' <summary>
    ''' Removes the file-table rows for the sheet's id and records a delete-sync entry for it. The
    ''' sheet itself stays in WorkSheets, and the id is returned to the caller.
    ''' </summary>
    Public Function DeleteDataTable(ByVal nIndex As Integer) As String
        Dim sID As String = GetWorkSheetID(nIndex)
        SqliteHelper.DeleteFileTableByWorksheetID(sID)

        SqliteHelper.InsertDeleteSyncFile(bookId, sID, False)

        Return sID
    End Function
End Class
