Imports System.Net.Json

' A figure of a board written as JSON, read through the JSON library into the program's parse classes.
Public Class BoardJsonTests
    <Fact>
    Public Sub FigureJsonBecomesItsFieldsAndAPointListPerStroke()
        Dim json = New JsonTextParser().Parse("{""figureID"": 7, ""penColor"": ""#FF0000"", ""points"": [{""x"": 1.5, ""y"": 2}, {""x"": 30, ""y"": 40.25}]}")
        Dim fig = New PNFFigBufParse(json).fig
        Assert.Equal(7L, fig("figureID"))
        Assert.Equal("#FF0000", fig("penColor"))
        Dim points = CType(fig("points"), ArrayList)
        Assert.Equal(2, points.Count)
        Assert.Equal(1.5, points(0)("x"))
        Assert.Equal(40.25, points(1)("y"))
    End Sub
End Class
