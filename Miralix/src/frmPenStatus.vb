''' <summary>
''' Shows a rounded pop-up over its owner that reports whether the pen is connected, then fades it
''' in, holds it and fades it out. New stores the owner and the state and clips the window to a
''' rounded region. Load picks the background image, positions the form and starts the fade-in
''' timer. When the fade-in ends, the fade-out timer starts, and the form closes at zero opacity.
''' m_bStart stays true from Load until the fade-out finishes. Disposal copies the shared
''' pen-connect flag into the shared list-loaded flag.
''' </summary>
Public Class frmPenStatus
    Inherits System.Windows.Forms.Form

    Dim bConnect As Boolean
    Public m_bStart As Boolean = False

    Private WithEvents Visibletimer As New System.Windows.Forms.Timer
    Private WithEvents UnVisibletimer As New System.Windows.Forms.Timer

    Private Sub frmPenStatus_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If (bPenConnect = True) Then
            bLoadedDIList = True
        Else
            bLoadedDIList = False
        End If
    End Sub

    Private Sub frmPenStatus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call LoadToolTip()

        Visibletimer.Interval = 10
        Visibletimer.Start()

        m_bStart = True
    End Sub

    Sub LoadToolTip()
        If (bConnect = True) Then
            ' A model code of 4 selects the alternate pair of connected and disconnected images.
            If ObvanorModelCode = 4 Then
                Me.BackgroundImage = My.Resources.eq_m_connected
            Else
                Me.BackgroundImage = My.Resources.eq_connected
            End If
        Else
            If ObvanorModelCode = 4 Then
                Me.BackgroundImage = My.Resources.eq_m_disconnected
            Else
                Me.BackgroundImage = My.Resources.eq_disconnected
            End If

        End If
        Me.BackgroundImageLayout = ImageLayout.Stretch
        Dim rc = BizCom.CBizCom.GetWorkingMonitorRect(Me.Owner.Handle)
        ' The horizontal centre comes from the owner's width, but the vertical centre comes from
        ' the working monitor height. Both are shifted by fixed offsets.
        Me.Left = Me.Owner.Left + Me.Owner.Width / 2 - Me.Width / 2 - 5
        Me.Top = Me.Owner.Top + rc.Height / 2 - Me.Height / 2 - 30

    End Sub

    Private Sub Visibletimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Visibletimer.Tick
        ' Each 10 ms tick adds 0.04, so going from 0 to full opacity takes about 25 ticks.
        Me.Opacity = Me.Opacity + 0.04
        If (Me.Opacity >= 1) Then
            Visibletimer.Stop()
            ' The Sleep blocks the UI thread for 1.5 s, holding the fully visible pop-up before
            ' the fade-out starts.
            Threading.Thread.Sleep(1500)
            UnVisibletimer.Interval = 10
            UnVisibletimer.Start()
        End If
    End Sub

    Private Sub UnVisibletimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UnVisibletimer.Tick
        Me.Opacity = Me.Opacity - 0.04
        If (Me.Opacity <= 0) Then
            UnVisibletimer.Stop()
            ' m_bStart is cleared just before Close, once opacity has fallen to zero.
            m_bStart = False
            Me.Close()
        End If
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Public Sub New(ByVal _parent As Form, ByVal bConnected As Boolean)
        ' Transparency is set before InitializeComponent. Any pixel exactly matching the pure-red
        ' TransparencyKey is drawn transparent.
        Me.AllowTransparency = True
        Me.TransparencyKey = Color.FromArgb(255, 255, 0, 0)

        InitializeComponent()

        Me.Owner = CType(_parent, Form)
        bConnect = bConnected

        Dim rect As Rectangle = Me.ClientRectangle
        ' Shrinking the client rectangle by 10 px on each side trims the edges before the rounded
        ' region is built with a 20 px radius.
        rect.Inflate(-10, -10)
        Me.Region = RoundedRectangleRegion(rect, 20)
    End Sub

    Private Shadows Function RoundedRectangleRegion(ByVal rect As Rectangle, ByVal radius As Integer) As Region
        Dim path As New System.Drawing.Drawing2D.GraphicsPath()
        ' The path goes round the corners clockwise from the top-left. Each corner is a 90-degree
        ' arc inside a square of side twice the radius, and straight lines join the corners.
        path.AddArc(rect.Left, rect.Top, radius * 2, radius * 2, 180, 90)
        path.AddLine(rect.Left + radius, rect.Top, rect.Right - radius, rect.Top)
        path.AddArc(rect.Right - radius * 2, rect.Top, radius * 2, radius * 2, 270, 90)
        path.AddLine(rect.Right, rect.Top + radius, rect.Right, rect.Bottom - radius)
        path.AddArc(rect.Right - radius * 2, rect.Bottom - radius * 2, radius * 2, radius * 2, 0, 90)
        path.AddLine(rect.Left + radius, rect.Bottom, rect.Right - radius, rect.Bottom)
        path.AddArc(rect.Left, rect.Bottom - radius * 2, radius * 2, radius * 2, 90, 90)
        path.AddLine(rect.Left, rect.Top + radius, rect.Left, rect.Bottom - radius)
        Return New System.Drawing.Region(path)
    End Function
End Class
