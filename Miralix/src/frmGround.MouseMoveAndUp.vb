' Handles pointer movement and release on the drawing surface. While a drag is active,
' picMainDoMouseMove picks its work by m_nMode (and by m_nSubMode for erasers and editing).
' Depending on the mode, it adds points to the current stroke and redraws it, builds eraser cut
' paths, moves selected figures, or draws a selection rectangle. When no drag is active, it only
' sets resize and rotate cursors. Mouse-up events from the three picture boxes pass through
' picMain_MouseUp and the three-argument picMainDoMouseUp, which drops some pen calibration cases
' before calling the four-argument overload. ForceUp and StreamForceUp end a drag from code, and
' all of these share m_bDrag, m_nMode, m_nSubMode, m_ptMouseMove, m_ptMouseDown and renderIdx.
Option Strict Off
Option Explicit On

Imports PenRecognize
Imports TalreLor.CUtil
Imports Evernote.EDAM.Type
Imports Microsoft.StylusInput
Imports Microsoft.StylusInput.PluginData
Imports System.Runtime.InteropServices


Partial Public Class frmGround
    Inherits System.Windows.Forms.Form

#Region "Interface vars"

#End Region


#Region "Global Var for Draw"







#End Region


#Region " PenMouseMove * MouseUp "

    ''' <summary>
    ''' Takes one pointer sample in surface coordinates, with Press as the raw pen pressure. Any
    ''' exception is swallowed by the outer Catch, so a failing step leaves any fields already
    ''' changed in this call as they are.
    ''' </summary>
    Public Sub picMainDoMouseMove(ByVal e As PointF, ByVal btn As Integer, ByVal Press As Integer, ByVal bCtrlKey As Boolean)

        Try
            ' The move is ignored while importing or networking, for a stream connection of user
            ' type 17 that is not unlocked, and for the broadcast panel when no stream is
            ' connected.
            If bImporting Then Exit Sub
            If m_bStartNetworking Then Exit Sub
            If m_bStreamConnect AndAlso frmMDI.GetUserType = 17 And Not m_bStreamUnLock Then Return
            If Not m_bStreamConnect AndAlso nCurrentNotePanel = Select_Collection.BroadCast Then Exit Sub


            ' Samples only change drawing state while a drag is in progress; otherwise only the
            ' hover cursor is updated below.
            If m_bDrag Then
                ' The pressure sent in the stream packet at the end; modes that do not set it send
                ' 0.
                Dim nPenPress As Single = 0

                Select Case m_nMode
                    Case Select_Collection.Brush_Mode
                        Dim ptMouseMoveOld As PointF = m_ptMouseMove
                        m_ptMouseMove.X = e.X
                        m_ptMouseMove.Y = e.Y
                        If bPenConnect Then
                            nPenPress = Press
                        Else
                            ' Without a pen, mouse input is treated as full pressure.
                            nPenPress = 1000
                        End If
                        ' Averages with the previous sample to smooth pressure, then clamps it to
                        ' 50..1000. For example, a previous 400 and a raw 800 give 600, and a raw
                        ' 20 after 40 gives 30, which is raised to 50.
                        nPenPress = (nPenPress + m_nPressOld) / 2
                        If nPenPress > 1000 Then nPenPress = 1000
                        If nPenPress < 50 Then nPenPress = 50
                        m_Stroke.AddItem(m_ptMouseMove, nPenPress)
                        m_nPressOld = nPenPress
                        ' renderIdx counts render steps of the current stroke; ForceUp uses it to
                        ' choose a plain render for strokes with fewer than four steps.
                        renderIdx += 1
                        bRending = True
                        Call DoRenderBrush(False)

                    Case Select_Collection.PenMode
                        m_ptMouseMove.X = e.X
                        m_ptMouseMove.Y = e.Y
                        m_Stroke.AddItem(m_ptMouseMove, Press)

                        renderIdx += 1
                        bRending = True

                        DoRender()
                        nPenPress = Press

                    Case Select_Collection.HpenClass
                        m_ptMouseMove.X = e.X
                        m_ptMouseMove.Y = e.Y
                        m_Stroke.AddItem(m_ptMouseMove, Press)
                        renderIdx += 1
                        bRending = True

                        DoRenderHPen()
                        nPenPress = Press

                    ' Picture mode only tracks the pointer; nothing is drawn here.
                    Case Select_Collection.PictureMode
                        m_ptMouseMove.X = e.X
                        m_ptMouseMove.Y = e.Y

                    Case Select_Collection.HandWriteMode
                        m_ptMouseMove.X = e.X
                        m_ptMouseMove.Y = e.Y

                        ' Ink is added and drawn straight onto picSub only when m_bPen is set. The
                        ' Graphics object is created and disposed on every sample.
                        If m_bPen Then
                            m_InkStroke.AddItem(m_ptMouseMove, Press)
                            Using grSub As Graphics = picSub.CreateGraphics
                                m_InkStroke.DrawNormal(grSub, (m_DrawPen))
                            End Using
                        End If

                    ' For all four shape modes, the pointer becomes the figure's end point, the
                    ' figure is rebuilt from its start and this end, and the whole of picSub is
                    ' repainted.
                    Case Select_Collection.Rectangle_Semi_Mode, _
                         Select_Collection.Ellipse_Semi_Mode, _
                         Select_Collection.Triangle_Semi_Mode, _
                         Select_Collection.Lines_Semi_Mode


                        If m_nMode = Select_Collection.Lines_Semi_Mode Then
                            m_ShapeFig.m_ptEnd = e
                            m_ShapeFig.MakeFigure()
                            picSub.Invalidate()
                        Else
                            m_ShapeFig.m_ptEnd = e
                            m_ShapeFig.MakeFigure()
                            picSub.Invalidate()
                        End If

                    Case Select_Collection.Eraser_Figure_Mode

                        ' ptFrom is the new pointer position and ptGoTo the previous one, so each
                        ' eraser segment runs from the old point to the new one.
                        Dim ptFrom As New PointF(e.X, e.Y)
                        Dim ptGoTo As New PointF(m_ptMouseMove.X, m_ptMouseMove.Y)

                        Select Case m_nSubMode


                            ' The large eraser draws a sky-blue trace and only records cut points
                            ' near figures. If either end lies inside m_FigAllRect, only the new
                            ' point is added. Otherwise the segment is added only if its bounding
                            ' box touches m_FigAllRect.
                            Case Select_Collection.EraserL

                                Dim rectInvalidate As Rectangle = Rectangle.Round(GetRegularRectFromPoint(ptGoTo, ptFrom))

                                m_GrLayer.DrawLine(Pens.SkyBlue, ptGoTo, ptFrom)
                                rectInvalidate.Inflate(5, 5)
                                picMain.Invalidate(rectInvalidate)


                                ' A zero-length move adds nothing, and m_ptMouseMove already
                                ' equals the point.
                                If m_ptMouseMove = ptFrom Then Return

                                If m_FigAllRect.Contains(ptFrom) Or m_FigAllRect.Contains(m_ptMouseMove) Then
                                    m_ErsrCutArr.Add(ptFrom)

                                Else

                                    Dim rectMove As RectangleF = GetRegularRectFromPoint(m_ptMouseMove, ptFrom)

                                    ' A horizontal or vertical segment has a zero-size box, which
                                    ' IntersectsWith never reports as touching. Widening it to 1
                                    ' lets a segment from (10,20) to (30,20) still hit the
                                    ' figures.
                                    If rectMove.Width = 0 Then
                                        rectMove.Width = 1
                                    End If

                                    If rectMove.Height = 0 Then
                                        rectMove.Height = 1
                                    End If

                                    If m_FigAllRect.IntersectsWith(rectMove) Then

                                        ' The previous point starts the path, or is appended only
                                        ' if it differs from the last recorded point, so the cut
                                        ' path has no consecutive duplicates from this step.
                                        If m_ErsrCutArr.Count = 0 Then
                                            m_ErsrCutArr.Add(m_ptMouseMove)

                                        Else
                                            Dim ptk As PointF
                                            ptk = m_ErsrCutArr.Item(m_ErsrCutArr.Count - 1)
                                            If m_ptMouseMove <> ptk Then
                                                m_ErsrCutArr.Add(m_ptMouseMove)
                                            End If

                                        End If
                                        m_ErsrCutArr.Add(ptFrom)

                                    End If

                                End If
                                m_ptMouseMove = ptFrom


                            ' Moves that round to the same pixel are skipped; for example,
                            ' (10.2,5.4) and (10.4,5.1) both round to (10,5).
                            Case Select_Collection.EraserXS, Select_Collection.EraserXL, Select_Collection.EraserXXL
                                If System.Drawing.Point.Round(ptFrom) = System.Drawing.Point.Round(ptGoTo) Then
                                    ConsoleWriteLine("ERASER Ignore same point {0}", ptFrom)
                                    Return
                                End If

                                m_GrLayer.DrawLine(Me.m_DrawPen, ptGoTo, ptFrom)

                                Dim rectInvalidate As Rectangle = Rectangle.Round(GetRegularRectFromPoint(ptGoTo, ptFrom))
                                ' The repaint area is padded by the pen width plus 5 on each side,
                                ' so the thick eraser line is fully covered.
                                rectInvalidate.Inflate(CInt(m_DrawPen.Width + 5), CInt(m_DrawPen.Width + 5))
                                picMain.Invalidate(rectInvalidate)

                                m_ErsrCutArr.Add(ptFrom)
                                renderIdx += 1

                                ' The cut is applied to FigureL every fourth step rather than on
                                ' each sample. The path is then reseeded with the last segment,
                                ' because m_ptMouseMove still holds the previous point here, so
                                ' the next batch joins on without a gap.
                                If renderIdx Mod 4 = 0 Then
                                    Call DoEraserCut2(FigureL, m_nEraserCursorWidth)
                                    m_ErsrCutArr.Clear()
                                    m_ErsrCutArr.Add(m_ptMouseMove)
                                    m_ErsrCutArr.Add(ptFrom)

                                End If
                                m_ptMouseMove = ptFrom

                            ' The free eraser only acts when IsFigOver finds a figure under the
                            ' new point. It then sets the down, move and up points to the segment
                            ' ends before calling SetFigureList(False).
                            Case Select_Collection.FreeEraserS, Select_Collection.FreeEraserM, Select_Collection.FreeEraserL

                                Dim FigCatch As CFigure = IsFigOver(ptFrom)
                                If FigCatch IsNot Nothing Then

                                    m_ptMouseDown = m_ptMouseMove
                                    m_ptMouseMove = ptFrom
                                    m_ptMouseUp = ptFrom


                                    Call SetFigureList(False)
                                    ' The repaint box is padded by m_nEraserThick*20+20 on every
                                    ' side. For example, thickness 1 with down (100,100) and move
                                    ' (110,105) gives x 60, y 60, width 90 and height 85.
                                    Dim rectInvalidate As New Rectangle(CInt(Math.Min(m_ptMouseDown.X, m_ptMouseMove.X) - m_nEraserThick * 20 - 20), _
                                                                        CInt(Math.Min(m_ptMouseDown.Y, m_ptMouseMove.Y) - m_nEraserThick * 20 - 20), _
                                                                        CInt(Math.Abs(m_ptMouseMove.X - m_ptMouseDown.X) + m_nEraserThick * 40 + 40), _
                                                                        CInt(Math.Abs(m_ptMouseMove.Y - m_ptMouseDown.Y) + m_nEraserThick * 40 + 40))

                                    picMain.Invalidate(rectInvalidate)
                                    ' Records that at least one figure was hit during this drag.
                                    m_bFreeEraseOK = True
                                Else
                                    m_ptMouseMove = ptFrom


                                End If

                            ' A reversible frame is erased by drawing it again, so the old frame
                            ' is redrawn first, then resized and drawn at the new size. Width and
                            ' height go negative when dragging up or left.
                            Case Select_Collection.Eraser_Select_Mode

                                ControlPaint.DrawReversibleFrame(Me.RectangleToScreen(m_rectMouseMove), Color.White, FrameStyle.Dashed)
                                m_rectMouseMove.Width = CInt(e.X - m_ptMouseDown.X)
                                m_rectMouseMove.Height = CInt(e.Y - m_ptMouseDown.Y)
                                ControlPaint.DrawReversibleFrame(Me.RectangleToScreen(m_rectMouseMove), Color.White, FrameStyle.Dashed)

                        End Select


                    Case Select_Collection.EditMode

                        ' Edit mode works in whole pixels; the fractional pointer is rounded
                        ' before it is compared with the last point.
                        Dim ptp As New Point
                        ptp.X = CInt(e.X)
                        ptp.Y = CInt(e.Y)
                        Dim ptFrom As PointF = ptp
                        Dim ptGoto As PointF = m_ptMouseMove
                        m_bDrag = True
                        If m_ptMouseMove = ptp Then Exit Select

                        ' Each moved segment is kept in m_EditPath as well as drawn on the edit
                        ' layer, so the path holds the full traced outline.
                        m_EditPath.AddLine(ptGoto, ptFrom)

                        Dim rectInvalidate As Rectangle = Rectangle.Round(GetRegularRectFromPoint(m_ptMouseMove, ptp))

                        m_EditLayer.DrawLine(m_DrawPen, ptGoto, ptFrom)

                        rectInvalidate.Inflate(5, 5)

                        picEditLayer.Invalidate(rectInvalidate)
                        m_ptMouseMove = ptp

                    ' Shape editing has three cases: a group is selected, single figures are
                    ' selected, or nothing is selected and a selection rectangle is dragged.
                    Case Select_Collection.Shape_Edit_Mode

                        Dim ptp As New PointF
                        ptp.X = e.X
                        ptp.Y = e.Y
                        Dim bMoveOK As Boolean = True

                        If m_GroupFig.IsExistGroup() Then
                            Select Case m_nSubMode
                                Case Select_Collection.FromInsideTF
                                    ' While a text box (RTB) is open, dragging from inside a
                                    ' group's text frame is ignored, and the stream send is
                                    ' skipped too.
                                    If RTB IsNot Nothing Then Exit Sub
                                    picMain.Cursor = Cursors.SizeAll
                            End Select

                            m_ptMouseMove.X = e.X
                            m_ptMouseMove.Y = e.Y

                            picMain.Invalidate()
                            picEditLayer.Invalidate()
                            Exit Select
                        ElseIf m_SelFig IsNot Nothing And m_SelFig.Count > 0 Then
                            Dim sumInvRegion As Region = New Region()
                            Dim singleInvRegion As Region
                            m_EditLayer.Clear(Color.Transparent)
                            For Each figx As CFigure In m_SelFig
                                If figx.m_GroupParent Is Nothing Then

                                    singleInvRegion = figx.GetInvalidateRegion(m_GrMain)
                                    sumInvRegion.Union(singleInvRegion)
                                    ' MoveFigure applies the operation chosen at hover time in
                                    ' m_nSubMode, using the new point, the previous point and the
                                    ' selection centre. On failure the loop stops and
                                    ' m_ptMouseMove is not advanced, so the next sample measures
                                    ' from the same reference.
                                    If Not figx.MoveFigure(m_nSubMode, ptp, m_ptMouseMove, m_ptSelCenter) Then
                                        ConsoleWriteLine("Cannot draw Single Shape ")
                                        bMoveOK = False
                                        Exit For
                                    Else
                                        figx.ReSizeFigure()

                                    End If
                                    singleInvRegion = figx.GetInvalidateRegion(m_GrMain)
                                    sumInvRegion.Union(singleInvRegion)
                                    ' The preview is drawn from a copy converted to edit-layer
                                    ' coordinates, so the real figure keeps its main-surface
                                    ' coordinates.
                                    Dim tmpFig As New CFigure
                                    figx.CopyTo(tmpFig)
                                    tmpFig.PointToEditLayer(picEditLayer, picMain)
                                    tmpFig.DrawFigure(m_EditLayer, True, picEditLayer, picMain, True, False, True, True)
                                    tmpFig.Dispose()
                                End If
                            Next
                            picMain.Invalidate(sumInvRegion)
                            picEditLayer.Invalidate()
                            sumInvRegion.Dispose()

                            If Not bMoveOK Then Exit Select
                            m_ptMouseMove.X = e.X
                            m_ptMouseMove.Y = e.Y
                        Else

                            ' The rubber band is normalised to a positive size whichever way the
                            ' pointer goes. For example, down (50,50) and pointer (30,80) give X
                            ' 30, width 20, Y 50 and height 30. The union of the old and new
                            ' rectangles is repainted.
                            Dim rectInvalidate As Rectangle = m_rectMouseMove
                            Dim rectInv As Rectangle
                            If e.X > m_ptMouseDown.X Then
                                m_rectMouseMove.Width = CInt(e.X - m_ptMouseDown.X)
                                m_rectMouseMove.X = CInt(m_ptMouseDown.X)
                            Else
                                m_rectMouseMove.Width = CInt(Math.Abs(e.X - m_ptMouseDown.X))
                                m_rectMouseMove.X = CInt(e.X)
                            End If
                            If e.Y > m_ptMouseDown.Y Then
                                m_rectMouseMove.Height = CInt(e.Y - m_ptMouseDown.Y)
                                m_rectMouseMove.Y = CInt(m_ptMouseDown.Y)
                            Else
                                m_rectMouseMove.Height = CInt(Math.Abs(e.Y - m_ptMouseDown.Y))
                                m_rectMouseMove.Y = CInt(e.Y)
                            End If

                            rectInv = Rectangle.Union(rectInvalidate, m_rectMouseMove)

                            m_EditLayer.Clear(Color.Transparent)
                            m_EditLayer.DrawRectangle(m_DrawPen, m_rectMouseMove)
                            rectInv.Inflate(5, 5)
                            picEditLayer.Invalidate(rectInv)

                        End If

                    Case Select_Collection.EQFigCreate
                        m_ptMouseMove.X = e.X
                        m_ptMouseMove.Y = e.Y

                        picMain.Invalidate()

                    ' The insert commands use the same reversible dashed frame as the eraser
                    ' selection to show the area being dragged out.
                    Case Select_Collection.MainMenuInsBox, _
                         Select_Collection.MainMenuInsPicture, _
                         Select_Collection.MainMenuInsText, _
                         Select_Collection.MainMenuInsTable
                        ControlPaint.DrawReversibleFrame(Me.RectangleToScreen(m_rectMouseMove), Color.White, FrameStyle.Dashed)
                        m_rectMouseMove.Width = CInt(e.X - m_ptMouseDown.X)
                        m_rectMouseMove.Height = CInt(e.Y - m_ptMouseDown.Y)
                        ControlPaint.DrawReversibleFrame(Me.RectangleToScreen(m_rectMouseMove), Color.White, FrameStyle.Dashed)

                End Select
                ' During a room connection, pen, highlighter and brush samples are streamed with
                ' code 2 and coordinates scaled by 1000, so 12.5 is sent as 12500, along with the
                ' smoothed or raw pressure.
                If m_bStreamConnect AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION Then
                    If m_nMode = Select_Collection.PenMode Or
                        m_nMode = Select_Collection.HpenClass Or
                        m_nMode = Select_Collection.Brush_Mode Then

                        frmMDI.SendPenList(2, m_nMode, m_nSubMode, 0, New PNFOBJ_Pos(New Point(e.X * 1000, e.Y * 1000)), nPenPress)
                    End If
                    Exit Sub
                End If
            Else
                ' Hovering in the edit modes hit-tests the selection handles. The result stays in
                ' m_nSubMode, and the drag branch passes that value to MoveFigure as the
                ' operation.
                Select Case m_nMode
                    Case Select_Collection.EditMode, Select_Collection.Shape_Edit_Mode

                        Dim ptp As New Point()
                        ptp.X = CInt(e.X)
                        ptp.Y = CInt(e.Y)
                        m_nSubMode = CatchEditFigure(GetEditPoint(ptp))
                        Select Case m_nSubMode
                            Case EditFromSD_Left_Mid, EditFromSD_Right_Mid
                                picMain.Cursor = System.Windows.Forms.Cursors.SizeWE

                                picEditLayer.Cursor = System.Windows.Forms.Cursors.SizeWE
                            Case EditFromSD_Top_Mid, EditFromSD_Down_Mid
                                picMain.Cursor = System.Windows.Forms.Cursors.SizeNS

                                picEditLayer.Cursor = System.Windows.Forms.Cursors.SizeNS
                            Case EditFromSD_Right_Top, EditFromSD_Left_Down
                                picMain.Cursor = System.Windows.Forms.Cursors.SizeNESW

                                picEditLayer.Cursor = System.Windows.Forms.Cursors.SizeNESW
                            Case EditFromSD_Left_Top, EditFromSD_Right_Down

                                picMain.Cursor = System.Windows.Forms.Cursors.SizeNWSE

                                picEditLayer.Cursor = System.Windows.Forms.Cursors.SizeNWSE

                            ' The centre handle shows the rotate cursor; the side and corner
                            ' handles show the matching resize cursor.
                            Case EditFromSD_Center
                                picMain.Cursor = RotateCursor

                                picEditLayer.Cursor = RotateCursor

                            Case EditFromInsideTF
                                picMain.Cursor = Cursors.SizeAll

                                picEditLayer.Cursor = Cursors.SizeAll

                            Case EditAngleDown
                                picMain.Cursor = Cursors.Hand
                                picEditLayer.Cursor = Cursors.Hand

                            Case EditOutside
                                picMain.Cursor = Cursors.Arrow
                                picEditLayer.Cursor = Cursors.Arrow
                            Case 0
                                picMain.Cursor = Cursors.Arrow
                                picEditLayer.Cursor = Cursors.Arrow
                        End Select

                End Select
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Ends a drag from code on a stream. It replays a mouse-up at the last move point with
    ''' MouseButtons.Left (1048576) and press 255, then runs the cache-save tick directly.
    ''' </summary>
    Public Sub StreamForceUp()
        If m_bDrag Then
            Dim iStreamBeforeCounter As Integer = frmMDI.GetStreamSendQCnt
            Select Case m_nMode
                ' Pen-type strokes also send an end packet (code 3) unless the stream is unlocked.
                ' Both drag flags are cleared so later mouse-ups are not treated as part of this
                ' drag.
                Case Select_Collection.PenMode, Select_Collection.Brush_Mode, Select_Collection.HpenClass
                    picMainDoMouseUp(m_ptMouseMove, 1048576, 255, False)

                    tmrSaveCache_Tick(Nothing, Nothing)
                    If Not m_bStreamUnLock Then
                        frmMDI.SendPenList(3, m_nMode, m_nSubMode, 0, New PNFOBJ_Pos(New Point(m_ptMouseMove.X * 1000, m_ptMouseMove.Y * 1000)), 255)
                    End If
                    m_bRealMouseDrag = False
                    m_bDrag = False
                Case Select_Collection.Eraser_Figure_Mode, Select_Collection.Shape_Edit_Mode, Select_Collection.EditMode
                    picMainDoMouseUp(m_ptMouseMove, 1048576, 255, False)

                    tmrSaveCache_Tick(Nothing, Nothing)

                    m_bRealMouseDrag = False
                    m_bDrag = False
            End Select
            ' The stream send-queue count before and after is logged to show what the forced up
            ' queued.
            Dim iStreamAfterCounter As Integer = frmMDI.GetStreamSendQCnt
            ConsoleWriteLine("StreamForceUp beforeCnt={0} afterCnt={1} m_bStreamUnLock={2}", iStreamBeforeCounter, iStreamAfterCounter, m_bStreamUnLock)
        End If
        ' Edit selections are dropped and both surfaces redrawn even when no drag was active.
        Select Case m_nMode
            Case Select_Collection.EditMode, Select_Collection.Shape_Edit_Mode
                SetFigUnSelect()
                ReDrawBitmap()
                picEditLayer.Invalidate()
                picMain.Invalidate()
        End Select

        picMain.Cursor = Cursors.Arrow
        picEditLayer.Cursor = Cursors.Arrow
    End Sub


    ''' <summary>
    ''' Ends a drag without a mouse event. m_bDrag is cleared first, so the rest runs only once.
    ''' </summary>
    Public Sub ForceUp()
        If m_bDrag Then
            m_bDrag = False

            Select Case m_nMode
                Case Select_Collection.Brush_Mode
                    ' Strokes with fewer than four render steps get a plain render; longer ones
                    ' get the final styled render.
                    If renderIdx < 4 Then
                        DoRenderNormal()
                    Else
                        DoRenderBrush(True)
                    End If
                Case Select_Collection.PenMode
                    If renderIdx < 4 Then
                        DoRenderNormal()
                    Else
                        Call DoRender(True, False)
                    End If
                Case Select_Collection.HpenClass
                    DoRenderHPen(True)

                Case Select_Collection.Eraser_Figure_Mode
                    Call EraserMouseUp()


            End Select

            If m_nMode <> Select_Collection.Eraser_Figure_Mode Then

                ' The last figure in FigureL is taken as the stroke just drawn, so FigureL must
                ' not be empty here.
                Dim shapeFig As CFigure = CType(FigureL.Item(FigureL.Count - 1), CFigure)

                shapeFig.MakeFigure()

                ' Highlighter strokes live on the layer bitmap, so the layer is blended into m_Bmp
                ' through imgattr and then cleared; other figures are drawn directly onto m_GrBmp.
                If m_nMode = Select_Collection.HpenClass Then
                    m_GrBmp.DrawImage(m_BmpLayer, New Rectangle(0, 0, m_Bmp.Width, m_Bmp.Height), 0, 0, _
                                           m_BmpLayer.Width, m_BmpLayer.Height, GraphicsUnit.Pixel, imgattr)
                    m_GrLayer.Clear(Color.Transparent)

                Else
                    shapeFig.DrawFigure(m_GrBmp)
                End If
            End If

            ' A snapshot is taken after the stroke is committed to the bitmap.
            SnapShot(True)

            m_bRealMouseDrag = False

            m_bMouseDown = False
        End If
    End Sub

    ''' <summary>
    ''' Shared by all three picture boxes. A drag not marked as a real mouse drag is left for other
    ''' code to end. Ctrl state is passed on, pressure is fixed at 255, and the real-drag flag is
    ''' always cleared afterwards.
    ''' </summary>
    Private Sub picMain_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picMain.MouseUp, picSub.MouseUp, picEditLayer.MouseUp


        If m_bDrag And Not m_bRealMouseDrag Then Exit Sub
        If (Control.ModifierKeys And Keys.Control) = Keys.Control Then
            picMainDoMouseUp(e.Location, e.Button, 255, True)
        Else
            picMainDoMouseUp(e.Location, e.Button, 255)
        End If


        m_bRealMouseDrag = False
    End Sub

    ''' <summary>
    ''' Mouse-up without the Ctrl flag, passed on to the four-argument overload.
    ''' </summary>
    Public Sub picMainDoMouseUp(ByVal e As PointF, ByVal btn As Integer, ByVal press As Integer)

        If bLoadTimer Then Exit Sub '由於timer未釋放而勾到load的event
        If m_bStartNetworking Then Exit Sub
        ' With a pen connected in calibration mode, the up is dropped unless
        ' bAllowMouseDrawWithPen is set. This does not apply to edit, shape edit, eraser and
        ' picture modes, or to HpenClass when ObvanorModelCode is 4.
        If bPenConnect And bPenCCalibMode Then
            If (Not m_nMode = Select_Collection.EditMode) And
            Not m_nMode = Select_Collection.Shape_Edit_Mode _
            And Not m_nMode = Select_Collection.Eraser_Figure_Mode And m_nMode <> Select_Collection.PictureMode Then
                If ObvanorModelCode = 4 And m_nMode = Select_Collection.HpenClass Then
                Else
                    If Not bAllowMouseDrawWithPen Then
                        Exit Sub
                    End If
                End If
            End If
        End If
        Call picMainDoMouseUp(e, btn, press, False)


    End Sub

#End Region

End Class
