Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' The Dropbox sync window: shown modally by DropboxLoadingStart, it runs the sync of the book panel on a worker
''' thread and shows its progress; the sync closes it through Finish. Every update may come from any thread.
''' </summary>
Partial Public Class frmloading2
    Protected m_frmGr As frmGround
    Private m_Panel As DropBoxPanelControl

    Sub New(ByVal _frmGr As frmGround, ByVal _panel As DropBoxPanelControl)
        InitializeComponent()
        m_frmGr = _frmGr
        m_Panel = _panel
    End Sub

    Private Sub frmloading2_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered
        Dim job As New Thread(AddressOf RunJob)
        job.IsBackground = True
        job.Start()
    End Sub

    Protected Overridable Sub RunJob()
        m_Panel.downLoadFileContent()
    End Sub

    Protected Overridable Sub btnCancel_Click(sender As Object, e As RoutedEventArgs) Handles btnCancel.Click
        ' The sync ends at its next check and then closes this window.
        bDropBoxQuit = True
        bDropBoxStop = DropBoxProcess.DROPSTOP
    End Sub

    Private Sub OnUI(ByVal action As Action)
        Me.Dispatcher.BeginInvoke(action)
    End Sub

    Public Sub Finish()
        OnUI(Sub() Me.Close())
    End Sub

    Public Sub procState_TextChange(ByVal bCountOnly As Boolean)
        OnUI(Sub()
                 str.Visibility = If(bCountOnly, Visibility.Collapsed, Visibility.Visible)
                 FileFullCount.Visibility = str.Visibility
             End Sub)
    End Sub

    Public Sub UpdateStatusTitle1(ByVal status As String)
        OnUI(Sub() StatusTitle1.Text = status)
    End Sub

    Public Sub UpdateEnglish_Auth(ByVal sText As String)
        OnUI(Sub() English_Auth.Text = sText)
    End Sub

    Public Sub UpdateAsia_Auth(ByVal sText As String)
        OnUI(Sub() Asia_Auth.Text = sText)
    End Sub

    Public Sub ProcessMaximumValue(ByVal Value As Double)
        OnUI(Sub()
                 Progress1.Maximum = Value
                 FileFullCount.Text = Value.ToString()
             End Sub)
    End Sub

    Public Sub BookProcessMaximumValue(ByVal Value As Double)
        OnUI(Sub() BookProgress.Maximum = Value)
    End Sub

    Public Sub ResetValue()
        OnUI(Sub()
                 Progress1.Value = 0
                 FileCount.Text = "0"
             End Sub)
    End Sub

    Public Sub BookResetValue()
        OnUI(Sub() BookProgress.Value = 0)
    End Sub

    Public Sub UpdateProgress()
        OnUI(Sub() Progress1.Value += 1)
    End Sub

    ''' <summary>
    ''' Sets the count to nCount. A part above 0 moves the bar on by that fraction within step nCount, as the Evernote
    ''' upload reports its steps.
    ''' </summary>
    Public Sub UpdateFileCount(ByVal nCount As Integer, Optional ByVal nPartial As Double = 0)
        OnUI(Sub()
                 FileCount.Text = nCount.ToString()
                 Progress1.Value = If(nPartial > 0, Math.Min(Math.Max(Progress1.Value, nCount - 1) + nPartial, nCount), nCount)
             End Sub)
    End Sub

    Public Sub UpdateBookName(ByVal sBookName As String)
        OnUI(Sub() BookName.Text = sBookName)
    End Sub

    Public Sub UpdateBookProgress()
        OnUI(Sub() BookProgress.Value += 1)
    End Sub

    Public Sub ChangeDownLoadingAnimation()
        OnUI(Sub() LoadingDirection.Text = ChrW(&H2193))
    End Sub

    Public Sub ChangeUpLoadingAnimation()
        OnUI(Sub() LoadingDirection.Text = ChrW(&H2191))
    End Sub

    Public Sub ChangeVisibilityprocState(ByVal Visibile As Visibility)
        OnUI(Sub() procState.Visibility = Visibile)
    End Sub

    Public Sub ChangeVisibilityprocState1(ByVal Visibile As Visibility)
        OnUI(Sub() procState1.Visibility = Visibile)
    End Sub
End Class
