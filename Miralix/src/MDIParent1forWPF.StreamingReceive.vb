' Applies a shared whiteboard stream to the main form on the client side. Incoming figure batches
' are buffered under recvAckSync by the StreamRecvBuffAdd methods. The StreamRecvBuffProcss
' methods then drain them onto the UI thread. There, DoProcessFromNetwork and DoProcess apply each
' figure according to its header's object type. Page-acknowledge messages are consumed while
' buffering to shrink the writer wait list, and once that list is empty the lock state is resumed
' on the server. Other members close the stream, retry after network trouble, query the
' participant list from the web API with a timestamp and MD5 check value, and look up recorded
' media by user and page.
Imports System.IO
Imports System.Threading
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports BizCom

Partial Public Class MDIParent1forWPF
    Inherits System.Windows.Forms.Form

#Region "Network Variables"
#End Region

#Region "Client State"
    ''' <summary>
    ''' Ends streaming and returns the board to local use. It locks the menus for local mode and
    ''' sets the figure and save flags to False. It may upload or reset the document on the server.
    ''' It then refreshes the book, reopens the file list and client info, and stops the private
    ''' server.
    ''' </summary>
    Public Sub CloseStreamingFinal()

        ' MenuLockWithStreaming touches form controls, so a call from a worker thread is
        ' marshalled with a synchronous Invoke and finishes before the rest of the method runs.
        If Me.InvokeRequired Then
            Dim d As New MenuLockDelegate(AddressOf MenuLockWithStreaming)
            Me.Invoke(d, UserTypeAttribute.Local)
        Else
            MenuLockWithStreaming(UserTypeAttribute.Local)
        End If

        frmGr.Figure_ServerToLocal(False)
        frmGr.CheckModifySave(False)

        ' Only user type 0 on a server that is not local is asked. Yes uploads the open book, and
        ' No sends a reset request for the document to the web API instead.
        If GetUserType = 0 And Module_Network.IsLocalServer = False Then
            Dim Result = MsgBox(CBizCom.PSMGetString(1602), MsgBoxStyle.YesNo)
            Select Case Result
                Case MsgBoxResult.Yes
                    Dim Uplret As Boolean = UploadFinalBook(frmGr.m_szOPenFileName)

                Case MsgBoxResult.No
                    Dim meinfoResult As DataSet = Nothing
                    Dim ckstr As String = String.Empty
                    Dim sDocUrl As String = String.Empty
                    Dim tstmp As Long
                    ' Seconds since 1970 are turned into a whole number with CLng, which rounds to
                    ' the nearest value rather than truncating.
                    Dim UnixTime As Double = (DateTime.Now - New DateTime(1970, 1, 1)).TotalSeconds
                    tstmp = CLng(UnixTime)
                    ' The check value is the MD5 of the join id followed by the timestamp text.
                    ' For example, id abc with ts 1000 hashes the string abc1000.
                    ckstr = CStr(MakeMD5Hash(GetCurrentJoinID & tstmp.ToString)) ' ck = md5(us & ts)

                    ' Placeholder 5 is the scheme, 0 the host, 6 the web port and 1 the API path;
                    ' the group code, timestamp and check value fill the query.
                    sDocUrl = String.Format("{5}://{0}:{6}/{1}?mc={2}&ts={3}&ck={4}", ServerIP, "mintWeb/api/docReset.php", m_sCode, tstmp, ckstr, HTTP_HTTPS(), WebPort)

                    ' A Nothing result is only logged, and closing continues either way.
                    meinfoResult = CType(XmlParse(sDocUrl), DataSet)
                    If meinfoResult Is Nothing Then
                        ConsoleWriteLine("Login Error - meetinginfo error")
                    End If
            End Select

        End If

        ' These steps run for every user type and every answer, after the optional upload or
        ' reset.
        Call BookRefresh_BroadCasts(True, frmGr.m_szOPenFileName)

        OpenBroadCastFileSelect(frmGr.m_szOPenFileName)

        Call CheckClientInfoOpen()

        KillPrivateServer()
        LoadingProcessBarEnd(False)

    End Sub

    ''' <summary>
    ''' Shows a network-waiting dialog modally. On OK it tries a silent restart through
    ''' socketClient. If that fails, the method is posted again with BeginInvoke, so the dialog
    ''' reappears after the current call has returned instead of nesting on the stack. Any other
    ''' result marks the stream as disconnected and closes the client info window.
    ''' </summary>
    Public Sub CloseStreamingWithNetTroubleSlient()
        Dim iterCnt As Integer
        Dim dlgReturn As DialogResult
        iterCnt = 100
        ConsoleWriteLine("CloseStreamingWithNetTroubleSlient Run")
        If iterCnt < 4 Then
            ConsoleWriteLine("frmDelayDummy.ShowDialog Load")
            dlgReturn = frmDelayDummy.ShowDialog()
        Else
            ' The waiting form is created once and reused on every later retry.
            If m_NeworkLooking Is Nothing Then m_NeworkLooking = New frmNetworkLooking()
            dlgReturn = m_NeworkLooking.ShowDialog()
        End If

        m_NeworkLooking.iterCnt = iterCnt
        If dlgReturn = DialogResult.OK Then
            If Not socketClient.RestartNetworkSlient() Then
                Me.BeginInvoke(New MethodInvoker(AddressOf CloseStreamingWithNetTroubleSlient))

            End If


        Else
            m_bStreamConnect = False
            CloseClientInfo(True)

        End If

    End Sub

    ''' <summary>
    ''' Closes the participant window and asks the user whether to reconnect. On OK it shows the
    ''' progress bar and restarts the network. A failed restart ends the progress bar and queues
    ''' this method again with BeginInvoke. The prompt therefore repeats until a restart succeeds or
    ''' the user cancels.
    ''' </summary>
    Public Sub CloseStreamingWithNetTrouble()

        ' The participant window is closed before asking, so it stays closed whether the user
        ' retries or cancels.
        CloseClientInfo(True)
        Dim networkRestart As Boolean = True
        Dim dlgReturn As DialogResult = ShowObvanorMsgBoxOkCancel(CBizCom.PSMGetString(1578))

        If dlgReturn = Windows.Forms.DialogResult.OK Then
            LoadingProcessBarStart()
            Dim movCnt As Integer = 0
            Do While Not networkRestart
                If movCnt = MAXMOVECOUNT Then
                    dlgReturn = Windows.Forms.DialogResult.Abort
                    Exit Do
                End If
                Thread.Sleep(1000)
                movCnt += 1
            Loop

            If dlgReturn = Windows.Forms.DialogResult.Abort Then
                LoadingProcessBarEnd(False)
                Call ShowObvanorMsgBox(CBizCom.PSMGetString(1219))
            Else
                If ReStart_NetWork("N") = False Then
                    LoadingProcessBarEnd(False)
                    Me.BeginInvoke(New MethodInvoker(AddressOf CloseStreamingWithNetTrouble))
                End If
            End If
        End If


    End Sub
