Imports System.Drawing.Drawing2D
Imports System.IO
Imports Microsoft.Ink

''' <summary>
''' The canvas core of frmGround: press handling, back buffers, undo history, erasers, selection,
''' clipboard, text boxes, page travel and the handlers of the form's menus and timers.
''' </summary>
Partial Public Class frmGround

    ' Edit handle codes that CatchEditFigure returns; they are the resize sub-modes 51 to 58,
    ' 59 rotate and 60 move of the figure edit mode (mMode.EDT_*).
    Private Const EditFromSD_Top_Mid As Integer = 51
    Private Const EditFromSD_Down_Mid As Integer = 52
    Private Const EditFromSD_Right_Mid As Integer = 53
    Private Const EditFromSD_Left_Mid As Integer = 54
    Private Const EditFromSD_Right_Top As Integer = 55
    Private Const EditFromSD_Right_Down As Integer = 56
    Private Const EditFromSD_Left_Down As Integer = 57
    Private Const EditFromSD_Left_Top As Integer = 58
    Private Const EditFromSD_Center As Integer = 59
    Private Const EditFromInsideTF As Integer = 60
    Private Const EditAngleDown As Integer = 61
    Private Const EditOutside As Integer = -1
    ' CFigure.m_ptEdit order (top-mid clockwise, then rotate) mapped to the handle codes.
    Private Shared ReadOnly EditPointCode() As Integer = {51, 55, 53, 56, 52, 57, 54, 58, 59}

    Private EditOriginalFiguresRect As RectangleF
    Private EditOriginalFiguresAngel As Double

    Private Enum eMouseMode
        EraserFig = 12
        Shakeness = 24
    End Enum

#Region "Press"
    Public Sub picMainDoMouseDown(ByVal e As PointF, ByVal btn As Integer, ByVal press As Integer, ByVal bCtrlKey As Boolean)
        If bImporting Or m_bStartNetworking Then Exit Sub
        If m_bStreamConnect AndAlso frmMDI.GetUserType = 17 AndAlso Not m_bStreamUnLock Then Exit Sub
        If Not m_bStreamConnect AndAlso nCurrentNotePanel = Select_Collection.BroadCast Then Exit Sub
        If m_bDrag Then Exit Sub

        m_bDrag = True
        m_bMouseDown = True
        m_ptMouseDown = e
        m_ptMouseMove = e
        m_ptMouseUp = e
        m_nPressOld = press
        m_rectMouseMove = New Rectangle(CInt(e.X), CInt(e.Y), 0, 0)
        renderIdx = 0
        renderIdxSave = 0
        m_GrLayer.Clear(Color.Transparent)

        Select Case m_nMode
            Case 90, 91, 92
                SetConfigPen()
                SetFigureList(m_nMode, m_nSubMode, e, e, False, False)
                m_Stroke.AddItem(e, press)
                If m_bStreamConnect AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION Then
                    frmMDI.SendPenList(1, m_nMode, m_nSubMode, 0, New PNFOBJ_Pos(New Point(CInt(e.X * 1000), CInt(e.Y * 1000))), press)
                End If
            Case 4, 5, 6, 7
                m_ShapeFig = New CFigure()
                m_ShapeFig.m_nMode = m_nMode
                m_ShapeFig.m_nSubMode = m_nSubMode
                m_ShapeFig.m_ptStart = e
                m_ShapeFig.m_ptEnd = e
                m_ShapeFig.m_Color = m_FigColor
                m_ShapeFig.m_nThick = m_FigThick
                m_ShapeFig.m_bFillYN = g_FigFillYn
                m_ShapeFig.m_nLineShape = g_LineShape
                m_ShapeFig.m_nAlpha = g_AlphaVal
                m_ShapeFig.m_WorkAreaOrg = picMain.ClientSize
                m_ShapeFig.m_WorkAreaCur = picMain.ClientSize
                m_ShapeFig.MakeFigure()
                picSub.Visible = True
                picSub.BringToFront()
            Case 11
                m_bPen = True
                m_InkStroke = New CPNFStroke()
                m_InkStroke.AddItem(e, press)
            Case 12
                m_bFreeEraseOK = False
                m_ErsrCutArr = New ArrayList()
                m_ErsrCutArr.Add(e)
                If eraseCutArray Is Nothing Then eraseCutArray = New List(Of EraseCutItem)
                GetFigAllRect(FigureL, m_FigAllRect)
                If m_nSubMode >= 93 And m_nSubMode <= 95 Then
                    SetEraserThick(m_nSubMode, False)
                End If
            Case 96
                SetFigUnSelect()
                m_EditPath = New GraphicsPath()
                m_EditLayer.Clear(Color.Transparent)
            Case 71
                m_nSubMode = CatchEditFigure(GetEditPoint(Point.Round(e)))
                If m_nSubMode = EditAngleDown Then
                    ' A press on a figure off the selection picks it alone and drags it.
                    CatchFigure(GetEditPoint(Point.Round(e)))
                    m_nSubMode = EditFromInsideTF
                ElseIf m_nSubMode = EditOutside Or m_nSubMode = 0 Then
                    ' A press off the selection starts a new rubber-band selection.
                    If Not bCtrlKey Then SetFigUnSelect()
                    m_nSubMode = 0
                End If
                If m_SelFig.Count > 0 Then m_ptSelCenter = GetSelCenter()
                ' Each drag may resize the group until the lift finds it too small.
                m_GroupFig.m_bDrawOK = True
            Case 9
                If RTB IsNot Nothing Then RTB_LostFocus(True)
        End Select
    End Sub

    ''' <summary>
    ''' The selection's centre in the edit layer's coordinates, where the drag points lie.
    ''' </summary>
    Private Function GetSelCenter() As PointF
        Dim fig As CFigure = If(m_GroupFig.IsExistGroup(), m_GroupFig.m_Fig, CType(m_SelFig(0), CFigure))
        Return picEditLayer.PointToClient(picMain.PointToScreen(Point.Round(fig.GetCenterPointWithRate())))
    End Function

    ''' <summary>
    ''' A stroke needs no size; other figures must span at least a point in one direction.
    ''' </summary>
    Public Function CheckValidateFigure(ByVal nMode As Integer, ByVal ptStart As Point, ByVal ptEnd As Point) As Boolean
        Select Case nMode
            Case 90, 91, 92, 12, 18
                Return True
            Case Else
                Return ptStart <> ptEnd
        End Select
    End Function

    Public Function IsStroke(ByVal nMode As Integer) As Boolean
        Return nMode = 90 Or nMode = 91 Or nMode = 92
    End Function

    Public Function GetRegularRectFromPoint(ByVal pt1 As PointF, ByVal pt2 As PointF) As RectangleF
        Return RectangleF.FromLTRB(Math.Min(pt1.X, pt2.X), Math.Min(pt1.Y, pt2.Y), Math.Max(pt1.X, pt2.X), Math.Max(pt1.Y, pt2.Y))
    End Function

    Public Function IsExistGroup() As Boolean
        Return m_GroupFig.IsExistGroup()
    End Function
#End Region

