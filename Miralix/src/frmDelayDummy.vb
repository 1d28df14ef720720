''' <summary>
''' Hidden form that closes itself about one second after loading, because the timer's first tick
''' sets DialogResult, which ends a ShowDialog call.
''' </summary>
Public Class frmDelayDummy

    Private Sub frmDelayDummy_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Visible = False
        Timer1.Interval = 1000
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class
