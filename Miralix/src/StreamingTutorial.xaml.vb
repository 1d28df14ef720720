' Displays a single image in a draggable window, either from a URL or from an already-built
' BitmapImage. The constructor overload records which source was given. The Loaded handler then
' shows the matching image element, hides the other, and pushes the stored value back through its
' property to raise PropertyChanged. The window is its own DataContext, so its bindings read these
' properties. Escape or the exit button clears MainImage's source before closing.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media.Imaging

Partial Public Class StreamingTutorial
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' True when built from a URL. It decides which image element Loaded shows.
    ''' </summary>
    Private m_bUrl As Boolean
    Private m_MainUrl As String
    Private m_MainImg As BitmapImage
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Public Property MainImageUrl() As String
        Get
            Return m_MainUrl
        End Get
        Set(ByVal value As String)
            m_MainUrl = value
            ' Raising the event with the exact property name lets bindings against this window
            ' reread the value.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("MainImageUrl"))
        End Set
    End Property
    Public Property MainImageBitmap() As BitmapImage
        Get
            Return m_MainImg
        End Get
        Set(ByVal value As BitmapImage)
            m_MainImg = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("MainImageBitmap"))
        End Set
    End Property
    Public Sub New(ByVal sUrl As String)
        InitializeComponent()
        m_bUrl = True
        ' The field is set directly here, so no notification fires until Loaded reassigns it
        ' through the property.
        m_MainUrl = sUrl
        Me.DataContext = Me
    End Sub
    Public Sub New(ByVal sBitmap As BitmapImage)
        InitializeComponent()
        m_bUrl = False
        m_MainImg = sBitmap
        Me.DataContext = Me
    End Sub
    Private Sub StreamingTutorial_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If (e.Key = Key.Escape) Then
            MainImage.Source = Nothing
            Me.Close()
        End If
    End Sub
    Private Sub StreamingTutorial_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded
        If (m_bUrl = True) Then
            MainImage.Visibility = System.Windows.Visibility.Hidden
            MainImageWithUrl.Visibility = System.Windows.Visibility.Visible
            ' Reassigning the stored value through the setter raises PropertyChanged once the
            ' window is loaded, so the URL-bound element picks it up.
            MainImageUrl = m_MainUrl
        Else
            MainImage.Visibility = System.Windows.Visibility.Visible
            MainImageWithUrl.Visibility = System.Windows.Visibility.Hidden
            MainImageBitmap = m_MainImg
        End If
    End Sub
    Private Sub MainBorder_MouseEnter(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MainBorder.MouseEnter
        ' Taking focus on mouse-over lets the KeyDown handler receive Escape.
        Me.Focus()
    End Sub
    Private Sub MainBorder_MouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs) Handles MainBorder.MouseLeftButtonDown
        ' DragMove needs the left button held, and this handler only runs on a left-button press.
        Me.DragMove()
    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles btnExit.Click
        MainImage.Source = Nothing
        Me.Close()
    End Sub
End Class