#Region "Back buffers"
    ''' <summary>
    ''' (Re)creates the back buffer, the live layer and the edit layers at the sizes of their
    ''' boxes. bClear False keeps what the old back buffer showed.
    ''' </summary>
    Public Sub CreateBmp(ByVal bClear As Boolean)
        Dim w As Integer = Math.Max(1, picMain.Width)
        Dim h As Integer = Math.Max(1, picMain.Height)
        Dim old As Bitmap = m_Bmp
        m_Bmp = New Bitmap(w, h)
        If m_GrBmp IsNot Nothing Then m_GrBmp.Dispose()
        m_GrBmp = Graphics.FromImage(m_Bmp)
        m_GrBmp.SmoothingMode = SmoothingMode.AntiAlias
        If old IsNot Nothing Then
            If Not bClear Then m_GrBmp.DrawImageUnscaled(old, 0, 0)
            old.Dispose()
        End If
        If m_BmpLayer IsNot Nothing Then m_BmpLayer.Dispose()
        m_BmpLayer = New Bitmap(w, h)
        If m_GrLayer IsNot Nothing Then m_GrLayer.Dispose()
        m_GrLayer = Graphics.FromImage(m_BmpLayer)
        m_GrLayer.SmoothingMode = SmoothingMode.AntiAlias

        Dim ew As Integer = Math.Max(1, picEditLayer.Width)
        Dim eh As Integer = Math.Max(1, picEditLayer.Height)
        If m_EditBmp IsNot Nothing Then m_EditBmp.Dispose()
        m_EditBmp = New Bitmap(ew, eh)
        If m_EditLayer IsNot Nothing Then m_EditLayer.Dispose()
        m_EditLayer = Graphics.FromImage(m_EditBmp)
        m_EditLayer.SmoothingMode = SmoothingMode.AntiAlias
        If m_EditBackBmp IsNot Nothing Then m_EditBackBmp.Dispose()
        m_EditBackBmp = New Bitmap(ew, eh)
        If m_EditBackLayer IsNot Nothing Then m_EditBackLayer.Dispose()
        m_EditBackLayer = Graphics.FromImage(m_EditBackBmp)
    End Sub

    ' The edit layer fills the form: its bitmaps follow its size.
    Private Sub picEditLayer_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles picEditLayer.Resize
        If m_Bmp IsNot Nothing Then CreateBmp(False)
    End Sub

    Public Sub ReDrawBitmap()
        ReDrawBitmap(True, False)
    End Sub

    Public Sub ReDrawBitmap(ByVal bInvalidate As Boolean)
        ReDrawBitmap(bInvalidate, False)
    End Sub

    ''' <summary>
    ''' Draws every figure of the page into the back buffer. bSelect also draws the selection
    ''' frames on the edit layer.
    ''' </summary>
    Public Sub ReDrawBitmap(ByVal bInvalidate As Boolean, ByVal bSelect As Boolean)
        ReDrawBitmap(bInvalidate, bSelect, True)
    End Sub

    ''' <summary>
    ''' bRecv False leaves out the figures received from the live session.
    ''' </summary>
    Public Sub ReDrawBitmap(ByVal bInvalidate As Boolean, ByVal bSelect As Boolean, ByVal bRecv As Boolean)
        If m_Bmp Is Nothing Then Exit Sub
        redrawMutex.WaitOne()
        Try
            m_GrBmp.Clear(Color.Transparent)
            For Each fig As CFigure In FigureL
                fig.DrawFigure(m_GrBmp, False, Me, picMain)
            Next
            If bRecv AndAlso m_RecvFigList IsNot Nothing Then
                For Each lst In m_RecvFigList.Values
                    For Each fig As CFigure In lst
                        fig.DrawFigure(m_GrBmp, False, Me, picMain)
                    Next
                Next
            End If
            If bSelect Then
                m_EditLayer.Clear(Color.Transparent)
                If m_GroupFig.IsExistGroup() Then
                    Dim gf As New CFigure
                    m_GroupFig.m_Fig.CopyTo(gf)
                    gf.PointToEditLayer(picEditLayer, picMain)
                    gf.DrawFigure(m_EditLayer, False, picEditLayer, picMain, False)
                Else
                    For Each fig As CFigure In m_SelFig
                        Dim ef As New CFigure
                        fig.CopyTo(ef)
                        ef.PointToEditLayer(picEditLayer, picMain)
                        ef.DrawFigure(m_EditLayer, False, picEditLayer, picMain, False)
                    Next
                End If
            End If
        Finally
            redrawMutex.ReleaseMutex()
        End Try
        If bInvalidate Then picMain.Invalidate()
    End Sub

    Private Sub picMain_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles picMain.Paint
        If m_Bmp Is Nothing Then Exit Sub
        e.Graphics.DrawImageUnscaled(m_Bmp, 0, 0)
        If m_BmpLayer Is Nothing Then Exit Sub
        If m_nMode = 91 AndAlso imgattr IsNot Nothing Then
            e.Graphics.DrawImage(m_BmpLayer, New Rectangle(0, 0, m_BmpLayer.Width, m_BmpLayer.Height), 0, 0, m_BmpLayer.Width, m_BmpLayer.Height, GraphicsUnit.Pixel, imgattr)
        Else
            e.Graphics.DrawImageUnscaled(m_BmpLayer, 0, 0)
        End If
    End Sub

    Private Sub picEditLayer_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles picEditLayer.Paint
        ' The layer covers the page: the page is painted under the edit graphics, where it lies.
        Dim pt As Point = picEditLayer.PointToClient(picMain.PointToScreen(Point.Empty))
        e.Graphics.TranslateTransform(pt.X, pt.Y)
        InvokePaintBackground(picMain, New PaintEventArgs(e.Graphics, picMain.ClientRectangle))
        InvokePaint(picMain, New PaintEventArgs(e.Graphics, picMain.ClientRectangle))
        e.Graphics.ResetTransform()
        If m_EditBackBmp IsNot Nothing Then e.Graphics.DrawImageUnscaled(m_EditBackBmp, 0, 0)
        If m_EditBmp IsNot Nothing Then e.Graphics.DrawImageUnscaled(m_EditBmp, 0, 0)
    End Sub

    ''' <summary>
    ''' Creates the ink overlay on picMain and attaches its handlers. bEnable turns collection on.
    ''' </summary>
    Public Sub InkReset(ByVal bEnable As Boolean)
        If myInk IsNot Nothing Then myInk.Dispose()
        myInk = New InkOverlay(picMain)
        myInk.CollectionMode = CollectionMode.InkOnly
        myInk.EditingMode = InkOverlayEditingMode.Ink
        MouseMovehandler = New InkCollectorMouseMoveEventHandler(AddressOf myInk_MouseMove)
        DeletingHandler = New InkOverlayStrokesDeletingEventHandler(AddressOf myInk_StrokesDeleting)
        StrokeHandler = New InkCollectorStrokeEventHandler(AddressOf myInk_Stroke)
        EditMovedHandler = New InkOverlaySelectionMovedEventHandler(AddressOf myInk_EditMoved)
        EditMovingHandler = New InkOverlaySelectionMovingEventHandler(AddressOf myInk_EditMoving)
        EditResizedHandler = New InkOverlaySelectionResizedEventHandler(AddressOf myInk_EditResized)
        EditResizingHandler = New InkOverlaySelectionResizingEventHandler(AddressOf myInk_EditResizing)
        MouseDownHandler = New InkCollectorMouseDownEventHandler(AddressOf myInk_MouseDown)
        MouseUpHandler = New InkCollectorMouseUpEventHandler(AddressOf myInk_MouseUp)
        InkSelectHandler = New InkOverlaySelectionChangedEventHandler(AddressOf myInk_SelectionChanged)
        AddHandler myInk.MouseMove, MouseMovehandler
        AddHandler myInk.StrokesDeleting, DeletingHandler
        AddHandler myInk.Stroke, StrokeHandler
        AddHandler myInk.SelectionMoved, EditMovedHandler
        AddHandler myInk.SelectionMoving, EditMovingHandler
        AddHandler myInk.SelectionResized, EditResizedHandler
        AddHandler myInk.SelectionResizing, EditResizingHandler
        AddHandler myInk.MouseDown, MouseDownHandler
        AddHandler myInk.MouseUp, MouseUpHandler
        AddHandler myInk.SelectionChanged, InkSelectHandler
        myInk.Enabled = bEnable
    End Sub

    ''' <summary>
    ''' Changes the page size and scales the figures, keeping the page's aspect ratio.
    ''' </summary>
    Public Sub ResizeFigurePoint(ByVal figure As CFigure, ByVal chgW As Double, ByVal chgSize As Size, ByVal blankW As Double, ByVal bFull As Boolean)
        Dim cur As New Size(CInt(chgW), chgSize.Height)
        figure.ZoomFigure(cur)
        If Not bFull AndAlso blankW <> 0 Then
            figure.MoveFigure(60, blankW, 0)
            figure.MakeFigure()
        End If
    End Sub

    Public Sub SetScaleWorkArea(ByVal caliRect As Rectangle, ByVal bResizeWorkArea As Boolean)
        If caliRect.Width <= 0 Or caliRect.Height <= 0 Then Exit Sub
        If bResizeWorkArea Then
            Dim h As Integer = CInt(picMain.Width * caliRect.Height / caliRect.Width)
            If h <> picMain.Height Then
                picMain.Height = h
                CreateBmp(False)
                ReDrawBitmap()
            End If
        End If
        SetDrawRect(picMain.Width, picMain.Height)
    End Sub

    Public Function GetMeasureString(ByVal sText As String, ByVal _font As Font, ByVal nWidth As Integer) As SizeF
        Using g As Graphics = picMain.CreateGraphics()
            Return g.MeasureString(sText, _font, nWidth)
        End Using
    End Function
#End Region

#Region "Undo"
    ''' <summary>
    ''' Saves the page as a new step of its undo history. Steps after the current one are
    ''' dropped and the oldest go beyond m_nMaxUndoBuf. bModify marks the book as changed and
    ''' restarts tmrSaveCache, whose tick takes the finished edit.
    ''' </summary>
    Public Sub SnapShot(Optional ByVal bModify As Boolean = True)
        If BoardSave Is Nothing Then Exit Sub
        Dim ws As CWorkSheet = BoardSave.GetCurrentWorkSheet()
        If ws Is Nothing Then Exit Sub
        Dim cur As CDrawings = ws.GetCurrentDrawings()
        Dim drawing As New CDrawings(myInk.Ink, FigureL, If(m_bStreamConnect, m_RecvFigList, Nothing), If(cur Is Nothing, Nothing, cur.m_ImgPath), If(cur Is Nothing, Nothing, cur.m_ImgTag), If(cur Is Nothing, 3.0F, cur.m_Layout), False)
        If cur IsNot Nothing AndAlso Not m_bStreamConnect Then cur.CopyTo(drawing.FigRecv)
        Do While ws.RedoBuf.Count - 1 > ws.Offset
            ws.RedoBuf.RemoveAt(ws.RedoBuf.Count - 1)
        Loop
        ws.Add(drawing)
        Do While ws.RedoBuf.Count > Math.Max(1, m_nMaxUndoBuf)
            ws.RedoBuf.RemoveAt(0)
            ws.Offset -= 1
        Loop
        If bModify Then
            m_bModified = True
            ws.Modified = True
            tmrSaveCache.Stop()
            tmrSaveCache.Start()
        End If
        frmMDI.MainMenuStripControl1.Set_UndoAndRedo()
    End Sub

    ''' <summary>
    ''' The streaming side's snapshot: bRedraw redraws the page from its figures first, and
    ''' bPushBoard keeps the page in the book afterwards. bRecv marks what came from the session.
    ''' </summary>
    Public Sub SnapShot(ByVal bModify As Boolean, ByVal bPushBoard As Boolean, ByVal bRedraw As Boolean, ByVal bRecv As Boolean)
        If bRedraw Then ReDrawBitmap(True, False, bRecv)
        SnapShot(bModify)
        If bPushBoard Then PushBoardSave()
    End Sub

    Public Sub SetUndo()
        StepHistory(-1)
    End Sub

    Public Sub SetRedo()
        StepHistory(1)
    End Sub

    Private Sub StepHistory(ByVal nStep As Integer)
        If BoardSave Is Nothing OrElse m_bStreamConnect Then Exit Sub
        Dim ws As CWorkSheet = BoardSave.GetCurrentWorkSheet()
        If ws Is Nothing Then Exit Sub
        Dim target As Integer = ws.Offset + nStep
        If target < 0 Or target > ws.RedoBuf.Count - 1 Then Exit Sub
        If RTB IsNot Nothing Then RTB_LostFocus(True)
        SetFigUnSelect()
        ws.Offset = target
        DoTimeTravel(BoardSave, False, False)
        m_bModified = True
        frmMDI.MainMenuStripControl1.Set_UndoAndRedo()
    End Sub

    ''' <summary>
    ''' Shows the current step of the board's current page: its ink, figures and background.
    ''' bRefresh refreshes the page list, bScroll scrolls back to the top.
    ''' </summary>
    Public Sub DoTimeTravel(ByVal board As CRedo, ByVal bRefresh As Boolean, ByVal bScroll As Boolean)
        If board Is Nothing Then Exit Sub
        Dim drawing As CDrawings = board.GetCurrentDrawings()
        If drawing Is Nothing Then Exit Sub
        If RTB IsNot Nothing Then RTB_LostFocus(True)
        m_SelFig.Clear()
        m_GroupFig.Clear()
        FigureL.Clear()
        drawing.CopyTo(FigureL)
        If m_RecvFigList IsNot Nothing Then
            m_RecvFigList.Clear()
            drawing.CopyTo(m_RecvFigList)
        End If
        myInk.Ink.Load(drawing.InkBuf)
        Dim bk As Image = drawing.GetBKImage()
        If bk IsNot Nothing Then picMain.BackgroundImage = bk
        For Each fig As CFigure In FigureL
            fig.ZoomFigure(picMain.Size)
        Next
        If bScroll Then AutoScrollPosition = New Point(0, 0)
        ReDrawBitmap(True, False)
        picEditLayer.Invalidate()
        If bRefresh Then RefreshPreview(False, True)
    End Sub

    ''' <summary>
    ''' Adds a page after the current one and makes it current, as DIPushBoardSave makes its pages:
    ''' the canvas's ink and figures (AddCurScreen clears the canvas first, DuplicateScreen keeps
    ''' it) on the gallery paper, or with bBackgroundCopy or without that file on a copy of the
    ''' current background. With bCopy the page copies the current page's stored drawings, as
    ''' DIPushBoardSaveDuplicate does. Without arguments the page is empty.
    ''' </summary>
    Public Sub PushBoardSave()
        AllClearObject()
        PushBoardSave(-1, False, False)
    End Sub

    Public Sub PushBoardSave(ByVal nIndex As Integer, ByVal bBackgroundCopy As Boolean, ByVal bCopy As Boolean)
        SyncLock PushBoardSync
            Dim bk As Image = Nothing
            Dim sPaper As String = String.Format("{0}\Gallery\Note\no_01.png", Application.StartupPath)
            If Not bBackgroundCopy AndAlso File.Exists(sPaper) Then
                bk = New Bitmap(New MemoryStream(File.ReadAllBytes(sPaper)))
                bk.Tag = "no_01.png"
            ElseIf picMain.BackgroundImage IsNot Nothing Then
                bk = CType(picMain.BackgroundImage.Clone(), Image)
                bk.Tag = picMain.BackgroundImage.Tag
            End If
            Dim drawing As CDrawings = If(bCopy, New CDrawings, New CDrawings(myInk.Ink, FigureL, bk, 3.0F, False))
            If bCopy Then BoardSave.GetCurrentDrawings().CopyTo(drawing)
            If bk IsNot Nothing Then bk.Dispose()
            Dim ws As New CWorkSheet
            ws.Add(drawing)
            ws.calibrationRect = GetSelectPaperSize()
            ws.szLastUpdateDate = DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss")
            If nIndex < 0 Or nIndex > BoardSave.Cnt() Then
                BoardSave.Insert(ws)
            Else
                BoardSave.Insert(nIndex, ws)
                BoardSave.SetOffSet(nIndex)
            End If
            m_bModified = True
        End SyncLock
    End Sub

    Public Sub GetSavedBoardPrev()
        If BoardSave Is Nothing OrElse Not BoardSave.IsPrev() Then Exit Sub
        If RTB IsNot Nothing Then RTB_LostFocus(True)
        BoardSave.MoveOffSet(-1)
        DoTimeTravel(BoardSave, True, True)
    End Sub

    Public Sub GetSavedBoardNext()
        If BoardSave Is Nothing OrElse Not BoardSave.IsNext() Then Exit Sub
        If RTB IsNot Nothing Then RTB_LostFocus(True)
        BoardSave.MoveOffSet(1)
        DoTimeTravel(BoardSave, True, True)
    End Sub

    ''' <summary>
    ''' Turns the strokes of the ink overlay into pen figures, so that pages keep one kind of stroke.
    ''' </summary>
    Public Sub AllBoardInkToFigure()
        If myInk Is Nothing OrElse myInk.Ink.Strokes.Count = 0 Then Exit Sub
        For Each stk As Stroke In myInk.Ink.Strokes
            Dim pts() As Point = stk.GetPoints()
            If pts.Length = 0 Then Continue For
            Dim fig As CFigure = Nothing
            For i As Integer = 0 To pts.Length - 1
                Dim p As Point = pts(i)
                myInk.Renderer.InkSpaceToPixel(m_GrBmp, p)
                If fig Is Nothing Then
                    fig = SetFigureList(90, 90, p, p, False, False)
                End If
                fig.m_Stroke.AddItem(p, 255)
            Next
            fig.MakeFigure()
        Next
        myInk.Ink.DeleteStrokes(myInk.Ink.Strokes)
        ReDrawBitmap()
    End Sub
