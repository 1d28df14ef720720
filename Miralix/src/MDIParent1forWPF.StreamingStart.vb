' Partial form code that drives the streaming session: it records login details, prepares a
' broadcast book, shows the participant window, and sends lock or unlock requests to writing
' members. SavePrepareNetWork fills m_ObvanorLoginInfo, and PrePareStartNetwork then reads it to
' build or reuse the broadcast book before ShowClientInfo ends the loading bar. SendLockOrUnLock
' runs the per-user sends on a worker thread and, for a lock, blocks on lockManualReset until
' ResumeLockOrUnLockToServer sets it or ten seconds pass. Several methods queue UI work with
' BeginInvoke or a WPF Dispatcher so that they can be called from non-UI threads.
Imports System.Threading

Partial Public Class MDIParent1forWPF
    Inherits System.Windows.Forms.Form

#Region "Variables"
#End Region

#Region "Control Functions"
    ''' <summary>
    ''' Shows a popup with an empty rectangle that only carries a message. From another thread,
    ''' BeginInvoke queues Show and returns without waiting for it.
    ''' </summary>
    Public Sub ShowGeneralToastMsg(ByVal szGeneralMsg As String)
        Dim station As frmStationPopUp = New frmStationPopUp(Me, Rectangle.Empty)
        station.m_szGenernalMsg = szGeneralMsg
        If Me.InvokeRequired Then
            Me.BeginInvoke(New MethodInvoker(AddressOf station.Show))
        Else
            station.Show()
        End If
    End Sub
    ''' <summary>
    ''' Shows the station popup at rect only when the pen is connected, no import is running,
    ''' networking has not started and the broadcast panel is not current; position is not read.
    ''' </summary>
    Public Sub ShowDevicePosition(ByVal rect As Rectangle, ByVal position As Integer)
        Dim n1 As Integer

        If bPenConnect = False OrElse bImporting Then
            n1 = 0
        Else
            n1 = 1
        End If
        ' Mixes Integer and Boolean And: True becomes -1, so when n1 = 1 and both conditions hold,
        ' 1 And -1 And -1 = 1 and the popup is shown; any False gives 0.
        If (n1 And ((Not m_bStartNetworking)) And ((nCurrentNotePanel <> Select_Collection.BroadCast))) <> 0 Then
            Dim station As frmStationPopUp = New frmStationPopUp(Me, rect)
            If Me.InvokeRequired Then
                Me.BeginInvoke(New MethodInvoker(AddressOf station.Show))
            Else
                station.Show()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the same gate as ShowDevicePosition but shows the popup modally and disposes it when
    ''' the dialog closes.
    ''' </summary>
    Public Sub ShowDevicePositionInit(ByVal rect As Rectangle)
        Dim n1 As Integer

        If bPenConnect = False OrElse bImporting Then
            n1 = 0
        Else
            n1 = 1
        End If
        If (n1 And ((Not m_bStartNetworking)) And ((nCurrentNotePanel <> Select_Collection.BroadCast))) <> 0 Then
            ' Invoke is used rather than BeginInvoke so that this call waits for the dialog to
            ' close before End Using disposes station.
            Using station As frmStationPopUp = New frmStationPopUp(Me, rect)
                Dim type As WorkAreaType = GetWorkAreaType(rect)
                Select Case type
                    ' For these paper sizes with ObvanorModelCode 4 the dialog is shown and the
                    ' method returns at once. Every other case falls through to the same modal
                    ' show below.
                    Case WorkAreaType.LETTER, WorkAreaType.A4, WorkAreaType.A5, WorkAreaType.B5, WorkAreaType.B6
                        If ObvanorModelCode = 4 Then
                            If Me.InvokeRequired Then
                                Me.Invoke(New MethodInvoker(Sub() station.ShowDialog()))
                            Else
                                station.ShowDialog()
                            End If

                            Exit Sub
                        End If
                End Select

                If Me.InvokeRequired Then
                    Me.Invoke(New MethodInvoker(Sub() station.ShowDialog()))
                Else
                    station.ShowDialog()
                End If
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Scans the network interfaces and stops at the first one that is up. Each interface checked
    ''' before it is logged with its status.
    ''' </summary>
    Public Sub AddressChangedCallback(ByVal sender As Object, ByVal e As EventArgs)
        Dim isAvailable As Boolean = False
        Dim nics() As System.Net.NetworkInformation.NetworkInterface
        nics = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
        For Each nic As System.Net.NetworkInformation.NetworkInterface In nics
            If nic.OperationalStatus = System.Net.NetworkInformation.OperationalStatus.Up Then
                isAvailable = True
                Exit For
            End If

            ConsoleWriteLine("{0} is {1}", nic.Name, nic.OperationalStatus)
        Next

    End Sub
    Public Sub ChangeCurrentNoteTitle(ByVal sTitle As String, ByVal sFilePath As String)

    End Sub
    ''' <summary>
    ''' Blocks the calling thread for one second, then queues SelectLockInvite on the toolbar's
    ''' dispatcher at ApplicationIdle priority, so it runs after pending higher-priority UI work.
    ''' </summary>
    Public Sub JoinInviteStreaming()
        Thread.Sleep(1000)
        WorkPanelControl1.MenuToolBar.Dispatcher.BeginInvoke(
            New Action(Sub() WorkPanelControl1.MenuToolBar.SelectLockInvite()),
            System.Windows.Threading.DispatcherPriority.ApplicationIdle, Nothing)
    End Sub
    ''' <summary>
    ''' Creates the login data object on first use, and on each call overwrites every listed field
    ''' with the new values.
    ''' </summary>
    Public Sub SavePrepareNetWork(ByVal sId As String, ByVal sUsrName As String, ByVal sGroupPwd As String, ByVal nUserType As Integer, ByVal nState As Integer, ByVal sTitle As String, ByVal bPaper As Boolean, ByVal targetPath As String, ByVal sImgPath As String, ByVal nSelectedIndexes As List(Of Integer), ByVal sStreamName As String)
        If m_ObvanorLoginInfo Is Nothing Then
            m_ObvanorLoginInfo = New ObvanorLoginInfoData()
        End If
        m_ObvanorLoginInfo.SetUserID = sId
        m_ObvanorLoginInfo.SetUserName = sUsrName
        m_ObvanorLoginInfo.SetGroupPwd = sGroupPwd
        m_ObvanorLoginInfo.SetUserType = nUserType
        m_ObvanorLoginInfo.SetState = nState
        m_ObvanorLoginInfo.SetTitle = sTitle
        m_ObvanorLoginInfo.IsPaper = bPaper
        m_ObvanorLoginInfo.SetTargetPath = targetPath
        m_ObvanorLoginInfo.SetUserImgPath = sImgPath
        m_ObvanorLoginInfo.SetSelectedIndexes = nSelectedIndexes
        m_ObvanorLoginInfo.SetStreamName = sStreamName
    End Sub
    ''' <summary>
    ''' Reads m_ObvanorLoginInfo, so SavePrepareNetWork must run first.
    ''' </summary>
    Public Sub PrePareStartNetwork()
        ' Resets the upload state so that only the branches below can turn uploading back on.
        m_bUploadFile = False
        m_sUploadFilePath = String.Empty

        Dim sCurTitle = m_ObvanorLoginInfo.GetTitle
        Dim sTargetPath = m_ObvanorLoginInfo.GetTargetPath

        ' On a restart the title is used unchanged. For example, title "Math" gives
        ' DEFAULT_PATH\BroadCasts\Math.lol2.
        If m_bStreamRestart Then
            Dim sNewFileName As String = String.Format("{0}\{1}\{2}.lol2",
                                      CBizCom.DEFAULT_PATH,
                                      "BroadCasts",
                                      sCurTitle)
            ConsoleWriteLine("1=====================frmGr.m_szOPenFileName = {0}", frmGr.m_szOPenFileName)
            ' User type 0 keeps the open pages; other types close them and save the board first.
            If Not GetUserType = 0 Then
                frmGr.CloseAllPage(True)
                frmGr.PushBoardSave()
            End If
            ConsoleWriteLine("2=====================frmGr.m_szOPenFileName = {0}", frmGr.m_szOPenFileName)
            m_sUploadFilePath = sNewFileName
            frmGr.SetStreamingInfo(m_ObvanorLoginInfo.GetUserID, m_ObvanorLoginInfo.GetGroupPwd, m_ObvanorLoginInfo.GetUserName, m_ObvanorLoginInfo.GetUserType,
                                   m_sUploadFilePath, m_sCode, m_sCookie, m_ObvanorLoginInfo.IsPaper, m_ObvanorLoginInfo.GetStreamName)
            ConsoleWriteLine("3=====================frmGr.m_szOPenFileName = {0}", frmGr.m_szOPenFileName)
            ' Removes older books of this stream with the same join code, but keeps the file at
            ' sNewFileName.
            DeleteStreamDupBook(sNewFileName)

            ' After a restart, upload is enabled only for user type 100 on a local server.
            If m_ObvanorLoginInfo.GetUserType = 100 And IsLocalServer() Then
                m_bUploadFile = True
            End If
        Else

            ' A new session passes the title through CheckFileNameToChange before building the
            ' path, so the book name can differ from the stored title.
            sCurTitle = CheckFileNameToChange(sCurTitle, False, "BroadCasts")
            Dim sNewFileName As String = String.Format("{0}\{1}\{2}.lol2",
                                      CBizCom.DEFAULT_PATH,
                                      "BroadCasts",
                                      sCurTitle)
            ConsoleWriteLine("Broadcast book path ={0}", sNewFileName)

            ' The bar started here is ended by ShowClientInfo at the end of this method.
            LoadingProcessBarStart()

            CheckModifySave()

            ' The current book path and the page offset are captured before the pages are closed,
            ' because state 2 copies from them afterwards.
            Dim sCurrentBookPath = BookPanelControl.GetCurrentCollectionPath()
            Dim nSaveOffSet = frmGr.BoardSave.OffSet
            frmGr.CloseAllPage(False)
            ' NewBroadcast adds the session's page: the new book's empty page goes.
            frmGr.BoardSave.DeleteAllPage()

            BroadCastVisible(True)

            DeleteStreamDupBook(sNewFileName)
            ' Socket handling is paused while the broadcast book is rebuilt and saved, and resumed
            ' once it is saved.
            SetSocketPause = True
            BookPanelControl.AddFileViewItem_Broadcast(sCurTitle, True)
            frmGr.NewBroadcast(sCurTitle, m_ObvanorLoginInfo.IsPaper)

            ' The stored target becomes the new book. The local sTargetPath still holds the source
            ' path read before this.
            m_ObvanorLoginInfo.SetTargetPath = sNewFileName
            ' States 1 and 3 copy the selected pages from the earlier target path. State 2 copies
            ' the page at the saved offset from the book that was open. Any other state, or an
            ' empty source path, copies nothing and leaves upload off.
            Select Case m_ObvanorLoginInfo.GetState
                Case 1, 3
                    If Not String.IsNullOrEmpty(sTargetPath) Then
                        frmGr.BroadCast_CopyPage(sCurTitle, sTargetPath, m_ObvanorLoginInfo.GetSelectedIndexes)
                        m_bUploadFile = True
                    End If
                Case 2
                    If Not String.IsNullOrEmpty(sCurrentBookPath) Then
                        sTargetPath = sCurrentBookPath
                        m_ObvanorLoginInfo.Clear()
                        m_ObvanorLoginInfo.SetSelectedIndex = nSaveOffSet
                        frmGr.BroadCast_CopyPage(sCurTitle, sTargetPath, m_ObvanorLoginInfo.GetSelectedIndexes)
                        m_bUploadFile = True
                    End If
            End Select
            m_sUploadFilePath = sNewFileName
            frmGr.SetStreamingInfo(m_ObvanorLoginInfo.GetUserID, m_ObvanorLoginInfo.GetGroupPwd, m_ObvanorLoginInfo.GetUserName, m_ObvanorLoginInfo.GetUserType,
                                   sNewFileName, m_sCode, m_sCookie, m_ObvanorLoginInfo.IsPaper, m_ObvanorLoginInfo.GetStreamName)
            frmGr.SaveFileToBroadcast(sNewFileName, True)
            SetSocketPause = False
        End If

        ' Runs on both branches and ends the loading bar. In the restart branch no bar was started
        ' by this method.
        ShowClientInfo()

    End Sub
    ''' <summary>
    ''' Finds broadcast books of the current stream other than sFileFullPathTemp whose inner
    ''' book.lol carries the current join code, and hands them to the broadcast list for deletion.
    ''' </summary>
    Public Sub DeleteStreamDupBook(ByVal sFileFullPathTemp As String)
        Dim sBroadcastPath = String.Format("{0}\{1}",
                                          CBizCom.DEFAULT_PATH,
                                          "BroadCasts")
        ' Stream name "Room" gives the pattern "Room*.lol2", which matches "Room.lol2" and any
        ' file name that starts with Room.
        Dim sStreamBroadCastName As String = String.Format("{0}*.lol2", m_ObvanorLoginInfo.GetStreamName)

        Dim infoPath As String = ""
        Dim tempPath As String = ""
        Dim moveFolder As String = ""
        Dim myFileList As ArrayList = New ArrayList()
        Dim archiver As ComponentAce.Compression.ZipForge.ZipForge = New ComponentAce.Compression.ZipForge.ZipForge()
        For Each _fullBookFileName As String In
        IO.Directory.GetFiles(sBroadcastPath, sStreamBroadCastName)
            If Not _fullBookFileName = sFileFullPathTemp Then
                Try
                    ' Each book is unzipped into BroadCasts\Temp, and the folder of the last
                    ' stored entry becomes the place to look for info.lol.
                    archiver.FileName = _fullBookFileName ' initialize ZIP file name
                    archiver.UnicodeFilenames = True ' use Unicode file names
                    archiver.Zip64Mode = ComponentAce.Compression.Archiver.Zip64Mode.Never
                    archiver.OpenArchive(IO.FileMode.Open) ' open the archive
                    archiver.BaseDir = sBroadcastPath + "\Temp"
                    archiver.ExtractFiles("*.*")
                    moveFolder = sBroadcastPath + "\Temp\" + archiver.Current.StoredPath
                    archiver.CloseArchive()
                    ' Close the archive
                Catch aex As ComponentAce.Compression.Archiver.ArchiverException

                    archiver.CloseArchive()
                End Try

                ' info.lol is itself an archive. It is unzipped into an info folder next to it so
                ' that book.lol can be read.
                infoPath = moveFolder + "\info.lol"
                Try
                    archiver.FileName = infoPath ' initialize ZIP file name
                    archiver.UnicodeFilenames = True ' use Unicode file names
                    archiver.Zip64Mode = ComponentAce.Compression.Archiver.Zip64Mode.Never
                    archiver.OpenArchive(IO.FileMode.Open) ' open the archive
                    archiver.BaseDir = IO.Path.GetDirectoryName(infoPath) + "\info"
                    archiver.ExtractFiles("*.*")

                    archiver.CloseArchive()
                    ' Close the archive
                Catch aex As ComponentAce.Compression.Archiver.ArchiverException

                    archiver.CloseArchive()
                End Try

                infoPath = IO.Path.GetDirectoryName(infoPath) + "\info\book.lol"

                Try
                    Using objReader As New System.IO.StreamReader(infoPath)
                        Dim sLine As String = Nothing
                        sLine = objReader.ReadToEnd
                        ' The book counts as a duplicate when its text has the same joinCode and
                        ' either has no StreamIP or has the StreamIP equal to this user type's
                        ' login domain.
                        If sLine.Contains(String.Format("""joinCode"":""{0}""", m_sCode)) Then
                            If sLine.Contains("""StreamIP"":") Then
                                If sLine.Contains(String.Format("""StreamIP"":""{0}""", GetLoginDomain(m_ObvanorLoginInfo.GetUserType))) Then
                                    myFileList.Add(_fullBookFileName)
                                End If
                            Else
                                myFileList.Add(_fullBookFileName)
                            End If
                        End If
                    End Using
                Catch e As Exception
                    ConsoleWriteLine("The file could not be read:")
                    ConsoleWriteLine(e.Message)
                End Try
                Try
                    ' The Temp folder is deleted after each book so that the next extraction
                    ' starts empty. A failure to delete is ignored.
                    System.IO.Directory.Delete(String.Format("{0}\{1}\Temp", CBizCom.DEFAULT_PATH, "BroadCasts"), True)
                Catch ex As Exception

                End Try
            End If
        Next


        ' The delete call is made only when at least one duplicate was found.
        If myFileList.Count > 0 Then
            BookPanelControl.BroadCastList.DeleteStreamDupFile(myFileList)
        End If
        myFileList.Clear()
    End Sub
    ''' <summary>
    ''' Asks for participant info and, on an "ok" reply, replaces the client info window and locks
    ''' the menu for the host. Every path ends the loading bar.
    ''' </summary>
    Public Sub ShowClientInfo()
        bMakeWorkLeftPageNum = False
        bMakeWorkRightPageNum = False
        Dim dsUserInfo As DataSet = GetParticipantInfo()

        ' Ends the bar started by the caller before returning early.
        If dsUserInfo Is Nothing Then
            ConsoleWriteLine("Login Error - meetinginfo error")
            LoadingProcessBarEnd(False)
            Exit Sub
        End If
        Dim userinfo As DataTable = dsUserInfo.Tables("mint")
        If userinfo IsNot Nothing Then
            ' Reads only the first row of the "mint" table, so the table must have at least one
            ' row.
            Dim str As String = CStr(userinfo.Rows(0)("rtn"))
            Select Case str
                Case "ok"
                    ' Any earlier window is closed before a new one is made, so only one client
                    ' info window stays open.
                    If m_clientInfoWindow IsNot Nothing Then
                        m_clientInfoWindow.Close()
                        m_clientInfoWindow = Nothing
                    End If
                    m_sGroupPassWord = GetCurrentJoinPwd
                    m_clientInfoWindow = New ObvanorClientInfo
                    m_clientInfoWindow.SetOwnerHandle(Me)
                    m_clientInfoWindow.SetClientInfo(dsUserInfo.Tables("usrinfo"), m_ObvanorLoginInfo.GetUserID, m_ObvanorLoginInfo.GetUserImgPath, m_ObvanorLoginInfo.GetUserName, 3, False, GetCurrentStreamName)
                    SetOwner(Me, m_clientInfoWindow)
                    m_clientInfoWindow.Show()
                    If Me.InvokeRequired Then
                        ' From another thread the host menu lock is queued on the UI thread rather
                        ' than run directly.
                        Me.BeginInvoke(New MDIFUNCTION_Delegate(AddressOf MenuLockWithStreaming), UserTypeAttribute.Host)
                    Else
                        MenuLockWithStreaming(UserTypeAttribute.Host)
                    End If
                Case "Else"
            End Select
        End If
        ' Logs the join code in three groups of three, so m_sCode needs at least nine characters.
        ' "123456789" logs as "123 - 456 - 789".
        ConsoleWriteLine("Code : {0} - {1} - {2}", m_sCode.Substring(0, 3), m_sCode.Substring(3, 3), m_sCode.Substring(6, 3))
        LoadingProcessBarEnd(False)
    End Sub
    ''' <summary>
    ''' Queues the cloud-list visibility change at DataBind priority and returns before it is
    ''' applied.
    ''' </summary>
    Public Sub BroadCastVisible(ByVal bVisible As Boolean)
        BookPanelControl.Dispatcher.BeginInvoke(New Action(Sub() BookPanelControl.BroadCastList.VisibleCloudList(bVisible)),
                                                System.Windows.Threading.DispatcherPriority.DataBind, Nothing)
    End Sub
    Public Sub OpenBroadCastFileSelect(ByVal filePath As String)
        BookPanelControl.BroadCastList.OpenFileSelectAll(filePath)
        UnSelectedNoteBook(Select_Collection.BroadCast)
    End Sub

    ''' <summary>
    ''' Runs on the worker thread from SendLockOrUnLock. The Byte arrives through Thread.Start and
    ''' is sent with each lock request.
    ''' </summary>
    Private Sub SendLockToServer(ByVal _nextAction As Byte)
        ConsoleWriteLine("SendLockOrUnLockToServer {0} Writing User Exists..", m_WritingMemberWaitList.Count)
        Try

            ' An exception for one user is logged and the loop goes on to later users in the
            ' list.
            For Each sUserId As String In m_WritingMemberWaitList
                ' A failure for one user is logged and does not stop the sends to the users after
                ' it.
                Try
                    SendClientState(sUserId, UserStateAttribute.LockRequest, _nextAction)
                Catch ex As Exception
                    ConsoleWriteLine("SendLockToServer {0} : {1}", sUserId, ex.Message)
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SendUnLockToServer(ByVal _nextAction As Byte)
        Try

            For Each sUserId As String In m_WritingMemberWaitList
                Try
                    SendClientState(sUserId, UserStateAttribute.UnLockRequest, _nextAction)
                Catch ex As Exception
                    ConsoleWriteLine("SendUnLockToServer {0} : {1}", sUserId, ex.Message)
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stops the timer on its first tick, so each Start gives a single tick.
    ''' </summary>
    Private Sub tmrWritingUser_Tick(sender As Object, e As EventArgs) Handles tmrWritingUser.Tick
        tmrWritingUser.Stop()
    End Sub

    Public Sub ResumeLockOrUnLockToServer()
        ConsoleWriteLine("ResumeLockOrUnLockToServer")
        ' Releases the WaitOne in SendLockOrUnLock. The flag stays set until that method calls
        ' Reset.
        lockManualReset.[Set]()
    End Sub
    Public Function SocketRecvRunCheck() As Boolean
        ' Both operands are always evaluated, because Boolean And does not short-circuit.
        Return m_bStreamConnect And socketClient.m_bReceiving
    End Function
    Public Sub SendLockOrUnLock(ByVal bLock As Boolean)
        ' &HFF is the default next action, and an empty user id means every write member.
        SendLockOrUnLock(bLock, &HFF, "")
    End Sub
    Public Sub SendLockOrUnLock(ByVal bLock As Boolean, ByVal _nextAction As Byte)
        SendLockOrUnLock(bLock, _nextAction, "")
    End Sub
    Public Sub SendLockOrUnLock(ByVal bLock As Boolean, ByVal usrId As String)
        SendLockOrUnLock(bLock, &HFF, usrId)
    End Sub
    ''' <summary>
    ''' Does nothing when m_bAllRead is set. Otherwise it sends lock or unlock requests to one user
    ''' or to all write members, and then takes a snapshot.
    ''' </summary>
    Public Sub SendLockOrUnLock(ByVal bLock As Boolean, ByVal _nextAction As Byte, ByVal usrId As String)
        If m_bAllRead Then Exit Sub
        If String.IsNullOrEmpty(usrId) Then
            ' The list is copied, so later changes to the window's write members do not change the
            ' list that the worker is sending to.
            m_WritingMemberWaitList = New ArrayList(m_clientInfoWindow.WriteMemberIDs)
        Else
            m_WritingMemberWaitList = New ArrayList()
            m_WritingMemberWaitList.Add(usrId)
        End If

        Dim thrd As Thread
        If bLock Then
            thrd = New Thread(AddressOf SendLockToServer)
        Else
            thrd = New Thread(AddressOf SendUnLockToServer)
        End If

        ' The Byte is boxed to Object for Thread.Start and handed to the worker.
        thrd.Start(_nextAction)

        Dim bWaited As Boolean
        ' Only a lock waits for an answer. An unlock starts its thread and goes straight on to the
        ' snapshot.
        If bLock Then
            ConsoleWriteLine("Lock or unlock thread hold...")
            m_bStreamAckWait = True
            If socketClient.m_bReceiving Then
                ConsoleWriteLine("socketClient.m_bReceiving=========DANGER")
                ' While the socket is still receiving, the modal frmDelayDummy is shown again and
                ' again. Each time it closes, the flag is checked again.
                Do While socketClient.m_bReceiving
                    ConsoleWriteLine("socketClient.m_bReceiving=========DANGER")
                    My.Forms.frmDelayDummy.ShowDialog()
                Loop
            End If
            ' Waits up to 10000 ms, which is ten seconds, for ResumeLockOrUnLockToServer to set
            ' the event.
            bWaited = lockManualReset.WaitOne(10000)
            If bWaited Then
                ConsoleWriteLine("lockManualReset return true")
            Else
                ConsoleWriteLine("lockManualReset return false")
                If Me.m_WritingMemberWaitList IsNot Nothing AndAlso Me.m_WritingMemberWaitList.Count > 0 Then
                    For Each sId As String In m_WritingMemberWaitList
                        ConsoleWriteLine("User {0} lag....", sId)
                    Next

                    ' On timeout, once the sender thread has finished, the waiting list is
                    ' dropped and set to Nothing. The next SendLockOrUnLock call builds a new one.
                    thrd.Join()
                    Me.m_WritingMemberWaitList.Clear()
                    Me.m_WritingMemberWaitList = Nothing
                End If
            End If
            ' The event is reset so that the next lock blocks again, whether this wait succeeded
            ' or timed out.
            lockManualReset.Reset()
            ConsoleWriteLine("Lock or unlock thread reset...")

            ' Buffered stream data is processed and first-down state is cleared before the
            ' ack-wait flag is lowered.
            Me.StreamRecvBuffProcss()
            m_Net_FirstDown.Clear()
            m_bStreamAckWait = False
        End If

        frmGr.SnapShot(False, False, True, True)

    End Sub
    Public Sub RedrawCanvasAfterFirstRecv()
        frmGr.BoardSave.DeleteCache()
        frmGr.ReDrawBitmap(True)
        RefreshPreview()
        frmGr.picMain.Invalidate()
        ConsoleWriteLine("RedrawCanvasAfterFirstRecv")
    End Sub
    ''' <summary>
    ''' Marks networking as started, which also stops ShowDevicePosition popups, starts the loading
    ''' bar, and passes the user details to the socket client before it connects. Drag and drop on
    ''' the board is then turned off.
    ''' </summary>
    Public Sub Start_Network(ByVal sUserId As String, ByVal sGroupPwd As String, ByVal sGroupId As String, ByVal nUserType As Integer, ByVal sUserName As String, ByVal sUserImgPath As String, ByVal sUserLocalImgPath As String)
        m_bRecv = False
        m_bStartNetworking = True
        LoadingProcessBarStart()
        socketClient.SetClientInfo(sUserId, sGroupPwd, sGroupId, nUserType, sUserName, sUserImgPath)
        socketClient.Start_Network()
        frmGr.ChangeAllowDrop(False)
    End Sub
#End Region
End Class
