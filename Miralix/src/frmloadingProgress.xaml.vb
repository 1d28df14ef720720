' A WPF loading window with a progress bar and two status lines. init sets the title and the bar
' range, then draw updates the title and the bar value, so init comes first. The bar setters are
' queued through the Dispatcher at Background priority and return at once, so worker threads can
' call them. The title setters write directly and need the UI thread. Because of this, a title can
' change before the queued bar update shows.
Imports System.Windows.Threading
Imports System.Threading
Imports System.Net
Imports Evernote.EDAM
Imports Evernote.EDAM.Type
Imports System.Net.Json
Imports BizCom.CBizCom
Imports System.Xaml
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows.Input

Partial Public Class frmloadingProgress
    Public fileFullPath As String = String.Empty
    Dim bStart As Boolean = True

    Dim DownloadFullSize As Integer = 0
    Dim DownloadCurrentSize As Integer = 0

    Private WithEvents MiralixClientDownload As New WebClient()  'create an instance of the webclient class

    Private Sub LoadingGrid_PreviewMouseDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' Marking the preview event handled stops it before it reaches child controls, so the grid
        ' blocks clicks while loading.
        e.Handled = True
    End Sub

    Private Sub LoadingGrid_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Input.KeyEventArgs)
        ' Keys are blocked the same way.
        e.Handled = True
    End Sub

    Sub ProcessMaximumValue(ByVal Value As Double)
        ' The lambda takes no parameters and is converted to SendOrPostCallback. Nothing is the
        ' ignored argument.
        Me.Dispatcher.BeginInvoke(DispatcherPriority.Background, New SendOrPostCallback(Sub()
                                                                                            Me.Progress1.SetValue(System.Windows.Controls.Primitives.RangeBase.MaximumProperty, Value)
                                                                                        End Sub), Nothing)
    End Sub

    ''' <summary>
    ''' Calls queued at the same priority run in order. init sets Maximum before Minimum, so a move
    ''' from 0–10 to 200–300 never has Minimum above Maximum.
    ''' </summary>
    Sub ProcessMinimumValue(ByVal Value As Double)
        Me.Dispatcher.BeginInvoke(DispatcherPriority.Background, New SendOrPostCallback(Sub()
                                                                                            Me.Progress1.SetValue(System.Windows.Controls.Primitives.RangeBase.MinimumProperty, Value)
                                                                                        End Sub), Nothing)
    End Sub

    ''' <summary>
    ''' Sets the value outright rather than adding to it. RangeBase coerces it into the range, so
    ''' 150 with range 0–100 shows 100.
    ''' </summary>
    Sub AddValue(ByVal Value As Double)
        Me.Dispatcher.BeginInvoke(DispatcherPriority.Background, New SendOrPostCallback(Sub()
                                                                                            Me.Progress1.SetValue(System.Windows.Controls.Primitives.RangeBase.ValueProperty, Value)
                                                                                        End Sub), Nothing)
    End Sub

    Public Sub UpdateStatusTitle1(ByVal status As String)
        ' A direct write with no Dispatcher, so it must run on the UI thread.
        StatusTitle1.SetValue(TextBlock.TextProperty, status)
    End Sub

    Public Sub UpdateStatusTitle2(ByVal status As String)
        StatusTitle2.SetValue(TextBlock.TextProperty, status)
    End Sub

    Private Sub frmloading_Initialized(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Initialized
        ' The state element is hidden from the start. Nothing shown here makes it visible.
        Me.procState.Visibility = Windows.Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' Starts a progress run: the title and the range of the bar.
    ''' </summary>
    Public Sub init(ByVal szStr As String, ByVal maxVal As Double, ByVal minVal As Double)
        UpdateStatusTitle1(szStr)
        ProcessMaximumValue(maxVal)
        ProcessMinimumValue(minVal)
    End Sub

    ''' <summary>
    ''' The title changes at once, while the bar value appears when the Dispatcher runs the queued
    ''' call.
    ''' </summary>
    Public Sub draw(ByVal szStr As String, ByVal val As Double)
        UpdateStatusTitle1(szStr)
        AddValue(val)
    End Sub

    Public Sub OnClose()
        Me.Close()
    End Sub


End Class
