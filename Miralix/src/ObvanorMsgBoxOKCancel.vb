Imports System.Windows.Forms
Imports BizCom

''' <summary>
''' Two-button sibling of ObvanorMsgBox: OK or Cancel. The "do not show this again" box is shown
''' only when bCheckAsk is set before ShowDialog; bCheckAskRtn holds its state after the dialog closes.
''' </summary>
Public NotInheritable Class ObvanorMsgBoxOKCancel

    Public bCheckAsk As Boolean
    Public bCheckAskRtn As Boolean

    Public Sub New(ByVal sMsg As String, Optional ByVal parentForm As Form = Nothing)

        InitializeComponent()

        If parentForm IsNot Nothing Then
            Me.Owner = parentForm
        End If

        lblMsg.Text = sMsg

    End Sub

    Private Sub ObvanorMsgBoxOKCancel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        btnOK.Text = CBizCom.PSMGetString(1029)
        btnCancel.Text = CBizCom.PSMGetString(1030)
        chkAsk.Text = CBizCom.PSMGetString(1107)
        chkAsk.Visible = bCheckAsk
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        bCheckAskRtn = chkAsk.Checked
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        bCheckAskRtn = chkAsk.Checked
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

End Class
