' Applies drawing data received from other board users to the board and manages downloads and save
' timers. Incoming figures, text, background images and figure images are scaled to picMain, then
' stored either in per-user lists (m_RecvFigList, for the streaming CLIENT_SPAIR case) or in
' FigureL on the current page, or in a worksheet's drawings on other pages. Drawing on the current
' page goes through per-user off-screen bitmaps that are composited onto m_GrBmp. A cache timer
' hands off to an auto-save timer. A OneNote send queue guarded by ONENOTE_SEND_SYNC is filled by
' edits, persisted to SQLite and drained by one background thread.
Imports Evernote.EDAM.Type
Imports Evernote.EDAM.Search
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Threading
Imports Microsoft.StylusInput
Imports Microsoft.StylusInput.PluginData
Imports BizCom

Partial Public Class frmGround
    Inherits System.Windows.Forms.Form
    Implements IStylusAsyncPlugin

    ''' <summary>
    ''' Rescales both points from the sender's canvas to picMain, builds the figure and stores it.
    ''' For example, a 1000x750 canvas shown on a 2000x1500 picMain turns (100,50) into (200,100).
    ''' </summary>
    Public Sub SetRecvImage(ByVal _header As PNFMSG_DocHeader, ptOld As PointF, ptNew As PointF)
        Dim sizeorg As Size

        Dim fig As New CFigure
        sizeorg = New Size(_header.canvasSize.GetPos)

        ptOld.X = ptOld.X * (picMain.Width / sizeorg.Width)
        ptOld.Y = ptOld.Y * (picMain.Height / sizeorg.Height)

        ptNew.X = ptNew.X * (picMain.Width / sizeorg.Width)
        ptNew.Y = ptNew.Y * (picMain.Height / sizeorg.Height)

        ' The figure is built before MakeFigure and SetRecvFigureAdd, so it is complete when it is
        ' stored.
        SetRecvFigureList(fig, _header.GetObjType, _header.GetObjTypeSub,
                                            _header.objSeqment, New Drawing.Point(picMain.Width, picMain.Height), ptOld, ptNew)
        fig.MakeFigure()
        SetRecvFigureAdd(fig, _header.GetPageNumber, _header.GetUserId)
    End Sub

    ''' <summary>
    ''' Routes a received figure by mode and page. In streaming CLIENT_SPAIR mode, current-page
    ''' figures go into a per-user ArrayList in m_RecvFigList. Otherwise they go into FigureL. In
    ''' both modes, figures for other pages go into that worksheet's current drawings, with the last
    ''' argument False in streaming mode and True otherwise. For the current page, the Contains
    ''' checks keep the same figure object from being added twice.
    ''' </summary>
    Public Sub SetRecvFigureAdd(ByRef tfig As CFigure, ByVal pgNum As Integer, _usrId As String)
        'Spair 일경우 재연결되었을때  체킹(m_bFirst)을 하면 안된다...
        If (m_bStreamConnect = True And frmMDI.ClientState = enum_ClientState.CLIENT_SPAIR) Then
            If (pgNum = BoardSave.OffSet) Then
                If (m_RecvFigList.ContainsKey(_usrId)) Then
                    If (m_RecvFigList(_usrId).Contains(tfig) = False) Then
                        m_RecvFigList(_usrId).Add(tfig)
                    End If
                Else
                    ' A user's first figure creates that user's list.
                    Dim arr As New System.Collections.ArrayList
                    arr.Add(tfig)
                    m_RecvFigList.Add(_usrId, arr)
                End If
            Else
                BoardSave.GetWorkSheet(pgNum).GetCurrentDrawings.Add(tfig, _usrId, False)
                ' The page cache is dropped so the page is rebuilt with the new figure.
                BoardSave.GetWorkSheet(pgNum).DeleteCache()
            End If
        Else
            If (pgNum = BoardSave.OffSet) Then
                If (FigureL.Contains(tfig) = False) Then
                    FigureL.Add(tfig)
                End If
            Else
                BoardSave.GetWorkSheet(pgNum).GetCurrentDrawings.Add(tfig, _usrId, True)
                BoardSave.GetWorkSheet(pgNum).DeleteCache()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Sets a page's background image. Page numbers outside 0 to Cnt-1 are ignored. The drawings
    ''' keep a clone, so the caller's image can be disposed at the end.
    ''' </summary>
    Public Sub SetRecvBKImage(_img As Image, pgNum As Integer, Optional bImgFail As Boolean = False)
        Dim drw As CDrawings

        If (pgNum > BoardSave.Cnt() - 1) Then
            Return
        End If

        If (pgNum < 0) Then
            Return
        End If

        drw = BoardSave.GetWorkSheet(pgNum).GetCurrentDrawings
        drw.SetBKImg(_img.Clone)
        drw.m_ImgFail = bImgFail

        ' The stored layout value depends only on whether the image download failed.
        If (bImgFail) Then
            drw.m_Layout = 2
        Else
            drw.m_Layout = 3
        End If

        ' picMain is updated only when the page is on screen. A failed image is centered rather
        ' than laid out normally.
        If (BoardSave.OffSet = pgNum) Then
            If (bImgFail) Then
                picMain.BackgroundImageLayout = ImageLayout.Center
            End If

            picMain.BackgroundImage = drw.GetBKImage
        End If

        _img.Dispose()
        Me.RefreshPreview(False, True)
    End Sub
    ''' <summary>
    ''' Finds the figure whose m_ObjSeq matches _objSeq and gives it a clone of the received image.
    ''' The received angle is added to its current angle, so a figure at 30 degrees that receives 15
    ''' ends at 45. The list searched depends on the page and mode, just as in SetRecvFigureAdd.
    ''' </summary>
    Public Sub SetRecvImage2(_img As Image, ptOld As Drawing.Point, ptNew As Drawing.Point, ByVal dAngle As Double, pgNum As Integer, ByVal _objSeq As UInt32, ByVal UsrId As String, Optional bDownFail As Boolean = False)
        Dim fig As CFigure = Nothing
        If (BoardSave.OffSet = pgNum) Then
            ' In streaming mode, figures for the current page live in this user's entry in
            ' m_RecvFigList.
            If (m_bStreamConnect = True And frmMDI.ClientState = enum_ClientState.CLIENT_SPAIR) Then
                For Each fg As CFigure In m_RecvFigList(UsrId)
                    If (fg.m_ObjSeq = _objSeq) Then
                        fg.m_Img = _img.Clone()
                        fg.m_ImgFail = bDownFail
                        fg.m_dFigAngle = dAngle + fg.m_dFigAngle
                        fig = fg
                        Exit For
                    End If
                Next fg
                If (Module_Network.m_bFirst = True) Then
                    ConsoleWriteLine("First Data skip drawing")
                Else
                    ' The figure is drawn on the user's off-screen bitmap, copied onto m_GrBmp,
                    ' and then the bitmap is cleared to transparent so it can be used again.
                    Dim bmp As Bitmap = GetStreamBmpFromUsrId(UsrId)
                    fig.DrawFigure(Graphics.FromImage(bmp))
                    m_GrBmp.DrawImage(bmp, 0, 0)
                    Graphics.FromImage(bmp).Clear(Color.Transparent)

                    fig.MakeFigure()
                    picMain.Invalidate()
                    If (picEditLayer.Visible = True) Then
                        picEditLayer.Invalidate()
                    End If
                End If
                ' MakeFigure runs again after drawing, so the figure is rebuilt even when drawing
                ' was skipped.
                fig.MakeFigure()
            Else
                For Each fg As CFigure In FigureL
                    If fg.m_ObjSeq = _objSeq Then
                        fg.m_Img = _img.Clone()
                        fg.m_dFigAngle = dAngle + fg.m_dFigAngle
                        fig = fg
                        Exit For
                    End If
                Next fg

                If (Module_Network.m_bFirst = True) Then
                    ConsoleWriteLine("First Data skip drawing")
                Else
                    ' Outside streaming mode the figure draws straight onto m_GrBmp. picMain is
                    ' not invalidated while m_bDrag is set.
                    fig.DrawFigure(m_GrBmp)
                    fig.MakeFigure()
                    If (m_bDrag = False) Then
                        picMain.Invalidate()
                    End If
                    If (picEditLayer.Visible = True) Then
                        picEditLayer.Invalidate()
                    End If
                End If
                fig.MakeFigure()
            End If
            ' Only the current page takes a snapshot. Other pages just get the updated figure in
            ' their worksheet.
            Me.SnapShot(False)

        Else
            Dim workSheet = BoardSave.GetWorkSheet(pgNum)
            Dim drw As CDrawings = workSheet.GetCurrentDrawings
            Dim fig2 As CFigure = Nothing
            If (m_bStreamConnect = True And frmMDI.ClientState = enum_ClientState.CLIENT_SPAIR) Then
                ' For other pages in streaming mode, the figure is looked up in drw.FigRecv for
                ' this user. Otherwise it is looked up in drw.FigBuf.
                For Each fig In drw.FigRecv(UsrId)
                    If (fig.m_ObjSeq = _objSeq) Then
                        fig.m_Img = _img.Clone()
                        fig.m_dFigAngle = dAngle + fig.m_dFigAngle
                        fig2 = fig
                        Exit For
                    End If
                Next
                If (Module_Network.m_bFirst = True) Then
                    ConsoleWriteLine("First Data skip drawing")

                End If

                fig2.MakeFigure()
            Else
                For Each fig In drw.FigBuf
                    If (fig.m_ObjSeq = _objSeq) Then
                        fig.m_Img = _img.Clone()
                        fig.m_dFigAngle = dAngle + fig.m_dFigAngle
                        fig2 = fig
                        Exit For
                    End If
                Next

                If (Module_Network.m_bFirst = True) Then
                    ConsoleWriteLine("First Data skip drawing")

                End If
                fig2.MakeFigure()
            End If
        End If

        ' Each matched figure holds its own clone, so the received image is disposed here.
        _img.Dispose()
    End Sub

    ''' <summary>
    ''' Removes the current worksheet's recording from
    ''' DEFAULT_PATH\Sound\&lt;workSheetId&gt;\sound.wav, clears its sound flag and hides the mic
    ''' indicator.
    ''' </summary>
    Public Sub DeleteAudio()
        Dim ws As CWorkSheet = Me.GetCurrentWorkSheet()
        Dim sPath As String = String.Format("{0}\Sound\{1}\sound.wav", CBizCom.DEFAULT_PATH, ws.workSheetId.ToString())
        If File.Exists(sPath) Then
            File.Delete(sPath)
        End If
        ws.sound = False
        frmMDI.ShowMic(False)
    End Sub

    ''' <summary>
    ''' Downloads a sound file into the current worksheet's sound.wav. The download is synchronous
    ''' and runs on the calling thread. bDownloadBKFile stays True while it runs.
    ''' </summary>
    Public Sub DownloadTempAudio(sUsrId As String, sUrl As String)
        Dim ws As CWorkSheet = Me.GetCurrentWorkSheet()

        Dim sPath As String = String.Format("{0}\Sound\{1}\sound.wav", CBizCom.DEFAULT_PATH, ws.workSheetId.ToString())
        Try
            ' An old file is deleted. When there is no file, the folder is created so the
            ' FileStream below can open the path.
            If File.Exists(sPath) Then
                File.Delete(sPath)
            Else
                If Not Directory.Exists(Path.GetDirectoryName(sPath)) Then
                    Directory.CreateDirectory(Path.GetDirectoryName(sPath))
                End If
            End If
        Catch ex As Exception
            ConsoleWriteLine("Sound Download Error - {0}", ex.Message)
        End Try

        bDownloadBKFile = True
        Using gWebClient As New Net.WebClient
            AddHandler gWebClient.OpenReadCompleted, AddressOf DownLoadFile_Completed
            Dim userAgent As String = "Mozilla/5.0 (Windows NT 6.1; rv:2.0) Gecko/20100101 Firefox/4.0"
            gWebClient.Headers.Add("user-agent", userAgent)
            gWebClient.Credentials = New System.Net.NetworkCredential("ftpusr", "<password>")
            Try
                Using writeStream As New FileStream(sPath, FileMode.Create, FileAccess.Write)
                    ' Backslashes in the URL are turned into forward slashes before the Uri is
                    ' built.
                    Me.WriteStream(gWebClient.OpenRead(New Uri(sUrl.Replace("\", "/"))), writeStream)
                End Using
            Catch ex As Exception
                Return
            End Try

            ' The worksheet is looked up again by its id before its sound flag is set.
            Dim wks = Me.GetWorkSheet(Me.GetWorkSheetWithID(ws.workSheetId))
            wks.sound = True
            frmMDI.ShowMic(True)

        End Using
        bDownloadBKFile = False
    End Sub

    ''' <summary>
    ''' Starts a background download into DEFAULT_PATH\BroadCasts\&lt;sUsrId&gt; and returns at
    ''' once. sUsrId becomes part of the path, so the path is checked first: a value such as ..\x,
    ''' which resolves outside BroadCasts, is rejected.
    ''' </summary>
    Public Sub DownloadTempFile(sUsrId As String, sUrl As String)

        Dim sBaseDir As String = String.Format("{0}\{1}", CBizCom.DEFAULT_PATH, "BroadCasts")
        Dim sPath As String = String.Format("{0}\{1}\{2}", CBizCom.DEFAULT_PATH, "BroadCasts", sUsrId)

        If Not IsPathInsideFolder(sBaseDir, sPath) Then
            ConsoleWriteLine("DownloadTempFile invalid path sUsrId ={0}", sUsrId)
            Return
        End If

        If File.Exists(sPath) Then
            File.Delete(sPath)
        End If

        ConsoleWriteLine("DownloadTempFile sUsrId ={0} sUrl={1}", sUsrId, sUrl)
        bDownloadBKFile = True

        Dim newUrl As String = sUrl.Replace("\", "/")

        Dim fileInfo As DownloadFileInfo
        fileInfo.url = newUrl
        fileInfo.sFilePath = sPath

        ' A new unsignaled resetDone is created for each download. It is the event that
        ' DownLoadFile_Completed sets.
        resetDone = New ManualResetEvent(False)

        ' The worker receives the file info and user id in a dictionary under the keys "fileInfo"
        ' and "usrId".
        Dim threadArgs = New Dictionary(Of String, Object)

        threadArgs.Add("fileInfo", fileInfo)
        threadArgs.Add("usrId", sUsrId)

        Dim t1 As New System.Threading.Thread(AddressOf DownLoadTmpFile_Proc)
        t1.Start(threadArgs)
    End Sub

    ''' <summary>
    ''' Returns True only when the full sPath lies strictly inside sBaseDir, compared without regard
    ''' to case. The base gets one trailing separator, so a sibling such as BroadCastsX does not
    ''' match. The strict length check rejects the base folder itself. Any exception from
    ''' GetFullPath counts as outside.
    ''' </summary>
    Private Shared Function IsPathInsideFolder(sBaseDir As String, sPath As String) As Boolean
        Try
            Dim sFullBase As String = Path.GetFullPath(sBaseDir).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim sFullPath As String = Path.GetFullPath(sPath)
            Return sFullPath.Length > sFullBase.Length AndAlso sFullPath.StartsWith(sFullBase, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Under FileDownLock, writes the downloaded stream to the path carried in UserState, but only
    ''' when the read was not cancelled and had no error. resetDone is set in every case, so a
    ''' waiter is released even when the download failed.
    ''' </summary>
    Private Sub DownLoadFile_Completed(sender As Object, e As Net.OpenReadCompletedEventArgs)
        SyncLock FileDownLock
            If e.Cancelled Or e.Error IsNot Nothing Then
            Else
                Using writeStream As New FileStream(CStr(e.UserState), FileMode.Create, FileAccess.Write)
                    Me.WriteStream(e.Result, writeStream)
                End Using
            End If
            resetDone.Set()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Copies readStream into writeStream in pieces of up to 1024 bytes until Read returns 0, then
    ''' closes both streams. For example, 2500 bytes may arrive as 1024, 1024 and 452.
    ''' </summary>
    Private Sub WriteStream(readStream As Stream, writeStream As Stream)
        Dim readBuffer() As Byte = New Byte(1023) {}
        Dim bytesRead As Integer = readStream.Read(readBuffer, 0, readBuffer.Length)
        While bytesRead > 0
            writeStream.Write(readBuffer, 0, bytesRead)
            bytesRead = readStream.Read(readBuffer, 0, readBuffer.Length)
        End While

        readStream.Close()
        writeStream.Close()
    End Sub

    ''' <summary>
    ''' Builds a received text box. The incoming points are divided by 1000 and then scaled from
    ''' canvas to picMain. For example, X 500000 on a 1000-wide canvas shown 800 wide gives
    ''' 500000/1000*800/1000 = 400.
    ''' </summary>
    Public Sub SetRecvTextInput(ByVal _header As PNFMSG_DocHeader, ByVal docText As PNFOBJ_TextSelect)
        Dim nPg As Integer
        Dim figSize As Drawing.Size = New Drawing.Size(_header.canvasSize.GetPos)
        Dim selectStart, selectEnd As Drawing.PointF
        ConsoleWriteLine("SetRecvTextInput 0  start={0} end={1}", docText.GetStartPoint, docText.GetEndPoint)
        selectStart.X = docText.GetStartPoint.X / 1000 * picMain.Width / figSize.Width
        selectStart.Y = docText.GetStartPoint.Y / 1000 * picMain.Height / figSize.Height

        selectEnd.X = docText.GetEndPoint.X / 1000 * picMain.Width / figSize.Width
        selectEnd.Y = docText.GetEndPoint.Y / 1000 * picMain.Height / figSize.Height
        Dim fig As New CFigure()
        SetRecvFigureList(fig, ObjMain.TextInput, ObjType.TEXTINPUT, _header.objSeqment, New Drawing.Point(picMain.Width, picMain.Height), selectStart, selectEnd)
        fig.m_bDrawText = True
        fig.m_Color = docText.GetFontColor
        fig.m_FontName = docText.GetFontName
        fig.m_RecvFontSizeRatio = 1
        ' The font size is rounded, scaled by the height ratio and then multiplied by
        ' 96/GLOBAL_DPIX. A 12 pt font at equal heights on a 120 DPI screen becomes 12*96/120 =
        ' 9.6.
        fig.m_FontSize = Math.Round(docText.GetFontSize) * picMain.Height / figSize.Height
        fig.m_FontSize = fig.m_FontSize * (96 / GLOBAL_DPIX)
        fig.m_text = docText.GetText
        fig.m_Align = docText.GetAlign

        nPg = _header.GetPageNumber

        fig.MakeFigure()
        ConsoleWriteLine("SetRecvTextInput 1 rect={0} start={1} end={2}", fig.m_Rect, fig.m_ptStart, fig.m_ptEnd)
        ' The figure is stored before it is drawn, so it is kept even when the first-data pass
        ' skips drawing.
        Me.SetRecvFigureAdd(fig, nPg, _header.GetUserId)
        If (Module_Network.m_bFirst = True) Then
            ConsoleWriteLine("first data skip drawing")
        Else
            If (nPg = BoardSave.OffSet) Then
                ' It is drawn on the sender's off-screen bitmap, composited onto m_GrBmp, and the
                ' bitmap is then cleared for the next use.
                Dim bmp As Bitmap = GetStreamBmpFromUsrId(_header.GetUserId)
                Dim g As Graphics = Graphics.FromImage(bmp)
                fig.DrawFigure(g)

                Dim m_GrBmpStream As Graphics = m_GrBmp
                m_GrBmpStream.DrawImage(bmp, 0, 0)

                Graphics.FromImage(bmp).Clear(Color.Transparent)
            End If
        End If
        If (nPg = BoardSave.OffSet) Then
            SnapShot(False)
        End If
    End Sub

    ''' <summary>
    ''' Returns the sender's off-screen bitmap, creating one the size of picMain on first use and
    ''' caching it in m_RecvBmpList. The size is fixed when the bitmap is created.
    ''' </summary>
    Public Function GetStreamBmpFromUsrId(usrId As String) As Bitmap
        Dim bmp As Bitmap = Nothing
        If (m_RecvBmpList.ContainsKey(usrId)) Then
            bmp = m_RecvBmpList(usrId)
        Else
            bmp = New Bitmap(picMain.Width, picMain.Height)
            m_RecvBmpList.Add(usrId, bmp)
        End If
        Return bmp
    End Function

    ''' <summary>
    ''' Same as GetStreamBmpFromUsrId, but uses its own cache, m_RecvHBmpList, so each user has two
    ''' separate bitmaps.
    ''' </summary>
    Public Function GetStreamHBmpFromUsrId(usrId As String) As Bitmap
        Dim bmp As Bitmap = Nothing
        If (m_RecvHBmpList.ContainsKey(usrId)) Then
            bmp = m_RecvHBmpList(usrId)
        Else
            bmp = New Bitmap(picMain.Width, picMain.Height)
            m_RecvHBmpList.Add(usrId, bmp)
        End If
        Return bmp
    End Function

    ''' <summary>
    ''' CInt rounds the thickness to an Integer before GetRealThick adjusts it for size wo.
    ''' </summary>
    Public Function GetStreamThick(orgThick As Single, wo As Size) As Single
        Dim Thick As Single = CBizCom.GetRealThick(CInt(orgThick), wo)
        Return Thick
    End Function

    ''' <summary>
    ''' Empties the text box and calls RTB_LostFocus(True) so the empty text is committed. Errors
    ''' are only logged.
    ''' </summary>
    Public Sub DeleteTextOnStreaming()
        Try
            RTB.Text = ""
            RTB_LostFocus(True)
        Catch ex As Exception
            ConsoleWriteLine("eeee : {0}", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fires once and stops itself. It saves the cache, marks the worksheet modified in SQLite and
    ''' in memory, refreshes the preview and, when logged in to OneNote, queues the worksheet with
    ''' flag 1. It then restarts the auto-save timer, so each cache save delays the file save. For
    ''' example, nAutoSaveTime 30 gives 30000 ms. When nAutoSaveTime is 999 the file timer is left
    ''' alone. Any exception in these steps is swallowed.
    ''' </summary>
    Private Sub tmrSaveCache_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSaveCache.Tick
        tmrSaveCache.Stop()

        Try
            SaveCache()
            SqliteHelper.UpdateFileTableModify(BoardSave.bookId, Me.GetCurrentWorkSheet().workSheetId)
            BoardSave.GetCurrentWorkSheet().Modified = True

            RefreshPreview(False, True)

            If bOnenoteLogin Then
                PushOnenoteSendArr(BoardSave.GetCurrentWorkSheet().workSheetId, 1)
            End If

            If Not nAutoSaveTime = 999 Then
                tmrSaveFile.Stop()
                tmrSaveFile.Interval = nAutoSaveTime * 1000
                tmrSaveFile.Start()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fires once and stops itself. It auto-saves only when no stream is connected and m_bModified
    ''' is set.
    ''' </summary>
    Private Sub tmrSaveFile_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrSaveFile.Tick
        ConsoleWriteLine("tmrSaveFile_Tick m_bModified={0}", m_bModified)
        tmrSaveFile.Stop()
        If m_bStreamConnect Then
        Else
            If m_bModified Then AutoSaveProcess()
            If m_bStreamConnect And m_bFirst Then
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the progress bar and writes the board's temporary save data to
    ''' GetAutoSaveDir\&lt;bookId&gt;\info. The exception is caught and logged, so the progress bar
    ''' is always ended.
    ''' </summary>
    Public Sub AutoSaveProcess()
        If (Me.frmMDI IsNot Nothing) Then
            Me.frmMDI.LoadingProcessBarStart()
        End If


        Try
            Dim mintNote As New DataModel_MintNote(Me, BoardSave, Me.picMain.Size, CBizCom.GetAutoSaveDir)
            Dim dic = mintNote.SaveDataBoardTemp(False, False)
            Module1.SaveObjectToFile(dic, CBizCom.GetAutoSaveDir & "\" & BoardSave.bookId.ToString & "\" & "info", True)

        Catch ex As Exception
            ConsoleWriteLineErr("AutoSaveProcess " & ex.Message)
        End Try

        If (Me.frmMDI IsNot Nothing) Then
            Me.frmMDI.LoadingProcessBarEnd(False)
        End If
    End Sub

    ''' <summary>
    ''' Queues a worksheet for OneNote only for a OneNote-synced book while the Collection panel is
    ''' active. A pair of worksheet id and sendFlag already in the queue is not added again, but the
    ''' same worksheet may be queued once for each different flag.
    ''' </summary>
    Public Sub PushOnenoteSendArr(workSheetID As Long, sendFlag As Integer)
        If Not m_IsOneNoteSyncBook = True Then Return
        If nCurrentNotePanel <> Select_Collection.Collection Then Return

        SyncLock ONENOTE_SEND_SYNC

            ConsoleWriteLine("Add List for send onenote {0}", workSheetID)
            Dim cnt As Integer = OneNoteSendArr.Count
            Dim exist As Boolean = False
            For i As Integer = cnt - 1 To 0 Step -1
                Dim cls As OneNoteSendCls = OneNoteSendArr(i)
                If cls.workSheetId = workSheetID And sendFlag = cls.sendFlag Then
                    ConsoleWriteLine("Already Exist in Onenote Send Arr wkid={0} flag={1}", workSheetID, sendFlag)
                    exist = True
                    Exit For
                End If
            Next

            If exist = False Then
                Dim oneNoteSendCls As New OneNoteSendCls
                oneNoteSendCls.bookId = BoardSave.bookId
                oneNoteSendCls.workSheetId = workSheetID
                oneNoteSendCls.sendFlag = sendFlag
                oneNoteSendCls.bookType = nCurrentNotePanel

                ConsoleWriteLine("Insert List WorkSheetId-={0} BookId={1} SendFlag={2} BookType={3}", workSheetID, oneNoteSendCls.bookId, oneNoteSendCls.sendFlag, oneNoteSendCls.bookType)
                OneNoteSendArr.Add(oneNoteSendCls)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Replaces this OneNote user's saved queue in SQLite with the in-memory queue, then empties
    ''' the in-memory queue.
    ''' </summary>
    Public Sub SaveOnenoteSendArrDB()
        If Not bOnenoteLogin Then Return
        Dim cnt = Me.OneNoteSendArr.Count
        Call SqliteHelper.DeleteOneNoteSendSave(g_OneNoteUsrID)
        For i As Integer = 0 To cnt - 1
            Dim cls As OneNoteSendCls = OneNoteSendArr(i)
            SqliteHelper.InsertOnenoteSendSave(g_OneNoteUsrID, cls.bookId, cls.workSheetId, cls.sendFlag.ToString(), cls.bookType.ToString)
        Next
        OneNoteSendArr.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds the queue from two sources: first the saved queue rows, then the collection
    ''' worksheets to load, which are added with sendFlag 1 and bookType 0. Rows from the two
    ''' sources are not checked against each other for duplicates.
    ''' </summary>
    Public Sub LoadOnenoteSendArrDB()
        Me.OneNoteSendArr.Clear()
        Dim data As DataTable = SqliteHelper.SelectOnenoteSendSave(g_OneNoteUsrID)
        If data IsNot Nothing Then
            For Each row As DataRow In data.Rows
                Dim oneNoteSendCls As New OneNoteSendCls
                oneNoteSendCls.bookId = row("BookId").ToString
                oneNoteSendCls.workSheetId = row("WorkSheetId").ToString()
                oneNoteSendCls.sendFlag = row("SendFlag")
                oneNoteSendCls.bookType = row("BookType")
                OneNoteSendArr.Add(oneNoteSendCls)
            Next
            data.Dispose()
        End If

        Dim sorg As String = SqliteHelper.SelectOneNoteCollectionAll()
        Dim bAll As Boolean = False
        ' Any result other than an empty string or "NONE" sets bAll for the collection query.
        If sorg = "" Or sorg = "NONE" Then
        Else
            bAll = True
        End If
        data = SqliteHelper.SelectOnenoteCollectionToLoad(bAll, g_OneNoteNotebookId)
        If data IsNot Nothing Then
            For Each row As DataRow In data.Rows
                Dim oneNoteSendCls As New OneNoteSendCls
                oneNoteSendCls.bookId = row("BookId").ToString
                oneNoteSendCls.workSheetId = row("WorkSheetId").ToString()
                oneNoteSendCls.sendFlag = 1
                oneNoteSendCls.bookType = 0
                OneNoteSendArr.Add(oneNoteSendCls)
            Next
            data.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Starts the push thread only when none is running. It is a background thread, so it does not
    ''' keep the process alive.
    ''' </summary>
    Public Function ThreadOnenoteStart() As Integer

        If (m_OnenotePushThread Is Nothing) Then
            m_OnenoteThreadStop = False
            m_OnenotePushThread = New System.Threading.Thread(AddressOf ThreadOnenoteRun)
            m_OnenotePushThread.IsBackground = True
            m_OnenotePushThread.Start()
        End If

        Return 0
    End Function

    ''' <summary>
    ''' Runs one pass over the send queue. A 401 result is logged as an expired access token. A 404
    ''' is ignored. Any other nonzero result is logged as a network error. Both 401 and the other
    ''' errors call Start_Auto_Onenote.
    ''' </summary>
    Private Function ThreadOnenoteRun() As Integer

        Try

            Dim mi As System.Windows.Forms.MethodInvoker = New System.Windows.Forms.MethodInvoker(AddressOf EvernoteChangeUpLoadingAnimation)
            Dim mi1 As System.Windows.Forms.MethodInvoker = New System.Windows.Forms.MethodInvoker(AddressOf EvernoteLoadingProcessBarEnd)
            Dim err As Integer = 0

            If (m_OnenoteThreadStop = False AndAlso bOnenoteLogin) Then
                err = ThreadOnenoteSend(mi, mi1)
                If err = 401 Then

                    g_WriteLog("AccessToken is expired==================== try refresh")
                    Me.frmMDI.Start_Auto_Onenote()
                ElseIf err = 404 Then
                ElseIf err Then
                    g_WriteLog(String.Format("Network Error err={0}", err))
                    Me.frmMDI.Start_Auto_Onenote()
                End If
            End If

        Catch ex As Exception
            g_WriteLog(ex.Message)
        End Try

        ' The reference is cleared at the end, so a later ThreadOnenoteStart can start a new pass.
        m_OnenotePushThread = Nothing
        Return 0
    End Function

    ''' <summary>
    ''' Sends queue entries from the last index down to index 0, with a 5 second pause after each
    ''' success. It stops at the first failure and returns that error code, or 0 when every entry
    ''' was sent. The count is taken once at the start, so entries appended during the loop sit past
    ''' the visited indices and wait for the next pass.
    ''' </summary>
    Private Function ThreadOnenoteSend(method1 As System.Windows.Forms.MethodInvoker, method2 As System.Windows.Forms.MethodInvoker) As Integer
        ' Returning Nothing from an Integer function gives 0, so a logged-out or importing state
        ' counts as success.
        If Not bOnenoteLogin Then Return Nothing
        If bImporting Then Return Nothing
        Dim workSheetId As String
        Dim bookId As String
        Dim sendFlag As Integer
        Dim bookType As Integer
        Dim i As Integer = 0

        Dim cnt As Integer = OneNoteSendArr.Count
        Dim errCnt = 0
        Dim err As Integer = 0
        EvernoteChangeUpLoadingAnimation()
        EvernoteChangeLoadingMaxValue(CBizCom.PSMGetString(1192), cnt, g_OneNoteUsrName)
        For i = cnt - 1 To 0 Step -1
            Dim cls As OneNoteSendCls = OneNoteSendArr(i)
            workSheetId = cls.workSheetId
            bookId = cls.bookId
            sendFlag = cls.sendFlag
            bookType = cls.bookType

            ConsoleWriteLine("Consume List for send onenote {0}", workSheetId)

            ' The entry is removed before it is sent, unless its errCode is nonzero. Walking
            ' downward means the removal does not shift indices that have not been visited yet.
            DeleteOnenoteBufferIdx(i)

            ConsoleWriteLine("====================================================================================")
            ConsoleWriteLine("bookId Before send {0} {1}", Me.BoardSave.bookId, Me.BoardSave.bookName)

            err = SendToOneNote(bookId.ToString, workSheetId.ToString, sendFlag, bookType)
            cls.errCode = err
            ' An Integer used as a condition is True when it is nonzero, so any nonzero code
            ' counts as an error.
            If err Then errCnt += 1
            UpdateBookCount()


            ConsoleWriteLine("bookId After send  {0} {1}", Me.BoardSave.bookId, Me.BoardSave.bookName)
            ConsoleWriteLine("====================================================================================")

            If err Then
                ' Queued again, with its own book and type, at the far end, so the next run sends it last.
                SyncLock ONENOTE_SEND_SYNC
                    OneNoteSendArr.Insert(0, New OneNoteSendCls With {.bookId = bookId, .workSheetId = workSheetId, .sendFlag = sendFlag, .bookType = bookType})
                End SyncLock
                Exit For
            End If
            Thread.Sleep(5000)
        Next

        ConsoleWriteLine("Cnt:{0} Err:{1} onenote pushed", cnt, err)

        EvernoteLoadingProcessBarEnd(False)

        Return err
    End Function

    ''' <summary>
    ''' Walks the first cnt entries from the top down and removes those whose errCode is 0. Going
    ''' downward keeps unvisited indices stable.
    ''' </summary>
    Public Sub DeleteOnenoteBuffer(cnt As Integer)
        SyncLock ONENOTE_SEND_SYNC
            For i As Integer = cnt - 1 To 0 Step -1
                Dim cls As OneNoteSendCls = OneNoteSendArr(i)
                If cls.errCode = 0 Then OneNoteSendArr.RemoveAt(i)
            Next
        End SyncLock
    End Sub

    Public Sub DeleteOnenoteBufferIdx(idx As Integer)
        SyncLock ONENOTE_SEND_SYNC
            Dim cls As OneNoteSendCls = OneNoteSendArr(idx)
            If cls.errCode = 0 Then OneNoteSendArr.RemoveAt(idx)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Sets the stop flag and aborts the push thread. ThreadOnenoteRun checks the flag only before
    ''' it starts sending.
    ''' </summary>
    Public Function ThreadOnenoteStop() As Object
        If (Me.m_OnenotePushThread IsNot Nothing) Then
            Me.m_OnenoteThreadStop = True
            Me.m_OnenotePushThread.Abort()
            Me.m_OnenotePushThread = Nothing
        End If
        Return 0
    End Function

End Class
