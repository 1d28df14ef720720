''' <summary>
''' Dialog that takes a server's IP, name, port and type from the user and hands them back through
''' public fields. Load sets the captions from localized strings, and the port box accepts digits
''' only. OK copies the inputs into the fields only when an IP was entered, so callers should read
''' them only after a DialogResult of OK.
''' </summary>
Public Class frmOtherServerInput

    Public sIP As String
    Public sName As String
    Public sPort As String
    Public sType As String

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ' An empty IP shows a message, keeps the dialog open and leaves the public fields
        ' unchanged.
        If String.IsNullOrEmpty(Me.txtIP.Text) Then
            MsgBox(BizCom.CBizCom.PSMGetString(1572))
            Return
        End If

        Me.sIP = txtIP.Text
        Me.sName = txtName.Text
        Me.sPort = txtPort.Text
        ' A checked box gives 0 and an unchecked one gives 1, stored in the string field as "0" or
        ' "1".
        Me.sType = If(Me.chkPCServer.Checked = True, 0, 1)

        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub frmOtherServerInput_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = BizCom.CBizCom.PSMGetString(1571)
        Me.lbIP.Text = ""
        Me.chkPCServer.Text = "Private Server"
        Me.lbIP.Text = "IP " & BizCom.CBizCom.PSMGetString(1067)
        Me.lblName.Text = BizCom.CBizCom.PSMGetString(1064)
        Me.lblPort.Text = BizCom.CBizCom.PSMGetString(1568)


        Me.btnOK.Text = BizCom.CBizCom.PSMGetString(1029)
        Me.btnCancel.Text = BizCom.CBizCom.PSMGetString(1030)

    End Sub

    Private Sub txtPort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPort.Click

    End Sub

    Private Sub txtPort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPort.KeyPress
        ' Control characters such as Backspace still pass, so editing works; any other non-digit
        ' key is dropped.
        If (Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar)) Then
            e.Handled = True
        End If
    End Sub

    Private Sub txtPort_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPort.TextChanged
        Dim bCheck As Boolean = False

        ' Text can also change without a key press, for example by pasting; one non-numeric
        ' character anywhere clears the whole box.
        For Each c As Char In Me.txtPort.Text
            If IsNumeric(c) = False Then
                bCheck = True
                Exit For
            End If
        Next

        If bCheck = True Then
            Me.txtPort.Text = ""
        End If
    End Sub
End Class
