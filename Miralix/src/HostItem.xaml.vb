' Provides a WPF list row for one client that binds to itself: the constructor sets DataContext to
' the item, so XAML bindings read its properties, and the setters for display name, image path and
' the two write flags raise PropertyChanged to refresh them. The kick-out and write-admit buttons
' pass the stored host id back to the owning ObvanorClientInfo. When the row loads with imageUrl
' set, the photo comes from a local web cache file if one exists. Otherwise it is fetched
' asynchronously and written to that cache before the path is updated. memberGetViewItem is a
' separate plain holder of member fields and a form control.
Imports System.ComponentModel
Imports System.IO
Imports Spring.Social.Dropbox.Api
Imports System.Net

Public Class HostItem : Inherits System.Windows.Controls.ListViewItem
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' ClientInfo class for handle clients info
    ''' </summary>
    ''' <remarks></remarks>
    Private m_parent As ObvanorClientInfo

    ''' <summary>
    ''' host id
    ''' </summary>
    ''' <remarks></remarks>
    Private m_HostId As String
    ''' <summary>
    ''' Reads and writes m_HostId without raising PropertyChanged, so bindings are not told of
    ''' changes; both click handlers and the image download use this id.
    ''' </summary>
    Public Property ClientID() As String
        Get
            Return m_HostId
        End Get
        Set(ByVal value As String)
            m_HostId = value
        End Set
    End Property

    ''' <summary>
    ''' Host name
    ''' </summary>
    ''' <remarks></remarks>
    Private m_HostName As String
    ''' <summary>
    ''' Backed by m_Type, declared further down; like ClientID it raises no change notification.
    ''' </summary>
    Public Property ClientType() As Integer
        Get
            Return m_Type
        End Get
        Set(ByVal value As Integer)
            m_Type = value
        End Set
    End Property

    ''' <summary>
    ''' Host name
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ClientDisplayName() As String
        Get
            Return m_HostName
        End Get
        Set(ByVal value As String)
            m_HostName = value
            ' Signal that the name has changed.

            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ClientDisplayName"))
        End Set
    End Property

    ''' <summary>
    ''' Host image path
    ''' </summary>
    ''' <remarks></remarks>
    Private m_ImgPath As String = _Default_Photo
    ''' <summary>
    ''' Pack URI of the bundled placeholder photo; m_ImgPath starts with it, and DownloadUserImage
    ''' falls back to it when a request cannot be started.
    ''' </summary>
    Private Const _Default_Photo As String = "/Miralix;component/Resources/Streamming/participants/p_pic.png"

    Private m_Type As Integer
    Public Property ClientImagePath() As String
        Get
            Return m_ImgPath
        End Get

        Set(ByVal value As String)
            m_ImgPath = value
            ' Signal that the value has changed.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ClientImagePath"))
        End Set
    End Property

    ''' <summary>
    ''' Permission for each clients
    ''' </summary>
    ''' <remarks></remarks>
    Private m_bPermission As Boolean = True
    Public Property PermissionToWrite() As Boolean
        Get
            Return m_bPermission
        End Get
        Set(ByVal value As Boolean)
            m_bPermission = value
            ' Signal that the value has changed.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("PermissionToWrite"))
        End Set
    End Property

    ''' <summary>
    ''' Permission for each clients
    ''' </summary>
    ''' <remarks></remarks>
    Private m_bWrite As Boolean = True
    ''' <summary>
    ''' Starts True; its value at click time is what WriteAdmit_Click sends to the parent.
    ''' </summary>
    Public Property WriteCheck() As Boolean
        Get
            Return m_bWrite
        End Get
        Set(ByVal value As Boolean)
            m_bWrite = value
            ' Signal that the value has changed.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("WriteCheck"))
        End Set
    End Property

    ''' <summary>
    ''' Public constructor by controle info
    ''' </summary>
    ''' <param name="_parent">Parent point</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal _parent As ObvanorClientInfo)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.DataContext = Me
        ' m_parent must not be Nothing, because both click handlers and DownloadUserImage
        ' dereference it.
        m_parent = _parent
    End Sub

    Private Sub btnClient2kickout_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        m_parent.Clientkickout_Click(m_HostId)
    End Sub

    Private Sub WriteAdmit_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Sends the id together with the current WriteCheck value and a fixed False as the third
        ' argument.
        m_parent.WriteAdmit_Click(m_HostId, WriteCheck, False)
    End Sub


    ' Implement the INotifyPropertyChanged interface.
    Public Event PropertyChanged As PropertyChangedEventHandler Implements _
        INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Set by the creator before the row loads; HostItem_Loaded reads it and skips any download
    ''' when it is empty.
    ''' </summary>
    Public imageUrl As String
    Private Sub DownloadUserImage(ByVal sUsrImgPath As String, ByVal nUsrId As String)
        ConsoleWriteLine("DownloadUserImage(ByVal sUsrImgPath ={0}, ByVal nUsrId ={1})", sUsrImgPath, nUsrId)

        Dim strSaveFileName As String = sUsrImgPath.Replace("https://", "").Replace("http://", "").Replace("/", "_") + ".png"
        ' The book id prefix keeps the same URL cached separately per book: if GetBookId returns
        ' 7, the name becomes 7_host_a_b.jpg.png.
        strSaveFileName = m_parent.frmMDI.frmGr.GetBookId().ToString() + "_" + strSaveFileName

        Dim strWebCash As String = String.Format("{0}\{1}", BizCom.CBizCom.GetWebCashDir(), strSaveFileName)
        ConsoleWriteLine("File WebCash {0}", strWebCash)
        ' A cache hit returns early, so no network request is made.
        If File.Exists(strWebCash) Then
            Try
                ClientImagePath = strWebCash.Replace("\", "/")
                ConsoleWriteLine("WebCache    ImgPath : {0}", strWebCash)
                Return
            Catch ex As Exception
                ConsoleWriteLine("User Image Download error")
            End Try
        End If

        Dim cli As New System.Net.WebClient
        Try
            AddHandler cli.OpenReadCompleted, AddressOf DownLoadImage_Completed
            ' The save file name travels as UserState, so the completion handler writes to the
            ' same cache path without recomputing it.
            cli.OpenReadAsync(New Uri(sUsrImgPath.Replace("\", "/")), strSaveFileName)
        Catch ex As Exception
            RemoveHandler cli.OpenReadCompleted, AddressOf DownLoadImage_Completed
            ConsoleWriteLine("Member Photo Download error : {0}", ex.Message)
            ' Reached when the request cannot be started, for example on a malformed URI, so the
            ' placeholder photo is shown.
            ClientImagePath = _Default_Photo
        Finally
            If Not cli Is Nothing Then cli.Dispose()
        End Try
    End Sub

    Private Sub DownLoadImage_Completed(ByVal sender As Object, ByVal e As System.Net.OpenReadCompletedEventArgs)
        ' On cancellation or error the path is left unchanged, so the row keeps its current image.
        If e.Cancelled() Or Not e.Error Is Nothing Then
            ConsoleWriteLine("Member Photo Download error, id : {0}", e.UserState)
            Return
        End If

        Dim cli As Module_Network.WebClient = TryCast(sender, Module_Network.WebClient)
        Dim strSaveFileName As String = TryCast(e.UserState, String)
        Dim strSavePath As String = BizCom.CBizCom.GetWebCashDir + "\" + strSaveFileName
        ConsoleWriteLine("Save Image Path = {0}", strSavePath)

        Try
            Using imgStream As Stream = e.Result
                ' Decoding before saving means a response that is not an image throws here and is
                ' caught below, so no file is written for it.
                Using img As System.Drawing.Image = System.Drawing.Image.FromStream(imgStream)
                    img.Save(strSavePath)
                End Using
            End Using
            ConsoleWriteLine("Member Photo Download - id : {0}", e.UserState)
            ' Uses forward slashes, the same form as the cache-hit branch.
            ClientImagePath = strSavePath.Replace("\", "/")
            ConsoleWriteLine("ImgPath : {0}", strSavePath)
        Catch ex As Exception
            ConsoleWriteLine("User Image Download error")
        End Try
    End Sub

    ''' <summary>
    ''' Each Loaded event repeats the lookup; after one successful download, later loads find the
    ''' cached file.
    ''' </summary>
    Private Sub HostItem_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' This stuff can't be run in the constructor
        If String.IsNullOrEmpty(imageUrl) Then

        Else
            DownloadUserImage(Me.imageUrl, Me.ClientID)
        End If
    End Sub
End Class

''' <summary>
''' class for getting meeting information
''' </summary>
''' <remarks></remarks>
Public Class memberGetViewItem
    ''' <summary>
    ''' Public fields with no logic; lbl holds a Windows Forms CheckBox rather than a WPF control.
    ''' </summary>
    Public memberId As String
    Public memberURL As String
    Public memberName As String
    Public memberImage As String
    Public pic As PictureBox
    Public lbl As System.Windows.Forms.CheckBox

End Class
