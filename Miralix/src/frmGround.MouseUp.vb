' Finishes a mouse or pen drag on the drawing surface, with the action chosen by m_nMode and
' m_nSubMode. The actions are erasing, region selection, moving or scaling the selection or group,
' moving every figure, saving a selected image area, ending a pen or brush stroke, opening a text
' box, starting the ink recognition timer, or committing a shape. Most finished edits rebuild the
' page bitmap with ReDrawBitmap, invalidate picMain and picEditLayer, and record an undo step with
' SnapShot(True). In a live stream session the finished stroke or shape is sent through frmMDI.
' EraserMouseUp first prunes and merges the erase-cut items that DoEraserCut2 produced, then sends
' them one by one.
#Region " Imports "

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports Microsoft.Ink
Imports TalreLor

#End Region

Partial Public Class frmGround
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Called when the button or pen is released; e is the release point and press is the pen
    ''' pressure, which is stored with the last stroke point and sent to peers.
    ''' </summary>
    Public Sub picMainDoMouseUp(ByVal e As System.Drawing.PointF, ByVal btn As Integer, ByVal press As Integer, ByVal bCtrlKey As Boolean)

        ' The early exits below happen before the final reset, so m_bMouseDown keeps its current
        ' value when one of them returns.
        If bImporting Then
            Exit Sub
        End If
        If m_bStartNetworking Then
            Exit Sub
        End If
        ' nStreamLock is 1 only for a user of type 17 in a live stream; such a user gets through
        ' only while m_bStreamUnLock is set.
        Dim nStreamLock As Integer
        If (m_bStreamConnect AndAlso frmMDI.GetUserType = 17) Then
            nStreamLock = 1
        Else
            nStreamLock = 0
        End If
        ' Integer And Boolean: when locked, Not False is True (-1), 1 And -1 = 1 and the method
        ' exits; when unlocked, Not True is 0, 1 And 0 = 0 and the release is processed.
        If (nStreamLock And Not m_bStreamUnLock) Then
            Exit Sub
        End If
        ' Without a stream connection the BroadCast note panel ignores the release.
        If (Not m_bStreamConnect AndAlso nCurrentNotePanel = Select_Collection.BroadCast) Then
            Exit Sub
        End If

        SetNullCursor2(False)



        ' The rest acts only if a drag was in progress; m_bDrag is cleared first, so a second
        ' release does nothing.
        If m_bDrag Then
            m_bDrag = False
            ' m_GrBmp is disposed and recreated over m_Bmp with anti-aliasing, so the drawing
            ' below goes through a fresh Graphics object.
            m_GrBmp.Dispose()
            m_GrBmp = Graphics.FromImage(m_Bmp)
            m_GrBmp.SmoothingMode = SmoothingMode.AntiAlias

            ' m_ptMouseUp is read by the branches below together with m_ptMouseDown and
            ' m_ptMouseMove from the same drag.
            m_ptMouseUp.X = e.X
            m_ptMouseUp.Y = e.Y
            ' Mode 12 with sub-mode 41 clears the temporary layer and runs DoEraserDelete, which
            ' sets m_bFreeEraseOK when something was removed; only then is the page rebuilt and a
            ' snapshot taken, so an empty erase adds no undo step.
            If m_nMode = 12 And m_nSubMode = 41 Then
                ' Reset first, so a flag left over from an earlier erase cannot trigger the
                ' rebuild.
                m_bFreeEraseOK = False
                m_GrLayer.Clear(Color.Transparent)
                DoEraserDelete()
                If m_bFreeEraseOK Then
                    ReDrawBitmap()
                    picMain.Invalidate()
                    SnapShot(True)
                Else
                    picMain.Invalidate()
                End If


            ElseIf m_nMode = 12 And m_nSubMode = 45 Then
                ' Drawing the same reversible frame a second time removes the dashed rectangle
                ' shown during the drag, before DeleteRegionAll acts on the region.
                ControlPaint.DrawReversibleFrame(Me.RectangleToScreen(m_rectMouseMove), _
        System.Drawing.Color.White, FrameStyle.Dashed)
                DeleteRegionAll()

            ElseIf m_nMode = 12 And m_nSubMode >= 42 And m_nSubMode <= 44 Then
                ' The eraser figures were added while dragging; the page is redrawn with them
                ' and a snapshot taken, only if something was erased.
                If m_bFreeEraseOK Then ReDrawBitmap() : SnapShot(True)
            ElseIf m_nMode = 12 And m_nSubMode >= 93 And m_nSubMode <= 95 Then
                ' Sub-modes 93 to 95 clear the layer and hand off to EraserMouseUp, which cuts the
                ' strokes and, in a session, sends the changes.
                m_GrLayer.Clear(Color.Transparent)
                EraserMouseUp()
            ElseIf m_nMode = 96 Then
                m_bDrag = False
                Dim fig As CFigure
                ' The lasso path is closed with a line from the last move point to the release
                ' point before it is tested.
                m_EditPath.AddLine(m_ptMouseMove, m_ptMouseUp)
                For Each fg As CFigure In FigureL
                    ' Each figure is copied and the copy is moved into edit-layer coordinates for
                    ' the test against m_EditPath; the original figure is the one that gets marked
                    ' and added to m_SelFig.
                    fig = New CFigure()
                    fg.CopyTo(fig)
                    fig.PointToEditLayer(picEditLayer, picMain)
                    If fig.IsInsideActivePath(m_EditPath) Then
                        fg.m_bSelected = True
                        m_SelFig.Add(fg)
                    End If
                Next
                ' Group setup and SetEditChange(71) run only if the lasso caught at least one
                ' figure. The value 71 is the mode tested by the next branch.
                If m_SelFig.Count > 0 Then
                    m_bEditFigRedraw = True
                    SetFigSelectGroup()
                    SetEditChange(71)
                End If
                ' Runs even when nothing was caught, followed by a redraw of both surfaces.
                SetEditOriginFigures()
                ReDrawBitmap(False, True)
                picMain.Invalidate()
                picEditLayer.Invalidate()
            ElseIf m_nMode = 71 Then

                ' Mode 71: the edit overlay drawn during the drag is cleared first.
                m_EditLayer.Clear(Color.Transparent)
                picEditLayer.Invalidate()
                Dim nSelArrow As Integer
                nSelArrow = m_nSubMode
                ' Sub-modes 51 to 60 act on the current selection, where 51 to 54 are the scale
                ' handles named in the case comments; any other sub-mode finishes a region
                ' selection.
                Select Case nSelArrow
                Case 51 To 60
                    '//////////////////////////////////////
                    If (m_ptMouseMove.X <> m_ptMouseDown.X) Or (m_ptMouseMove.Y <> m_ptMouseDown.Y) Then
                        ' Sub-mode 60 regroups and then calls ClearGabageEraser.
                        If m_nSubMode = 60 Then
                            ReGroup()
                            ClearGabageEraser()
                        ElseIf m_nSubMode = 59 Then
                            ' Sub-mode 59 with a group passes the press and release points,
                            ' converted by GetEditPoint, and the group's center to MoveGroupLast,
                            ' then rebuilds the group figure. Without a group, only selected
                            ' figures of modes 90, 91 and 92 are moved and rebuilt.
                            If m_GroupFig.IsExistGroup() Then
                                m_GroupFig.MoveGroupLast(m_nSubMode, GetEditPoint(Point.Round(m_ptMouseUp)), GetEditPoint(Point.Round(m_ptMouseDown)), m_GroupFig.m_Fig.GetCenterPointWithRate(), Nothing)
                                m_GroupFig.ReMakeFigure()
                            Else
                                Dim fg As CFigure
                                For Each fg In m_SelFig
                                    Select Case fg.m_nMode
                                    Case 90, 91, 92
                                        fg.MoveFigure(m_nSubMode, m_ptMouseUp.X, m_ptMouseUp.Y, m_ptMouseDown.X, m_ptMouseDown.Y)
                                        fg.MakeFigure()

                                    End Select
                                Next
                            End If
                            ReGroup()
                        Else
                            ' With a group, the scale cases check whether the new size would fall
                            ' below 30; if so, m_bDrawOK is cleared and ReGroup is skipped.
                            ' Without a group, the selection is regrouped directly.
                            If m_GroupFig.IsExistGroup() Then
                                Dim ptDMove, ptDDown As PointF
                                Dim fW As Object
                                ptDMove = m_ptMouseMove
                                ptDDown = m_ptMouseDown

                                Select Case m_nSubMode
                                Case 54 'scale W
                                    Dim scale, mW, mH As Single
                                    fW = m_GroupFig.m_Fig.GetSelectRect.Width
                                    ' West handle: dragging right shrinks the width by twice the
                                    ' move. Width 100 dragged from X 10 to X 50 gives scale (100 -
                                    ' 80) / 100 = 0.2, so mW = 20; that is below 30 while moving
                                    ' inward, so the group is too small.
                                    scale = (fW - (2.0 * (ptDMove.X - ptDDown.X))) / fW
                                    mW = fW * scale
                                    ConsoleWriteLine("picEditLayer_Paint EDT_LN_W mW={0}, mH={1} scale={2} afer scale={3}-{4}", mW, mH, scale, mW * scale, mH * scale)
                                    If mW < 30 And ptDMove.X > ptDDown.X Then
                                        ConsoleWriteLine("picEditLayer_Paint EDT_LN_W Too small to draw !!!!!!!")
                                        m_GroupFig.m_bDrawOK = False
                                    End If
                                Case 53 'scale E
                                    Dim scale, mW, mH As Single
                                    fW = m_GroupFig.m_Fig.GetSelectRect.Width
                                    ' East handle mirrors west, and dragging left shrinks. Width
                                    ' 100 from X 50 to X 30 gives scale (100 - 40) / 100 = 0.6, so
                                    ' mW = 60 and the scale is allowed.
                                    scale = (fW + (2 * (ptDMove.X - ptDDown.X))) / fW
                                    mW = fW * scale
                                    ConsoleWriteLine("picEditLayer_Paint EDT_LN_E mW={0}, mH={1} scale={2} afer scale={3}-{4}", mW, mH, scale, mW * scale, mH * scale)
                                    If mW < 30 And ptDMove.X < ptDDown.X Then
                                        ConsoleWriteLine("picEditLayer_Paint EDT_LN_E Too small to draw !!!!!!!")
                                        m_GroupFig.m_bDrawOK = False
                                    End If
                                Case 51 'scale N
                                    Dim scale, mW, mH As Single
                                    ' North handle works on the height, and dragging down shrinks
                                    ' it by twice the move.
                                    fW = m_GroupFig.m_Fig.GetSelectRect.Height
                                    scale = (fW - (2 * (ptDMove.Y - ptDDown.Y))) / fW
                                    mW = fW * scale
                                    ConsoleWriteLine("picEditLayer_Paint EDT_LN_W mW={0}, mH={1} scale={2} afer scale={3}-{4}", mW, mH, scale, mW * scale, mH * scale)
                                    If mW < 30 And ptDMove.Y > ptDDown.Y Then
                                        ConsoleWriteLine("picEditLayer_Paint EDT_LN_N Too small to draw !!!!!!!")
                                        m_GroupFig.m_bDrawOK = False
                                    End If
                                Case 52 'scale S
                                    Dim scale, mW, mH As Single
                                    fW = m_GroupFig.m_Fig.GetSelectRect.Height
                                    ' South handle works on the height, and dragging up shrinks it
                                    ' by twice the move.
                                    scale = (fW + (2 * (ptDMove.Y - ptDDown.Y))) / fW
                                    mW = fW * scale
                                    ConsoleWriteLine("picEditLayer_Paint EDT_LN_W mW={0}, mH={1} scale={2} afer scale={3}-{4}", mW, mH, scale, mW * scale, mH * scale)
                                    If mW < 30 And ptDMove.Y < ptDDown.Y Then
                                        ConsoleWriteLine("picEditLayer_Paint EDT_LN_S Too small to draw !!!!!!!")
                                        m_GroupFig.m_bDrawOK = False
                                    End If
                                End Select
                                If m_GroupFig.m_bDrawOK Then
                                    ReGroup()
                                Else
                                    ConsoleWriteLine("Too Small to draw m_ptMouseDown.X={0} m_ptMouseMove.X={1} m_ptMouseDown.Y={2} m_ptMouseMove.Y={3}", m_ptMouseDown.X, m_ptMouseMove.X, m_ptMouseDown.Y, m_ptMouseMove.Y)
                                End If
                            Else
                                ReGroup()
                            End If
                        End If
                        ' A moved drag always ends with a redraw of both surfaces and an undo
                        ' snapshot, whether or not ReGroup ran.
                        ReDrawBitmap(False, True)
                        picMain.Invalidate()
                        picEditLayer.Invalidate()
                        SnapShot(True)
                    Else
                        ' Click without movement: CatchFigure updates the selection at the release
                        ' point, and the selected figures are then redrawn on the cleared edit
                        ' layer.
                        CatchFigure(GetEditPoint(Point.Round(m_ptMouseUp)))
                        SetEditOriginFigures()
                        m_EditLayer.Clear(Color.Transparent)
                        For Each first As CFigure In m_SelFig
                            ' A selected text figure (mode 9) switches the toolbar to text; if no
                            ' text box is open, one is made over the figure, its text is redrawn,
                            ' and bEditOriginalText marks it as editing existing text.
                            If first.m_nMode = 9 Then
                                frmMDI.WorkPanelControl1.DrawToolBar.Select_Text()
                                If RTB Is Nothing Then
                                    RTB_Make(first, True)
                                    TextReDraw(first)
                                    ConsoleWriteLine("picmainDoMouseUp bEditOriginalText = True")
                                    bEditOriginalText = True
                                    m_bMouseDown = False
                                End If
                                ' Exit Sub skips the final reset of m_bMouseDown at the end of
                                ' this method, so it is cleared here. Only the first selected
                                ' text figure is handled.
                                m_bMouseDown = False
                                Exit Sub
                            Else
                                ' Other figures are drawn on the edit layer from a copy converted
                                ' with PointToEditLayer, rather than from the figure itself.
                                Dim fig2 As New CFigure
                                first.CopyTo(fig2)
                                fig2.PointToEditLayer(picEditLayer, picMain)
                                fig2.DrawFigure(m_EditLayer, False, picEditLayer, picMain, False)

                            End If
                        Next
                        ' An open text box whose figure RTBfg is no longer selected is closed
                        ' through RTB_LostFocus.
                        If (Not RTB Is Nothing AndAlso Not m_SelFig.Contains(RTBfg)) Then
                            RTB_LostFocus(True)

                        End If
                        ReDrawBitmap(False, True)

                        picMain.Invalidate()
                        picEditLayer.Invalidate()
                    End If

                    '//////////////////////////////////////
                Case Else
                    ' bCtrlKey is passed to SelectRegionAll, and the drag rectangle is emptied;
                    ' the redraw runs only if m_bEditFigRedraw is set.
                    SelectRegionAll(bCtrlKey)
                    m_rectMouseMove = Rectangle.Empty
                    If m_bEditFigRedraw Then
                        ReDrawBitmap(False, True)

                        picMain.Invalidate()
                        picEditLayer.Invalidate()
                    End If
                    SetEditOriginFigures()
                End Select

            ElseIf m_nMode = 14 Then
                ' Mode 14 gives every figure in FigureL the release and press points through
                ' MoveFigure with mode 60, rebuilds it, then redraws and snapshots once.
                Dim fig2 As CFigure
                For Each fig2 In FigureL

                    fig2.MoveFigure(60, m_ptMouseUp, m_ptMouseDown)
                    fig2.MakeFigure()
                Next
                ReDrawBitmap()
                picMain.Invalidate()
                SnapShot(True)
            ElseIf m_nMode = 15 Then
                ' The dashed drag frame is removed from the screen before SaveSelImgFile runs.
                ControlPaint.DrawReversibleFrame(Me.RectangleToScreen(m_rectMouseMove), _
                        System.Drawing.Color.White, FrameStyle.Dashed)
                SaveSelImgFile()
            ElseIf m_nMode = 90 Or m_nMode = 92 Or m_nMode = 91 Then
                ' Pen modes take the release point as the final move point; mode 92 keeps the
                ' previous one in ptgd, and mode 91 also adds it to m_Stroke with its pressure.
                Dim ptgd As PointF
                Select Case m_nMode
                Case 92
                    ptgd = m_ptMouseMove
                    m_ptMouseMove.X = e.X
                    m_ptMouseMove.Y = e.Y

                Case 90
                    m_ptMouseMove.X = e.X
                    m_ptMouseMove.Y = e.Y

                Case 91
                    m_ptMouseMove.X = e.X
                    m_ptMouseMove.Y = e.Y
                    m_Stroke.AddItem(m_ptMouseMove, press)
                End Select
                ' For modes 92 and 90, a renderIdx below 4 uses DoRenderNormal; higher values use
                ' DoRenderBrush (92) or DoRender (90). Mode 91 always uses DoRenderHPen.
                If (m_nMode = 92) Then
                    If renderIdx < 4 Then
                        DoRenderNormal()
                    Else
                        DoRenderBrush(True)
                    End If
                ElseIf (m_nMode = 90) Then
                    If renderIdx < 4 Then
                        DoRenderNormal()
                    Else
                        DoRender(True, False)
                    End If
                ElseIf (m_nMode = 91) Then
                    DoRenderHPen(True)
                End If

                If FigureL.Count > 0 Then
                    ' The last entry of FigureL is taken as the stroke just finished and rebuilt
                    ' before it is drawn into the page bitmap.
                    Dim fig As CFigure = FigureL(FigureL.Count - 1)
                    fig.MakeFigure()
                    If m_nMode = 91 Then
                        ' Mode 91 merges the whole m_BmpLayer into the page through imgattr,
                        ' scaled to m_Bmp's size, and then clears the layer.
                        m_GrBmp.DrawImage(m_BmpLayer, New Rectangle(0, 0, m_Bmp.Width, m_Bmp.Height), 0, 0, m_BmpLayer.Width, m_BmpLayer.Height, GraphicsUnit.Pixel, imgattr)
                        m_GrLayer.Clear(Color.Transparent)
                    Else

                        If m_nMode = 92 Then
                            fig.DrawFigure(m_GrBmp)
                        Else
                            ' In a stream session a mode 90 stroke is not drawn into m_GrBmp here;
                            ' picMain is only invalidated.
                            If m_bStreamConnect Then
                                picMain.Invalidate()
                            Else
                                fig.DrawFigure(m_GrBmp)
                            End If

                        End If

                    End If
                    SnapShot(True)
                    If (m_bStreamConnect AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION) Then
                        ' The release point is sent scaled by 1000 as integers, only when the
                        ' client is in state STATE_ON_ROOM_CONNECTION.
                        frmMDI.SendPenList(3, m_nMode, m_nSubMode, 0, New PNFOBJ_Pos(New Point(CInt(m_ptMouseMove.X * 1000), CInt(m_ptMouseMove.Y * 1000))), press)
                    End If
                End If
            ElseIf m_nMode = 9 Then
                ' Mode 9 with no open text box searches from the last figure to the first, so the
                ' topmost hit wins. The first text figure containing the release point is opened
                ' for editing; if none is found, Select_Text starts new text at that point.
                If RTB Is Nothing Then
                    Dim bHit As Boolean
                    Dim first As CFigure
                    bHit = False
                    For i1 As Integer = FigureL.Count - 1 To 0 Step -1
                        first = CType(FigureL(i1), CFigure)
                        If first.IsInsideActiveRegion(m_ptMouseUp) Then
                            If first.m_nMode = 9 Then
                                bHit = True
                                RTB_Make(first, True)
                                TextReDraw(first)
                                ConsoleWriteLine("picmainDoMouseUp2 bEditOriginalText = True")
                                bEditOriginalText = True
                                Exit For

                            End If
                        End If
                    Next
                    If Not bHit Then
                        Select_Text(m_ptMouseUp)
                    End If
                End If
            ElseIf m_nMode = 11 Then
                ' Ink mode starts a fresh CPNFStroke and starts tmrRecog only if the ink collector
                ' already holds strokes.
                If (m_bPen) Then
                    m_bPen = False
                End If
                m_InkStroke = New CPNFStroke()
                m_bMouseDown = False
                If myInkSub IsNot Nothing Then
                    If myInkSub.Ink.Strokes.Count > 0 Then
                        tmrRecog.Enabled = True
                        tmrRecog.Start()
                    End If

                End If

            Else
                ' Shape modes hide picSub and dispose the preview figure. SetFigureList returns
                ' the committed figure or Nothing, and a snapshot and the send follow only for a
                ' figure.
                picSub.Visible = False
                m_ShapeFig.Dispose()
                m_ShapeFig = Nothing
                Dim ret As CFigure = SetFigureList()

                If Not ret Is Nothing Then
                    If (m_bStreamConnect AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION) Then
                        ' The shape sent is read again as the last entry of FigureL, not taken
                        ' from ret.
                        Dim fig As CFigure = FigureL(FigureL.Count - 1)
                        frmMDI.SendShape(fig)

                    End If
                    SnapShot(True)
                End If
            End If
        End If
        ' Reached after every branch that does not exit early, and also when no drag was in
        ' progress.
        m_bMouseDown = False
    End Sub

    ''' <summary>
    ''' Finishes a stroke-cutting erase. DoEraserCut2 fills eraseCutArray with add (0), change (1)
    ''' and delete (2) items. In a live session in state STATE_ON_ROOM_CONNECTION these are reduced to the
    ''' fewest messages per figure and sent in order.
    ''' </summary>
    Public Sub EraserMouseUp()
        ' A Static local keeps its value per form instance between calls; while it is True, a call
        ' that arrives during a running one returns at once.
        Static bBokeh As Boolean = False
        If (bBokeh) Then
            Exit Sub

        End If

        bBokeh = True


        ' DoEraserCut2 cuts the strokes in FigureL with the eraser width; if eraseCutArray stays
        ' empty, nothing is sent.
        DoEraserCut2(FigureL, m_nEraserCursorWidth)
        If eraseCutArray.Count > 0 Then
            If (m_bStreamConnect AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION) Then
                Dim cmd As Byte
                ' cmd stays 0 for every message except the last, which is sent with 3.
                cmd = 0
                ConsoleWriteLine("ERASE OPTIMIZING-------- BEFORE {0} ", eraseCutArray.Count)


                ' First pass, from back to front so that RemoveAt does not shift items not yet
                ' visited: items whose figure has m_bShared False are dropped and never sent.
                For ndx1 As Integer = eraseCutArray.Count - 1 To 0 Step -1
                    Dim cutItem As EraseCutItem = eraseCutArray(ndx1)


                    Select Case cutItem.type
                    Case 0
                        If (Not cutItem.addFigure.m_bShared) Then
                            eraseCutArray.RemoveAt(ndx1)
                        End If

                    Case 1
                        If (Not cutItem.chgFigure.m_bShared) Then
                            eraseCutArray.RemoveAt(ndx1)
                        End If

                    Case 2
                        If (Not cutItem.delFigure.m_bShared) Then
                            eraseCutArray.RemoveAt(ndx1)
                        End If

                    End Select
                Next

                ' Second pass, also from back to front: each item is merged with earlier items for
                ' the same m_ObjSeq, so a figure reaches peers in as few messages as possible.
                For ndx1 As Integer = eraseCutArray.Count - 1 To 0 Step -1
                    Dim cutItem As EraseCutItem = eraseCutArray(ndx1)
                    Dim bDeleted As Boolean = False
                    Dim lid As Integer
                    Select Case cutItem.type
                    Case 0
                        'add
                        lid = cutItem.addFigure.m_ObjSeq

                    Case 1
                        lid = cutItem.chgFigure.m_ObjSeq
                        ' A change after an add of the same figure becomes one add: a full copy of
                        ' the changed figure at the add's index, put in the add's place. For
                        ' example, [add 7, change 7] becomes [add 7'].
                        For ndx2 As Integer = ndx1 - 1 To 0 Step -1
                            Dim cutItem2 As EraseCutItem = eraseCutArray(ndx2)
                            Select Case cutItem2.type
                            Case 0
                                If (lid = cutItem2.addFigure.m_ObjSeq) Then
                                    ConsoleWriteLine("Already exists added one  {0} ", lid)

                                    Dim s1 As New EraseCutItem()
                                    Dim fig As CFigure
                                    s1.type = 0
                                    fig = New CFigure()
                                    cutItem.chgFigure.CopyTo(fig, True)
                                    s1.addFigure = fig
                                    s1.addIndex = cutItem2.addIndex
                                    ' The later index is removed first, so ndx2 still points at
                                    ' the add.
                                    eraseCutArray.RemoveAt(ndx1)
                                    eraseCutArray.RemoveAt(ndx2)
                                    eraseCutArray.Insert(ndx2, s1)
                                    ConsoleWriteLine("Already exists added one  Check {0} ", fig.m_ObjSeq)
                                End If
                            Case 1
                                If (lid = cutItem2.chgFigure.m_ObjSeq) Then
                                    ConsoleWriteLine("Already exists changed one  {0} ", lid)

                                    ' Of two changes to the same figure only the later one is
                                    ' kept; ndx1 drops by one because the removal shifts the
                                    ' current item down.
                                    eraseCutArray.RemoveAt(ndx2)
                                    ndx1 = ndx1 - 1
                                End If
                            Case Else
                                If (lid = cutItem2.delFigure.m_ObjSeq) Then
                                    ConsoleWriteLine("BAD CASE Delete--Change {0}", lid)
                                End If

                            End Select
                        Next
                    Case 2
                        lid = cutItem.delFigure.m_ObjSeq
                        ' A delete after an add of the same figure removes both, so [add 5, delete
                        ' 5] sends nothing; a delete after a change drops the change and keeps
                        ' only the delete.
                        For ndx2 As Integer = ndx1 - 1 To 0 Step -1
                            Dim cutItem2 As EraseCutItem = eraseCutArray(ndx2)
                            Select Case cutItem2.type
                            Case 0
                                If (lid = cutItem2.addFigure.m_ObjSeq) Then
                                    ConsoleWriteLine("Delete Already exists added one  {0} ", lid)
                                    eraseCutArray.RemoveAt(ndx1)
                                    eraseCutArray.RemoveAt(ndx2)
                                    ndx1 = ndx1 - 1
                                End If
                            Case 1
                                If (lid = cutItem2.chgFigure.m_ObjSeq) Then
                                    ConsoleWriteLine("Delete Already exists changed one  {0} ", lid)
                                    eraseCutArray.RemoveAt(ndx2)
                                    ndx1 = ndx1 - 1

                                End If
                            Case Else
                                If (lid = cutItem2.delFigure.m_ObjSeq) Then
                                    ConsoleWriteLine("BAD CASE Delete--Delete {0}", lid)
                                End If


                            End Select
                        Next
                    End Select
                Next

                ConsoleWriteLine("ERASE OPTIMIZING-------- After {0} ", eraseCutArray.Count)
                ' Items are sent front to back, and the final one carries cmd 3.
                For eraseCutNdx As Integer = 0 To eraseCutArray.Count - 1
                    ConsoleWriteLine("Erase cut item count : {0}, nIndex : {1}", eraseCutArray.Count, eraseCutNdx + 1)
                    Dim cutItem As EraseCutItem = eraseCutArray(eraseCutNdx)
                    If (eraseCutNdx = eraseCutArray.Count - 1) Then
                        cmd = 3
                    End If
                    Select Case cutItem.type
                    Case 0  'add

                        ' The add message carries the object id, insert index, figure base, point
                        ' count and mode, then every stroke point.
                        Dim add As New PNFOBJ_Eraser_Item_Add()
                        add.SetObjectId = cutItem.addFigure.m_ObjSeq
                        add.SetAddIndex = cutItem.addIndex
                        Dim fbs As New PNFOBJ_FigureBase(cutItem.addFigure)
                        add.SetFigureBase = fbs
                        add.SetPointCount = cutItem.addFigure.m_Stroke.Count
                        add.SetMode = cutItem.addFigure.m_nMode
                        Dim pt As PointF
                        Dim alpha As Integer
                        Dim px As Integer
                        Dim py As Integer
                        For ptNdx As Integer = 0 To add.GetPointCount - 1
                            cutItem.addFigure.m_Stroke.GetItem(ptNdx, pt, alpha)
                            ' Coordinates and alpha are multiplied by 1000 and stored as integers,
                            ' so the point (0.25, 1.5) is sent as (250, 1500).
                            px = pt.X * 1000
                            py = pt.Y * 1000
                            add.SetEraserPoint = New PNFOBJ_Pen(New Point(px, py), alpha * 1000)
                        Next
                        ' The add is sent with type 10 and the change with type 9; a delete uses
                        ' SendEraserStrokeOne with only the object id.
                        frmMDI.SendEraseCut(m_nMode, m_nSubMode, 10, cmd, add.GetObjectId, add.TotalSize, add)
                        ConsoleWriteLine("Erase Cut Add, cmd - {0}, nIndex = {1} stroke cnt:{2} objid={3} addidx={4}", cmd, eraseCutNdx + 1, add.GetPointCount, add.GetObjectId, add.GetAddIndex)
                    Case 1 'change

                        Dim chg As New PNFOBJ_Eraser_Item_Change()
                        chg.SetObjectId = cutItem.chgFigure.m_ObjSeq
                        chg.SetPointCount = cutItem.chgFigure.m_Stroke.Count
                        Dim pt As PointF
                        Dim alpha As Integer
                        Dim px As Integer
                        Dim py As Integer
                        For ptNdx As Integer = 0 To cutItem.chgFigure.m_Stroke.Count - 1
                            cutItem.chgFigure.m_Stroke.GetItem(ptNdx, pt, alpha)
                            px = pt.X * 1000
                            py = pt.Y * 1000
                            chg.SetEraserPoint = New PNFOBJ_Pen(New Point(px, py), alpha * 1000)
                        Next
                        frmMDI.SendEraseCut(m_nMode, m_nSubMode, 9, cmd, chg.GetObjectId, chg.TotalSize, chg)

                        ConsoleWriteLine("Erase Cut change, cmd - {0}, nIndex : {1} stroke cnt:{2} objid={3}", cmd, eraseCutNdx + 1, chg.GetPointCount, chg.GetObjectId)
                    Case 2 'delete
                        frmMDI.SendEraserStrokeOne(m_nMode, m_nSubMode, cmd, cutItem.delFigure.m_ObjSeq)
                        ConsoleWriteLine("Erase Cut delete, del - {0}, nIndex : {1}", cmd, eraseCutNdx + 1)

                    End Select
                Next

            End If
        End If
        ' The guard is released, and Stop followed by Start restarts tmrDelay's full interval even
        ' if it was already running.
        bBokeh = False
        tmrDelay.Stop()
        tmrDelay.Start()

    End Sub


#Region "Auto Generated code from MS."

#End Region

End Class