#End Region

#Region "Client Info in Stream"
    ''' <summary>
    ''' Builds a signed memberList query for the current group and user and returns the parsed XML
    ''' as a DataSet, or Nothing when parsing yields none.
    ''' </summary>
    Function GetParticipantInfo() As DataSet

        Dim urlstr As String

        Dim tstmp As Long
        Dim UnixTime As Double = (DateTime.Now - New DateTime(1970, 1, 1)).TotalSeconds
        tstmp = CLng(UnixTime)
        Dim grupid As String = socketClient.GetUserId

        ' As elsewhere, ck is the MD5 of the user id followed by the timestamp. Placeholder 6 is
        ' the scheme and 0 and 1 are host and web port.
        urlstr = String.Format("{6}://{0}:{1}/mintWeb/api/memberList.php?grupid={2}&usrid={3}&sort=conn&ts={4}&ck={5}", ServerIP, WebPort, m_sCode, grupid, tstmp, MakeMD5Hash(grupid & tstmp.ToString), HTTP_HTTPS())
        'ck = md5(us & ts)

        ConsoleWriteLine("GetParticipantInfo Query:{0}", urlstr)

        ' Blocks the calling thread, polling every 200 ms, until the stream is marked connected.
        ' While it stays disconnected this call does not return.
        Do While m_bStreamConnect = False
            Thread.Sleep(200)
        Loop

        ' Callers treat a Nothing result as a failed query.
        Dim TmpDataSet As DataSet = CType(XmlParse(urlstr), DataSet)
        Return TmpDataSet

    End Function

    ''' <summary>
    ''' Refreshes the participant window after a join or leave. It queries the member list and, when
    ''' the server answers ok, adds or removes the member on the window's dispatcher.
    ''' </summary>
    Sub SetJoinMemberInfo(ByVal bLogin As Byte, ByVal loginUsrId As String, ByVal bWrite As Boolean)

        ' No query is made when there is no participant window to update.
        If Not m_clientInfoWindow Is Nothing Then
            Dim tmpDataSet As DataSet = GetParticipantInfo()
            If tmpDataSet Is Nothing Then
                ConsoleWriteLine("Login Error - meetinginfo error")
                Exit Sub
            End If

            Dim dataTable = tmpDataSet.Tables("mint")
            If Not dataTable Is Nothing Then
                ' Only the first row's rtn value is checked. Any value other than ok leaves the
                ' window unchanged.
                Dim prop = dataTable.Rows(0)("rtn")
                Select Case CStr(prop)
                    Case "ok"
                        ' The window is WPF, so its members are changed through its Dispatcher.
                        ' BeginInvoke returns at once, and the closure captures tmpDataSet, bLogin
                        ' and bWrite for the later run at DataBind priority.
                        m_clientInfoWindow.Dispatcher.BeginInvoke(New Action(
                            Sub()
                                Dim tmp As CClientInfoNew = New CClientInfoNew()
                                tmp.SetInfo(tmpDataSet)
                                ' A bLogin of 1 adds the member built from the data set and passes
                                ' bWrite on. Any other value removes that member.
                                If bLogin = 1 Then
                                    m_clientInfoWindow.AddMember(tmp, bWrite)
                                Else
                                    m_clientInfoWindow.RemoveMember(tmp)
                                End If
                            End Sub), Windows.Threading.DispatcherPriority.DataBind)
                    Case "Else"
                End Select
            End If
        End If


    End Sub

    ''' <summary>
    ''' These two methods are thin pass-throughs to socketClient: one sends the client-type
    ''' acknowledgement, and the other reports how many items wait in its send queue.
    ''' </summary>
    Sub SendChangeClietTypeAckSetType()
        socketClient.SendChangeClietTypeAckSetType()

    End Sub
    Function GetStreamSendQCnt() As Integer

        Return socketClient.GetSendQCnt

    End Function
