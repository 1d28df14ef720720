' Shows a waiting dialog while a pen is being looked for. A timer redraws a localized message
' followed by a growing row of dots, and every fifth tick swaps the logo between two images.
' Loading the form sets a shared network flag. Either button just closes the form, and
' double-clicks on the title bar are ignored.
Imports BizCom.CBizCom
Imports BizCom.TalreLor
Public Class frmPenLooking
    Public m_MDI As MDIParent1forWPF
    Public Const WM_NCLBUTTONDBLCLK As Int32 = &HA3

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Static locals keep their values between ticks: lCount drives the dot count and the wrap,
        ' and nImage records which logo is showing.
        Static lCount As Integer = 0
        Static nImage As Integer = 0
        Dim Str As String

        Str = ""
        ' The dots are counted before lCount wraps at 10. The first pass shows 1 to 11 dots; after
        ' the reset, lCount returns as 1, so later passes show 2 to 11.
        For i As Integer = 0 To lCount
            Str = Str & "."
        Next
        ' Clearing Image and then invalidating makes the picture box repaint the new logo at
        ' counts 5 and 10.
        If lCount = 5 Or lCount = 10 Then
            If nImage = 0 Then
                Me.picLogo.Image = Nothing
                Me.picLogo.Image = My.Resources.smartmarker
                Me.picLogo.Invalidate()
                nImage = 1
            Else
                Me.picLogo.Image = Nothing
                Me.picLogo.Image = My.Resources.smartpen
                Me.picLogo.Invalidate()
                nImage = 0
            End If
        End If
        If lCount = 10 Then
            lCount = 0
        End If
        Me.lblMessage.Text = BizCom.CBizCom.PSMGetString(1576) & Str
        lCount = lCount + 1
    End Sub

    Private Sub btnContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnContinue.Click
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmPenLooking_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Module_Network.bShowConnectMsg = True
        Me.picLogo.Image = My.Resources.smartmarker

    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Dropping WM_NCLBUTTONDBLCLK stops a title-bar double-click from maximizing or restoring
        ' the dialog.
        If m.Msg <> WM_NCLBUTTONDBLCLK Then
            MyBase.WndProc(m)
        End If
    End Sub
End Class