#End Region

#Region "Cursors"
    ''' <summary>
    ''' bNull True hides the pointer over the page while drawing with the pen device; False shows
    ''' the pen-sized cursor again.
    ''' </summary>
    Public Sub SetNullCursor(ByVal bNull As Boolean)
        If bNull AndAlso bPenConnect Then
            picMain.Cursor = New System.Windows.Forms.Cursor(New Bitmap(1, 1).GetHicon())
        ElseIf m_DrawPen IsNot Nothing Then
            SetCursorFromPen(m_DrawPen.Width, m_DrawPen.Color)
        End If
    End Sub

    ''' <summary>
    ''' Restores the cursor of the mode after a stroke; bNull True hides it while the pen draws.
    ''' </summary>
    Public Sub SetNullCursor2(ByVal bNull As Boolean)
        If bNull Then
            SetNullCursor(True)
        Else
            Select Case m_nMode
                Case 90, 91, 92
                    If m_DrawPen IsNot Nothing Then SetCursorFromPen(m_DrawPen.Width, m_DrawPen.Color)
                Case 9
                    picMain.Cursor = Cursors.IBeam
            End Select
        End If
    End Sub

    ''' <summary>
    ''' A round cursor of the pen's width and colour, with its hot spot in the middle.
    ''' </summary>
    Public Sub SetCursorFromPen(ByVal nWidth As Single, ByVal penColor As Color)
        Dim d As Integer = Math.Max(3, CInt(nWidth))
        Dim bmp As New Bitmap(d + 2, d + 2)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.SmoothingMode = SmoothingMode.AntiAlias
            Using br As New SolidBrush(Color.FromArgb(255, penColor.R, penColor.G, penColor.B))
                g.FillEllipse(br, 1, 1, d - 1, d - 1)
            End Using
        End Using
        Try
            picMain.Cursor = ZENDERIOImageCursor.CreateCursor(bmp, bmp.Width \ 2, bmp.Height \ 2)
        Catch ex As Exception
            picMain.Cursor = Cursors.Cross
        End Try
    End Sub