#End Region

#Region "Write Block"

    ''' <summary>
    ''' Removes one user from the list of writers whose page acknowledgement is still awaited. A
    ''' Nothing or empty list is skipped, and any exception is logged and swallowed so the receive
    ''' path keeps running.
    ''' </summary>
    Sub StreamWritingMemberWaitDelete(ByVal usrId As String)

        Try
            If Not m_WritingMemberWaitList Is Nothing Then
                If m_WritingMemberWaitList.Count > 0 Then
                    m_WritingMemberWaitList.Remove(usrId)
                End If
            End If
        Catch ex As Exception
            ConsoleWriteLine(ex.Message)
        End Try

    End Sub

#End Region

#Region " Stream Recv Buffer "

    ''' <summary>
    ''' Sorts an incoming batch under recvAckSync. Page acknowledgements shrink the writer wait
    ''' list, and all other figures are queued in tmpfigArray for StreamRecvBuffProcss to apply
    ''' later on the UI thread.
    ''' </summary>
    Public Sub StreamRecvBuffAdd(ByVal figArray As List(Of FigureMDI))
        SyncLock recvAckSync
            Dim pageAck As Boolean = False
            ConsoleWriteLine("StreamRecvBuffAdd {0}>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>", figArray.Count)
            Dim _figMDI As FigureMDI
            For Each _figMDI In figArray
                Dim recvId As String = _figMDI.GetHeader.GetUserId
                ConsoleWriteLine("_figMDI.GetHeader.GetObjType={0} _figMDI.GetHeader.objCmd={1}", _figMDI.GetHeader.GetObjType, _figMDI.GetHeader.objCmd)
                SetSequence = 1
                ' Page-type items never reach tmpfigArray. An ack removes its sender from the wait
                ' list, and a page item with any other command is dropped here.
                If _figMDI.GetHeader.GetObjType = GetModeType(pnfBase.ePenMode.PNFMODE_PAGE) Then
                    If _figMDI.GetHeader.objCmd = pnfSvrCommon.ePNFMessageType.PNF_MTYPE_PAGEACK Then
                        ConsoleWriteLine("PageAck Recv >>>>>>>>>>>>>>>>>>>>>>>>>>>>>> User ID {0}", recvId)
                        StreamWritingMemberWaitDelete(recvId)
                        pageAck = True
                    End If
                Else
                    ' tmpfigArray is created lazily because StreamRecvBuffProcss sets it to
                    ' Nothing after each drain.
                    If tmpfigArray Is Nothing Then
                        tmpfigArray = New List(Of FigureMDI)
                    End If
                    tmpfigArray.Add(_figMDI)
                End If
            Next
            ' The resume step only runs for a batch that held at least one ack. When the wait list
            ' is empty it is set to Nothing first, so a later ack finds no list and does not
            ' resume a second time.
            If pageAck AndAlso m_WritingMemberWaitList IsNot Nothing Then
                If m_WritingMemberWaitList.Count > 0 Then
                    ConsoleWriteLine("Still {0} Member left ", m_WritingMemberWaitList.Count)
                    ' Listing the remaining members sits inside Try, so a failure while
                    ' enumerating only skips the log output.
                    Try

                        For Each tmpmember As String In m_WritingMemberWaitList
                            ConsoleWriteLine("Member : {0}", tmpmember)
                        Next
                    Catch ex As Exception
                    End Try

                Else
                    ConsoleWriteLine("Now ResumeLockOrUnLockToServer ")
                    m_WritingMemberWaitList = Nothing
                    ResumeLockOrUnLockToServer()
                End If

            End If

        End SyncLock
    End Sub

    ''' <summary>
    ''' Drains tmpfigArray by passing it to DoProcessFromNetwork on the UI thread.
    ''' </summary>
    Public Sub StreamRecvBuffProcss()
        If Not tmpfigArray Is Nothing Then
            If tmpfigArray.Count > 0 Then
                ConsoleWriteLine("StreamRecvBuffProcss {0}>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>", tmpfigArray.Count)

                ' Invoke is synchronous, so the whole list is processed on the UI thread before it
                ' is cleared below.
                If Me.InvokeRequired Then
                    Dim d As New DoProcess_Delegate(AddressOf DoProcessFromNetwork)
                    Me.Invoke(d, tmpfigArray)
                Else
                    DoProcessFromNetwork(tmpfigArray)
                End If

                tmpfigArray.Clear()
            End If
        End If

        ' Setting the field to Nothing makes the next StreamRecvBuffAdd start a fresh list.
        tmpfigArray = Nothing

    End Sub

    ''' <summary>
    ''' Performs the same drain as StreamRecvBuffProcss, but for tmpfigArray2, which
    ''' StreamRecvBuffAdd2 and StreamRecvBuffAdd3 fill, and it calls DoProcessFromNetwork with
    ''' IncSeq False.
    ''' </summary>
    Public Sub StreamRecvBuffProcss2()
        If Not tmpfigArray2 Is Nothing Then
            If tmpfigArray2.Count > 0 Then
                ConsoleWriteLine("StreamRecvBuffProcss2 {0}>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>", tmpfigArray2.Count)

                If Me.InvokeRequired Then
                    Dim d As New DoProcess_Delegate2(AddressOf DoProcessFromNetwork)
                    Me.Invoke(d, tmpfigArray2, False)
                Else
                    DoProcessFromNetwork(tmpfigArray2, False) 'Recv 될때 IncSeqNumber 가 증가되기 때문에 맨 마지막에 IncSeq는 False 이다.
                End If

                tmpfigArray2.Clear()
            End If
        End If

        tmpfigArray2 = Nothing

    End Sub

