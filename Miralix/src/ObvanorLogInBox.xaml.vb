' Shows the login dialog for a streaming session, either as the owner who creates a group or as a
' joiner who enters a group code. On load it restores the user name, picture and last code from
' the registry, lays out the window for the role, and fills the server combo from SQLite.
' StartLogin checks the name, derives an ID from it, may start a private server, sends the login
' request through Module_Network (a second request when a picture is set), and reads the reply in
' GetMeetingInfo. On success it fills the read-only Get* properties and the page index list, then
' closes with DialogResult True. Window height is recomputed from three parts (content, password
' row, server panel), and each part is changed by a different handler.
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Net
Imports System.Security.Cryptography
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows.Threading
Imports System.Windows.Data
Imports System.Windows.Documents
Imports System.Windows.Media
Imports System.Windows.Input
Imports System.Windows.Shapes
Imports Microsoft.Win32

''' <summary>MiralixStream의 로그인 창을 표시</summary>
Partial Public Class ObvanorLogInBox
    Inherits System.Windows.Window
    Implements INotifyPropertyChanged

    'OTher
    Dim UdpList As frmUdpList

    ''' <summary>
    ''' Base heights. The owner height is also used for the NewNote content state, joiners start at
    ''' the client height, and SERVERINFOHEIGHT plus 10 is added while the server panel is open.
    ''' </summary>
    Const DEFAULTOWNERHEIGHT As Integer = 408
    Const DEFAULTCLIENTHEIGHT As Integer = 353
    Const SERVERINFOHEIGHT As Integer = 120
    ''' <summary>
    ''' The three parts of the window height, summed wherever the height is recomputed. For example,
    ''' an owner with the password row shown and the server panel open gets 408 + 63 + 130 = 601.
    ''' </summary>
    Dim nChangeHeight As Integer = 0
    Dim nLockHeight As Integer = 0
    Dim nServerInfoHeight As Integer = 0

    'Main형을 참조하기위한 변수
    Dim frmMDI As MDIParent1forWPF

    'login porperty
    Dim m_UserType As UserType
    ''' <summary>
    ''' StartLogin sets this to an MD5 hash of the trimmed user name wrapped in fixed text, so the
    ''' same name always yields the same ID.
    ''' </summary>
    Dim m_sUserID As String = String.Empty
    Dim m_sUserName As String = String.Empty
    ''' <summary>
    ''' Holds the "img" value from the server reply, exposed through GetUserImgPath.
    ''' </summary>
    Dim m_sWebImgPath As String = String.Empty

#Region "meetinginfo properties"
    ''' <summary>
    ''' Set by SetCheckItem to the chosen content source (new note, collection, import, current
    ''' page). GetState returns it as an Integer.
    ''' </summary>
    Dim nLoginFormState As LoginFormState
    ''' <summary>
    ''' For an owner, a successful login sets this to the group title. Otherwise it takes the
    ''' reply's "grupname" column, or "Join" when that column is absent.
    ''' </summary>
    Dim m_sCollectionPath As String = String.Empty
    ''' <summary>
    ''' The Tag, which is the full file path, of the collection or import submenu item chosen last.
    ''' </summary>
    Dim m_sTargetPath As String = String.Empty
    ''' <summary>
    ''' Zero-based page indexes that SetValueData appends after a successful login; read through
    ''' GetSelectedIndex.
    ''' </summary>
    Dim m_nSelectedIndexes As New List(Of Integer)
#End Region

#Region "ui display"
    ''' <summary>
    ''' Display texts. IMPORT_NAME replaces the value "Import" in ContentSubDisplay.
    ''' INPUT_NOTES_TEXT is compared, never shown, in ContentSubDisplay2 to pick between the
    ''' singular and plural note labels.
    ''' </summary>
    Const COLLECTION_NAME As String = "Collection"
    Const IMPORT_NAME As String = "Import Group"
    Const INPUT_NOTES_TEXT As String = "Writing surface"
    Const NOTES_INPUT_TEXT As String = "Notes"
#End Region

#Region "Binding Variables"
    ''' <summary>
    ''' Bound properties. The window is its own DataContext, and each setter raises PropertyChanged
    ''' with the property's name so XAML bindings refresh.
    ''' </summary>
    Dim sTitleText As String
    Public Property TitleText As String
        Get
            Return sTitleText
        End Get
        Set(value As String)
            sTitleText = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("TitleText"))
        End Set
    End Property

    Dim sFormImagePath As String = "/Miralix;component/Resources/Streamming/st_log_host_icon.PNG"
    Public Property LoginFormImage As String
        Get
            Return sFormImagePath
        End Get
        Set(value As String)
            sFormImagePath = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("LoginFormImage"))
        End Set
    End Property

    ''' <summary>
    ''' The initial caption of the content button comes from the localized strings. SetCheckItem
    ''' replaces it when another content source is picked.
    ''' </summary>
    Dim sContentButtonDisplayName As String = BizCom.CBizCom.PSMGetString(CBizCom.FUNC.TOOL_NEW)
    Public Property ContentButtonDisplays As String
        Get
            Return sContentButtonDisplayName
        End Get
        Set(value As String)
            sContentButtonDisplayName = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ContentButtonDisplays"))
        End Set
    End Property

    Dim sContentSubButtonDisplayName As String = "Notebook1"
    Public Property ContentSubButtonDisplay As String
        Get
            Return sContentSubButtonDisplayName
        End Get
        Set(value As String)
            sContentSubButtonDisplayName = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ContentSubButtonDisplay"))
        End Set
    End Property

    Dim sContentSubDisplayName As String = "Collection:"
    Public Property ContentSubDisplay As String
        Get
            Return sContentSubDisplayName
        End Get
        Set(value As String)
            ' Appends a colon and maps "Import" to IMPORT_NAME. For example, "Import" becomes
            ' "Import Group:". The same value is then passed to ContentSubDisplay2, which turns
            ' any value other than INPUT_NOTES_TEXT into the plural notes label.
            sContentSubDisplayName = String.Format("{0}:", If(value.Equals("Import"), IMPORT_NAME, value))

            ContentSubDisplay2 = value

            Module1.ConsoleWriteLine("Content Sub DisplayName - {0}", value)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ContentSubDisplay"))
        End Set
    End Property

    Dim sContentSubDisplayName2 As String = "Writing surface:"
    Public Property ContentSubDisplay2 As String
        Get
            Return sContentSubDisplayName2
        End Get
        Set(value As String)
            ' Only the exact INPUT_NOTES_TEXT value selects the localized singular NOTE text;
            ' every other value selects NOTES. The incoming value itself is only logged.
            sContentSubDisplayName2 = String.Format("{0}:", If(value.Equals(INPUT_NOTES_TEXT), CBizCom.PSMGetString(CBizCom.FUNC.NOTE), CBizCom.PSMGetString(CBizCom.FUNC.NOTES)))
            Module1.ConsoleWriteLine("Content Sub DisplayName - {0}", value)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ContentSubDisplay2"))
        End Set
    End Property

    Dim sUserImagePath As String = "/Miralix;component/Resources/Streamming/st_log_pic.PNG"
    ''' <summary>
    ''' A separate copy of the default picture path, so btnDeleteImage can restore it after
    ''' UserImageChange has been overwritten.
    ''' </summary>
    Dim sUserImagePathDefault As String = "/Miralix;component/Resources/Streamming/st_log_pic.PNG"
    Public Property UserImageChange As String
        Get
            Return sUserImagePath
        End Get
        Set(value As String)
            sUserImagePath = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("UserImageChange"))
        End Set
    End Property
