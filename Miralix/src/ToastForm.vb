Imports System.Runtime.InteropServices

Public Class ToastForm

    ''' <summary>
    ''' Shared by all toasts, in the order they opened. The stacking offsets depend on this order.
    ''' </summary>
    Private Shared openForms As New List(Of ToastForm)
    Private allowFocus As Boolean = False
    Private animator As FormAnimator

    ''' <summary>
    ''' lifeTime is in milliseconds and must be at least 1, or setting the timer interval throws.
    ''' </summary>
    Public Sub New(ByVal lifeTime As Integer, ByVal message As String, ByVal tForm As MDIParent1forWPF)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.lifeTimer.Interval = lifeTime
        messageLabel.Text = message

        ' Initialize the animation handler.
        animator = New FormAnimator(Me, FormAnimator.AnimationMethod.Slide, FormAnimator.AnimationDirection.Down, 500)

        targetForm = tForm
    End Sub
    Dim currentForegroundWindow As System.IntPtr
    Dim targetForm As MDIParent1forWPF
    ''' <summary>
    ''' Shadows, not Overrides: the foreground window is recorded only when Show is called through a
    ''' ToastForm reference.
    ''' </summary>
    Public Shadows Sub Show()

        ' Store the previous foreground window
        currentForegroundWindow = GetForegroundWindow()
        MyBase.Show()
    End Sub

    Private Sub ToastForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Position this window at the top centre of the working area, just above any existing form,
        ' which moves down.
        Dim workingArea As Rectangle = BizCom.CBizCom.GetWorkingMonitorRect(targetForm.Handle)
        ' Centres the toast horizontally, 5 px below the top of the working area. For example,
        ' left 0, width 1920 and a form width of 400 give x = 760.
        Me.Location = New Point(
            CInt(workingArea.Left + workingArea.Width / 2 - Me.Width / 2),
            workingArea.Top + 5)

        For Each f As ToastForm In openForms
            ' Each older toast shifts down by this toast's height plus a 5 px gap. For example, a
            ' height of 262 gives 267.
            f.Top += (Me.Height + 5)
        Next

        ' Register this with the openForms collection
        openForms.Add(Me)

        ' Start the timer going.
        lifeTimer.Start()
    End Sub

    Private Sub ToastForm_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Returns focus to the foreground application by re-activating the last window.
        If Not allowFocus Then
            ' Until Shown has fired, activation hands the foreground back to the window recorded
            ' in Show. After that, a click can keep focus.
            SetForegroundWindow(currentForegroundWindow)
        End If
    End Sub

    Private Sub ToastForm_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        allowFocus = True
        animator.Direction = FormAnimator.AnimationDirection.Up
    End Sub

    Private Sub ToastForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Remove this window from the openForms collection in preparation to unload.
        For Each f As ToastForm In openForms
            If f Is Me Then Exit For
            f.Top -= (Me.Height + 5)
        Next

        openForms.Remove(Me)
    End Sub

    Private Sub lifeTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lifeTimer.Tick
        ' Closes on the first tick, so a toast lives one interval.
        Me.Close()
    End Sub

    Private Sub messageLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles messageLabel.Click
        ' Clicking dismisses the toast and also takes the target form out of full-screen view.
        Me.Close()
        targetForm.MainMenuStripControl1.bExpandFullScreen = False
        targetForm.MainMenuStripControl1.ViewFullScreen.IsChecked = False
        targetForm.ViewFullScreen(False)
    End Sub

    Private Sub messageLabel_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles messageLabel.MouseEnter
        messageLabel.Cursor = System.Windows.Forms.Cursors.Hand
    End Sub

#Region "Enhancements - Show Inactive"
    ' Managed stand-ins of the user32 calls: the active window of this program, activated again.
    Private Function GetForegroundWindow() As System.IntPtr
        Return If(Form.ActiveForm Is Nothing, System.IntPtr.Zero, Form.ActiveForm.Handle)
    End Function

    Private Function SetForegroundWindow(ByVal hWnd As System.IntPtr) As Boolean
        Dim f As Form = TryCast(Control.FromHandle(hWnd), Form)
        If f IsNot Nothing Then f.Activate()
        Return f IsNot Nothing
    End Function

#End Region

End Class
