' Builds and runs the main window: WinForms splitters hold four WPF panels through ElementHost,
' around a fill panel that holds the working surface. On load it sizes the window to the screen
' and attaches the WPF panels. It then opens or rebuilds the SQLite database, restores settings
' and lists, and starts pen and device handling. On closing it refuses while loading is flagged
' and asks before ending a live stream. It then saves settings to the registry and state to the
' database, shuts pen connections down, and closes the database last.
Imports OfficeMan
Imports BizCom
Imports System.IO
Imports PenRecognize
Imports Evernote.EDAM.Type
Imports System.Threading
Imports System.ComponentModel
Imports System.Web
Imports System.Data.SQLite
Imports Evernote.EDAM.Error
Imports System.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MDIParent1forWPF
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base disposal run even if disposing the component container throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MDIParent1forWPF))
        Me.Split_Menu_Others = New System.Windows.Forms.Splitter()
        Me.MenuElementHost = New System.Windows.Forms.Integration.ElementHost()
        Me.Split_With_NoteBook = New System.Windows.Forms.Splitter()
        Me.NoteBookElementHost = New System.Windows.Forms.Integration.ElementHost()
        Me.Split_With_View = New System.Windows.Forms.Splitter()
        Me.ViewMenuElementHost = New System.Windows.Forms.Integration.ElementHost()
        Me.Split_WorkPanel = New System.Windows.Forms.Splitter()
        Me.WorkMenuElementHost = New System.Windows.Forms.Integration.ElementHost()
        Me.GroundPanel = New System.Windows.Forms.Panel()
        Me.tmrWritingUser = New System.Windows.Forms.Timer(Me.components)
        Me.Split_Menu_Others.SuspendLayout()
        Me.Split_With_NoteBook.SuspendLayout()
        Me.Split_With_View.SuspendLayout()
        Me.Split_WorkPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Split_Menu_Others
        '
        Me.Split_Menu_Others.Controls.Add(Me.MenuElementHost)
        Me.Split_Menu_Others.Dock = System.Windows.Forms.DockStyle.Top
        Me.Split_Menu_Others.Location = New System.Drawing.Point(0, 0)
        Me.Split_Menu_Others.Margin = New System.Windows.Forms.Padding(0)
        Me.Split_Menu_Others.Name = "Split_Menu_Others"
        Me.Split_Menu_Others.Size = New System.Drawing.Size(1284, 36)
        Me.Split_Menu_Others.TabIndex = 9
        Me.Split_Menu_Others.TabStop = False
        '
        'MenuElementHost
        '
        Me.MenuElementHost.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MenuElementHost.Location = New System.Drawing.Point(0, 0)
        Me.MenuElementHost.Name = "MenuElementHost"
        Me.MenuElementHost.Size = New System.Drawing.Size(1284, 36)
        Me.MenuElementHost.TabIndex = 8
        Me.MenuElementHost.TabStop = False
        Me.MenuElementHost.Text = "ElementHost1"
        Me.MenuElementHost.Child = Nothing
        '
        'Split_With_NoteBook
        '
        Me.Split_With_NoteBook.Controls.Add(Me.NoteBookElementHost)
        Me.Split_With_NoteBook.Location = New System.Drawing.Point(0, 36)
        Me.Split_With_NoteBook.Margin = New System.Windows.Forms.Padding(0)
        Me.Split_With_NoteBook.MinExtra = 0
        Me.Split_With_NoteBook.MinSize = 45
        Me.Split_With_NoteBook.Name = "Split_With_NoteBook"
        Me.Split_With_NoteBook.Size = New System.Drawing.Size(270, 826)
        Me.Split_With_NoteBook.TabIndex = 10
        Me.Split_With_NoteBook.TabStop = False
        '
        'NoteBookElementHost
        '
        Me.NoteBookElementHost.Dock = System.Windows.Forms.DockStyle.Left
        Me.NoteBookElementHost.Location = New System.Drawing.Point(0, 0)
        Me.NoteBookElementHost.Margin = New System.Windows.Forms.Padding(0)
        Me.NoteBookElementHost.Name = "NoteBookElementHost"
        Me.NoteBookElementHost.Size = New System.Drawing.Size(270, 826)
        Me.NoteBookElementHost.TabIndex = 0
        Me.NoteBookElementHost.TabStop = False
        Me.NoteBookElementHost.Text = "ElementHost2"
        Me.NoteBookElementHost.Child = Nothing
        '
        'Split_With_View
        '
        Me.Split_With_View.Controls.Add(Me.ViewMenuElementHost)
        Me.Split_With_View.Location = New System.Drawing.Point(270, 36)
        Me.Split_With_View.Margin = New System.Windows.Forms.Padding(0)
        Me.Split_With_View.MinExtra = 0
        Me.Split_With_View.MinSize = 45
        Me.Split_With_View.Name = "Split_With_View"
        Me.Split_With_View.Size = New System.Drawing.Size(270, 826)
        Me.Split_With_View.TabIndex = 10
        Me.Split_With_View.TabStop = False
        '
        'ViewMenuElementHost
        '
        Me.ViewMenuElementHost.Dock = System.Windows.Forms.DockStyle.Right
        Me.ViewMenuElementHost.Location = New System.Drawing.Point(0, 0)
        Me.ViewMenuElementHost.Margin = New System.Windows.Forms.Padding(0)
        Me.ViewMenuElementHost.Name = "ViewMenuElementHost"
        Me.ViewMenuElementHost.Size = New System.Drawing.Size(270, 826)
        Me.ViewMenuElementHost.TabIndex = 1
        Me.ViewMenuElementHost.TabStop = False
        Me.ViewMenuElementHost.Text = "ElementHost3"
        Me.ViewMenuElementHost.Child = Nothing
        '
        'Split_WorkPanel
        '
        Me.Split_WorkPanel.Controls.Add(Me.WorkMenuElementHost)
        Me.Split_WorkPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.Split_WorkPanel.Location = New System.Drawing.Point(540, 36)
        Me.Split_WorkPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.Split_WorkPanel.MinSize = 0
        Me.Split_WorkPanel.Name = "Split_WorkPanel"
        Me.Split_WorkPanel.Size = New System.Drawing.Size(744, 79)
        Me.Split_WorkPanel.TabIndex = 11
        Me.Split_WorkPanel.TabStop = False
        '
        'WorkMenuElementHost
        '
        Me.WorkMenuElementHost.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WorkMenuElementHost.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.WorkMenuElementHost.Location = New System.Drawing.Point(0, 0)
        Me.WorkMenuElementHost.Margin = New System.Windows.Forms.Padding(0)
        Me.WorkMenuElementHost.Name = "WorkMenuElementHost"
        Me.WorkMenuElementHost.Size = New System.Drawing.Size(744, 79)
        Me.WorkMenuElementHost.TabIndex = 0
        Me.WorkMenuElementHost.TabStop = False
        Me.WorkMenuElementHost.Text = "ElementHost4"
        Me.WorkMenuElementHost.Child = Nothing
        '
        'GroundPanel
        '
        Me.GroundPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.GroundPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.GroundPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroundPanel.Location = New System.Drawing.Point(540, 115)
        Me.GroundPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.GroundPanel.Name = "GroundPanel"
        Me.GroundPanel.Size = New System.Drawing.Size(744, 747)
        Me.GroundPanel.TabIndex = 2
        '
        'MDIParent1forWPF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1284, 862)
        Me.Controls.Add(Me.GroundPanel)
        Me.Controls.Add(Me.Split_WorkPanel)
        Me.Controls.Add(Me.Split_With_View)
        Me.Controls.Add(Me.Split_With_NoteBook)
        Me.Controls.Add(Me.Split_Menu_Others)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(870, 450)
        Me.Name = "MDIParent1forWPF"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Miralix"
        Me.Split_Menu_Others.ResumeLayout(False)
        Me.Split_With_NoteBook.ResumeLayout(False)
        Me.Split_With_View.ResumeLayout(False)
        Me.Split_WorkPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' The four WPF controls below are created in ResizeLoadMainForm and only then set as the
    ''' ElementHost children, which InitializeComponent leaves as Nothing.
    ''' </summary>
    Friend MainMenuStripControl1 As MainMenuStripControl
    Friend WithEvents MenuElementHost As System.Windows.Forms.Integration.ElementHost
    Friend WithEvents Split_Menu_Others As System.Windows.Forms.Splitter
    Friend BookPanelControl As DropBoxPanelControl
    Friend WithEvents NoteBookElementHost As System.Windows.Forms.Integration.ElementHost
    Friend WithEvents Split_With_NoteBook As System.Windows.Forms.Splitter
    Friend ViewPanelControl1 As ViewPanelControl
    Friend WithEvents ViewMenuElementHost As System.Windows.Forms.Integration.ElementHost
    Friend WithEvents Split_With_View As System.Windows.Forms.Splitter
    Friend WorkPanelControl1 As WorkPanelControl
    Friend WithEvents WorkMenuElementHost As System.Windows.Forms.Integration.ElementHost
    Friend WithEvents Split_WorkPanel As System.Windows.Forms.Splitter
    Friend WithEvents GroundPanel As System.Windows.Forms.Panel
    Friend WithEvents tmrWritingUser As System.Windows.Forms.Timer

