Imports System.Net
Imports Miralix.socketClient
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.IO
Imports System.Xml.Serialization
Imports Evernote
Imports Evernote.EDAM.NoteStore
Imports Evernote.EDAM.Type
Imports Spring.Social
Imports Spring.Social.OAuth1
Imports Spring.Social.Dropbox
Imports Spring.Social.Dropbox.Api
Imports Spring.Social.Dropbox.Connect
Imports System.Data.SQLite
Imports BizCom.CBizCom
Imports TalreLor
Imports TalreLor.PNFSOCK_ACTION
Imports TalreLor.PNFRECV_ACTION
Imports System.Security.Permissions
Imports Miralix.SqliteHelper
Imports System.Runtime.Remoting
Imports System.Text
Imports System.Net.Json
Partial Public Class MDIParent1forWPF
    Inherits System.Windows.Forms.Form

    Private Sub DownloadImageAsync2(ByVal _figMDI As FigureMDI)
        Dim newFigFile As PNFOBJ_File
        Dim newFigHeader As PNFMSG_DocHeader
        '
        Dim newFile As PNFOBJ_File
        newFile = _figMDI.GetFile
        ' Incoming coordinates are in thousandths, the reverse of the scaling in SendDropImage.
        ' Each point is divided by 1000 and rounded to Integer, so (12345, 6789) becomes (12, 7).
        newFile.SetStartPoint = New Point(newFile.GetStartPoint.X / 1000, newFile.GetStartPoint.Y / 1000)
        newFile.SetEndPoint = New Point(newFile.GetEndPoint.X / 1000, newFile.GetEndPoint.Y / 1000)
        Try
            Dim req As HttpWebRequest
            ' Backslashes in a path-style URL become forward slashes before the request is
            ' created.
            req = WebRequest.Create(newFile.GetUrl.Replace("\", "/"))
            ConsoleWriteLine("DownloadImageAsync2 Url = {0}", newFile.GetUrl.Replace("\", "/"))
            ' The RequestState carries the request and the figure's page, position, angle,
            ' sequence, user and type, so RespCallback and TimeoutCallback can place the image
            ' without the FigureMDI.
            Dim myresqueststate As New RequestState
            newFigFile = _figMDI.GetFile
            newFigHeader = _figMDI.GetHeader

            myresqueststate.request = req
            myresqueststate.frmGr = Me.frmGr
            myresqueststate.startPoint = newFigFile.GetStartPoint
            myresqueststate.endPoint = newFigFile.GetEndPoint
            myresqueststate.LastAngle = newFigFile.GetLastAngle
            myresqueststate.objSeq = newFigHeader.objSeqment
            myresqueststate.LastAngle = newFigFile.GetLastAngle
            myresqueststate.PageNumber = newFigHeader.GetPageNumber
            myresqueststate.UserId = newFigHeader.GetUserId
            myresqueststate.objType = newFigHeader.GetObjType

            ' start the asynchronous request.
            Dim result As IAsyncResult =
             req.BeginGetResponse(New AsyncCallback(AddressOf RespCallback), myresqueststate)
            ' executeOnlyOnce is True, so TimeoutCallback runs once: when the response handle
            ' signals or when DefaultTimeout passes first, whichever comes sooner.
            ThreadPool.RegisterWaitForSingleObject(result.AsyncWaitHandle,
                New WaitOrTimerCallback(AddressOf TimeoutCallback),
                myresqueststate,
                DefaultTimeout,
                True)
            ConsoleWriteLine("myresqueststate = {0}", myresqueststate.objSeq)
        Catch ex As WebException
            ConsoleWriteLine(vbLf + "Main Exception raised!")
            ConsoleWriteLine(vbLf + "Message:{0}", ex.Message)
            ConsoleWriteLine(vbLf + "Status:{0}", ex.Status)
        Catch e As Exception
            ConsoleWriteLine(vbLf + "Main Exception raised!")
            ConsoleWriteLine("Source :{0} ", e.Source)
            ConsoleWriteLine("Message :{0} ", e.Message)
        End Try
        ConsoleWriteLine("DownloadImageAsync2 >>>>>>>>>>>>>END")
    End Sub
    ''' <summary>
    ''' Blocking variant that fetches the image on the calling thread with 10-second timeouts, then
    ''' hands it to the canvas. A failed download is replaced by the failure bitmap, with bErr
    ''' passed along.
    ''' </summary>
    Private Sub DownloadTempImageSync(ByVal _figMDI As FigureMDI)
        Dim figFile = _figMDI.GetFile
        figFile.SetStartPoint = New Point(figFile.GetStartPoint.X / 1000, figFile.GetStartPoint.Y / 1000)
        figFile.SetEndPoint = New Point(figFile.GetEndPoint.X / 1000, figFile.GetEndPoint.Y / 1000)
        Dim tImg As Image
        Dim bErr As Boolean = False
        Try
            ConsoleWriteLine("DownloadTempImageSync START URL = {0}", figFile.GetUrl)
            Dim d_request As HttpWebRequest
            d_request = DirectCast(HttpWebRequest.Create(New Uri(figFile.GetUrl.Replace("\", "/"))), HttpWebRequest)
            Module_Network.SetProxy(d_request)

            d_request.Timeout = 10000
            d_request.ReadWriteTimeout = 10000
            Using resp As HttpWebResponse = CType(d_request.GetResponse(), HttpWebResponse)
                Using rs As Stream = resp.GetResponseStream()
                    Using srcImg As Image = Image.FromStream(rs)
                        ' The Bitmap copy lets the image outlive the response stream. GDI+
                        ' otherwise needs the stream kept open for as long as an image made by
                        ' Image.FromStream is in use.
                        tImg = New Bitmap(srcImg)
                    End Using
                End Using
            End Using
        Catch ex As WebException
            ShowGeneralToastMsg(CBizCom.PSMGetString(1261) & ":" & ex.Message)
            tImg = My.Resources.failure
            bErr = True
        Catch exx As Exception
            ConsoleWriteLine("Image download err - " & exx.Message)
            tImg = My.Resources.failure
            bErr = True
        Finally

        End Try
        Try

            Dim objType As Integer = -1
            objType = _figMDI.GetHeader.GetObjType
            Dim nPage As Integer = _figMDI.GetHeader.GetPageNumber
            ' Types 98 and 99 go to SetRecvBKImage instead of figure placement. Type 99 targets
            ' the page after the header's, so page 3 gives 4. Exit Try skips the figure call
            ' below.
            If objType = 98 Then
                frmGr.SetRecvBKImage(tImg, nPage, bErr)
                Exit Try
            ElseIf objType = 99 Then
                frmGr.SetRecvBKImage(tImg, nPage + 1, bErr)
                Exit Try
            End If
            ' Every other type is placed as a figure at the scaled start and end points, with
            ' angle, page, sequence and sender.
            Dim newFigFile = _figMDI.GetFile
            Dim newFigHeader = _figMDI.GetHeader
            frmGr.SetRecvImage2(tImg, newFigFile.GetStartPoint, newFigFile.GetEndPoint, newFigFile.GetLastAngle, newFigHeader.GetPageNumber, newFigHeader.objSeqment, newFigHeader.GetUserId, bErr)

        Catch ex As Exception
            ConsoleWriteLine("DownloadTempImageSync set image err - " & ex.Message)
        End Try
        ConsoleWriteLine("DownloadTempImageSync END ")
    End Sub

    ''' <summary>
    ''' Completion handler for an async read whose UserState is the FigureMDI. ImgDownLock
    ''' serializes completions, so images are applied to the canvas one at a time.
    ''' </summary>
    Private Sub DownLoadImage_Completed(ByVal sender As Object, ByVal e As System.Net.OpenReadCompletedEventArgs)
        SyncLock ImgDownLock
            ' A cancelled or failed read leaves without touching m_bRecv or the canvas.
            If e.Cancelled = True Or e.Error IsNot Nothing Then
                Return
            End If
            ' m_bRecv is held True while the image is applied. The Finally block clears it again
            ' only when m_bFirst is False.
            If m_bRecv = False Then
                m_bRecv = True
            End If
            Dim figMDI As FigureMDI = Nothing
            Dim objType As Integer = -1
            Try
                figMDI = CType(e.UserState, FigureMDI)
                objType = figMDI.GetHeader.GetObjType
                Dim nPage As Integer = figMDI.GetHeader.GetPageNumber
                ' Same routing as DownloadTempImageSync. The error flag is always False here,
                ' since failed reads returned earlier.
                If objType = 98 Then
                    frmGr.SetRecvBKImage(Image.FromStream(e.Result), nPage, False)
                ElseIf objType = 99 Then
                    ConsoleWriteLine("BackGround Image Add")
                    frmGr.SetRecvBKImage(Image.FromStream(e.Result), nPage + 1, False)
                Else
                    Dim newFigFile = figMDI.GetFile
                    Dim newFigHeader = figMDI.GetHeader
                    frmGr.SetRecvImage2(Image.FromStream(e.Result), newFigFile.GetStartPoint, newFigFile.GetEndPoint, newFigFile.GetLastAngle, newFigHeader.GetPageNumber, newFigHeader.objSeqment, newFigHeader.GetUserId, False)
                End If
            Catch ex As System.Net.WebException
                MsgBox("Download Image Fail : " & ex.Message)
            Catch exx As Exception
                ConsoleWriteLine("Image download err - " & exx.Message)
            Finally
                ' The result stream is closed even when applying the image threw.
                e.Result.Close()

                If m_bFirst = False Then
                    m_bRecv = False
                    ' objType is still -1 if the cast or header read failed, which logs as IMAGE.
                    ConsoleWriteLine("Download {0} cause to change m_bRecv false", If(objType = 98 Or objType = 99, "BACKGROUND", "IMAGE"))
                End If
            End Try
        End SyncLock

    End Sub

    Public Function UploadFinalBook(ByVal sFileName As String) As Boolean
        Return socketClient.UploadFinalBook(sFileName)
    End Function
    ''' <summary>
    ''' Uploads a local file to the upload script and returns the server path parsed from its XML
    ''' reply, or an empty string. ptStart and ptEnd are not read here.
    ''' </summary>
    Private Function UploadImage(ByVal fPath As String, ByVal ptStart As PointF, ByVal ptEnd As PointF, ByVal bImg As Boolean, Optional ByVal igNoreClientState As Boolean = False) As String
        Dim result As String
        Dim sPath As String = String.Empty
        Dim strQuery = String.Format("{3}://{0}:{1}/{2}", WebDomain, WebPort, "mintWeb/files/upload.php", HTTP_HTTPS())
        ' The upload runs only on a live stream connection that is in a room, unless the caller
        ' passes igNoreClientState, as SendUserScreenReply does.
        If m_bStreamConnect AndAlso (ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION Or igNoreClientState = True) Then
            Try
                result = UploadFileToWeb(strQuery, fPath, socketClient.GetUserId, m_sCode, "usr", bImg, Me, 20000)
                sPath = module_Network.XmlParseToPath(result)
            Catch ex As Exception
                ConsoleWriteLine("SendImage web upload err - " & ex.Message)
                Return String.Empty
            End Try
            ' An empty parsed path falls through and is returned as is. Only the literal "fail" is
            ' mapped to an empty string here.
            If String.IsNullOrEmpty(sPath) Then
            ElseIf sPath.Equals("fail") Then
                Return String.Empty
            End If
        ElseIf Not m_bRecv Then
            Return String.Empty
        End If
        ConsoleWriteLine("GET goUrl = {0}", strQuery)
        ConsoleWriteLine("GET SendURL = {0}", sPath)

        Return sPath
    End Function
    ''' <summary>
    ''' Scales the figure's fractional points up by 1000 for sending, e.g. (0.25, 0.5) becomes (250,
    ''' 500). The download side divides by 1000 again.
    ''' </summary>
    Public Function SendDropImage(ByVal _fUrl As String, ByVal tFig As CFigure) As Boolean
        Return SendImage(_fUrl, New PointF(tFig.m_ptStart.X * 1000, tFig.m_ptStart.Y * 1000), New PointF(tFig.m_ptEnd.X * 1000, tFig.m_ptEnd.Y * 1000), tFig.m_ObjSeq, tFig.m_dFigAngle)
    End Function
    ''' <summary>
    ''' Applies a calibration sent by a peer. A Custom index carries its own rectangle, and any
    ''' other index is mapped to a work-area rectangle. The board jumps to the work area and the
    ''' preview refreshes only when the rectangle differs.
    ''' </summary>
    Public Sub CheckReceiveCalibration(ByVal objAction As PNFOBJ_ActionBase)
        Dim nCaliWithStream As module_Network.CaliSizeWithStreamming = CType(objAction.GetCalibrationIndex, module_Network.CaliSizeWithStreamming)
        If nCaliWithStream = CaliSizeWithStreamming.Custom Then
            If Not frmGr.BoardSave.GetCurrentWorkSheet.calibrationRect.Equals(objAction.GetCalibrationRect) Then
                frmGr.BoardSave.GetCurrentWorkSheet.calibrationRect = objAction.GetCalibrationRect
                frmGr.BoardSave.GetCurrentWorkSheet.calibrationSize = nCaliWithStream
                'moveto workarea
                frmGr.DoTimeTravel(frmGr.BoardSave, True, False)
                RefreshPreview(frmGr.BoardSave.OffSet, False)
            End If
        ElseIf Not WORKAREA_RECT_CURRENT.Equals(GetWorkAreaRect(module_Network.GetCaliSizeFromStreamToWork(nCaliWithStream))) Then
            frmGr.BoardSave.GetCurrentWorkSheet.calibrationRect = GetWorkAreaRect(module_Network.GetCaliSizeFromStreamToWork(nCaliWithStream))
            'moveto workarea
            frmGr.DoTimeTravel(frmGr.BoardSave, True, False)
            RefreshPreview(frmGr.BoardSave.OffSet, False)
        End If
        ' This runs on every call, but it returns at once unless a pen is connected.
        CheckCurrentDeviceWithPaper(False)
    End Sub

    ''' <summary>
    ''' Sets the calibration work area to the default rectangle reshaped to the current work area's
    ''' aspect ratio. Without bForce nothing happens while no pen is connected.
    ''' </summary>
    Public Sub CheckCurrentDeviceWithPaper(Optional ByVal bForce As Boolean = False)
        If bForce = False And Module1.bPenConnect = False Then
            Return
        End If
        Dim bLoop As Boolean = False
        Dim nWorkArea As WorkAreaType
        nWorkArea = GetWorkAreaType(WORKAREA_RECT_CURRENT)

        Dim roFigure As Rectangle = WORKAREA_RECT_DEFAULT

        ' The default's shorter side is kept and the longer one recomputed. A 1000x800 default
        ' with a 300x200 current area gets width 800*300/200 = 1200.
        If roFigure.Width > roFigure.Height Then
            roFigure.Width = roFigure.Height * WORKAREA_RECT_CURRENT.Width / WORKAREA_RECT_CURRENT.Height
        Else
            roFigure.Height = roFigure.Width * WORKAREA_RECT_CURRENT.Height / WORKAREA_RECT_CURRENT.Width
        End If
        Dim nTblWorkArea = GetWorkAreaType(WORKAREA_RECT_DEFAULT)
        ' The second argument is True unless the default rectangle's work-area type is MANUAL.
        SetCaliWorkArea(roFigure, If(nTblWorkArea = WorkAreaType.MANUAL, 0, 1) <> 0)
    End Sub
    ''' <summary>
    ''' Closes every other open form, leaving the main form and the canvas open.
    ''' </summary>
    Public Sub CloseAllMessageBox()
        Dim i As Integer
        ' Walking backward keeps the indexes of forms not yet visited stable while later ones
        ' close. Index 0 is never visited, and errors from Close are ignored.
        For i = My.Application.OpenForms.Count - 1 To 1 Step -1
            Dim tForm As Form = My.Application.OpenForms(i)
            If tForm.Name = "MDIParent1forWPF" Or tForm.Name = "frmGround" Then
                Continue For
            End If
            Try
                tForm.Close()
            Catch ex As Exception

            End Try
        Next i
    End Sub
    ''' <summary>
    ''' Handles custom window messages that deliver a stream invite. Each invite case restores and
    ''' focuses the window, then stops there if a stream is already connected.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case 1128
                If Me.WindowState = FormWindowState.Minimized Then
                    ShowWindow(Me.Handle, 9)
                End If

                Me.Focus()
                If module_Network.m_bStreamConnect Then
                    Exit Select
                End If
                ' Code-only invite: clears the password, closes open dialogs, stores the code and
                ' joins at once.
                m_sInvitePwd = ""
                Dim sCode As String = String.Format("{0}", m.WParam)

                CloseAllMessageBox()
                ' Only a nine-digit code is remembered in the UserCode registry value; any other
                ' length clears it. For example, WParam 123456789 is kept.
                If sCode.Length = 9 Then
                    SetRegistryKey("UserCode", sCode)
                Else
                    SetRegistryKey("UserCode", "")
                End If
                module_Network.m_bInviteStream = True
                module_Network.m_sInviteStreamCode = sCode
                JoinInviteStreaming()
            Case 1129
                If Me.WindowState = FormWindowState.Minimized Then
                    ShowWindow(Me.Handle, 9)
                End If
                Me.BringToFront()
                Me.Focus()
                If module_Network.m_bStreamConnect Then
                    Exit Select
                End If
                CloseAllMessageBox()
                ' Same as the previous case, but the password arrives in LParam.
                m_sInvitePwd = String.Format("{0}", m.LParam)
                Dim sCode As String = String.Format("{0}", m.WParam)
                If sCode.Length = 9 Then
                    SetRegistryKey("UserCode", sCode)
                Else
                    SetRegistryKey("UserCode", "")
                End If
                module_Network.m_bInviteStream = True
                module_Network.m_sInviteStreamCode = sCode
                JoinInviteStreaming()
            ' Records the server address and code but does not join. A later 1131 or 1133 supplies
            ' the remaining field and calls JoinInviteStreaming.
            Case 1130, 1132
                If Me.WindowState = FormWindowState.Minimized Then
                    ShowWindow(Me.Handle, 9)
                End If
                Me.BringToFront()
                Me.Focus()
                If module_Network.m_bStreamConnect Then
                    Exit Select
                End If
                CloseAllMessageBox()
                Dim sCode As String
                Dim ip As Byte() = New Byte(8) {}
                Dim v As Long = CType(m.LParam, Long)
                Try
                    ' GetBytes on a Long yields eight little-endian bytes. Bytes 3 down to 0 give
                    ' the dotted address high byte first, so 0x0A000001 becomes 10.0.0.1.
                    ip = BitConverter.GetBytes(v)
                    module_Network.m_sInviteSvrIp = String.Format("{0}.{1}.{2}.{3}", ip(3), ip(2), ip(1), ip(0))
                Catch ex As Exception

                End Try
                sCode = String.Format("{0}", m.WParam)
                ' Here the code arrives as eight digits and is stored with a leading zero, e.g.
                ' 12345678 becomes 012345678 in the registry. The invite code itself keeps the
                ' eight digits.
                If sCode.Length = 8 Then
                    SetRegistryKey("UserCode", "0" & sCode)
                Else
                    SetRegistryKey("UserCode", "")
                End If

                module_Network.m_bInviteStream = True
                module_Network.m_sInviteStreamCode = sCode
            ' These two cases complete an invite begun by 1130 or 1132. Message 1133 also carries
            ' a password in LParam.
            Case 1131
                module_Network.m_sInvitePopt = String.Format("{0}", m.WParam)
                JoinInviteStreaming()
            Case 1133
                module_Network.m_sInvitePopt = String.Format("{0}", m.WParam)
                module_Network.m_sInvitePwd = String.Format("{0}", m.LParam)
                JoinInviteStreaming()
            ' Every other message gets the normal form processing.
            Case Else
                MyBase.WndProc(m)
        End Select
    End Sub
    ''' <summary>
    ''' Returns zero when the client info window does not exist.
    ''' </summary>
    Public Function StreamMemberCount() As Integer
        If m_clientInfoWindow IsNot Nothing Then
            Return m_clientInfoWindow.MemberIDs.Count
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Reuses or creates the viewer and lists every stream member except the local user. It then
    ''' sends a lock and action 97 with 161; HideGetViewer sends 160 and unlocks.
    ''' </summary>
    Public Sub ShowGetViewer()
        If m_GetViewer IsNot Nothing Then
            m_GetViewer.Show()
        Else
            m_GetViewer = New frmGetViewer
            m_GetViewer.Show()
        End If
        m_GetViewer.m_MDI = Me
        For Each memberId As String In m_clientInfoWindow.MemberIDs
            If memberId = m_ObvanorLoginInfo.GetUserID Then
                Continue For
            End If
            ' Members start with no image. Replies fill them in through RecvSendUserScreenReply.
            m_GetViewer.ShowMemberGetView(memberId, Nothing, False)
        Next
        SendLockOrUnLock(True, CByte(161))
        SendAction(97, 161, 1, -1)
    End Sub
    ''' <summary>
    ''' Each member whose item is checked is asked for a full screen before the viewer closes.
    ''' Action 160 and the unlock are sent even when no viewer was open.
    ''' </summary>
    Public Sub HideGetViewer()

        If m_GetViewer IsNot Nothing Then
            For Each vItem As memberGetViewItem In m_GetViewer.m_MemberList

                If vItem.lbl.Checked = True Then
                    SendUserScreenRequestFull(vItem.memberId)
                End If
            Next
            m_GetViewer.Close()
            m_GetViewer = Nothing
        End If

        SendAction(97, 160, 1, -1)
        SendLockOrUnLock(False)
    End Sub
    ''' <summary>
    ''' Message type 2 goes to one user. SendUserScreenRequest sends type 0 to the whole group.
    ''' </summary>
    Public Sub SendUserScreenRequestFull(ByVal usrId As String)
        socketClient.SendUsrMessage(2, usrId, Nothing)
    End Sub
    Public Sub SendUserScreenRequest()
        socketClient.SendGrupMessage(0, Nothing)
    End Sub
    ''' <summary>
    ''' Answers a screen request: renders the current sheet to a PNG in the temp folder, uploads it,
    ''' and sends the URL to the requester. Type 3 means a full screen, type 1 a thumbnail.
    ''' </summary>
    Public Sub SendUserScreenReply(ByVal frmUsrId As String, ByVal bFullScreen As Boolean)

        Dim sTmpImagePath As String

        ' The file is named bookId_workSheetId.png, so repeated replies for one sheet overwrite
        ' the same file.
        sTmpImagePath = Path.Combine(Path.GetTempPath, String.Format("{0}_{1}.png", frmGr.BoardSave.bookId, frmGr.BoardSave.GetCurrentWorkSheet.workSheetId))
        If bFullScreen Then
            'create full screen size image(full screen screenshot)
            Dim nExportWidth As Integer
            Dim nExportHeight As Integer
            ' Full size comes from GetExportImageSize for the sheet's calibration size. A Nothing
            ' bitmap is not saved, yet the upload below still runs.
            Module1.GetExportImageSize(nExportWidth, nExportHeight, frmGr.BoardSave.GetCurrentWorkSheet.calibrationRect.Size)
            Dim fullBitmap As Bitmap = frmGr.BoardSave.GetCurrentDrawings.MakeScreenShot(nExportWidth, nExportHeight, frmGr.m_GrMain, True)

            If fullBitmap IsNot Nothing Then
                fullBitmap.Save(sTmpImagePath, System.Drawing.Imaging.ImageFormat.Png)
                fullBitmap.Dispose()
            End If
        Else
            Dim w As Integer
            Dim h As Integer
            ' For a thumbnail one side is fixed at 280 and the other scaled by the canvas ratio.
            ' An 800x400 canvas gives w = 280 and h = 560, passed to MakeScreenShot as (560, 280).
            If (frmGr.picMain.Width > frmGr.picMain.Height) Then 'Width to fit
                w = 280
                h = w * frmGr.picMain.Width / frmGr.picMain.Height
            Else
                h = 280
                w = h * frmGr.picMain.Height / frmGr.picMain.Width
            End If
            Dim scrBitmap As Bitmap = frmGr.BoardSave.MakeScreenShot(h, w, frmGr.m_GrMain, 9999)
            scrBitmap.Save(sTmpImagePath, System.Drawing.Imaging.ImageFormat.Png)
            scrBitmap.Dispose()
        End If

        ConsoleWriteLine("SendUserScreenReply frmUsrId={0} path={1}", frmUsrId, sTmpImagePath)
        ' With igNoreClientState True, the upload runs on any live stream connection. A failed
        ' upload yields an empty URL, which is still sent.
        Dim sendUrl = UploadImage(sTmpImagePath, Nothing, Nothing, True, True)
        ConsoleWriteLine("SendUserScreenReply sendUrl={0}", sendUrl)
        Dim imgMsg As New PNFMSGSEND_UsrScreen
        imgMsg.SetUrl = sendUrl
        'send UserScreen Reply
        If bFullScreen Then
            socketClient.SendUsrMessage(3, frmUsrId, imgMsg)
        Else
            socketClient.SendUsrMessage(1, frmUsrId, imgMsg)
        End If
    End Sub
    ''' <summary>
    ''' Handles a member's screen reply. With the viewer open, the reply is shown there on the UI
    ''' thread. Without a viewer, only full-screen replies are used, as the background of a newly
    ''' added screen.
    ''' </summary>
    Public Sub RecvSendUserScreenReply(ByVal usrId As String, ByVal fileUrl As String, ByVal bFullScreen As Boolean)
        If m_GetViewer IsNot Nothing Then
            If Me.InvokeRequired Then
                BeginInvoke(New Action(Sub() m_GetViewer.ShowMemberGetView(usrId, fileUrl, bFullScreen)))
            Else
                m_GetViewer.ShowMemberGetView(usrId, fileUrl, bFullScreen)
            End If
        Else
            If bFullScreen Then 'set background
                Dim locFilename As String = String.Format("{0}\{1}_UserScreen.png", Path.GetTempPath, usrId)
                Dim sTempDir As String = Path.GetFullPath(Path.GetTempPath)
                If Not sTempDir.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
                    sTempDir &= Path.DirectorySeparatorChar
                End If
                ' usrId is part of the file name, so the resolved path must stay inside the temp
                ' folder. A name that escapes it, for example through "..", is dropped before any
                ' download.
                If Not Path.GetFullPath(locFilename).StartsWith(sTempDir, StringComparison.OrdinalIgnoreCase) Then
                    Return
                End If
                Dim downClient As Module_Network.WebClient = New Module_Network.WebClient()
                Dim downUrl = fileUrl

                Try
                    ' A failed download is logged and ends the handler before the canvas is
                    ' touched.
                    downClient.DownloadFile(downUrl, locFilename)
                Catch ex As Exception
                    ConsoleWriteLine("RecvSendUserScreenReply download err - " & ex.Message)
                    Return
                Finally
                    downClient.Dispose()
                End Try
                ' Canvas changes run on the UI thread. AddCurScreen runs before SetBKImage, so the
                ' image is set with mode 2 after the screen is added.
                If Me.InvokeRequired Then
                    BeginInvoke(New Action(Sub()
                                               Me.frmGr.AddCurScreen()
                                               Me.frmGr.SetBKImage(locFilename, 2)
                                           End Sub))
                Else
                    Me.frmGr.AddCurScreen()
                    Me.frmGr.SetBKImage(locFilename, 2)
                End If

            End If
        End If
    End Sub

    Public Sub DeleteSelectedBook()
        BookPanelControl.DeleteSelectedBook()
    End Sub
    ''' <summary>
    ''' Deletes the cached PNGs of each book listed for cache deletion from both cache folders, then
    ''' empties that list.
    ''' </summary>
    Public Sub ClearCache()
        ConsoleWriteLine("ClearCache")
        Dim dt As DataTable = SelectDeleteCacheBook()
        For Each dr As DataRow In dt.Rows
            Dim bookId = dr(0)
            ' dr(0) is the book id. Empty ids are skipped rather than searched with the pattern
            ' _*.png.
            If String.IsNullOrEmpty(bookId) Then
                Continue For
            End If
            ' For book 42 the pattern is 42_*.png, which matches 42_3.png in any subfolder.
            Dim sPtrn As String = String.Format("{0}_*.png", bookId)
            Try
                For Each sFileName As String In Directory.GetFiles(GetCacheDir, sPtrn, SearchOption.AllDirectories)
                    Try
                        ' Each file and each folder scan has its own Try, so one locked file or
                        ' missing folder is only logged and the rest continue.
                        If File.Exists(sFileName) Then
                            File.Delete(sFileName)
                        End If
                        ConsoleWriteLine("Delete GetCacheDir {0}", sFileName)
                    Catch ex As Exception
                        ConsoleWriteLine(ex.Message)
                    End Try
                Next
            Catch ex As Exception
                ConsoleWriteLine(ex.Message)
            End Try
            sPtrn = String.Format("{0}_*.png", bookId)
            Try
                For Each sFileName As String In Directory.GetFiles(GetWebCashDir, sPtrn, SearchOption.AllDirectories)
                    Try
                        If File.Exists(sFileName) Then
                            File.Delete(sFileName)
                        End If
                        ConsoleWriteLine("Delete GetWebCashDir {0}", sFileName)
                    Catch ex As Exception
                        ConsoleWriteLine(ex.Message)
                    End Try
                Next
            Catch ex As Exception
                ConsoleWriteLine(ex.Message)
            End Try
        Next
        ' The list is cleared after the loop, whatever failed inside it.
        SqliteHelper.DeleteDeleteCacheBook()


    End Sub


    ''' <summary>
    ''' Called through BeginInvoke by deferedAction. The modified flag is the inverse of save
    ''' success, so a failed save leaves the board marked as changed.
    ''' </summary>
    Private Sub frmGr_SaveNewFileByUser()
        If frmGr.SaveNewFile(False) = True Then
            frmGr.m_bModified = False
        Else
            frmGr.m_bModified = True
        End If
    End Sub


    ''' <summary>
    ''' SetEventProperty wires double-clicks on the note, import and broadcast tree views. Each view
    ''' opens its selection through its own Select method.
    ''' </summary>
    Private Sub BookPanelControl_MouseDoubleClickEvent(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        SelectBook()

    End Sub
    Private Sub BookPanelControl_MouseDoubleClickEventDI(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        SelectDIBook()
    End Sub
    Private Sub BookPanelControl_MouseDoubleClickEventBroadcast(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        SelectBroadcastBook()
    End Sub


    Private Sub ViewPanelControl1_NoteInfoItem_NotificationClickEvent()
        MainMenuStripControl1.OnenoteTooltip()
    End Sub
    ''' <summary>
    ''' The owners are handed over again before the thumbnail list is cleared and reloaded.
    ''' </summary>
    Private Sub WritePanelControl1_ThumnailsListShow()
        ViewPanelControl1.ThumnailsListControl1.SetOwnerHandle(Me, frmGr)
        ThumbnailsListClear()
        ViewPanelControl1.ThumnailsListControl1.NoteRefresh()
    End Sub
    ''' <summary>
    ''' After the canvas changes page, the toolbar's page info and title text are updated.
    ''' </summary>
    Private Sub frmGr_PageSet()
        WorkPanelControl1.MenuToolBar.SetPageInfo(frmGr.GetPageInfo)
        WorkPanelControl1.MenuToolBar.SetInputTitleText()
    End Sub
    Private Sub frmGr_DefaultFitPage()
        WorkPanelControl1.MenuToolBar.DefaultFitPage()
    End Sub
    Private Sub frmGr_CanvasScaleChanged()
        WorkPanelControl1.MenuToolBar.frmGround_ScaleChanged()
    End Sub

    ''' <summary>
    ''' These handlers forward the tool chosen on the canvas to the draw toolbar, so its selection
    ''' matches.
    ''' </summary>
    Private Sub WorkPanelControl1_Select_ObjectPen()
        WorkPanelControl1.DrawToolBar.Select_Pen()
    End Sub
    Private Sub WorkPanelControl1_Select_ObjectHPen()
        WorkPanelControl1.DrawToolBar.Select_HPen()

    End Sub
    Private Sub WorkPanelControl1_Select_ObjectBPen()
        WorkPanelControl1.DrawToolBar.Select_BPen()

    End Sub
    Private Sub WorkPanelControl1_Select_ObjectEraser()
        WorkPanelControl1.DrawToolBar.Select_Eraser()

    End Sub
    Private Sub WorkPanelControl1_Select_ObjectEraserCutB()
        WorkPanelControl1.DrawToolBar.Select_EraserCutB()

    End Sub
    Private Sub WorkPanelControl1_Select_ObjectEraserCutS()
        WorkPanelControl1.DrawToolBar.Select_EraserCutS()

    End Sub
End Class
