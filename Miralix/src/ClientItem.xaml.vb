' A list-view row that shows one client's name, photo, kick-out button and write-permission
' toggle, and binds to itself so that its setters' PropertyChanged events refresh the XAML.
' Kick-out and write clicks are passed to the owning ObvanorClientInfo, together with this row's
' client id. On Loaded, a non-empty imageUrl is first looked up in the web cache directory. On a
' miss it is downloaded asynchronously, re-saved into that cache, and then assigned to
' ClientImagePath. Write grants are counted in m_nPermission and capped by m_nShareLimit, which
' are counters outside this class.
Imports System.ComponentModel
Imports System.Net
Imports System.Windows

Public Class ClientItem
    Inherits System.Windows.Controls.ListViewItem
    Implements INotifyPropertyChanged

    Dim m_parent As ObvanorClientInfo

    ''' <summary>
    ''' Pack URI of the placeholder photo. It is the initial image and the fallback when a download
    ''' cannot be started.
    ''' </summary>
    Private Const _Default_Photo = "/Miralix;component/Resources/Streamming/participants/p_pic.png"
    Private m_ClientId As String
    Private m_ClientName As String
    Private m_ImgPath As String = _Default_Photo
    Private m_Type As Integer
    Private m_bKickout As Visibility = Visibility.Hidden

    Private m_bPermission As Boolean = False
    Private m_bWriteVisible As Visibility = Visibility.Hidden
    Private m_bWrite As Boolean = False

    Private m_btnWriteTooltip As String
    Private m_btnClient2kickoutTooltip As String


    ''' <summary>
    ''' Plain public field with no change notification. It must be set before the Loaded event,
    ''' because that is the only place a download is started from it.
    ''' </summary>
    Public imageUrl As String

    ''' <summary>
    ''' ClientID and ClientType raise no PropertyChanged, so bindings will not see changes made
    ''' after they are first read.
    ''' </summary>
    Public Property ClientID() As String
        Get
            Return m_ClientId
        End Get
        Set(ByVal val As String)
            m_ClientId = val
        End Set
    End Property

    Public Property ClientType() As Integer
        Get
            Return m_Type
        End Get
        Set(ByVal val As Integer)
            m_Type = val
        End Set
    End Property

    Public Property ClientDisplayName() As String
        Get
            Return m_ClientName
        End Get
        Set(ByVal val As String)
            m_ClientName = val
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ClientDisplayName"))
        End Set
    End Property

    Public Property ClientImagePath() As String
        Get
            Return m_ImgPath
        End Get
        Set(ByVal val As String)
            m_ImgPath = val
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ClientImagePath"))
        End Set
    End Property

    Public Property ClientKickout() As Visibility
        Get
            Return m_bKickout
        End Get
        Set(ByVal val As Visibility)
            m_bKickout = val
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ClientKickout"))
        End Set
    End Property

    Public Property WriteVisible() As Visibility
        Get
            Return m_bWriteVisible
        End Get
        Set(ByVal val As Visibility)
            m_bWriteVisible = val
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("WriteVisible"))
        End Set
    End Property

    Public Property PermissionToWrite() As Boolean
        Get
            Return m_bPermission
        End Get
        Set(ByVal val As Boolean)
            m_bPermission = val
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("PermissionToWrite"))
        End Set
    End Property

    Public Property WriteCheck() As Boolean
        Get
            Return m_bWrite
        End Get
        Set(ByVal val As Boolean)
            m_bWrite = val
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("WriteCheck"))
        End Set
    End Property

    Public Property btnWriteTooltip() As String
        Get
            Return m_btnWriteTooltip
        End Get
        Set(ByVal val As String)
            m_btnWriteTooltip = val
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("btnWriteTooltip"))
        End Set
    End Property



    Public Property btnClient2kickoutTooltip() As String
        Get
            Return m_btnClient2kickoutTooltip
        End Get
        Set(ByVal val As String)
            m_btnClient2kickoutTooltip = val
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("btnClient2kickoutTooltip"))
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Sub New(ByVal _parent As ObvanorClientInfo)
        InitializeComponent()
        ' Makes the item its own binding source, so the XAML bindings resolve against the
        ' properties of this class.
        DataContext = Me
        m_parent = _parent

        ' LoadToolTip writes the backing field directly, so it raises no PropertyChanged for the
        ' kick-out tooltip.
        LoadToolTip()

    End Sub

    Private Sub btnClient2kickout_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        m_parent.Clientkickout_Click(m_ClientId)
    End Sub

    Private Sub btnWrite_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)


        ' IsChecked is a nullable Boolean, and Nothing counts as False here, which takes the
        ' revoke branch. Example: with a limit of 3 and a count of 2, the grant goes through and
        ' the count becomes 3. The next check is refused.
        If CType(sender, Controls.Primitives.ToggleButton).IsChecked Then
            If m_nPermission < m_nShareLimit Then
                m_nPermission = m_nPermission + 1
                m_parent.WriteAdmit_Click(m_ClientId, WriteCheck, False)
                ConsoleWriteLine("Do permission. Num = {0}, ShareLimit = {1}", m_nPermission, m_nShareLimit)
            Else
                ' A refused grant clears WriteCheck and raises PropertyChanged, so anything bound
                ' to it reflects the refusal. A message is then shown.
                WriteCheck = False
                ConsoleWriteLine("Do not permission. Num = {0}, ShareLimit = {1}", m_nPermission, m_nShareLimit)
                MsgBox(BizCom.CBizCom.PSMGetString(1391))
            End If
        Else
            ' Unchecking frees one slot and reports the revoke to the parent using the current
            ' WriteCheck value.
            m_nPermission = m_nPermission - 1
            m_parent.WriteAdmit_Click(m_ClientId, WriteCheck, False)
        End If
    End Sub

    Public Sub LoadToolTip()
        m_btnClient2kickoutTooltip = BizCom.CBizCom.PSMGetString(1163)

    End Sub

    Private Sub DownloadUserImage(ByVal sUsrImgPath As String, ByVal nUsrId As String)
        ConsoleWriteLine("DownloadUserImage(ByVal sUsrImgPath ={0}, ByVal nUsrId ={1})", sUsrImgPath, nUsrId)
        Dim sFilename As String = sUsrImgPath
        sFilename = sFilename.Replace("https://", "").Replace("http://", "").Replace("/", "_") + ".png"
        sFilename = m_parent.frmMDI.frmGr.GetBookId.ToString + "_" + sFilename
        Dim sFilepath As String = String.Format("{0}\{1}", BizCom.CBizCom.GetWebCashDir(), sFilename)

        ConsoleWriteLine("File WebCash {0}", sFilepath)

        ' On a cache hit the local file is used directly, with backslashes turned into forward
        ' slashes, and no download is made.
        If IO.File.Exists(sFilepath) Then
            Try

                ClientImagePath = sFilepath.Replace("\", "/")
                ConsoleWriteLine("WebCache    ImgPath : {0}", sFilepath)
                Return
            Catch ex As Exception
                ConsoleWriteLine("User Image Download error")
            End Try
        End If

        Dim webClient As New System.Net.WebClient()
        Try
            AddHandler webClient.OpenReadCompleted, AddressOf DownLoadImage_Completed
            ' The cache filename is passed as the user state so that the completion handler knows
            ' where to save the image.
            webClient.OpenReadAsync(New Uri(sUsrImgPath.Replace("\", "/")), sFilename)
        Catch ex As Exception
            RemoveHandler webClient.OpenReadCompleted, AddressOf DownLoadImage_Completed
            ConsoleWriteLine("Member Photo Download error : {0}", ex.Message)
            ' If the download cannot be started, the handler is detached and the placeholder photo
            ' is restored.
            ClientImagePath = _Default_Photo
        Finally
            If webClient IsNot Nothing Then
                webClient.Dispose()
            End If
        End Try
    End Sub

    Private Sub DownLoadImage_Completed(ByVal sender As Object, ByVal e As System.Net.OpenReadCompletedEventArgs)
        ' A cancelled or failed download is only logged, and the current image stays in place.
        If e.Cancelled Or e.Error IsNot Nothing Then
            ConsoleWriteLine("Member Photo Download error, id : {0}", e.UserState)
        Else
            Dim webClient As Module_Network.WebClient = TryCast(sender, Module_Network.WebClient)
            Dim sFilename As String = TryCast(e.UserState, String)
            Dim sFilepath As String = BizCom.CBizCom.GetWebCashDir() + "\" + sFilename
            ConsoleWriteLine("Save Image Path = {0}", sFilepath)
            Try
                'Save to local, Convert png, save into Image
                Using resultStream As IO.Stream = e.Result
                    ' Decodes the downloaded bytes and writes them under the cache name. The next
                    ' Loaded event for the same URL and book then finds the file through
                    ' File.Exists.
                    Using img As System.Drawing.Image = System.Drawing.Image.FromStream(resultStream)
                        img.Save(sFilepath)
                    End Using
                End Using
                '
                'Set Image path to Source
                ConsoleWriteLine("Member Photo Download - id : {0}", e.UserState)
                ' ClientImagePath is only updated after the file has been saved. If decoding or
                ' saving throws, the previous image remains.
                ClientImagePath = sFilepath.Replace("\", "/")
                ConsoleWriteLine("ImgPath : {0}", sFilepath)

            Catch ex As Exception
                ConsoleWriteLine("User Image Download error")
            End Try

        End If

    End Sub

    Private Sub ClientItem_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        ' A Nothing or empty imageUrl leaves the default photo and starts no download.
        If String.IsNullOrEmpty(imageUrl) Then
        Else
            DownloadUserImage(imageUrl, ClientID)

        End If
    End Sub


End Class