#Region "Control members"
    Public WithEvents frmGr As frmGround
#End Region

#Region "Variables"
    Public m_frmLoading As frmloadingCircled2
    Public m_frmLoadingProgress As frmloadingProgress
    Public m_frmLoading2 As frmloading2
    ''' <summary>
    ''' Shared, so every instance of the form uses this one event; it starts unsignaled.
    ''' </summary>
    Public Shared allDone As New ManualResetEvent(False)
    'Loading End 확인
    Public m_bCheckVersion As Boolean
    Public m_bLoading As Boolean
    Public m_bInit As Boolean
    Private m_bFirstLaunching As Boolean
    Public m_bDropBox As Boolean
#End Region 'Variables

#Region "Property"
    Dim myWinState As FormWindowState
    Dim bLoadApplication As Boolean
    Dim socketClient As New ObvanorSocket
    Dim m_ObvanorLoginInfo As ObvanorLoginInfoData
    Dim WithEvents ConnectTimer As System.Timers.Timer

    Dim bResetLoadingProgress, bResetLoading, lockManualReset As ManualResetEvent
    Dim recvSync, recvAckSync, ImgDownLock As String
    Dim m_nDrawCount As Integer
    Dim m_penPt As New PNFOBJ_PenMov
    Dim m_clientInfoWindow As ObvanorClientInfo
    Public m_WritingMemberWaitList As ArrayList

    Dim nRecvLineCount As Integer
    Dim currentFigId As UInteger

    'View Element Position 
    Dim nNoteMaxWidth, nViewMaxWidth, nWorkMaxHeight, nMenuMaxHeight As Integer
    Dim m_nTaskBarStatus As Integer '0-normal 1-minimize
    Dim DeviceConnectMsg As Boolean
    Private m_PenLooking As frmPenLooking
    Private m_GetViewer As frmGetViewer
    Private m_NeworkLooking As frmNetworkLooking

#End Region 'Property

#Region "SocketClient"
    Private BUFFER_SIZE As Integer
    Private DefaultTimeout As Integer
#End Region

    ''' <summary>
    ''' Runs in a fixed order: gate checks, saving form state, pen and import shutdown, database
    ''' writes, and finally CloseDB, so the database is still open for every write before it.
    ''' </summary>
    Protected Overrides Sub OnClosing(e As CancelEventArgs)
        ConsoleWriteLine("MDI Closing")

        ' Load clears this flag near its end; until then any close request is cancelled.
        If bLoadApplication Then
            e.Cancel = True
            Return
        End If

        ' During a live stream the user confirms in an OK/Cancel box, and Cancel keeps the window
        ' open.
        If m_bStreamConnect = True Then
            Dim result As System.Windows.Forms.DialogResult = ShowObvanorMsgBoxOkCancel(CBizCom.PSMGetString(1314))

            If System.Windows.Forms.DialogResult.Cancel = result Then
                e.Cancel = True
                Return
            End If
        End If


        ' Settings are saved before the network is dropped and the send thread is stopped; any
        ' exception here is ignored so closing goes on.
        Try
            SaveProperty()
            frmGr.SaveProperty()
            ' The streaming branch marks the ground form modified and disconnects before saving
            ' the send queue; only the non-streaming branch calls CheckModifySave(True).
            If True = m_bStreamConnect Then
                frmGr.m_bModified = True
                socketClient.DisConnect_Network(50)
                frmGr.SaveOnenoteSendArrDB()
                frmGr.ThreadOnenoteStop()
            Else
                frmGr.SaveOnenoteSendArrDB()
                frmGr.ThreadOnenoteStop()
                Call frmGr.CheckModifySave(True)
            End If
        Catch enfe As Exception
        End Try

        ' When only bConnectObvanor is set, this waits for bPenConnect to turn True, at most 30 ×
        ' 100 ms = 3 seconds, then goes on either way.
        Dim nCount As Integer = 0
        If True = bPenConnect Or True = bConnectObvanor Then
            Do While (bPenConnect = False And nCount < 30)
                nCount = nCount + 1
                Thread.Sleep(100)
            Loop

            ' A running import is stopped before the pen is disconnected.
            If bImporting = True Then
                DoImportStop()
            End If

            If bPenConnect = True Then
                Try
                    OnDisconnect(1)
                Catch
                End Try
            End If
        End If
        ' The HID reset is attempted on every close, whether or not a pen was connected, and
        ' errors are ignored.
        Try
            ConsoleWriteLine("Closing... All pen thread.")
            PHCResetHID()
        Catch
        End Try


        If Not m_frmLoading Is Nothing Then
            LoadingProcessBarEnd(False)
        End If

        ' These inserts need the open database, so CloseDB below must stay after them; the
        ' temporary Pages folder under Documents is then deleted with all its contents.
        Try
            SqliteHelper.InsertSyncListDataTable(SyncList)
            SqliteHelper.InsertEverSyncListDataTable(EverSyncList)
            Dim strTempTempFilePath As String = String.Format("{0}\_PNF_WORKTEMP\Pages", Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments))
            If System.IO.Directory.Exists(strTempTempFilePath) Then
                System.IO.Directory.Delete(strTempTempFilePath, True)
            End If
        Catch
        End Try

        ' Outside any Try, so a failure here propagates; MyBase.OnClosing comes last so Closing
        ' handlers run after all cleanup.
        SqliteHelper.CloseDB()
        MyBase.OnClosing(e)
    End Sub


    ''' <summary>
    ''' Returns without writing anything if GetRegistryKey fails; otherwise each SetValue overwrites
    ''' the stored value.
    ''' </summary>
    Public Sub SaveProperty()
        Dim regkey As Microsoft.Win32.RegistryKey = Nothing
        If Not GetRegistryKey(regkey, False) Then
            Return
        End If

        regkey.SetValue("Version", m_bCheckVersion)
        regkey.SetValue("SavePath", CBizCom.DEFAULT_PATH)
        ' PenPosMargin and PenDelay are always written as the constants 15 and 1, not taken from
        ' any state.
        regkey.SetValue("PenPosMargin", 15)
        regkey.SetValue("PenDelay", 1)
        regkey.SetValue("ObvanorModelCodeLast", ObvanorModelCodeLast)

        ' Each of the three manual work-area rectangles (H, V, PEN) is stored as four separate
        ' values: top, left, width, height.
        regkey.SetValue("WORKAREA_MANUAL_TOP_H", WORKAREA_RECT_MANUAL_LAST_H.Top)
        regkey.SetValue("WORKAREA_MANUAL_LEFT_H", WORKAREA_RECT_MANUAL_LAST_H.Left)
        regkey.SetValue("WORKAREA_MANUAL_WIDTH_H", WORKAREA_RECT_MANUAL_LAST_H.Width)
        regkey.SetValue("WORKAREA_MANUAL_HEIGHT_H", WORKAREA_RECT_MANUAL_LAST_H.Height)
        regkey.SetValue("WORKAREA_MANUAL_TOP_V", WORKAREA_RECT_MANUAL_LAST_V.Top)
        regkey.SetValue("WORKAREA_MANUAL_LEFT_V", WORKAREA_RECT_MANUAL_LAST_V.Left)
        regkey.SetValue("WORKAREA_MANUAL_WIDTH_V", WORKAREA_RECT_MANUAL_LAST_V.Width)
        regkey.SetValue("WORKAREA_MANUAL_HEIGHT_V", WORKAREA_RECT_MANUAL_LAST_V.Height)
        regkey.SetValue("WORKAREA_MANUAL_TOP_PEN", WORKAREA_RECT_MANUAL_LAST_PEN.Top)
        regkey.SetValue("WORKAREA_MANUAL_LEFT_PEN", WORKAREA_RECT_MANUAL_LAST_PEN.Left)
        regkey.SetValue("WORKAREA_MANUAL_WIDTH_PEN", WORKAREA_RECT_MANUAL_LAST_PEN.Width)
        regkey.SetValue("WORKAREA_MANUAL_HEIGHT_PEN", WORKAREA_RECT_MANUAL_LAST_PEN.Height)
        regkey.SetValue("DefaultPaperSize", gDefaultWorkAreaTypeForSP)
        regkey.SetValue("BoardHPaperSize", gDefaultWorkAreaTypeForSM_H)
        regkey.SetValue("BoardVPaperSize", gDefaultWorkAreaTypeForSM_V)

        regkey.SetValue("SmartMakerStationPosition", SmartMakerStationPosition) 'SmartMakerStaionPosition LEFT/RIGHT
        regkey.SetValue("ProxyIP", ProxyIP)
        regkey.SetValue("ProxyPort", ProxyPort)
        regkey.SetValue("ProxyUserName", ProxyUserName)
        regkey.SetValue("ProxyUserPswd", ProxyUserPswd)
        regkey.SetValue("ProxyUseOn", ProxyUseOn)
        regkey.SetValue("LoginDomain", LoginDomain)
        ' Closing the key releases the handle obtained above.
        regkey.Close()
    End Sub

    ''' <summary>
    ''' Scales the designer size down to the primary screen's working area, with 1920 as the
    ''' reference width. For example, a 1600-pixel-wide area gives fHRatio = 1600 / 1920 ≈ 0.833, so
    ''' the 1284-pixel width becomes 1070.
    ''' </summary>
    Private Sub ResizeLoadMainForm()
        Dim fHRatio As Double
        Dim fVRatio As Double
        Dim nDefaultWidth As Int32 = 1920
        Dim nDefaultHeight As Int32 = 1080
        Dim rectDesktop As System.Drawing.Rectangle = Screen.PrimaryScreen.WorkingArea
        If rectDesktop.Width >= nDefaultWidth Then
            fHRatio = 1
        Else
            fHRatio = Convert.ToDouble(rectDesktop.Width / nDefaultWidth)
        End If

        If rectDesktop.Height >= 1040 Then
            fVRatio = 1
        Else
            fVRatio = Convert.ToDouble(rectDesktop.Height / nDefaultHeight)
        End If

        ' Created before the resize and attached to their hosts only after the window has its
        ' final size.
        Me.MainMenuStripControl1 = New MainMenuStripControl
        Me.BookPanelControl = New DropBoxPanelControl
        Me.ViewPanelControl1 = New ViewPanelControl
        Me.WorkPanelControl1 = New WorkPanelControl

        ' Assigning a Double to the Integer Width and Height rounds it to the nearest whole pixel.
        Me.Width = Me.Width * fHRatio
        Me.Height = Me.Height * fVRatio
        ' Centres the window in the working area; with the example above, Left = 800 - 535 = 265.
        Me.Left = rectDesktop.Width / 2 - Me.Width / 2
        Me.Top = rectDesktop.Height / 2 - Me.Height / 2
        Me.MenuElementHost.Child = Me.MainMenuStripControl1
        Me.WorkMenuElementHost.Child = Me.WorkPanelControl1
        Me.ViewMenuElementHost.Child = Me.ViewPanelControl1
        Me.NoteBookElementHost.Child = Me.BookPanelControl
    End Sub


    Private Sub MDIParent1forWPF_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        ConsoleWriteLine("MDIParent1forWPF_Disposed")
    End Sub

    Private Sub MDIParent1forWPF_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ConsoleWriteLine("MDIParent1forWPF Key Up {0}", e.KeyCode)
    End Sub

    ''' <summary>
    ''' An empty save path is filled first, and the folder is created; if it had to be created, this
    ''' counts as a first launch. The WPF panels are then attached and the database opened. Data and
    ''' lists are restored and pen and device handling started, with bLoadApplication cleared before
    ''' the pen setup.
    ''' </summary>
    Private Sub MDIParent1forWPF_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim bFirstLaunching As Boolean = False
        ' An empty save path falls back to Documents\PNF\Miralix\SaveFile. Creating that folder
        ' is what marks a first launch.
        If True = String.IsNullOrEmpty(CBizCom.DEFAULT_PATH) Then
            CBizCom.DEFAULT_PATH = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\PNF\Miralix\SaveFile"
        End If

        If False = Directory.Exists(CBizCom.DEFAULT_PATH) Then
            Directory.CreateDirectory(CBizCom.DEFAULT_PATH)
            bFirstLaunching = True
        End If


        ' Must run before anything touches the WPF panels, since WorkPanelControl1,
        ' MainMenuStripControl1 and BookPanelControl are created inside it.
        ResizeLoadMainForm()

        ' If the first CreateDB(False) fails, the database is closed and RenameDB is called, then
        ' CreateDB(True) is tried; its failure, or any exception in this block, counts as a
        ' database failure.
        Dim bDBFailed As Boolean = False
        Try
            LoadProperty()
            SetFormGround()
            SetHandle()
            If False = SqliteHelper.CreateDB(False) Then
                SqliteHelper.CloseDB()
                SqliteHelper.RenameDB()
                bDBFailed = False
            End If
            If False = SqliteHelper.CreateDB(True) Then
                bDBFailed = True
            End If
        Catch ex As Exception
            ConsoleWriteLine(ex.Message)
            bDBFailed = True
        End Try
        ' Without a database the process ends at once with exit code 0, before any further setup.
        If True = bDBFailed Then
            Environment.Exit(0)
        End If

        DropboxWorkFolderRecoverProcess()
        DeleteFileMatchDB()
        ClearCache()
        SetEventProperty()
        AutoSaveReloadProcess()
        SqliteHelper.UpdateOldMeetingData()
        'old starting ---
        BookRefresh_BroadCasts(False, String.Empty)
        BookRefresh_DI(False, String.Empty)
        BookRefresh()
        'Code Model에 따른 설정변경
        If True = bFirstLaunching Then
            ' Only on first launch: closes the splash form found by name among the open forms,
            ' brings this window forward and shows tutorial step 0.
            For Each frm As Form In Application.OpenForms
                If frm.Name = "MiralixSplash" Then
                    frm.Close()
                    Exit For
                End If
            Next

            Me.Activate()

            Me.Focus()
            Me.BringToFront()
            ShowTutorial(0)
        End If

        ' Only Case 4 has a body. Codes 999, 2 and 3 match empty cases, and any other code matches
        ' nothing, so calibration is set up here for code 4 alone.
        Select Case ObvanorModelCodeLast
            Case 999
            Case 2
            Case 3
            Case 4
                ChangeCaliMenuItemToObvanorModel(ObvanorModelCodeLast, SmartMakerStationPosition)
                WORKAREA_RECT_CURRENT = WORKAREA_RECT_DEFAULT

                SetCaliWorkArea(WORKAREA_RECT_CURRENT, False)

                SetCaliWorkAreaChecked(GetDefaultWorkAreaType(False), False)
                WorkPanelControl1.MenuToolBar.SetCaliWorkAreaChecked(GetDefaultWorkAreaType(False))
        End Select

        RefreshMoveNote()

        ' m_bInit is True only while OpenInitFile runs and again only while the update-menu check
        ' below runs.
        m_bInit = True

        frmGr.OpenInitFile(True)

        m_bInit = False
        DefaultFitPage()
        If Not frmGr Is Nothing Then
            SetThick(frmGr.m_PenThick)
        Else
            SetThick(1)
        End If

        'New ---
        'Update 폴더가 있다면 지운다
        If Directory.Exists(CBizCom.DEFAULT_PATH & "\Update") Then
            ' The Update folder is deleted on a separate thread so Load does not wait for it.
            Dim DeleteThread As New Thread(New ThreadStart(AddressOf DeleteUpdataFolder))
            DeleteThread.Start()
        End If

        m_bInit = True
        ' m_bCheckVersion is the value SaveProperty writes as Version; when it is False the update
        ' menu is selected.
        If True = m_bCheckVersion Then

        Else
            MainMenuStripControl1.SelectUpdateMenu()
        End If
        m_bInit = False

        frmGr.SetInitVisible(True)

        'true 일때 펜디바이스 스캔
        PenMode()


        SqliteHelper.SelectSyncListDataTable()
        SqliteHelper.SelectEverSyncListDataTable()
        ' The OneNote sign-in that frmOneNote stored, and its send queue that OnClosing stored.
        g_OneNoteUsrID = SqliteHelper.SelectOneNoteTableByUsrId()
        g_OneNoteUsrName = SqliteHelper.SelectOneNoteTableByUsrName()
        g_OneNoteNotebookId = SqliteHelper.SelectOneNoteTargetNoteBookId()
        ' Counts as signed in whenever a non-empty user id was stored; only then are the saved
        ' queue and target book restored.
        bOnenoteLogin = g_OneNoteUsrID <> ""
        If bOnenoteLogin Then
            frmGr.LoadOnenoteSendArrDB()
            frmGr.SetOneNoteRunBook()
        End If
        BookPanelControl.SetGridMax()

        ' From this point OnClosing no longer cancels close requests.
        bLoadApplication = False

        RefreshAllCount()
        ' The pen control is created before the receive and draw handles of the ground form and
        ' its picture box are handed over.
        CreatePenControll()
        Call SetReciveHandle(frmGr.Handle)
        Call SetDrawHandle(frmGr.picMain.Handle)
        Set_UndoRedoUI()
        CheckTutorial()
        Me.Focus()

        ' With no file opened, deferedAction runs from a System.Timers.Timer on a thread-pool
        ' thread. It fires every 500 ms while AutoReset stays at its default True.
        If String.IsNullOrEmpty(frmGr.m_szOPenFileName) Then
            Dim nRefeshTimer As New System.Timers.Timer(500)
            AddHandler nRefeshTimer.Elapsed, AddressOf deferedAction
            nRefeshTimer.Start()
        Else
            ' The invite stream runs on a foreground STA thread, so the process stays alive until
            ' JoinInviteStreaming returns.
            If True = m_bInviteStream Then
                Dim threadInviteStream As Thread
                threadInviteStream = New Thread(AddressOf JoinInviteStreaming)
                threadInviteStream.IsBackground = False
                threadInviteStream.SetApartmentState(ApartmentState.STA)
                threadInviteStream.Start()
            End If
        End If

        ' DeviceConnectMsg is set before the toolbar update and the device search that follow.
        DeviceConnectMsg = True
        WorkPanelControl1.MenuToolBar.ConnectObvanorSmartPen(True, "999")
        FindDevice()
        PowerSaveOff()
        Me.Focus()
    End Sub

End Class
