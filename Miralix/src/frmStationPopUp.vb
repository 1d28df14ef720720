' Shows a fading notice centred on the owner's monitor that describes the current station position
' or work area. The constructor stores the owner and the calibration rectangle. On Load,
' LoadToolTip picks the text (m_szGenernalMsg if set, otherwise from the station position, the
' model code and the work-area type of the rectangle), sizes the form to the label and centres it.
' Visibletimer then raises Opacity to full, pauses, and hands over to UnVisibletimer, which fades
' the form out, clears m_bStart and closes it.
Option Strict Off
Imports BizCom.CBizCom
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Public Class frmStationPopUp
    ' 화면의 Visible 변수
    Public m_bStart As Boolean = False

    ''' <summary>
    ''' When non-empty this text replaces the computed message entirely, so it must be assigned
    ''' before Load calls LoadToolTip.
    ''' </summary>
    Public m_szGenernalMsg As String = ""

    ''' <summary>
    ''' Classified by Module_Canvas.GetWorkAreaType in both LoadToolTip and getPaperName, so both
    ''' always agree on the work area.
    ''' </summary>
    Private calibrationRect As Rectangle
    ''' <summary>
    ''' Fade-in and fade-out run on two timers; the second is started only from the first one's last
    ''' tick.
    ''' </summary>
    Private WithEvents Visibletimer As New Timer
    Private WithEvents UnVisibletimer As New Timer

    Private frmMDI As MDIParent1forWPF
    ''' <summary>
    ''' _parent is also assigned to an MDIParent1forWPF field, so with Option Strict Off a Form of
    ''' any other type fails that conversion at run time.
    ''' </summary>
    Public Sub New(ByVal _parent As Form, ByVal _calibrationRect As Rectangle)
        MyBase.New()
        Me.AllowTransparency = True

        ' 이 호출은 Windows Form 디자이너에 필요합니다.
        InitializeComponent()

        ' InitializeComponent() 호출 뒤에 초기화 코드를 추가하십시오.
        Owner = _parent
        calibrationRect = _calibrationRect

        frmMDI = _parent
    End Sub

    ''' <summary>
    ''' Text and size are settled before the fade starts; each 10 ms tick adds 0.04 to Opacity, so
    ''' going from 0 to full takes 25 ticks.
    ''' </summary>
    Private Sub frmStationPopUp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadToolTip()
        Visibletimer.Interval = 10
        Visibletimer.Start()
        m_bStart = True
    End Sub

    Public Sub LoadToolTip()
        lbMessage.Font = New Font(GetLocaleFont(1), lbMessage.Font.Size)

        Dim sub_rect As Rectangle
        If String.IsNullOrEmpty(m_szGenernalMsg) Then
            ' The position word is written first because the Smart Maker branches below reuse the
            ' current label text as the [DIRECTION] value; where no branch overwrites it, the bare
            ' word is the final message.
            Select Case SmartMakerStationPosition
                Case StationPosition.TOP
                    lbMessage.Text = "TOP"
                Case StationPosition.BOTTOM
                    lbMessage.Text = "BOTTOM"
                Case StationPosition.LEFT
                    lbMessage.Text = "L" + "EFT"
                Case StationPosition.RIGHT
                    lbMessage.Text = "R" + "IGHT"
            End Select

            Dim szPaper As String = getPaperName()
            Dim szDevice As String = getDeviceName()

            ' Models at or below OBVANOR_MODEL_SMARTPEN2 get the device-and-size template. The
            ' Smart Maker gets the direction-and-size template only for positions not excluded by
            ' its case. Example: FT_6X4 at TOP gives [DIRECTION] "TOP " and [SIZE] "6 x 4 ft ",
            ' while at LEFT the label stays "LEFT".
            Select Case Module_Canvas.GetWorkAreaType(calibrationRect)
                Case WorkAreaType.LETTER, WorkAreaType.A4, WorkAreaType.A5, WorkAreaType.B5, WorkAreaType.B6
                    If ObvanorModelCode = OBVANOR_MODEL_SMARTMAKER Then
                        lbMessage.Text = PSMGetString(1393).Replace("[DEVICE]", szDevice).Replace("[SIZE]", szPaper)
                    End If
                Case WorkAreaType.FT_6X4, WorkAreaType.FT_6X5, WorkAreaType.FT_8X4, WorkAreaType.FT_8X5, WorkAreaType.FLIP_7X10
                    If ObvanorModelCode <= OBVANOR_MODEL_SMARTPEN2 Then
                        lbMessage.Text = PSMGetString(1393).Replace("[DEVICE]", szDevice).Replace("[SIZE]", szPaper)
                    ElseIf ObvanorModelCode = OBVANOR_MODEL_SMARTMAKER Then
                        If SmartMakerStationPosition <> StationPosition.LEFT And SmartMakerStationPosition <> StationPosition.RIGHT Then lbMessage.Text = PSMGetString(1392).Replace("[DIRECTION]", lbMessage.Text + " ").Replace("[SIZE]", szPaper)
                    End If
                Case WorkAreaType.TFT_3X5, WorkAreaType.TFT_3X6, WorkAreaType.TFT_4X6
                    If ObvanorModelCode <= OBVANOR_MODEL_SMARTPEN2 Then
                        lbMessage.Text = PSMGetString(1393).Replace("[DEVICE]", szDevice).Replace("[SIZE]", szPaper)
                    ElseIf ObvanorModelCode = OBVANOR_MODEL_SMARTMAKER Then
                        If SmartMakerStationPosition <> StationPosition.TOP Then lbMessage.Text = PSMGetString(1392).Replace("[DIRECTION]", lbMessage.Text + " ").Replace("[SIZE]", szPaper)
                    End If
                Case WorkAreaType.BFT_3X5, WorkAreaType.BFT_3X6, WorkAreaType.BFT_4X6
                    If ObvanorModelCode <= OBVANOR_MODEL_SMARTPEN2 Then
                        ' For the BFT sizes the older models get a second localized line appended
                        ' after a line break.
                        lbMessage.Text = PSMGetString(1393).Replace("[DEVICE]", szDevice).Replace("[SIZE]", szPaper) + vbCrLf + PSMGetString(1394)
                    ElseIf ObvanorModelCode = OBVANOR_MODEL_SMARTMAKER Then
                        If SmartMakerStationPosition <> StationPosition.BOTTOM Then lbMessage.Text = PSMGetString(1392).Replace("[DIRECTION]", lbMessage.Text + " ").Replace("[SIZE]", szPaper)
                    End If
                Case WorkAreaType.MANUAL
                    ' MANUAL has no paper size, so [SIZE] is blanked, and only the Smart Maker
                    ' changes the text here.
                    If ObvanorModelCode = OBVANOR_MODEL_SMARTMAKER Then lbMessage.Text = PSMGetString(1392).Replace("[DIRECTION]", lbMessage.Text + " ").Replace("[SIZE]", "")
            End Select
        Else
            lbMessage.Text = m_szGenernalMsg
        End If

        ' The form takes the label's size while the label still fits its text; after that the
        ' label is docked to fill the form.
        Me.Size = lbMessage.Size
        lbMessage.AutoSize = False
        lbMessage.Dock = DockStyle.Fill

        ' Owner must be set, as the constructor does. Example: a monitor at X 0 with a width of 1920
        ' and a form 300 wide give Left = 0 + 960 - 150 = 810.
        sub_rect = GetWorkingMonitorRect(Owner.Handle)
        ' The / operator yields a Double that is rounded on assignment to the Integer Left and
        ' Top, so an odd width can shift the form by one pixel.
        Me.Left = (sub_rect.Left + sub_rect.Width / 2 - (Me.Width / 2))
        Me.Top = (sub_rect.Top + sub_rect.Height / 2 - (Me.Height / 2))
    End Sub

    ''' <summary>
    ''' At full opacity, Sleep holds the notice for 1.5 s on the UI thread, and no messages are
    ''' processed during that pause.
    ''' </summary>
    Private Sub Visibletimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Visibletimer.Tick
        Me.Opacity = Me.Opacity + 0.04

        If Me.Opacity >= 1 Then
            Visibletimer.Stop()
            Threading.Thread.Sleep(1500)
            UnVisibletimer.Interval = 10
            UnVisibletimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' Opacity cannot go below 0, so the &lt;= 0 check is reached after about 25 ticks from full.
    ''' </summary>
    Private Sub UnVisibletimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles UnVisibletimer.Tick
        Me.Opacity = Me.Opacity - 0.04

        If Me.Opacity <= 0 Then
            UnVisibletimer.Stop()
            m_bStart = False
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Builds a clockwise outline of four corner arcs and four edges; each arc's box is radius * 2
    ''' square. Example: rect 0,0,100,50 with radius 10 puts the top-right arc box at X 80.
    ''' </summary>
    Private Function RoundedRectangleRegion(ByVal rect As Rectangle, ByVal radius As Integer) As Region
        ' Create  new GraphicsPath.
        Dim path As New GraphicsPath
        path.AddArc(rect.Left, rect.Top, radius * 2, radius * 2, 180, 90)
        path.AddLine(rect.Left + radius, rect.Top, rect.Right - radius, rect.Top)
        path.AddArc(rect.Right - radius * 2, rect.Top, radius * 2, radius * 2, 270, 90)
        path.AddLine(rect.Right, rect.Top + radius, rect.Right, rect.Bottom - radius)
        path.AddArc(rect.Right - radius * 2, rect.Bottom - radius * 2, radius * 2, radius * 2, 0, 90)
        path.AddLine(rect.Left + radius, rect.Bottom, rect.Right - radius, rect.Bottom)
        path.AddArc(rect.Left, rect.Bottom - radius * 2, radius * 2, radius * 2, 90, 90)
        path.AddLine(rect.Left, rect.Top + radius, rect.Left, rect.Bottom - radius)

        Return New Region(path)
    End Function

    ''' <summary>
    ''' Each name ends with a space so it runs straight into the text after [DEVICE]; any unmatched
    ''' model code gets "EQUILDEVICE ".
    ''' </summary>
    Private Function getDeviceName() As String
        Select Case ObvanorModelCode
            Case OBVANOR_MODEL_ESKETCH
                Return "LOL "
            Case OBVANOR_MODEL_SMARTPEN
                Return "SMARTPEN "
            Case OBVANOR_MODEL_SMARTPEN2
                Return "SMARTPEN2 "
            Case OBVANOR_MODEL_SMARTMAKER
                Return "SMARTMAKER "
            Case Else
                Return "EQUILDEVICE "
        End Select
    End Function

    ''' <summary>
    ''' TFT and BFT types of the same size give the same label; MANUAL and any unlisted type give
    ''' "CALIBRATION ".
    ''' </summary>
    Private Function getPaperName() As String
        Select Case Module_Canvas.GetWorkAreaType(calibrationRect)
            Case WorkAreaType.LETTER
                Return "Letter "
            Case WorkAreaType.A4
                Return "A4 "
            Case WorkAreaType.A5
                Return "A5 "
            Case WorkAreaType.B5
                Return "B5 "
            Case WorkAreaType.B6
                Return "B6 "
            Case WorkAreaType.FT_6X4
                Return "6 x 4 ft "
            Case WorkAreaType.FT_6X5
                Return "6 x 5 ft "
            Case WorkAreaType.FT_8X4
                Return "8 x 4 ft "
            Case WorkAreaType.FT_8X5
                Return "8 x 5 ft "
            Case WorkAreaType.FLIP_7X10
                Return "0.7 x 1 m"
            Case WorkAreaType.TFT_3X5
                Return "3 x 5 ft "
            Case WorkAreaType.TFT_3X6
                Return "3 x 6 ft "
            Case WorkAreaType.TFT_4X6
                Return "4 x 6 ft "
            Case WorkAreaType.BFT_3X5
                Return "3 x 5 ft "
            Case WorkAreaType.BFT_3X6
                Return "3 x 6 ft "
            Case WorkAreaType.BFT_4X6
                Return "4 x 6 ft "
            Case Else 'WorkAreaType.MANUAL
                Return "CALIBRATION "
        End Select
    End Function
End Class
