Imports System.Runtime.Serialization
Imports System.Drawing.Drawing2D
Imports TalreLor
Imports BizCom

<Serializable()>
Partial Public Class CFigure
    Implements System.Runtime.Serialization.ISerializable
    Implements System.Runtime.Serialization.IDeserializationCallback
    Implements System.IDisposable
    ''' <summary>
    ''' Coordinates are stored in m_WorkAreaOrg space; m_WorkAreaCur is the displayed size, and
    ''' Cur/Org is the draw scale.
    ''' </summary>
    Public m_ObjSeq As UInteger 'ID
    ''' <summary>
    ''' Ordering value for the figure. Both constructors replace this zero with a value from
    ''' GetRandomFigureID. CopyTo carries it over only when bKeepId is True, and GetObjectData does
    ''' not write it, so a loaded figure always gets a fresh random key.
    ''' </summary>
    Public m_orderKey As Integer = 0
    ''' <summary>
    ''' CopyTo, CopyStroke and the serialization methods neither read nor write this index, so
    ''' copies and loaded figures keep their own value.
    ''' </summary>
    Public m_idx As Integer
    ''' <summary>
    ''' Figure kind code that every Select Case in the class branches on. In the drawing code, 4
    ''' draws a line or arrow, 5 an ellipse, pie or arc, 6 a rectangle or diamond, 7 a triangle, 8 a
    ''' curve, 9 to 11 rendered text, 12 an eraser mark, 18 an image, and 90 to 92 a pen stroke held
    ''' in m_Stroke.
    ''' </summary>
    Public m_nMode As Integer
    ''' <summary>
    ''' Variant within m_nMode, such as the triangle, arrow or curve type. MakeFigure can rewrite it
    ''' for mode 8 curves, switching among 46 to 49 by which edge of the box the middle point
    ''' touches.
    ''' </summary>
    Public m_nSubMode As Integer
    ''' <summary>
    ''' Normalised bounds rebuilt by MakeFigure; it is not updated when m_ptStart or m_ptEnd change.
    ''' </summary>
    Public m_Rect As RectangleF
    ''' <summary>
    ''' Outline vertices rebuilt by MakeFigure: two for a line, three for a triangle, four for a
    ''' diamond or for the rectangle corners written by SetPolygonFromRect, and five for the mode 8
    ''' submode 50 figure. Hit tests, polygon drawing and edge labels all read this array.
    ''' </summary>
    Public m_Points() As PointF
    ''' <summary>
    ''' Start and end may lie in either order; most resize checks branch on which is smaller.
    ''' </summary>
    Public m_ptStart As PointF
    ''' <summary>
    ''' The second drag point. Edit handles move m_ptStart and m_ptEnd, and MakeFigure then derives
    ''' m_Rect and m_Points from the pair.
    ''' </summary>
    Public m_ptEnd As PointF
    ''' <summary>
    ''' Dash style code. Zero draws a solid line; DrawFigure turns any other value into a custom
    ''' pattern from GetDashPattern, except on the outline drawn after a fill.
    ''' </summary>
    Public m_nLineShape As Integer
    ''' <summary>
    ''' Pen thickness code. Most modes draw with CBizCom.GetRealThick of its integer value. Modes 7
    ''' and 8 use it directly as the pen width, and the mode 4 arrow caps treat the values 0 to 5 as
    ''' size codes. It is serialized as an Integer.
    ''' </summary>
    Public m_nThick As Single
    Public m_Color As Color
    ''' <summary>
    ''' Opacity from 0 to 255, combined with m_Color's RGB when shapes are drawn. New figures start
    ''' at 255, and a stored 0 loads as 255.
    ''' </summary>
    Public m_nAlpha As Integer
    ''' <summary>
    ''' When True, modes 5, 6 and 7 are filled instead of outlined. A translucent fill on modes 5
    ''' and 6 also gets an opaque outline.
    ''' </summary>
    Public m_bFillYN As Boolean
    ''' <summary>
    ''' Next write index for AddPoint.
    ''' </summary>
    Public m_nPointCnt As Integer
    ''' <summary>
    ''' Start angle in degrees for the mode 5 submode 40 arc or pie, passed straight to GDI+.
    ''' </summary>
    Public m_nStartAngle As Integer
    ''' <summary>
    ''' Sweep in degrees paired with m_nStartAngle. GDI+ measures a positive sweep clockwise from
    ''' the start angle.
    ''' </summary>
    Public m_nSweepAngle As Integer
    ''' <summary>
    ''' Radians, applied about GetCenterPoint when drawing.
    ''' </summary>
    Public m_dFigAngle As Double
    ''' <summary>
    ''' Accumulated display scale written by ZoomFigureWithCariArea. CopyTo carries it over, but
    ''' GetObjectData does not write it, so a loaded figure starts again at 1.
    ''' </summary>
    Public m_WorkAreaRatio As Double = 1
    ''' <summary>
    ''' Coordinate space of m_ptStart, m_ptEnd, m_Rect, m_Points and the stroke points. It is
    ''' serialized, and every scale factor in the class divides by one of its sides.
    ''' </summary>
    Public m_WorkAreaOrg As Size
    ''' <summary>
    ''' Size the figure is shown at. When it equals m_WorkAreaOrg, every conversion branch in the
    ''' class is skipped. Otherwise Cur/Org maps stored units to shown units and Org/Cur maps them
    ''' back. It is not serialized.
    ''' </summary>
    Public m_WorkAreaCur As Size
    ''' <summary>
    ''' Defaults to True. CopyTo and CopyStroke carry it across, but GetObjectData does not write
    ''' it.
    ''' </summary>
    Public m_bShared As Boolean = True
    'For Text
    Public m_szInput As String
    ''' <summary>
    ''' Font family for text figures. Both constructors set it to Arial before any load or copy
    ''' overwrites it.
    ''' </summary>
    Public m_FontName As String
    ''' <summary>
    ''' Text size in points. ZoomFigure scales it by the height ratio, and MakeFigureFontByText
    ''' replaces it with a size fitted to m_Rect's height.
    ''' </summary>
    Public m_FontSize As Single
    ''' <summary>
    ''' Alignment code, cast to HorizontalAlignment when text is rendered; 0 is Left.
    ''' </summary>
    Public m_Align As Integer
    ''' <summary>
    ''' CopyTo copies this together with the other font settings, and only when the source has text.
    ''' </summary>
    Public m_RecvFontSizeRatio As Double = 1
    ''' <summary>
    ''' Text drawn by modes 9 to 11 and measured by MakeFigureByText and MakeFigureFontByText. An
    ''' empty value makes CopyTo skip every font setting.
    ''' </summary>
    Public m_text As String
    ''' <summary>
    ''' MoveRect clears this on several text handle drags; no code in this class sets it to True.
    ''' </summary>
    Public m_bResize As Boolean = False
    ''' <summary>
    ''' Text editing focus. While True, MoveRect ignores top and bottom drags on text and skips the
    ''' aspect-locked re-fit. While False, text edges resize about the centre and keep the aspect
    ''' ratio.
    ''' </summary>
    Public m_bFocus As Boolean = False
    ''' <summary>
    ''' When False, DrawFigure skips rendering text and draws the selection frame as a grey dashed
    ''' line instead of a solid black one.
    ''' </summary>
    Public m_bDrawText As Boolean = True
    ''' <summary>
    ''' Pen width for mode 12 eraser lines, and the growth GetThickRect applies to eraser submodes
    ''' 42 and 43. Defaults to 10.
    ''' </summary>
    Public m_nEraserThick As Integer
    ''' <summary>
    ''' Selection flag. DrawFigure draws the blue halo and the frame with handles only while it is
    ''' True. SetRegualrRectFromPt also reads it to choose which side of a square wins.
    ''' </summary>
    Public m_bSelected As Boolean
    ''' <summary>
    ''' Nine handle positions; index 8 is the rotate handle.
    ''' </summary>
    Public m_ptEdit(8) As PointF
    Public imageExist As Boolean = False
    ''' <summary>
    ''' Picture for mode 18, and the cached rendering of text for modes 9 to 11. DrawFigure replaces
    ''' the cached rendering on each render, and ZoomFigure clears it for text.
    ''' </summary>
    Public m_Img As Image
    ''' <summary>
    ''' CopyTo copies this flag; no other code in this class reads or writes it.
    ''' </summary>
    Public m_ImgFail As Boolean = False
    'for Stroke
    Public m_Stroke As CPNFStroke
    ''' <summary>
    ''' CopyTo copies this, and both constructors reset it to False. It is not serialized.
    ''' </summary>
    Public m_bSaveImgThick As Boolean = False
    ''' <summary>
    ''' Group this figure belongs to. When it is set, IsAbleMoveRect, MoveRect and MoveRectWithImage
    ''' let a figure that is flat on an axis still scale along that axis.
    ''' </summary>
    Public m_GroupParent As CGroupFig
    ''' <summary>
    ''' Padding in stored units. It is added around the thick rectangle for selection, and it is the
    ''' half-size of the hit box when start equals end.
    ''' </summary>
    Private Const SELECT_AREA_GAP As Integer = 2
    ''' <summary>
    ''' Radius of a drawn edit handle before scaling; handles are drawn twice this across.
    ''' </summary>
    Private Const SELECT_EDIT_R As Integer = 3
    Private Const SELECT_EDIT_T As Integer = 2
    ''' <summary>
    ''' Distance in stored units from the top edge of the frame up to the rotate handle.
    ''' </summary>
    Private Const SELECT_ROTATE_POINT As Integer = 30
    ''' <summary>
    ''' Held from the deserialization constructor until OnDeserialization reads it.
    ''' </summary>
    Private m_Info As System.Runtime.Serialization.SerializationInfo
    ''' <summary>
    ''' The body is empty, so Dispose releases neither m_Img nor m_Stroke.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
    End Sub

    ''' <summary>
    ''' Copies keep this figure's ID and order key by default.
    ''' </summary>
    Public Sub CopyTo(ByRef fg As CFigure)
        ' fg must already be a CFigure instance; every field is written into that object, and no
        ' new object is made.
        CopyTo(fg, True)
    End Sub
    ''' <summary>
    ''' With bKeepId False the target keeps its own ID and order key. m_GroupParent, m_idx,
    ''' m_bFocus, m_bResize, m_bDrawText and imageExist are never copied.
    ''' </summary>
    Public Sub CopyTo(ByRef fg As CFigure, ByVal bKeepId As Boolean)
        If bKeepId Then
            fg.m_ObjSeq = m_ObjSeq
            fg.m_orderKey = m_orderKey
        End If

        fg.m_nMode = m_nMode
        fg.m_nSubMode = m_nSubMode
        ' m_Rect is copied as stored, not rebuilt, so the target keeps whatever rectangle the
        ' source last built with MakeFigure.
        fg.m_Rect = m_Rect
        ' When the source has no point array, the target keeps its own points.
        If m_Points IsNot Nothing Then
            ' PointF is a structure, so Clone copies the values.
            fg.m_Points = m_Points.Clone
        End If
        fg.m_ptStart = m_ptStart
        fg.m_ptEnd = m_ptEnd
        fg.m_nLineShape = m_nLineShape
        fg.m_nThick = m_nThick
        fg.m_Color = m_Color
        fg.m_nAlpha = m_nAlpha
        fg.m_bFillYN = m_bFillYN
        fg.m_nPointCnt = m_nPointCnt
        fg.m_szInput = m_szInput
        fg.m_nEraserThick = m_nEraserThick
        fg.m_bSelected = m_bSelected
        ' The target gets its own handle array of the same length: eight or nine entries,
        ' depending on the source's last SetEditPoint call.
        fg.m_ptEdit = m_ptEdit.Clone
        fg.m_ImgFail = m_ImgFail
        If m_Img IsNot Nothing Then
            Try
                ' If cloning the image fails, the target keeps whatever image it had.
                fg.m_Img = CType(m_Img.Clone, Image)
                fg.m_Img.Tag = m_Img.Tag
            Catch ex As Exception
                ' The failure is only logged, and the copy carries on with the remaining fields.
                ConsoleWriteLine("Figure Copy Error : {0}", ex.Message)
            End Try
        End If
        ' Angles and both work-area sizes are copied, so the target is drawn at the same rotation
        ' and scale as the source.
        fg.m_nStartAngle = m_nStartAngle
        fg.m_nSweepAngle = m_nSweepAngle
        fg.m_dFigAngle = m_dFigAngle
        fg.m_WorkAreaCur = m_WorkAreaCur
        fg.m_WorkAreaOrg = m_WorkAreaOrg
        fg.m_WorkAreaRatio = m_WorkAreaRatio

        'Stroke
        If m_Stroke IsNot Nothing Then
            ' The stroke is deep-copied into a new CPNFStroke, not shared.
            fg.m_Stroke = New CPNFStroke
            fg.m_Stroke.Copy(m_Stroke)
        End If
        ' Font settings are copied only with non-empty text; otherwise the target keeps its own.
        If Not String.IsNullOrEmpty(m_text) Then
            fg.m_text = m_text
            fg.m_FontName = m_FontName
            fg.m_FontSize = m_FontSize
            fg.m_RecvFontSizeRatio = m_RecvFontSizeRatio
            fg.m_Align = m_Align
        End If
        fg.m_bSaveImgThick = m_bSaveImgThick
        fg.m_bShared = m_bShared
    End Sub
    ''' <summary>
    ''' Logs the ID, the stroke item count (blank when there is no stroke) and m_Rect, for
    ''' diagnosis.
    ''' </summary>
    Public Sub PrintInfo()
        ConsoleWriteLine("ID={0} Cnt={1} Rect={2}", _
                        m_ObjSeq, If(m_Stroke Is Nothing, "", m_Stroke.Count), m_Rect.ToString)
    End Sub
    ''' <summary>
    ''' The array is pre-sized to the input length and refilled from index 0. An empty array leaves
    ''' no points; Nothing leaves the current points as they are.
    ''' </summary>
    Public Sub SetPoints(ByVal pts() As Point)
        If pts Is Nothing Then Exit Sub
        ReDim m_Points(pts.Length - 1)
        m_nPointCnt = 0

        ' Each point goes through AddPoint, so m_nPointCnt ends equal to pts.Length and the array
        ' is exactly full.
        For i As Integer = 0 To pts.Length - 1
            AddPoint(pts(i))
        Next
    End Sub
    ''' <summary>
    ''' Same as the Point overload, for floating-point input.
    ''' </summary>
    Public Sub SetPoints(ByVal pts() As PointF)
        If pts Is Nothing Then Exit Sub
        ReDim m_Points(pts.Length - 1)
        m_nPointCnt = 0

        For i As Integer = 0 To pts.Length - 1
            AddPoint(pts(i))
        Next
    End Sub
    ''' <summary>
    ''' Returns m_ptStart rounded, not anything taken from inputRecog.
    ''' </summary>
    Public Function AddTrasPoint(ByRef inputRecog As PenRecognize.InputRecognition) As Point
        ' m_Stroke must be assigned before this is called; the stroke receives the recognition
        ' data as given.
        m_Stroke.AddTrasPoint(inputRecog)
        Return Point.Round(m_ptStart)
    End Function
    ''' <summary>
    ''' No growth: m_Points must already have room at m_nPointCnt, or an IndexOutOfRangeException is
    ''' raised.
    ''' </summary>
    Public Sub AddPoint(ByVal pt As PointF)
        ' The point is written at the current count and then the count advances. SetPoints and
        ' ReDimPoints size the array and reset the count before the first call.
        m_Points(m_nPointCnt) = pt
        m_nPointCnt += 1
    End Sub
    ''' <summary>
    ''' Absolute width, independent of drag direction. Example: start.X 120 and end.X 20 give 100.
    ''' </summary>
    Public Function GetWidth() As Double
        Dim width As Double = System.Math.Abs(m_ptEnd.X - m_ptStart.X)
        Return width
    End Function
    ''' <summary>
    ''' Absolute height, independent of drag direction. Example: start.Y 30 and end.Y 90 give 60.
    ''' </summary>
    Public Function GetHeight() As Double
        Dim height As Double = System.Math.Abs(m_ptEnd.Y - m_ptStart.Y)
        Return height
    End Function
    ''' <summary>
    ''' The count is reset first so modes that refill m_Points through AddPoint start at index 0.
    ''' MakeFigure reallocates the array for those modes anyway.
    ''' </summary>
    Public Sub ReSizeFigure()
        m_nPointCnt = 0
        MakeFigure()
    End Sub
    ''' <summary>
    ''' Disposes the stroke data; m_Stroke must not be Nothing.
    ''' </summary>
    Public Sub RemovePoint()
        ' m_Stroke stays assigned after Dispose.
        m_Stroke.Dispose()
    End Sub
    ''' <summary>
    ''' Sets the handles from the selection rectangle with the rotate handle included. The handles
    ''' are in stored, unrotated coordinates.
    ''' </summary>
    Public Sub EditPointToEditLayer()
        Dim rt As RectangleF = GetSelectRect()
        SetEditPoint(rt, True)
    End Sub
    ''' <summary>
    ''' pt must hold a boxed PointF. It is rounded to whole pixels and mapped from drawLayer client
    ''' coordinates to editLayer client coordinates through the screen, so only the two layers'
    ''' offsets change it.
    ''' </summary>
    Public Function EditPointToDrawlayer(ByVal editLayer As Control, ByVal drawLayer As Control, ByVal pt As Object) As Point
        Return editLayer.PointToClient(drawLayer.PointToScreen(Point.Round(CType(pt, PointF))))
    End Function
    ''' <summary>
    ''' Scale factors are taken before m_WorkAreaCur is reset to Org. Points are scaled, rounded and
    ''' then mapped from drawLayer to editLayer client coordinates through screen space. Example:
    ''' Org 1000, Cur 500: start (200,100) becomes (100,50) before the layer offset.
    ''' </summary>
    Public Sub PointToEditLayer(ByVal editLayer As Control, ByVal drawLayer As Control)
        ' Cur/Org per axis. VB's / on integers gives a Double, so 500/1000 is 0.5 and not 0.
        Dim eX As Double = CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double)
        Dim eY As Double = CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double)
        ' From here on the figure reports no scaling, because its points are about to be rewritten
        ' in edit-layer pixels.
        m_WorkAreaCur = m_WorkAreaOrg
        If m_Stroke IsNot Nothing Then
            m_Stroke.ChangePoint(editLayer, drawLayer, eX, eY)
        End If

        ' CInt rounds to the nearest whole number, with halves going to even, before the screen
        ' mapping. Example: 100.5 scaled by 1 becomes 100.
        m_ptStart = editLayer.PointToClient(drawLayer.PointToScreen(New Point(CInt(m_ptStart.X * eX), CInt(m_ptStart.Y * eY))))
        m_ptEnd = editLayer.PointToClient(drawLayer.PointToScreen(New Point(CInt(m_ptEnd.X * eX), CInt(m_ptEnd.Y * eY))))
        ' Rebuilds m_Rect and m_Points from the mapped end points.
        MakeFigure()
    End Sub
    ''' <summary>
    ''' Applies one step of a group drag to this member. moveMode is the group handle, e and s are
    ''' the current and previous pointer positions, and cPt and rtGroup are the group centre and
    ''' rectangle. bExistImage selects an aspect-locked path.
    ''' </summary>
    Public Sub MoveFigureGroup(ByVal moveMode As Integer, ByVal e As PointF, ByVal s As PointF, ByVal cPt As PointF, ByVal rtGroup As RectangleF, ByVal bExistImage As Boolean)
        Dim eX, sX, eY, sY, changeWidth, changeHeight, changeCenterX, changeCenterY As Double
        Dim moveX, moveY, subX, subY As Double
        Dim rectRate As Integer
        Dim cntPt As PointF
        Dim rtTrans As RectangleF
        ' Rotation (59) is not applied per figure here.
        If moveMode = 59 Then Return

        ' Aspect-locked path. Only the edge handles 51 to 54 produce a change; for the other
        ' handles both changes stay zero. The group's ratio derives the second axis, and each
        ' member is resized about its own centre and then moved relative to the group centre.
        If bExistImage = True Then
            rectRate = 1
            Select Case moveMode
                Case 51, 52
                    changeHeight = e.Y - s.Y
                    ' Example: a 200x100 group and a vertical drag of 10 give changeHeight 10 and
                    ' changeWidth 20.
                    changeWidth = changeHeight * (rtGroup.Width / rtGroup.Height)
                    ' rectRate flips the sign for the bottom and right handles (52 and 53). A
                    ' positive drag there grows the figure, while the same sign on the top or left
                    ' handle shrinks it.
                    If moveMode = 52 Then rectRate = -1
                Case 53, 54
                    changeWidth = e.X - s.X
                    changeHeight = changeWidth * (rtGroup.Height / rtGroup.Width)
                    If moveMode = 53 Then rectRate = -1
            End Select
            ' The centre is read before the two corner moves, so the offset calculation below uses
            ' the member's position from before this step.
            cntPt = GetCenterPoint()
            ' Each figure gets its share of the group change in proportion to its own size.
            ' Example: figure width 50 in a group width 200, changeWidth 20: sX = 20*50/200 = 5.
            sX = changeWidth * (m_Rect.Width / rtGroup.Width) * rectRate
            sY = changeHeight * (m_Rect.Height / rtGroup.Height) * rectRate

            ' The start corner goes through mode 58 and the end corner through mode 56 with the
            ' opposite delta, so the figure shrinks or grows symmetrically about its own centre.
            ' Stroke bounds are refreshed after each step because MoveFigure rebuilds the stroke.
            MoveFigure(58, New PointF(m_ptStart.X + sX, m_ptStart.Y + sY), m_ptStart, cntPt)
            Select Case m_nMode
                Case 90, 91, 92
                    SetStrokeMinMaxPt()
            End Select
            MoveFigure(56, New PointF(m_ptEnd.X - sX, m_ptEnd.Y - sY), m_ptEnd, cntPt)
            Select Case m_nMode
                Case 90, 91, 92
                    SetStrokeMinMaxPt()
            End Select
            ' The figure centre's offset from the group centre is scaled by the new-to-old group
            ' width. Example: offset 50, group width 200, changeWidth 20: the scaled offset is
            ' 50*160/200 = 40, so eX = 10 pulls the figure 10 units toward the group centre.
            changeCenterX = (cPt.X - cntPt.X) * ((rtGroup.Width - changeWidth * 2) / rtGroup.Width)
            changeCenterY = (cPt.Y - cntPt.Y) * ((rtGroup.Height - changeHeight * 2) / rtGroup.Height)
            eX = cPt.X - cntPt.X - changeCenterX
            eY = cPt.Y - cntPt.Y - changeCenterY
            ' The three-argument overload passes zero second-edge deltas, and mode 60 translates
            ' both points by the offset.
            MoveFigure(60, eX * rectRate, eY * rectRate)
        Else
            ' Screen deltas are converted into m_WorkAreaOrg space before the proportional split,
            ' because all stored coordinates live there. Example: Org 1024 wide, Cur 512: a 10 px
            ' drag becomes 20 stored units.
            If Not m_WorkAreaCur = m_WorkAreaOrg Then
                Dim tempPt1, tempPt2 As PointF
                CUtil.ScaleTransPoint(e, tempPt1, CType(m_WorkAreaOrg.Width / m_WorkAreaCur.Width, Double), CType(m_WorkAreaOrg.Height / m_WorkAreaCur.Height, Double))
                CUtil.ScaleTransPoint(s, tempPt2, CType(m_WorkAreaOrg.Width / m_WorkAreaCur.Width, Double), CType(m_WorkAreaOrg.Height / m_WorkAreaCur.Height, Double))
                eX = tempPt1.X - tempPt2.X
                eY = tempPt1.Y - tempPt2.Y
            Else
                eX = e.X - s.X
                eY = e.Y - s.Y
            End If
            rtTrans = GetSelectRectWithRate()
            ' Location comes from the scaled, rotated selection rectangle, and size comes from
            ' m_Rect in stored units.
            rtTrans.Size = m_Rect.Size

            If moveMode = 60 Then GoTo LABEL_MOVE_FIGUREGROUP
            ' A zero-width or zero-height group leaves that axis untouched; this avoids dividing
            ' by zero.
            If rtGroup.Width = 0 Then
                moveX = 0
                subX = 0
            Else
                ' Each edge of the figure moves in proportion to its distance from the group's
                ' fixed edge. Handles 53, 55 and 56 keep the group's left edge fixed; the others
                ' keep its right edge fixed. Example: group left 0, width 200, figure 50..100,
                ' right handle +20: moveX = 20*100/200 = 10 and subX = 20*50/200 = 5, so the
                ' figure becomes 55..110, a 1.1 scale about x = 0.
                Select Case moveMode
                    Case 53, 55, 56
                        moveX = eX * (rtTrans.Right - rtGroup.Left) / rtGroup.Width
                        subX = eX * (rtTrans.Left - rtGroup.Left) / rtGroup.Width
                    Case Else
                        moveX = eX * (rtGroup.Right - rtTrans.Left) / rtGroup.Width
                        subX = eX * (rtGroup.Right - rtTrans.Right) / rtGroup.Width
                End Select
            End If

            If rtGroup.Height = 0 Then
                moveY = 0
                subY = 0
            Else
                ' Handles 52, 56 and 57 keep the group's top edge fixed; the others keep its
                ' bottom edge fixed.
                Select Case moveMode
                    Case 52, 56, 57
                        moveY = eY * (rtTrans.Bottom - rtGroup.Top) / rtGroup.Height
                        subY = eY * (rtTrans.Top - rtGroup.Top) / rtGroup.Height
                    Case Else
                        moveY = eY * (rtGroup.Bottom - rtTrans.Top) / rtGroup.Height
                        subY = eY * (rtGroup.Bottom - rtTrans.Bottom) / rtGroup.Height
                End Select
            End If
LABEL_MOVE_FIGUREGROUP:
            ' All four deltas are zero when nothing needs to move. Mode 60 arrives here with its
            ' deltas still zero, so the call is skipped.
            If moveX = 0 And moveY = 0 And subX = 0 And subY = 0 Then Exit Sub
            ' The split deltas go to the five-argument MoveFigure, which dispatches on m_nMode to
            ' the stroke, image or rectangle mover. The rectangle mover still applies its own edge
            ' checks, with a minimum of 0.
            MoveFigure(moveMode, moveX, moveY, subX, subY)
        End If
    End Sub
    ''' <summary>
    ''' Uses the same proportional split as MoveFigureGroup, against m_Rect and selRect, only to ask
    ''' IsAbleMoveRect whether the result keeps the minimum size.
    ''' </summary>
    Public Function IsAbleMoveFigureGroup(ByVal moveMode As Integer, ByVal e As PointF, ByVal s As PointF, ByVal cPt As PointF, ByVal selRect As RectangleF, ByVal resizemininum As Integer) As Boolean
        ' Unlike MoveFigureGroup, the figure's extent comes from m_Rect in stored units, unscaled
        ' and unrotated. selRect plays the part of the group rectangle.
        Dim eX, eY, moveX, moveY, subX, subY As Double
        ' Rotation is always allowed.
        If moveMode = 59 Then Return True
        ' Pointer deltas are turned into stored units when the display is scaled, as in
        ' MoveFigureGroup.
        If Not m_WorkAreaCur = m_WorkAreaOrg Then
            Dim tempPt1, tempPt2 As PointF
            CUtil.ScaleTransPoint(e, tempPt1, CType(m_WorkAreaOrg.Width / m_WorkAreaCur.Width, Double), CType(m_WorkAreaOrg.Height / m_WorkAreaCur.Height, Double))
            CUtil.ScaleTransPoint(s, tempPt2, CType(m_WorkAreaOrg.Width / m_WorkAreaCur.Width, Double), CType(m_WorkAreaOrg.Height / m_WorkAreaCur.Height, Double))
            eX = tempPt1.X - tempPt2.X
            eY = tempPt1.Y - tempPt2.Y
        Else
            eX = e.X - s.X
            eY = e.Y - s.Y
        End If
        ' IsAbleMoveRect accepts mode 60 whatever the deltas are; they stay zero on this jump.
        If moveMode = 60 Then GoTo LABEL_MOVE_FIGUREGROUP
        ' A zero-width selection leaves X untouched, so no division by zero happens.
        If selRect.Width = 0 Then
            moveX = 0
            subX = 0
        Else
            Select Case moveMode
                Case 53, 55, 56
                    moveX = eX * (m_Rect.Right - selRect.Left) / selRect.Width
                    subX = eX * (m_Rect.Left - selRect.Left) / selRect.Width
                Case Else
                    moveX = eX * (selRect.Right - m_Rect.Left) / selRect.Width
                    subX = eX * (selRect.Right - m_Rect.Right) / selRect.Width
            End Select
        End If

        If selRect.Height = 0 Then
            moveY = 0
            subY = 0
        Else
            Select Case moveMode
                Case 52, 56, 57
                    moveY = eY * (m_Rect.Bottom - selRect.Top) / selRect.Height
                    subY = eY * (m_Rect.Top - selRect.Top) / selRect.Height
                Case Else
                    moveY = eY * (selRect.Bottom - m_Rect.Top) / selRect.Height
                    subY = eY * (selRect.Bottom - m_Rect.Bottom) / selRect.Height
            End Select
        End If

LABEL_MOVE_FIGUREGROUP:
        ' resizemininum is the gap both edges must keep after the split deltas are applied.
        Return CBool(IsAbleMoveRect(moveMode, moveX, moveY, subX, subY, resizemininum))
    End Function
    ''' <summary>
    ''' MoveFigure with points: mode 59 adds the angle that GetAngle measures between s and e around
    ''' cPt to m_dFigAngle. It returns False, leaving the angle unchanged, when GetAngle fails.
    ''' </summary>
    Public Function MoveFigure(ByVal moveMode As Integer, ByVal e As PointF, ByVal s As PointF, ByVal cPt As PointF) As Boolean
        ' eX and eY become the pointer movement in stored units.
        Dim eX, eY, angle As Double
        If moveMode = 59 Then
            ' GetAngle reports success as its result and writes the measured angle into angle.
            If CUtil.GetAngle(e, s, cPt, angle) Then
                m_dFigAngle += angle
                Return True
            Else
                Return False
            End If
        End If
        If Not m_WorkAreaCur = m_WorkAreaOrg Then
            Dim tempPt1, tempPt2 As PointF
            CUtil.ScaleTransPoint(e, tempPt1, CType(m_WorkAreaOrg.Width / m_WorkAreaCur.Width, Double), CType(m_WorkAreaOrg.Height / m_WorkAreaCur.Height, Double))
            CUtil.ScaleTransPoint(s, tempPt2, CType(m_WorkAreaOrg.Width / m_WorkAreaCur.Width, Double), CType(m_WorkAreaOrg.Height / m_WorkAreaCur.Height, Double))
            eX = tempPt1.X - tempPt2.X
            eY = tempPt1.Y - tempPt2.Y
        Else
            eX = e.X - s.X
            eY = e.Y - s.Y
        End If

        ' For resize modes, a figure with zero width gets no horizontal change and one with zero
        ' height gets no vertical change; plain moves (60) keep both.
        If moveMode <> 60 Then
            If m_Rect.Width = 0 Then
                eX = 0
            End If
            If m_Rect.Height = 0 Then
                eY = 0
            End If
        End If

        ' The single-figure check uses no second-edge delta and no minimum size.
        If IsAbleMoveRect(moveMode, eX, eY, 0, 0, 0) = True Then
            ' The Double arguments pick the three-argument overload, which moves only the dragged
            ' edge and leaves the opposite edge where it is.
            MoveFigure(moveMode, eX, eY)
            Return True
        Else
            ' The message is only logged. The caller sees False, and the figure is unchanged.
            ConsoleWriteLine("IsAbleMoveRect = FALSE TOO SMALL TO DRAW GROUP")
            Return False
        End If
    End Function
    ''' <summary>
    ''' Centre of m_Rect in displayed units. Example: centre (200,100) with Org 1000x800 and Cur
    ''' 500x400 gives (100,50).
    ''' </summary>
    Public Function GetCenterPointWithRate() As PointF
        Dim ceTrans As PointF
        If Not m_WorkAreaCur = m_WorkAreaOrg Then
            CUtil.ScaleTransPoint(GetCenterPoint, ceTrans, CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double), CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double))
        Else
            ceTrans = GetCenterPoint()
        End If
        Return ceTrans
    End Function
    ''' <summary>
    ''' Only rotation needs a centre, and since e and s are screen points it is mapped into
    ''' m_WorkAreaCur space. For other modes ceTransPt stays at its zero default and is not read.
    ''' </summary>
    Public Sub MoveFigure(ByVal moveMode As Integer, ByVal e As PointF, ByVal s As PointF)
        Dim ceTransPt As PointF
        If moveMode = 59 Then
            If Not m_WorkAreaCur = m_WorkAreaOrg Then
                CUtil.ScaleTransPoint(GetCenterPoint, ceTransPt, CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double), CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double))
            Else
                ceTransPt = GetCenterPoint()
            End If
        End If
        ' The Boolean result of the four-argument overload is dropped here, so a rejected resize
        ' is silent to this caller.
        MoveFigure(moveMode, e, s, ceTransPt)
    End Sub
    ''' <summary>
    ''' After zooming, Org is set to the new size, so stored coordinates are rewritten in the new
    ''' space and the scale returns to 1. Example: 800x600 to 400x300 moves start (100,60) to
    ''' (50,30).
    ''' </summary>
    Public Sub ZoomFigure(ByVal curSize As Size)
        ' Every branch sets m_WorkAreaCur before computing Cur/Org, and only then overwrites
        ' m_WorkAreaOrg. In the opposite order the ratio would be 1 and nothing would scale.
        Select Case m_nMode
            Case 92, 91, 90
                m_WorkAreaCur = CType(curSize, Size)
                ' The stroke scales its own points by Cur/Org per axis. Example: 800 wide to 400
                ' wide gives 0.5 on X.
                m_Stroke.Zoom(CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double), CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double))
                m_WorkAreaOrg = CType(curSize, Size)
                ' Unlike the other branches, m_ptStart and m_ptEnd are not scaled here before
                ' MakeFigure hands them to the stroke.
                MakeFigure()
            Case 9
                m_WorkAreaCur = CType(curSize, Size)
                ' Each axis uses its own ratio, so a resize that changes the aspect ratio
                ' stretches the figure.
                m_ptStart.X = m_ptStart.X * (CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double))
                m_ptStart.Y = m_ptStart.Y * (CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double))
                m_ptEnd.X = m_ptEnd.X * (CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double))
                m_ptEnd.Y = m_ptEnd.Y * (CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double))
                ' Text font size follows the height ratio, e.g. 14 becomes 7. Clearing m_Img makes
                ' the next DrawFigure render the text again.
                m_FontSize = CType(m_FontSize * (m_WorkAreaCur.Height / m_WorkAreaOrg.Height), Single)
                ' Org now equals Cur, so later conversions treat the figure as unscaled.
                m_WorkAreaOrg = m_WorkAreaCur
                MakeFigure()
                m_Img = Nothing
            Case Else
                m_WorkAreaCur = CType(curSize, Size)
                m_ptStart.X = m_ptStart.X * (CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double))
                m_ptStart.Y = m_ptStart.Y * (CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double))
                m_ptEnd.X = m_ptEnd.X * (CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double))
                m_ptEnd.Y = m_ptEnd.Y * (CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double))
                m_WorkAreaOrg = m_WorkAreaCur
                MakeFigure()

        End Select
    End Sub
    ''' <summary>
    ''' Only m_WorkAreaCur changes; m_WorkAreaOrg keeps the stored space. The ratio accumulates. A
    ''' ratio of exactly 1 takes the first-time branch again. Example: portrait, first call, width
    ''' 384: ratio 384/768 = 0.5.
    ''' </summary>
    Public Sub ZoomFigureWithCariArea(ByVal curSize As Size, ByVal bChgOrgSize As Boolean)
        Dim tmpSize As Size
        ' Width over height above 1 marks a landscape area. The division is floating point, so
        ' 1024/768 gives about 1.33.
        If curSize.Width / curSize.Height > 1 Then
            If m_WorkAreaRatio = 1 Then
                ' First call in landscape: the reference height is 768 times the default area's
                ' height-to-width ratio. Example: a default of 1024x768 gives 576, and a curSize
                ' height of 288 then gives a ratio of 0.5.
                tmpSize = GetWorkAreaCurrentSize(CType(GetDefaultWorkAreaType(False), Module1.WorkAreaType))
                m_WorkAreaRatio = m_WorkAreaRatio * curSize.Height / (CType(768, Double) * (CType(tmpSize.Height, Double) / CType(tmpSize.Width, Double)))
            Else
                ' Later calls scale the existing ratio by the new height over the stored height;
                ' m_WorkAreaOrg itself does not change.
                m_WorkAreaRatio = m_WorkAreaRatio * curSize.Height / m_WorkAreaOrg.Height
            End If
        Else
            If m_WorkAreaRatio = 1 Then
                ' First call in portrait: the width is compared directly with the 768 reference.
                m_WorkAreaRatio = m_WorkAreaRatio * curSize.Width / 768
            Else
                m_WorkAreaRatio = m_WorkAreaRatio * curSize.Width / m_WorkAreaOrg.Width
            End If
        End If
        ' Only the displayed size changes, so drawing and hit tests pick up the new Cur/Org scale
        ' while stored points stay as they are.
        m_WorkAreaCur = curSize

    End Sub
    ''' <summary>
    ''' Forwards to the stroke, which must be assigned; the angle and centre are passed on
    ''' unchanged.
    ''' </summary>
    Public Sub FixPointByRotate(ByVal dAngle As Double, ByVal ptCenter As PointF)
        m_Stroke.FixPointByRotate(dAngle, ptCenter)
    End Sub
    ''' <summary>
    ''' Forwards to the stroke so its bounds follow its points; MoveFigureGroup calls it between the
    ''' two corner moves.
    ''' </summary>
    Public Sub SetStrokeMinMaxPt()
        m_Stroke.SetStrokeMinMaxPt()
    End Sub
    ''' <summary>
    ''' Shorthand used by single-figure moves and by the aspect-locked group path.
    ''' </summary>
    Public Sub MoveFigure(ByVal moveMode As Integer, ByVal eX As Double, ByVal eY As Double)
        MoveFigure(moveMode, eX, eY, 0, 0)
    End Sub
    ''' <summary>
    ''' Stroke figures hand the pending angle and centre to Move2 with the move, then clear
    ''' m_dFigAngle, so the same angle is never passed twice. Mode 18 uses the aspect-locked image
    ''' resize.
    ''' </summary>
    Public Sub MoveFigure(ByVal moveMode As Integer, ByVal eX As Double, ByVal eY As Double, ByVal sX As Double, ByVal sY As Double)
        Select Case m_nMode
            Case 90, 91, 92
                If Not m_Stroke Is Nothing Then
                    ' The centre is read before the move, so the rotation uses the figure's
                    ' position from before this step.
                    m_Stroke.Move2(moveMode, eX, eY, sX, sY, m_dFigAngle, GetCenterPoint, 0)
                    m_dFigAngle = 0
                Else
                    ' A stroke-mode figure with no stroke data falls back to moving its two end
                    ' points.
                    MoveRect(moveMode, eX, eY, sX, sY, 0)
                End If

            Case Else
                If m_nMode = 18 Then
                    ' Images resize with the aspect lock through MoveRectWithImage.
                    MoveRectWithImage(moveMode, eX, eY, sX, sY, 0)
                Else
                    MoveRect(moveMode, eX, eY, sX, sY, 0)
                End If

        End Select
    End Sub
    ''' <summary>
    ''' cenPt carries the converted delta, not a centre; MoveFigure reads it only for mode 59.
    ''' Submode 9 moves by the delta directly. Submodes not listed do nothing.
    ''' </summary>
    Public Sub MoveFigure_Net(ByVal moveMode As Integer, ByVal e As PointF, ByVal s As PointF)
        Dim cenPt As PointF
        Dim eX, eY As Double
        ' Pointer movement is converted to stored units when the display is scaled.
        If Not m_WorkAreaCur = m_WorkAreaOrg Then
            Dim wRate, hRate As Double
            Dim tempPt1, tempPt2 As PointF
            wRate = CType(m_WorkAreaOrg.Width / m_WorkAreaCur.Width, Double)
            hRate = CType(m_WorkAreaOrg.Height / m_WorkAreaCur.Height, Double)
            CUtil.ScaleTransPoint(e, tempPt1, wRate, hRate)
            CUtil.ScaleTransPoint(s, tempPt2, wRate, hRate)
            eX = tempPt1.X - tempPt2.X
            eY = tempPt1.Y - tempPt2.Y
        Else
            eX = e.X - s.X
            eY = e.Y - s.Y
        End If
        cenPt.X = eX
        cenPt.Y = eY
        Select Case m_nSubMode
            Case 90, 91, 92, 42, 43, 44, 5, 18
                ' The raw e and s are passed on, not the converted delta, because the
                ' four-argument MoveFigure does its own conversion.
                MoveFigure(moveMode, e, s, cenPt)
            Case 9
                ' Text moves its end points with no second-edge delta and no minimum size.
                MoveRect(moveMode, eX, eY)
        End Select
    End Sub
    ''' <summary>
    ''' Translates by (eX, eY) whatever moveMode is.
    ''' </summary>
    Public Sub MoveRect_Net(ByVal moveMode As Integer, ByVal eX As Double, ByVal eY As Double)
        ' m_Rect and m_Points are not rebuilt here, so MakeFigure has to follow before hit tests
        ' or drawing.
        m_ptStart.X = m_ptStart.X + eX
        m_ptEnd.X = m_ptEnd.X + eX
        m_ptStart.Y = m_ptStart.Y + eY
        m_ptEnd.Y = m_ptEnd.Y + eY
    End Sub
    ''' <summary>
    ''' No second-edge delta and no minimum size are applied.
    ''' </summary>
    Public Sub MoveRect(ByVal moveMode As Integer, ByVal eX As Double, ByVal eY As Double)
        MoveRect(moveMode, eX, eY, 0, 0, 0)
    End Sub
    ''' <summary>
    ''' Returns a boxed Boolean; callers pass it through CBool. For each edge mode the rule is the
    ''' same: after the move, the dragged edge (shifted by eX or eY) must stay more than
    ''' resizeMininum beyond the opposite edge (shifted by sX or sY).
    ''' </summary>
    Public Function IsAbleMoveRect(ByVal moveMode As Integer, ByVal eX As Double, ByVal eY As Double, ByVal sX As Double, ByVal sY As Double, ByVal resizeMininum As Integer) As Object
        ' Every call logs its arguments before the check.
        ConsoleWriteLine("moveMode={0},eX={1},eY={2},sX={3},sY={4},resizeMininum={5},", _
                            moveMode, eX, eY, sX, sY, resizeMininum)
        Select Case moveMode
            Case 60
                Return True
            ' Top edge: whichever of start and end is higher takes eY, and the other takes sY.
            Case 51
                ' The branch on which point is smaller handles figures whose start lies below or
                ' right of their end. Example: start.Y 100, end.Y 200, mode 51, sY 0, min 0: eY 95
                ' passes (195 < 200), eY 100 fails because the edges would meet.
                If m_ptStart.Y < m_ptEnd.Y Then
                    If m_ptStart.Y + eY < m_ptEnd.Y + sY - resizeMininum Then
                        Return True
                    End If
                Else
                    ' A figure that is flat on this axis is always allowed to scale when it
                    ' belongs to a group, so zero-height members still follow the group.
                    If m_ptStart.Y = m_ptEnd.Y And (Not m_GroupParent Is Nothing) Then
                        Return True
                    ElseIf m_ptEnd.Y + eY < m_ptStart.Y + sY - resizeMininum Then
                        Return True
                    End If
                End If
            ' Right edge, mirrored from 51: the larger X takes eX and must stay more than
            ' resizeMininum right of the other edge plus sX. Example: start.X 0, end.X 100, sX 0,
            ' min 10: eX -85 passes (15 > 10), and eX -90 fails.
            Case 53
                If m_ptStart.X < m_ptEnd.X Then
                    If m_ptEnd.X + eX > m_ptStart.X + sX + resizeMininum Then
                        Return True
                    End If
                Else
                    If m_ptStart.X = m_ptEnd.X And (Not m_GroupParent Is Nothing) Then
                        Return True
                    ElseIf m_ptStart.X + eX > m_ptEnd.X + sX + resizeMininum Then
                        Return True
                    End If
                End If
            ' Bottom edge: the larger Y takes eY and must stay below the other edge plus sY by
            ' more than resizeMininum.
            Case 52
                If m_ptStart.Y < m_ptEnd.Y Then
                    If m_ptEnd.Y + eY > m_ptStart.Y + sY + resizeMininum Then
                        Return True
                    End If
                Else
                    If m_ptStart.Y = m_ptEnd.Y And (Not m_GroupParent Is Nothing) Then
                        Return True
                    ElseIf m_ptStart.Y + eY > m_ptEnd.Y + sY + resizeMininum Then
                        Return True
                    End If
                End If
            ' Left edge: the smaller X takes eX and must stay left of the other edge plus sX by
            ' more than resizeMininum.
            Case 54
                If m_ptStart.X < m_ptEnd.X Then
                    If m_ptStart.X + eX < m_ptEnd.X + sX - resizeMininum Then
                        Return True
                    End If
                Else
                    If m_ptStart.X = m_ptEnd.X And (Not m_GroupParent Is Nothing) Then
                        Return True
                    ElseIf m_ptEnd.X + eX < m_ptStart.X + sX - resizeMininum Then
                        Return True
                    End If
                End If
            ' Corner modes first check the vertical edge and then jump to the horizontal check;
            ' both must pass. A flat vertical axis inside a group returns True without the
            ' horizontal check.
            Case 55
                ' Top-right corner: the top test, then the right test at LABEL_NEVAILD.
                If m_ptStart.Y < m_ptEnd.Y Then
                    If m_ptStart.Y + eY < m_ptEnd.Y + sY - resizeMininum Then
                        GoTo LABEL_NEVAILD
                    End If
                    Return False
                Else
                    If m_ptStart.Y = m_ptEnd.Y And (Not m_GroupParent Is Nothing) Then
                        Return True
                    ElseIf m_ptEnd.Y + eY < m_ptStart.Y + sY - resizeMininum Then
                        GoTo LABEL_NEVAILD
                    End If
                    Return False
                End If
