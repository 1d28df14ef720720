Imports System.ComponentModel
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Windows
Imports Spring.Social.Dropbox.Api
Imports Spring.Social.Dropbox.Connect
Imports Spring.Social.OAuth1

Partial Public Class DropBoxPanelControl
    Inherits System.Windows.Controls.UserControl
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private Const DropboxAppKey As String = "YOUR_APP_KEY"
    Private Const DropboxAppSecret As String = "YOUR_APP_SECRET"

    Private bResetDelete As ManualResetEvent
    Private deleteSync As String
    Private sImportLabelText As String
    Private bImportCircleVisible As Visibility = Visibility.Visible
    Private bImportLoading As Visibility = Visibility.Collapsed
    ''' <summary>True while the panel is open (see NoteExpand).</summary>
    Private bExpandMenu As Boolean = True
    Private m_bInit As Boolean = True
    Public bImportStopFlag As Boolean
    Private bStopCheck As Boolean
    Private nNoteGridMaxHeight As Double = Double.PositiveInfinity
    Private nImportGridMaxHeight As Double = Double.PositiveInfinity
    Private nBroadcastGridMaxHeight As Double = Double.PositiveInfinity

    Public Sub New()
        InitializeComponent()

        m_localfile = New List(Of DirectoryTreeViewItem)
        uploadList = New List(Of String)
        conflictList = New List(Of Entry)
        downloadList = New List(Of String)
        m_Dropboxfile = New List(Of Entry)
        m_DropboxModify = New List(Of Entry)
        m_DropboxOldfile = New List(Of Entry)
        m_DropboxDelFile = New Dictionary(Of String, ArrayList)
        newLocalFile = New List(Of String)
        DropBoxDeleteList = New List(Of String)
        FailList = New List(Of String)

        bResetDownload = New ManualResetEvent(False)
        bResetUpload = New ManualResetEvent(False)
        bResetDelta = New ManualResetEvent(False)
        bResetDelete = New ManualResetEvent(False)

        ' Each callback kind locks its own object: distinct literals are distinct strings.
        UploadPDFLock = "UploadPDFLock"
        UploadLock = "UploadLock"
        UploadCloudLock = "UploadCloudLock"
        downLoadSync = "downLoadSync"
        ConflictSync = "ConflictSync"
        cloudDownSync = "cloudDownSync"
        newdownLoadSync = "newdownLoadSync"
        deleteSync = "deleteSync"
    End Sub

    ''' <summary>
    ''' Loads DropBoxPanelControl.xaml and connects each named element to the field of the same name, as the generated
    ''' part of a view does.
    ''' </summary>
    Public Sub InitializeComponent()
        If _contentLoaded Then Return
        _contentLoaded = True
        Dim view As FrameworkElement = CType(Application.LoadComponent(New Uri("/Miralix;component/DropBoxPanelControl.xaml", UriKind.Relative)), FrameworkElement)
        For Each field As PropertyInfo In GetType(DropBoxPanelControl).GetProperties(BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
            Dim element As Object = view.FindName(field.Name)
            If element IsNot Nothing AndAlso field.CanWrite Then field.SetValue(Me, element, Nothing)
        Next
        view.DataContext = Me
        Me.Content = view
    End Sub

    Private Sub DropBoxPanelControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        m_bInit = False
    End Sub

    Private Sub btnExpand_Click(sender As Object, e As RoutedEventArgs) Handles btnExpand.Click, btnExpand_small.Click
        ' Clicks are ignored until SetOwnerHandle has run and while frmGr is dragging.
        If frmMDI Is Nothing Then Exit Sub
        If frmMDI.frmGr.m_bDrag Then Exit Sub

        NoteExpand()

        frmMDI.CheckExpandItem(True)
    End Sub

#Region "Grid heights"
    Public Property NoteGridMaxHeight As Double
        Get
            Return nNoteGridMaxHeight
        End Get
        Set(value As Double)
            nNoteGridMaxHeight = Math.Max(0, value)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("NoteGridMaxHeight"))
        End Set
    End Property

    Public Property ImportGridMaxHeight As Double
        Get
            Return nImportGridMaxHeight
        End Get
        Set(value As Double)
            nImportGridMaxHeight = Math.Max(0, value)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ImportGridMaxHeight"))
        End Set
    End Property

    Public Property BroadcastGridMaxHeight As Double
        Get
            Return nBroadcastGridMaxHeight
        End Get
        Set(value As Double)
            nBroadcastGridMaxHeight = Math.Max(0, value)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("BroadcastGridMaxHeight"))
        End Set
    End Property
#End Region

#Region "Counts"
    Public Sub Refresh()
        NoteBookListView.BookRefresh()
        SetNoteBookFileCount()
    End Sub

    Public Sub SetNoteBookFileCount()
        NoteBookFileCount.Text = NoteBookListView.getItemCount().ToString()
    End Sub

    Public Sub SetImportFileCount()
        ImportFileCount.Text = ImportFileList.getItemCount().ToString()
    End Sub

    Public Sub SetBroadcastFileCount()
        BroadFileCount.Text = BroadCastList.getItemCount().ToString()
    End Sub
#End Region

#Region "DI Import"
    Sub DIImport_Start()
        bImporting = True
        bStopCheck = False
        frmMDI.MenuLockWithImport(False)
        StartDISetup(1)
    End Sub

    ''' <summary>
    ''' Ends an import. A stopped import keeps the new-notes row, with its count, for a later start.
    ''' </summary>
    Sub Import_Finish(ByVal bStop As Boolean)
        bImporting = False
        If bStop Then
            InitImportChecked()
        Else
            ChangeNewImportVisible(False)
        End If
        SetImportFileCount()
    End Sub