#End Region

    ''' <summary>
    ''' True while the paper input radio is the active mode. InputChange flips it, and IsPaper
    ''' exposes it to the caller.
    ''' </summary>
    Dim bInputPaper As Boolean = True
    Public ReadOnly Property IsPaper As Boolean
        Get
            Return bInputPaper
        End Get
    End Property

    ''' <summary>
    ''' True while the "all notes" radio is active rather than the "from/to" range. NotesChange
    ''' flips it.
    ''' </summary>
    Dim bNoteAll As Boolean = True

    ''' <summary>
    ''' StartLogin sets this for joiners: True when a stored cookie exists or the typed code equals
    ''' the invite code.
    ''' </summary>
    Dim bOfflineEnable As Boolean = False


    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Wiring DataContext to the window itself makes the bound properties above visible to XAML.
    ''' The Integer user type is stored into the UserType field.
    ''' </summary>
    Public Sub New(ByVal nUserType As Integer, ByVal _frmMDI As MDIParent1forWPF)
        InitializeComponent()
        Me.DataContext = Me

        frmMDI = _frmMDI
        m_UserType = nUserType
    End Sub

    ''' <summary>
    ''' The main border stays collapsed until all loading below has finished, then it is shown
    ''' again. The order matters: registry values, texts, the server list, role layout, input mode,
    ''' focus, server mode, then captions.
    ''' </summary>
    Private Sub ObvanorLogInBox_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        'DCR#22708 - [Streaming] Even it doesn't finished the new option loading of streamer, it still could see the streaming page.
        MainBorder.Visibility = Visibility.Collapsed
        ' When the registry key cannot be opened, every later read falls back to defaults (the
        ' machine name for the user name).
        Dim bRegistryEnable As Boolean = False
        Dim objSubKey As RegistryKey = Nothing
        If GetRegistryKey(objSubKey, True) Then
            bRegistryEnable = True
        End If

        '1. load username 
        '2. save image path   
        Dim sLoadString As String = ""

        If bRegistryEnable Then
            ' Reads the saved "UserName" value and falls back to the machine name when it is
            ' absent.
            sLoadString = GetRegistryValue(objSubKey, "UserName", Environment.MachineName)
        Else
            sLoadString = Environment.MachineName
        End If

        UsernameBox.Text = sLoadString

        If bRegistryEnable Then
            ' Replaces the name with the saved picture file name. Without the registry,
            ' sLoadString still holds the machine name at this point, and the next check looks for
            ' a file of that name.
            sLoadString = GetUsedImgPath()
        End If

        btnDeleteImage.Visibility = Windows.Visibility.Collapsed
        If Not String.IsNullOrEmpty(sLoadString) Then
            ' Only a file name is stored, so the full path is rebuilt under SAVEIMAGEPATH. For
            ' example, a stored "5123" becomes SAVEIMAGEPATH\5123.
            sLoadString = String.Format("{0}\{1}", Module_Network.SAVEIMAGEPATH, sLoadString)


            If System.IO.File.Exists(sLoadString) Then
                ' The bound image source is given forward slashes. A missing file clears the path,
                ' so no picture and no delete button are shown.
                UserImageChange = sLoadString.Replace("\", "/")
                btnDeleteImage.Visibility = Windows.Visibility.Visible
            Else
                sLoadString = ""
            End If
        End If

        ' An empty OldOpenImagePath means "no picture", and StartLogin uses this to choose between
        ' the plain and the image login requests.
        OldOpenImagePath = sLoadString

        ' Texts and the server combo are filled before the role branch, because that branch and
        ' the later cboOtherServerList_SelectionChanged calls read combo entries.
        LoadProperty()
        LoadOtherServer()

        ' The owner layout uses the taller height and the owner title, and fills the content menus
        ' from the main window's note and import trees.
        If m_UserType = Module_Network.UserType.OWNER Then
            nChangeHeight = DEFAULTOWNERHEIGHT
            Me.Height = DEFAULTOWNERHEIGHT
            TitleText = CBizCom.PSMGetString(CBizCom.FUNC.LOGIN_OWNER)
            LoginFormImage = "/Miralix;component/Resources/Streamming/st_log_host_icon.PNG"
            ' The default group title is "NoteStream_" followed by today's date in yyyyMMdd form.
            GroupTitleBox.Text = String.Format("NoteStream_{0}", Date.Today.ToString("yyyyMMdd"))

            CheckOtherServer.Visibility = Windows.Visibility.Visible
            LabelOtherServer.Visibility = Windows.Visibility.Hidden

            SetSubMenuItem()
        Else
            ' The joiner layout hides the owner-only grids, shows the code box, and uses the
            ' client height.
            PrivateGrid.Visibility = Windows.Visibility.Hidden
            CheckOtherServer.Visibility = Windows.Visibility.Hidden
            LabelOtherServer.Visibility = Windows.Visibility.Visible

            nChangeHeight = DEFAULTCLIENTHEIGHT
            LoginFormImage = "/Miralix;component/Resources/Streamming/st_log_join_icon.png"
            Me.Height = DEFAULTCLIENTHEIGHT
            ContentGrid.Visibility = Windows.Visibility.Hidden
            InputGrid.Visibility = Windows.Visibility.Hidden
            GroupTitleBox.Visibility = Windows.Visibility.Hidden
            GroupCodeBox.Visibility = Windows.Visibility.Visible
            btnLockPassword.Visibility = Windows.Visibility.Visible
            ' These three controls get a bottom margin of -4 while the rest of each margin is
            ' kept.
            txtGroupTitle.Margin = New Thickness(txtGroupTitle.Margin.Left, txtGroupTitle.Margin.Top, txtGroupTitle.Margin.Right, -4)
            GroupCodeBox.Margin = New Thickness(GroupCodeBox.Margin.Left, GroupCodeBox.Margin.Top, GroupCodeBox.Margin.Right, -4)
            btnLockPassword.Margin = New Thickness(btnLockPassword.Margin.Left, btnLockPassword.Margin.Top, btnLockPassword.Margin.Right, -4)
            TitleText = CBizCom.PSMGetString(CBizCom.FUNC.LOGIN_JOIN)

            If bRegistryEnable Then
                ' Loads the code saved after the last successful join. Without the registry,
                ' GroupCodeBox receives whatever sLoadString held after the picture step.
                sLoadString = GetRegistryValue(objSubKey, "UserCode", "")
            End If
            GroupCodeBox.Text = sLoadString
            ' Forcing the lock on and running the helper adds the password row height. Hiding the
            ' toggle afterwards leaves joiners with the password row always visible.
            btnLockPassword.IsChecked = True
            btnLockPassword_Click_helper()
            btnLockPassword.Visibility = Windows.Visibility.Hidden

            ' The invite values are module-level and are cleared once used, so reopening the
            ' dialog does not apply them a second time.
            If Not String.IsNullOrEmpty(m_sInviteStreamCode) Then
                If Not String.IsNullOrEmpty(m_sInvitePwd) Then
                    PasswordBox.Text = m_sInvitePwd
                    m_sInvitePwd = ""
                End If

                If Not String.IsNullOrEmpty(m_sInviteSvrIp) Then
                    ' The invite server is added only when a saved code exists, because the server
                    ' type is taken from that code's first character.
                    If Not String.IsNullOrEmpty(sLoadString) Then
                        ' An invited joiner gets the invite server stored under a "OBVANOR_" name.
                        ' Its type follows the saved code: "0" when the code starts with "0",
                        ' otherwise "1". This matches the type-"0" handling in
                        ' cboOtherServerList_SelectionChanged.
                        AddServer(m_sInviteSvrIp, "OBVANOR_" & m_sInviteSvrIp, m_sInvitePopt, If(sLoadString.Chars(0) <> "0", "1", "0"))
                        ' Opens the server panel the same way a click on the server list button
                        ' would.
                        btnServerList_Click(Nothing, Nothing)
                    End If
                    ' Cleared so that a later open of the dialog does not add the invite server
                    ' again.
                    m_sInviteSvrIp = ""
                    m_sInvitePopt = ""
                Else
                    ' With an invite code but no invite server, the first, fixed server entry is
                    ' selected.
                    cboOtherServerList.SelectedIndex = 0
                End If

            End If
        End If

        ' Every session starts in the NewNote content state, regardless of what was chosen before.
        btnNewNote.IsChecked = True
        nLoginFormState = Module_Network.LoginFormState.NewNote

        MainBorder.Visibility = Visibility.Visible
        ' Releases the registry key once all reads are done.
        If objSubKey IsNot Nothing Then
            objSubKey.Dispose()
            objSubKey.Close()
        End If

#Region "check command write/peint board environment"
        ' Both branches choose the same radio: board when ObvanorModelCodeLast is 4, paper
        ' otherwise. With a pen connected, both radios are then disabled so the choice cannot
        ' change.
        If (bPenConnect) Then
            If (ObvanorModelCodeLast = 4) Then
                InputChange(CheckBoard.Name)
                If (CheckBoard.IsChecked = False) Then
                    CheckBoard.IsChecked = True
                End If
            Else
                InputChange(CheckPaper.Name)
                If (CheckPaper.IsChecked = False) Then
                    CheckPaper.IsChecked = True
                End If
            End If
            CheckPaper.IsEnabled = False
            CheckBoard.IsEnabled = False
        Else
            If (ObvanorModelCodeLast = 4) Then
                InputChange(CheckBoard.Name)
                If (CheckBoard.IsChecked = False) Then
                    CheckBoard.IsChecked = True
                End If
            Else
                InputChange(CheckPaper.Name)
                If (CheckPaper.IsChecked = False) Then
                    CheckPaper.IsChecked = True
                End If
            End If
        End If
#End Region

        'id 포커스
        If String.IsNullOrEmpty(UsernameBox.Text) Then
            ' Focus goes to the name box if it is empty, to the code box for a joiner with no
            ' code, and otherwise to the window itself.
            UsernameBox.Focus()
        Else
            If m_UserType <> Module_Network.UserType.OWNER Then
                If String.IsNullOrEmpty(GroupCodeBox.Text) Then
                    GroupCodeBox.Focus()
                Else
                    Me.Focus()
                End If
            Else
                Me.Focus()
            End If
        End If

        ' The owner's server radios follow IsLocalServer. Checking a radio fires its Checked
        ' handler, which persists the mode and sets ports.
        If m_UserType = Module_Network.UserType.OWNER Then
            If Module_Network.IsLocalServer() Then
                CheckOtherServer.IsChecked = False
                CheckPrivateServer.IsChecked = True
            Else
                CheckOtherServer.IsChecked = True
                CheckPrivateServer.IsChecked = False

                ' Called directly so that the login domain and ports match the current combo entry
                ' even when setting IsChecked did not change the selection.
                cboOtherServerList_SelectionChanged(Nothing, Nothing)
            End If
        Else
            cboOtherServerList_SelectionChanged(Nothing, Nothing)
        End If

        ' Runs after the server choice is final, because the server list button caption includes
        ' the selected server's name.
        LoadToolTip()

        Dim hwndSource As System.Windows.Interop.HwndSource
        hwndSource = System.Windows.Interop.HwndSource.FromHwnd(New System.Windows.Interop.WindowInteropHelper(Me).Handle)
        ' Routes the window's messages through WndProc via its HwndSource.
        hwndSource.AddHook(New System.Windows.Interop.HwndSourceHook(AddressOf WndProc))

    End Sub

    ''' <summary>
    ''' Applies localized captions. The server list button caption is built from
    ''' GetSelectedServerName, so it needs a selected combo entry or the private server radio
    ''' checked.
    ''' </summary>
    Public Sub LoadToolTip()
        CheckPrivateServer.Content = CBizCom.PSMGetString(CBizCom.FUNC.STREAM_SERVER1) + " [Private Server]"
        CheckOtherServer.Content = CBizCom.PSMGetString(CBizCom.FUNC.STREAM_SERVER_ADDSVR)
        LabelOtherServer.Content = CBizCom.PSMGetString(CBizCom.FUNC.STREAM_SERVER_ADDCOM)

        lblPrivateServerPort.Text = CBizCom.PSMGetString(CBizCom.FUNC.STREAM_SERVER4) + ":"
        btnServerList.Content = CBizCom.PSMGetString(CBizCom.FUNC.STREAM_SERVERLIST) + " " + GetSelectedServerName() + " >>"
        btnSearhServer.Content = CBizCom.PSMGetString(CBizCom.FUNC.SEARCH)
        btnAddServer.Content = CBizCom.PSMGetString(CBizCom.FUNC.ADD)
        btnDelServer.Content = CBizCom.PSMGetString(CBizCom.FUNC.DELETE)
    End Sub

    ''' <summary>
    ''' The single Case has no body, so every message passes through with handled left False and a
    ''' zero result.
    ''' </summary>
    Function WndProc(ByVal hwnd As IntPtr, _
                ByVal msg As Integer, _
                ByVal wParam As IntPtr, _
                ByVal lParam As IntPtr, _
                ByRef handled As Boolean) As IntPtr
        Select Case msg
            Case 786

        End Select

        Return IntPtr.Zero
    End Function

    ''' <summary>
    ''' Every label gets the locale font from GetLocaleFont(1). The group label and the start button
    ''' text depend on the role: group title for owners, code for joiners.
    ''' </summary>
    Private Sub LoadProperty()
        txtLoginTitle.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        txtSelectImg.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        txtSelectImg.Text = CBizCom.PSMGetString(CBizCom.FUNC.LOGIN_MINE)

        txtName.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        txtName.Text = CBizCom.PSMGetString(CBizCom.FUNC.LOGIN_NAME)

        txtGroupTitle.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        If m_UserType = Module_Network.UserType.OWNER Then
            txtGroupTitle.Text = CBizCom.PSMGetString(CBizCom.FUNC.LOGIN_GROUP)
        Else
            txtGroupTitle.Text = CBizCom.PSMGetString(CBizCom.FUNC.LOGIN_CODE)
        End If


        txtPassword.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        txtPassword.Text = String.Format("{0}:", CBizCom.PSMGetString(CBizCom.FUNC.PASSWORD))

        txtContent.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        txtContent.Text = String.Format("{0}:", CBizCom.PSMGetString(CBizCom.FUNC.CONTENTS))

        btnContent.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))

        NewNoteText.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        NewNoteText.Text = CBizCom.PSMGetString(CBizCom.FUNC.NEW_NOTE)

        CollectionText.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        CollectionText.Text = CBizCom.PSMGetString(CBizCom.FUNC.LINKTO_COLLECTION)

        CurrentNoteText.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        CurrentNoteText.Text = CBizCom.PSMGetString(CBizCom.FUNC.CUR_PAGE)

        ImportText.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        ImportText.Text = CBizCom.PSMGetString(CBizCom.FUNC.IMPORT)

        'CheckControls
        ContentSubDisplay2 = INPUT_NOTES_TEXT
        CheckPaper.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        CheckPaper.Content = CBizCom.PSMGetString(CBizCom.FUNC.METHOD_PAPER)
        CheckBoard.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        CheckBoard.Content = CBizCom.PSMGetString(CBizCom.FUNC.WRITING_SURFACE)

        CheckAll.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        CheckAll.Content = CBizCom.PSMGetString(CBizCom.FUNC.ALL)
        CheckFrom.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        CheckFrom.Content = CBizCom.PSMGetString(CBizCom.FUNC.NOTE_FROM)
        txtInputTo.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        txtInputTo.Text = CBizCom.PSMGetString(CBizCom.FUNC.NOTE_TO)

        'button
        btnStartLogin.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))

        If m_UserType = Module_Network.UserType.OWNER Then
            btnStartLogin.Content = CBizCom.PSMGetString(CBizCom.FUNC.LOGIN_START_OWNER)
        Else
            btnStartLogin.Content = CBizCom.PSMGetString(CBizCom.FUNC.LOGIN_START_JOIN)
        End If
    End Sub

    ''' <summary>
    ''' Builds the collection and import submenus from the top-level nodes of the main window's two
    ''' file trees. A menu's button is hidden when its tree is empty.
    ''' </summary>
    Private Sub SetSubMenuItem()
        Dim sBaseDirectory As String = CBizCom.DEFAULT_PATH

        'Note
        If frmMDI.BookPanelControl.NoteBookListView.FilePathTreeView.Items IsNot Nothing AndAlso frmMDI.BookPanelControl.NoteBookListView.FilePathTreeView.Items.Count > 0 Then
            btnCollection.Visibility = Windows.Visibility.Visible
            For Each item As System.Windows.Controls.TreeViewItem In frmMDI.BookPanelControl.NoteBookListView.FilePathTreeView.Items
                ' Each tree node's Tag holds the note file's full path, which becomes both the
                ' lookup key and the menu item's Tag.
                Dim sFullPath As String = item.Tag
                Dim newItem As MenuItem = MakeSubMenuItem(sFullPath)

                If CollectionSubMenuItems.Items.Contains(newItem) Then
                Else
                    CollectionSubMenuItems.Items.Add(newItem)
                End If
            Next
        Else
            btnCollection.Visibility = Windows.Visibility.Collapsed
        End If

        'Import
        If frmMDI.BookPanelControl.ImportFileList.FilePathTreeView.Items IsNot Nothing AndAlso frmMDI.BookPanelControl.ImportFileList.FilePathTreeView.Items.Count > 0 Then
            btnImport.Visibility = Windows.Visibility.Visible
            For Each item As System.Windows.Controls.TreeViewItem In frmMDI.BookPanelControl.ImportFileList.FilePathTreeView.Items
                Dim sFullPath As String = item.Tag
                Dim newItem As MenuItem = MakeSubMenuItem(sFullPath)

                If ImportSubMenuItems.Items.Contains(newItem) Then
                Else
                    ImportSubMenuItems.Items.Add(newItem)
                End If
            Next
        Else
            btnImport.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' The item label is the "BookName" from SQLite, looked up by the path with DEFAULT_PATH
    ''' removed. With no row, the file name without extension is used, so a path ending in "a.lol2"
    ''' shows "a".
    ''' </summary>
    Private Function MakeSubMenuItem(ByVal sFileName As String) As MenuItem
        Dim newitem As New MenuItem
        Dim sItemName As String = String.Empty
        Dim sTmp As DataTable

        sTmp = SqliteHelper.SelectFileTableToFilePath(sFileName.Replace(CBizCom.DEFAULT_PATH, ""))
        If sTmp.Rows.Count <> 0 Then
            sItemName = sTmp.Rows(0)("BookName").ToString
        Else
            sItemName = IO.Path.GetFileNameWithoutExtension(sFileName)
        End If

        Dim itemText As New TextBlock
        itemText.Text = sItemName
        itemText.FontSize = 12.0
        itemText.HorizontalAlignment = Windows.HorizontalAlignment.Left
        itemText.Foreground = New SolidColorBrush(Colors.Black)
        ' Submenu items use the second locale font, unlike the labels, which use GetLocaleFont(1).
        itemText.FontFamily = New FontFamily(CBizCom.GetLocaleFont(2))

        itemText.Padding = New Thickness(2, 2, 2, 0)
        itemText.TextTrimming = TextTrimming.CharacterEllipsis
        TextOptions.SetTextFormattingMode(itemText, TextFormattingMode.Display)
        Windows.Media.TextOptions.SetTextRenderingMode(itemText, TextRenderingMode.ClearType)

        newitem.Header = itemText
        ' SetSelectCollectionPath later reads this Tag to set m_sTargetPath and to query the page
        ' count.
        newitem.Tag = sFileName
        newitem.Style = MyResourceDictionary("LoginMenuItem")
        newitem.Padding = New Thickness(0, 0, 20, 0)
        newitem.IsCheckable = False
        newitem.VerticalAlignment = Windows.VerticalAlignment.Center
        newitem.VerticalContentAlignment = Windows.VerticalAlignment.Center
        newitem.ToolTip = sItemName

        ' Every generated item shares one click handler, which tells items apart by their Tag.
        AddHandler newitem.Click, AddressOf SubMenuItem_Click

        Return newitem
    End Function

    ''' <summary>
    ''' Enter starts an online login ("N") and then clears the invite flag, whatever the outcome.
    ''' Escape closes with DialogResult False.
    ''' </summary>
    Private Sub ObvanorLogInBox_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.Key = Key.Enter Then
            StartLogin("N")
            m_bInviteStream = False
        ElseIf e.Key = Key.Escape Then
            Me.DialogResult = False
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Logs each key with its IME-processed key for diagnostics; input is not changed here.
    ''' </summary>
    Private Sub UsernameBox_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles UsernameBox.PreviewKeyDown, GroupTitleBox.PreviewKeyDown
        Module1.ConsoleWriteLine("KEY={0} IME={1}", e.Key, e.ImeProcessedKey)
    End Sub

    ''' <summary>
    ''' Dragging anywhere on the main border moves the borderless window.
    ''' </summary>
    Private Sub MoveGrid_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs) Handles MainBorder.MouseLeftButtonDown
        Me.DragMove()
    End Sub

    Private Sub UsernameBox_GotFocus(sender As Object, e As RoutedEventArgs) Handles UsernameBox.GotFocus
        UsernameBox.SelectAll()
    End Sub

    Private Sub GroupTitleBox_GotFocus(sender As Object, e As RoutedEventArgs) Handles GroupTitleBox.GotFocus
        GroupTitleBox.SelectAll()
    End Sub

    Private Sub GroupCodeBox_GotFocus(sender As Object, e As RoutedEventArgs) Handles GroupCodeBox.GotFocus
    End Sub
    ''' <summary>
    ''' Hovering over the code box focuses it and selects its text, so typing replaces the whole
    ''' code.
    ''' </summary>
    Private Sub GroupCodeBox_MouseEnter(sender As Object, e As MouseEventArgs) Handles GroupCodeBox.MouseEnter
        GroupCodeBox.Focus()
        GroupCodeBox.SelectAll()
        Module1.ConsoleWriteLine("GroupCodeBox_MouseEnter")
    End Sub
    Private Sub GroupCodeBox_KeyDown(sender As Object, e As KeyEventArgs) Handles GroupCodeBox.PreviewKeyDown
    End Sub
    ''' <summary>
    ''' Rebuilds the code as digits grouped by dashes. A dash goes before the 4th and 7th digits
    ''' only, and non-digits are dropped. For example, "1234567890" becomes "123-456-7890". The
    ''' handler is detached while Text is rewritten, because assigning Text would raise this event
    ''' again.
    ''' </summary>
    Private Sub GroupCodeBox_TextChanged(sender As Object, e As TextChangedEventArgs) Handles GroupCodeBox.TextChanged
        RemoveHandler GroupCodeBox.TextChanged, AddressOf GroupCodeBox_TextChanged

        Static sOLDText As String = ""
        Dim sTEXT As String = GroupCodeBox.Text
        Dim s As String = ""
        Dim num_digits As Integer = 0
        Dim pos As Integer = GroupCodeBox.CaretIndex
        ' nDashCount counts dashes inserted, nNumCount counts dashes that were in the typed text,
        ' and nEtcCount counts other dropped characters. These drive the caret correction below.
        Dim nDashCount As Integer = 0, nNumCount As Integer = 0, nEtcCount As Integer = 0
        For Each ch As Char In sTEXT.ToCharArray()
            Dim sChar As String = ch
            If IsNumeric(sChar) Then
                Dim check As Integer = 0
                Math.DivRem(num_digits, 3, check)
                If (check = 0) And (num_digits > 0) And (num_digits < 8) Then
                    s &= "-"
                    nDashCount += 1
                End If
                s &= sChar
                num_digits = num_digits + 1
            ElseIf sChar = "-" Then
                nNumCount += 1
            Else
                nEtcCount += 1
            End If
        Next
        GroupCodeBox.Text = s

        ' When more dashes were inserted than typed, the caret moves right by the difference. For
        ' example, typing "1234" with the caret at 4 gives "123-4" with the caret at 5. Dropped
        ' characters move it left, and otherwise it is clamped to the text length.
        If nNumCount < nDashCount Then
            GroupCodeBox.CaretIndex = pos + nDashCount - nNumCount
        Else
            If nEtcCount > 0 Then
                If pos > nEtcCount Then
                    GroupCodeBox.CaretIndex = pos - nEtcCount
                End If
            ElseIf pos > s.Length() Then
                GroupCodeBox.CaretIndex = s.Length()
            Else
                GroupCodeBox.CaretIndex = pos
            End If
        End If
        sOLDText = GroupCodeBox.Text
        ' Reattached only after the caret is set, so later user edits are formatted again.
        AddHandler GroupCodeBox.TextChanged, AddressOf GroupCodeBox_TextChanged
    End Sub

    Private Sub btnSelectImg_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSelectImg.Click
        OpenImage()
    End Sub

    ''' <summary>
    ''' Both input radios share this handler. The checked radio's name tells InputChange which mode
    ''' was picked.
    ''' </summary>
    Private Sub Input_Click(sender As Object, e As RoutedEventArgs) Handles CheckBoard.Checked, CheckPaper.Checked
        Dim nKey As String
        nKey = CType(CType(e, RoutedEventArgs).Source, RadioButton).Name

        InputChange(nKey)
    End Sub

    ''' <summary>
    ''' Both range radios share this handler, which forwards the checked radio's name to
    ''' NotesChange.
    ''' </summary>
    Private Sub NotesAll_From_Checked(sender As Object, e As RoutedEventArgs) Handles CheckAll.Checked, CheckFrom.Checked
        Dim nKey As String
        nKey = CType(CType(e, RoutedEventArgs).Source, RadioButton).Name

        NotesChange(nKey)
    End Sub

    Private Sub btnStartLogin_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnStartLogin.Click
        StartLogin("N")
    End Sub

    Private Sub OnClose(sender As Object, e As RoutedEventArgs) Handles btnClose.Click
        Me.DialogResult = False
        Me.Close()
    End Sub


    ''' <summary>
    ''' The sender is a generated submenu item whose Tag holds the file path.
    ''' </summary>
    Private Sub SubMenuItem_Click(sender As Object, e As RoutedEventArgs)
        Dim menu As MenuItem = sender
        SetSelectCollectionPath(menu)
    End Sub

    ''' <summary>
    ''' The four content buttons behave like one radio group, and SetCheckItem works out which one
    ''' was clicked.
    ''' </summary>
    Private Sub btnContentMenuItem_Click(sender As Object, e As RoutedEventArgs) Handles btnNewNote.Click, btnCollection.Click, btnImport.Click, btnCurrentNote.Click
        SetCheckItem(sender)
    End Sub

    Private Sub btnLockPassword_Click(sender As Object, e As RoutedEventArgs) Handles btnLockPassword.Click

        btnLockPassword_Click_helper()
    End Sub

    ''' <summary>
    ''' The password row adds 63 to the height while the lock is checked. The height is then
    ''' recomputed from all three parts, so the other two parts are kept.
    ''' </summary>
    Private Sub btnLockPassword_Click_helper()
        If btnLockPassword.IsChecked Then
            nLockHeight = 63
        Else
            nLockHeight = 0
        End If

        Me.Height = nChangeHeight + nLockHeight + nServerInfoHeight
    End Sub

    
    ''' <summary>
    ''' Opens the button's context menu centered on the button, and only when it is not already
    ''' open.
    ''' </summary>
    Private Sub btnContent_Click(sender As Object, e As RoutedEventArgs) Handles btnContent.Click
        If btnContent.ContextMenu IsNot Nothing And Not btnContent.ContextMenu.IsOpen Then
            btnContent.ContextMenu.PlacementTarget = btnContent
            btnContent.ContextMenu.Placement = Controls.Primitives.PlacementMode.Center
            ContextMenuService.SetPlacement(btnContent, System.Windows.Controls.Primitives.PlacementMode.Center)
            btnContent.ContextMenu.IsOpen = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the collection submenu centered on its button, as btnContent_Click does for the
    ''' content menu.
    ''' </summary>
    Private Sub btnCollectionSubMenu_Click(sender As Object, e As RoutedEventArgs) Handles btnCollectionSubMenu.Click
        If btnCollectionSubMenu.ContextMenu IsNot Nothing And Not btnCollectionSubMenu.ContextMenu.IsOpen Then
            btnCollectionSubMenu.ContextMenu.PlacementTarget = btnCollectionSubMenu
            btnCollectionSubMenu.ContextMenu.Placement = Controls.Primitives.PlacementMode.Center
            ContextMenuService.SetPlacement(btnCollectionSubMenu, System.Windows.Controls.Primitives.PlacementMode.Center)
            btnCollectionSubMenu.ContextMenu.IsOpen = True
        End If
    End Sub

    ''' <summary>
    ''' Opens the import submenu centered on its button, in the same way.
    ''' </summary>
    Private Sub btnImportSubMenu_Click(sender As Object, e As RoutedEventArgs) Handles btnImportSubMenu.Click
        If btnImportSubMenu.ContextMenu IsNot Nothing And Not btnImportSubMenu.ContextMenu.IsOpen Then
            btnImportSubMenu.ContextMenu.PlacementTarget = btnImportSubMenu
            btnImportSubMenu.ContextMenu.Placement = Controls.Primitives.PlacementMode.Center
            ContextMenuService.SetPlacement(btnImportSubMenu, System.Windows.Controls.Primitives.PlacementMode.Center)
            btnImportSubMenu.ContextMenu.IsOpen = True
        End If
    End Sub

#Region "Input Change"
    ''' <summary>
    ''' Lets the user pick a picture and stores a private copy under SAVEIMAGEPATH. Images larger
    ''' than 120 pixels on either side are scaled to fit 120x120 with their aspect ratio kept. Only
    ''' a successful copy changes the stored path, registry value and preview.
    ''' </summary>
    Private Sub OpenImage()
        Dim openFileDialogPhoto As New System.Windows.Forms.OpenFileDialog
        Dim openFilePath As String

        openFileDialogPhoto.FileName = ""
        Dim BasePath As String = Environment.GetFolderPath(Environment.SpecialFolder.MyPictures)
        openFileDialogPhoto.InitialDirectory = BasePath
        openFileDialogPhoto.DefaultExt = "jpg|gif|bmp|png|tif|tiff|"
        openFileDialogPhoto.Filter = "Image Format(*.jpg,*.gif,*.bmp,*.png,*.tif,*.tiff)|*.jpg;*.gif;*.bmp;*.png;*.tif;*.tiff|All Formats(*.jpg;*.gif;*.bmp;*.png;*.tif;*.tiff)|*.jpg;*.gif;*.bmp;*.png;*.tif;*.tiff"
        openFileDialogPhoto.AddExtension = True

        If openFileDialogPhoto.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim nPreviousGen As Integer = System.GC.MaxGeneration

            If Not Directory.Exists(SAVEIMAGEPATH) Then Directory.CreateDirectory(SAVEIMAGEPATH)
            ' The copy's name is the number from GetRandomFigureID plus 123, with no extension.
            openFilePath = String.Format("{0}\{1}", Module_Network.SAVEIMAGEPATH, (Module_Network.GetRandomFigureID + 123).ToString)

            Try
                Using bmpTemp As New Bitmap(openFileDialogPhoto.FileName)
                Dim tSize As New System.Drawing.Size(120, 120)
                Dim bmpDeskewed As System.Drawing.Image
                Dim w As Integer, h As Integer

                ' Uses the smaller of the two scale ratios so both sides fit. For example, 600x300
                ' gives ratios 0.2 and 0.4, the rate is 0.2, and the result is 120x60.
                If bmpTemp.Width > 120 Or bmpTemp.Height > 120 Then
                    Dim width As Integer = bmpTemp.Width
                    Dim height As Integer = bmpTemp.Height

                    Dim rateDx As Single = CSng(tSize.Width) / CSng(width)
                    Dim rateDy As Single = CSng(tSize.Height) / CSng(height)
                    Dim rate As Single = If(rateDy < rateDx, rateDy, rateDx)

                    w = CInt(CSng(width) * rate)
                    h = CInt(CSng(height) * rate)

                    bmpDeskewed = New Bitmap(w, h)
                    Using gr As Graphics = Graphics.FromImage(bmpDeskewed)
                        gr.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                        gr.DrawImage(bmpTemp, 0, 0, w, h)
                    End Using
                    bmpDeskewed.Save(openFilePath)
                    bmpDeskewed.Dispose()
                Else
                    ' Images within 120x120 are copied unchanged, in their original format.
                    System.IO.File.Copy(openFileDialogPhoto.FileName, openFilePath)
                End If
                End Using
            Catch ex As Exception
                ' Any failure (unreadable image, copy error) is only logged. The method returns
                ' before any state, registry value or preview changes.
                Module1.ConsoleWriteLine("OpenImage - {0}", ex.Message)
                Exit Sub
            End Try

            ' Both the local path used by StartLogin and the path removed by btnDeleteImage point
            ' at the new copy.
            OldOpenImagePath = openFilePath
            m_sUserImgPath = openFilePath
            GC.Collect(nPreviousGen, GCCollectionMode.Forced)
            GC.WaitForFullGCComplete()

            '현재 사진 올리기, 사진 부를꺼얌
            UserImageChange = OldOpenImagePath.Replace("\", "/")
            ' Only the file name is persisted. On the next load, the Loaded handler rebuilds the
            ' full path under SAVEIMAGEPATH.
            SetRegistryKey("UserImagePath", System.IO.Path.GetFileName(OldOpenImagePath))
            btnDeleteImage.Visibility = Windows.Visibility.Visible
        End If
    End Sub

    ''' <summary>
    ''' A failed delete is ignored. The path fields, the registry entry and the preview are reset
    ''' either way, so the dialog shows the default picture.
    ''' </summary>
    Private Sub btnDeleteImage_Click(sender As Object, e As RoutedEventArgs) Handles btnDeleteImage.Click
        If File.Exists(m_sUserImgPath) Then
            Try
                System.IO.File.Delete(m_sUserImgPath)
            Catch ex As Exception

            End Try
        End If
        OldOpenImagePath = ""
        m_sUserImgPath = ""
        SetRegistryKey("UserImagePath", "")
        UserImageChange = sUserImagePathDefault
        btnDeleteImage.Visibility = Windows.Visibility.Hidden
    End Sub

    ''' <summary>
    ''' Keeps the two input radios exclusive through bInputPaper. Only a name that differs from the
    ''' current mode flips the flag and unchecks the other radio. For example, in paper mode,
    ''' checking Board sets the flag to False and unchecks Paper.
    ''' </summary>
    Private Sub InputChange(ByVal sChkName As String)
        If bInputPaper Then
            If Not sChkName.Equals(CheckPaper.Name) Then
                bInputPaper = False
                CheckPaper.IsChecked = False
            End If
        Else
            If Not sChkName.Equals(CheckBoard.Name) Then
                bInputPaper = True
                CheckBoard.IsChecked = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The same exclusivity rule as InputChange, for the all-notes and from/to radios, tracked
    ''' through bNoteAll.
    ''' </summary>
    Private Sub NotesChange(ByVal sChkName As String)
        If bNoteAll Then
            If Not sChkName.Equals(CheckAll.Name) Then
                bNoteAll = False
                CheckAll.IsChecked = False
            End If
        Else
            If Not sChkName.Equals(CheckFrom.Name) Then
                bNoteAll = True
                CheckFrom.IsChecked = False
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Full local path of the user's picture copy, or empty when there is none. StartLogin chooses
    ''' the image upload path when it is set.
    ''' </summary>
    Dim OldOpenImagePath As String = String.Empty
    Public ReadOnly Property GetUserID() As String
        Get
            Return m_sUserID
        End Get
    End Property

    ''' <summary>
    ''' The password is returned only while the lock is checked; otherwise the result is empty.
    ''' </summary>
    Public ReadOnly Property GetGroupPwd() As String
        Get
            If btnLockPassword.IsChecked Then
                Return PasswordBox.Text
            End If
            Return ""
        End Get
    End Property

    Public ReadOnly Property GetUserName() As String
        Get
            Return m_sUserName
        End Get
    End Property

    Public ReadOnly Property GetUserImgPath() As String
        Get
            Return m_sWebImgPath
        End Get
    End Property

    Public ReadOnly Property GetUserLocalImgPath() As String
        Get
            Return OldOpenImagePath
        End Get
    End Property

    ''' <summary>
    ''' Returns the LoginFormState value as an Integer.
    ''' </summary>
    Public ReadOnly Property GetState As Integer
        Get
            Return nLoginFormState
        End Get
    End Property

    Public ReadOnly Property GetNotePath As String
        Get
            Return m_sCollectionPath
        End Get
    End Property

    Public ReadOnly Property GetTargetPath As String
        Get
            Return m_sTargetPath
        End Get
    End Property

    Public ReadOnly Property GetSelectedIndex As List(Of Integer)
        Get
            Return m_nSelectedIndexes
        End Get
    End Property

    ''' <summary>
    ''' The offLine flag ("N" or "Y") is passed through to the server. GetMeetingInfo calls this
    ''' again with "Y" after the user accepts the prompt that follows an owner refusal.
    ''' </summary>
    Public Sub StartLogin(offLine As String)
        Dim nDevice As Integer

        ' The name is trimmed in place, so the box shows what will be sent. An empty name shows a
        ' message, refocuses the box and stops.
        UsernameBox.Text = UsernameBox.Text.Trim()

        If String.IsNullOrEmpty(UsernameBox.Text) Then
            Dim msgDlg As New ObvanorMsgBox(BizCom.CBizCom.PSMGetString(BizCom.CBizCom.FUNC.LOGIN_NAME), frmMDI)
            msgDlg.ShowDialog()
            msgDlg.Dispose()

            UsernameBox.SelectAll()
            UsernameBox.Focus()
            Exit Sub
        End If

        m_sUserName = UsernameBox.Text
        m_sUserID = MakeMD5Hash(String.Format("FNP{0}1MNTI", m_sUserName))

        nDevice = frmMDI.GetDeviceVersion()
        ' The name is saved to the registry before any network call, so it persists even if the
        ' login fails.
        SetRegistryKey("UserName", UsernameBox.Text)

        ' An owner in local mode first stops any running private server, then starts one on the
        ' typed port. If the start fails, the login is abandoned.
        If IsLocalServer() And m_UserType = UserType.OWNER Then
            Dim sSvrPort As String = txtPrivateServerPort.Text
            KillPrivateServer()

            If StartPrivateServer(m_sUserName, sSvrPort) = False Then
                Exit Sub
            End If
        End If

        Dim ds As System.Data.DataSet = Nothing
        Dim retVal As String = String.Empty
        Dim xTables As DataTableCollection = Nothing
        ' The group password is sent only when the lock is checked.
        Dim sGroupPwd As String = If(btnLockPassword.IsChecked, PasswordBox.Text, "")

        If m_UserType = Module_Network.UserType.OWNER Then
            ' The owner request carries the group title and no code. The joiner request carries
            ' only the code.
            retVal = Module_Network.ReadyToWeb(m_sUserID, m_sUserName, "", GroupTitleBox.Text, "", sGroupPwd, m_sCookie, nDevice, CBizCom.GetLocaleId(), offLine, m_UserType)
        Else
            ' The code is sent without dashes, so "123-456-789" becomes "123456789". The cookie
            ' comes from the main window, keyed by the user ID and code.
            Module_Network.m_sCode = GroupCodeBox.Text.Replace("-", "")
            Module_Network.m_sCookie = frmMDI.GetStreamingCookie(m_sUserID, Module_Network.m_sCode, m_UserType)

            If Not String.IsNullOrEmpty(Module_Network.m_sCookie) Then
                bOfflineEnable = True
            ElseIf Module_Network.m_sCode = Module_Network.m_sInviteStreamCode Then
                bOfflineEnable = True
            Else
                bOfflineEnable = False
            End If

            retVal = Module_Network.ReadyToWeb(m_sUserID, m_sUserName, "", "", Module_Network.m_sCode, sGroupPwd, Module_Network.m_sCookie, nDevice, CBizCom.GetLocaleId(), offLine, m_UserType)
        End If


        'ProcessBar 시작
        frmMDI.LoadingProcessBarStart()

        '전체

        If Not String.IsNullOrEmpty(OldOpenImagePath) Then
            m_bStreamBookLoad = False
            If m_UserType = Module_Network.UserType.OWNER Then
                retVal = SendLoginInfoWithImg(String.Format("{3}://{0}:{1}/{2}", GetLoginDomain(m_UserType), Module_Network.WebPort, "mintWeb/api/login.php", Module_Network.HTTP_HTTPS), OldOpenImagePath, m_sUserID, System.Uri.EscapeDataString(m_sUserName), System.Uri.EscapeDataString(GroupTitleBox.Text), "", sGroupPwd, m_sCookie, nDevice, 0, offLine, frmMDI)
            Else
                If Not String.IsNullOrEmpty(m_sCookie) Then
                    bOfflineEnable = True
                ElseIf Module_Network.m_sCode = Module_Network.m_sInviteStreamCode Then
                    bOfflineEnable = True
                Else
                    bOfflineEnable = False
                End If
                retVal = Module_Network.SendLoginInfoWithImg(String.Format("{3}://{0}:{1}/{2}", GetLoginDomain(m_UserType), Module_Network.WebPort, "mintWeb/api/login.php", Module_Network.HTTP_HTTPS), OldOpenImagePath, m_sUserID, System.Uri.EscapeDataString(m_sUserName), "", Module_Network.m_sCode, sGroupPwd, m_sCookie, nDevice, 0, offLine, frmMDI)
            End If

            Module1.ConsoleWriteLine("Start Login:{0}", retVal)
            xTables = Module_Network.XmlParseToLogin(retVal)
        Else
            Module1.ConsoleWriteLine("Start Login:{0}", retVal)
            ' Without a picture, the ReadyToWeb reply is parsed into a DataSet. A Nothing result
            ' ends the progress bar, shows a network error and stops.
            ds = Module_Network.XmlParse(retVal)

            If ds Is Nothing Then
                frmMDI.LoadingProcessBarEnd(False)

                'Web-Send Request 전송에러
                frmMDI.ShowObvanorMsgBox(CBizCom.PSMGetString(CBizCom.FUNC.MSG_NETERR))
                Exit Sub
            End If

            xTables = ds.Tables
        End If

        ' The progress bar is ended before GetMeetingInfo, because that method can show dialogs
        ' and start a new login.
        frmMDI.LoadingProcessBarEnd(False)
        If GetMeetingInfo(xTables) Then
            If m_UserType = Module_Network.UserType.OWNER Then
                ' The owner's collection path becomes the group title, replacing any value taken
                ' from the reply.
                m_sCollectionPath = GroupTitleBox.Text
            Else
                ' A joiner's code is saved without dashes for the next dialog, and a streaming
                ' record is stored for the ID and code.
                SetRegistryKey("UserCode", GroupCodeBox.Text.Replace("-", ""))
                SqliteHelper.InsertStreaming(m_sUserID, Module_Network.m_sCode, Module_Network.m_sCookie, m_UserType)
            End If

            ' Fills the page indexes before closing with DialogResult True, so the caller can read
            ' every Get* property.
            SetValueData()
            Me.DialogResult = True
            Me.Close()
        Else
            ' On failure the dialog stays open. GetMeetingInfo has already shown any error
            ' message.
            Module1.ConsoleWriteLine("Login Error - meetinginfo error")
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Makes the four content buttons act as a radio group: all are unchecked, then the sender is
    ''' checked. Its name selects the state, captions, visible input view and content height: 408
    ''' for new note, 448 for collection and import, 358 for current page.
    ''' </summary>
    Private Sub SetCheckItem(ByVal sender As MenuItem)
        If btnNewNote.IsChecked Then
            btnNewNote.IsChecked = False
        End If

        If btnCollection.IsChecked Then
            btnCollection.IsChecked = False
        End If

        If btnImport.IsChecked Then
            btnImport.IsChecked = False
        End If

        If btnCurrentNote.IsChecked Then
            btnCurrentNote.IsChecked = False
        End If

        sender.IsChecked = True

        Dim nStateSelect As String = sender.Name
        Select Case nStateSelect
            Case btnNewNote.Name
                nLoginFormState = Module_Network.LoginFormState.NewNote
                ContentButtonDisplays = CBizCom.PSMGetString(CBizCom.FUNC.NEW_NOTE)
                ContentSubDisplay2 = INPUT_NOTES_TEXT
                ChangeInputView1.Visibility = Windows.Visibility.Visible
                ChangeInputView2.Visibility = Windows.Visibility.Collapsed
                nChangeHeight = DEFAULTOWNERHEIGHT
            Case btnCollection.Name
                nLoginFormState = Module_Network.LoginFormState.Collection
                ContentButtonDisplays = CBizCom.PSMGetString(CBizCom.FUNC.LINKTO_COLLECTION)
                ContentSubDisplay = CBizCom.PSMGetString(CBizCom.FUNC.LINKTO_COLLECTION)
                If CollectionSubMenuItems.Items.Count > 0 Then
                    ' The header is the TextBlock built in MakeSubMenuItem, so its Text is the
                    ' item's display name.
                    ContentSubButtonDisplay = CType(CollectionSubMenuItems.Items(0), MenuItem).Header.Text
                Else
                    ContentSubButtonDisplay = ""
                End If
                ChangeInputView1.Visibility = Windows.Visibility.Collapsed
                ChangeInputView2.Visibility = Windows.Visibility.Visible
                nChangeHeight = 448
                If CollectionSubMenuItems.Items.Count > 0 Then
                    ' Selecting the first item right away sets m_sTargetPath and the page count
                    ' without a submenu click.
                    SetSelectCollectionPath(CType(CollectionSubMenuItems.Items(0), MenuItem))
                End If
            Case btnImport.Name
                nLoginFormState = Module_Network.LoginFormState.Import
                ContentButtonDisplays = CBizCom.PSMGetString(CBizCom.FUNC.IMPORT)
                ContentSubDisplay = CBizCom.PSMGetString(CBizCom.FUNC.IMPORT)
                If ImportSubMenuItems.Items.Count > 0 Then
                    ContentSubButtonDisplay = CType(ImportSubMenuItems.Items(0), MenuItem).Header.Text
                Else
                    ContentSubButtonDisplay = ""
                End If
                ChangeInputView1.Visibility = Windows.Visibility.Collapsed
                ChangeInputView2.Visibility = Windows.Visibility.Visible
                nChangeHeight = 448
                If ImportSubMenuItems.Items.Count > 0 Then
                    SetSelectCollectionPath(CType(ImportSubMenuItems.Items(0), MenuItem))
                End If
            Case btnCurrentNote.Name
                nLoginFormState = Module_Network.LoginFormState.CurrentPage
                ContentButtonDisplays = CBizCom.PSMGetString(CBizCom.FUNC.CUR_PAGE)
                ChangeInputView1.Visibility = Windows.Visibility.Visible
                ChangeInputView2.Visibility = Windows.Visibility.Collapsed
                nChangeHeight = 358
        End Select

        ' Recomputes the height so the password row and server panel parts survive a content
        ' change.
        Me.Height = nChangeHeight + nLockHeight + nServerInfoHeight
    End Sub

    ''' <summary>
    ''' Reads one of two reply shapes. A "meetinginfo" table means success and supplies code,
    ''' cookie, image, share limit and group name. Otherwise the "rtn" value of a "mint" table
    ''' selects an error message or the "ok" path. Only row 0 is read, and False is returned when
    ''' neither table is present.
    ''' </summary>
    Public Function GetMeetingInfo(ByVal XmlTables As DataTableCollection) As Boolean
        If XmlTables Is Nothing Then
            SetErrorMsg(BizCom.CBizCom.PSMGetString(BizCom.CBizCom.FUNC.MSG_NETERR))
            Return False
        End If

        'PSMS_LOGIN_CODE(Net return) - meetinginfo 결과값
        Dim dt As DataTable
        dt = XmlTables("meetinginfo")
        If Not dt Is Nothing Then
            ' These assignments update the module-level code and cookie that later requests reuse.
            m_sCode = dt.Rows(0)("code").ToString
            m_sCookie = dt.Rows(0)("cookie").ToString
            m_sWebImgPath = dt.Rows(0)("img").ToString

            ' The share limit is parsed as an integer, so a non-numeric value throws here.
            Module_Network.m_nShareLimit = Integer.Parse(dt.Rows(0)("SharingLimit"))
            If dt.Columns.Contains("grupname") Then
                m_sCollectionPath = dt.Rows(0)("grupname").ToString
            Else
                m_sCollectionPath = "Join"
            End If
            dt.Dispose()
            dt = Nothing

            ' The local server info table is passed on as found. The string indexer of
            ' DataTableCollection yields Nothing for a missing table.
            Module_Network.SetLocalServerInfo(XmlTables("localSvrInfo"))

            Return True
        End If

        dt = XmlTables("mint")
        If Not dt Is Nothing Then
            Dim Params As String = dt.Rows(0)("rtn")

            'Param1
            Select Case Params
                Case "Err_NotEnoughParam"
                    SetErrorMsg(BizCom.CBizCom.PSMGetString(BizCom.CBizCom.FUNC.MSG_NETERR)) 'PSMS_NETERR
                Case "Err_CreateGrupTable"
                    SetErrorMsg(BizCom.CBizCom.PSMGetString(BizCom.CBizCom.FUNC.MSG_NETERR)) 'PSMS_NETERR
                Case "Err_FullUsrConnected"
                    SetErrorMsg(BizCom.CBizCom.PSMGetString(BizCom.CBizCom.FUNC.MSG_FULLUSER)) 'PSMS_FULLUSER
                Case "Err_CreateUsrCookie", "Err_NeedUsrCookie", "Err_WrongUsrCookie", "Err_NeedMeetingCode", "Err_WrongMeetingCode", "Err_NotFoundMeetingCodeActived"
                    ' Codes starting with "0" get the wrong-code message, and any other code gets
                    ' the "not started" message. For example, "012345678" versus "512345678".
                    If Module_Network.m_sCode.IndexOf("0") = 0 Then
                        SetErrorMsg(BizCom.CBizCom.PSMGetString(BizCom.CBizCom.FUNC.MSG_WRONG_CODE)) '잘못된코드 입니다.
                    Else
                        SetErrorMsg(BizCom.CBizCom.PSMGetString(BizCom.CBizCom.FUNC.MSG_NOTSTART))
                    End If
                ' A "fin" value of "C" means the stream ended. Otherwise the user is asked whether
                ' to request joining. OK starts a new login with "Y", and False is returned here
                ' so the outer StartLogin stops without closing.
                Case "Err_OwnerNack" '방장거절
                    Dim sRsn As String = ""
                    sRsn = dt.Rows(0)("fin")
                    If String.IsNullOrEmpty(sRsn) Then sRsn = "N"
                    If sRsn = "C" Then
                        'PSMS_STREAMEND
                        MsgBox(CBizCom.PSMGetString(CBizCom.FUNC.MSG_STREAMEND))
                    Else
                        Dim okCancelBox As New ObvanorMsgBoxOKCancel(CBizCom.PSMGetString(CBizCom.FUNC.STREAM_REQ), frmMDI)
                        If okCancelBox.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                            'PSMS_LOGIN_NOSIG '필기진행중...
                            StartLogin("Y")
                            Return False
                        End If
                    End If
                Case "Err_WrongMeetingPw"
                    '비밀번호 입력 ="Err_WrongMeetingPw"
                    SetErrorMsg(BizCom.CBizCom.PSMGetString(BizCom.CBizCom.FUNC.XBELL_OALREDY)) 'PSMS_INPUT_WRONG_PASS
                ' Shows the server's own message text, then opens the update menu in the main
                ' window.
                Case "Err_NeedUpdate" '업데이트
                    Dim sMsg As String = dt.Rows(0)("msg")
                    SetErrorMsg(sMsg)
                    frmMDI.MainMenuStripControl1.SelectUpdateMenu()
                Case "Err_EmergencyMsg"
                    Dim sMsg As String = dt.Rows(0)("msg")
                    SetErrorMsg(sMsg)
                ' The "ok" reply sets the cookie, image and collection path like the meetinginfo
                ' path, but leaves the module code unchanged.
                Case "ok"
                    ConsoleWriteLine("Login OK")
                    'Streaming Response Message Parsing
                    m_sCookie = dt.Rows(0)("cookie").ToString
                    m_sWebImgPath = dt.Rows(0)("img")

                    If dt.Columns.Contains("grupname") Then
                        m_sCollectionPath = dt.Rows(0)("grupname").ToString
                    Else
                        m_sCollectionPath = "Join"
                    End If

                    Module_Network.SetLocalServerInfo(XmlTables("localSvrInfo"))

                    Return True
            End Select
            ' Error codes are logged, and then the method falls through to False.
            ConsoleWriteLine(Params)
        End If

        Return False
    End Function

    Private Sub SetErrorMsg(ByVal sText As String)
        frmMDI.ShowObvanorMsgBox(sText)
    End Sub

    ''' <summary>
    ''' Counts the SQLite rows for the chosen file and shows the count as the end of the page range.
    ''' Collections are looked up by the path with DEFAULT_PATH removed. Imports drop the
    ''' DEFAULT_PATH\Imports\ prefix and the ".lol2" extension, so that folder's "abc.lol2" becomes
    ''' "abc". No rows gives "0".
    ''' </summary>
    Private Sub SetSelectCollectionPath(ByVal _menuItem As MenuItem)
        Dim sData As DataTable = Nothing
        If btnCollection.IsChecked Then
            sData = SqliteHelper.SelectFileTableToFilePath(_menuItem.Tag.ToString.Replace(CBizCom.DEFAULT_PATH, ""))
        ElseIf btnImport.IsChecked Then
            sData = SqliteHelper.SelectDIImportFileTableWithNoteBook(_menuItem.Tag.ToString().Replace(String.Format("{0}\{1}\", CBizCom.DEFAULT_PATH, "Imports"), "").Replace(".lol2", ""))
        End If

        If sData IsNot Nothing AndAlso sData.Rows.Count > 0 Then
            NoteToIndexBox.Text = sData.Rows.Count.ToString()
        Else
            NoteToIndexBox.Text = "0"
        End If

        ' The full path from the Tag is what GetTargetPath returns after login.
        m_sTargetPath = _menuItem.Tag.ToString
        ContentSubButtonDisplay = _menuItem.Header.Text
    End Sub

#Region "get info meetingInfo"
    ''' <summary>
    ''' Turns the 1-based from/to boxes into a 0-based range clamped at zero and swaps the ends when
    ''' reversed. For example, From 5 To 2 gives 4 and 1, swapped to 1..4, which appends 1, 2, 3, 4.
    ''' Non-numeric text makes Integer.Parse throw.
    ''' </summary>
    Private Sub SetValueData()
        Dim nStartPagePosi As Integer = Integer.Parse(NoteFromIndexBox.Text) - 1
        Dim nEndPagePosi As Integer = Integer.Parse(NoteToIndexBox.Text) - 1

        If nStartPagePosi < 0 Then
            nStartPagePosi = 0
        End If

        If nEndPagePosi < 0 Then
            nEndPagePosi = 0
        End If

        If nEndPagePosi < nStartPagePosi Then
            Dim nTmp As Integer = nEndPagePosi
            nEndPagePosi = nStartPagePosi
            nStartPagePosi = nTmp
        End If

        For nIndex As Integer = nStartPagePosi To nEndPagePosi
            m_nSelectedIndexes.Add(nIndex)
        Next
    End Sub
#End Region

    Public Overrides Sub OnApplyTemplate()
        MyBase.OnApplyTemplate()
    End Sub

    ''' <summary>
    ''' Keeps only digits in the password and puts the caret back at its earlier position. Assigning
    ''' Text raises TextChanged once more, but the second pass finds only digits and leaves the text
    ''' as is.
    ''' </summary>
    Private Sub PasswordBox_TextChanged(sender As Object, e As TextChangedEventArgs) Handles PasswordBox.TextChanged
        Dim nPos As Integer
        Dim sResult As String
        Dim txtBox As TextBox = sender
        nPos = txtBox.SelectionStart
        Dim sText As String = txtBox.Text
        sResult = ""
        For Each ch As Char In sText.ToCharArray()
            Dim sChar As String = ch
            If IsNumeric(sChar) Then
                sResult &= sChar
            End If
        Next
        txtBox.Text = sResult
        ' This puts the caret back where it was.
        txtBox.Select(nPos, 0)
    End Sub

    ''' <summary>
    ''' Strips characters that cannot appear in file names, plus "+" and ".", from both the user
    ''' name and the group title. For example, "a/b.c" becomes "abc". The caret returns to its
    ''' earlier index.
    ''' </summary>
    Private Sub GroupTitleBox_TextChanged(sender As Object, e As TextChangedEventArgs) Handles GroupTitleBox.TextChanged, UsernameBox.TextChanged
        Dim nPos As Integer
        Dim sResult As String
        Dim txtBox As TextBox = sender
        nPos = txtBox.SelectionStart
        Dim sText As String = txtBox.Text
        sResult = ""
        For Each ch As Char In sText.ToCharArray()
            Dim sChar As String = ch
            Select Case sChar
                Case "'", "/", ":", "*", "?", "<", ">", """", "\", "|", "+", "."
                Case Else
                    sResult &= sChar
            End Select
        Next
        txtBox.Text = sResult
        txtBox.Select(nPos, 0)
    End Sub

    Private Sub GroupTitleBox_TextInput(sender As Object, e As System.Windows.Input.TextCompositionEventArgs) Handles GroupTitleBox.TextInput
        Module1.ConsoleWriteLine("TEXT={0}", e.Text)
        Select Case e.Text
            ' A second removal of the same characters as they are typed into the group title.
            Case "''", "/", ":", "*", "?", "<", ">", """", "\", "|", "+", "."
                GroupTitleBox.Text = GroupTitleBox.Text.Replace(e.Text, "")
        End Select
    End Sub


    ''' <summary>
    ''' The height uses the panel flag before it is flipped. A closed panel adds SERVERINFOHEIGHT +
    ''' 10 (130) and shows "&lt;&lt;"; an open one removes it and shows "&gt;&gt;".
    ''' </summary>
    Private Sub btnServerList_Click(sender As Object, e As RoutedEventArgs) Handles btnServerList.Click
        Dim sText As String

        If bServerInfoOn Then
            nServerInfoHeight = 0
            sText = CBizCom.PSMGetString(CBizCom.FUNC.STREAM_SERVERLIST) + "  " + GetSelectedServerName() + "  >>"
        Else
            nServerInfoHeight = SERVERINFOHEIGHT + 10
            sText = CBizCom.PSMGetString(CBizCom.FUNC.STREAM_SERVERLIST) + "  " + GetSelectedServerName() + "  <<"
        End If

        Me.Height = nChangeHeight + nLockHeight + nServerInfoHeight
        bServerInfoOn = Not bServerInfoOn
        btnServerList.Content = sText
    End Sub

    ''' <summary>
    ''' Returns the bracketed name part of the selected entry, so "host:port[Name]" yields "[Name]".
    ''' The private server returns a fixed label, and entries without a well-ordered bracket pair
    ''' return an empty string.
    ''' </summary>
    Public Function GetSelectedServerName() As String
        If CheckPrivateServer.IsChecked Then
            Return "[Private Server]"
        Else
            Dim ll As System.Windows.Controls.ComboBoxItem = cboOtherServerList.SelectedItem
            Dim s As Integer = ll.Content.IndexOf("[")
            Dim e As Integer = ll.Content.IndexOf("]")

            If (s < 0 Or e < 0) Then
                Return ""
            End If

            If e <= s Then
                Return ""
            End If

            Return ll.Content.Substring(s, e - s + 1)
        End If
    End Function

    ''' <summary>
    ''' True while the server panel is expanded. btnServerList_Click flips it, and the other
    ''' handlers read it to pick the caption arrow.
    ''' </summary>
    Dim bServerInfoOn As Boolean = False
    ''' <summary>
    ''' Private mode enables only the port box, switches to the private web port, and persists the
    ''' mode. The caption and panel height keep the current panel state. Exceptions are swallowed,
    ''' so a failure leaves the UI partly updated.
    ''' </summary>
    Private Sub CheckPrivateServer_Checked(sender As Object, e As RoutedEventArgs) Handles CheckPrivateServer.Checked
        Try
            txtPrivateServerPort.IsEnabled = True
            btnSearhServer.IsEnabled = False
            btnAddServer.IsEnabled = False
            btnDelServer.IsEnabled = False
            cboOtherServerList.IsEnabled = False

            CheckOtherServer.IsChecked = False

            m_bLocalServerMode = True
            WebPort = PrivateServerWebPort
            SetRegistryKey("LocalServerMode", m_bLocalServerMode)

            If bServerInfoOn Then
                nServerInfoHeight = SERVERINFOHEIGHT + 10
                btnServerList.Content = CBizCom.PSMGetString(CBizCom.FUNC.STREAM_SERVERLIST) + "  " + GetSelectedServerName() + "  <<"
            Else
                nServerInfoHeight = 0
                btnServerList.Content = CBizCom.PSMGetString(CBizCom.FUNC.STREAM_SERVERLIST) + "  " + GetSelectedServerName() + "  >>"
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Other-server mode enables the list tools, persists the mode, and applies the current combo
    ''' entry's domain and port.
    ''' </summary>
    Private Sub CheckOtherServer_Checked(sender As Object, e As RoutedEventArgs) Handles CheckOtherServer.Checked
        Try
            txtPrivateServerPort.IsEnabled = False
            btnSearhServer.IsEnabled = True
            btnAddServer.IsEnabled = True
            btnDelServer.IsEnabled = True
            cboOtherServerList.IsEnabled = True

            CheckPrivateServer.IsChecked = False
            m_bLocalServerMode = False
            SetRegistryKey("LocalServerMode", m_bLocalServerMode)

            cboOtherServerList_SelectionChanged(Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Storing the IP in LoginDomain before reloading lets LoadOtherServer preselect the new entry.
    ''' The selection handler then applies its port and type.
    ''' </summary>
    Private Sub AddServer(ByVal sIP As String, ByVal sName As String, ByVal sPort As String, ByVal sType As String)
        SqliteHelper.InsertStreamOtherServer(sIP, sName, sPort, sType)
        Module_Network.LoginDomain = sIP
        LoadOtherServer()
        cboOtherServerList_SelectionChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The handler is detached while the list is rebuilt, so clearing and adding items do not apply
    ''' a server. Index 0 is always the fixed global entry with an empty IP. Owners see only type-1
    ''' servers, joiners see all. The entry whose first column equals LoginDomain is selected; count
    ''' starts at 1 to skip the fixed entry.
    ''' </summary>
    Public Sub LoadOtherServer()
        RemoveHandler cboOtherServerList.SelectionChanged, AddressOf cboOtherServerList_SelectionChanged
        cboOtherServerList.Items.Clear()

        Dim sActIpList As List(Of String) = New List(Of String)
        Dim dt As DataTable
        Dim count As Integer
        AddCboItem("", "Obvanor Global", "")
        If m_UserType = Module_Network.UserType.OWNER Then
            dt = SqliteHelper.SelectStreamOtherListByType(1)
        Else
            dt = SqliteHelper.SelectStreamOtherList()
        End If

        Dim SelectedIndex As Integer = 0
        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
            count = 1
            For Each r As DataRow In dt.Rows
                AddCboItem(r("IPAddr"), r("Name"), r("Port"))
                If LoginDomain = r(0) Then
                    SelectedIndex = count
                End If
                count = count + 1
            Next
        End If

        cboOtherServerList.SelectedIndex = SelectedIndex
        AddHandler cboOtherServerList.SelectionChanged, AddressOf cboOtherServerList_SelectionChanged
    End Sub

    ''' <summary>
    ''' Shows "ip[name]" or "ip:port[name]", which GetSelectedServerName parses. The Tag keeps the
    ''' bare IP for database lookups.
    ''' </summary>
    Public Sub AddCboItem(ByVal sIP As String, ByVal sName As String, ByVal sPort As String)
        Dim menu As New System.Windows.Controls.ComboBoxItem

        If String.IsNullOrEmpty(sPort) Then
            menu.Content = sIP & "[" & sName & "]"
        Else
            menu.Content = String.Format("{0}:{1}[{2}]", sIP, sPort, sName)
        End If
        menu.Tag = sIP
        menu.Style = Nothing
        cboOtherServerList.Items.Add(menu)
    End Sub


    ''' <summary>
    ''' Index 0 restores the meeting domain and ports. Other entries are looked up by IP to set the
    ''' domain and web port. A type-"0" server fills the code with the last code used there, or nine
    ''' zeros, and hides the code fields. Also called directly with Nothing arguments.
    ''' </summary>
    Private Sub cboOtherServerList_SelectionChanged(sender As Object, e As SelectionChangedEventArgs) Handles cboOtherServerList.SelectionChanged
        If cboOtherServerList.SelectedIndex <> -1 Then
            If cboOtherServerList.SelectedIndex = 0 Then
                'Obvanor Global
                LoginDomain = MeetingDomain
                SockPort = MeetingSockPort
                WebPort = MeetingWebPort

                txtGroupTitle.Visibility = Windows.Visibility.Visible
                If m_UserType = Module_Network.UserType.OWNER Then
                    GroupCodeBox.Visibility = Windows.Visibility.Collapsed
                Else
                    GroupCodeBox.Visibility = Windows.Visibility.Visible
                End If
            Else
                Dim item As System.Windows.Controls.ComboBoxItem = cboOtherServerList.SelectedItem
                Dim dt As DataTable = SqliteHelper.SelectStreamOtherListByIP(item.Tag)
                If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                    LoginDomain = dt.Rows(0)("IPAddr")
                    WebPort = dt.Rows(0)("Port")

                    If dt.Rows(0)("Type") = "0" Then
                        Dim sLastCode As String = SqliteHelper.GetStreamingLastCode(LoginDomain)
                        If String.IsNullOrEmpty(sLastCode) Then
                            GroupCodeBox.Text = "000000000"
                        Else
                            GroupCodeBox.Text = sLastCode
                        End If
                        txtGroupTitle.Visibility = Windows.Visibility.Collapsed
                        GroupCodeBox.Visibility = Windows.Visibility.Collapsed
                    Else
                        txtGroupTitle.Visibility = Windows.Visibility.Visible
                        GroupCodeBox.Visibility = Windows.Visibility.Visible
                    End If
                End If
            End If
        End If

        If bServerInfoOn Then
            btnServerList.Content = CBizCom.PSMGetString(CBizCom.FUNC.STREAM_SERVERLIST) + "  " + GetSelectedServerName() + "  <<"
        Else
            btnServerList.Content = CBizCom.PSMGetString(CBizCom.FUNC.STREAM_SERVERLIST) + "  " + GetSelectedServerName() + "  >>"
        End If
    End Sub

    Private Sub btnSearhServer_Click(sender As Object, e As RoutedEventArgs) Handles btnSearhServer.Click
        ' The search dialog receives the role. On OK, its chosen server is added and selected.
        UdpList = New frmUdpList
        UdpList.m_UserType = m_UserType
        If UdpList.ShowDialog = Windows.Forms.DialogResult.OK Then
            AddServer(UdpList.sIP, UdpList.sName, UdpList.sPort, UdpList.sType)
        End If

    End Sub

    Private Sub btnAddServer_Click(sender As Object, e As RoutedEventArgs) Handles btnAddServer.Click
        ' On OK, the manually entered server is stored and selected through AddServer.
        Dim frm As New frmOtherServerInput
        If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
            AddServer(frm.sIP, frm.sName, frm.sPort, frm.sType)
        End If


    End Sub

    ''' <summary>
    ''' Deletes the selected entry by its IP Tag, rebuilds the list, and returns the selection to
    ''' the fixed first entry so the meeting defaults are applied.
    ''' </summary>
    Private Sub btnDelServer_Click(sender As Object, e As RoutedEventArgs) Handles btnDelServer.Click
        Dim item As System.Windows.Controls.ComboBoxItem = cboOtherServerList.SelectedItem
        Dim sIP As String = item.Tag

        SqliteHelper.DeleteStreamOtherList(sIP)
        LoadOtherServer()
        cboOtherServerList.SelectedIndex = 0

        cboOtherServerList_SelectionChanged(Nothing, Nothing)
    End Sub
End Class
