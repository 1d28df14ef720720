Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

' Editing jobs of the canvas (frmGround): selection, clipboard, order, history, text, images,
' zoom and pages, run on the form as the program creates it.
<Collection("UI")>
Public Class CanvasEditTests
    Private Shared Function Strokes(ByVal gr As frmGround, ByVal ParamArray ys() As Integer) As List(Of CFigure)
        gr.SetPen()
        For Each y In ys
            ' A line ending in a hook, so that its frame has a height.
            CanvasTests.Drag(gr, Enumerable.Range(0, 11).Select(Function(i) New PointF(40 + i * 10, y)).Concat({New PointF(140, y + 20)}).ToArray())
        Next
        Return CanvasTests.Figures(gr).Cast(Of CFigure)().ToList()
    End Function

    <Fact>
    Public Sub LassoSelectsTheEnclosedStrokeWhichThenMoves()
        Dim gr = NewPageWithStrokes()
        Dim figs = CanvasTests.Figures(gr).Cast(Of CFigure)().ToList()
        ' The free eraser's rub leaves a figure with no stroke, which the lasso passes over.
        gr.SetEraser(42, False)
        CanvasTests.Drag(gr, New PointF(90, 150), New PointF(90, 160), New PointF(90, 170))
        gr.SetEditFig(False, 96)
        EditDrag(gr, New PointF(20, 20), New PointF(180, 20), New PointF(180, 70), New PointF(20, 70), New PointF(20, 21))
        Assert.True(figs(0).m_bSelected)
        Assert.False(figs(1).m_bSelected)
        Assert.Equal(71, gr.m_nMode)
        ' A drag from inside the selection moves it.
        Dim before = figs(0).m_Rect
        EditDrag(gr, New PointF(90, 50), New PointF(100, 70), New PointF(110, 90))
        Assert.Equal(before.X + 20, figs(0).m_Rect.X, 1)
        Assert.Equal(before.Y + 40, figs(0).m_Rect.Y, 1)
        Assert.Equal(before.Width, figs(0).m_Rect.Width, 1)
    End Sub

    <Fact>
    Public Sub ContextMenuSelectsAllCopiesPastesDeletesAndCuts()
        Dim gr = NewPageWithStrokes()
        gr.SelectAllToolStripMenuItem.PerformClick()
        Assert.All(CanvasTests.Figures(gr).Cast(Of CFigure)(), Sub(f) Assert.True(f.m_bSelected))
        gr.copyMenuItem.PerformClick()
        gr.pasteMenuItem.PerformClick()
        Dim figs = CanvasTests.Figures(gr).Cast(Of CFigure)().ToList()
        Assert.Equal(4, figs.Count)
        ' The pasted copies lie 20 px down and right of the originals, and are the selection.
        Assert.Equal(figs(0).m_Rect.X + 20, figs(2).m_Rect.X, 1)
        Assert.Equal(figs(1).m_Rect.Y + 20, figs(3).m_Rect.Y, 1)
        Assert.True(figs(3).m_bSelected And Not figs(0).m_bSelected)
        Assert.True(gr.m_Bmp.GetPixel(80, 60).A > 0, "pasted copy drawn")
        gr.DeleteToolStripMenuItem.PerformClick()
        Assert.Equal({figs(0), figs(1)}, CanvasTests.Figures(gr).Cast(Of CFigure)())
        Assert.Equal(0, gr.m_Bmp.GetPixel(80, 60).A)
        gr.SelectAllToolStripMenuItem.PerformClick()
        gr.cutMenuItem.PerformClick()
        Assert.Equal(0, CanvasTests.Figures(gr).Count)
        Assert.Equal(0, gr.m_Bmp.GetPixel(80, 40).A)
        gr.pasteMenuItem.PerformClick()
        Assert.Equal(2, CanvasTests.Figures(gr).Count)
    End Sub

    <Fact>
    Public Sub RubberBandOnTheEditLayerSelectsTheFiguresInside()
        Dim gr = CanvasTests.NewPage()
        Dim figs = Strokes(gr, 40, 160, 280)
        gr.SetEditFig()
        EditDrag(gr, New PointF(20, 20), New PointF(100, 100), New PointF(180, 220))
        Assert.Equal({True, True, False}, figs.Select(Function(f) f.m_bSelected))
        Assert.Equal(71, gr.m_nMode)
        ' The layer shows the page, and the selection frames wherever they lie on it.
        Using shot As New Bitmap(gr.picEditLayer.Width, gr.picEditLayer.Height)
            gr.picEditLayer.DrawToBitmap(shot, New Rectangle(Point.Empty, shot.Size))
            Dim at = Function(x As Integer, y As Integer) gr.picEditLayer.PointToClient(gr.picMain.PointToScreen(New Point(x, y)))
            Assert.Equal(Color.Black.ToArgb(), shot.GetPixel(at(90, 280).X, at(90, 280).Y).ToArgb())
            ' The second stroke's lower right handle, in its green (its outline may fall on the point itself).
            Dim c = at(142, 170)
            Assert.Contains(Enumerable.Range(-3, 7).SelectMany(Function(dx) Enumerable.Range(-3, 7).Select(Function(dy) shot.GetPixel(c.X + dx, c.Y + dy))),
                            Function(p) p.G > 200 And p.B < 100)
        End Using
        ' The layer's own drawing (lasso, dragged figures) covers all of it.
        Assert.Equal(gr.picEditLayer.Size, gr.m_EditBmp.Size)
    End Sub

    <Fact>
    Public Sub RightClickInSelectModeOpensTheMenuOnAFreshStart()
        Dim gr = CanvasTests.NewPage()
        Strokes(gr, 40)
        gr.SetEditFig()
        Raise(gr.picEditLayer, "OnMouseClick", New MouseEventArgs(MouseButtons.Right, 1, 50, 50, 0))
        Assert.True(gr.popMenu.Visible)
        ' Nothing has been copied: paste is off, select all is on.
        Assert.False(gr.pasteMenuItem.Enabled)
        Assert.True(gr.SelectAllToolStripMenuItem.Enabled)
    End Sub

    <Fact>
    Public Sub CtrlKeysTypedOnTheCanvasSelectCopyPasteAndUndo()
        Dim gr = CanvasTests.NewPage()
        Strokes(gr, 40, 160)
        ' The pointer over the page gives the canvas the keyboard.
        Raise(gr.picMain, "OnMouseHover", EventArgs.Empty)
        TypeCtrl(gr, "a"c)
        Assert.True(StreamingTests.WaitFor(Function() gr.m_nMode = 71))
        TypeCtrl(gr, "c"c)
        TypeCtrl(gr, "v"c)
        Assert.True(StreamingTests.WaitFor(Function() CanvasTests.Figures(gr).Count = 4))
        TypeCtrl(gr, "z"c)
        Assert.True(StreamingTests.WaitFor(Function() CanvasTests.Figures(gr).Count = 2))
    End Sub

    <Fact>
    Public Sub BringToBackAndFrontReorderTheSelectedFigure()
        Dim gr = NewPageWithStrokes()
        Dim figs = CanvasTests.Figures(gr).Cast(Of CFigure)().ToList()
        gr.SetEditFig()
        EditDrag(gr, New PointF(90, 160), New PointF(90, 160))
        Assert.True(figs(1).m_bSelected And Not figs(0).m_bSelected)
        gr.BringToBehindToolStripMenuItem.PerformClick()
        Assert.Same(figs(1), CanvasTests.Figures(gr)(0))
        gr.BringToFrontToolStripMenuItem.PerformClick()
        Assert.Same(figs(1), CanvasTests.Figures(gr)(1))
    End Sub

    <Fact>
    Public Sub UndoAndRedoStepThroughTheStrokes()
        Dim gr = NewPageWithStrokes()
        gr.SetUndo()
        Assert.Equal(1, CanvasTests.Figures(gr).Count)
        Assert.Equal(0, gr.m_Bmp.GetPixel(90, 160).A)
        Assert.True(gr.m_Bmp.GetPixel(90, 40).A > 0)
        gr.SetUndo()
        Assert.Equal(0, CanvasTests.Figures(gr).Count)
        gr.SetUndo()
        Assert.Equal(0, CanvasTests.Figures(gr).Count)
        gr.SetRedo()
        gr.SetRedo()
        Assert.Equal(2, CanvasTests.Figures(gr).Count)
        Assert.True(gr.m_Bmp.GetPixel(90, 160).A > 0)
        ' A new stroke after an undo drops the steps that could be redone.
        gr.SetUndo()
        Strokes(gr, 100)
        gr.SetRedo()
        Assert.Equal(New Single() {40, 100}, CanvasTests.Figures(gr).Cast(Of CFigure)().Select(Function(f) f.m_Rect.Y))
    End Sub

    <Fact>
    Public Sub TypedTextBecomesATextFigure()
        Dim gr = CanvasTests.NewPage()
        gr.SetModeChange(9, 9)
        CanvasTests.Drag(gr, New PointF(30, 30), New PointF(30, 30))
        Assert.NotNull(gr.RTB)
        gr.RTB.Text = "Hello"
        gr.RTB.ForeColor = Color.Red
        gr.SetPen()
        Assert.Null(gr.RTB)
        Dim fig = Assert.Single(CanvasTests.Figures(gr).Cast(Of CFigure)())
        Assert.Equal(9, fig.m_nMode)
        Assert.Equal("Hello", fig.m_text)
        Assert.Equal(30.0F, fig.m_Rect.X)
        ' The text is drawn on the page in the box's colour.
        Dim rc = Rectangle.Round(fig.m_Rect)
        Assert.Contains(Enumerable.Range(rc.Left, rc.Width).SelectMany(Function(x) Enumerable.Range(rc.Top, rc.Height).Select(Function(y) gr.m_Bmp.GetPixel(x, y))), Function(px) px.ToArgb() = fig.m_Color.ToArgb())
        ' A box left empty makes no figure.
        gr.SetModeChange(9, 9)
        CanvasTests.Drag(gr, New PointF(30, 100), New PointF(30, 100))
        gr.SetPen()
        Assert.Single(CanvasTests.Figures(gr))
    End Sub

    <Fact>
    Public Sub InsertedImageIsCentredAndDrawn()
        Dim gr = CanvasTests.NewPage()
        Dim img As New Bitmap(40, 30)
        Using g = Graphics.FromImage(img)
            g.Clear(Color.Lime)
        End Using
        gr.SetImage(img)
        Dim fig = Assert.Single(CanvasTests.Figures(gr).Cast(Of CFigure)())
        Dim c As New PointF(gr.picMain.Width \ 2, gr.picMain.Height \ 2)
        Assert.Equal(New RectangleF(c.X - 20, c.Y - 15, 40, 30), fig.m_Rect)
        Assert.Equal(Color.Lime.ToArgb(), gr.m_Bmp.GetPixel(CInt(c.X), CInt(c.Y)).ToArgb())
        ' An image twice as wide as the page is scaled to the page's width.
        gr.SetImage(New Bitmap(gr.picMain.Width * 2, gr.picMain.Height))
        Dim wide = CType(CanvasTests.Figures(gr)(1), CFigure).m_Rect
        Assert.Equal(CSng(gr.picMain.Width), wide.Width)
        Assert.InRange(wide.Height, gr.picMain.Height / 2 - 1, gr.picMain.Height / 2 + 1)
    End Sub

    <Fact>
    Public Sub ImageFilesDroppedOnThePageOrInSelectModeBecomeImagesAtTheDropPoint()
        Dim gr = CanvasTests.NewPage()
        ' The drag events as WinForms raises them on the box under the mouse, with the drop point
        ' in screen coordinates; a refused drag gets no drop.
        Dim drop = Sub(target As Control, format As Imaging.ImageFormat, at As Point)
                       Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "drop" & Guid.NewGuid().ToString("N") & "." & format.ToString())
                       Using img As New Bitmap(40, 30)
                           Using g = Graphics.FromImage(img)
                               g.Clear(Color.Lime)
                           End Using
                           img.Save(file, format)
                       End Using
                       Dim pt = gr.picMain.PointToScreen(at)
                       Dim args As New DragEventArgs(New DataObject(DataFormats.FileDrop, {file}), 0, pt.X, pt.Y, DragDropEffects.Copy, DragDropEffects.None)
                       Raise(target, "OnDragEnter", args)
                       Assert.Equal(DragDropEffects.Copy, args.Effect)
                       Raise(target, "OnDragDrop", args)
                   End Sub
        drop(gr.picMain, Imaging.ImageFormat.Png, New Point(100, 80))
        Dim fig = Assert.Single(CanvasTests.Figures(gr).Cast(Of CFigure)())
        Assert.Equal(New RectangleF(80, 65, 40, 30), fig.m_Rect)
        Assert.Equal(Color.Lime.ToArgb(), gr.m_Bmp.GetPixel(100, 80).ToArgb())
        ' In Select mode the edit layer covers the page and takes the drop: the screen shows the
        ' image at once where it fell, and its handles, once the layer has been painted.
        Dim painted As Integer = 0
        AddHandler gr.picEditLayer.Paint, Sub() painted += 1
        gr.SetEditFig()
        Assert.True(StreamingTests.WaitFor(Function() painted > 0))
        drop(gr.picEditLayer, Imaging.ImageFormat.Jpeg, New Point(120, 200))
        Assert.Equal(New RectangleF(100, 185, 40, 30), CType(CanvasTests.Figures(gr)(1), CFigure).m_Rect)
        Dim onScreen = Function(x As Integer, y As Integer)
                           Using shot As New Bitmap(7, 7)
                               Using g = Graphics.FromImage(shot)
                                   g.CopyFromScreen(gr.picMain.PointToScreen(New Point(x - 3, y - 3)), Point.Empty, shot.Size)
                               End Using
                               Return Enumerable.Range(0, 49).Select(Function(i) shot.GetPixel(i Mod 7, i \ 7)).ToList()
                           End Using
                       End Function
        Assert.True(StreamingTests.WaitFor(Function() onScreen(120, 200).All(Function(p) p.G > 200 And p.R < 100)))
        ' The lower right handle, just outside the image.
        Assert.Contains(onScreen(143, 218), Function(p) p.G > 200 And p.B < 100)
    End Sub

    <Fact>
    Public Sub ZoomScalesThePageAndItsFigures()
        Dim gr = NewPageWithStrokes()
        Dim w = gr.picMain.Width
        Dim fig = CType(CanvasTests.Figures(gr)(1), CFigure)
        Dim rc = fig.m_Rect
        gr.Zoom(2)
        Assert.Equal(CInt(w * 1.5), gr.picMain.Width)
        Assert.Equal(rc.Width * 1.5, fig.m_Rect.Width, 1)
        Assert.Equal(rc.Y * 1.5, fig.m_Rect.Y, 1)
        Assert.True(gr.m_Bmp.GetPixel(CInt(rc.X * 1.5) + 10, CInt(rc.Y * 1.5)).A > 0)
        ' The enlarged page scrolls within the canvas.
        Assert.True(gr.AutoScroll And gr.DisplayRectangle.Width > gr.picMain.Width)
        ' Past the end of the table nothing changes; step 0 goes back to the full size.
        gr.Zoom(5)
        Assert.Equal(CInt(w * 1.5), gr.picMain.Width)
        gr.Zoom(0)
        Assert.Equal(w, gr.picMain.Width)
        Assert.Equal(rc, fig.m_Rect)
    End Sub

    <Fact>
    Public Sub PagesKeepTheirOwnStrokes()
        Dim gr = CanvasTests.NewPage()
        Strokes(gr, 40)
        gr.AddCurScreen()
        Assert.Equal(0, CanvasTests.Figures(gr).Count)
        Assert.Equal(0, gr.m_Bmp.GetPixel(90, 40).A)
        Strokes(gr, 160)
        Assert.Equal("2/2", gr.GetPageInfo())
        gr.GetSavedBoardPrev()
        Assert.Equal("1/2", gr.GetPageInfo())
        Assert.Equal(40.0F, CType(Assert.Single(CanvasTests.Figures(gr)), CFigure).m_Rect.Y)
        Assert.True(gr.m_Bmp.GetPixel(90, 40).A > 0)
        gr.GetSavedBoardNext()
        Assert.Equal(160.0F, CType(Assert.Single(CanvasTests.Figures(gr)), CFigure).m_Rect.Y)
        Assert.Equal(0, gr.m_Bmp.GetPixel(90, 40).A)
    End Sub

    <Fact>
    Public Sub SelectionHandlesRotateAndResizeIt()
        Dim gr = NewPageWithStrokes()
        Dim fig = CanvasTests.Figures(gr).Cast(Of CFigure)().First()
        gr.SetEditFig()
        EditDrag(gr, New PointF(90, 40), New PointF(90, 40))
        ' The handle above the frame turns the stroke about its centre (90, 50): a quarter turn
        ' clockwise stands its line upright.
        Dim sel = fig.GetSelectRect()
        EditDrag(gr, New PointF(90, sel.Y - 30), New PointF(120, sel.Y - 20), New PointF(150, 50))
        Assert.Equal(New RectangleF(80, 0, 20, 100), Rectangle.Round(fig.m_Rect))
        Assert.True(gr.m_Bmp.GetPixel(100, 20).A > 0, "upright line drawn")
        Assert.Equal(0, gr.m_Bmp.GetPixel(60, 40).A)
        ' The bottom handle stretches it about the same centre, keeping its proportions.
        sel = fig.GetSelectRect()
        EditDrag(gr, New PointF(90, sel.Bottom), New PointF(90, sel.Bottom + 10), New PointF(90, sel.Bottom + 20))
        Assert.InRange(fig.m_Rect.Height, 130, 140)
        Assert.Equal(5, fig.m_Rect.Height / fig.m_Rect.Width, 1)
        Assert.Equal(New PointF(90, 50), Point.Round(fig.GetCenterPoint()))
    End Sub

    <Fact>
    Public Sub FullScreenIsLeftByEscapeByItsExitButtonAndByItsGuide()
        Dim gr = CanvasTests.NewPage()
        Dim mdi = gr.frmMDI
        Dim nonPublic = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        Dim exits As New List(Of Action) From {
            Sub() GetType(Control).GetMethod("OnKeyUp", nonPublic).Invoke(gr, {New KeyEventArgs(Keys.Escape)}),
            Sub() GetType(Control).GetMethod("OnClick", nonPublic).Invoke(gr.btnExitFullScreen, {EventArgs.Empty}),
            Sub() GetType(Control).GetMethod("OnClick", nonPublic).Invoke(Application.OpenForms.OfType(Of ToastForm)().Single().Controls.Find("messageLabel", True)(0), {EventArgs.Empty})}
        For Each leave In exits
            ' As the view menu's full-screen item does.
            mdi.MainMenuStripControl1.bExpandFullScreen = True
            mdi.ViewFullScreen(True)
            Assert.Equal(FormBorderStyle.None, mdi.FormBorderStyle)
            Assert.Equal(Screen.FromHandle(mdi.Handle).Bounds.Size, mdi.Size)
            Assert.True(gr.btnExitFullScreen.Visible)
            leave()
            Assert.False(mdi.MainMenuStripControl1.bExpandFullScreen)
            Assert.Equal(FormBorderStyle.Sizable, mdi.FormBorderStyle)
            Assert.False(gr.btnExitFullScreen.Visible)
        Next
    End Sub

    ' While editing, the edit layer lies over the page: a drag presses, moves and lifts on it, in its
    ' own coordinates, as the mouse does. The points are given on the page.
    Private Shared Sub EditDrag(ByVal gr As frmGround, ByVal ParamArray pts() As PointF)
        Dim at = pts.Select(Function(p) gr.picEditLayer.PointToClient(gr.picMain.PointToScreen(Point.Round(p)))).ToArray()
        Raise(gr.picEditLayer, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, at(0).X, at(0).Y, 0))
        For Each p In at.Skip(1)
            Raise(gr.picEditLayer, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, p.X, p.Y, 0))
        Next
        Raise(gr.picEditLayer, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, at.Last().X, at.Last().Y, 0))
    End Sub

    ' Raises a control's event as WinForms does for the mouse or a drag.
    Friend Shared Sub Raise(ByVal target As Control, ByVal sEvent As String, ByVal args As EventArgs)
        GetType(Control).GetMethod(sEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {args})
    End Sub

    ' Ctrl+key as the X server hands it to the program: Ctrl pressed, the key pressed and released,
    ' Ctrl released; the program routes it to the window that has the keyboard.
    Private Shared Sub TypeCtrl(ByVal gr As frmGround, ByVal key As Char)
        Dim dpy = XOpenDisplay(IntPtr.Zero)
        Dim ctrl = XKeysymToKeycode(dpy, New IntPtr(&HFFE3))
        Dim code = XKeysymToKeycode(dpy, New IntPtr(AscW(key)))
        For Each ev In {(2, ctrl, 0), (2, code, 4), (3, code, 4), (3, ctrl, 4)}
            Dim k As New XKeyEvent With {.type = ev.Item1, .display = dpy, .window = gr.Handle, .root = XDefaultRootWindow(dpy), .keycode = ev.Item2, .state = ev.Item3, .same_screen = 1}
            XSendEvent(dpy, gr.Handle, False, New IntPtr(If(ev.Item1 = 2, 1, 2)), k)
        Next
        XCloseDisplay(dpy)
    End Sub

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential, Size:=192)>
    Private Structure XKeyEvent
        Public type As Integer
        Public serial As IntPtr
        Public send_event As Integer
        Public display, window, root, subwindow, time As IntPtr
        Public x, y, x_root, y_root, state, keycode, same_screen As Integer
    End Structure
    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal name As IntPtr) As IntPtr
    Private Declare Function XCloseDisplay Lib "libX11.so.6" (ByVal dpy As IntPtr) As Integer
    Private Declare Function XKeysymToKeycode Lib "libX11.so.6" (ByVal dpy As IntPtr, ByVal keysym As IntPtr) As Byte
    Private Declare Function XDefaultRootWindow Lib "libX11.so.6" (ByVal dpy As IntPtr) As IntPtr
    Private Declare Function XSendEvent Lib "libX11.so.6" (ByVal dpy As IntPtr, ByVal w As IntPtr, ByVal propagate As Boolean, ByVal mask As IntPtr, ByRef ev As XKeyEvent) As Integer

    Private Shared Function NewPageWithStrokes() As frmGround
        Dim gr = CanvasTests.NewPage()
        gr.SetInitVisible(True)
        Strokes(gr, 40, 160)
        Return gr
    End Function
End Class
