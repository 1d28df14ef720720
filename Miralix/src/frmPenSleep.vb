''' <summary>
''' Shows a localized message and a button centred on the owner rectangle given to the constructor,
''' using the locale font. Clicking the button disposes and closes the form. The rectangle has to be
''' stored by New before Load positions the form.
''' </summary>
Public Class frmPenSleep
    Dim m_OwnerRect As Rectangle
    Public m_bStart As Boolean = False

    Private Sub frmPenSleep_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call LoadToolTip()
    End Sub

    Sub LoadToolTip()
        ' Only the owner's width and height are used, not its Left or Top. For example, an 800x600
        ' owner and a 200x100 form give Left 300 and Top 250.
        Me.Left = m_OwnerRect.Width / 2 - Me.Width / 2
        Me.Top = m_OwnerRect.Height / 2 - Me.Height / 2

        lblMsg.Text = BizCom.CBizCom.PSMGetString(1195)
        lblMsg.Font = New Font(BizCom.CBizCom.GetLocaleFont(BizCom.LineType.LINE_EN_UN_LATTIN), lblMsg.Font.Size, FontStyle.Regular, GraphicsUnit.Pixel)
        lblMsg.Left = (Me.Width / 2) - (lblMsg.Width / 2)
        lblMsg.Top = (Me.Height / 2) + 8

        Button1.Text = BizCom.CBizCom.PSMGetString(1029)
        Button1.Font = New Font(BizCom.CBizCom.GetLocaleFont(BizCom.LineType.LINE_EN_UN_LATTIN), Button1.Font.Size, FontStyle.Regular, GraphicsUnit.Pixel)

    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Dispose()
        Me.Close()

    End Sub

    Public Sub New(ByVal ownerRect As Rectangle)
        '이 호출은 디자이너에 필요합니다.
        InitializeComponent()

        '초기화 코드를 InitializeComponent() 호출 뒤에 추가하십시오.
        m_OwnerRect = ownerRect

    End Sub
End Class
