' A WinForms dialog that shows a "looking for network" message and then either closes by itself
' after a delay or offers a Retry button. The choice depends on iterCnt, which the caller sets
' before showing the form. Every way out sets DialogResult: OK from the timer or Retry, and Cancel
' from the Cancel button.
Imports System.Windows.Forms
Imports BizCom.CBizCom

Public Class frmNetworkLooking
    ''' <summary>
    ''' Read only in Load, so it must be set before the form is shown.
    ''' </summary>
    Public iterCnt As Integer

    Private Sub frmNetworkLooking_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim blnFlgRetryBtn As Boolean = False

        ' For example, iterCnt 3 gives 2000 ms, 7 gives 5000 ms, and 10 or more starts no timer
        ' and shows Retry instead.
        If iterCnt < 4 Then
            Timer1.Interval = 2000
        ElseIf iterCnt < 10 Then
            Timer1.Interval = 5000
        Else
            blnFlgRetryBtn = True
        End If

        If blnFlgRetryBtn = True Then
            lblMessage.Text = PSMGetString(1578)
            Label1.Visible = False
            btnCancel.Text = PSMGetString(1577)
            btnRetry.Visible = True
            btnRetry.Text = PSMGetString(1417)
        Else
            Timer1.Start()
            lblMessage.Text = PSMGetString(1578)
            Label1.Visible = True
            Label1.Text = PSMGetString(1579)
            btnCancel.Text = PSMGetString(1577)
            btnRetry.Visible = False
        End If

        ConsoleWriteLine("frmNetworkLooking_Load")
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ConsoleWriteLine("frmNetworkLooking_Load Timer1_Tick")

        ' Setting DialogResult on a modal form closes it. Stopping the timer keeps it from ticking
        ' again.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Timer1.Stop()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub btnRetry_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRetry.Click
        ' Retry returns the same OK as the timer, so the caller sees no difference between them.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