#End Region

#Region "Stream Recv Process"

    ''' <summary>
    ''' Applies a batch of received figures in order under recvSync. Each figure goes to DoProcess,
    ''' and the canvas, edit layer and text box are repainted once at the end of the batch.
    ''' </summary>
    Public Sub DoProcessFromNetwork(ByVal figArray As List(Of FigureMDI), Optional ByVal IncSeq As Boolean = True)

        ConsoleWriteLine("@@DoProcessFromNetwork START")

        ' recvSync keeps two batches from interleaving. m_bRecv is True only while figures are
        ' being applied.
        SyncLock recvSync
            Dim ret As Rectangle = Rectangle.Empty

            m_bRecv = True

            For Each _figMDI As FigureMDI In figArray
                ' While bDownloadBKFile is set, figures are parked in tmpfigArray instead of being
                ' applied, and they skip the sequence step and DoProcess.
                If bDownloadBKFile Then
                    If tmpfigArray Is Nothing Then
                        tmpfigArray = New List(Of FigureMDI)
                    End If
                    tmpfigArray.Add(_figMDI)
                    Continue For
                End If
                ' While a stream ack is awaited the sequence is left untouched. Otherwise it is
                ' set only when IncSeq is True.
                If m_bStreamAckWait Then
                Else
                    If IncSeq Then
                        SetSequence = 1
                    End If
                End If
                ret = DoProcess(_figMDI)


            Next

            m_bRecv = False

            ' One repaint covers the whole batch. During a drag the canvas is not invalidated;
            ' instead m_bStreamInvalidateNeed records that a repaint is still owed.
            If frmGr.picMain IsNot Nothing And frmGr.m_bDrag = False Then
                frmGr.picMain.Invalidate()
            End If
            If frmGr.picMain IsNot Nothing And frmGr.m_bDrag = True Then
                frmGr.m_bStreamInvalidateNeed = True
            End If
            If frmGr.picEditLayer.Visible Then
                frmGr.picEditLayer.Invalidate()
            End If
            If Not frmGr.RTB Is Nothing Then frmGr.RTB.Invalidate()

            ConsoleWriteLine("@@DoProcessFromNetwork END")


        End SyncLock

    End Sub

    ''' <summary>
    ''' Dispatches one received figure on its header's object type. Each branch hands it to the
    ''' matching drawing, eraser, image, file, audio, text, edit or page routine of frmGr or this
    ''' form. It returns a rectangle only from DrawAction and Rectangle.Empty in every other case.
    ''' </summary>
    Private Function DoProcess(ByVal _figMDI As FigureMDI) As Rectangle
        Dim tmp As PNFMSG_DocHeader = _figMDI.GetHeader

        Dim ObjType As Integer = tmp.GetObjType
        Dim ObjSubType As Integer = tmp.GetObjTypeSub
        Dim PageNum As Integer = tmp.GetPageNumber

        ' currentRecvId holds the sender of the figure being handled; the tool-selection and page
        ' branches below use it.
        currentRecvId = tmp.GetUserId
        Dim nOffSet As Integer = frmGr.GetOffSet
        ConsoleWriteLine(">>>Recv Stream Data First = {0} Mode = {1} {2} nSubMode={3}", m_bFirst, ObjType, GetModeName(ObjType), ObjSubType)

        ConsoleWriteLine(">>>CMD={0} pgNum={1} curOffset={2}", tmp.objCmd, PageNum, nOffSet)
        ConsoleWriteLine(">>>_header.canvasSize.GetPos.X={0} _header.canvasSize.GetPos.Y={1}", tmp.canvasSize.GetPos.X, tmp.canvasSize.GetPos.Y)
        Select Case ObjType
            Case 4, 5, 6
                Dim nRealThick As Single
                Dim nPreDiffThick As Single = 0.0F
                Dim nDiffThick As Single = 0.0F
                Dim ThickIdx As Integer = 0

                ' When RecvType has bit 64 set, the received thickness is mapped to the nearest
                ' index 0 to 5. The search walks upward until the gap to GetRealThick at the
                ' sender's canvas size grows, then steps back one. For example, gaps of 3, 1 and 2
                ' for indexes 0, 1 and 2 stop at index 2 and step back to 1.
                If (tmp.RecvType And 64) = 64 Then
                    ThickIdx = 0
                    For i As Integer = 0 To 5
                        nRealThick = CBizCom.GetRealThick(ThickIdx, New SizeF(tmp.canvasSize.GetPos.X, tmp.canvasSize.GetPos.Y))
                        nDiffThick = Math.Abs(_figMDI.GetBase.GetThick - nRealThick)
                        ConsoleWriteLine("thickIdx={4},figMDI.GetSelect.GetThick={0} _header.canvasSize.GetPos.X={1} _header.canvasSize.GetPos.Y={2} realthick={3}", _figMDI.GetBase.GetThick, tmp.canvasSize.GetPos.X, tmp.canvasSize.GetPos.Y, nRealThick, ThickIdx)
                        If nPreDiffThick < nDiffThick And ThickIdx > 0 Then
                            ThickIdx = ThickIdx - 1
                            Exit For
                        Else
                            nPreDiffThick = nDiffThick
                            ThickIdx = ThickIdx + 1
                        End If
                    Next
                    ' If every step narrowed the gap, ThickIdx ends at 6 and is clamped to 5.
                    If ThickIdx > 5 Then ThickIdx = 5
                    If ThickIdx < 0 Then ThickIdx = 0
                Else
                    ' Without bit 64 the received thickness is used as the index directly.
                    ThickIdx = _figMDI.GetBase.GetThick
                End If
                frmGr.SetRecvShape(tmp, _figMDI.GetBase, ThickIdx)

            ' For types 90 to 92, command 4 applies a tool selection through SelectAction. Any
            ' other command is drawn through DrawAction, and its rectangle is returned.
            Case 90, 91, 92

                If tmp.objCmd = 4 Then
                    Dim nRealThick As Single
                    Dim nPreDiffThick As Single = 0.0F
                    Dim nDiffThick As Single = 0.0F
                    Dim nThickIdx As Integer = 0
                    Dim figureColor As Color

                    ' This is the same nearest-thickness search as above, but it uses the
                    ' selection's thickness.
                    If (tmp.RecvType And 64) = 64 Then
                        nThickIdx = 0
                        For i As Integer = 0 To 5
                            nRealThick = CBizCom.GetRealThick(nThickIdx, New SizeF(tmp.canvasSize.GetPos.X, tmp.canvasSize.GetPos.Y))
                            nDiffThick = Math.Abs(_figMDI.GetSelect.GetThick - nRealThick)
                            ConsoleWriteLine("thickIdx={4},figMDI.GetSelect.GetThick={0} _header.canvasSize.GetPos.X={1} _header.canvasSize.GetPos.Y={2} realthick={3}", _figMDI.GetSelect.GetThick, tmp.canvasSize.GetPos.X, tmp.canvasSize.GetPos.Y, nRealThick, nThickIdx)
                            If nPreDiffThick < nDiffThick And nThickIdx > 0 Then
                                nThickIdx = nThickIdx - 1
                                Exit For
                            Else
                                nPreDiffThick = nDiffThick
                                nThickIdx = nThickIdx + 1
                            End If
                        Next
                        If nThickIdx > 5 Then nThickIdx = 5
                        If nThickIdx < 0 Then nThickIdx = 0

                        ' Type 91 keeps the line's RGB but takes its alpha from Htransparency. For
                        ' example, 0.5 gives CInt(127.5), which is 128 under banker's rounding.
                        If ObjType = 91 Then
                            figureColor = Color.FromArgb(CInt(Htransparency * 255), _figMDI.GetSelect.GetLIneColor.R, _figMDI.GetSelect.GetLIneColor.G, _figMDI.GetSelect.GetLIneColor.B)
                        Else
                            figureColor = _figMDI.GetSelect.GetLIneColor
                        End If

                    Else
                        nThickIdx = _figMDI.GetSelect.GetThick
                        figureColor = _figMDI.GetSelect.GetLIneColor
                    End If

                    SelectAction(ObjType, figureColor, nThickIdx, tmp.canvasSize.GetPos)

                    ' The sender's entry is removed before Add because Add would throw on a
                    ' duplicate key. The net effect is to reset that user's entry to False.
                    If m_Net_FirstDown.ContainsKey(currentRecvId) Then
                        m_Net_FirstDown.Remove(currentRecvId)
                    End If
                    m_Net_FirstDown.Add(currentRecvId, False)
                    ConsoleWriteLine("Pen Data Reve PEN SELECT nMode={0} cColor={1} thickIdx={2}", ObjType, figureColor, nThickIdx)
                Else
                    Return DrawAction(ClientState, ObjType, tmp, _figMDI)

                End If
            Case 12


                ' Subtype 41 applies an eraser stroke. Subtypes 93 to 95 with command 4 are
                ' ignored and return at once.
                If ObjSubType = 41 Then

                    Call frmGr.ReceiveEraserStroke(tmp, _figMDI.GetEraserStroke)
                    If m_bFirst Then
                        ConsoleWriteLine("First Data skip drawing")
                    Else
                        frmGr.ReDrawBitmap()
                    End If
                ElseIf ObjSubType = 93 Or ObjSubType = 94 Or ObjSubType = 95 Then
                    If tmp.objCmd = 4 Then
                        Return Rectangle.Empty
                    Else
                        frmGr.RecvDrawEraserCut(ClientState, ObjType, tmp, _figMDI)
                    End If
                    ' While m_bFirst is set the bitmap is not redrawn. Otherwise only a figure
                    ' with objCmdSub 3 on the page currently shown triggers a redraw.
                    If m_bFirst Then
                        ConsoleWriteLine("First Data skip drawing")
                    Else
                        If tmp.objCmdSub = 3 And tmp.pgNum = frmGr.BoardSave.OffSet Then
                            frmGr.ReDrawBitmap()
                        End If
                    End If
                End If
            Case 98, 99
                Dim _fileObj As PNFOBJ_File
                Dim TmpImage As Image
                Dim filePath As String

                _fileObj = _figMDI.GetFile
                ' For a background-image request, the file is read from the local Gallery\Note
                ' folder under the startup path instead of being downloaded.
                If tmp.objCmd.Equals(pnfSvrCommon.ePNFMessageType.PNF_MTYPE_REQBKIMG) Then
                    Dim noteDir As String = Path.GetFullPath(String.Format("{0}\Gallery\Note\", Application.StartupPath))
                    ' GetFullPath resolves any .. segments, so a URL that climbs out of the Note
                    ' folder fails the prefix check and is only logged.
                    filePath = Path.GetFullPath(String.Format("{0}\Gallery\Note\{1}", Application.StartupPath, _fileObj.GetUrl))
                    If filePath.StartsWith(noteDir, StringComparison.OrdinalIgnoreCase) Then
                        TmpImage = Image.FromFile(filePath)

                        ' A clone is passed on and the original is disposed, because
                        ' Image.FromFile keeps the file locked until the image it returned is
                        ' disposed.
                        frmGr.SetRecvBKImage(TmpImage.Clone, tmp.GetPageNumber, False)
                        TmpImage.Dispose()
                    Else
                        ConsoleWriteLine("Background image path outside gallery folder: {0}", _fileObj.GetUrl)
                    End If
                ElseIf m_bFirst Then
                    DownloadTempImageSync(_figMDI)

                Else
                    DownloadTempImageSync(_figMDI)
                End If
            Case 18

                Dim _fileObj As PNFOBJ_File = _figMDI.GetFile
                ' The endpoints arrive scaled by 1000 and are divided back with floating-point
                ' division. For example, 1500 becomes 1.5.
                Dim startPt As New PointF(_fileObj.GetStartPoint.X / 1000, _fileObj.GetStartPoint.Y / 1000)
                Dim EndPt As New PointF(_fileObj.GetEndPoint.X / 1000, _fileObj.GetEndPoint.Y / 1000)
                frmGr.SetRecvImage(tmp, startPt, EndPt)
                ' During the first data the image is fetched synchronously; later images use the
                ' asynchronous download.
                If m_bFirst Then
                    DownloadTempImageSync(_figMDI)
                Else
                    DownloadImageAsync2(_figMDI)
                End If

            Case 100
                LoadingProcessBarStart()
                Dim _fileObj As PNFOBJ_File = _figMDI.GetFile
                frmGr.DownloadTempFile(tmp.GetUserId, _fileObj.GetUrl)
            Case 101
                LoadingProcessBarStart()

                Dim _fileObj As PNFOBJ_File = _figMDI.GetAudio
                ' A URL of exactly not deletes the audio instead of downloading it. The progress
                ' bar is ended in both cases.
                If _fileObj.GetUrl.Equals("not") Then
                    frmGr.DeleteAudio()
                Else
                    frmGr.DownloadTempAudio(tmp.GetUserId, _fileObj.GetUrl)
                End If
                LoadingProcessBarEnd(False)
            Case 9
                Select Case ObjSubType
                    Case 9
                        frmGr.SetRecvTextInput(tmp, _figMDI.GetText)
                    Case 200

                        ' Subtype 200 carries HTML. ParseScrapbookHtml returns the converted text
                        ' and fills alignment, color, font name and size through ByRef arguments
                        ' before the text is applied.
                        Dim html As String = _figMDI.GetText.GetText
                        Dim align As Integer = 0
                        Dim TextColor As Color = Color.Black
                        Dim strFontname As String = ""
                        Dim strfontsize As Single = -1
                        Dim strAfterHtml As String

                        strAfterHtml = ParseScrapbookHtml(html, align, TextColor, strFontname, strfontsize)
                        ConsoleWriteLine("DoProcess ParseScrapbookHtml font={0} fsize={1} in html", strFontname, strfontsize)

                        _figMDI.GetText.SetFontColor = TextColor
                        _figMDI.GetText.SetAlign = align

                        _figMDI.GetText.SetText = strAfterHtml
                        ' Font name and size keep their starting values of empty and -1 unless the
                        ' parser sets them. Only changed values overwrite the text object's own.
                        If Not String.IsNullOrEmpty(strFontname) Then
                            _figMDI.GetText.SetFontName = strFontname

                        End If
                        If strfontsize > -1 Then
                            _figMDI.GetText.SetFontSize = strfontsize

                        End If
                        frmGr.SetRecvTextInput(tmp, _figMDI.GetText)

                End Select
            Case 71

                frmGr.SetRecvEditFigure(tmp, _figMDI.GetEdit)
            Case 97

                ' Every page command clears m_Net_FirstDown. All of them except clear and erase
                ' also reset m_bMarkerFirstDirection, and most re-check calibration from the
                ' action base.
                Select Case tmp.objCmd
                    Case pnfSvrCommon.ePNFMessageType.PNF_MTYPE_CLEARALL
                        m_Net_FirstDown.Clear()
                        AllClear(4)
                    Case pnfSvrCommon.ePNFMessageType.PNF_MTYPE_ERASEPAGE
                        m_Net_FirstDown.Clear()
                        AllClear(0)
                    Case pnfSvrCommon.ePNFMessageType.PNF_MTYPE_ADDPAGE
                        m_Net_FirstDown.Clear()
                        nDefaultBackground = _figMDI.GetActionBase.GetBgIndex
                        AddNote()
                        CheckReceiveCalibration(_figMDI.GetActionBase)
                        m_bMarkerFirstDirection = 0

                        ConsoleWriteLine("Add Page - UsrId : {0}", currentRecvId)
                    Case pnfSvrCommon.ePNFMessageType.PNF_MTYPE_DELPAGE
                        m_Net_FirstDown.Clear()
                        nDefaultBackground = _figMDI.GetActionBase.GetBgIndex
                        DelNote()
                        CheckReceiveCalibration(_figMDI.GetActionBase)
                        m_bMarkerFirstDirection = 0
                        ConsoleWriteLine("Del Page - UsrId : {0}", currentRecvId)
                    Case pnfSvrCommon.ePNFMessageType.PNF_MTYPE_PREVPAGE
                        m_Net_FirstDown.Clear()
                        PrevPage()
                        CheckReceiveCalibration(_figMDI.GetActionBase)
                        m_bMarkerFirstDirection = 0
                    Case pnfSvrCommon.ePNFMessageType.PNF_MTYPE_NEXTPAGE
                        m_Net_FirstDown.Clear()
                        NextPage()
                        CheckReceiveCalibration(_figMDI.GetActionBase)
                        m_bMarkerFirstDirection = 0
                    Case pnfSvrCommon.ePNFMessageType.PNF_MTYPE_SELPAGE
                        m_Net_FirstDown.Clear()
                        SetPage(PageNum)
                        CheckReceiveCalibration(_figMDI.GetActionBase)
                        m_bMarkerFirstDirection = 0

                    Case pnfSvrCommon.ePNFMessageType.PNF_MTYPE_PAGEDUP
                        m_Net_FirstDown.Clear()
                        nDefaultBackground = _figMDI.GetActionBase.GetBgIndex
                        DuplicateNote()
                        m_bMarkerFirstDirection = 0
                    Case pnfSvrCommon.ePNFMessageType.PNF_MTYPE_INSPAGE
                        m_Net_FirstDown.Clear()
                        nDefaultBackground = _figMDI.GetActionBase.GetBgIndex
                        ' Insert adds a note at the page offset currently shown, where AddNote
                        ' would otherwise be called without arguments.
                        AddNote(frmGr.BoardSave.OffSet, True)
                        CheckReceiveCalibration(_figMDI.GetActionBase)
                        m_bMarkerFirstDirection = 0
                        ConsoleWriteLine("Insert Page - UsrId : {0} PageIdx : {1}", currentRecvId, tmp.pgNum)
                    ' Acks are handled in StreamRecvBuffAdd, so nothing is done here.
                    Case pnfSvrCommon.ePNFMessageType.PNF_MTYPE_PAGEACK
                    Case pnfSvrCommon.ePNFMessageType.PNF_MTYPE_STREAMBLOCK
                        ' m_bStreamUnLock records that a block was received. The unblock handler
                        ' below forces the stream to end only when that flag is set, and then
                        ' clears it.
                        m_bStreamUnLock = True
                        MenuLockWithStreaming(GetUserTypeAttributeFromUsrType(GetUserType))
                        ShowToast(4000, CBizCom.PSMGetString(1608))
                    Case pnfSvrCommon.ePNFMessageType.PNF_MTYPE_STREAMUNBLOCK
                        If m_bStreamUnLock Then
                            StreamForceEnd()
                            ShowToast(4000, CBizCom.PSMGetString(1609))
                        End If
                        m_bStreamUnLock = False
                        MenuLockWithStreaming(GetUserTypeAttributeFromUsrType(GetUserType))
                    ' Pause and resume only show or hide the attention screen.
                    Case pnfSvrCommon.ePNFMessageType.PNF_MTYPE_PAUSESTREAM
                        ShowAttentionScreen(True)
                    Case pnfSvrCommon.ePNFMessageType.PNF_MTYPE_RESUMESTREAM
                        ShowAttentionScreen(False)
                End Select
                Return Rectangle.Empty
            Case Else
        End Select
        Return Rectangle.Empty
    End Function
#End Region


    ''' <summary>
    ''' Appends every figure, without filtering acks, to tmpfigArray2. It uses the same recvAckSync
    ''' lock as StreamRecvBuffAdd, and StreamRecvBuffProcss2 drains the list.
    ''' </summary>
    Public Sub StreamRecvBuffAdd2(ByVal figArray As List(Of FigureMDI))

        SyncLock recvAckSync

            ConsoleWriteLine("StreamRecvBuffAdd2 {0}>>>>>>>>>>>>>>>>>>>>>>>>>>>>>>", figArray.Count)
            For Each _figMDI As FigureMDI In figArray

                If tmpfigArray2 Is Nothing Then
                    tmpfigArray2 = New List(Of FigureMDI)

                End If

                tmpfigArray2.Add(_figMDI)

            Next

        End SyncLock
    End Sub


    ''' <summary>
    ''' Finds one recorded figure for a user on a given page from that user's StreamMediaItem in
    ''' m_rcdMID.
    ''' </summary>
    Public Function GetStaticStreamDataWPF(ByVal objType As Integer, ByVal objCmd As Integer, ByVal pgNum As Integer, Optional ByVal usrId As String = "") As FigureMDI
        Dim _figureMDI As FigureMDI = Nothing

        Dim figObjType As Integer
        Dim figCmd As Byte

        ' A user id with no recorded media, or a Nothing entry, clears PrivatePlayimgArray and
        ' returns Nothing.
        If Not m_rcdMID.ContainsKey(usrId) Then
            PrivatePlayimgArray.Clear()
            Return Nothing
        End If
        Dim m_rcd = CType(m_rcdMID(usrId), StreamMediaItem)

        If m_rcd Is Nothing Then
            PrivatePlayimgArray.Clear()
            Return Nothing
        End If

        ' The scan assumes sAllMedia is ordered by page: it returns Nothing at the first item that
        ' belongs to a later page.
        For idx As Integer = 0 To m_rcd.sAllMedia.Count - 1
            _figureMDI = m_rcd.sAllMedia.Item(idx)
            figObjType = _figureMDI.GetHeader.GetObjType
            figCmd = _figureMDI.GetHeader.objCmd

            If _figureMDI.GetHeader.pgNum = pgNum Then
                ' Eraser items match when objCmdSub equals objCmd, whatever objType was asked for,
                ' and sEndIndex is set to the position after the match; for example, a match at
                ' index 4 stores 5. Other items match on object type alone and leave sEndIndex
                ' unchanged.
                If figObjType = GetModeType(pnfBase.ePenMode.PNFMODE_ERASER) Then
                    If _figureMDI.GetHeader.objCmdSub = objCmd Then
                        m_rcd.sEndIndex = idx + 1
                        Return _figureMDI

                    End If
                Else
                    If figObjType = objType Then
                        Return _figureMDI
                    End If
                End If

            ElseIf _figureMDI.GetHeader.pgNum > pgNum Then
                Return Nothing
            End If
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' Does the same as StreamRecvBuffAdd2, appending every figure to tmpfigArray2 under
    ''' recvAckSync, but without the log line.
    ''' </summary>
    Sub StreamRecvBuffAdd3(ByVal figArray As List(Of FigureMDI))

        SyncLock recvAckSync

            For Each _figMDI As FigureMDI In figArray

                If tmpfigArray2 Is Nothing Then
                    tmpfigArray2 = New List(Of FigureMDI)

                End If

                tmpfigArray2.Add(_figMDI)
            Next
        End SyncLock
    End Sub

End Class