#End Region

#Region "Eraser"
    ''' <summary>
    ''' Enters eraser mode 12 with sub-mode nSub: 41 line eraser, 42-44 free erasers, 45 region,
    ''' 93-95 cut erasers.
    ''' </summary>
    Public Sub SetEraser(ByVal nSub As Integer, ByVal bSetBtnImage As Boolean)
        If RTB IsNot Nothing Then RTB_LostFocus(True)
        SetModeChange(12, nSub, bSetBtnImage)
        m_nEraserModeSave = nSub
        SetEraserThick(nSub, True)
    End Sub

    ''' <summary>
    ''' Sets the eraser width for the sub-mode and, with bCursor, a cursor of that size.
    ''' </summary>
    Public Sub SetEraserThick(ByVal nSub As Integer, ByVal bCursor As Boolean)
        Dim szTarget As Size = If(BoardSave Is Nothing OrElse BoardSave.m_WorkAreaOrg = Size.Empty, picMain.ClientSize, BoardSave.m_WorkAreaOrg)
        Select Case nSub
            Case 95, 44 : m_nEraserCursorWidth = CInt(CBizCom.GetRealThick(3, szTarget) * 2)
            Case 94, 43 : m_nEraserCursorWidth = CInt(CBizCom.GetRealThick(5, szTarget) * 3)
            Case 93, 42 : m_nEraserCursorWidth = CInt(CBizCom.GetRealThick(7, szTarget) * 4)
            Case Else : m_nEraserCursorWidth = 2
        End Select
        m_nEraserCursorWidth = Math.Max(2, m_nEraserCursorWidth)
        m_nEraserThick = m_nEraserCursorWidth
        If m_DrawPen IsNot Nothing Then m_DrawPen.Dispose()
        m_DrawPen = New Pen(Color.FromArgb(128, Color.LightGray), m_nEraserCursorWidth)
        m_DrawPen.StartCap = LineCap.Round
        m_DrawPen.EndCap = LineCap.Round
        m_DrawPen.LineJoin = LineJoin.Round
        If bCursor Then
            If nSub = 41 Or nSub = 45 Then
                picMain.Cursor = Cursors.Cross
            Else
                SetCursorFromPen(m_nEraserCursorWidth, Color.Gray)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The topmost figure whose line passes within the eraser width of pt, else Nothing.
    ''' </summary>
    Public Function IsFigOver(ByVal pt As PointF) As CFigure
        Dim r As Single = Math.Max(2, m_nEraserCursorWidth / 2.0F)
        For i As Integer = FigureL.Count - 1 To 0 Step -1
            Dim fig As CFigure = CType(FigureL(i), CFigure)
            If fig.m_nMode = 12 Then Continue For
            Dim rc As RectangleF = fig.GetThickRect()
            rc.Inflate(r, r)
            If Not rc.Contains(pt) Then Continue For
            If Not IsStroke(fig.m_nMode) Then Return fig
            For j As Integer = 0 To fig.m_Stroke.Count - 1
                Dim p As PointF = fig.m_Stroke.GetItemPoint(j)
                If Math.Abs(p.X - pt.X) <= r + fig.m_nThick AndAlso Math.Abs(p.Y - pt.Y) <= r + fig.m_nThick Then Return fig
            Next
        Next
        Return Nothing
    End Function

    Private Function DistToSegment(ByVal p As PointF, ByVal a As PointF, ByVal b As PointF) As Double
        Dim dx As Double = b.X - a.X, dy As Double = b.Y - a.Y
        Dim len2 As Double = dx * dx + dy * dy
        Dim t As Double = 0
        If len2 > 0 Then t = Math.Max(0, Math.Min(1, ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / len2))
        Dim cx As Double = a.X + t * dx, cy As Double = a.Y + t * dy
        Return Math.Sqrt((p.X - cx) ^ 2 + (p.Y - cy) ^ 2)
    End Function

    Private Function IsOnEraserPath(ByVal p As PointF, ByVal r As Double) As Boolean
        If m_ErsrCutArr.Count = 1 Then Return DistToSegment(p, CType(m_ErsrCutArr(0), PointF), CType(m_ErsrCutArr(0), PointF)) <= r
        For k As Integer = 1 To m_ErsrCutArr.Count - 1
            If DistToSegment(p, CType(m_ErsrCutArr(k - 1), PointF), CType(m_ErsrCutArr(k), PointF)) <= r Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Cuts the strokes of figList along the eraser path m_ErsrCutArr of width nWidth. A stroke
    ''' that loses points keeps its first remaining run (change, type 1); the other runs become new
    ''' figures after it (add, type 0); a stroke with nothing left is removed (delete, type 2).
    ''' Each step is recorded in eraseCutArray.
    ''' </summary>
    Public Sub DoEraserCut2(ByVal figList As ArrayList, ByVal nWidth As Integer)
        If eraseCutArray Is Nothing Then eraseCutArray = New List(Of EraseCutItem)
        eraseCutArray.Clear()
        If m_ErsrCutArr Is Nothing OrElse m_ErsrCutArr.Count = 0 Then Exit Sub
        Dim r As Double = Math.Max(1, nWidth / 2.0)
        For i As Integer = figList.Count - 1 To 0 Step -1
            Dim fig As CFigure = CType(figList(i), CFigure)
            If Not IsStroke(fig.m_nMode) OrElse fig.m_Stroke Is Nothing Then Continue For
            Dim runs As New List(Of Integer())
            Dim runStart As Integer = -1
            Dim n As Integer = fig.m_Stroke.Count
            For j As Integer = 0 To n - 1
                Dim bCut As Boolean = IsOnEraserPath(fig.m_Stroke.GetItemPoint(j), r + fig.m_nThick / 2.0)
                If Not bCut AndAlso runStart < 0 Then runStart = j
                If bCut AndAlso runStart >= 0 Then
                    runs.Add(New Integer() {runStart, j - 1})
                    runStart = -1
                End If
            Next
            If runStart = 0 Then Continue For
            If runStart >= 0 Then runs.Add(New Integer() {runStart, n - 1})
            If runs.Count = 0 Then
                Dim del As New EraseCutItem
                del.type = 2
                del.delIndex = i
                del.delFigure = fig
                eraseCutArray.Add(del)
                figList.RemoveAt(i)
                Continue For
            End If
            Dim org As New CFigure
            fig.CopyTo(org, True)
            For k As Integer = runs.Count - 1 To 1 Step -1
                Dim part As New CFigure
                part.CopyStroke(fig, runs(k)(0), runs(k)(1))
                part.m_ptStart = fig.m_ptStart
                part.m_ptEnd = fig.m_ptEnd
                part.MakeFigure()
                figList.Insert(i + 1, part)
                Dim add As New EraseCutItem
                add.type = 0
                add.addIndex = i + 1
                add.addFigure = part
                eraseCutArray.Add(add)
            Next
            Dim first As New CFigure
            first.CopyStroke(fig, runs(0)(0), runs(0)(1))
            fig.m_Stroke = first.m_Stroke
            fig.MakeFigure()
            Dim chg As New EraseCutItem
            chg.type = 1
            chg.chgIndex = i
            chg.orgIndex = i
            chg.orgFigure = org
            chg.chgFigure = fig
            eraseCutArray.Add(chg)
        Next
        If eraseCutArray.Count > 0 Then m_bFreeEraseOK = True
    End Sub

    ''' <summary>
    ''' Line eraser (41): removes every figure that the dragged line touches.
    ''' </summary>
    Public Sub DoEraserDelete()
        If m_ErsrCutArr Is Nothing Then Exit Sub
        m_ErsrCutArr.Add(m_ptMouseUp)
        For i As Integer = FigureL.Count - 1 To 0 Step -1
            Dim fig As CFigure = CType(FigureL(i), CFigure)
            Dim bHit As Boolean = False
            If IsStroke(fig.m_nMode) Then
                For j As Integer = 0 To fig.m_Stroke.Count - 1
                    If IsOnEraserPath(fig.m_Stroke.GetItemPoint(j), 2 + fig.m_nThick / 2.0) Then bHit = True : Exit For
                Next
            Else
                For Each o As Object In m_ErsrCutArr
                    If fig.GetThickRect().Contains(CType(o, PointF)) Then bHit = True : Exit For
                Next
            End If
            If bHit Then
                If m_bStreamConnect AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION Then frmMDI.SendEraserStroke(m_nMode, m_nSubMode, New List(Of UInt32)({fig.m_ObjSeq}))
                FigureL.RemoveAt(i)
                m_bFreeEraseOK = True
            End If
        Next
        m_ErsrCutArr.Clear()
    End Sub

    ''' <summary>
    ''' Region eraser (45): removes the figures inside the dragged rectangle.
    ''' </summary>
    Public Sub DeleteRegionAll()
        Dim rc As RectangleF = GetRegularRectFromPoint(m_ptMouseDown, m_ptMouseUp)
        Dim bDel As Boolean = False
        For i As Integer = FigureL.Count - 1 To 0 Step -1
            Dim fig As CFigure = CType(FigureL(i), CFigure)
            If rc.Contains(fig.GetThickRect()) Then
                FigureL.RemoveAt(i)
                bDel = True
            End If
        Next
        m_rectMouseMove = Rectangle.Empty
        If bDel Then
            ReDrawBitmap()
            SnapShot(True)
        End If
    End Sub

    ''' <summary>
    ''' Drops free-eraser figures that no longer cover any other figure after a move.
    ''' </summary>
    Public Sub ClearGabageEraser()
        For i As Integer = FigureL.Count - 1 To 0 Step -1
            Dim er As CFigure = CType(FigureL(i), CFigure)
            If er.m_nMode <> 12 Then Continue For
            Dim rc As RectangleF = er.GetThickRect()
            Dim bUsed As Boolean = False
            For j As Integer = 0 To i - 1
                Dim f As CFigure = CType(FigureL(j), CFigure)
                If f.m_nMode <> 12 AndAlso f.GetThickRect().IntersectsWith(rc) Then bUsed = True : Exit For
            Next
            If Not bUsed Then FigureL.RemoveAt(i)
        Next
    End Sub

    Private Sub tmrDelay_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrDelay.Tick
        tmrDelay.Stop()
        ReDrawBitmap()
        SnapShot(True)
    End Sub
#End Region

#Region "Selection"
    ''' <summary>
    ''' The handle code under pt for the current selection: 51-58 resize handles, 59 rotate,
    ''' 60 inside, 61 over another figure, -1 outside, 0 with nothing selected.
    ''' </summary>
    Public Function CatchEditFigure(ByVal pt As Point) As Integer
        If m_SelFig Is Nothing OrElse m_SelFig.Count = 0 Then
            For Each f As CFigure In FigureL
                If f.GetSelectRect().Contains(pt) Then Return EditAngleDown
            Next
            Return 0
        End If
        Dim fig As CFigure = If(m_GroupFig.IsExistGroup(), m_GroupFig.m_Fig, CType(m_SelFig(0), CFigure))
        Dim rc As RectangleF = fig.GetSelectRect()
        fig.SetEditPoint(rc)
        Const HIT As Single = 6
        For i As Integer = 0 To Math.Min(fig.m_ptEdit.Length, EditPointCode.Length) - 1
            Dim p As PointF = fig.m_ptEdit(i)
            If Math.Abs(p.X - pt.X) <= HIT AndAlso Math.Abs(p.Y - pt.Y) <= HIT Then Return EditPointCode(i)
        Next
        If rc.Contains(pt) Then Return EditFromInsideTF
        For Each f As CFigure In FigureL
            If f.GetSelectRect().Contains(pt) Then Return EditAngleDown
        Next
        Return EditOutside
    End Function

    ''' <summary>
    ''' Selects the topmost figure under pt alone, or clears the selection.
    ''' </summary>
    Public Sub CatchFigure(ByVal pt As Point)
        SetFigUnSelect()
        For i As Integer = FigureL.Count - 1 To 0 Step -1
            Dim fig As CFigure = CType(FigureL(i), CFigure)
            If fig.m_nMode <> 12 AndAlso fig.GetSelectRect().Contains(pt) Then
                fig.m_bSelected = True
                m_SelFig.Add(fig)
                SetFigSelectGroup()
                Exit For
            End If
        Next
        m_bEditFigRedraw = True
    End Sub

    ''' <summary>
    ''' Selects the figures inside the dragged rectangle; with Ctrl they are added to the selection.
    ''' </summary>
    Public Sub SelectRegionAll(ByVal bCtrlKey As Boolean)
        Dim rc As RectangleF = GetRegularRectFromPoint(GetEditPoint(Point.Round(m_ptMouseDown)), GetEditPoint(Point.Round(m_ptMouseUp)))
        If Not bCtrlKey Then SetFigUnSelect()
        For Each fig As CFigure In FigureL
            If fig.m_nMode <> 12 AndAlso Not m_SelFig.Contains(fig) AndAlso rc.Contains(fig.GetSelectRect()) Then
                fig.m_bSelected = True
                m_SelFig.Add(fig)
            End If
        Next
        If m_SelFig.Count > 0 Then SetFigSelectGroup()
        m_bEditFigRedraw = True
    End Sub

    Public Sub SetEditChange(ByVal nMode As Integer)
        m_nModeOld = m_nMode
        m_nMode = nMode
        m_nSubMode = 0
        picEditLayer.Visible = True
        picEditLayer.BringToFront()
        picEditLayer.AllowDrop = picMain.AllowDrop
    End Sub

    ''' <summary>
    ''' Enters figure edit (71) or, with nMode 96, lasso selection.
    ''' </summary>
    Public Sub SetEditFig()
        SetEditFig(False, 71)
    End Sub

    Public Sub SetEditFig(ByVal bSetBtnImage As Boolean, ByVal nMode As Integer)
        If RTB IsNot Nothing Then RTB_LostFocus(True)
        SetModeChange(nMode, nMode, bSetBtnImage)
        m_nMode = nMode
        picEditLayer.Visible = True
        picEditLayer.BringToFront()
        picEditLayer.AllowDrop = picMain.AllowDrop
        If m_EditLayer IsNot Nothing Then m_EditLayer.Clear(Color.Transparent)
        picMain.Cursor = Cursors.Arrow
    End Sub

    Public Sub SelectAllFigure()
        If RTB IsNot Nothing Then RTB_LostFocus(True)
        If m_nMode <> FIGEDIT And m_nMode <> INKEDIT Then SetEditChange(FIGEDIT)
        SetFigSelect(True)
        SetEditOriginFigures()
        ReDrawBitmap(True, True)
        picEditLayer.Invalidate()
    End Sub

    Private Sub SelectAllToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SelectAllToolStripMenuItem.Click
        SelectAllFigure()
    End Sub

    Private Sub BringToFrontToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BringToFrontToolStripMenuItem.Click
        SetFigZOrder(1)
    End Sub

    Private Sub BringToBehindToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BringToBehindToolStripMenuItem.Click
        SetFigZOrder(2)
    End Sub
