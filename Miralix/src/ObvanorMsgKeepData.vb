' Shows an OK/Cancel confirmation dialog. Its label and button captions come from localized
' strings 1347 to 1349 when it loads. Each button sets the matching DialogResult and closes the
' form.
Imports System.Windows.Forms
Imports BizCom

Public NotInheritable Class ObvanorMsgKeepData

    Private Sub ObvanorMsgKeepData_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblKeepData.Text = CBizCom.PSMGetString(1347)
        btnOK.Text = CBizCom.PSMGetString(1348)
        btnCancel.Text = CBizCom.PSMGetString(1349)
    End Sub

    Public Sub New(ByVal parentForm As Form)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        If parentForm IsNot Nothing Then
            ' TopMost is cleared only when an owner is given, so an owned dialog stays with its
            ' owner and is not pinned above all windows.
            Me.TopMost = False
            Me.Owner = parentForm
        End If

    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub
End Class
