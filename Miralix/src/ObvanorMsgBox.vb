' Shows a one-button message dialog. The constructor puts the text into the label and sets the
' optional owner. The Load handler centres an unowned form on its screen's working area, then
' resizes it from the label's laid-out height. OK just closes it.
Imports System.Windows.Forms

Public NotInheritable Class ObvanorMsgBox

    Private Sub ObvanorMsgBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim screenSize As Rectangle
        Dim lineCount As Integer

        If Owner Is Nothing Then
            screenSize = Screen.GetWorkingArea(Me)
            Left = screenSize.Left + (screenSize.Width / 2) - (Width / 2)
            Top = screenSize.Top + (screenSize.Height / 2) - (Height / 2)
        End If

        ' VB "/" divides as Double and the Integer assignment rounds, so a 90-pixel label gives
        ' 90/15-1 = 5: the form grows by 25 and the label moves up 25.
        lineCount = (lblMsg.Height / 15) - 1
        If lineCount >= 4 Then Height += (5 * lineCount)

        lblMsg.Top -= (lineCount * 5)
    End Sub

    Public Sub New(ByVal sMsg As String, Optional ByVal parentForm As Form = Nothing)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        If parentForm IsNot Nothing Then
            Me.Owner = parentForm
        End If

        Message = sMsg

    End Sub

    Private WriteOnly Property Message() As String
        Set(ByVal value As String)
            lblMsg.Text = value
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub

End Class
