Imports System.IO

' The Dropbox sync of the book panel, against the stand-in that keeps the account in a local folder.
<Collection("UI")>
Public Class DropboxTests
    ' Signs in, or out when signed in, from the Dropbox tab of Options.
    Private Shared Sub ClickSignState(ByVal mdi As MDIParent1forWPF)
        Using SharingTests.Answering(Sub(frm)
                                         If TypeOf frm Is frmOption Then
                                             DialogTests.Raise(frm, "lbDropboxSignState_Click", Nothing, EventArgs.Empty)
                                         End If
                                         frm.Close()
                                     End Sub)
            mdi.MainMenuStripControl1.CallOptionDialog("DROPBOX")
        End Using
    End Sub

    ' The menu's sync takes every book, then its window runs the panel's sync once it is on screen (WPF);
    ' answer closes the dialogs that the sync asks (by default they are closed, an error box too).
    Private Shared Sub Sync(ByVal gr As frmGround, Optional ByVal answer As Action(Of Form) = Nothing)
        Dim mdi = gr.frmMDI
        mdi.MainMenuStripControl1.GetFileList(SyncList)
        mdi.BookPanelControl.ResetAllList()
        mdi.m_frmLoading2 = New frmloading2(gr, mdi.BookPanelControl)
        Using SharingTests.Answering(If(answer, Sub(frm) frm.Close()))
            mdi.BookPanelControl.downLoadFileContent()
        End Using
    End Sub

    ' A new library (another PC on the same account) with its own database, or back to the given one.
    Private Shared Function OtherLibrary(Optional ByVal library As String = Nothing) As String
        CBizCom.DEFAULT_PATH = If(library, SharingTests.Folder("MIRALIX_OTHER_LIBRARY"))
        SqliteHelper.CloseDB()
        SqliteHelper.CreateDB(True)
        Return CBizCom.DEFAULT_PATH
    End Function

    <Fact>
    Public Sub DropboxSyncSendsLocalBooksUpAndBringsRemoteBooksIn()
        Dim account = SharingTests.Folder("MIRALIX_DROPBOX_DIR")
        Dim gr = SharingTests.SavedBook("Dropbox book")
        Dim mdi = gr.frmMDI
        ClickSignState(mdi)
        Assert.True(mdi.m_bDropBox)
        Sync(gr)
        Dim remote = Path.Combine(account, "files", gr.BoardSave.bookId & ".lol2")
        Assert.Equal(3, Directory.GetFiles(remote).Length)
        Assert.True(File.Exists(Path.Combine(remote, "info.lol")))
        Assert.True(File.Exists(Path.Combine(account, "files", "pdf", String.Format("Dropbox book_[{0}].pdf", gr.BoardSave.bookId))))
        OtherLibrary()
        Sync(gr)
        Assert.True(File.Exists(Path.Combine(CBizCom.DEFAULT_PATH, "Dropbox book.lol2")))
        Assert.Equal(2, SqliteHelper.SelectFileTableToBookID(gr.BoardSave.bookId.ToString()).Rows.Count)
        ' A book deleted here (as the book list deletes it) is deleted in the account too.
        DeleteSyncList("Dropbox book.lol2")
        File.Delete(Path.Combine(CBizCom.DEFAULT_PATH, "Dropbox book.lol2"))
        Sync(gr)
        Assert.False(Directory.Exists(remote))
        ' Signing out forgets the account.
        ClickSignState(mdi)
        Assert.False(mdi.m_bDropBox)
        Assert.False(bDropboxLogin)
        Assert.Null(GetType(DropBoxPanelControl).GetField("dropbox", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(mdi.BookPanelControl))
    End Sub

    <Fact>
    Public Sub DropboxSyncAsksOnANameClashAndBeforeDeletingWhatTheOtherSideDeleted()
        Dim account = SharingTests.Folder("MIRALIX_DROPBOX_DIR")
        Dim answer = Function(choice As Integer) New Action(Of Form)(Sub(frm) CType(frm.Controls.Find("Button" & choice, True)(0), Button).PerformClick())
        Dim first = OtherLibrary()
        Dim gr = SharingTests.SavedBook("Clash book")
        ClickSignState(gr.frmMDI)
        Sync(gr)
        ClickSignState(gr.frmMDI)
        ' Another PC of the account has a book of that name: the first's book takes the next free name (1) there.
        Dim second = OtherLibrary()
        Dim other = SharingTests.SavedBook("Clash book")
        ClickSignState(other.frmMDI)
        Sync(other, answer(1))
        ClickSignState(other.frmMDI)
        Assert.Equal(New Byte() {&H50, &H4B}, File.ReadAllBytes(Path.Combine(second, "Clash book(1).lol2")).Take(2).ToArray())
        Assert.Equal(2, Directory.GetFiles(second, "Clash book*.lol2").Length)
        ' The first PC overwrites its own synced book with the other's (3): the other's stands on both sides, and the
        ' next sync takes the overwritten one out of the account.
        OtherLibrary(first)
        Dim overwritten = Path.Combine(account, "files", gr.BoardSave.bookId & ".lol2")
        ClickSignState(gr.frmMDI)
        Sync(gr, answer(3))
        Assert.Equal(other.BoardSave.bookId.ToString(), SqliteHelper.SelectFileTableToFilePath("\Clash book.lol2").Rows(0)("BookID").ToString())
        Assert.Single(Directory.GetFiles(first, "Clash book*.lol2"))
        Sync(gr)
        Dim remote = Path.Combine(account, "files", other.BoardSave.bookId & ".lol2")
        Assert.Contains(remote, Directory.GetDirectories(Path.Combine(account, "files"), "*.lol2"))
        Assert.False(Directory.Exists(overwritten))
        ' The book is deleted on the other side: asked, OK deletes it here too.
        Directory.Delete(remote, True)
        Sync(gr, Sub(frm) CType(frm, DropBoxDelete).btnOk.PerformClick())
        Assert.Empty(Directory.GetFiles(first, "Clash book*.lol2"))
        Assert.Equal(0, SqliteHelper.SelectFileTableToBookID(other.BoardSave.bookId.ToString()).Rows.Count)
    End Sub

    <Fact>
    Public Sub CloudClipboardCarriesCopiedFiguresToAnotherPage()
        Dim account = SharingTests.Folder("MIRALIX_DROPBOX_DIR")
        Dim gr = SharingTests.SavedBook("Cloud book")
        ClickSignState(gr.frmMDI)
        gr.SetPen()
        CanvasTests.Drag(gr, New PointF(20, 60), New PointF(120, 80), New PointF(220, 60))
        Dim copied = CanvasTests.Figures(gr).Cast(Of CFigure)().Single().m_Rect
        gr.SelectAllFigure()
        gr.DoCopyEvent()
        Assert.True(File.Exists(Path.Combine(account, "files", "Cloud", "Figure.lol")))
        ' Another PC of the account has no copy of its own; it pastes on a new page.
        Directory.Delete(Path.Combine(CBizCom.DEFAULT_PATH, "Cloud"), True)
        GetType(frmGround).GetField("m_ClipFig", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(gr, Nothing)
        If gr.BoardSave.IsNext() Then gr.GetSavedBoardNext() Else gr.GetSavedBoardPrev()
        Assert.Empty(CanvasTests.Figures(gr))
        gr.DoPasteEvent()
        Dim pasted = CanvasTests.Figures(gr).Cast(Of CFigure)().Single().m_Rect
        Assert.Equal(copied.Size, pasted.Size)
    End Sub
End Class
