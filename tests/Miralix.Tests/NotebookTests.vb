Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms
Imports Xunit

' Jobs of the notebook data: books are saved, opened, copied and exported by the canvas
' (frmGround) that the main window owns, with the database under DEFAULT_PATH.
<Collection("UI")>
Public Class NotebookTests
    Private Shared Sub Draw(ByVal gr As frmGround, ByVal y As Integer)
        gr.m_nMode = 90
        CanvasTests.Drag(gr, New PointF(100, y), New PointF(150, y + 20), New PointF(200, y + 30))
    End Sub

    Private Shared Function Page(ByVal gr As frmGround, ByVal i As Integer) As CDrawings
        Return gr.BoardSave.GetWorkSheet(i).GetCurrentDrawings()
    End Function

    Private Shared Function StrokesPerPage(ByVal gr As frmGround) As Integer()
        Return Enumerable.Range(0, gr.BoardSave.Cnt).Select(Function(i) Page(gr, i).FigBuf.Count).ToArray()
    End Function

    Private Shared Function Points(ByVal fig As CFigure) As List(Of PointF)
        Return fig.m_Stroke.m_ItemList.Select(Function(item) item.Pt).ToList()
    End Function

    Private Shared Function SavedBook(ByVal name As String) As frmGround
        Dim gr = CanvasTests.NewPage()
        Draw(gr, 100)
        gr.AddCurScreen()
        Draw(gr, 200)
        Draw(gr, 300)
        ' SaveNewFile asks for the name in a dialog and then saves under it, as here.
        gr.m_szOPenFileName = String.Format("{0}\{1}.lol2", CBizCom.DEFAULT_PATH, name)
        gr.BoardSave.bookName = name
        gr.CheckModifySave()
        Return gr
    End Function

    <Fact>
    Public Sub SavedBookOpensAgainWithItsPagesAndStrokes()
        Dim gr = SavedBook("Round trip")
        Dim file As String = gr.m_szOPenFileName
        Dim before = Points(Page(gr, 1).FigBuf(1))
        Assert.True(IO.File.Exists(file))
        gr.CloseAllPage()
        gr.SetPNF(file)
        Assert.Equal(2, gr.BoardSave.Cnt)
        Assert.Equal(1, Page(gr, 0).FigBuf.Count)
        Assert.Equal(2, Page(gr, 1).FigBuf.Count)
        Assert.Equal(before, Points(Page(gr, 1).FigBuf(1)))
    End Sub
    ' The tests see the main window's WPF panels through reflection: they are built against no WPF
    ' assembly, and the panels' named parts are Friend.
    Private Shared Function Member(ByVal target As Object, ByVal path As String) As Object
        For Each name As String In path.Split("."c)
            Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance
            Dim field = target.GetType().GetField(name, flags)
            target = If(field IsNot Nothing, field.GetValue(target), target.GetType().GetProperty(name, flags).GetValue(target))
        Next
        Return target
    End Function

    ' Answers the book name dialog as its user does.
    Private Shared Function Naming(ByVal name As String) As Action(Of Form)
        Return Sub(frm)
                   For Each box As TextBox In frm.Controls.OfType(Of TextBox)()
                       box.Text = name
                   Next
                   frm.DialogResult = DialogResult.OK
               End Sub
    End Function

    ' Answers a file dialog (a form under Mono): the file name typed in, then its Save button.
    Private Shared Function Choosing(ByVal file As String) As Action(Of Form)
        Return Sub(frm)
                   frm.Controls.OfType(Of ComboBox)().First(Function(box) box.DropDownStyle <> ComboBoxStyle.DropDownList).Text = file
                   CType(frm.AcceptButton, Button).PerformClick()
               End Sub
    End Function

    ' A text figure typed on the current page, in the toolbar's default text colour.
    Private Shared Sub TypeText(ByVal gr As frmGround, ByVal text As String)
        gr.SetModeChange(9, 9)
        CanvasTests.Drag(gr, New PointF(300, 500), New PointF(300, 500))
        gr.RTB.Text = text
        gr.SetPen()
    End Sub

    Private Shared Function Reopened(ByVal gr As frmGround) As frmGround
        gr.CheckModifySave()
        Dim file As String = gr.m_szOPenFileName
        gr.CloseAllPage()
        gr.SetPNF(file)
        Return gr
    End Function

    ' The page menu's Duplicate puts a copy of the page after it: its strokes and its background.
    <Fact>
    Public Sub DuplicatedPageKeepsTheStrokesAndBackgroundOfItsSource()
        Dim gr = SavedBook("Duplicated")
        Dim paper As New Bitmap(8, 8)
        paper.Tag = "paper.png"
        gr.SetBKImage(paper, True, 2)
        Member(gr.frmMDI, "WorkPanelControl1.MenuToolBar").DuplicateNote()
        Reopened(gr)
        Assert.Equal(3, gr.BoardSave.Cnt)
        Assert.Equal(Page(gr, 1).FigBuf.Cast(Of CFigure)().Select(AddressOf Points), Page(gr, 2).FigBuf.Cast(Of CFigure)().Select(AddressOf Points))
        Assert.Equal("paper.png", Page(gr, 2).m_ImgTag)
    End Sub

    ' A typed text and an image dropped on the page just before the save come back with the book.
    <Fact>
    Public Sub TypedTextAndDroppedImageComeBackWithTheBook()
        Dim gr = SavedBook("Text and image")
        TypeText(gr, "Hello notebook")
        Dim image As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".png")
        Call New Bitmap(40, 30).Save(image)
        Dim drop As New DragEventArgs(New DataObject(DataFormats.FileDrop, {image}), 0, 100, 100, DragDropEffects.Copy, DragDropEffects.Copy)
        DialogTests.Raise(gr, "picMain_DragDrop", gr.picMain, drop)
        Dim figs = Reopened(gr).BoardSave.GetWorkSheet(1).GetCurrentDrawings().FigBuf.Cast(Of CFigure)()
        Assert.Equal("Hello notebook", figs.Single(Function(fig) fig.m_nMode = 9).m_text)
        Assert.Equal(New Size(40, 30), figs.Single(Function(fig) fig.m_nMode = 18).m_Img.Size)
    End Sub

    ' A new book saved under a name that the library holds already is saved beside it as Name(1).
    <Fact>
    Public Sub NewBookUnderATakenNameIsSavedInTheLibraryAsItsCopy()
        Dim gr = SavedBook("Taken")
        gr.CloseAllPage()
        Draw(gr, 100)
        Using SharingTests.Answering(Naming("Taken"))
            gr.CheckModifySave()
        End Using
        Assert.Equal(CBizCom.DEFAULT_PATH & "\Taken(1).lol2", gr.m_szOPenFileName)
        Assert.True(IO.File.Exists(gr.m_szOPenFileName))
    End Sub

    ' The book list's rename, after its name dialog: the new name goes to the database, and the
    ' book file is rewritten with it.
    <Fact>
    Public Sub RenamedBookIsRewrittenWithItsNewName()
        Dim gr = SavedBook("Before rename")
        Dim file As String = gr.m_szOPenFileName
        Dim bookId As Long = gr.BoardSave.bookId
        SqliteHelper.UpdateBookInfoTableByBookID(bookId.ToString(), "After rename")
        gr.CopyPNF(file, True)
        gr.CloseAllPage()
        gr.SetPNF(file)
        Assert.Equal("After rename", gr.BoardSave.bookName)
        Assert.Equal(bookId, gr.BoardSave.bookId)
        Assert.Equal(2, Page(gr, 1).FigBuf.Count)
    End Sub

    <Fact>
    Public Sub PageTitleIsKeptInTheDatabaseAndTheBook()
        Dim gr = SavedBook("Titles")
        ' A title may hold quotes and a path such as C:\new.
        Const title As String = "Second page ""C:\new"""
        Member(gr.frmMDI, "WorkPanelControl1.MenuToolBar").InputTitle(title)
        Dim pageId As String = gr.GetCurrentWorkSheet().workSheetId.ToString()
        Assert.Equal(title, SqliteHelper.SelectFileTableToFilePath(gr.m_szOPenFileName.Replace(CBizCom.DEFAULT_PATH, "")).Select("WorkSheetID = '" & pageId & "'")(0)("WorkSheetName"))
        gr.CheckModifySave()
        Dim file As String = gr.m_szOPenFileName
        gr.CloseAllPage()
        gr.SetPNF(file)
        Assert.Equal(title, gr.BoardSave.GetWorkSheet(1).title)
    End Sub

    ' A tag typed in the tag window is attached to the page, and the search window finds the page
    ' by it.
    <Fact>
    Public Sub TaggedPageIsFoundBySearch()
        Dim gr = SavedBook("Tagged")
        Dim tags As New frmTagName With {.strBookID = gr.BoardSave.bookId.ToString(), .strWorkSheetID = gr.GetCurrentWorkSheet().workSheetId.ToString()}
        tags.Show()
        tags.TextBox1.Text = "chemistry"
        DialogTests.Raise(tags, "KeyInput")
        tags.Close()
        Dim search As New frmSearch()
        search.Show()
        search.SearchForTag("chem")
        Dim found As Object = Member(search, "lvTag").Items
        Assert.Equal(2, found.Count)
        search.SearchForTag("physics")
        Assert.Equal(0, found.Count)
    End Sub

    ' With auto-save at 10 s in Options, strokes drawn with the mouse are written into the auto-save
    ' folder after a pause in edits, by the timers that the edit starts.
    <Fact>
    Public Sub AutoSaveTimerWritesTheBookAfterAnEdit()
        Dim gr = SavedBook("Auto saved")
        Dim dlg As New frmOption(gr.frmMDI) With {.m_Caller = "", .frmGr = gr}
        dlg.Show()
        dlg.cboAutoSaveTime.SelectedIndex = 0
        dlg.btnOk.PerformClick()
        Dim dir As String = CBizCom.GetAutoSaveDir() & "\" & gr.BoardSave.bookId.ToString()
        Assert.False(IO.Directory.Exists(dir))
        For Each y As Integer In {400, 450, 500}
            CanvasEditTests.Raise(gr.picMain, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 100, y, 0))
            CanvasEditTests.Raise(gr.picMain, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 150, y + 20, 0))
            CanvasEditTests.Raise(gr.picMain, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 200, y + 30, 0))
        Next
        Assert.Equal(5, Page(gr, 1).FigBuf.Count)
        Assert.True(StreamingTests.WaitFor(Function() IO.File.Exists(dir & "\info"), 120))
        Assert.True(IO.File.Exists(String.Format("{0}\{1}.lol2\{2}.lol", dir, gr.BoardSave.bookId, gr.BoardSave.GetWorkSheet(1).workSheetId)), String.Join(" ", IO.Directory.GetFiles(CBizCom.GetAutoSaveDir(), "*", IO.SearchOption.AllDirectories)))
    End Sub

    ' The pixels of a page image over the place of a figure on the canvas.
    Private Shared Function Over(ByVal page As Bitmap, ByVal fig As CFigure) As IEnumerable(Of Color)
        Dim sx As Single = page.Width / fig.m_WorkAreaOrg.Width, sy As Single = page.Height / fig.m_WorkAreaOrg.Height
        Dim rc = Rectangle.Round(New RectangleF(fig.m_Rect.X * sx, fig.m_Rect.Y * sy, fig.m_Rect.Width * sx, fig.m_Rect.Height * sy))
        rc.Inflate(2, 2)
        Return From x In Enumerable.Range(rc.Left, rc.Width) From y In Enumerable.Range(rc.Top, rc.Height) Select page.GetPixel(x, y)
    End Function

    ' The Export menu writes the saved book as a PDF, a TIFF or an image a page; a page shows its
    ' dark ink and its text on the light paper.
    <Fact>
    Public Sub BookIsExportedAsPdfTiffAndImages()
        Dim gr = SavedBook("Exported")
        TypeText(gr, "Hello notebook")
        Reopened(gr)
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        For Each name As String In {"book.pdf", "book.tif", "book.jpg"}
            Using SharingTests.Answering(Choosing(dir & "/" & name))
                gr.SaveFileDialogFunction(True)
            End Using
        Next
        Dim latin1 = System.Text.Encoding.GetEncoding(28591)
        Dim pdf As String = IO.File.ReadAllText(dir & "/book.pdf", latin1)
        Assert.StartsWith("%PDF", pdf)
        Assert.Equal(2, System.Text.RegularExpressions.Regex.Matches(pdf, "/Type\s*/Page\b").Count)
        Using tif As Image = Image.FromFile(dir & "/book.tif")
            Assert.Equal(2, tif.GetFrameCount(Imaging.FrameDimension.Page))
        End Using
        ' The second page as the PDF holds it (a JPEG) and as its image file.
        Dim jpeg = System.Text.RegularExpressions.Regex.Matches(pdf, "/DCTDecode /Length (\d+) >>\nstream\n")(1)
        Dim pages As New List(Of Bitmap) From {New Bitmap(New IO.MemoryStream(latin1.GetBytes(pdf.Substring(jpeg.Index + jpeg.Length, CInt(jpeg.Groups(1).Value))))), New Bitmap(dir & "/book_1.jpg")}
        Dim figs = Page(gr, 1).FigBuf.Cast(Of CFigure)()
        Dim text = figs.Single(Function(fig) fig.m_nMode = 9)
        ' The text, typed in the default colour, is dark on the screen's page too.
        Assert.Contains(Over(gr.m_Bmp, text), Function(c) c.A > 200 AndAlso c.GetBrightness() < 0.4)
        For Each page As Bitmap In pages
            Assert.True(page.GetPixel(2, 2).GetBrightness() > 0.9)
            Assert.Contains(Over(page, figs.First(Function(fig) fig.m_nMode = 90)), Function(c) c.GetBrightness() < 0.4)
            Assert.Contains(Over(page, text), Function(c) c.GetBrightness() < 0.4)
        Next
    End Sub

    ' Dropping a page's thumbnail on another moves the page there (ThumnailsListControl_Drop):
    ' the saved book keeps the new order and the page its id.
    <Fact>
    Public Sub MovedPageKeepsItsIdInItsNewPlace()
        Dim gr = SavedBook("Moved")
        gr.AddCurScreen()
        Dim ids = gr.BoardSave.WorkSheets.Cast(Of CWorkSheet)().Select(Function(ws) ws.workSheetId).ToList()
        gr.ChangeWorksheetIndex(2, New List(Of Integer) From {0})
        gr.m_bModified = True
        gr.CheckModifySave()
        Dim file As String = gr.m_szOPenFileName
        gr.CloseAllPage()
        gr.SetPNF(file)
        Assert.Equal({ids(1), ids(2), ids(0)}, gr.BoardSave.WorkSheets.Cast(Of CWorkSheet)().Select(Function(ws) ws.workSheetId).ToArray())
        Assert.Equal(1, Page(gr, 2).FigBuf.Count)
    End Sub

    ' The menu's Save as writes the open book again, as a book of its own, under the name typed in
    ' its dialog; Delete in the context menu of the book clicked in the list, once confirmed,
    ' removes that book's file and rows, and the canvas keeps the book that is left.
    <Fact>
    Public Sub BookIsCopiedBySaveAsAndDeletedFromTheList()
        Dim gr = SavedBook("Original")
        Dim original As String = gr.m_szOPenFileName
        gr.frmMDI.AddFileViewItem(original, "Original")
        Using SharingTests.Answering(Naming("Copy"))
            Member(gr.frmMDI, "MainMenuStripControl1").SaveFileAs()
            Assert.Equal(CBizCom.DEFAULT_PATH & "\Copy.lol2", gr.m_szOPenFileName)
            Assert.Equal(2, SqliteHelper.SelectFileTableToFilePath("\Copy.lol2").Rows.Count)
            Assert.Equal(2, SqliteHelper.SelectFileTableToFilePath("\Original.lol2").Rows.Count)
            Dim list As Object = Member(gr.frmMDI, "BookPanelControl.NoteBookListView")
            Dim item As Object = CType(Member(list, "FilePathTreeView.Items"), IEnumerable).Cast(Of Object)().First(Function(i) original.Equals(i.Tag))
            ' A click on the book in the list, as WPF selects it, then Delete in its context menu.
            Member(list, "FilePathTreeView").SelectedItem = item
            For Each handler As String In {"FilePathTreeView_PreviewMouseLeftButtonUp", "ContentsDelete_Click"}
                DialogTests.Raise(list, handler, Nothing, Nothing)
            Next
        End Using
        Assert.False(IO.File.Exists(original))
        Assert.Equal(0, SqliteHelper.SelectFileTableToFilePath("\Original.lol2").Rows.Count)
        Assert.Equal("Copy", gr.BoardSave.bookName)
        Assert.Equal(2, Page(gr, 1).FigBuf.Count)
    End Sub

    ' After a restart the book list is read from the library folder: a double-click on a listed book (the open
    ' one, the other, then the first again) opens it with its strokes, with no error box, and leaves both files
    ' in the library. Deleting the open book rebuilds the list and opens the book left, under the path as listed.
    <Fact>
    Public Sub BooksListedAfterARestartOpenFromTheList()
        Dim strokes As New Dictionary(Of String, Integer())
        For Each name As String In {"Listed one", "Listed two"}
            Dim gr = SavedBook(name)
            strokes.Add(gr.m_szOPenFileName, StrokesPerPage(gr))
            gr.frmMDI.Close()
        Next
        Dim mdi = Headless.MainWindow()
        Dim list As Object = Member(mdi, "BookPanelControl.NoteBookListView")
        Dim boxes As New List(Of String)
        Using SharingTests.Answering(Sub(frm)
                                        boxes.Add(frm.Text)
                                        frm.DialogResult = DialogResult.OK
                                    End Sub)
            For Each file As String In {strokes.Keys(1), strokes.Keys(0), strokes.Keys(1)}
                Member(list, "FilePathTreeView").SelectedItem = CType(Member(list, "FilePathTreeView.Items"), IEnumerable).Cast(Of Object)().Single(Function(i) IO.Path.GetFileName(i.Tag.ToString()) = IO.Path.GetFileName(file))
                DialogTests.Raise(mdi, "BookPanelControl_MouseDoubleClickEvent", Nothing, Nothing)
                Assert.Equal(file, mdi.frmGr.m_szOPenFileName)
                Assert.Equal(strokes(file), StrokesPerPage(mdi.frmGr))
            Next
            Assert.Empty(boxes)
            Assert.All(strokes.Keys, Sub(file) Assert.True(IO.File.Exists(file)))
            For Each handler As String In {"FilePathTreeView_PreviewMouseLeftButtonUp", "ContentsDelete_Click"}
                DialogTests.Raise(list, handler, Nothing, Nothing)
            Next
        End Using
        Assert.Equal(strokes.Keys(0), mdi.frmGr.m_szOPenFileName)
    End Sub
End Class