LABEL_NEVAILD:
                ' Right-edge half of the top-right check.
                If m_ptStart.X < m_ptEnd.X Then
                    If m_ptEnd.X + eX > m_ptStart.X + sX + resizeMininum Then
                        Return True
                    End If
                Else
                    If m_ptStart.X = m_ptEnd.X And (Not m_GroupParent Is Nothing) Then
                        Return True
                    ElseIf m_ptStart.X + eX > m_ptEnd.X + sX + resizeMininum Then
                        Return True
                    End If
                End If

            ' Bottom-left corner: the bottom test, then the left test at LABEL_SWVAILD.
            Case 57
                If m_ptStart.Y < m_ptEnd.Y Then
                    If m_ptEnd.Y + eY > m_ptStart.Y + sY + resizeMininum Then
                        GoTo LABEL_SWVAILD
                    End If
                    Return False
                Else
                    If m_ptStart.Y = m_ptEnd.Y And (Not m_GroupParent Is Nothing) Then
                        Return True
                    ElseIf m_ptStart.Y + eY > m_ptEnd.Y + sY + resizeMininum Then
                        GoTo LABEL_SWVAILD
                    End If
                    Return False
                End If
LABEL_SWVAILD:
                ' Left-edge half of the bottom-left check.
                If m_ptStart.X < m_ptEnd.X Then
                    If m_ptStart.X + eX < m_ptEnd.X + sX - resizeMininum Then
                        Return True
                    End If
                Else
                    If m_ptStart.X = m_ptEnd.X And (Not m_GroupParent Is Nothing) Then
                        Return True
                    ElseIf m_ptEnd.X + eX < m_ptStart.X + sX - resizeMininum Then
                        Return True
                    End If
                End If

            ' Bottom-right corner: the bottom test, then the right test at LABEL_SEVAILD.
            Case 56
                If m_ptStart.Y < m_ptEnd.Y Then
                    If m_ptEnd.Y + eY > m_ptStart.Y + sY + resizeMininum Then
                        GoTo LABEL_SEVAILD
                    End If
                    Return False
                Else
                    If m_ptStart.Y = m_ptEnd.Y And (Not m_GroupParent Is Nothing) Then
                        Return True
                    ElseIf m_ptStart.Y + eY > m_ptEnd.Y + sY + resizeMininum Then
                        GoTo LABEL_SEVAILD
                    End If
                    Return False
                End If
