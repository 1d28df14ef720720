Imports System.Drawing.Drawing2D

''' <summary>
''' The points of one pen, highlighter or brush stroke with their pen pressure, in the stored
''' (m_WorkAreaOrg) space of the figure that owns it. It draws itself smoothed (a quadratic-like
''' Bezier through the midpoints of neighbouring points), moves, resizes, rotates and splits.
''' Saved books hold it through CFigure's "Stroke" value, so it stays serializable.
''' </summary>
<Serializable()>
Public Class CPNFStroke
    Implements IDisposable

    <Serializable()>
    Public Structure StrokeItem
        Public Pt As PointF
        Public Press As Integer
        Public Sub New(ByVal _pt As PointF, ByVal _press As Integer)
            Pt = _pt
            Press = _press
        End Sub
    End Structure

    Public m_ItemList As New List(Of StrokeItem)
    ''' <summary>
    ''' 90 pen, 91 highlighter, 92 brush (pressure-weighted width).
    ''' </summary>
    Public m_nSubMode As Integer = PEN_FREE
    Private m_ptMin As PointF
    Private m_ptMax As PointF

    Public ReadOnly Property Count() As Integer
        Get
            Return m_ItemList.Count
        End Get
    End Property

    Public Sub AddItem(ByVal pt As PointF, ByVal press As Integer)
        m_ItemList.Add(New StrokeItem(pt, press))
    End Sub
    ''' <summary>
    ''' Ends the stroke at its last point with the pressure of the pen lift.
    ''' </summary>
    Public Sub AddLastItem(ByVal press As Integer)
        If m_ItemList.Count = 0 Then Exit Sub
        AddItem(m_ItemList(m_ItemList.Count - 1).Pt, press)
    End Sub
    Public Sub InsertItem(ByVal idx As Integer, ByVal pt As PointF, ByVal press As Integer)
        m_ItemList.Insert(idx, New StrokeItem(pt, press))
    End Sub
    Public Sub GetItem(ByVal idx As Integer, ByRef pt As PointF, ByRef press As Integer)
        pt = m_ItemList(idx).Pt
        press = m_ItemList(idx).Press
    End Sub
    Public Function GetItemPoint(ByVal idx As Integer) As PointF
        Return m_ItemList(idx).Pt
    End Function
    Public Function GetPress(ByVal idx As Integer) As Integer
        Return m_ItemList(idx).Press
    End Function

    Public Sub Copy(ByVal src As CPNFStroke)
        m_ItemList = New List(Of StrokeItem)(src.m_ItemList)
        m_nSubMode = src.m_nSubMode
        m_ptMin = src.m_ptMin
        m_ptMax = src.m_ptMax
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_ItemList.Clear()
    End Sub

    Public Function GetInfo() As String
        Return String.Format("SubMode={0} Count={1} Min={2} Max={3}", m_nSubMode, Count, m_ptMin, m_ptMax)
    End Function

