''' <summary>
''' Asks whether a book that is gone from Dropbox is deleted here too: OK deletes it, Cancel keeps it for upload.
''' </summary>
Public Class DropBoxDelete
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblMessage As New Label
    Friend WithEvents btnOk As New Button
    Friend WithEvents btnCancel As New Button

    Sub New(ByVal fileName As String)
        Me.Text = CBizCom.APP_NAME
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ClientSize = New Size(360, 120)
        lblMessage.SetBounds(12, 12, 336, 56)
        lblMessage.Text = String.Format("""{0}"" is no longer in Dropbox. Delete it on this PC too?", fileName)
        btnOk.SetBounds(180, 80, 80, 28)
        btnOk.Text = "OK"
        btnOk.DialogResult = DialogResult.OK
        btnCancel.SetBounds(268, 80, 80, 28)
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {lblMessage, btnOk, btnCancel})
        Me.AcceptButton = btnOk
        Me.CancelButton = btnCancel
    End Sub
End Class