#End Region

#Region "Dropbox"
    ''' <summary>
    ''' Signs in to Dropbox with the stored token, or with a new one from the OAuth exchange, and keeps it in the User
    ''' table; signing out forgets the token.
    ''' </summary>
    Friend Sub SyncDropbox(ByVal state As DropboxState)
        Select Case state
            Case DropboxState.LogIn
                Dim provider As New DropboxServiceProvider(DropboxAppKey, DropboxAppSecret, AccessLevel.AppFolder)
                Dim sValue As String = SqliteHelper.SelectUserTableByTValue()
                Dim sSecret As String = SqliteHelper.SelectUserTableByTSecret()
                If String.IsNullOrEmpty(sValue) Then
                    Dim requestToken As OAuthToken = provider.OAuthOperations.FetchRequestTokenAsync(Nothing, Nothing).Result
                    Dim accessToken As OAuthToken = provider.OAuthOperations.ExchangeForAccessTokenAsync(New AuthorizedRequestToken(requestToken, Nothing), Nothing).Result
                    sValue = accessToken.Value
                    sSecret = accessToken.Secret
                End If
                dropbox = provider.GetApi(sValue, sSecret)
                UserName = dropbox.GetUserProfileAsync().Result.DisplayName
                Dim dtUser As DataTable = SqliteHelper.SetUserTable()
                dtUser.Rows.Add(UserName, sValue, sSecret)
                SqliteHelper.InsertUserTable(dtUser)
                bDropboxLogin = True
            Case DropboxState.LogOut
                SqliteHelper.DeleteUserTable()
                dropbox = Nothing
                UserName = String.Empty
                bDropboxLogin = False
        End Select
        g_DropboxUsrName = UserName
        frmMDI.m_bDropBox = bDropboxLogin
        frmMDI.MainMenuStripControl1.SetDropboxCondition()
    End Sub

    ''' <summary>Empties what the last sync left before a new one starts.</summary>
    Public Sub ResetAllList()
        m_localfile.Clear()
        uploadList.Clear()
        conflictList.Clear()
        downloadList.Clear()
        m_Dropboxfile.Clear()
        m_DropboxModify.Clear()
        m_DropboxOldfile.Clear()
        m_DropboxDelFile.Clear()
        newLocalFile.Clear()
        FailList.Clear()
        bResetDownload.Reset()
        bResetUpload.Reset()
        bResetDelta.Reset()
        bResetDelete.Reset()
        nFileCount = 0
        nDeleteFileCount = 0
        bDropBoxError = False
    End Sub

    ''' <summary>Closes the sync window, which lets DropboxLoadingStart go on with the clean-up.</summary>
    Public Sub EndDropBoxProcess()
        frmMDI.DropLoadingProcessBarEnd(True)
    End Sub

    ''' <summary>
    ''' After a stop, a book folder left unpacked is packed back when the book is known locally (True), and removed
    ''' when it was a new book still downloading (False).
    ''' </summary>
    Private Function CheckDropBoxProcessState(ByVal bookPath As String) As Boolean
        Dim folder As String = Path.GetFileName(bookPath.Replace("\", "/").TrimEnd("/"c))
        If Not Directory.Exists(CBizCom.DEFAULT_PATH & "\" & folder) Then Return True
        Dim dt As DataTable = SqliteHelper.SelectFileTableToBookID(folder.Replace(".lol2", ""))
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            CompressionBook(folder)
            Return True
        End If
        Directory.Delete(CBizCom.DEFAULT_PATH & "\" & folder, True)
        Return False
    End Function

    ''' <summary>Groups cloud entries by their book folder, e.g. "/B1.lol2/s1.lol" under "/B1.lol2".</summary>
    Private Function FileSortForBook(ByVal entries As List(Of Entry)) As Dictionary(Of String, List(Of Entry))
        Dim books As New Dictionary(Of String, List(Of Entry))
        For Each item As Entry In entries
            Dim key As String = BookFolderOf(item.Path)
            If Not books.ContainsKey(key) Then books.Add(key, New List(Of Entry))
            books(key).Add(item)
        Next
        Return books
    End Function

    ''' <summary>Groups cloud paths by their book folder.</summary>
    Private Function FileSortForBook2(ByVal paths As List(Of String)) As Dictionary(Of String, List(Of String))
        Dim books As New Dictionary(Of String, List(Of String))
        For Each item As String In paths
            Dim key As String = BookFolderOf(item)
            If Not books.ContainsKey(key) Then books.Add(key, New List(Of String))
            books(key).Add(item)
        Next
        Return books
    End Function

    Private Shared Function BookFolderOf(ByVal cloudPath As String) As String
        Dim sPath As String = cloudPath.Replace("\", "/")
        Return sPath.Substring(0, Math.Max(0, sPath.LastIndexOf("/"c)))
    End Function

    ''' <summary>The book's info.lol of a changed book: stored and counted like its sheets.</summary>
    Private Sub BookInfoAction(ByVal _task As Task(Of DropboxFile))
        FileDownLoadAction(_task)
    End Sub

    Private Sub ModifyFileDownLoadAction(ByVal _task As Task(Of DropboxFile))
        FileDownLoadAction(_task)
    End Sub

    ''' <summary>Turns each downloaded book of the old format into a current book.</summary>
    Private Sub ConverterDownloadFile()
        For Each oldFile As Entry In m_DropboxOldfile
            frmGr.SetConvertlol(CBizCom.DEFAULT_PATH & "\" & Path.GetFileName(oldFile.Path), m_DropboxOldfile.Count)
        Next
        m_DropboxOldfile.Clear()
    End Sub

    ''' <summary>
    ''' The cloud clipboard: copied figures are written as a page's figures are (.lol) and go to /Cloud/Figure.lol, where
    ''' a paste on any PC of the account finds them.
    ''' </summary>
    Public Sub CopyCloudFigure(ByVal figures As ArrayList)
        Directory.CreateDirectory(CBizCom.DEFAULT_PATH & "\Cloud")
        DataModel_MintNote.WriteObject(CBizCom.DEFAULT_PATH & "\Cloud\Figure.lol", figures)
        UploadCloudFigure()
    End Sub

    ''' <summary>
    ''' The figures last copied to the cloud clipboard, sized to the canvas as a loaded page's are; Nothing when there
    ''' are none.
    ''' </summary>
    Public Function PasteCloudFigure(ByVal curSize As System.Drawing.Size) As ArrayList
        DownLoadCloudFigure()
        Dim figures As ArrayList = DataModel_MintNote.ReadObject(CBizCom.DEFAULT_PATH & "\Cloud\Figure.lol")
        If figures Is Nothing Then Return Nothing
        For Each fig As CFigure In figures
            fig.ZoomFigure(curSize)
        Next
        Return figures
    End Function

    ''' <summary>Collects every item under a tree item into m_localfile.</summary>
    Private Sub CollectionFile(ByVal item As DirectoryTreeViewItem)
        For Each child As DirectoryTreeViewItem In item.Items
            m_localfile.Add(child)
            If child.HasItems Then CollectionFile(child)
        Next
    End Sub
#End Region

End Class