#End Region

#Region "Clipboard"
    Private Const CLIP_FORMAT As String = "MiralixFigures"

    Public Sub DoCopyEvent()
        Select Case m_nMode
            Case FIGEDIT, FIGGROUP
                If m_SelFig.Count = 0 Then Exit Sub
                If m_ClipFig Is Nothing Then m_ClipFig = New ArrayList
                m_ClipFig.Clear()
                For Each fig As CFigure In m_SelFig
                    Dim cp As New CFigure
                    fig.CopyTo(cp)
                    cp.m_bSelected = False
                    cp.m_GroupParent = Nothing
                    m_ClipFig.Add(cp)
                Next
                If frmMDI.m_bDropBox Then frmMDI.BookPanelControl.CopyCloudFigure(m_ClipFig)
                BoardSave.ResetPasteCnt()
                Dim bmp As New Bitmap(m_Bmp.Width, m_Bmp.Height)
                Using g As Graphics = Graphics.FromImage(bmp)
                    For Each fig As CFigure In m_ClipFig
                        fig.DrawFigure(g)
                    Next
                End Using
                Try
                    Clipboard.SetImage(bmp)
                Catch ex As Exception
                    ConsoleWriteLine("DoCopyEvent clipboard : " & ex.Message)
                End Try
        End Select
    End Sub

    Public Sub DoCutEvent()
        If m_SelFig.Count = 0 Then Exit Sub
        DoCopyEvent()
        DoDeleteEvent()
    End Sub

    ''' <summary>
    ''' Pastes the copied figures shifted by INCRE_POINT per paste, else a clipboard image or text.
    ''' The pasted figures become the selection.
    ''' </summary>
    Public Sub DoPasteEvent()
        If RTB IsNot Nothing Then Exit Sub
        If frmMDI.m_bDropBox Then m_ClipFig = If(frmMDI.BookPanelControl.PasteCloudFigure(picMain.Size), m_ClipFig)
        If m_ClipFig IsNot Nothing AndAlso m_ClipFig.Count > 0 Then
            BoardSave.AddPasteCnt()
            Dim d As Integer = INCRE_POINT * BoardSave.GetPasteCnt()
            SetEditChange(FIGEDIT)
            SetFigUnSelect()
            For Each fig As CFigure In m_ClipFig
                Dim cp As New CFigure
                fig.CopyTo(cp)
                cp.m_ObjSeq = GetRandomFigureID()
                cp.MoveFigure(60, d, d)
                cp.MakeFigure()
                cp.m_bSelected = True
                FigureL.Add(cp)
                m_SelFig.Add(cp)
            Next
            SetFigSelectGroup()
        ElseIf Clipboard.ContainsImage() Then
            SetImage(Clipboard.GetImage())
        ElseIf Clipboard.ContainsText() Then
            Dim pt As PointF = If(m_ptInkCopy.IsEmpty, New PointF(picMain.Width / 4, picMain.Height / 4), CType(m_ptInkCopy, PointF))
            TransTextToMake(Clipboard.GetText(), New RectangleF(pt, New SizeF(picMain.Width / 2, 20)))
            Exit Sub
        Else
            Exit Sub
        End If
        SetEditOriginFigures()
        ReDrawBitmap(True, True)
        picEditLayer.Invalidate()
        SnapShot(True)
    End Sub

    Public Sub DoDeleteEvent()
        If m_SelFig.Count = 0 Then Exit Sub
        For Each fig As CFigure In m_SelFig
            If m_bStreamConnect AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION Then frmMDI.SendEraserStroke(m_nMode, m_nSubMode, New List(Of UInt32)({fig.m_ObjSeq}))
            FigureL.Remove(fig)
        Next
        SetFigUnSelect()
        EditOriginalFiguresRect = RectangleF.Empty
        EditOriginalFiguresAngel = 0
        ReDrawBitmap(True, False)
        picEditLayer.Invalidate()
        SnapShot(True)
    End Sub

    Private Sub copyMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles copyMenuItem.Click
        DoCopyEvent()
    End Sub

    Private Sub cutMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cutMenuItem.Click
        DoCutEvent()
    End Sub

    Private Sub pasteMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pasteMenuItem.Click
        DoPasteEvent()
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DeleteToolStripMenuItem.Click
        DoDeleteEvent()
    End Sub

    Private Sub SendBookToEmail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SendBookToEmail.Click
        SendToEmail(m_SelFig.Count > 0)
    End Sub

    Private Sub ConvertToNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ConvertToNext.Click
        ConvertToNext.ShowDropDown()
    End Sub

    Private Sub ConvertToText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ConvertToText.Click
        Dim sText As String = String.Empty
        Dim rc As RectangleF
        If GetTranslateText(sText, rc, True) Then TransTextToMake(sText, rc)
    End Sub

    Private Sub ConvertToEmail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ConvertToEmail.Click
        Dim sText As String = String.Empty
        Dim rc As RectangleF
        If GetTranslateText(sText, rc, False) Then TranslateToEmail(sText)
    End Sub
