''' <summary>
''' Modal prompt for print orientation: the landscape button sets m_nOrientation to 2 and the
''' portrait button sets it to 1, then DialogResult OK closes it. Closing any other way leaves 0.
''' Load sets localized texts.
''' </summary>
Public Class frmOrientationPrint
    Public m_nOrientation As Single = 0
    Private Sub btnLandscape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLandscape.Click
        m_nOrientation = 2
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnPortrait_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPortrait.Click
        m_nOrientation = 1
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub


    Private Sub frmOrientationPrint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        lblSetOrientation.Text = CBizCom.PSMGetString(1128)
        btnLandscape.Text = CBizCom.PSMGetString(1129)
        btnPortrait.Text = CBizCom.PSMGetString(1130)
    End Sub
End Class