#Region "Draw"
    ''' <summary>
    ''' Straight segments through every point; a single point is drawn as a dot.
    ''' </summary>
    Public Sub DrawNormal(ByVal g As Graphics, ByVal pen As Pen)
        If m_ItemList.Count = 0 Then Exit Sub
        If m_ItemList.Count = 1 Then
            Dim p As PointF = m_ItemList(0).Pt
            g.DrawLine(pen, p, New PointF(p.X + 0.1F, p.Y))
            Exit Sub
        End If
        g.DrawLines(pen, m_ItemList.Select(Function(it) it.Pt).ToArray())
    End Sub

    ''' <summary>
    ''' The smoothed stroke: a line to the first midpoint, a curve for each odd index over the four
    ''' points ending there, and a line from the last curve's end to the last point. A brush
    ''' stroke is drawn segment by segment with its pressure.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics, ByVal pen As Pen)
        If m_nSubMode = 92 Then
            For i As Integer = 1 To m_ItemList.Count - 1
                DrawBrushByPenPressure(g, pen, i)
            Next
            If m_ItemList.Count = 1 Then DrawNormal(g, pen)
            Exit Sub
        End If
        Dim nLast As Integer = m_ItemList.Count - 1
        If nLast < 3 Then
            DrawNormal(g, pen)
            Exit Sub
        End If
        g.DrawLine(pen, GetItemPoint(0), CUtil.GetMidPoint(GetItemPoint(0), GetItemPoint(1)))
        Dim ed As PointF = CUtil.GetMidPoint(GetItemPoint(0), GetItemPoint(1))
        For i As Integer = 3 To nLast Step 2
            ed = DrawBezierQuard(g, pen, GetItemPoint(i), GetItemPoint(i - 1), GetItemPoint(i - 2), GetItemPoint(i - 3))
        Next
        g.DrawLine(pen, ed, GetItemPoint(nLast))
    End Sub

    ''' <summary>
    ''' p0 is the newest point and p3 the oldest. The curve runs from the midpoint of p3 and p2 to
    ''' the midpoint of p1 and p0, pulled by p2 and p1, and its end point is returned so the next
    ''' curve or the closing line starts there.
    ''' </summary>
    Public Function DrawBezierQuard(ByVal g As Graphics, ByVal pen As Pen, ByVal p0 As PointF, ByVal p1 As PointF, ByVal p2 As PointF, ByVal p3 As PointF) As PointF
        Dim st As PointF = CUtil.GetMidPoint(p3, p2)
        Dim ed As PointF = CUtil.GetMidPoint(p1, p0)
        g.DrawBezier(pen, st, p2, p1, ed)
        Return ed
    End Function

    ''' <summary>
    ''' Draws the newest part of a stroke that is being received: idx -1 means the last point.
    ''' Curves are drawn on odd indices; bLast closes the tail to the last point.
    ''' </summary>
    Public Sub DrawLastQuard(ByVal g As Graphics, ByVal pen As Pen, ByVal idx As Integer, ByVal bLast As Boolean)
        If idx < 0 Then idx = m_ItemList.Count - 1
        If idx < 3 Then
            If bLast Then DrawNormal(g, pen)
            Exit Sub
        End If
        If idx Mod 2 = 1 Then
            DrawBezierQuard(g, pen, GetItemPoint(idx), GetItemPoint(idx - 1), GetItemPoint(idx - 2), GetItemPoint(idx - 3))
        End If
        If bLast Then
            g.DrawLine(pen, CUtil.GetMidPoint(GetItemPoint(idx), GetItemPoint(idx - 1)), GetItemPoint(idx))
        End If
    End Sub

    ''' <summary>
    ''' The segment ending at idx (-1: the last point), as wide as the pen times the pressure in
    ''' thousandths (1000 is full width).
    ''' </summary>
    Public Sub DrawBrushByPenPressure(ByVal g As Graphics, ByVal pen As Pen, ByVal idx As Integer)
        If idx < 0 Then idx = m_ItemList.Count - 1
        If idx < 1 OrElse idx > m_ItemList.Count - 1 Then Exit Sub
        Dim press As Integer = Math.Max(50, Math.Min(1000, GetPress(idx)))
        Using brushPen As Pen = CType(pen.Clone(), Pen)
            brushPen.Width = Math.Max(1.0F, pen.Width * press / 1000.0F)
            brushPen.StartCap = LineCap.Round
            brushPen.EndCap = LineCap.Round
            g.DrawLine(brushPen, GetItemPoint(idx - 1), GetItemPoint(idx))
        End Using
    End Sub
#End Region

