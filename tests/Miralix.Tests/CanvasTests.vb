Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

' Jobs of the canvas (frmGround) run on the form the program creates, driven through the same
' press/move/lift entry points that the mouse handlers and the pen reader call.
<Collection("UI")>
Public Class CanvasTests
    ' The program started on a fresh HOME, as from its icon; its first book's name is taken as offered.
    Friend Shared Function NewPage() As frmGround
        Return Headless.MainWindow().frmGr
    End Function

    ' The canvas keeps its figures in a private list.
    Friend Shared Function Figures(ByVal gr As frmGround) As ArrayList
        Return CType(GetType(frmGround).GetField("FigureL", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(gr), ArrayList)
    End Function

    ' Press, drag through the points and lift, as the mouse handlers do.
    Friend Shared Sub Drag(ByVal gr As frmGround, ByVal ParamArray pts() As PointF)
        gr.picMainDoMouseDown(pts(0), MouseButtons.Left, 255)
        For i As Integer = 1 To pts.Length - 1
            gr.picMainDoMouseMove(pts(i), MouseButtons.Left, 255)
        Next
        gr.picMainDoMouseUp(pts(pts.Length - 1), MouseButtons.Left, 255)
    End Sub

    Private Shared Function Last(ByVal gr As frmGround) As CFigure
        Dim figs = Figures(gr)
        Return CType(figs(figs.Count - 1), CFigure)
    End Function

    Private Shared Function HLine(ByVal y As Single) As PointF()
        Return Enumerable.Range(0, 21).Select(Function(i) New PointF(20 + i * 10, y)).ToArray()
    End Function

    <Fact>
    Public Sub PenHighlighterAndBrushDrawInTheirColourAndThickness()
        Dim gr = NewPage()
        Dim tools As New List(Of Tuple(Of Action, Integer, Color, Integer)) From {
            Tuple.Create(New Action(AddressOf gr.SetPen), 90, Color.Red, 4),
            Tuple.Create(New Action(AddressOf gr.SetHPen), 91, Color.Yellow, 10),
            Tuple.Create(New Action(AddressOf gr.SetBPen), 92, Color.Blue, 6)}
        Dim y As Single = 40
        For Each t In tools
            t.Item1.Invoke()
            gr.SetColor(t.Item3)
            gr.SetThick(t.Item4)
            Drag(gr, HLine(y))
            Dim fig = Last(gr)
            Assert.Equal(t.Item2, fig.m_nMode)
            Assert.Equal(t.Item3.ToArgb(), fig.m_Color.ToArgb())
            Assert.Equal(CSng(t.Item4), fig.m_nThick)
            Dim px As Color = gr.m_Bmp.GetPixel(200, CInt(y))
            Assert.True(px.A > 0, "stroke pixel drawn")
            If t.Item2 <> 91 Then Assert.Equal(t.Item3.ToArgb(), px.ToArgb())
            Assert.Equal(0, gr.m_Bmp.GetPixel(200, CInt(y) + 30).A)
            y += 60
        Next
        Assert.Equal(3, Figures(gr).Count)
    End Sub

    <Fact>
    Public Sub ShapesBecomeFiguresOfTheirKindAndSize()
        Dim gr = NewPage()
        For Each shape In {Tuple.Create(6, 31), Tuple.Create(5, 38), Tuple.Create(7, 29), Tuple.Create(4, 33)}
            gr.SetShape(shape.Item1, shape.Item2, False, False)
            Drag(gr, New PointF(20, 20), New PointF(100, 50), New PointF(200, 170))
            Dim fig = Last(gr)
            Assert.Equal(shape.Item1, fig.m_nMode)
            Assert.Equal(shape.Item2, fig.m_nSubMode)
            Assert.Equal(New RectangleF(20, 20, 180, 150), fig.m_Rect)
        Next
        Assert.Equal(4, Figures(gr).Count)
        ' A press and lift on one spot makes no shape.
        Drag(gr, New PointF(50, 50), New PointF(50, 50))
        Assert.Equal(4, Figures(gr).Count)
        ' The rectangle's left edge is drawn on the page.
        Assert.True(gr.m_Bmp.GetPixel(20, 100).A > 0)
    End Sub

    <Fact>
    Public Sub ErasersRemoveOrCutStrokesAndClearPageEmptiesIt()
        Dim gr = NewPage()
        gr.SetPen()
        For Each y In {40, 100, 160}
            Drag(gr, HLine(y))
        Next
        ' The stroke eraser removes the stroke it crosses.
        gr.SetEraser(41, False)
        Drag(gr, New PointF(120, 30), New PointF(120, 40), New PointF(120, 50))
        Assert.Equal(2, Figures(gr).Count)
        Assert.DoesNotContain(Figures(gr).Cast(Of CFigure)(), Function(f) f.m_ptStart.Y = 40)
        ' The free eraser rubs out the pixels it passes over.
        gr.SetEraser(42, False)
        Drag(gr, New PointF(120, 90), New PointF(120, 100), New PointF(120, 110))
        Assert.Equal(GlobalVars.mTransColor.ToArgb(), gr.m_Bmp.GetPixel(120, 100).ToArgb())
        Assert.True(gr.m_Bmp.GetPixel(60, 100).A > 0)
        ' The cut eraser cuts the stroke in two where it passes.
        gr.SetEraser(93, False)
        Drag(gr, New PointF(120, 140), New PointF(120, 150), New PointF(120, 160), New PointF(120, 170), New PointF(120, 180))
        Dim cut = Figures(gr).Cast(Of CFigure)().Where(Function(f) f.m_nMode = 90 AndAlso f.m_Rect.Y > 130).ToList()
        Assert.Equal(2, cut.Count)
        Assert.True(cut.All(Function(f) f.m_Rect.Right < 120 OrElse f.m_Rect.Left > 120))
        ' Clear page removes everything.
        gr.AllClearObject()
        Assert.Equal(0, Figures(gr).Count)
        Assert.Equal(0, gr.m_Bmp.GetPixel(60, 100).A)
    End Sub

    ' The Red swatch of the toolbar's pen colour menu, picked and the menu closed, is the colour of the
    ' next stroke (the shells read no markup: the swatch gets the background that its markup gives it).
    <Fact>
    Public Sub PenStrokeBecomesAFigureOfThePenColour()
        Dim gr = NewPage()
        gr.m_nMode = 90
        Dim toolbar = gr.frmMDI.WorkPanelControl1.DrawToolBar
        toolbar.cp.MenuItem15.Background = New Windows.Media.SolidColorBrush(Windows.Media.Color.FromArgb(255, 255, 0, 0))
        toolbar.ContextMenu_Opened(Nothing, Nothing)
        DialogTests.Raise(toolbar.cp, "MenuItem1_Click", toolbar.cp.MenuItem15, Nothing)
        toolbar.ContextMenu_Closed(Nothing, Nothing)
        Drag(gr, HLine(40))
        Assert.Equal(1, Figures(gr).Count)
        Assert.Equal(Color.Red.ToArgb(), Last(gr).m_Color.ToArgb())
        Assert.Equal(Color.Red.ToArgb(), gr.m_Bmp.GetPixel(200, 40).ToArgb())
    End Sub
End Class
