Imports System.Net.Json
Imports Xunit

' A board in the layout that 004's PNFFigBufParse / PNFPointParse read, walked as they walk it.
Public Class JsonTests
    <Fact>
    Public Sub BoardFigureIsReadAsNamedValuesAndStrokeArrays()
        Dim text As String = "{""bookId"":123,""worksheets"":[{""title"":""p1"",""modified"":""2024-01-02T03:04:05"",""FigBuf"":[" &
            "{""Mode"":90,""m_nThick"":1.5,""FillYN"":false,""szInput"":null,""m_Stroke"":[{""x"":1,""y"":2},{""x"":3,""y"":4}]}]}]}"
        Dim board As Object = New JsonTextParser().Parse(text)
        Dim sheet As Object = Nothing
        For Each _value As JsonObject In board.GetValue()
            If _value.Name = "worksheets" Then
                For Each s In _value.GetValue()
                    sheet = s
                Next
            End If
        Next
        Dim figBuf As JsonObject = Nothing
        For Each _value As JsonObject In sheet.GetValue()
            If _value.Name = "FigBuf" Then figBuf = _value
            If _value.Name = "modified" Then Assert.Equal("2024-01-02T03:04:05", _value.GetValue())
        Next

        Dim fig As New Dictionary(Of String, Object)
        Dim points As New List(Of String)
        For Each figure In figBuf.GetValue()
            Dim _value As JsonObject
            For Each _value In figure.GetValue()
                If _value.GetType().Name.Equals("JsonArrayCollection") Then
                    For Each point In _value.GetValue()
                        Dim pointDic As New Dictionary(Of String, Object)
                        For Each p As JsonObject In point.GetValue()
                            pointDic.Add(p.Name, p.GetValue())
                        Next
                        points.Add(pointDic("x") & "," & pointDic("y"))
                    Next
                Else
                    fig.Add(_value.Name, _value.GetValue())
                End If
            Next
        Next
        Assert.Equal(90L, fig("Mode"))
        Assert.Equal(1.5, fig("m_nThick"))
        Assert.Equal(False, fig("FillYN"))
        Assert.Null(fig("szInput"))
        Assert.Equal({"1,2", "3,4"}, points)
    End Sub
End Class
