Imports Xunit
Public Class ProbeTests
    <Fact>
    Public Sub Probe()
        Dim o = Headless.MainWindow()
        Assert.NotNull(o.frmGr)
    End Sub
End Class
