Imports System.IO
Imports System.Threading
Imports BizCom

Partial Public Class MDIParent1forWPF
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
        ' Set until Load has finished, so that OnClosing refuses an early close.
        bLoadApplication = True
        bResetLoading = New ManualResetEvent(False)
        bResetLoadingProgress = New ManualResetEvent(False)
        lockManualReset = New ManualResetEvent(False)
        socketClient.SetOwnerHandler(Me)
        recvSync = "recvSync"
        recvAckSync = "recvAckSync"
        ImgDownLock = "ImgDownLock"
        ' The locale first, before the panels are made: a first start writes the system's language,
        ' which makes the Settings key that the options and the panels read.
        GetLocale()
        ' The save path chosen in the options is needed before Load checks it.
        Dim regkey As Microsoft.Win32.RegistryKey = Nothing
        If GetRegistryKey(regkey, True) Then
            CBizCom.DEFAULT_PATH = CStr(regkey.GetValue("SavePath", CBizCom.DEFAULT_PATH))
            regkey.Close()
        End If
    End Sub

#Region "Start-up"
    ''' <summary>
    ''' Reads back what SaveProperty wrote. Missing values keep the defaults of the fields.
    ''' </summary>
    Public Sub LoadProperty()
        Network_LoadProperty()
        Dim regkey As Microsoft.Win32.RegistryKey = Nothing
        If Not GetRegistryKey(regkey, True) Then
            Return
        End If

        m_bCheckVersion = CBool(regkey.GetValue("Version", m_bCheckVersion))
        ObvanorModelCodeLast = CInt(regkey.GetValue("ObvanorModelCodeLast", ObvanorModelCodeLast))
        WORKAREA_RECT_MANUAL_LAST_H = ReadRect(regkey, "H", WORKAREA_RECT_MANUAL_LAST_H)
        WORKAREA_RECT_MANUAL_LAST_V = ReadRect(regkey, "V", WORKAREA_RECT_MANUAL_LAST_V)
        WORKAREA_RECT_MANUAL_LAST_PEN = ReadRect(regkey, "PEN", WORKAREA_RECT_MANUAL_LAST_PEN)
        gDefaultWorkAreaTypeForSP = CInt(regkey.GetValue("DefaultPaperSize", gDefaultWorkAreaTypeForSP))
        gDefaultWorkAreaTypeForSM_H = CInt(regkey.GetValue("BoardHPaperSize", gDefaultWorkAreaTypeForSM_H))
        gDefaultWorkAreaTypeForSM_V = CInt(regkey.GetValue("BoardVPaperSize", gDefaultWorkAreaTypeForSM_V))
        ' What the options dialog writes (frmOption WriteRegistry).
        sAttachQuality = CStr(regkey.GetValue("AttachQuality", sAttachQuality))
        nSMThick = CInt(regkey.GetValue("SMThick", nSMThick))
        nSPPosition = CInt(regkey.GetValue("SPPosition", nSPPosition))
        nDIPaperSize = CType(CInt(regkey.GetValue("DIPaperSize", nDIPaperSize)), WorkAreaType)
        gDefaultWorkAreaTypeForSM_DI_H = CInt(regkey.GetValue("DIBoardHPaperSize", gDefaultWorkAreaTypeForSM_DI_H))
        nDIBoardVPaperSize = CInt(regkey.GetValue("DIBoardVPaperSize", nDIBoardVPaperSize))
        bDIAlert = CBool(regkey.GetValue("DIAlert", bDIAlert))
        bDINewPage = CBool(regkey.GetValue("DIDetectPage", bDINewPage))
        bDIDeleteMemory = CBool(regkey.GetValue("DIDeleteMemory", bDIDeleteMemory))
        bShowCursor = CBool(regkey.GetValue("ShowCursor", bShowCursor))
        bAllowMouseDrawWithPen = CBool(regkey.GetValue("AllowMouseDrawWithPen", bAllowMouseDrawWithPen))
        nAutoSaveTime = CInt(regkey.GetValue("AutoSaveTime", nAutoSaveTime))
        SmartMakerStationPosition = CInt(regkey.GetValue("SmartMakerStationPosition", SmartMakerStationPosition))
        LoginDomain = CStr(regkey.GetValue("LoginDomain", LoginDomain))
        regkey.Close()
    End Sub

    Private Function ReadRect(ByVal regkey As Microsoft.Win32.RegistryKey, ByVal sSuffix As String, ByVal rect As Rectangle) As Rectangle
        Return New Rectangle(CInt(regkey.GetValue("WORKAREA_MANUAL_LEFT_" & sSuffix, rect.Left)), CInt(regkey.GetValue("WORKAREA_MANUAL_TOP_" & sSuffix, rect.Top)),
                             CInt(regkey.GetValue("WORKAREA_MANUAL_WIDTH_" & sSuffix, rect.Width)), CInt(regkey.GetValue("WORKAREA_MANUAL_HEIGHT_" & sSuffix, rect.Height)))
    End Function

    ''' <summary>
    ''' The canvas lives inside GroundPanel as a child form.
    ''' </summary>
    Private Sub SetFormGround()
        frmGr = New frmGround()
        frmGr.TopLevel = False
        frmGr.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        frmGr.Dock = DockStyle.Fill
        GroundPanel.Controls.Add(frmGr)
        frmGr.Show()
        ' The canvas starts with a new book of one page, sized to the default work area.
        frmGr.CloseAllPage()
        frmGr.SetInitWorkSheet()
    End Sub

    ''' <summary>
    ''' Hands every panel the owners it works through.
    ''' </summary>
    Private Sub SetHandle()
        frmGr.SetOwnerHandle(Me)
        MainMenuStripControl1.SetOwnerHandle(Me, frmGr, ViewPanelControl1, WorkPanelControl1)
        WorkPanelControl1.MenuToolBar.SetOwnerHandle(Me, frmGr, BookPanelControl, ViewPanelControl1, WorkPanelControl1)
        WorkPanelControl1.DrawToolBar.SetOwnerHandle(frmGr, MainMenuStripControl1)
        ViewPanelControl1.SetOwnerHandle(Me)
        ViewPanelControl1.ThumnailsListControl1.SetOwnerHandle(Me, frmGr)
        BookPanelControl.SetOwnerHandle(Me, frmGr)
    End Sub

    ''' <summary>
    ''' Joins the handlers of this form to the panels and the canvas.
    ''' </summary>
    Private Sub SetEventProperty()
        AddHandler BookPanelControl.NoteBookListView.FilePathTreeView.MouseDoubleClick, AddressOf BookPanelControl_MouseDoubleClickEvent
        AddHandler BookPanelControl.ImportFileList.FilePathTreeView.MouseDoubleClick, AddressOf BookPanelControl_MouseDoubleClickEventDI
        AddHandler BookPanelControl.BroadCastList.FilePathTreeView.MouseDoubleClick, AddressOf BookPanelControl_MouseDoubleClickEventBroadcast
    End Sub

    ''' <summary>
    ''' Folders that a Dropbox reset keeps are made again when missing.
    ''' </summary>
    Public Sub DropboxWorkFolderRecoverProcess()
        For Each sFolder As String In {"Conflict", "Sound", "Imports", "BroadCasts"}
            Directory.CreateDirectory(CBizCom.DEFAULT_PATH & "\" & sFolder)
        Next
    End Sub

    ''' <summary>
    ''' Books left in the auto-save folder by a session that did not close are put back in place of
    ''' the saved copies, then the folder is cleared.
    ''' </summary>
    Private Sub AutoSaveReloadProcess()
        Dim sAutoSave As String = CBizCom.GetAutoSaveDir()
        For Each sFile As String In Directory.GetFiles(sAutoSave)
            File.Copy(sFile, CBizCom.DEFAULT_PATH & "\" & Path.GetFileName(sFile), True)
        Next
        Directory.Delete(sAutoSave, True)
    End Sub

    Public Sub ShowTutorial(ByVal nType As Integer)
        Dim tutorial As New frmTutorial()
        tutorial.tutType = CType(nType, frmTutorial.EnumTutType)
        tutorial.frmMDI = Me
        tutorial.ShowDialog(Me)
        tutorial.Dispose()
    End Sub

    ''' <summary>
    ''' The tutorial of the last used pen model is shown once, the first time that model is met.
    ''' </summary>
    Private Sub CheckTutorial()
        Dim nType As Integer
        Select Case ObvanorModelCodeLast
            Case 2 : nType = EnumTutType.SP1
            Case 3 : nType = EnumTutType.SP2
            Case 4 : nType = EnumTutType.SM
            Case Else : Return
        End Select
        Dim regkey As Microsoft.Win32.RegistryKey = Nothing
        If GetRegistryKey(regkey, False) Then
            Dim bShown As Boolean = CBool(regkey.GetValue("Tutorial" & nType, False))
            regkey.SetValue("Tutorial" & nType, True)
            regkey.Close()
            If Not bShown Then ShowTutorial(nType)
        End If
    End Sub

    ''' <summary>
    ''' Runs once, 500 ms after start-up left the board without a file: the blank board is saved
    ''' as a new book, the save that OpenInitFile(True) put off.
    ''' </summary>
    Private Sub deferedAction(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Dim tmr As System.Timers.Timer = CType(sender, System.Timers.Timer)
        tmr.Stop()
        tmr.Dispose()
        Me.BeginInvoke(New MethodInvoker(AddressOf frmGr_SaveNewFileByUser))
    End Sub
#End Region

#Region "Panels"
    Public Sub LoadingProcessBarEnd(ByVal bForce As Boolean)
        Dim frm As frmloadingCircled2 = m_frmLoading
        If frm Is Nothing Then
            Return
        End If
        m_frmLoading = Nothing
        frm.Dispatcher.Invoke(New Action(AddressOf frm.Close))
        If frmGr IsNot Nothing Then
            frmGr.m_ReadQThreadPause = False
        End If
    End Sub

    Public Sub ResizeDrawArea()
        If frmGr Is Nothing Then
            Return
        End If
        ' frmGr follows GroundPanel by docking; the page is fitted again to the new size.
        WorkPanelControl1.MenuToolBar.Dispatcher.BeginInvoke(New Action(AddressOf WorkPanelControl1.MenuToolBar.RefreshZoom))
    End Sub

    Public Sub NoteExpand()
        BookPanelControl.NoteExpand()
    End Sub

    Public Sub ViewExpand()
        ViewPanelControl1.ViewExpand()
    End Sub

    Public Sub OpenDIFileSelect(ByVal filePath As String)
        BookPanelControl.ImportFileList.OpenFileSelectAll(filePath)
        UnSelectedNoteBook(Select_Collection.DI)
    End Sub

    Public Sub LoadToolTip()
        MainMenuStripControl1.LoadToolTip(False)
        WorkPanelControl1.LoadToolTip(False)
        ViewPanelControl1.LoadToolTip(False)
        ViewPanelControl1.ThumnailsListControl1.LoadToolTip(False)
        BookPanelControl.NoteBookListView.LoadToolTip(False)
        BookPanelControl.ImportFileList.LoadToolTip(False)
        BookPanelControl.BroadCastList.LoadToolTip(False)
    End Sub

    Public Function CheckModifySave() As Boolean
        Return frmGr.CheckModifySave(True)
    End Function

    Public Sub ChangeImportVisible(ByVal bVisible As Boolean)
        BookPanelControl.ChangeImportVisible(bVisible)
    End Sub

    Public Sub ChangeNewImportVisible(ByVal bVisible As Boolean)
        BookPanelControl.Dispatcher.Invoke(New Action(Sub() BookPanelControl.ChangeNewImportVisible(bVisible)))
    End Sub

    Private Sub RefreshPreviewThumbnails()
        ThumbnailsListClear()
        ViewPanelControl1.ThumnailsListControl1.NoteRefresh()
    End Sub

    Private Sub RefreshBookAndView()
        BookRefresh()
        BookRefresh_DI(False, String.Empty)
        RefreshPreview()
        LoadingProcessBarEnd(False)
    End Sub

    Public Sub Start_Auto_Onenote()
        ' The push thread calls this just before it ends (on an expired access token, among others), so the
        ' stored refresh token gets a new access token and the new thread starts a second later.
        Dim restart As New Thread(Sub()
                                      Thread.Sleep(1000)
                                      Dim sAccess As String = "", sRefresh As String = SqliteHelper.SelectOneNoteTableByrefreshtoken()
                                      If OnenoteAPI.GetRefreshToken(sRefresh, sAccess, sRefresh) Then
                                          SqliteHelper.InsertOneNoteTable(g_OneNoteUsrName, OnenoteAPI.GetClientId(), OnenoteAPI.GetClientSecret(), sAccess, sRefresh, g_OneNoteUsrID)
                                      End If
                                      frmGr.ThreadOnenoteStart()
                                  End Sub)
        restart.IsBackground = True
        restart.Start()
    End Sub
#End Region

#Region "Streaming"
    ''' <summary>
    ''' The login box signs the user in as owner or participant; on success the stream book is
    ''' prepared and the connection started.
    ''' </summary>
    Public Sub StartStreamingLogin(ByVal nUserType As Integer)
        Dim login As New ObvanorLogInBox(nUserType, Me)
        If login.ShowDialog() = True Then
            SavePrepareNetWork(login.GetUserID, login.GetUserName, login.GetGroupPwd, nUserType, login.GetState, login.GetNotePath, login.IsPaper,
                               login.GetTargetPath, login.GetUserLocalImgPath, login.GetSelectedIndex, login.GetNotePath)
            Start_Network(login.GetUserID, login.GetGroupPwd, m_sCode, nUserType, login.GetUserName, login.GetUserImgPath, login.GetUserLocalImgPath)
            PrePareStartNetwork()
        End If
    End Sub
#End Region

#Region "Device Pen"
    ''' <summary>
    ''' Search thread: connects to the given port, or to the port that a search finds. The connect
    ''' timer reports a failure when the pen does not answer in time.
    ''' </summary>
    Private Sub ConnectPen(Optional ByVal port As Object = Nothing)
        Dim nPort As Integer = If(port Is Nothing, -1, CInt(port))
        ConnectingTimerStart(10000)
        If nPort < 0 Then
            nPort = PortSearch()
        End If
        If nPort < 0 OrElse Not OnConnect(nPort) Then
            ConnectingTimerEnd()
            DeviceConnectFail()
        Else
            frmGr.ThreadReadQStart()
        End If
    End Sub

    Private Sub DisConnectPen()
        If bImporting Then
            DoImportStop()
        End If
        ConnectingTimerEnd()
        OnDisconnect(0)
        bPenConnect = False
        bConnectObvanor = False
        PenLookingClose()
        ChangeConnectVisible(Nothing)
        MouseFlagDisable()
    End Sub

    Private Sub ChangeConnectVisible(ByVal state As Object)
        WorkPanelControl1.PenConnect_Change_Icon(bPenConnect)
        MainMenuStripControl1.PenConnectMenu.IsEnabled = Not bPenConnect
    End Sub

    Private Sub DoImportStop()
        BookPanelControl.Dispatcher.Invoke(New Action(AddressOf BookPanelControl.ImportStopImpl))
    End Sub

    Private Sub MouseFlagDisable()
        frmGr.MouseFlagDisable()
    End Sub
#End Region

End Class