#Region "Geometry"
    Public Sub Zoom(ByVal xRate As Double, ByVal yRate As Double)
        For i As Integer = 0 To m_ItemList.Count - 1
            Dim it As StrokeItem = m_ItemList(i)
            it.Pt = New PointF(CSng(it.Pt.X * xRate), CSng(it.Pt.Y * yRate))
            m_ItemList(i) = it
        Next
        SetStrokeMinMaxPt()
    End Sub

    ''' <summary>
    ''' Bakes a rotation by dAngle (radians) about ptCenter into the points.
    ''' </summary>
    Public Sub FixPointByRotate(ByVal dAngle As Double, ByVal ptCenter As PointF)
        If dAngle = 0 Then Exit Sub
        Dim c As Double = Math.Cos(dAngle)
        Dim s As Double = Math.Sin(dAngle)
        For i As Integer = 0 To m_ItemList.Count - 1
            Dim it As StrokeItem = m_ItemList(i)
            Dim dx As Double = it.Pt.X - ptCenter.X
            Dim dy As Double = it.Pt.Y - ptCenter.Y
            it.Pt = New PointF(CSng(dx * c - dy * s + ptCenter.X), CSng(dx * s + dy * c + ptCenter.Y))
            m_ItemList(i) = it
        Next
        SetStrokeMinMaxPt()
    End Sub

    ''' <summary>
    ''' First bakes the pending angle, then applies the edit: 60 moves by (eX, eY); 51 to 58 (the
    ''' N, S, E, W, NE, SE, SW, NW handles) move the dragged edge of the bounds by eX/eY and the
    ''' opposite edge by sX/sY, scaling the points between them; 59 only rotates. An edge that
    ''' would cross the opposite one, or a flat axis, is left as it is.
    ''' </summary>
    Public Sub Move2(ByVal moveMode As Integer, ByVal eX As Double, ByVal eY As Double, ByVal sX As Double, ByVal sY As Double, ByVal dAngle As Double, ByVal ptCenter As PointF, ByVal resizeMininum As Integer)
        FixPointByRotate(dAngle, ptCenter)
        SetStrokeMinMaxPt()
        Dim minX As Double = m_ptMin.X, maxX As Double = m_ptMax.X
        Dim minY As Double = m_ptMin.Y, maxY As Double = m_ptMax.Y
        Select Case moveMode
            Case 60
                minX += eX : maxX += eX : minY += eY : maxY += eY
            Case 59
                Exit Sub
            Case Else
                If moveMode = 51 OrElse moveMode = 55 OrElse moveMode = 58 Then MoveEdge(minY, maxY, eY, sY, resizeMininum, True)
                If moveMode = 52 OrElse moveMode = 56 OrElse moveMode = 57 Then MoveEdge(minY, maxY, eY, sY, resizeMininum, False)
                If moveMode = 53 OrElse moveMode = 55 OrElse moveMode = 56 Then MoveEdge(minX, maxX, eX, sX, resizeMininum, False)
                If moveMode = 54 OrElse moveMode = 57 OrElse moveMode = 58 Then MoveEdge(minX, maxX, eX, sX, resizeMininum, True)
        End Select
        For i As Integer = 0 To m_ItemList.Count - 1
            Dim it As StrokeItem = m_ItemList(i)
            it.Pt = New PointF(CSng(MapAxis(it.Pt.X, m_ptMin.X, m_ptMax.X, minX, maxX)), CSng(MapAxis(it.Pt.Y, m_ptMin.Y, m_ptMax.Y, minY, maxY)))
            m_ItemList(i) = it
        Next
        SetStrokeMinMaxPt()
    End Sub

    Private Shared Sub MoveEdge(ByRef lo As Double, ByRef hi As Double, ByVal e As Double, ByVal s As Double, ByVal resizeMininum As Integer, ByVal bLowEdge As Boolean)
        If hi = lo Then Exit Sub
        If bLowEdge Then
            If lo + e < hi + s - resizeMininum Then
                lo += e : hi += s
            End If
        ElseIf hi + e > lo + s + resizeMininum Then
            hi += e : lo += s
        End If
    End Sub

    Private Shared Function MapAxis(ByVal v As Double, ByVal oldLo As Double, ByVal oldHi As Double, ByVal newLo As Double, ByVal newHi As Double) As Double
        If oldHi = oldLo Then Return v + (newLo - oldLo)
        Return newLo + (v - oldLo) * (newHi - newLo) / (oldHi - oldLo)
    End Function

    Public Sub SetStrokeMinMaxPt()
        If m_ItemList.Count = 0 Then Exit Sub
        m_ptMin = m_ItemList(0).Pt
        m_ptMax = m_ItemList(0).Pt
        For Each it As StrokeItem In m_ItemList
            m_ptMin = New PointF(Math.Min(m_ptMin.X, it.Pt.X), Math.Min(m_ptMin.Y, it.Pt.Y))
            m_ptMax = New PointF(Math.Max(m_ptMax.X, it.Pt.X), Math.Max(m_ptMax.Y, it.Pt.Y))
        Next
    End Sub

    ''' <summary>
    ''' Gives the figure its start (top-left) and end (bottom-right) from the stroke's bounds.
    ''' </summary>
    Public Sub SetMinMaXPt(ByRef ptStart As PointF, ByRef ptEnd As PointF)
        If m_ItemList.Count = 0 Then Exit Sub
        SetStrokeMinMaxPt()
        ptStart = m_ptMin
        ptEnd = m_ptMax
    End Sub

    ''' <summary>
    ''' Scales the points by (eX, eY) and maps them from drawLayer to editLayer client coordinates.
    ''' </summary>
    Public Sub ChangePoint(ByVal editLayer As Control, ByVal drawLayer As Control, ByVal eX As Double, ByVal eY As Double)
        For i As Integer = 0 To m_ItemList.Count - 1
            Dim it As StrokeItem = m_ItemList(i)
            it.Pt = editLayer.PointToClient(drawLayer.PointToScreen(New Point(CInt(it.Pt.X * eX), CInt(it.Pt.Y * eY))))
            m_ItemList(i) = it
        Next
        SetStrokeMinMaxPt()
    End Sub

    ''' <summary>
    ''' True when a point of the stroke lies inside the lasso path, or the path outline comes
    ''' within half the stroke's thickness of it.
    ''' </summary>
    Public Function IsInsideActivePath(ByVal path As GraphicsPath, ByVal color As Color, ByVal thick As Double) As Boolean
        Using outline As New Pen(color, CSng(Math.Max(1, thick)))
            For Each it As StrokeItem In m_ItemList
                If path.IsVisible(it.Pt) OrElse path.IsOutlineVisible(it.Pt, outline) Then Return True
            Next
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Hands the points to the handwriting recognizer as one stroke.
    ''' </summary>
    Public Sub AddTrasPoint(ByRef inputRecog As PenRecognize.InputRecognition)
        If m_ItemList.Count = 0 Then Exit Sub
        For Each it As StrokeItem In m_ItemList
            inputRecog.SetPoint(it.Pt.X, it.Pt.Y)
        Next
        inputRecog.MakeObject()
    End Sub

    ''' <summary>
    ''' Keeps the points up to idx and drops those after it.
    ''' </summary>
    Public Sub SplitOverIdx(ByVal idx As Integer)
        If idx + 1 < m_ItemList.Count Then m_ItemList.RemoveRange(idx + 1, m_ItemList.Count - idx - 1)
        SetStrokeMinMaxPt()
    End Sub
    ''' <summary>
    ''' Keeps the points from idx on and drops those before it.
    ''' </summary>
    Public Sub SplitUnderIdx(ByVal idx As Integer)
        m_ItemList.RemoveRange(0, Math.Min(Math.Max(idx, 0), m_ItemList.Count))
        SetStrokeMinMaxPt()
    End Sub
#End Region
End Class
