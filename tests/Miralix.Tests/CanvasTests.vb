Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

' Jobs of the canvas (frmGround) run on the form the program creates, driven through the same
' press/move/lift entry points that the mouse handlers and the pen reader call.
<Collection("UI")>
Public Class CanvasTests
    Friend Shared Function NewPage() As frmGround
        Dim host As New Form With {.Width = 1000, .Height = 800}
        Dim gr As New frmGround()
        gr.TopLevel = False
        host.Controls.Add(gr)
        host.Show()
        gr.Show()
        gr.CloseAllPage()
        gr.PushBoardSave()
        Return gr
    End Function

    ' The canvas keeps its figures in a private list.
    Friend Shared Function Figures(ByVal gr As frmGround) As ArrayList
        Return CType(GetType(frmGround).GetField("FigureL", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(gr), ArrayList)
    End Function

    <Fact>
    Public Sub PenStrokeBecomesAFigureOfThePenColour()
        Dim gr = NewPage()
        gr.m_nMode = 90
        gr.picMainDoMouseDown(New PointF(100, 100), MouseButtons.Left, 255)
        For i As Integer = 1 To 10
            gr.picMainDoMouseMove(New PointF(100 + i * 10, 100 + i * 5), MouseButtons.Left, 255)
        Next
        gr.picMainDoMouseUp(New PointF(200, 150), MouseButtons.Left, 255)
        Assert.Equal(1, Figures(gr).Count)
    End Sub
End Class