#End Region

#Region "Drop"
    Private Sub picMain_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles picMain.DragEnter, picEditLayer.DragEnter
        If CType(sender, Control).AllowDrop AndAlso e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Dropped images are inserted at the drop point, other documents through the office import.
    ''' In Select mode the edit layer, which covers the page, is repainted with the new selection.
    ''' </summary>
    Private Sub picMain_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles picMain.DragDrop, picEditLayer.DragDrop
        Dim files() As String = TryCast(e.Data.GetData(DataFormats.FileDrop), String())
        If files Is Nothing Then Exit Sub
        Dim pt As Point = picMain.PointToClient(New Point(e.X, e.Y))
        For Each f As String In files
            Select Case Path.GetExtension(f).ToLower()
                Case ".jpg", ".jpeg", ".bmp", ".gif", ".png", ".tif", ".tiff"
                    SetImage(f, pt, True)
                Case Else
                    SetOffice(f, pt)
            End Select
        Next
        SnapShot(True)
        If picEditLayer.Visible Then
            ReDrawBitmap(False, True)
            picEditLayer.Invalidate()
        End If
    End Sub
#End Region

#Region "Text"
    ''' <summary>
    ''' Opens a text box over the text figure fig. bFocus gives it the keyboard.
    ''' </summary>
    Public Sub RTB_Make(ByVal fig As CFigure, ByVal bFocus As Boolean)
        If RTB IsNot Nothing Then RTB_LostFocus(True)
        bMakeRTB = True
        RTBfg = fig
        RTBRotate = fig.m_dFigAngle
        fig.m_bFocus = True
        fig.m_bDrawText = False
        RTB = New TransparentRichTextBox()
        RTB.BorderStyle = BorderStyle.None
        RTB.Multiline = True
        RTB.ScrollBars = RichTextBoxScrollBars.None
        RTB.Font = New Font(If(String.IsNullOrEmpty(fig.m_FontName), frmMDI.GetDefaultFontName(), fig.m_FontName), If(fig.m_FontSize > 0, fig.m_FontSize, 12.0F))
        RTB.ForeColor = fig.m_Color
        RTB.Text = If(fig.m_text, String.Empty)
        RTB.SelectAll()
        RTB.SelectionAlignment = CType(fig.m_Align, HorizontalAlignment)
        RTB.Location = New Point(CInt(fig.m_ptStart.X), CInt(fig.m_ptStart.Y))
        Dim sz As Size = RTB.GetTextSize()
        RTB.Size = New Size(Math.Max(CInt(fig.m_Rect.Width), Math.Max(40, sz.Width + 10)), Math.Max(CInt(fig.m_Rect.Height), Math.Max(20, sz.Height + 4)))
        BeforeRTBwidth = RTB.Width
        BeforeRTBheight = RTB.Height
        oldText = RTB.Text
        InputoldText = RTB.Text
        picMain.Controls.Add(RTB)
        RTB.BringToFront()
        RTB.SelectionStart = RTB.TextLength
        If bFocus Then RTB.Focus()
        bMakeRTB = False
    End Sub

    ''' <summary>
    ''' Closes the text box: its text goes into the figure (an empty text removes the figure),
    ''' the page is redrawn and, with bSnap, a changed text is saved as an undo step.
    ''' </summary>
    Public Sub RTB_LostFocus(ByVal bSnap As Boolean)
        If RTB Is Nothing Then Exit Sub
        Dim box As TransparentRichTextBox = RTB
        Dim fig As CFigure = RTBfg
        RTB = Nothing
        Dim bChanged As Boolean = False
        If fig IsNot Nothing Then
            bChanged = Not String.Equals(If(fig.m_text, String.Empty), box.Text)
            fig.m_text = box.Text
            fig.m_FontName = box.Font.Name
            fig.m_FontSize = box.Font.Size
            fig.m_Color = box.ForeColor
            fig.m_bFocus = False
            fig.m_bDrawText = True
            fig.m_ptEnd = New PointF(fig.m_ptStart.X + box.Width, fig.m_ptStart.Y + box.Height)
            fig.MakeFigure()
            If String.IsNullOrEmpty(fig.m_text.Trim()) Then
                FigureL.Remove(fig)
                m_SelFig.Remove(fig)
                bChanged = True
            ElseIf bChanged AndAlso m_bStreamConnect AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION Then
                box.m_objId = fig.m_ObjSeq
                If bEditOriginalText Then frmMDI.SendEditText(New PNFOBJ_Edit(0, PNF_EDIT_ACTIONSUB.PNF_EDITSUB_CHG_TEXT, 1, 1, 0, Color.FromArgb(0, 0, 0, 0), 0, 0, Point.Empty, 0), box) Else frmMDI.SendText(box)
            End If
        End If
        picMain.Controls.Remove(box)
        box.Dispose()
        RTBfg = Nothing
        ReDrawBitmap(True, False)
        If bSnap AndAlso bChanged Then SnapShot(True)
    End Sub

    ''' <summary>
    ''' Redraws the page without the text of fig, which the open box shows.
    ''' </summary>
    Public Sub TextReDraw(ByVal fig As CFigure)
        fig.m_bDrawText = False
        ReDrawBitmap(True, False)
    End Sub

    ''' <summary>
    ''' Starts a new text figure at pt and opens its box.
    ''' </summary>
    Public Sub Select_Text(ByVal pt As PointF)
        Dim fig As New CFigure
        fig.m_nMode = 9
        fig.m_nSubMode = 9
        fig.m_ptStart = pt
        fig.m_ptEnd = New PointF(pt.X + 40, pt.Y + 20)
        fig.m_WorkAreaOrg = picMain.ClientSize
        fig.m_WorkAreaCur = picMain.ClientSize
        fig.m_nAlpha = g_AlphaVal
        fig.m_text = String.Empty
        fig.m_FontName = frmMDI.GetDefaultFontName()
        fig.m_FontSize = frmMDI.GetDefaultFontSize()
        fig.m_Color = frmMDI.GetDefaultFontColor()
        fig.m_bResize = True
        fig.MakeFigure()
        FigureL.Add(fig)
        RTB_Make(fig, True)
    End Sub

    ''' <summary>
    ''' Fits the open box to its text after a font change.
    ''' </summary>
    Public Sub Outside_RTBResize()
        If RTB Is Nothing Then Exit Sub
        Dim sz As Size = RTB.GetTextSize()
        RTB.Size = New Size(Math.Max(40, sz.Width + 10), Math.Max(20, sz.Height + 4))
        If RTBfg IsNot Nothing Then RTBfg.m_ptEnd = New PointF(RTBfg.m_ptStart.X + RTB.Width, RTBfg.m_ptStart.Y + RTB.Height)
        BeforeRTBwidth = RTB.Width
        BeforeRTBheight = RTB.Height
    End Sub

    ''' <summary>
    ''' Copies the box's text and style into its figure and repaints the box.
    ''' </summary>
    Public Sub RTB_MakeImage(ByVal sender As Object)
        If RTB Is Nothing OrElse RTBfg Is Nothing Then Exit Sub
        RTBfg.m_text = RTB.Text
        RTBfg.m_Color = RTB.ForeColor
        RTB.Invalidate()
    End Sub

    Private Sub RTB_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RTB.TextChanged
        If bMakeRTB Then Exit Sub
        Outside_RTBResize()
        InputoldText = RTB.Text
    End Sub
#End Region

#Region "Recognition"
    ''' <summary>
    ''' Recognises the selected strokes through the handwriting engine. Returns their text and
    ''' bounds; bRemove takes the strokes off the page. Needs a used OCR licence.
    ''' </summary>
    Public Function GetTranslateText(ByRef sText As String, ByRef rect As RectangleF, ByVal bRemove As Boolean) As Boolean
        Dim strokes As New List(Of CFigure)
        For Each fig As CFigure In m_SelFig
            If IsStroke(fig.m_nMode) Then strokes.Add(fig)
        Next
        If strokes.Count = 0 Then Return False
        sText = RecognizeFigures(strokes)
        If String.IsNullOrEmpty(sText) Then Return False
        rect = RectangleF.Empty
        For Each fig As CFigure In strokes
            rect = If(rect.IsEmpty, fig.GetThickRect(), RectangleF.Union(rect, fig.GetThickRect()))
        Next
        If bRemove Then
            For Each fig As CFigure In strokes
                FigureL.Remove(fig)
            Next
            SetFigUnSelect()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Feeds the strokes to PenRecognize's engine and returns its text, or Nothing when the
    ''' licence or the engine refuses.
    ''' </summary>
    Private Function RecognizeFigures(ByVal figs As List(Of CFigure)) As String
        If m_bTextConvert <> CryptResult.USED Then
            CBizCom.PNFMsgBox(CBizCom.PSMGetString(1438))
            Return Nothing
        End If
        Dim recog As PenRecognize.InputRecognition = Nothing
        Try
            recog = New PenRecognize.InputRecognition(Me, GetOCRSelectLanguage(), G_APP_NAME)
            If Not recog.InitRecognition() Then
                CBizCom.PNFMsgBox(CBizCom.PSMGetString(1237))
                Return Nothing
            End If
            For Each fig As CFigure In figs
                fig.AddTrasPoint(recog)
            Next
            recog.Start()
            Return recog.GetText
        Catch ex As Exception
            CBizCom.PNFMsgBox(ex.Message)
            Return Nothing
        Finally
            If recog IsNot Nothing Then recog.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Handwriting mode: the strokes written on picSub become a text figure at the writing spot.
    ''' </summary>
    Private Sub tmrRecog_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrRecog.Tick
        tmrRecog.Stop()
        If myInkSub Is Nothing OrElse myInkSub.Ink.Strokes.Count = 0 Then Exit Sub
        Dim figs As New List(Of CFigure)
        Dim rect As RectangleF = RectangleF.Empty
        For Each stk As Stroke In myInkSub.Ink.Strokes
            Dim fig As New CFigure
            fig.m_nMode = 90
            fig.m_Stroke = New CPNFStroke()
            For Each p As Point In stk.GetPoints()
                Dim px As Point = p
                myInkSub.Renderer.InkSpaceToPixel(m_GrBmp, px)
                fig.m_Stroke.AddItem(px, 255)
                rect = If(rect.IsEmpty, New RectangleF(px.X, px.Y, 1, 1), RectangleF.Union(rect, New RectangleF(px.X, px.Y, 1, 1)))
            Next
            figs.Add(fig)
        Next
        myInkSub.Ink.DeleteStrokes(myInkSub.Ink.Strokes)
        picSub.Invalidate()
        Dim sText As String = RecognizeFigures(figs)
        If Not String.IsNullOrEmpty(sText) Then TransTextToMake(sText, rect)
    End Sub

    ''' <summary>
    ''' Points the user to the download of the handwriting recognizer (nType 0 or 1) or of a language pack.
    ''' </summary>
    Public Sub ViewInkRcogInstallInfo(ByVal nType As Integer)
        Dim dlg As New frmInkRecogInstall()
        dlg.m_nChanel = nType
        dlg.ShowDialog()
        dlg.Dispose()
    End Sub
#End Region

#Region "Page"
    ''' <summary>
    ''' Sets the page background: from a file, an image, or with no argument from a file the user
    ''' picks. nLayout is the CDrawings layout (3 stretched, 4 centred, 2 as chosen).
    ''' </summary>
    Public Sub SetBKImage()
        openFileDlg.Filter = "Image|*.jpg;*.jpeg;*.bmp;*.gif;*.png"
        If openFileDlg.ShowDialog() = DialogResult.OK Then SetBKImage(openFileDlg.FileName, 2)
    End Sub

    Public Sub SetBKImage(ByVal fileName As String, ByVal nLayout As Integer)
        SetBKImage(fileName, True, nLayout)
    End Sub

    Public Sub SetBKImage(ByVal fileName As String, ByVal bSnap As Boolean, ByVal nLayout As Integer)
        If Not File.Exists(fileName) Then Exit Sub
        Dim img As Image
        Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read)
            img = New Bitmap(Image.FromStream(fs))
        End Using
        img.Tag = Path.GetFileName(fileName)
        SetBKImage(img, bSnap, nLayout)
    End Sub

    Public Sub SetBKImage(ByVal img As Image, ByVal bSnap As Boolean, ByVal nLayout As Integer)
        picMain.BackgroundImage = img
        picMain.BackgroundImageLayout = If(nLayout = 4, ImageLayout.Center, ImageLayout.Stretch)
        Dim drawing As CDrawings = BoardSave.GetCurrentDrawings()
        If drawing IsNot Nothing Then
            drawing.SetBKImg(img)
            drawing.m_Layout = nLayout
        End If
        picMain.Invalidate()
        If bSnap Then SnapShot(True)
    End Sub

    ''' <summary>
    ''' Zooms by nStep steps of the zoom table (0 resets to 100%).
    ''' </summary>
    Public Sub SetMagnify(ByVal nStep As Integer)
        Zoom(nStep)
    End Sub

    ''' <summary>
    ''' Adds one page per image of the printed office document, each image as its background.
    ''' </summary>
    Public Sub SetImageEachPageFromWkDir(ByVal wDir As String, ByVal nOrientation As Single)
        If Not Directory.Exists(wDir) Then Exit Sub
        Dim files As New List(Of String)(Directory.GetFiles(wDir))
        files.Sort()
        Dim nIdx As Integer = BoardSave.OffSet
        For Each f As String In files
            Select Case Path.GetExtension(f).ToLower()
                Case ".jpg", ".bmp", ".gif", ".png", ".tif"
                    nIdx += 1
                    FigureL.Clear()
                    myInk.Ink.DeleteStrokes(myInk.Ink.Strokes)
                    PushBoardSave(nIdx, False, False)
                    BoardSave.m_nPageOrient = nOrientation
                    SetBKImage(f, False, 3)
            End Select
        Next
    End Sub

    Public Sub RefreshPreview(ByVal bAll As Boolean, ByVal bCurrent As Boolean)
        frmMDI.RefreshPreview(bAll, bCurrent)
    End Sub

    ''' <summary>
    ''' Makes page nIdx the current page and shows it, as the page list and the live session ask;
    ''' False when the book has no such page.
    ''' </summary>
    Public Function SetPage(ByVal nIdx As Integer) As Boolean
        If BoardSave Is Nothing OrElse nIdx < 0 OrElse nIdx >= BoardSave.Cnt() Then Return False
        If RTB IsNot Nothing Then RTB_LostFocus(True)
        BoardSave.SetOffSet(nIdx)
        DoTimeTravel(BoardSave, False, True)
        Return True
    End Function

    Public Sub SetPopupCenter(ByVal frm As Form)
        frm.StartPosition = FormStartPosition.Manual
        Dim rc As Rectangle = frmMDI.Bounds
        frm.Location = New Point(rc.Left + (rc.Width - frm.Width) \ 2, rc.Top + (rc.Height - frm.Height) \ 2)
    End Sub

    ''' <summary>
    ''' Shows where the receiver must sit when the page's work area does not fit the device.
    ''' Returns True when the popup was shown.
    ''' </summary>
    Public Function ShowDevicePositionPopUp() As Boolean
        If Not IsNotSupportDevicePosition() Then Return False
        frmMDI.ShowDevicePosition(Rectangle.Round(BoardSave.GetCurrentWorkSheet().calibrationRect), SmartMakerStationPosition)
        Return True
    End Function

    ''' <summary>
    ''' The most recently saved notebook under the default folder, or an empty string. The path
    ''' is written as the program writes its own (DEFAULT_PATH & "\" & name; Mono lists it with '/'), so SetPNF
    ''' takes it for a book of the library and the book list finds it.
    ''' </summary>
    Public Function GetLastBookPath() As String
        If Not Directory.Exists(CBizCom.DEFAULT_PATH) Then Return String.Empty
        Dim last As String = String.Empty
        For Each f As String In Directory.GetFiles(CBizCom.DEFAULT_PATH, "*.lol2", SearchOption.AllDirectories)
            If last = String.Empty OrElse File.GetLastWriteTime(f) > File.GetLastWriteTime(last) Then last = f
        Next
        Return If(last = String.Empty, last, CBizCom.DEFAULT_PATH & last.Substring(CBizCom.DEFAULT_PATH.Length).Replace("/", "\"))
    End Function

    Public Sub ShowVKeyboard()
        Try
            Process.Start("osk")
        Catch ex As Exception
            ConsoleWriteLine("ShowVKeyboard : " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the dragged area of the page as an image the user names.
    ''' </summary>
    Public Sub SaveSelImgFile()
        Dim rc As Rectangle = Rectangle.Round(GetRegularRectFromPoint(m_ptMouseDown, m_ptMouseUp))
        m_rectMouseMove = Rectangle.Empty
        rc.Intersect(New Rectangle(0, 0, m_Bmp.Width, m_Bmp.Height))
        If rc.Width < 2 Or rc.Height < 2 Then Exit Sub
        Using bmp As New Bitmap(rc.Width, rc.Height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                If picMain.BackgroundImage IsNot Nothing Then
                    g.DrawImage(picMain.BackgroundImage, New Rectangle(-rc.X, -rc.Y, picMain.Width, picMain.Height))
                End If
                g.DrawImage(m_Bmp, New Rectangle(0, 0, rc.Width, rc.Height), rc, GraphicsUnit.Pixel)
            End Using
            saveFileDlg.Filter = "PNG|*.png|JPEG|*.jpg"
            If saveFileDlg.ShowDialog() = DialogResult.OK Then
                bmp.Save(saveFileDlg.FileName, If(saveFileDlg.FilterIndex = 2, Imaging.ImageFormat.Jpeg, Imaging.ImageFormat.Png))
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Closes the window through the main window, which asks to save first.
    ''' </summary>
    Public Sub AppExit()
        If RTB IsNot Nothing Then RTB_LostFocus(True)
        ThreadReadQStop()
        frmMDI.Close()
    End Sub
#End Region

#Region "Pen device"
    ' Set when the pen has sent the last record of a stored page that em asked for.
    Private m_DIPageDone As New Threading.AutoResetEvent(False)

    ''' <summary>
    ''' Handles one record of the pen reader queue on the UI thread: pen data becomes presses,
    ''' moves and lifts on the page (or strokes of the imported page while importing); the pen
    ''' condition connects the pen; gestures go to PenGesture; the firmware version is kept.
    ''' </summary>
    Private Sub ReadQMessage(ByVal msg As Integer)
        Select Case msg
            Case WM_RETURNMESSAGE
                Dim pt As New PointF(m_pRec.TX, m_pRec.TY)
                If bImporting Then
                    Select Case m_pRec.PenStatus
                        Case PenStatus.PEN_DOWN
                            SetDIFigureList(pt, m_pRec.P, m_pRec.PenTiming)
                        Case PenStatus.PEN_MOVE
                            AddDIStroke(pt, m_pRec.P, True)
                        Case PenStatus.PEN_UP
                            AddDILastStroke(m_pRec.P)
                    End Select
                    Exit Sub
                End If
                PenSleepTimerReset()
                PenSleepPopup(False)
                Select Case m_pRec.PenStatus
                    Case PenStatus.PEN_DOWN
                        ObvanorModelCode = m_pRec.ModelCode
                        m_bRealMouseDrag = False
                        picMainDoMouseDown(pt, MouseButtons.Left, m_pRec.P, False)
                    Case PenStatus.PEN_MOVE
                        picMainDoMouseMove(pt, MouseButtons.Left, m_pRec.P, False)
                    Case PenStatus.PEN_UP
                        picMainDoMouseUp(pt, MouseButtons.Left, m_pRec.P, False)
                End Select
            Case WM_PENCONDITION
                ' The condition (PENConditionData) is laid over the record's pen data.
                Dim p As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(Runtime.InteropServices.Marshal.SizeOf(m_pRec))
                Runtime.InteropServices.Marshal.StructureToPtr(m_pRec, p, False)
                Dim cond As PENConditionData = Runtime.InteropServices.Marshal.PtrToStructure(p, GetType(PENConditionData))
                Runtime.InteropServices.Marshal.FreeHGlobal(p)
                ObvanorModelCode = cond.modelCode
                SmartMakerStationPosition = cond.StationPosition
                bUSBPenConnect = cond.usbConnect <> 0
                If cond.pen_alive <> 0 AndAlso Not bPenConnect Then
                    ' The connect attempt is over: the next ConnectObvanor disconnects.
                    bPenConnect = True
                    bConnectObvanor = False
                    frmMDI.DeviceConnectSuccess()
                    PenSleepTimerStart()
                End If
                frmMDI.SetBatteryInfo(cond.battery_pen, cond.battery_station)
            Case WM_GESTUREMESSAGE
                Dim g As New PenGesture(frmMDI, Me, m_pRec.FUNC)
            Case WM_MCU_VERSION
                MCU2CURRENTVERSION = m_pRec.FUNC
            Case WM_TIMERRESET
                PenSleepTimerReset()
            Case WM_SHOWLIST
                SetDIList()
            Case WM_DI_OK, WM_DI_FAIL
                m_DIPageDone.Set()
            Case WM_DISCONNECTPEN
                bPenConnect = False
                PenSleepTimerStop()
        End Select
    End Sub

    ''' <summary>
    ''' Device-memory import (DI), on its own thread: reads the list of stored pages ("folder,name"
    ''' lines; the name is the page's date yyyyMMddHHmmss), then asks the pen for each page in turn
    ''' and waits until its records have come through the reader. The pages make a new book of
    ''' today's date in the Imports folder.
    ''' </summary>
    Private Sub em(ByVal DIListFile As Object)
        Dim buf As Byte() = TryCast(DIListFile, Byte())
        If buf Is Nothing Then Exit Sub
        _DI_dataList = New Dictionary(Of String, List(Of String))
        openDIFileList = New List(Of String)
        For Each line As String In System.Text.Encoding.ASCII.GetString(buf).Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            Dim part() As String = line.Split(","c)
            If Not _DI_dataList.ContainsKey(part(0)) Then _DI_dataList(part(0)) = New List(Of String)
            _DI_dataList(part(0)).Add(part(1))
            openDIFileList.Add(part(1))
        Next
        If openDIFileList.Count = 0 Then Exit Sub

        bImporting = True
        Dim bFirst As Boolean = True
        For Each folder In _DI_dataList
            curDIFolderIndex = CInt(folder.Key)
            For curDIFileIndex = 0 To folder.Value.Count - 1
                If Not bDIImportContinue Then Exit For
                Dim sImportFile As String = folder.Value(curDIFileIndex)
                If bFirst Then
                    Invoke(New MethodInvoker(Sub() DI_NewFile(GetTodayWithMonthAndDay(), sImportFile)))
                    bFirst = False
                Else
                    Invoke(New MethodInvoker(Sub() DIPushBoardSave(sImportFile)))
                End If
                m_DIPageDone.Reset()
                SetDI(1, curDIFolderIndex, curDIFileIndex)
                m_DIPageDone.WaitOne(30000)
                openDIFileList.Remove(sImportFile)
            Next
        Next
        Invoke(New MethodInvoker(Sub()
                                     bImporting = False
                                     ' Import books are named by their date, as their DIImportFile rows (DIPushBoardSave).
                                     DIOpenFileFullPath = Path.Combine(CBizCom.DEFAULT_PATH, IMPORT_FOLDER, Date.Now.ToString("yyyyMMdd") & ".lol2")
                                     ' The new book is the open one: DI_SaveFile zips into m_szOPenFileName.
                                     m_szOPenFileName = DIOpenFileFullPath
                                     DI_SaveFile()
                                     DoTimeTravel(BoardSave, True, True)
                                 End Sub))
    End Sub
#End Region

End Class