LABEL_SEVAILD:
                ' Right-edge half of the bottom-right check.
                If m_ptStart.X < m_ptEnd.X Then
                    If m_ptEnd.X + eX > m_ptStart.X + sX + resizeMininum Then
                        Return True
                    End If
                Else
                    If m_ptStart.X = m_ptEnd.X And (Not m_GroupParent Is Nothing) Then
                        Return True
                    ElseIf m_ptStart.X + eX > m_ptEnd.X + sX + resizeMininum Then
                        Return True
                    End If
                End If

            ' Top-left corner: the top test, then the left test at LABEL_NWVAILD.
            Case 58
                If m_ptStart.Y < m_ptEnd.Y Then
                    If m_ptStart.Y + eY < m_ptEnd.Y + sY - resizeMininum Then
                        GoTo LABEL_NWVAILD
                    End If
                    Return False
                Else
                    If m_ptStart.Y = m_ptEnd.Y And (Not m_GroupParent Is Nothing) Then
                        Return True
                    ElseIf m_ptEnd.Y + eY < m_ptStart.Y + sY - resizeMininum Then
                        GoTo LABEL_NWVAILD
                    End If
                    Return False
                End If
LABEL_NWVAILD:
                ' Left-edge half of the top-left check.
                If m_ptStart.X < m_ptEnd.X Then
                    If m_ptStart.X + eX < m_ptEnd.X + sX - resizeMininum Then
                        Return True
                    End If
                Else
                    If m_ptStart.X = m_ptEnd.X And (Not m_GroupParent Is Nothing) Then
                        Return True
                    ElseIf m_ptEnd.X + eX < m_ptStart.X + sX - resizeMininum Then
                        Return True
                    End If
                End If

            ' Any other mode, including rotation 59, is rejected here.
            Case Else
                Return False
        End Select
        ' Reached when any edge test fails, so the figure may not be resized this way.
        Return False
    End Function
    ''' <summary>
    ''' MoveRectWithImage: for images, the four edge handles scale the picture symmetrically about
    ''' its centre and keep m_Rect's aspect ratio. Example: 200x100 image, top edge down 10: start
    ''' moves by (+20, +10) and end by (-20, -10), giving 160x80. These checks assume start is the
    ''' top-left point.
    ''' </summary>
    Public Sub MoveRectWithImage(ByVal moveMode As Integer, ByVal eX As Double, ByVal eY As Double, ByVal sX As Double, ByVal sY As Double, ByVal resizeMininum As Integer)
        ' Mode 60 translates. The four edge handles move both points symmetrically by the same
        ' delta and derive the other axis from m_Rect's ratio, so m_Rect must be current and
        ' non-empty on both axes.
        Select Case moveMode
            Case 60
                m_ptStart.X = m_ptStart.X + eX
                m_ptStart.Y = m_ptStart.Y + eY
                m_ptEnd.X = m_ptEnd.X + eX
                m_ptEnd.Y = m_ptEnd.Y + eY
            Case 51
                ' Both edges move inward by eY, so the test compares the new bottom with the new
                ' top. Example: top 0, bottom 100, eY 50, min 0: 50 > 50 fails and nothing moves.
                If m_ptEnd.Y - eY > m_ptStart.Y + eY + resizeMininum Then
                    m_ptStart.X = m_ptStart.X + eY * (m_Rect.Width / m_Rect.Height)
                    m_ptStart.Y = m_ptStart.Y + eY
                    m_ptEnd.X = m_ptEnd.X - eY * (m_Rect.Width / m_Rect.Height)
                    m_ptEnd.Y = m_ptEnd.Y - eY
                Else
                    ConsoleWriteLine("MoveRect Image over mininum size - EDT_LN_N resizeMininum={0}", resizeMininum)
                End If
            Case 54
                ' Left edge: the same test on X, with the vertical change equal to eX times height
                ' over width.
                If m_ptEnd.X - eX > m_ptStart.X + eX + resizeMininum Then
                    m_ptStart.X = m_ptStart.X + eX
                    m_ptStart.Y = m_ptStart.Y + eX * (m_Rect.Height / m_Rect.Width)
                    m_ptEnd.X = m_ptEnd.X - eX
                    m_ptEnd.Y = m_ptEnd.Y - eX * (m_Rect.Height / m_Rect.Width)
                Else
                    ConsoleWriteLine("MoveRect Image over mininum size - EDT_LN_W resizeMininum={0}", resizeMininum)
                End If
            Case 52
                ' Bottom edge: a positive eY grows the image, and the top moves out by the same
                ' amount.
                If m_ptEnd.Y + eY > m_ptStart.Y - eY + resizeMininum Then
                    m_ptStart.X = m_ptStart.X - eY * (m_Rect.Width / m_Rect.Height)
                    m_ptStart.Y = m_ptStart.Y - eY
                    m_ptEnd.X = m_ptEnd.X + eY * (m_Rect.Width / m_Rect.Height)
                    m_ptEnd.Y = m_ptEnd.Y + eY
                Else
                    ConsoleWriteLine("MoveRect Image over mininum size - EDT_LN_S resizeMininum={0}", resizeMininum)
                End If
            Case 53
                ' Right edge: a positive eX grows the image, the left moves out by the same
                ' amount, and Y follows the ratio.
                If m_ptEnd.X + eX > m_ptStart.X - eX + resizeMininum Then
                    m_ptStart.X = m_ptStart.X - eX
                    m_ptStart.Y = m_ptStart.Y - eX * (m_Rect.Height / m_Rect.Width)
                    m_ptEnd.X = m_ptEnd.X + eX
                    m_ptEnd.Y = m_ptEnd.Y + eX * (m_Rect.Height / m_Rect.Width)
                Else
                    ConsoleWriteLine("MoveRect Image(EDT_LN_N) : Start - [{0}], End - [{1}]", m_ptStart, m_ptEnd)
                    ConsoleWriteLine("MoveRect Image over mininum size - EDT_LN_E resizeMininum={0}", resizeMininum)
                End If
            ' Corner handles on images behave as in MoveRect, with no aspect lock.
            Case 55
                If m_ptStart.Y < m_ptEnd.Y Then
                    If m_ptStart.Y + eY < m_ptEnd.Y + sY - resizeMininum Then
                        m_ptStart.Y = m_ptStart.Y + eY
                        m_ptEnd.Y = m_ptEnd.Y + sY
                    End If
                Else
                    If m_ptStart.Y = m_ptEnd.Y And (Not m_GroupParent Is Nothing) Then
                        m_ptEnd.Y = m_ptEnd.Y + eY
                        m_ptStart.Y = m_ptStart.Y + sY
                    ElseIf m_ptEnd.Y + eY < m_ptStart.Y + sY - resizeMininum Then
                        m_ptEnd.Y = m_ptEnd.Y + eY
                        m_ptStart.Y = m_ptStart.Y + sY
                    End If
                End If
                If m_ptStart.X < m_ptEnd.X Then
                    If m_ptEnd.X + eX > m_ptStart.X + sX + resizeMininum Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    End If
                Else
                    If m_ptStart.X = m_ptEnd.X And (Not m_GroupParent Is Nothing) Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    ElseIf m_ptStart.X + eX > m_ptEnd.X + sX + resizeMininum Then
                        m_ptStart.X = m_ptStart.X + eX
                        m_ptEnd.X = m_ptEnd.X + sX
                    End If
                End If

            Case 57
                If m_ptStart.Y < m_ptEnd.Y Then
                    If m_ptEnd.Y + eY > m_ptStart.Y + sY + resizeMininum Then
                        m_ptEnd.Y = m_ptEnd.Y + eY
                        m_ptStart.Y = m_ptStart.Y + sY
                    End If
                Else
                    If m_ptStart.Y = m_ptEnd.Y And (Not m_GroupParent Is Nothing) Then
                        m_ptEnd.Y = m_ptEnd.Y + eY
                        m_ptStart.Y = m_ptStart.Y + sY
                    ElseIf m_ptStart.Y + eY > m_ptEnd.Y + sY + resizeMininum Then
                        m_ptStart.Y = m_ptStart.Y + eY
                        m_ptEnd.Y = m_ptEnd.Y + sY
                    End If
                End If
                If m_ptStart.X < m_ptEnd.X Then
                    If m_ptStart.X + eX < m_ptEnd.X + sX - resizeMininum Then
                        m_ptStart.X = m_ptStart.X + eX
                        m_ptEnd.X = m_ptEnd.X + sX
                    End If
                Else
                    If m_ptStart.X = m_ptEnd.X And (Not m_GroupParent Is Nothing) Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    ElseIf m_ptEnd.X + eX < m_ptStart.X + sX - resizeMininum Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    End If
                End If

            Case 56
                If m_ptStart.Y < m_ptEnd.Y Then
                    If m_ptEnd.Y + eY > m_ptStart.Y + sY + resizeMininum Then
                        m_ptEnd.Y = m_ptEnd.Y + eY
                        m_ptStart.Y = m_ptStart.Y + sY
                    End If
                Else
                    If m_ptStart.Y = m_ptEnd.Y And (Not m_GroupParent Is Nothing) Then
                        m_ptEnd.Y = m_ptEnd.Y + eY
                        m_ptStart.Y = m_ptStart.Y + sY
                    ElseIf m_ptStart.Y + eY > m_ptEnd.Y + sY + resizeMininum Then
                        m_ptStart.Y = m_ptStart.Y + eY
                        m_ptEnd.Y = m_ptEnd.Y + sY
                    End If
                End If
                If m_ptStart.X < m_ptEnd.X Then
                    If m_ptEnd.X + eX > m_ptStart.X + sX + resizeMininum Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    End If
                Else
                    If m_ptStart.X = m_ptEnd.X And (Not m_GroupParent Is Nothing) Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    ElseIf m_ptStart.X + eX > m_ptEnd.X + sX + resizeMininum Then
                        m_ptStart.X = m_ptStart.X + eX
                        m_ptEnd.X = m_ptEnd.X + sX
                    End If
                End If

            Case 58
                If m_ptStart.Y < m_ptEnd.Y Then
                    If m_ptStart.Y + eY < m_ptEnd.Y + sY - resizeMininum Then
                        m_ptStart.Y = m_ptStart.Y + eY
                        m_ptEnd.Y = m_ptEnd.Y + sY
                    End If
                Else
                    If m_ptStart.Y = m_ptEnd.Y And (Not m_GroupParent Is Nothing) Then
                        m_ptEnd.Y = m_ptEnd.Y + eY
                        m_ptStart.Y = m_ptStart.Y + sY
                    ElseIf m_ptEnd.Y + eY < m_ptStart.Y + sY - resizeMininum Then
                        m_ptEnd.Y = m_ptEnd.Y + eY
                        m_ptStart.Y = m_ptStart.Y + sY
                    End If
                End If
                If m_ptStart.X < m_ptEnd.X Then
                    If m_ptStart.X + eX < m_ptEnd.X + sX - resizeMininum Then
                        m_ptStart.X = m_ptStart.X + eX
                        m_ptEnd.X = m_ptEnd.X + sX
                    End If
                Else
                    If m_ptStart.X = m_ptEnd.X And (Not m_GroupParent Is Nothing) Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    ElseIf m_ptEnd.X + eX < m_ptStart.X + sX - resizeMininum Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    End If
                End If


        End Select
    End Sub
    ''' <summary>
    ''' MoveRect: mode 60 translates both points. Modes 51 to 58 move one point by (eX, eY) and the
    ''' other by (sX, sY), choosing the point by which one is currently nearer the dragged edge.
    ''' tmpSPt and tmpEPt hold the points from before the move, so text can be re-fitted afterwards.
    ''' </summary>
    Public Sub MoveRect(ByVal moveMode As Integer, ByVal eX As Double, ByVal eY As Double, ByVal sX As Double, ByVal sY As Double, ByVal resizeMininum As Integer)
        Dim tmpSPt, tmpEPt As PointF
        tmpSPt = Me.m_ptStart
        tmpEPt = Me.m_ptEnd
        Select Case moveMode
            ' Mode 60 translates both points for every kind of figure; no size check applies.
            Case 60
                m_ptStart.X = m_ptStart.X + eX
                m_ptEnd.X = m_ptEnd.X + eX
                m_ptStart.Y = m_ptStart.Y + eY
                m_ptEnd.Y = m_ptEnd.Y + eY
                If m_nMode = 12 Then
                    Exit Select
                End If
            Case 51
                ' While a text figure has focus, top and bottom drags are ignored; corner drags
                ' then change only X.
                If m_bFocus = True And m_nMode = 9 Then Exit Sub
                ' Top edge, with the same ordering branch and minimum test as IsAbleMoveRect. A
                ' failed test leaves the points unchanged and reports nothing.
                If m_ptStart.Y < m_ptEnd.Y Then
                    If m_ptStart.Y + eY < m_ptEnd.Y + sY - resizeMininum Then
                        m_ptStart.Y = m_ptStart.Y + eY
                        m_ptEnd.Y = m_ptEnd.Y + sY
                    End If
                Else
                    If m_ptStart.Y = m_ptEnd.Y And (Not m_GroupParent Is Nothing) Then
                        m_ptEnd.Y = m_ptEnd.Y + eY
                        m_ptStart.Y = m_ptStart.Y + sY
                    ElseIf m_ptEnd.Y + eY < m_ptStart.Y + sY - resizeMininum Then
                        m_ptEnd.Y = m_ptEnd.Y + eY
                        m_ptStart.Y = m_ptStart.Y + sY
                    End If
                End If
                ' For unfocused text the edge change is turned into a centred resize that keeps
                ' the aspect ratio, rounded to whole units. Example: 200x100 text, top edge down
                ' 10: tmpY 10, tmpX 20, so the box loses 20 on each side and 10 at top and bottom,
                ' staying 2:1.
                If m_bFocus = False And m_nMode = 9 Then
                    Dim tmpY, tmpX As Integer
                    tmpY = CInt(m_ptStart.Y - tmpSPt.Y)
                    tmpX = CInt(tmpY * (m_Rect.Width / m_Rect.Height))
                    m_ptEnd.Y = m_ptEnd.Y - tmpY
                    m_ptStart.Y = tmpSPt.Y + tmpY
                    m_ptEnd.X = m_ptEnd.X - tmpX
                    m_ptStart.X = tmpSPt.X + tmpX
                ElseIf m_nMode = 9 Then
                    m_bResize = False
                End If
            Case 53
                ' Right edge. For unfocused text the change is mirrored on the left and the height
                ' follows. Example: 200x100 text with the right edge moved +10 gives tmpX 10 and
                ' tmpY 5, so the box becomes 220x110 about the same centre.
                If m_ptStart.X < m_ptEnd.X Then
                    If m_ptEnd.X + eX > m_ptStart.X + sX + resizeMininum Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    End If
                Else
                    If m_ptStart.X = m_ptEnd.X And (Not m_GroupParent Is Nothing) Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    ElseIf m_ptStart.X + eX > m_ptEnd.X + sX + resizeMininum Then
                        m_ptStart.X = m_ptStart.X + eX
                        m_ptEnd.X = m_ptEnd.X + sX
                    End If
                End If
                If m_bFocus = False And m_nMode = 9 Then
                    Dim tmpX, tmpY As Integer
                    tmpX = CInt(m_ptEnd.X - tmpEPt.X)
                    tmpY = CInt(tmpX * (m_Rect.Height / m_Rect.Width))
                    m_ptEnd.Y = tmpEPt.Y + tmpY
                    m_ptStart.Y = m_ptStart.Y - tmpY
                    m_ptEnd.X = tmpEPt.X + tmpX
                    m_ptStart.X = m_ptStart.X - tmpX
                ElseIf m_nMode = 9 Then
                    m_bResize = False
                End If
            Case 52
                ' Bottom edge; focused text ignores it, as with the top edge.
                If m_bFocus = True And m_nMode = 9 Then Exit Sub
                If m_ptStart.Y < m_ptEnd.Y Then
                    If m_ptEnd.Y + eY > m_ptStart.Y + sY + resizeMininum Then
                        m_ptEnd.Y = m_ptEnd.Y + eY
                        m_ptStart.Y = m_ptStart.Y + sY
                    End If
                Else
                    If m_ptStart.Y = m_ptEnd.Y And (Not m_GroupParent Is Nothing) Then
                        m_ptEnd.Y = m_ptEnd.Y + eY
                        m_ptStart.Y = m_ptStart.Y + sY
                    ElseIf m_ptStart.Y + eY > m_ptEnd.Y + sY + resizeMininum Then
                        m_ptStart.Y = m_ptStart.Y + eY
                        m_ptEnd.Y = m_ptEnd.Y + sY
                    End If
                End If
                ' Unfocused text mirrors the bottom change on the top and widens both sides by the
                ' ratio. Example: 200x100 text with the bottom moved +10 gives tmpY 10 and tmpX
                ' 20, so the box becomes 240x120.
                If m_bFocus = False And m_nMode = 9 Then
                    Dim tmpY, tmpX As Integer
                    tmpY = CInt(m_ptEnd.Y - tmpEPt.Y)
                    tmpX = CInt(tmpY * (m_Rect.Width / m_Rect.Height))
                    m_ptEnd.Y = tmpEPt.Y + tmpY
                    m_ptStart.Y = m_ptStart.Y - tmpY
                    m_ptEnd.X = tmpEPt.X + tmpX
                    m_ptStart.X = m_ptStart.X - tmpX
                ElseIf m_nMode = 9 Then
                    m_bResize = False
                End If

            ' Left edge clears m_bResize for text before moving, whether or not the text has
            ' focus.
            Case 54
                If m_nMode = 9 Then
                    m_bResize = False
                End If
                If m_ptStart.X < m_ptEnd.X Then
                    If m_ptStart.X + eX < m_ptEnd.X + sX - resizeMininum Then
                        m_ptStart.X = m_ptStart.X + eX
                        m_ptEnd.X = m_ptEnd.X + sX
                    End If
                Else
                    If m_ptStart.X = m_ptEnd.X And (Not m_GroupParent Is Nothing) Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    ElseIf m_ptEnd.X + eX < m_ptStart.X + sX - resizeMininum Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    End If
                End If
                ' Unfocused text mirrors the left change on the right, and the height follows.
                ' Example: 200x100 text with the left edge moved in 10 gives tmpX 10 and tmpY 5,
                ' so the box becomes 180x90.
                If m_bFocus = False And m_nMode = 9 Then
                    Dim tmpX, tmpY As Integer
                    tmpX = CInt(m_ptStart.X - tmpSPt.X)
                    tmpY = CInt(tmpX * (m_Rect.Height / m_Rect.Width))
                    m_ptEnd.Y = m_ptEnd.Y - tmpY
                    m_ptStart.Y = tmpSPt.Y + tmpY
                    m_ptEnd.X = m_ptEnd.X - tmpX
                    m_ptStart.X = tmpSPt.X + tmpX
                ElseIf m_nMode = 9 Then
                    m_bResize = False
                End If

            Case 55
                ' For text, handles 54 and 55 clear m_bResize before any other check, focused or
                ' not.
                If m_nMode = 9 Then m_bResize = False
                ' Focused text skips the vertical half of this corner and changes only X.
                If Not (m_bFocus = True And m_nMode = 9) Then
                    If m_ptStart.Y < m_ptEnd.Y Then
                        If m_ptStart.Y + eY < m_ptEnd.Y + sY - resizeMininum Then
                            m_ptStart.Y = m_ptStart.Y + eY
                            m_ptEnd.Y = m_ptEnd.Y + sY
                        End If
                    Else
                        If m_ptStart.Y = m_ptEnd.Y And (Not m_GroupParent Is Nothing) Then
                            m_ptEnd.Y = m_ptEnd.Y + eY
                            m_ptStart.Y = m_ptStart.Y + sY
                        ElseIf m_ptEnd.Y + eY < m_ptStart.Y + sY - resizeMininum Then
                            m_ptEnd.Y = m_ptEnd.Y + eY
                            m_ptStart.Y = m_ptStart.Y + sY
                        End If
                    End If
                End If
                ' The horizontal half runs for text whether or not it has focus.
                If m_ptStart.X < m_ptEnd.X Then
                    If m_ptEnd.X + eX > m_ptStart.X + sX + resizeMininum Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    End If
                Else
                    If m_ptStart.X = m_ptEnd.X And (Not m_GroupParent Is Nothing) Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    ElseIf m_ptStart.X + eX > m_ptEnd.X + sX + resizeMininum Then
                        m_ptStart.X = m_ptStart.X + eX
                        m_ptEnd.X = m_ptEnd.X + sX
                    End If
                End If
                ' For unfocused text, the edges moved above are replaced by a centred,
                ' aspect-locked change measured against the saved points.
                If m_bFocus = False And m_nMode = 9 Then
                    Dim tmpY, tmpX As Integer
                    ' Corner drags on text let the axis that changed more drive the resize; the
                    ' other axis is derived from m_Rect's aspect ratio.
                    If Math.Abs(m_ptEnd.X - tmpEPt.X) > Math.Abs(m_ptStart.Y - tmpSPt.Y) Then
                        tmpX = CInt(m_ptEnd.X - tmpEPt.X)
                        tmpY = CInt(tmpX * (m_Rect.Height / m_Rect.Width))
                        m_ptEnd.Y = tmpEPt.Y + tmpY
                        m_ptStart.Y = tmpSPt.Y - tmpY
                        m_ptEnd.X = tmpEPt.X + tmpX
                        m_ptStart.X = tmpSPt.X - tmpX
                    Else
                        tmpY = CInt(m_ptStart.Y - tmpSPt.Y)
                        tmpX = CInt(tmpY * (m_Rect.Width / m_Rect.Height))
                        m_ptEnd.Y = tmpEPt.Y - tmpY
                        m_ptStart.Y = tmpSPt.Y + tmpY
                        m_ptEnd.X = tmpEPt.X - tmpX
                        m_ptStart.X = tmpSPt.X + tmpX
                    End If
                ElseIf m_nMode = 9 Then
                    m_bResize = False
                End If

            Case 57
                ' Bottom-left corner. As at 55, focused text changes only X.
                If Not (m_bFocus = True And m_nMode = 9) Then
                    If m_ptStart.Y < m_ptEnd.Y Then
                        If m_ptEnd.Y + eY > m_ptStart.Y + sY + resizeMininum Then
                            m_ptEnd.Y = m_ptEnd.Y + eY
                            m_ptStart.Y = m_ptStart.Y + sY
                        End If
                    Else
                        If m_ptStart.Y = m_ptEnd.Y And (Not m_GroupParent Is Nothing) Then
                            m_ptEnd.Y = m_ptEnd.Y + eY
                            m_ptStart.Y = m_ptStart.Y + sY
                        ElseIf m_ptStart.Y + eY > m_ptEnd.Y + sY + resizeMininum Then
                            m_ptStart.Y = m_ptStart.Y + eY
                            m_ptEnd.Y = m_ptEnd.Y + sY
                        End If
                    End If
                End If
                If m_ptStart.X < m_ptEnd.X Then
                    If m_ptStart.X + eX < m_ptEnd.X + sX - resizeMininum Then
                        m_ptStart.X = m_ptStart.X + eX
                        m_ptEnd.X = m_ptEnd.X + sX
                    End If
                Else
                    If m_ptStart.X = m_ptEnd.X And (Not m_GroupParent Is Nothing) Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    ElseIf m_ptEnd.X + eX < m_ptStart.X + sX - resizeMininum Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    End If
                End If
                If m_bFocus = False And m_nMode = 9 Then
                    Dim tmpX, tmpY As Integer
                    ' For the 57 corner the horizontal change is measured on the start point and
                    ' the vertical change on the end point.
                    If Math.Abs(tmpSPt.X - m_ptStart.X) > Math.Abs(m_ptEnd.Y - tmpEPt.Y) Then
                        tmpX = CInt(m_ptStart.X - tmpSPt.X)
                        tmpY = CInt(tmpX * (m_Rect.Height / m_Rect.Width))
                        m_ptEnd.Y = tmpEPt.Y - tmpY
                        m_ptStart.Y = tmpSPt.Y + tmpY
                        m_ptEnd.X = tmpEPt.X - tmpX
                        m_ptStart.X = tmpSPt.X + tmpX
                    Else
                        tmpY = CInt(m_ptEnd.Y - tmpEPt.Y)
                        tmpX = CInt(tmpY * (m_Rect.Width / m_Rect.Height))
                        m_ptEnd.Y = tmpEPt.Y + tmpY
                        m_ptStart.Y = tmpSPt.Y - tmpY
                        m_ptEnd.X = tmpEPt.X + tmpX
                        m_ptStart.X = tmpSPt.X - tmpX
                    End If
                ElseIf m_nMode = 9 Then
                    m_bResize = False
                End If

            ' The bottom-right corner moves both axes with the ordinary edge tests; text gets no
            ' focus check and no aspect re-fit on this handle.
            Case 56
                If m_ptStart.Y < m_ptEnd.Y Then
                    If m_ptEnd.Y + eY > m_ptStart.Y + sY + resizeMininum Then
                        m_ptEnd.Y = m_ptEnd.Y + eY
                        m_ptStart.Y = m_ptStart.Y + sY
                    End If
                Else
                    If m_ptStart.Y = m_ptEnd.Y And (Not m_GroupParent Is Nothing) Then
                        m_ptEnd.Y = m_ptEnd.Y + eY
                        m_ptStart.Y = m_ptStart.Y + sY
                    ElseIf m_ptStart.Y + eY > m_ptEnd.Y + sY + resizeMininum Then
                        m_ptStart.Y = m_ptStart.Y + eY
                        m_ptEnd.Y = m_ptEnd.Y + sY
                    End If
                End If
                If m_ptStart.X < m_ptEnd.X Then
                    If m_ptEnd.X + eX > m_ptStart.X + sX + resizeMininum Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    End If
                Else
                    If m_ptStart.X = m_ptEnd.X And (Not m_GroupParent Is Nothing) Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    ElseIf m_ptStart.X + eX > m_ptEnd.X + sX + resizeMininum Then
                        m_ptStart.X = m_ptStart.X + eX
                        m_ptEnd.X = m_ptEnd.X + sX
                    End If
                End If

            ' Top-left corner. Focused text changes only X, and no aspect re-fit follows for text.
            Case 58
                If Not (m_bFocus = True And m_nMode = 9) Then
                    If m_ptStart.Y < m_ptEnd.Y Then
                        If m_ptStart.Y + eY < m_ptEnd.Y + sY - resizeMininum Then
                            m_ptStart.Y = m_ptStart.Y + eY
                            m_ptEnd.Y = m_ptEnd.Y + sY
                        End If
                    Else
                        If m_ptStart.Y = m_ptEnd.Y And (Not m_GroupParent Is Nothing) Then
                            m_ptEnd.Y = m_ptEnd.Y + eY
                            m_ptStart.Y = m_ptStart.Y + sY
                        ElseIf m_ptEnd.Y + eY < m_ptStart.Y + sY - resizeMininum Then
                            m_ptEnd.Y = m_ptEnd.Y + eY
                            m_ptStart.Y = m_ptStart.Y + sY
                        End If
                    End If
                End If
                If m_ptStart.X < m_ptEnd.X Then
                    If m_ptStart.X + eX < m_ptEnd.X + sX - resizeMininum Then
                        m_ptStart.X = m_ptStart.X + eX
                        m_ptEnd.X = m_ptEnd.X + sX
                    End If
                Else
                    If m_ptStart.X = m_ptEnd.X And (Not m_GroupParent Is Nothing) Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    ElseIf m_ptEnd.X + eX < m_ptStart.X + sX - resizeMininum Then
                        m_ptEnd.X = m_ptEnd.X + eX
                        m_ptStart.X = m_ptStart.X + sX
                    End If
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Centre of m_Rect in stored, unrotated units. Rotation and drawing use it as the pivot, so
    ''' m_Rect must be current.
    ''' </summary>
    Public Function GetCenterPoint() As PointF
        Return CUtil.GetCenterPoint(m_Rect)
    End Function
    ''' <summary>
    ''' size is the upper bound, so ReDimPoints(3) gives four slots; the count resets so AddPoint
    ''' refills from index 0.
    ''' </summary>
    Public Sub ReDimPoints(ByVal size As Integer)
        ReDim m_Points(size)
        m_nPointCnt = 0
    End Sub
    ''' <summary>
    ''' Size comes from a measuring text box plus TEXTRANGE on each axis. If the font cannot be
    ''' created the box keeps its default font. The end point follows the new rectangle.
    ''' </summary>
    Public Sub MakeFigureByText()
        Dim rtbText As TransparentRichTextBox
        Dim txtSize As Size
        ' A throwaway text box is used only to measure the text; it is disposed at the end.
        rtbText = New TransparentRichTextBox
        rtbText.Text = m_text
        Try
            rtbText.Font = New Font(m_FontName, CType(m_FontSize, Single))
        Catch ex As Exception

        End Try
        rtbText.ForeColor = m_Color

        txtSize = New Size(rtbText.TextWidth, rtbText.TextHeight)
        txtSize.Width = CType(txtSize.Width + TEXTRANGE, Integer)
        txtSize.Height = CType(txtSize.Height + TEXTRANGE, Integer)
        ' The rectangle is anchored at m_ptStart, so the text box grows right and down from there.
        m_Rect.X = m_ptStart.X
        m_Rect.Y = m_ptStart.Y
        m_Rect.Width = txtSize.Width
        m_Rect.Height = txtSize.Height
        m_ptEnd.X = m_Rect.Right
        m_ptEnd.Y = m_Rect.Bottom
        rtbText.Dispose()
    End Sub
    ''' <summary>
    ''' Measures sText wrapped at nWidth on grgr. The result is in grgr's page units, so it depends
    ''' on that surface's unit and resolution.
    ''' </summary>
    Public Function GetMeasureString(ByVal sText As String, ByVal _font As Font, ByVal nWidth As Integer, ByVal grgr As Graphics) As SizeF
        Dim szResult As SizeF
        szResult = grgr.MeasureString(sText, _font, nWidth)
        Return szResult
    End Function
    ''' <summary>
    ''' The font size is fitted to m_Rect's height, then the width follows the new text. Example: 14
    ''' pt measuring 20 high in a 40-high rectangle gives 28 pt. The 9999 layout width keeps lines
    ''' from wrapping below that width.
    ''' </summary>
    Public Sub MakeFigureFontByText(ByVal grgr As Graphics)
        Dim oldSizeF, newSizeF As SizeF
        Dim newFontSize As Single = 8
        Dim oldFont As Font
        ' The style comes from FontStyleByFontName, so the measured size matches the style that is
        ' rendered.
        oldFont = New Font(m_FontName, CType(m_FontSize, Single), Module1.FontStyleByFontName(m_FontName), GraphicsUnit.Point)
        oldSizeF = GetMeasureString(m_text, oldFont, 9999, grgr)
        ' Each font is disposed right after measuring; only the size is kept.
        oldFont.Dispose()
        newFontSize = CType(CType(m_FontSize, Single) * m_Rect.Height / oldSizeF.Height, Single)
        oldFont = New Font(m_FontName, CType(newFontSize, Single), Module1.FontStyleByFontName(m_FontName), GraphicsUnit.Point)
        newSizeF = GetMeasureString(m_text, oldFont, 9999, grgr)
        oldFont.Dispose()
        m_FontSize = newFontSize
        m_Rect.X = m_ptStart.X
        m_Rect.Y = m_ptStart.Y
        ' Both width and height come from the new measurement, so the height can differ slightly
        ' from m_Rect's before the call.
        m_Rect.Width = newSizeF.Width
        m_Rect.Height = newSizeF.Height
        m_ptEnd.X = m_Rect.Right
        m_ptEnd.Y = m_Rect.Bottom
        ConsoleWriteLine("MakeFigureFontByText m_FontSize={0} m_FontName={1}", _
                     m_FontSize, m_FontName)
    End Sub
    ''' <summary>
    ''' MakeFigure rebuilds m_Rect and m_Points from m_ptStart and m_ptEnd for the current mode. It
    ''' must run after any change to those points, or hit tests and drawing use stale shapes.
    ''' </summary>
    Public Sub MakeFigure()
        Dim i As Integer
        Dim pt1, pt2, pt3 As Point
        Dim ptTmp1, ptTmp2 As PointF
        Dim rectTmp As RectangleF

        Select Case m_nMode

            Case 6
                Select Case m_nSubMode
                    ' Submode 30 forces a square and 31 keeps the dragged rectangle; both store
                    ' the four corners.
                    Case 30
                        SetRegualrRectFromPt()
                        SetPolygonFromRect()
                    Case 31
                        SetRectFromPt()
                        SetPolygonFromRect()
                    Case 32
                        ' ReDimPoints(3) makes four slots: the diamond's corners at the midpoints
                        ' of the four edges, rounded to whole units.
                        ReDimPoints(3)
                        pt1.X = CType((m_ptStart.X + m_ptEnd.X) / 2, Integer)
                        pt1.Y = CType(m_ptStart.Y, Integer)
                        AddPoint(pt1)
                        pt1.X = CType(m_ptEnd.X, Integer)
                        pt1.Y = CType((m_ptEnd.Y + m_ptStart.Y) / 2, Integer)
                        AddPoint(pt1)
                        pt1.X = CType((m_ptStart.X + m_ptEnd.X) / 2, Integer)
                        pt1.Y = CType(m_ptEnd.Y, Integer)
                        AddPoint(pt1)
                        pt1.X = CType(m_ptStart.X, Integer)
                        pt1.Y = CType((m_ptStart.Y + m_ptEnd.Y) / 2, Integer)
                        AddPoint(pt1)
                        SetRectFromPt()
                End Select
            Case 7
                ' Three slots for the triangle; every vertex is rounded to whole units.
                ReDimPoints(2)
                ' Submode 26 is built on a square, and the others on the dragged rectangle.
                Select Case m_nSubMode
                    Case 26
                        SetRegualrRectFromPt()
                    Case Else
                        SetRectFromPt()
                End Select

                ' pt1 and pt2 are the rectangle's top-left and bottom-right corners, rounded to
                ' whole units.
                pt1.X = CType(m_Rect.X, Integer)
                pt1.Y = CType(m_Rect.Y, Integer)
                pt2.X = CType(m_Rect.X + m_Rect.Width, Integer)
                pt2.Y = CType(m_Rect.Y + m_Rect.Height, Integer)
                Select Case m_nSubMode
                    Case 26
                        pt3.X = pt1.X
                        pt3.Y = pt2.Y
                        AddPoint(pt3)
                        pt3.X = CType((pt1.X + m_Rect.Width / 2), Integer)
                        ' The apex sits sqrt(3)/2 of the square's side above the base, so the
                        ' triangle is equilateral and leaves a gap at the top of m_Rect. Example:
                        ' side 100 puts the apex 87 above the bottom. GetNetRect uses the points
                        ' for this reason.
                        pt3.Y = CType(pt2.Y - ((Math.Sqrt(3) / 2) * m_Rect.Height), Integer)
                        AddPoint(pt3)
                        pt3.X = pt2.X
                        pt3.Y = pt2.Y
                        AddPoint(pt3)
                    ' Right angle at bottom-left: vertices bottom-left, bottom-right, top-left.
                    Case 28
                        pt3.X = pt1.X
                        pt3.Y = pt2.Y
                        AddPoint(pt3)
                        AddPoint(pt2)
                        pt3.X = pt1.X
                        pt3.Y = pt1.Y
                        AddPoint(pt3)
                    ' Right angle at bottom-right: vertices bottom-left, bottom-right, top-right.
                    Case 27
                        pt3.X = pt1.X
                        pt3.Y = pt2.Y
                        AddPoint(pt3)
                        AddPoint(pt2)
                        pt3.X = pt2.X
                        pt3.Y = pt1.Y
                        AddPoint(pt3)
                    ' Isosceles triangle with its apex at the top middle.
                    Case 29
                        pt3.X = pt1.X
                        pt3.Y = pt2.Y
                        AddPoint(pt3)
                        ' The apex X is the rounded midpoint of the top edge.
                        pt3.X = CType(((pt1.X + pt2.X) / 2), Integer)
                        pt3.Y = pt1.Y
                        AddPoint(pt3)
                        pt3.X = pt2.X
                        pt3.Y = pt2.Y
                        AddPoint(pt3)

                End Select
            Case 4
                SetRectFromPt()
                ' A line keeps its drawing direction in m_Points, while m_Rect is normalised.
                ReDimPoints(1)
                AddPoint(m_ptStart)
                AddPoint(m_ptEnd)
            ' Submode 37 forces a square, and 38 to 40 keep the dragged rectangle. Any other
            ' submode keeps the previous m_Rect before its corners are written.
            Case 5
                Select Case m_nSubMode
                    Case 37
                        SetRegualrRectFromPt()
                    Case 38
                        SetRectFromPt()
                    Case 39
                        SetRectFromPt()
                    Case 40
                        SetRectFromPt()
                End Select
                SetPolygonFromRect()
            ' Text modes keep a normalised rectangle and its four corners for hit testing.
            Case 9, 10, 11
                SetRectFromPt()
                SetPolygonFromRect()
            ' Eraser submode 45, drawn as a filled rectangle, also gets corners; the other eraser
            ' submodes get only the bounding rectangle.
            Case 12
                Select Case m_nSubMode
                    Case 45
                        SetRectFromPt()
                        SetPolygonFromRect()
                    Case Else
                        SetRectFromPt()
                End Select
            ' Mode 71 gets only its bounding rectangle; m_Points is left as it was.
            Case 71
                SetRectFromPt()
            Case 18, 21, 22
                SetRectFromPt()
                SetPolygonFromRect()
            Case 8
                ' m_Rect is rebuilt first, so the curve code below can compare the new box with
                ' the points' old extent.
                SetRectFromPt()

                Select Case m_nSubMode
                    Case 50
                        ' Five points visited in pentagram order: top-middle, bottom-left, right
                        ' at one third of the height, left at the same height, bottom-right. It is
                        ' drawn as a closed curve.
                        ReDim m_Points(4)
                        m_Points(0).X = (m_ptStart.X + m_ptEnd.X) / 2
                        m_Points(0).Y = m_ptStart.Y
                        m_Points(1).X = m_ptStart.X
                        m_Points(1).Y = m_ptEnd.Y
                        m_Points(2).X = m_ptEnd.X
                        m_Points(2).Y = m_ptStart.Y + (m_ptEnd.Y - m_ptStart.Y) / 3
                        m_Points(3).X = m_ptStart.X
                        m_Points(3).Y = m_Points(2).Y
                        m_Points(4).X = m_ptEnd.X
                        m_Points(4).Y = m_ptEnd.Y
                    Case 46, 47, 48, 49
                        ' Three-point curves need m_Points to hold at least three entries already.
                        CUtil.SetMXPtFromPts(m_Points, ptTmp2, ptTmp1)
                        ' rectTmp is the old extent of the curve's points, and m_Rect is the new
                        ' box from the end points. The comparisons below treat ptTmp2 as that
                        ' extent's top-left and ptTmp1 as its bottom-right.
                        rectTmp = CUtil.GetRectFromPoint(ptTmp2, ptTmp1)
                        ' If the bounding box kept its size, the curve was only moved, so its
                        ' points are shifted by the box offset.
                        If rectTmp.Width = m_Rect.Width And rectTmp.Height = m_Rect.Height Then
                            ' Only the first three points, the ones the curve uses, are shifted.
                            For i = 0 To 2
                                m_Points(i).X = m_Points(i).X + (m_Rect.X - rectTmp.X)
                                m_Points(i).Y = m_Points(i).Y + (m_Rect.Y - rectTmp.Y)
                            Next
                        Else
                            ' Otherwise the edge touched by the middle point decides the submode:
                            ' top gives 47, bottom 46, left 48, right 49.
                            If m_Points(1).Y = ptTmp2.Y Then
                                m_nSubMode = 47
                            ElseIf m_Points(1).Y = ptTmp1.Y Then
                                m_nSubMode = 46
                            ElseIf m_Points(1).X = ptTmp2.X Then
                                m_nSubMode = 48
                            ElseIf m_Points(1).X = ptTmp1.X Then
                                m_nSubMode = 49
                            End If
                            ' Each point keeps its relative position (0 to 1) from the old box
                            ' inside the new m_Rect. Example: rRate1 0.25 with new height 80 puts
                            ' point 0 at 20 below the top.
                            Select Case m_nSubMode
                                Case 46
                                    Dim rRate1, rRate2, rRate3 As Double
                                    rRate1 = (m_Points(0).Y - rectTmp.Top) / rectTmp.Height
                                    rRate2 = (m_Points(1).X - rectTmp.Left) / rectTmp.Width
                                    rRate3 = (m_Points(2).Y - rectTmp.Top) / rectTmp.Height
                                    m_Points(0).X = m_Rect.Left
                                    m_Points(0).Y = CType(m_Rect.Top + rRate1 * m_Rect.Height, Single)
                                    m_Points(1).X = CType(m_Rect.Left + rRate2 * m_Rect.Width, Single)
                                    m_Points(1).Y = m_Rect.Bottom
                                    m_Points(2).X = m_Rect.Right
                                    m_Points(2).Y = CType(m_Rect.Top + rRate3 * m_Rect.Height, Single)
                                Case 47
                                    Dim rRate1, rRate2, rRate3 As Double
                                    rRate1 = (m_Points(0).Y - rectTmp.Top) / rectTmp.Height
                                    rRate2 = (m_Points(1).X - rectTmp.Left) / rectTmp.Width
                                    rRate3 = (m_Points(2).Y - rectTmp.Top) / rectTmp.Height
                                    m_Points(0).X = m_Rect.Left
                                    m_Points(0).Y = CType(m_Rect.Top + rRate1 * m_Rect.Height, Single)
                                    m_Points(1).X = CType(m_Rect.Left + rRate2 * m_Rect.Width, Single)
                                    m_Points(1).Y = m_Rect.Top
                                    m_Points(2).X = m_Rect.Right
                                    m_Points(2).Y = CType(m_Rect.Top + rRate3 * m_Rect.Height, Single)
                                Case 48
                                    Dim rRate1, rRate2, rRate3 As Double
                                    rRate1 = (m_Points(0).X - rectTmp.Left) / rectTmp.Width
                                    rRate2 = (m_Points(1).Y - rectTmp.Top) / rectTmp.Height
                                    rRate3 = (m_Points(2).X - rectTmp.Left) / rectTmp.Width
                                    m_Points(0).X = CType(m_Rect.Left + rRate1 * m_Rect.Width, Single)
                                    m_Points(0).Y = m_Rect.Top
                                    m_Points(1).X = m_Rect.Left
                                    m_Points(1).Y = CType(m_Rect.Top + rRate2 * m_Rect.Height, Single)
                                    m_Points(2).X = CType(m_Rect.Left + rRate3 * m_Rect.Width, Single)
                                    m_Points(2).Y = m_Rect.Bottom
                                Case 49
                                    Dim rRate1, rRate2, rRate3 As Double
                                    rRate1 = (m_Points(0).X - rectTmp.Left) / rectTmp.Width
                                    rRate2 = (m_Points(1).Y - rectTmp.Top) / rectTmp.Height
                                    rRate3 = (m_Points(2).X - rectTmp.Left) / rectTmp.Width
                                    m_Points(0).X = CType(m_Rect.Left + rRate1 * m_Rect.Width, Single)
                                    m_Points(0).Y = m_Rect.Top
                                    m_Points(1).X = m_Rect.Right
                                    m_Points(1).Y = CType(m_Rect.Top + rRate2 * m_Rect.Height, Single)
                                    m_Points(2).X = CType(m_Rect.Left + rRate3 * m_Rect.Width, Single)
                                    m_Points(2).Y = m_Rect.Bottom
                            End Select
                        End If
                End Select

            Case 90, 91, 92
                ' m_ptStart and m_ptEnd are handed to the stroke before the rectangle is built
                ' from them.
                m_Stroke.SetMinMaXPt(m_ptStart, m_ptEnd)
                SetRectFromPt()
                SetPolygonFromRect()

        End Select
    End Sub
    ''' <summary>
    ''' Makes the bounding square and writes the start and end points back as top-left and
    ''' bottom-right, which drops the drag direction.
    ''' </summary>
    Private Sub SetRegualrRectFromPt()
        ' When m_bSelected is set, m_Rect's width and height still hold the previous box when they
        ' are compared below; only X and Y are replaced first.
        Dim rectWidth, rectHeight As Double
        rectWidth = GetWidth()
        rectHeight = GetHeight()

        m_Rect.X = CType(Math.Min(m_ptStart.X, m_ptEnd.X), Single)
        m_Rect.Y = CType(Math.Min(m_ptStart.Y, m_ptEnd.Y), Single)
        Dim tmp As Double
        ' When m_bSelected is set, the side that changed against the old m_Rect wins. Example: old
        ' 50x50 dragged to 80x60 gives 80x80; otherwise the smaller side wins, giving 60x60.
        If m_bSelected = True Then 'Ctrl Button Yes
            ' The width changed, so the new width sets both sides.
            If Not rectWidth = m_Rect.Width Then
                m_Rect.Width = CType(rectWidth, Single)
                m_Rect.Height = CType(rectWidth, Single)
            ElseIf Not rectHeight = m_Rect.Height Then
                ' The height changed, so the new height sets both sides.
                tmp = rectHeight
                m_Rect.Width = CType(rectHeight, Single)
                m_Rect.Height = CType(rectHeight, Single)
            ElseIf Not rectWidth = rectHeight Then
                tmp = Math.Min(rectWidth, rectHeight)
                m_Rect.Width = CType(tmp, Single)
                m_Rect.Height = CType(tmp, Single)
            End If
        Else
            tmp = Math.Min(rectWidth, rectHeight)
            m_Rect.Width = CType(tmp, Single)
            m_Rect.Height = CType(tmp, Single)
        End If
        m_ptStart.X = m_Rect.X
        m_ptStart.Y = m_Rect.Y
        m_ptEnd.X = m_Rect.X + m_Rect.Width
        m_ptEnd.Y = m_Rect.Y + m_Rect.Height
    End Sub
    ''' <summary>
    ''' Equal points still give a hit area. Example: start = end = (10,10) gives a rectangle at
    ''' (8,8), 4x4.
    ''' </summary>
    Private Sub SetRectFromPt()
        If m_ptStart = m_ptEnd Then
            m_Rect.X = m_ptStart.X - SELECT_AREA_GAP
            m_Rect.Y = m_ptStart.Y - SELECT_AREA_GAP
            m_Rect.Width = SELECT_AREA_GAP * 2
            m_Rect.Height = SELECT_AREA_GAP * 2
        Else
            ' Otherwise the rectangle is normalised, so it is valid whichever way the drag went.
            ' Example: start (100,50) and end (20,80) give X 20, Y 50, 80x30.
            m_Rect.X = CType(Math.Min(m_ptStart.X, m_ptEnd.X), Single)
            m_Rect.Y = CType(Math.Min(m_ptStart.Y, m_ptEnd.Y), Single)
            m_Rect.Width = CType(Math.Abs(m_ptStart.X - m_ptEnd.X), Single)
            m_Rect.Height = CType(Math.Abs(m_ptEnd.Y - m_ptStart.Y), Single)
        End If
    End Sub
    ''' <summary>
    ''' Four corners clockwise from top-left; CUtil.IsRegion tests against these.
    ''' </summary>
    Public Sub SetPolygonFromRect()
        ' A new four-slot array replaces any earlier points; m_nPointCnt is left as it was.
        ReDim m_Points(3)
        m_Points(0).X = m_Rect.X
        m_Points(0).Y = m_Rect.Y
        m_Points(1).X = m_Rect.X + m_Rect.Width
        m_Points(1).Y = m_Rect.Y
        m_Points(2).X = m_Rect.X + m_Rect.Width
        m_Points(2).Y = m_Rect.Y + m_Rect.Height
        m_Points(3).X = m_Rect.X
        m_Points(3).Y = m_Rect.Y + m_Rect.Height
    End Sub
    ''' <summary>
    ''' For lines, a hit needs the point within 20 units of the line's bounding box and less than 20 units from
    ''' the line through both ends. Example: line (0,0) to (100,0) with point (50,10) gives A 0, B
    ''' -100, C 0, D = 1000/100 = 10.
    ''' </summary>
    Public Function IsInsideActiveRegion(ByVal pt As PointF, ByVal ptStart As PointF, ByVal ptEnd As PointF, ByVal ptRegion() As PointF) As Boolean
        Dim Rst As Boolean = False
        Dim A, B, C, D As Double
        Dim rectTmp As RectangleF
        Select Case m_nMode
            Case 4
                ' The box test, padded by 20 units, first rejects points far past either end,
                ' because the distance below is measured to the infinite line.
                If pt.X >= Math.Min(ptStart.X, ptEnd.X) - 20 And pt.X <= Math.Max(ptEnd.X, ptStart.X) + 20 And _
                    pt.Y >= Math.Min(ptStart.Y, ptEnd.Y) - 20 And pt.Y <= Math.Max(ptEnd.Y, ptStart.Y) + 20 Then
                    A = ptEnd.Y - ptStart.Y
                    B = ptStart.X - ptEnd.X
                    C = ptStart.Y * ptEnd.X - ptStart.X * ptEnd.Y
                    D = Math.Abs(A * pt.X + B * pt.Y + C) / Math.Sqrt(A * A + B * B)
                    ' The distance must be strictly under 20 for a hit.
                    If D < 20 Then Rst = True
                End If
            Case 8
                Select Case m_nSubMode
                    ' The five-point figure is tested against the bounding box of its points, not
                    ' the point list.
                    Case 50
                        rectTmp = CUtil.GetRectFromPts(CType(ptRegion, PointF()))
                        Rst = rectTmp.Contains(pt)
                    Case Else
                        Rst = CUtil.IsRegion(pt, CType(ptRegion, PointF()))
                End Select
            Case Else
                Rst = CUtil.IsRegion(pt, CType(ptRegion, PointF()))
        End Select
        Return Rst
    End Function
    Public Function GetInvalidateRegion(ByVal gr As Graphics) As Region
        Return Me.GetTransformedRegion
    End Function
    ''' <summary>
    ''' Extent of the shape itself, without pen thickness.
    ''' </summary>
    Public Function GetNetRect() As RectangleF
        Dim rectTmp As RectangleF
        Select Case m_nMode
            Case 4
                rectTmp = m_Rect
            Case 7
                Select Case m_nSubMode
                    ' The equilateral triangle's real extent comes from its vertices, because its
                    ' apex lies below m_Rect's top.
                    Case 26
                        ' Example: side 100 at (0,0) gives vertices (0,100), (50,13) and
                        ' (100,100), so the net box is at X 0, Y 13, 100 wide and 87 high.
                        rectTmp.X = m_Points(0).X
                        rectTmp.Y = m_Points(1).Y
                        rectTmp.Width = m_Points(2).X - m_Points(0).X
                        rectTmp.Height = m_Points(0).Y - m_Points(1).Y
                    Case Else
                        rectTmp = m_Rect
                End Select
            Case Else
                rectTmp = m_Rect

        End Select

        Return rectTmp
    End Function
    ''' <summary>
    ''' GetThickRect grows the net rectangle so a stroke of m_nThick, centred on the outline, stays
    ''' inside it.
    ''' </summary>
    Public Function GetThickRect() As RectangleF
        Dim rectTmp As RectangleF = GetNetRect()

        If m_nMode = 4 Then
            Select Case m_nSubMode
                Case 33
                    Dim rectLen1, rectMaxX, rectMaxY As Double
                    rectLen1 = Math.Sqrt(rectTmp.Width * rectTmp.Width + rectTmp.Height * rectTmp.Height)
                    rectMaxY = m_nThick / 2 * CType(rectTmp.Height / rectLen1, Double)
                    rectMaxX = m_nThick / 2 * CType(rectTmp.Width / rectLen1, Double)
                    rectTmp.Inflate(CType(rectMaxY, Single), CType(rectMaxX, Single))
                Case 34
                    ' Single arrow: the box grows toward the arrowhead end by whichever is larger,
                    ' the head's projected extent or half the line width.
                    Dim rectLen1, rectMaxX, rectMaxY, rectSubX, rectSubY As Double
                    rectLen1 = Math.Sqrt(rectTmp.Width * rectTmp.Width + rectTmp.Height * rectTmp.Height)
                    rectSubX = CType(rectTmp.Width / rectLen1, Double)
                    rectSubY = CType(rectTmp.Height / rectLen1, Double)
                    ' dSin and dCos are the sine and cosine of the angle whose tangent is 1/2.
                    ' Each d term projects a length of 2*sqrt(5)*thick along the line rotated by
                    ' that angle, sizing the box for the arrowhead. Example: horizontal line,
                    ' thick 5: dY1 = dY2 = 10 and dX1 = 20.
                    Dim dSin, dCos As Double
                    dSin = 1 / Math.Sqrt(5)
                    dCos = 2 / Math.Sqrt(5)

                    rectMaxY = m_nThick / 2 * CType(rectTmp.Height / rectLen1, Double)
                    rectMaxX = m_nThick / 2 * CType(rectTmp.Width / rectLen1, Double)
                    Dim dX1, dY1, dY2 As Double
                    dY1 = 2 * Math.Sqrt(5) * m_nThick * (dSin * rectSubX - dCos * rectSubY)
                    dY2 = 2 * Math.Sqrt(5) * m_nThick * (dSin * rectSubX + dCos * rectSubY)
                    dX1 = 2 * Math.Sqrt(5) * m_nThick * (dCos * rectSubX + dSin * rectSubY)

                    ' The box grows on the side the arrowhead points to, chosen by the direction
                    ' from point 0 to point 1.
                    If m_Points(0).X < m_Points(1).X Then
                        If m_Points(0).Y > m_Points(1).Y Then
                            If dY2 > rectTmp.Height + rectMaxX Then
                                rectSubY = dY2 - m_Rect.Height
                                rectTmp.Y = CType(rectTmp.Y - rectSubY, Single)
                                rectTmp.Height = CType(rectTmp.Height + rectSubY, Single)
                            Else
                                rectTmp.Y = CType(rectTmp.Y - rectMaxX, Single)
                                rectTmp.Height = CType(rectTmp.Height + rectMaxX, Single)
                            End If

                            ' dY1 is proportional to the sine of the head angle minus the line's
                            ' angle, so it is positive only while the line is flatter than about
                            ' 26.6 degrees. Only then does the barb reach past the line's own
                            ' extent.
                            If dY1 > 0 Then
                                rectTmp.Height = CType(rectTmp.Height + dY1, Single)
                            End If
                            If dX1 > rectTmp.Width Then
                                rectTmp.Width = CType(dX1, Single)
                            Else
                                rectTmp.Width = CType(rectTmp.Width + rectMaxY, Single)
                            End If
                        Else
                            If dY2 > rectTmp.Height + rectMaxX Then
                                rectSubY = dY2 - m_Rect.Height
                                rectTmp.Height = CType(rectTmp.Height + rectSubY, Single)
                            Else
                                rectTmp.Height = CType(rectTmp.Height + rectMaxX, Single)
                            End If

                            If dY1 > 0 Then
                                rectTmp.Y = CType(rectTmp.Y - dY1, Single)
                                rectTmp.Height = CType(rectTmp.Height + dY1, Single)
                            End If
                            If dX1 > rectTmp.Width Then
                                rectTmp.Width = CType(dX1, Single)
                            Else
                                rectTmp.Width = CType(rectTmp.Width + rectMaxY, Single)
                            End If
                        End If
                    Else
                        If m_Points(1).Y > m_Points(0).Y Then
                            If dY2 > rectTmp.Height + rectMaxX Then
                                rectSubY = dY2 - rectTmp.Height
                                rectTmp.Y = CType(rectTmp.Y - rectSubY, Single)
                                rectTmp.Height = CType(rectTmp.Height + rectSubY, Single)
                            Else
                                rectTmp.Y = CType(rectTmp.Y - rectMaxX, Single)
                                rectTmp.Height = CType(rectTmp.Height + rectMaxX, Single)
                            End If
                            If dY1 > 0 Then
                                rectTmp.Height = CType(rectTmp.Height + dY1, Single)
                            End If

                            If dX1 > rectTmp.Width Then
                                rectTmp.Width = CType(dX1, Single)
                            Else
                                rectTmp.Width = CType(rectTmp.Width + rectMaxY, Single)
                            End If
                        Else
                            If dY2 > rectTmp.Height + rectMaxX Then
                                rectSubY = dY2 - rectTmp.Height
                                rectTmp.Height = CType(rectTmp.Height + rectSubY, Single)
                            Else
                                rectTmp.Height = CType(rectTmp.Height + rectMaxX, Single)
                            End If

                            If dY1 > 0 Then
                                rectTmp.Y = CType(rectTmp.Y - dY1, Single)
                                rectTmp.Height = CType(rectTmp.Height + dY1, Single)
                            End If
                            If dX1 > rectTmp.Width Then
                                rectTmp.Width = CType(dX1, Single)
                            Else
                                rectTmp.Width = CType(rectTmp.Width + rectMaxY, Single)
                            End If
                        End If
                    End If

                ' Arrow drawn with the other end cap: the same d terms apply, with the side
                ' choices mirrored and X grown to the left.
                Case 35
                    Dim rectLen1, rectMaxX, rectMaxY, rectSubX, rectSubY As Double
                    rectLen1 = Math.Sqrt(rectTmp.Width * rectTmp.Width + rectTmp.Height * rectTmp.Height)
                    rectSubX = CType(rectTmp.Width / rectLen1, Double)
                    rectSubY = CType(rectTmp.Height / rectLen1, Double)
                    Dim dSin, dCos As Double
                    dSin = 1 / Math.Sqrt(5)
                    dCos = 2 / Math.Sqrt(5)

                    rectMaxY = m_nThick / 2 * CType(rectTmp.Height / rectLen1, Double)
                    rectMaxX = m_nThick / 2 * CType(rectTmp.Width / rectLen1, Double)
                    Dim dY1, dX2, dY2 As Double
                    dY1 = 2 * Math.Sqrt(5) * m_nThick * (dSin * rectSubX - dCos * rectSubY)
                    dY2 = 2 * Math.Sqrt(5) * m_nThick * (dSin * rectSubX + dCos * rectSubY)
                    dX2 = 2 * Math.Sqrt(5) * m_nThick * (dCos * rectSubX + dSin * rectSubY)


                    If m_Points(0).X < m_Points(1).X Then
                        If m_Points(0).Y > m_Points(1).Y Then
                            If dY2 > rectTmp.Height + rectMaxX Then
                                rectSubY = dY2 - rectTmp.Height
                                rectTmp.Height = CType(rectTmp.Height + rectSubY, Single)
                            Else
                                rectTmp.Height = CType(rectTmp.Height + rectMaxX, Single)
                            End If

                            If dY1 > 0 Then
                                rectTmp.Y = CType(rectTmp.Y - dY1, Single)
                                rectTmp.Height = CType(rectTmp.Height + dY1, Single)
                            End If
                            If dX2 > rectTmp.Width Then
                                rectSubX = dX2 - rectTmp.Width
                                rectTmp.X = CType(rectTmp.X - rectSubX, Single)
                                rectTmp.Width = CType(dX2, Single)
                            Else
                                rectTmp.X = CType(rectTmp.X - rectMaxY, Single)
                                rectTmp.Width = CType(rectTmp.Width + rectMaxY, Single)
                            End If
                        Else
                            If dY2 > rectTmp.Height + rectMaxX Then
                                rectSubY = dY2 - rectTmp.Height
                                rectTmp.Y = CType(rectTmp.Y - rectSubY, Single)
                                rectTmp.Height = CType(rectTmp.Height + rectSubY, Single)
                            Else
                                rectTmp.Y = CType(rectTmp.Y - rectMaxX, Single)
                                rectTmp.Height = CType(rectTmp.Height + rectMaxX, Single)
                            End If

                            If dY1 > 0 Then
                                rectTmp.Height = CType(rectTmp.Height + dY1, Single)
                            End If
                            If dX2 > rectTmp.Width Then
                                rectSubX = dX2 - rectTmp.Width
                                rectTmp.X = CType(rectTmp.X - rectSubX, Single)
                                rectTmp.Width = CType(dX2, Single)
                            Else
                                rectTmp.X = CType(rectTmp.X - rectMaxY, Single)
                                rectTmp.Width = CType(rectTmp.Width + rectMaxY, Single)
                            End If

                        End If
                    Else
                        If m_Points(1).Y > m_Points(0).Y Then
                            If dY2 > rectTmp.Height + rectMaxX Then
                                rectSubY = dY2 - rectTmp.Height
                                rectTmp.Height = CType(rectTmp.Height + rectSubY, Single)
                            Else
                                rectTmp.Height = CType(rectTmp.Height + rectMaxX, Single)
                            End If

                            If dY1 > 0 Then
                                rectTmp.Y = CType(rectTmp.Y - dY1, Single)
                                rectTmp.Height = CType(rectTmp.Height + dY1, Single)
                            End If
                            If dX2 > rectTmp.Width Then
                                rectSubX = dX2 - rectTmp.Width
                                rectTmp.X = CType(rectTmp.X - rectSubX, Single)
                                rectTmp.Width = CType(dX2, Single)
                            Else
                                rectTmp.X = CType(rectTmp.X - rectMaxY, Single)
                                rectTmp.Width = CType(rectTmp.Width + rectMaxY, Single)
                            End If
                        Else
                            If dY2 > rectTmp.Height + rectMaxX Then
                                rectSubY = dY2 - rectTmp.Height
                                rectTmp.Y = CType(rectTmp.Y - rectSubY, Single)
                                rectTmp.Height = CType(rectTmp.Height + rectSubY, Single)
                            Else
                                rectTmp.Y = CType(rectTmp.Y - rectMaxX, Single)
                                rectTmp.Height = CType(rectTmp.Height + rectMaxX, Single)
                            End If

                            If dY1 > 0 Then
                                rectTmp.Height = CType(rectTmp.Height + dY1, Single)
                            End If
                            If dX2 > rectTmp.Width Then
                                rectSubX = dX2 - rectTmp.Width
                                rectTmp.X = CType(rectTmp.X - rectSubX, Single)
                                rectTmp.Width = CType(dX2, Single)
                            Else
                                rectTmp.X = CType(rectTmp.X - rectMaxY, Single)
                                rectTmp.Width = CType(rectTmp.Width + rectMaxY, Single)
                            End If
                        End If
                    End If

                ' Double arrow: no half-width term is used; only the arrowhead extents grow the
                ' box.
                Case 36
                    Dim rectLen1, rectSubX, rectSubY As Double
                    rectLen1 = Math.Sqrt(rectTmp.Width * rectTmp.Width + rectTmp.Height * rectTmp.Height)
                    rectSubX = CType(rectTmp.Width / rectLen1, Double)
                    rectSubY = CType(rectTmp.Height / rectLen1, Double)
                    Dim dSin, dCos As Double
                    dSin = 1 / Math.Sqrt(5)
                    dCos = 2 / Math.Sqrt(5)

                    Dim dX1, dY1, dX2, width As Double
                    dX1 = 2 * Math.Sqrt(5) * m_nThick * (dSin * rectSubX - dCos * rectSubY)
                    dX2 = 2 * Math.Sqrt(5) * m_nThick * (dSin * rectSubX + dCos * rectSubY)
                    dY1 = 2 * Math.Sqrt(5) * m_nThick * (dCos * rectSubX + dSin * rectSubY)


                    ' With arrowheads at both ends the box grows on both sides of each axis.
                    If dY1 > rectTmp.Width Then
                        ' Example: a vertical double arrow with thick 5 gives dY1 10, so X moves
                        ' left 10 and the width becomes 20.
                        width = dY1 - rectTmp.Width
                        rectTmp.X = CType(rectTmp.X - width, Single)
                        rectTmp.Width = CType(dY1 * 2 - rectTmp.Width, Single)
                    End If

                    If dX2 > rectTmp.Height Then
                        width = dX2 - rectTmp.Height
                        rectTmp.Y = CType(rectTmp.Y - width, Single)
                        rectTmp.Height = CType(dX2 * 2 - rectTmp.Height, Single)
                    ElseIf dX1 > 0 Then
                        rectTmp.Y = CType((rectTmp.Y - dX1), Single)
                        rectTmp.Height = CType(rectTmp.Height + dX1 * 2, Single)
                    End If
            End Select
        ElseIf m_nMode = 7 Then
            Select Case m_nSubMode
                Case 26
                    Dim dLen1 As Double
                    ' thick/2 times (2/sqrt(3) + 1/sqrt(3)) equals thick/2 times sqrt(3). Example:
                    ' thick 10 gives 8.66 on each side.
                    dLen1 = m_nThick / 2 * (2 / Math.Sqrt(3) + 1 / Math.Sqrt(3))
                    rectTmp.X = CType(rectTmp.X - dLen1, Single)
                    rectTmp.Width = CType(rectTmp.Width + dLen1 * 2, Single)
                    rectTmp.Y = CType(rectTmp.Y - dLen1, Single)
                    rectTmp.Height = CType(rectTmp.Height + (dLen1 + m_nThick / 2), Single)
                ' Right triangle with the right angle at the bottom-left: the hypotenuse's outer
                ' edge pushes the top and right out further than the legs do. Example: 100x100
                ' with thick 10 gives newCos and newSin of about 12.07. X moves left 5, the width
                ' grows by about 17.07, Y moves up about 12.07, and the height grows by about
                ' 17.07.
                Case 28
                    Dim rectLen1, newCos, newSin As Double
                    rectLen1 = Math.Sqrt(rectTmp.Width * rectTmp.Width + rectTmp.Height * rectTmp.Height)
                    newCos = ((m_nThick / 2) * (1 + rectLen1 / rectTmp.Width)) * (rectTmp.Width / rectTmp.Height)
                    newSin = ((m_nThick / 2) * (1 + rectLen1 / rectTmp.Height)) * (rectTmp.Height / rectTmp.Width)
                    rectTmp.X = CType(rectTmp.X - (m_nThick / 2), Single)
                    rectTmp.Width = CType(rectTmp.Width + (newCos + m_nThick / 2), Single)
                    rectTmp.Y = CType(rectTmp.Y - (newSin), Single)
                    rectTmp.Height = CType(rectTmp.Height + (newSin + m_nThick / 2), Single)
                ' Mirror of 28 with the right angle at the bottom-right, so the extra growth goes
                ' to the left.
                Case 27
                    Dim rectLen1, newCos, newSin As Double
                    rectLen1 = Math.Sqrt(rectTmp.Width * rectTmp.Width + rectTmp.Height * rectTmp.Height)
                    newCos = ((m_nThick / 2) * (1 + rectLen1 / rectTmp.Width)) * (rectTmp.Width / rectTmp.Height)
                    newSin = ((m_nThick / 2) * (1 + rectLen1 / rectTmp.Height)) * (rectTmp.Height / rectTmp.Width)

                    rectTmp.X = CType(rectTmp.X - newCos, Single)
                    rectTmp.Width = CType(rectTmp.Width + (newCos + m_nThick / 2), Single)
                    rectTmp.Y = CType(rectTmp.Y - newSin, Single)
                    rectTmp.Height = CType(rectTmp.Height + (newSin + m_nThick / 2), Single)
                ' Isosceles triangle: HLfHose is the length of a slanted side. Example: 100x100
                ' with thick 10 gives about 111.8, so each side grows by about 8.09 and the top by
                ' about 11.18.
                Case 29
                    Dim HLfHose As Double
                    Dim newHalfWidth, newSimilarRet As Double
                    HLfHose = Math.Sqrt(((rectTmp.Width / 2) * (rectTmp.Width / 2)) + rectTmp.Height * rectTmp.Height)
                    newHalfWidth = m_nThick / 2 * (HLfHose / rectTmp.Height + (rectTmp.Width / 2 / rectTmp.Height))
                    newSimilarRet = m_nThick / 2 * (HLfHose / (rectTmp.Width / 2))
                    rectTmp.X = CType(rectTmp.X - newHalfWidth, Single)
                    rectTmp.Width = CType(rectTmp.Width + (newHalfWidth * 2), Single)
                    rectTmp.Y = CType(rectTmp.Y - newSimilarRet, Single)
                    rectTmp.Height = CType(rectTmp.Height + (newSimilarRet + m_nThick / 2), Single)
            End Select
        ElseIf m_nMode = 6 Then
            Select Case m_nSubMode
                Case 32
                    Dim nLen1, nCos, nSin As Double
                    ' The diamond grows by half the pen width scaled by half the diagonal over the
                    ' half side. Example: 100x100, thick 10: 5*70.7/50 = 7.07 on each side.
                    nLen1 = Math.Sqrt(((rectTmp.Width / 2) * (rectTmp.Width / 2)) + (rectTmp.Height / 2) * (rectTmp.Height / 2))
                    nCos = m_nThick / 2 * (nLen1 / (rectTmp.Height / 2))
                    nSin = m_nThick / 2 * (nLen1 / (rectTmp.Width / 2))
                    rectTmp.X = CType(rectTmp.X - nCos, Single)
                    rectTmp.Width = CType(rectTmp.Width + nCos * 2, Single)
                    rectTmp.Y = CType(rectTmp.Y - nSin, Single)
                    rectTmp.Height = CType(rectTmp.Height + nSin * 2, Single)
                Case Else
                    ' Rectangles grow evenly by half the pen width.
                    rectTmp.Inflate(CType(m_nThick / 2, Single), CType(m_nThick / 2, Single))
            End Select
        Else
            If m_nMode = 12 Then
                Select Case m_nSubMode
                    ' Eraser lines grow by half the eraser width; submodes 44 and 45 do not grow.
                    Case 42, 43
                        rectTmp.Inflate(CType(m_nEraserThick / 2, Single), CType(m_nEraserThick / 2, Single))
                    Case 44
                    Case 45

                End Select
            Else
                Dim nNewThick As Single
                ' Other modes grow by half of GetRealThick, the same width DrawFigure draws with.
                nNewThick = CBizCom.GetRealThick(CType(m_nThick, Integer), m_WorkAreaOrg)
                rectTmp.Inflate(CType(nNewThick / 2, Single), CType(nNewThick / 2, Single))
            End If
        End If

        Return rectTmp
    End Function
    ''' <summary>
    ''' Adds SELECT_AREA_GAP on every side. Example: a 100x50 thick rectangle becomes 104x54.
    ''' </summary>
    Public Function GetSelectRect() As RectangleF
        Dim RectEnd As RectangleF = GetThickRect()
        RectEnd.Inflate(SELECT_AREA_GAP, SELECT_AREA_GAP)
        Return RectEnd
    End Function
    ''' <summary>
    ''' Scaling is applied before rotation, and the rotation centre is taken in the same scaled
    ''' space.
    ''' </summary>
    Public Function GetThickRectWithRate() As RectangleF
        Dim rectTmp As RectangleF = GetThickRect()
        If m_dFigAngle = 0 Then
            If Not m_WorkAreaCur = m_WorkAreaOrg Then
                rectTmp.X = rectTmp.X * (CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double))
                rectTmp.Width = rectTmp.Width * (CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double))
                rectTmp.Y = rectTmp.Y * (CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double))
                rectTmp.Height = rectTmp.Height * (CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double))
            End If
        Else
            If m_WorkAreaCur = m_WorkAreaOrg Then
                ' With no scaling, the box is rotated about the stored centre.
                rectTmp = CUtil.RotateRect(rectTmp, GetCenterPoint, m_dFigAngle)
            Else
                rectTmp.X = rectTmp.X * (CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double))
                rectTmp.Width = rectTmp.Width * (CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double))
                rectTmp.Y = rectTmp.Y * (CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double))
                rectTmp.Height = rectTmp.Height * (CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double))
                ' With scaling, the box is scaled first and then rotated about the scaled centre,
                ' so both are in displayed units.
                rectTmp = CUtil.RotateRect(rectTmp, GetCenterPointWithRate, m_dFigAngle)
            End If
        End If
        Return rectTmp
    End Function
    ''' <summary>
    ''' Same conversion as GetThickRectWithRate, applied to the selection rectangle with its gap.
    ''' </summary>
    Public Function GetSelectRectWithRate() As RectangleF
        Dim rectTmp As RectangleF = GetSelectRect()
        If m_dFigAngle = 0 Then
            If Not m_WorkAreaCur = m_WorkAreaOrg Then
                rectTmp.X = rectTmp.X * (CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double))
                rectTmp.Width = rectTmp.Width * (CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double))
                rectTmp.Y = rectTmp.Y * (CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double))
                rectTmp.Height = rectTmp.Height * (CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double))
            End If
        Else
            If m_WorkAreaCur = m_WorkAreaOrg Then
                rectTmp = CUtil.RotateRect(rectTmp, GetCenterPoint, m_dFigAngle)
            Else
                rectTmp.X = rectTmp.X * (CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double))
                rectTmp.Width = rectTmp.Width * (CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double))
                rectTmp.Y = rectTmp.Y * (CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double))
                rectTmp.Height = rectTmp.Height * (CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double))
                rectTmp = CUtil.RotateRect(rectTmp, GetCenterPointWithRate, m_dFigAngle)
            End If
        End If
        Return rectTmp
    End Function
    Public Function GetSelectWithEditRect() As RectangleF
        Dim rectTmp As RectangleF = GetSelectRect()
        rectTmp.Inflate(SELECT_EDIT_R + SELECT_AREA_GAP, SELECT_EDIT_R + SELECT_AREA_GAP)
        ' The top is extended by SELECT_ROTATE_POINT plus handle radius plus gap, so the rotate
        ' handle is inside the repaint area. Example: a 100x50 rectangle becomes 110x95, with 40
        ' of that above the original top.
        rectTmp.Y = rectTmp.Y - (SELECT_ROTATE_POINT + SELECT_EDIT_R + SELECT_AREA_GAP)
        rectTmp.Height = rectTmp.Height + (SELECT_ROTATE_POINT + SELECT_EDIT_R + SELECT_AREA_GAP)
        Return rectTmp
    End Function
    ''' <summary>
    ''' Always scales by Cur/Org, which is a no-op when they are equal.
    ''' </summary>
    Public Function GetRectWithRate() As RectangleF
        Dim rectTmp As RectangleF = m_Rect
        rectTmp.X = rectTmp.X * (CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double))
        rectTmp.Width = rectTmp.Width * (CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double))
        rectTmp.Y = rectTmp.Y * (CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double))
        rectTmp.Height = rectTmp.Height * (CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double))
        Return rectTmp
    End Function
    ''' <summary>
    ''' Shapes hit when any path point is inside the figure, or any figure corner is inside the
    ''' path, so overlap in either direction counts.
    ''' </summary>
    Public Function IsInsideActivePath(ByVal editPath As GraphicsPath) As Boolean
        Dim bRtn As Boolean
        Dim pt As PointF
        bRtn = False
        Select Case m_nMode
            Case 4, 5, 6, 9, 18
                ' Each path point is tested against this figure's outline, and the loop stops at
                ' the first hit.
                For Each pt In editPath.PathPoints
                    bRtn = IsInsideActiveRegion(pt)
                    If bRtn Then Exit For
                Next pt
                If Not bRtn Then
                    ' Next, each outline vertex is tested for lying inside the path.
                    For Each ptb As PointF In m_Points
                        bRtn = editPath.IsVisible(ptb)
                        If bRtn Then Exit For
                    Next
                End If
            Case Else
                ' Strokes test against the path themselves, using the same real thickness they are
                ' drawn with.
                Dim dSelectThick As Double = 1
                dSelectThick = CBizCom.GetRealThick(CType(m_nThick, Integer), m_WorkAreaOrg)
                If m_Stroke IsNot Nothing Then
                    bRtn = CBool(m_Stroke.IsInsideActivePath(editPath, m_Color, dSelectThick))
                End If
        End Select
        Return bRtn
    End Function
    ''' <summary>
    ''' Pressure of stroke item nIndex, read from m_Stroke, which must be assigned.
    ''' </summary>
    Public Function GetPress(ByVal nIndex As Integer) As Integer
        Return m_Stroke.GetPress(nIndex)
    End Function
    ''' <summary>
    ''' Stored to screen: the point is rotated about the unscaled centre first and then scaled to
    ''' m_WorkAreaCur.
    ''' </summary>
    Public Function GetTransStrokePoint(ByVal idx As Integer) As PointF
        Dim transPt As PointF = m_Stroke.GetItemPoint(idx)
        If m_dFigAngle = 0 Then
            If Not m_WorkAreaCur = m_WorkAreaOrg Then
                CUtil.ScaleTransPoint(transPt, transPt, CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double), CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double))
            End If
        Else
            ' The point is rotated about GetCenterPoint in stored units before it is scaled,
            ' matching DrawFigure's transform order.
            transPt = CUtil.RotatePoint(transPt, GetCenterPoint, m_dFigAngle)
            If Not m_WorkAreaCur = m_WorkAreaOrg Then
                CUtil.ScaleTransPoint(transPt, transPt, CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Double), CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Double))
            End If
        End If
        Return transPt
    End Function
    ''' <summary>
    ''' Screen to stored: the point is scaled by Org/Cur and then rotated back by -m_dFigAngle about
    ''' the unscaled centre.
    ''' </summary>
    Public Function GetReverseTransPoint(ByVal srcPt As PointF) As PointF
        Dim transPt As PointF = srcPt
        If m_dFigAngle = 0 Then
            If Not m_WorkAreaCur = m_WorkAreaOrg Then
                CUtil.ScaleTransPoint(srcPt, transPt, CType(m_WorkAreaOrg.Width / m_WorkAreaCur.Width, Double), CType(m_WorkAreaOrg.Height / m_WorkAreaCur.Height, Double))
            End If
        Else

            If Not m_WorkAreaCur = m_WorkAreaOrg Then
                CUtil.ScaleTransPoint(srcPt, transPt, CType(m_WorkAreaOrg.Width / m_WorkAreaCur.Width, Double), CType(m_WorkAreaOrg.Height / m_WorkAreaCur.Height, Double))
            End If
            ' Undoing the rotation last, with the negative angle, reverses GetTransStrokePoint's
            ' order of steps.
            transPt = CUtil.RotatePoint(transPt, GetCenterPoint, -m_dFigAngle)
        End If
        Return transPt
    End Function
    ''' <summary>
    ''' Passes only a pressure to the stroke; the stroke decides the rest of the item.
    ''' </summary>
    Public Sub AddLastStrokeItem(ByVal press As Integer)
        m_Stroke.AddLastItem(press)
    End Sub
    ''' <summary>
    ''' pt is added as given, so it must already be in stored units; AddConvStrokeItem takes screen
    ''' points.
    ''' </summary>
    Public Sub AddStrokeItem(ByVal pt As PointF, ByVal press As Integer)
        m_Stroke.AddItem(pt, press)
    End Sub
    ''' <summary>
    ''' Screen points are converted to stored space before being added, so they line up with the
    ''' existing items.
    ''' </summary>
    Public Sub AddConvStrokeItem(ByVal pt As PointF, ByVal press As Integer)
        Dim tmpPt As PointF = GetReverseTransPoint(pt)
        m_Stroke.AddItem(tmpPt, press)
    End Sub
    ''' <summary>
    ''' Converts a screen point to stored units and inserts it at idx.
    ''' </summary>
    Public Sub InsertConvStrokeItem(ByVal idx As Integer, ByVal pt As PointF, ByVal press As Integer)
        Dim tmpPt As PointF = GetReverseTransPoint(pt)
        m_Stroke.InsertItem(idx, tmpPt, press)
    End Sub
    ''' <summary>
    ''' Inserts pt as given, in stored units.
    ''' </summary>
    Public Sub InsertStrokeItem(ByVal idx As Integer, ByVal pt As PointF, ByVal press As Integer)
        m_Stroke.InsertItem(idx, pt, press)
    End Sub
    Public Sub DrawFigure(ByVal gr As Graphics)
        ' Draws with no screenshot flag and no quick mode. The overload chain ends with the rotate
        ' handle and the selection frame included.
        DrawFigure(gr, False, Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Each edge is labelled with its rounded length at its midpoint. The font size is divided by
    ''' the current scale so the label stays 8 after ScaleTransform.
    ''' </summary>
    Public Sub ViewFigText(ByVal gr As Graphics)
        ' Nothing is drawn unless the global figure-text option is on.
        If GlobalVars.g_FigTextViewYn Then
            ' Example: Org 1024 and Cur 512 give 8*1024/512 = 16, which the 0.5 scale shows as 8.
            Dim rateWith As Integer = CType(8 * m_WorkAreaOrg.Width, Integer)
            Dim minFont As Font = New Font("MS San Serif", CType(rateWith / m_WorkAreaCur.Width, Single))
            Select Case m_nMode
                Case 4, 6, 7
                    Dim pt As PointF
                    Dim tmpStr As String
                    ' Edges run from each point to the next, and the last edge closes back to
                    ' point 0. A two-point line therefore gets the same segment twice, so its
                    ' length appears twice at one midpoint.
                    For i As Integer = 0 To m_Points.Length - 1
                        If i = m_Points.Length - 1 Then
                            pt = CUtil.GetMidPoint(m_Points(i), m_Points(0))
                            tmpStr = Math.Round(CUtil.GetLenBetPoints(m_Points(i), m_Points(0))).ToString
                        Else
                            pt = CUtil.GetMidPoint(m_Points(i), m_Points(i + 1))
                            tmpStr = Math.Round(CUtil.GetLenBetPoints(m_Points(i), m_Points(i + 1))).ToString
                        End If
                        ' Labels are drawn in black, with the text's top-left corner at the edge
                        ' midpoint.
                        gr.DrawString(tmpStr, minFont, Brushes.Black, pt.X, pt.Y)
                    Next

                Case 5
                    Dim pt As PointF
                    Dim tmpStr As String
                    ' Ellipses get one label at the centre showing the distance from corner 0 to
                    ' corner 3, which is the height of m_Rect.
                    pt = CUtil.GetMidPoint(m_Points(0), m_Points(2))
                    tmpStr = Math.Round(CUtil.GetLenBetPoints(m_Points(0), m_Points(3))).ToString
                    gr.DrawString(tmpStr, minFont, Brushes.Black, pt.X, pt.Y)
            End Select
            minFont.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Quick mode off, and the full figure drawn.
    ''' </summary>
    Public Sub DrawFigure(ByVal gr As Graphics, bScreenShot As Boolean, ByVal mainFrm As Object, ByVal mainPnl As Control)
        DrawFigure(gr, bScreenShot, mainFrm, mainPnl, False, False)
    End Sub
    ''' <summary>
    ''' Lets the caller choose quick mode, in which strokes are drawn with DrawNormal instead of
    ''' Draw.
    ''' </summary>
    Public Sub DrawFigure(ByVal gr As Graphics, bScreenShot As Boolean, ByVal mainFrm As Object, ByVal mainPnl As Control, ByVal bQuickMode As Boolean)
        DrawFigure(gr, bScreenShot, mainFrm, mainPnl, bQuickMode, False)
    End Sub
    ''' <summary>
    ''' GDI+ multiplies dash lengths by the pen width, so thicker bands use smaller factors.
    ''' Example: thick 4 with shape 1 gives 5,2, a 20 unit dash and 8 unit gap. A thickness between
    ''' bands, such as 1.5, falls through to the last pattern.
    ''' </summary>
    Public Function GetDashPattern() As Single()
        Dim tmpThick As Single
        tmpThick = m_nThick
        ' Shape 1 is a long dash and a gap, and 2 is equal dashes and gaps. Shape 3 is a long
        ' dash, a gap, a short dash and a gap; shape 4 adds a second short dash and gap. Thin pens
        ' get the largest factors.
        Select Case m_nLineShape
            Case 1
                If tmpThick >= 0 And tmpThick <= 1 Then
                    Dim tmpDashPattern(1) As Single
                    tmpDashPattern(0) = 10
                    tmpDashPattern(1) = 3
                    Return tmpDashPattern
                ElseIf tmpThick >= 2 And tmpThick <= 5 Then
                    Dim tmpDashPattern(1) As Single
                    tmpDashPattern(0) = 5
                    tmpDashPattern(1) = 2
                    Return tmpDashPattern
                ElseIf tmpThick >= 6 And tmpThick <= 10 Then
                    Dim tmpDashPattern(1) As Single
                    tmpDashPattern(0) = 5
                    tmpDashPattern(1) = 2
                    Return tmpDashPattern
                ElseIf tmpThick >= 7 And tmpThick <= 20 Then
                    Dim tmpDashPattern(1) As Single
                    tmpDashPattern(0) = 3
                    tmpDashPattern(1) = 1
                    Return tmpDashPattern
                ElseIf tmpThick >= 21 And tmpThick <= 30 Then
                    Dim tmpDashPattern(1) As Single
                    tmpDashPattern(0) = 3
                    tmpDashPattern(1) = 1
                    Return tmpDashPattern
                Else
                    Dim tmpDashPattern(1) As Single
                    tmpDashPattern(0) = 3
                    tmpDashPattern(1) = 1
                    Return tmpDashPattern
                End If
            Case 2
                tmpThick = m_nThick
                If tmpThick >= 0 And tmpThick <= 1 Then
                    Dim tmpDashPattern(1) As Single
                    tmpDashPattern(0) = 3
                    tmpDashPattern(1) = 3
                    Return tmpDashPattern
                ElseIf tmpThick >= 2 And tmpThick <= 5 Then
                    Dim tmpDashPattern(1) As Single
                    tmpDashPattern(0) = 2
                    tmpDashPattern(1) = 2
                    Return tmpDashPattern
                ElseIf tmpThick >= 6 And tmpThick <= 10 Then
                    Dim tmpDashPattern(1) As Single
                    tmpDashPattern(0) = 2
                    tmpDashPattern(1) = 2
                    Return tmpDashPattern
                ElseIf tmpThick >= 7 And tmpThick <= 20 Then
                    Dim tmpDashPattern(1) As Single
                    tmpDashPattern(0) = 1
                    tmpDashPattern(1) = 1
                    Return tmpDashPattern
                ElseIf tmpThick >= 21 And tmpThick <= 30 Then
                    Dim tmpDashPattern(1) As Single
                    tmpDashPattern(0) = 1
                    tmpDashPattern(1) = 1
                    Return tmpDashPattern
                Else
                    Dim tmpDashPattern(1) As Single
                    tmpDashPattern(0) = 1
                    tmpDashPattern(1) = 1
                    Return tmpDashPattern
                End If
            Case 3
                tmpThick = m_nThick
                If tmpThick >= 0 And tmpThick <= 1 Then
                    Dim tmpDashPattern(3) As Single
                    tmpDashPattern(0) = 10
                    tmpDashPattern(1) = 3
                    tmpDashPattern(2) = 3
                    tmpDashPattern(3) = 3
                    Return tmpDashPattern
                ElseIf tmpThick >= 2 And tmpThick <= 5 Then

                    Dim tmpDashPattern(3) As Single
                    tmpDashPattern(0) = 5
                    tmpDashPattern(1) = 2
                    tmpDashPattern(2) = 2
                    tmpDashPattern(3) = 2
                    Return tmpDashPattern
                ElseIf tmpThick >= 6 And tmpThick <= 10 Then

                    Dim tmpDashPattern(3) As Single
                    tmpDashPattern(0) = 5
                    tmpDashPattern(1) = 2
                    tmpDashPattern(2) = 2
                    tmpDashPattern(3) = 2
                    Return tmpDashPattern
                ElseIf tmpThick >= 7 And tmpThick <= 20 Then

                    Dim tmpDashPattern(3) As Single
                    tmpDashPattern(0) = 3
                    tmpDashPattern(1) = 1
                    tmpDashPattern(2) = 1
                    tmpDashPattern(3) = 1
                    Return tmpDashPattern
                ElseIf tmpThick >= 21 And tmpThick <= 30 Then
                    Dim tmpDashPattern(3) As Single
                    tmpDashPattern(0) = 3
                    tmpDashPattern(1) = 1
                    tmpDashPattern(2) = 1
                    tmpDashPattern(3) = 1
                    Return tmpDashPattern
                Else
                    Dim tmpDashPattern(3) As Single
                    tmpDashPattern(0) = 3
                    tmpDashPattern(1) = 1
                    tmpDashPattern(2) = 1
                    tmpDashPattern(3) = 1
                    Return tmpDashPattern
                End If
            Case 4
                tmpThick = m_nThick
                If tmpThick >= 0 And tmpThick <= 1 Then
                    Dim tmpDashPattern(5) As Single
                    tmpDashPattern(0) = 10
                    tmpDashPattern(1) = 3
                    tmpDashPattern(2) = 3
                    tmpDashPattern(3) = 3
                    tmpDashPattern(4) = 3
                    tmpDashPattern(5) = 3
                    Return tmpDashPattern
                ElseIf tmpThick >= 2 And tmpThick <= 5 Then

                    Dim tmpDashPattern(5) As Single
                    tmpDashPattern(0) = 5
                    tmpDashPattern(1) = 2
                    tmpDashPattern(2) = 2
                    tmpDashPattern(3) = 2
                    tmpDashPattern(4) = 2
                    tmpDashPattern(5) = 2
                    Return tmpDashPattern
                ElseIf tmpThick >= 6 And tmpThick <= 10 Then

                    Dim tmpDashPattern(5) As Single
                    tmpDashPattern(0) = 5
                    tmpDashPattern(1) = 2
                    tmpDashPattern(2) = 2
                    tmpDashPattern(3) = 2
                    tmpDashPattern(4) = 2
                    tmpDashPattern(5) = 2
                    Return tmpDashPattern
                ElseIf tmpThick >= 7 And tmpThick <= 20 Then

                    Dim tmpDashPattern(5) As Single
                    tmpDashPattern(0) = 3
                    tmpDashPattern(1) = 1
                    tmpDashPattern(2) = 1
                    tmpDashPattern(3) = 1
                    tmpDashPattern(4) = 1
                    tmpDashPattern(5) = 1
                    Return tmpDashPattern
                ElseIf tmpThick >= 21 And tmpThick <= 30 Then
                    Dim tmpDashPattern(5) As Single
                    tmpDashPattern(0) = 3
                    tmpDashPattern(1) = 1
                    tmpDashPattern(2) = 1
                    tmpDashPattern(3) = 1
                    tmpDashPattern(4) = 1
                    tmpDashPattern(5) = 1
                    Return tmpDashPattern
                Else
                    Dim tmpDashPattern(5) As Single
                    tmpDashPattern(0) = 3
                    tmpDashPattern(1) = 1
                    tmpDashPattern(2) = 1
                    tmpDashPattern(3) = 1
                    tmpDashPattern(4) = 1
                    tmpDashPattern(5) = 1
                    Return tmpDashPattern
                End If
            ' Any other shape code gets a 3,1 pattern.
            Case Else
                Dim tmpDashPattern(1) As Single
                tmpDashPattern(0) = 3
                tmpDashPattern(1) = 1
                Return tmpDashPattern
        End Select
    End Function
    ''' <summary>
    ''' The sixth argument is passed on as bSelectLineOnly: when True only the outline and selection
    ''' frame are drawn. Screenshots never get the selection frame.
    ''' </summary>
    Public Sub DrawFigure(ByVal gr As Graphics, bScreenShot As Boolean, ByVal mainFrm As Object, ByVal mainPnl As Control, ByVal bQuickMode As Boolean, ByVal bGroupMode As Boolean)
        DrawFigure(gr, bScreenShot, mainFrm, mainPnl, bQuickMode, bGroupMode, True, Not bScreenShot)
    End Sub
    ''' <summary>
    ''' Transform order matters: ScaleTransform and the centre rotation are added to whatever
    ''' transform the caller already set. GDI+ prepends by default, so points are rotated about the
    ''' stored-space centre first and scaled last. All drawing below therefore uses stored
    ''' m_WorkAreaOrg coordinates.
    ''' </summary>
    Public Sub DrawFigure(ByVal gr As Graphics, bScreenShot As Boolean, ByVal mainFrm As Object, ByVal mainPnl As Control, ByVal bQuickMode As Boolean, ByVal bSelectLineOnly As Boolean, ByVal bRotateInclude As Boolean, ByVal bSelectLineInclude As Boolean)

        If m_WorkAreaCur <> m_WorkAreaOrg Then
            gr.ScaleTransform(CType(m_WorkAreaCur.Width / m_WorkAreaOrg.Width, Single), CType(m_WorkAreaCur.Height / m_WorkAreaOrg.Height, Single))
        End If

        ' m_dFigAngle is kept in radians and converted to degrees only for RotateTransform.
        If m_dFigAngle <> 0 Then
            ' Translating, rotating and translating back turns the rotation into one about
            ' GetCenterPoint rather than about the origin.
            Dim rotatePt As PointF = GetCenterPoint()
            gr.TranslateTransform(rotatePt.X, rotatePt.Y)
            gr.RotateTransform(CType(CUtil.RadianToDegree(m_dFigAngle), Single))
            gr.TranslateTransform(-rotatePt.X, -rotatePt.Y)
        End If

        ' m_nAlpha applies to the non-stroke shapes; stroke modes draw with m_Color as stored.
        Dim tmpColor As Color = Color.FromArgb(m_nAlpha, m_Color.R, m_Color.G, m_Color.B)
        Dim newThick As Double
        ' Shape and stroke pens use the real thickness derived from the code and m_WorkAreaOrg.
        newThick = CBizCom.GetRealThick(CType(m_nThick, Integer), m_WorkAreaOrg)

        ' The selection outline is drawn first and 3 units wider, so the figure drawn on top
        ' leaves a blue halo. DrawFigureOutLine strokes only for modes 90, 91 and 92.
        If m_bSelected = True Then
            DrawFigureOutLine(gr, newThick, bQuickMode)
        End If

        If Not bSelectLineOnly Then
            Select Case m_nMode
                ' Strokes: quick mode draws with DrawNormal, otherwise Draw. Modes 90 and 92 use
                ' antialiasing and 91 uses none, and all three use round caps and joins.
                Case 90
                    If bQuickMode Then
                        gr.SmoothingMode = SmoothingMode.AntiAlias
                        Dim drawPen As New Pen(m_Color, CType(newThick, Single))
                        drawPen.StartCap = LineCap.Round
                        drawPen.EndCap = LineCap.Round
                        drawPen.LineJoin = LineJoin.Round
                        m_Stroke.DrawNormal(gr, drawPen)
                        ' Each pen is disposed right after the stroke is drawn.
                        drawPen.Dispose()
                    Else
                        gr.SmoothingMode = SmoothingMode.AntiAlias
                        Dim drawPen As New Pen(m_Color, CType(newThick, Single))
                        drawPen.StartCap = LineCap.Round
                        drawPen.EndCap = LineCap.Round
                        drawPen.LineJoin = LineJoin.Round
                        m_Stroke.Draw(gr, drawPen)
                        drawPen.Dispose()
                    End If
                Case 91
                    If bQuickMode Then
                        gr.SmoothingMode = SmoothingMode.None
                        Dim drawPen As New Pen(m_Color, CType(newThick, Single))
                        drawPen.StartCap = LineCap.Round
                        drawPen.EndCap = LineCap.Round
                        drawPen.LineJoin = LineJoin.Round
                        m_Stroke.DrawNormal(gr, drawPen)
                        drawPen.Dispose()
                    Else
                        gr.SmoothingMode = SmoothingMode.None
                        Dim drawPen As New Pen(m_Color, CType(newThick, Single))
                        drawPen.StartCap = LineCap.Round
                        drawPen.EndCap = LineCap.Round
                        drawPen.LineJoin = LineJoin.Round
                        m_Stroke.Draw(gr, drawPen)
                        drawPen.Dispose()
                    End If

                Case 92
                    If bQuickMode Then
                        gr.SmoothingMode = SmoothingMode.AntiAlias
                        Dim drawPen As New Pen(m_Color, CType(newThick, Single))
                        drawPen.StartCap = LineCap.Round
                        drawPen.EndCap = LineCap.Round
                        drawPen.LineJoin = LineJoin.Round
                        m_Stroke.DrawNormal(gr, drawPen)
                        drawPen.Dispose()
                    Else
                        gr.SmoothingMode = SmoothingMode.AntiAlias
                        Dim drawPen As New Pen(m_Color, CType(newThick, Single))
                        drawPen.StartCap = LineCap.Round
                        drawPen.EndCap = LineCap.Round
                        drawPen.LineJoin = LineJoin.Round
                        m_Stroke.Draw(gr, drawPen)
                        drawPen.Dispose()
                    End If
                ' Lines and arrows are drawn from m_Points(0) to m_Points(1), so an end cap sits
                ' where the drag ended.
                Case 4
                    gr.SmoothingMode = SmoothingMode.AntiAlias
                    Dim drawPen As New Pen(tmpColor, CType(newThick, Single))
                    ' m_nLineShape is an Integer used as a condition: any nonzero value selects a
                    ' custom pattern from GetDashPattern. Zero casts to DashStyle.Solid.
                    If m_nLineShape Then
                        drawPen.DashStyle = DashStyle.Custom
                        drawPen.DashPattern = GetDashPattern()
                    Else
                        drawPen.DashStyle = CType(m_nLineShape, DashStyle)
                    End If

                    drawPen.StartCap = LineCap.Round
                    drawPen.EndCap = LineCap.Round
                    Select Case m_nSubMode
                        Case 33
                            drawPen.StartCap = LineCap.Round
                            drawPen.EndCap = LineCap.Round
                            gr.DrawLine(drawPen, m_Points(0), m_Points(1))
                        Case Else
                            ' AdjustableArrowCap sizes are multiples of the pen width, so thinner
                            ' thickness codes get larger cap factors. Codes outside 0 to 5 keep
                            ' 5.5 by 3.5.
                            Dim cap As New AdjustableArrowCap(5.5F, 3, False)
                            cap.Height = 3.5F
                            cap.WidthScale = 1
                            ' m_nThick is a Single compared with whole-number codes, so a
                            ' fractional value matches none of these cases.
                            Select Case m_nThick
                                Case 0
                                    cap.Width = 16
                                    cap.Height = 16
                                Case 1
                                    cap.Width = 12
                                    cap.Height = 12
                                Case 2
                                    cap.Width = 6
                                    cap.Height = 6
                                Case 3
                                    cap.Width = 1.2F
                                    cap.Height = 1
                                Case 4
                                    cap.Width = 1
                                    cap.Height = 0.8
                                Case 5
                                    cap.Width = 0.8F
                                    cap.Height = 0.6
                            End Select
                            cap.StrokeJoin = LineJoin.Round
                            cap.BaseCap = LineCap.Round
                            cap.SetStrokeCaps(LineCap.Round, LineCap.Round)
                            Select Case m_nSubMode
                                Case 34
                                    ' Lines of 30 units or less are drawn with round caps instead
                                    ' of arrowheads.
                                    If CType(CUtil.GetLenBetPoints(m_Points(0), m_Points(1)), Double) <= 30 Then
                                        drawPen.EndCap = LineCap.Round
                                    Else
                                        drawPen.CustomEndCap = cap
                                    End If
                                    drawPen.StartCap = LineCap.Round
                                    gr.DrawLine(drawPen, m_Points(0), m_Points(1))
                                Case 35
                                    If CUtil.GetLenBetPoints(m_Points(0), m_Points(1)) <= 30 Then
                                        drawPen.EndCap = LineCap.Round
                                    Else
                                        drawPen.CustomEndCap = cap
                                    End If
                                    drawPen.StartCap = LineCap.Round
                                    gr.DrawLine(drawPen, m_Points(0), m_Points(1))
                                ' Double arrow: caps on both ends, unless the line is 30 units or
                                ' shorter.
                                Case 36

                                    If CUtil.GetLenBetPoints(m_Points(0), m_Points(1)) <= 30 Then
                                        drawPen.StartCap = LineCap.Round
                                        drawPen.EndCap = LineCap.Round
                                    Else
                                        drawPen.CustomStartCap = cap
                                        drawPen.CustomEndCap = cap
                                    End If
                                    gr.DrawLine(drawPen, m_Points(0), m_Points(1))


                            End Select

                    End Select
                    drawPen.Dispose()
                    ' Edge labels are drawn under the same scale and rotation as the figure.
                    ViewFigText(gr)
                ' Ellipse family: 39 is a quarter pie, 40 an arc or pie with the stored angles,
                ' and any other submode a full ellipse.
                Case 5
                    gr.SmoothingMode = SmoothingMode.AntiAlias
                    If m_bFillYN = False Then
                        Dim drawPen As Pen = New Pen(tmpColor, CType(newThick, Single))
                        If m_nLineShape Then
                            drawPen.DashStyle = DashStyle.Custom
                            drawPen.DashPattern = GetDashPattern()
                        Else
                            drawPen.DashStyle = CType(m_nLineShape, DashStyle)
                        End If
                        If m_nSubMode = 39 Then
                            ' GDI+ angles run clockwise from the x axis with y pointing down, so
                            ' 225 with a 90 sweep is the quarter facing straight up.
                            gr.DrawPie(drawPen, m_Rect, 225, 90)
                        ElseIf m_nSubMode = 40 Then
                            gr.DrawArc(drawPen, m_Rect, CType(m_nStartAngle, Single), CType(m_nSweepAngle, Single))
                        Else
                            gr.DrawEllipse(drawPen, m_Rect)
                        End If
                        drawPen.Dispose()
                    Else
                        Dim br As New SolidBrush(tmpColor)
                        If m_nSubMode = 39 Then
                            ' The fill uses m_Rect rounded to whole units, while the outline uses
                            ' the exact rectangle.
                            gr.FillPie(br, Rectangle.Round(m_Rect), 225, 90)
                        ElseIf m_nSubMode = 40 Then
                            gr.FillPie(br, Rectangle.Round(m_Rect), CType(m_nStartAngle, Single), CType(m_nSweepAngle, Single))
                        Else
                            gr.FillEllipse(br, m_Rect)
                        End If
                        br.Dispose()
                        ' A translucent fill gets an opaque outline in the same colour.
                        If tmpColor.A < 255 Then
                            tmpColor = Color.FromArgb(255, tmpColor.R, tmpColor.G, tmpColor.B)
                            Dim drawPen As Pen = New Pen(tmpColor, CType(newThick, Single))
                            ' The outline after a fill casts the shape code straight to DashStyle,
                            ' so 1 to 4 give the built-in Dash, Dot, DashDot and DashDotDot rather
                            ' than GetDashPattern's custom patterns.
                            drawPen.DashStyle = CType(m_nLineShape, DashStyle)
                            If m_nSubMode = 39 Then
                                gr.DrawPie(drawPen, m_Rect, 225, 90)
                            ElseIf m_nSubMode = 40 Then
                                gr.DrawArc(drawPen, m_Rect, CType(m_nStartAngle, Single), CType(m_nSweepAngle, Single))
                            Else
                                gr.DrawEllipse(drawPen, m_Rect)
                            End If
                            drawPen.Dispose()
                        End If
                    End If
                    ViewFigText(gr)
                ' Rectangles and diamonds: submode 32 uses the polygon, and other submodes use
                ' m_Rect rounded to whole units.
                Case 6
                    gr.SmoothingMode = SmoothingMode.AntiAlias
                    If m_bFillYN = False Then
                        Dim drawPen As Pen = New Pen(tmpColor, CType(newThick, Single))
                        drawPen.LineJoin = LineJoin.Round
                        If m_nLineShape Then
                            drawPen.DashStyle = DashStyle.Custom
                            drawPen.DashPattern = GetDashPattern()
                        Else
                            drawPen.DashStyle = CType(m_nLineShape, DashStyle)
                        End If
                        If m_nSubMode = 32 Then
                            gr.DrawPolygon(drawPen, m_Points)
                        Else
                            ConsoleWriteLine("RECT_MODE Daw rect = {0}", m_Rect)
                            gr.DrawRectangle(drawPen, Rectangle.Round(m_Rect))
                        End If
                        drawPen.Dispose()
                    Else
                        Dim br As New SolidBrush(tmpColor)
                        If m_nSubMode = 32 Then
                            gr.FillPolygon(br, m_Points)
                        Else
                            gr.FillRectangle(br, m_Rect)
                        End If
                        br.Dispose()
                        If tmpColor.A < 255 Then
                            tmpColor = Color.FromArgb(255, tmpColor.R, tmpColor.G, tmpColor.B)
                            Dim drawPen As Pen = New Pen(tmpColor, CType(newThick, Single))
                            drawPen.LineJoin = LineJoin.Round
                            drawPen.DashStyle = CType(m_nLineShape, DashStyle)
                            If m_nSubMode = 32 Then
                                gr.DrawPolygon(drawPen, m_Points)
                            Else
                                gr.DrawRectangle(drawPen, Rectangle.Round(m_Rect))
                            End If
                            drawPen.Dispose()
                        End If
                    End If
                    ViewFigText(gr)

                ' Triangles use m_nThick directly as the pen width, not GetRealThick, and a filled
                ' triangle gets no extra outline.
                Case 7
                    gr.SmoothingMode = SmoothingMode.AntiAlias
                    If m_bFillYN = False Then
                        Dim drawPen As Pen = New Pen(tmpColor, m_nThick)
                        drawPen.LineJoin = LineJoin.Round
                        If m_nLineShape Then
                            drawPen.DashStyle = DashStyle.Custom
                            drawPen.DashPattern = GetDashPattern()
                        Else
                            drawPen.DashStyle = CType(m_nLineShape, DashStyle)
                        End If
                        gr.DrawPolygon(drawPen, m_Points)
                        drawPen.Dispose()
                    Else
                        Dim br As New SolidBrush(tmpColor)
                        gr.FillPolygon(br, m_Points)
                        br.Dispose()
                    End If
                    ViewFigText(gr)

                Case 9, 10, 11
                    ' Text is rendered into an image at m_Rect's size. m_Rect, m_ptStart and
                    ' m_ptEnd are then snapped to that image's size, so the selection frame
                    ' matches what is shown.
                    If Not m_bDrawText Then Exit Select
                    gr.SmoothingMode = SmoothingMode.AntiAlias
                    Dim rtbText As TransparentRichTextBox
                    rtbText = New TransparentRichTextBox
                    rtbText.BorderStyle = BorderStyle.None
                    rtbText.Text = m_text
                    rtbText.ForeColor = m_Color
                    rtbText.SelectAll()
                    rtbText.SelectionAlignment = CType(m_Align, HorizontalAlignment)
                    ' The style comes from FontStyleByFontName, and the size is in points.
                    rtbText.Font = New Font(m_FontName, Convert.ToSingle(m_FontSize), FontStyleByFontName(m_FontName), GraphicsUnit.Point, 0)
                    Dim tmpSize As SizeF = m_Rect.Size
                    ' With a zero-size rectangle no new image is rendered and the previous m_Img
                    ' is drawn.
                    If tmpSize.Width = 0 Or m_Rect.Size.Height = 0 Then GoTo End_Label
                    ' DrawRTB gives a new bitmap, which replaces the previous m_Img.
                    If m_Img IsNot Nothing Then m_Img.Dispose()
                    m_Img = rtbText.DrawRTB(m_Rect.Size, False)
                    ' Example: a 200x40 rectangle whose rendering comes back 198x38 is snapped to
                    ' 198x38, and the end point follows.
                    m_Rect.Size = m_Img.Size
                    m_ptStart.X = m_Rect.Left
                    m_ptStart.Y = m_Rect.Top
                    m_ptEnd.X = m_Rect.Right
                    m_ptEnd.Y = m_Rect.Bottom
End_Label:
                    rtbText.Dispose()
                    rtbText = Nothing
                    ' The image is stretched from its full pixel bounds into m_Rect.
                    gr.DrawImage(m_Img, m_Rect, m_Img.GetBounds(GraphicsUnit.Pixel), GraphicsUnit.Pixel)
                Case 12
                    ' Eraser marks are drawn without antialiasing, so every touched pixel is
                    ' exactly mTransColor with no blended edge.
                    gr.SmoothingMode = SmoothingMode.Default
                    Select Case m_nSubMode
                        Case 42, 43, 44
                            Dim drawPen As Pen = New Pen(GlobalVars.mTransColor, CType(m_nEraserThick, Single))
                            drawPen.DashStyle = DashStyle.Solid
                            drawPen.StartCap = LineCap.Round
                            drawPen.EndCap = LineCap.Round
                            drawPen.LineJoin = LineJoin.Round
                            ' The eraser line runs between the two end points, not through
                            ' m_Points.
                            gr.DrawLine(drawPen, m_ptStart, m_ptEnd)
                            drawPen.Dispose()
                        Case 45
                            Dim br As New SolidBrush(GlobalVars.mTransColor)
                            ' Submode 45 fills the whole rectangle with GlobalVars.mTransColor.
                            gr.FillRectangle(br, m_Rect)
                            br.Dispose()
                    End Select
                ' The image is stretched into m_Rect, so m_Rect's proportions decide its shape.
                Case 18
                    gr.DrawImage(m_Img, m_Rect)
                ' Mode 22 draws nothing here.
                Case 22

                ' Curves use m_nThick directly as the pen width, with flat caps.
                Case 8
                    gr.SmoothingMode = SmoothingMode.AntiAlias
                    Dim drawPen As Pen = New Pen(tmpColor, m_nThick)
                    If m_nLineShape Then
                        drawPen.DashStyle = DashStyle.Custom
                        drawPen.DashPattern = GetDashPattern()
                    Else
                        drawPen.DashStyle = CType(m_nLineShape, DashStyle)
                    End If
                    drawPen.StartCap = LineCap.Flat
                    drawPen.EndCap = LineCap.Flat
                    drawPen.LineJoin = LineJoin.Round
                    Select Case m_nSubMode
                        Case 50
                            ' A tension of 0.1 keeps the curve close to straight segments between
                            ' the points.
                            gr.DrawClosedCurve(drawPen, m_Points, 0.1F, FillMode.Winding)
                        Case Else
                            ' An open curve through m_Points for the three-point submodes.
                            gr.DrawCurve(drawPen, m_Points, 0.1F)
                    End Select
                    drawPen.Dispose()
            End Select
        End If
        ' Text uses m_Rect grown by 10 on each side instead of the thickness-based selection
        ' rectangle.
        If bSelectLineInclude Then
            ' Eraser marks never get a frame.
            If m_bSelected = True And Not (m_nMode = 12) Then
                Dim rect As RectangleF = RectangleF.Empty
                If m_nMode = 9 Then
                    ' Example: m_Rect 100x20 at (50,40) gives a frame at (40,30), 120x40.
                    rect = New RectangleF(m_Rect.X - 10, m_Rect.Y - 10, m_Rect.Width + 20, m_Rect.Height + 20)
                    ' For text, SetEditPoint builds its own frame from m_Rect, so the rectangle
                    ' passed here is replaced inside it.
                    SetEditPoint(m_Rect, bRotateInclude)
                Else
                    rect = GetSelectRect()
                    SetEditPoint(rect, bRotateInclude)
                End If

                ' Pen width and handle size are divided by the current scale, so they come out
                ' about one device pixel after ScaleTransform. Example: Org 1024, Cur 512 gives
                ' scale 0.5 and pen width 2.
                Dim contourPen As Pen = New Pen(Color.Black, CType(m_WorkAreaOrg.Width / m_WorkAreaCur.Width, Single))
                If m_bDrawText = True Then
                    contourPen.DashStyle = DashStyle.Solid
                Else
                    contourPen.DashStyle = DashStyle.Dash
                    contourPen.Color = Color.FromArgb(102, 110, 121)
                    contourPen.DashPattern = New Single() {10.0F, 5.0F}
                End If
                ' The frame is drawn on whole-unit coordinates.
                gr.DrawRectangle(contourPen, Rectangle.Round(rect))
                ' Text figures get a frame but no handles or rotate line.
                If Not m_nMode = 9 And Not m_nSubMode = 9 Then
                    If bRotateInclude Then
                        ' The rotate line joins the top-middle handle to the rotate handle.
                        gr.DrawLine(contourPen, m_ptEdit(0), m_ptEdit(8))
                    End If
                    ' Handle outlines use a fixed 2-unit pen which, unlike the frame pen, is not
                    ' divided by the scale.
                    Dim contourPen2 As Pen = New Pen(Brushes.Black, CType(2, Single))
                    ' When bRotateInclude is False the array has 8 entries, so the last index is
                    ' the top-left corner handle, which is then drawn even for images.
                    For i As Integer = 0 To m_ptEdit.Length - 1
                        Dim myRect As RectangleF
                        ' The last handle is always drawn. For images the odd-numbered handles,
                        ' which are the corners, are skipped.
                        If i = m_ptEdit.Length - 1 Then
                            ' The handle diameter is 6 stored units divided by the scale. Example:
                            ' Org 1024 and Cur 512 give 12, shown as 6.
                            myRect = CUtil.GetRectFromPoint(m_ptEdit(i), CType(SELECT_EDIT_R * 2 * m_WorkAreaOrg.Width / m_WorkAreaCur.Width, Single))
                            ' Handles are outlined in black and filled yellow-green.
                            gr.DrawEllipse(contourPen2, myRect)
                            gr.FillEllipse(Brushes.GreenYellow, myRect)
                        ElseIf Not ((m_nMode = 18 Or m_nSubMode = 18) And i Mod 2 <> 0) Then
                            myRect = CUtil.GetRectFromPoint(m_ptEdit(i), CType(SELECT_EDIT_R * 2 * m_WorkAreaOrg.Width / m_WorkAreaCur.Width, Single))
                            gr.DrawEllipse(contourPen2, myRect)
                            gr.FillEllipse(Brushes.GreenYellow, myRect)
                        End If
                    Next
                    contourPen2.Dispose()
                End If

                contourPen.Dispose()

            End If
        End If
        ' ResetTransform sets the identity matrix, which also drops any transform the caller had
        ' set before this call.
        If m_WorkAreaCur <> m_WorkAreaOrg Or m_dFigAngle <> 0 Then
            gr.ResetTransform()
        End If
    End Sub
    ''' <summary>
    ''' Draws the selection halo for strokes, in the same quick or full mode the stroke itself uses.
    ''' </summary>
    Public Sub DrawFigureOutLine(ByVal gr As Graphics, ByVal _thick As Double, ByVal bQuickMode As Boolean)
        Dim drawPen As Pen = Nothing

        If m_nMode <> 18 Then
            ' 3 units wider than the figure pen, with round caps and joins so the halo follows the
            ' stroke's ends.
            drawPen = New Pen(Color.FromArgb(255, 32, 149, 252), CType(_thick + 3, Single))
            drawPen.StartCap = LineCap.Round
            drawPen.EndCap = LineCap.Round
            drawPen.LineJoin = LineJoin.Round
        Else
            drawPen = New Pen(Color.FromArgb(255, 32, 149, 252), CType(3, Single))
        End If

        gr.SmoothingMode = SmoothingMode.AntiAlias
        Select Case m_nMode
            Case 90, 92
                m_Stroke.DrawNormal(gr, drawPen)
            Case 91
                If bQuickMode Then
                    m_Stroke.DrawNormal(gr, drawPen)
                Else
                    m_Stroke.Draw(gr, drawPen)
                End If
        End Select
        drawPen.Dispose()
    End Sub
    ''' <summary>
    ''' Length of the first segment times a factor that steps up with length. Example: 200 units
    ''' gives 1.8, and 600 gives 6.6.
    ''' </summary>
    Public Function GetArrowLen() As Double
        Dim nLen As Double = CUtil.GetLenBetPoints(m_Points(0), m_Points(1))
        If nLen < 100 Then
            Return (nLen * 0.008)
        ElseIf nLen < 300 Then
            Return (nLen * 0.009)
        ElseIf nLen < 500 Then
            Return (nLen * 0.01)
        Else
            Return (nLen * 0.011)
        End If
    End Function
    ''' <summary>
    ''' Modes 21 and 22 get no rotate handle.
    ''' </summary>
    Public Sub SetEditPoint(ByVal rt1 As RectangleF)
        If m_nMode = 21 Or m_nMode = 22 Then
            SetEditPoint(rt1, False)
        Else
            SetEditPoint(rt1, True)
        End If
    End Sub
    ''' <summary>
    ''' Handle order runs clockwise from top-middle: 0 top-middle, 1 top-right, 2 right-middle, 3
    ''' bottom-right, 4 bottom-middle, 5 bottom-left, 6 left-middle, 7 top-left. Index 8 is the
    ''' rotate handle SELECT_ROTATE_POINT above the top edge. Without rotation the array is cut to 8
    ''' entries, so index 8 must not be read afterwards.
    ''' </summary>
    Public Sub SetEditPoint(ByVal rt1 As RectangleF, ByVal bRotateInclude As Boolean)
        ' Without rotation the array is always reallocated to 8 entries; with rotation it is
        ' reallocated only when shorter than 9. Every position is rewritten below, so nothing
        ' depends on the old contents.
        If Not bRotateInclude Then
            ReDim m_ptEdit(7)
        ElseIf m_ptEdit.Length < 9 Then
            ReDim m_ptEdit(8)
        End If
        ' Text ignores rt1 and builds the frame from m_Rect, shifted up and left by 10 and widened
        ' by TEXTRANGE.
        If m_nMode = 9 Then
            ' Example: m_Rect at (50,40), 100x20, gives a frame at (40,30) that is 100 + TEXTRANGE
            ' wide and 20 + TEXTRANGE high.
            rt1 = New RectangleF(m_Rect.X - 10, m_Rect.Y - 10, m_Rect.Width + TEXTRANGE, m_Rect.Height + TEXTRANGE)
        End If
        m_ptEdit(0).X = rt1.X + (rt1.Width / 2)
        m_ptEdit(0).Y = rt1.Y
        m_ptEdit(1).X = rt1.Right
        m_ptEdit(1).Y = rt1.Y
        m_ptEdit(2).X = rt1.Right
        m_ptEdit(2).Y = rt1.Y + (rt1.Height / 2)
        m_ptEdit(3).X = rt1.Right
        m_ptEdit(3).Y = rt1.Bottom
        m_ptEdit(4).X = rt1.X + (rt1.Width / 2)
        m_ptEdit(4).Y = rt1.Bottom
        m_ptEdit(5).X = rt1.X
        m_ptEdit(5).Y = rt1.Bottom
        m_ptEdit(6).X = rt1.X
        m_ptEdit(6).Y = rt1.Y + (rt1.Height / 2)
        m_ptEdit(7).X = rt1.X
        m_ptEdit(7).Y = rt1.Top
        If bRotateInclude Then
            m_ptEdit(8).X = rt1.X + (rt1.Width / 2)
            m_ptEdit(8).Y = rt1.Top - SELECT_ROTATE_POINT
        End If
    End Sub
    ''' <summary>
    ''' Each figure starts with a random ID and order key from GetRandomFigureID.
    ''' </summary>
    Public Sub New()
        ' Defaults: Arial 14, eraser width 10, fully opaque, unselected, left aligned, and no
        ' points counted.
        m_nPointCnt = 0
        m_FontName = "Arial"
        m_FontSize = 14
        m_nEraserThick = 10
        m_bSelected = False
        m_nAlpha = 255
        ' Two separate calls, so the ID and the order key are drawn independently.
        m_ObjSeq = GetRandomFigureID
        m_orderKey = CType(GetRandomFigureID, Integer)
        m_bSaveImgThick = False
        m_Align = 0
    End Sub
    ''' <summary>
    ''' Fields are read in OnDeserialization, once the whole object graph, including m_Stroke and
    ''' m_Img, is complete. Defaults here cover anything the stream lacks; m_ObjSeq is always a new
    ''' random ID.
    ''' </summary>
    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' The info is only kept here; reading waits for OnDeserialization.
        m_Info = info
        m_nPointCnt = 0
        m_FontName = "Arial"
        m_FontSize = 14
        m_nEraserThick = 10
        m_bSelected = False
        m_nAlpha = 255
        m_ObjSeq = GetRandomFigureID
        m_orderKey = CType(GetRandomFigureID, Integer)
        m_bSaveImgThick = False
    End Sub
    ''' <summary>
    ''' Keys must match OnDeserialization. The text (m_text) goes under szInput. m_WorkAreaCur,
    ''' m_WorkAreaRatio, m_ObjSeq, m_orderKey, m_bShared and selection state are not written.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal cotext As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' These keys are the contract with OnDeserialization; renaming one stops earlier saved
        ' data from loading that field.
        info.AddValue("Mode", m_nMode)
        info.AddValue("SubMode", m_nSubMode)
        info.AddValue("Rect", m_Rect)
        ' Points and the end points are written as floating-point types; OnDeserialization also
        ' accepts integer versions.
        info.AddValue("Points", m_Points)
        info.AddValue("ptStart", m_ptStart)
        info.AddValue("ptEnd", m_ptEnd)
        info.AddValue("LineShape", m_nLineShape)
        info.AddValue("m_nThick", m_nThick)
        info.AddValue("Color", m_Color)
        info.AddValue("FillYN", m_bFillYN)
        info.AddValue("PointCnt", m_nPointCnt)
        info.AddValue("szInput", m_text)
        info.AddValue("FontName", m_FontName)
        info.AddValue("FontSize", m_FontSize)
        info.AddValue("EraserThick", m_nEraserThick)
        ' The image object goes into the stream as it is; m_Img may be Nothing.
        info.AddValue("Image", m_Img)
        info.AddValue("StartAngle", m_nStartAngle)
        info.AddValue("SweepAngle", m_nSweepAngle)
        info.AddValue("FigAngle", m_dFigAngle)
        info.AddValue("WorkAreaOrg", m_WorkAreaOrg)
        info.AddValue("Alpha", m_nAlpha)
        info.AddValue("Align", m_Align)
        'for Stroke
        info.AddValue("Stroke", m_Stroke)

    End Sub
    ''' <summary>
    ''' Runs after the whole object graph is rebuilt, and reads every key that GetObjectData writes.
    ''' </summary>
    Public Sub OnDeserialization(ByVal sender As Object) Implements System.Runtime.Serialization.IDeserializationCallback.OnDeserialization
        Try
            ' A failure on any field stops the load there; fields not yet read keep the
            ' constructor values.
            m_nMode = CType(m_Info.GetValue("Mode", GetType(Integer)), Integer)
            m_nSubMode = CType(m_Info.GetValue("SubMode", GetType(Integer)), Integer)

            ' A value stored as an integer Rectangle fails the RectangleF read and is widened in
            ' the catch; the point fields below do the same.
            Try
                m_Rect = CType(m_Info.GetValue("Rect", GetType(System.Drawing.RectangleF)), System.Drawing.RectangleF)
            Catch ex As Exception
                Dim rect As Rectangle = CType(m_Info.GetValue("Rect", GetType(System.Drawing.Rectangle)), System.Drawing.Rectangle)
                m_Rect = CType(rect, Drawing.RectangleF)
            End Try
            Try
                m_Points = CType(m_Info.GetValue("Points", GetType(System.Drawing.PointF())), PointF())
            Catch ex As Exception
                ' Integer points are widened one by one into a new array of the same length.
                Dim pts() As Point = CType(m_Info.GetValue("Points", GetType(System.Drawing.Point())), Point())
                ReDim m_Points(pts.Length - 1)
                For i As Integer = 0 To m_Points.Length - 1
                    m_Points(i) = CType(pts(i), PointF)
                Next
            End Try
            Try
                m_ptStart = CType(m_Info.GetValue("ptStart", GetType(System.Drawing.PointF)), System.Drawing.PointF)
            Catch ex As Exception
                Dim pt As Point = CType(m_Info.GetValue("ptStart", GetType(System.Drawing.Point)), System.Drawing.Point)
                m_ptStart = CType(pt, PointF)
            End Try
            Try
                m_ptEnd = CType(m_Info.GetValue("ptEnd", GetType(System.Drawing.PointF)), System.Drawing.PointF)
            Catch ex As Exception
                Dim pt As Point = CType(m_Info.GetValue("ptEnd", GetType(System.Drawing.Point)), System.Drawing.Point)
                m_ptEnd = CType(pt, PointF)
            End Try
            m_nLineShape = CType(m_Info.GetValue("LineShape", GetType(Integer)), Integer)
            ' Thickness is read as Integer, so a fractional value is rounded to a whole number.
            m_nThick = CType(m_Info.GetValue("m_nThick", GetType(Integer)), Single)
            m_Color = CType(m_Info.GetValue("Color", GetType(System.Drawing.Color)), System.Drawing.Color)
            m_bFillYN = CType(m_Info.GetValue("FillYN", GetType(Boolean)), Boolean)
            m_nPointCnt = CType(m_Info.GetValue("PointCnt", GetType(Integer)), Integer)
            m_text = CType(m_Info.GetValue("szInput", GetType(String)), String)
            m_FontName = CType(m_Info.GetValue("FontName", GetType(String)), String)
            ' Written as Single, read as Double, then narrowed back to Single.
            m_FontSize = CType(m_Info.GetValue("FontSize", GetType(Double)), Single)
            m_nEraserThick = CType(m_Info.GetValue("EraserThick", GetType(Integer)), Integer)
            ' The image comes back as it was stored, including Nothing.
            m_Img = CType(m_Info.GetValue("Image", GetType(System.Drawing.Image)), System.Drawing.Image)
            m_nStartAngle = CType(m_Info.GetValue("StartAngle", GetType(Integer)), Integer)
            m_nSweepAngle = CType(m_Info.GetValue("SweepAngle", GetType(Integer)), Integer)
            m_dFigAngle = CType(m_Info.GetValue("FigAngle", GetType(Double)), Double)
            ' Only Org is restored; m_WorkAreaCur keeps its default until a zoom call sets it.
            m_WorkAreaOrg = CType(m_Info.GetValue("WorkAreaOrg", GetType(Size)), Size)
            m_nAlpha = CType(m_Info.GetValue("Alpha", GetType(Integer)), Integer)
            m_Align = CType(m_Info.GetValue("Align", GetType(Integer)), Integer)
            ' A stored alpha of 0 loads as fully opaque.
            If m_nAlpha = 0 Then m_nAlpha = 255
            ' The stroke is the last field read, so it stays Nothing if any earlier read throws.
            m_Stroke = CType(m_Info.GetValue("Stroke", GetType(CPNFStroke)), CPNFStroke)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stroke figures describe themselves through m_Stroke; every other mode returns an empty
    ''' string.
    ''' </summary>
    Public Function GetInfo() As String
        Dim rtnStr As String = ""
        Select Case Me.m_nMode
            Case 90, 91, 92
                rtnStr = m_Stroke.GetInfo
        End Select
        Return rtnStr
    End Function

    ''' <summary>
    ''' The rectangle is rebuilt because the stroke's bounds change.
    ''' </summary>
    Public Sub SplitOverIdx(ByVal sIdx As Integer)
        m_Stroke.SplitOverIdx(sIdx)
        MakeFigure()
    End Sub
    ''' <summary>
    ''' Counterpart of SplitOverIdx: the stroke splits first, then MakeFigure rebuilds the
    ''' rectangle.
    ''' </summary>
    Public Sub SplitUnderIdx(ByVal sIdx As Integer)
        m_Stroke.SplitUnderIdx(sIdx)
        MakeFigure()
    End Sub
    ''' <summary>
    ''' Items fromIdx to toIdx are copied, and toIdx is clamped to the last item; existing items are
    ''' cleared first. m_Rect, m_ptStart and m_ptEnd are not updated here.
    ''' </summary>
    Public Sub CopyStroke(ByVal srcFg As CFigure, ByVal fromIdx As Integer, ByVal toIdx As Integer)
        Dim tmpPt As PointF
        Dim tmpPress As Integer
        ' Style, angles and work-area sizes are copied, so the piece draws like the source.
        Me.m_nMode = srcFg.m_nMode
        Me.m_nSubMode = srcFg.m_nSubMode
        Me.m_nLineShape = srcFg.m_nLineShape
        Me.m_nThick = srcFg.m_nThick
        Me.m_Color = srcFg.m_Color
        Me.m_nAlpha = srcFg.m_nAlpha
        Me.m_bFillYN = srcFg.m_bFillYN
        ' m_nPointCnt is copied, but m_Points is not.
        Me.m_nPointCnt = srcFg.m_nPointCnt
        Me.m_nEraserThick = srcFg.m_nEraserThick
        Me.m_bSelected = srcFg.m_bSelected
        Me.m_ptEdit = srcFg.m_ptEdit.Clone
        Me.m_nStartAngle = srcFg.m_nStartAngle
        Me.m_nSweepAngle = srcFg.m_nSweepAngle
        Me.m_dFigAngle = srcFg.m_dFigAngle
        Me.m_WorkAreaCur = srcFg.m_WorkAreaCur
        Me.m_WorkAreaOrg = srcFg.m_WorkAreaOrg
        Me.m_bShared = srcFg.m_bShared
        'Stroke Setting
        If Not Me.m_Stroke Is Nothing Then
            ' An existing stroke is reused with its items cleared; otherwise a new one is made.
            Me.m_Stroke.m_ItemList.Clear()
        Else
            Me.m_Stroke = New CPNFStroke
        End If
        ' srcFg.m_Stroke must be assigned.
        Me.m_Stroke.m_nSubMode = srcFg.m_Stroke.m_nSubMode
        Dim cnt As Integer = srcFg.m_Stroke.m_ItemList.Count
        ' Example: with 10 items, toIdx 15 copies up to index 9. A fromIdx above toIdx copies
        ' nothing.
        If toIdx > srcFg.m_Stroke.m_ItemList.Count - 1 Then toIdx = srcFg.m_Stroke.m_ItemList.Count - 1
        For i As Integer = fromIdx To toIdx
            srcFg.m_Stroke.GetItem(i, tmpPt, tmpPress)
            ' Items are read from the source by index and appended in order.
            Me.m_Stroke.AddItem(tmpPt, tmpPress)
        Next
    End Sub
    ''' <summary>
    ''' Bakes the pending rotation into the stroke points and clears the angle.
    ''' </summary>
    Public Sub MakeStrokeRotateZero()
        Select Case Me.m_nMode
            Case 90, 91, 92
                If Me.m_dFigAngle <> 0 Then
                    ' Mode 59 with zero deltas applies only the rotation; the centre is read
                    ' before the angle is cleared.
                    m_Stroke.Move2(59, 0, 0, 0, 0, Me.m_dFigAngle, GetCenterPoint(), 0)
                    Me.m_dFigAngle = 0
                End If
        End Select
    End Sub

    ''' <summary>
    ''' A figure whose start equals its end, such as a click without a drag, is not finished.
    ''' </summary>
    Public Function IsFinalized() As Boolean
        ' The points are compared as exact floating-point values.
        If m_ptStart = m_ptEnd Then
            Return False
        End If
        Return True
    End Function

End Class
