Imports System.Windows.Forms
Imports Xunit

' The dialogs run as the program opens them: Options with the main window and its canvas joined,
' message boxes driven by clicking their buttons while they are shown.
<Collection("UI")>
Public Class DialogTests
    ' A first start on a new profile (a system in English), then Options as the menu makes it: the
    ' dialog shows the stored defaults.
    Private Shared Function OpenOptions() As frmOption
        ' Setting the UI culture to en-US before the main window starts is what makes a first
        ' start choose English, which is then checked through the stored LocalLang value.
        Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("en-US")
        Dim mdi = Headless.MainWindow()
        ' The dialog is built as the menu builds it, with an empty m_Caller and the main window's
        ' canvas joined. It is shown modeless, so the test can set its controls and press its
        ' buttons directly.
        Dim dlg As New frmOption(mdi) With {.m_Caller = "", .frmGr = mdi.frmGr}
        dlg.Show()
        ' DoEvents lets the queued messages of opening run before anything is read.
        ' Headless.Faults must still be empty afterwards, so an error raised while opening fails
        ' here.
        Application.DoEvents()
        Assert.Empty(Headless.Faults)
        Assert.Equal("English", Settings()("LocalLang"))
        ' These are the first-start defaults: language index 4, auto-save index 3, LETTER paper
        ' and circle gesture index 15. Comparing them as one array shows all four values when one
        ' differs.
        Assert.Equal({4, 3, CInt(WorkAreaType.LETTER), 15}, {dlg.cboLang.SelectedIndex, dlg.cboAutoSaveTime.SelectedIndex, CInt(dlg.DefaultPaperSizeList.SelectedValue), dlg.ComboCircleClockwise.SelectedIndex})
        Assert.True(dlg.rdoReceiverTop.Checked And Not dlg.chkProxy.Checked)
        Assert.Equal({"", "0", "HIGH"}, {dlg.txtProxyIP.Text, dlg.txtProxyPort.Text, CStr(dlg.QualityList.SelectedValue)})
        Return dlg
    End Function

    ''' <summary>
    ''' Reads every value under the program's registry key into a name-to-text dictionary. CStr
    ''' turns a stored number into its text, and closing the key before returning makes each call a
    ''' fresh snapshot that can be compared with a later one.
    ''' </summary>
    Private Shared Function Settings() As Dictionary(Of String, String)
        Dim regkey As Microsoft.Win32.RegistryKey = Nothing
        GetRegistryKey(regkey, True)
        Dim values = regkey.GetValueNames().ToDictionary(Function(n) n, Function(n) CStr(regkey.GetValue(n)))
        regkey.Close()
        Return values
    End Function

    ' The user's choices, a gesture committed from its list among them.
    Private Shared Sub ChangeEverything(ByVal dlg As frmOption)
        ' Moves each control away from the defaults that OpenOptions checks, so a stored or
        ' discarded change shows afterwards. For example, language index 5 reads back as German
        ' and auto-save index 2 as 30 after a restart.
        dlg.cboLang.SelectedIndex = 5
        dlg.cboAutoSaveTime.SelectedIndex = 2
        dlg.DefaultPaperSizeList.SelectedIndex = 3 ' B5
        dlg.BoardHSizeList.SelectedIndex = 0 ' 6' x 4'
        dlg.BoardVSizeList.SelectedIndex = 1 ' 3' x 6'
        dlg.rdoReceiverBottom.Checked = True
        dlg.QualityList.SelectedIndex = 1 ' MEDIUM
        dlg.chkProxy.Checked = True
        dlg.txtProxyIP.Text = "127.0.0.2"
        dlg.txtProxyPort.Text = "8080"
        dlg.chkAllowMouse.Checked = True
        dlg.chkShowCursor.Checked = False
        dlg.ComboCircleClockwise.SelectedIndex = 7
        ' Setting SelectedIndex in code does not raise SelectionChangeCommitted, which WinForms
        ' raises only for a user's pick. The protected OnSelectionChangeCommitted is therefore
        ' invoked by reflection to commit index 7, which Gesture_RegLoad(104) later returns.
        GetType(ComboBox).GetMethod("OnSelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dlg.ComboCircleClockwise, {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub OptionsShowTheDefaultsOfAFirstStartAndOkStoresTheChangesWhereStartUpReadsThem()
        Dim dlg = OpenOptions()
        ChangeEverything(dlg)
        ' The save folder moves with its books.
        IO.File.WriteAllText(CBizCom.DEFAULT_PATH & "\book.lol2", "book")
        ' The old folder is remembered so the shared DEFAULT_PATH can be put back. The book
        ' written there shows that OK moves the folder's contents to the new path and removes the
        ' old folder.
        Dim sOld As String = CBizCom.DEFAULT_PATH
        ' A new GUID-named folder under the temp path, so the target does not exist before OK.
        Dim sNew As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        dlg.textSavePath.Text = sNew
        dlg.btnOk.PerformClick()
        Assert.Equal(DialogResult.OK, dlg.DialogResult)
        Assert.True(IO.File.Exists(CBizCom.DEFAULT_PATH & "\book.lol2") And Not IO.Directory.Exists(sOld))
        ' Only the start of the new path is asserted: DEFAULT_PATH after OK begins with the typed
        ' folder.
        Assert.StartsWith(sNew, CBizCom.DEFAULT_PATH)
        Dim sMoved As String = CBizCom.DEFAULT_PATH
        ' DEFAULT_PATH is put back to the old folder so the restart must get the moved path from
        ' storage, not from memory; sMoved holds what OK set.
        CBizCom.DEFAULT_PATH = sOld

        ' A new start reads them again.
        sAttachQuality = "" : nAutoSaveTime = 0 : gDefaultWorkAreaTypeForSP = 0 : nSPPosition = 0 : ProxyIP = ""
        ' A second MainWindow call runs start-up again. Because the globals were zeroed just
        ' before and DEFAULT_PATH was restored, every value asserted below must come from what OK
        ' stored.
        Headless.MainWindow()
        Assert.Equal(sMoved, CBizCom.DEFAULT_PATH)
        Assert.Equal("German", GetLanguage())
        ' The expected values trace back to the changes: paper index 3 gives B5, board lists 0 and
        ' 1 give FT6X4 and FT3X6, the bottom radio gives BOTTOM, and the committed gesture gives
        ' 7.
        Assert.Equal({30, CInt(WorkAreaType.B5), CInt(WorkAreaType.FT6X4), CInt(WorkAreaType.FT3X6), CInt(StationPosition.BOTTOM), 7},
                     {nAutoSaveTime, gDefaultWorkAreaTypeForSP, gDefaultWorkAreaTypeForSM_H, gDefaultWorkAreaTypeForSM_V, nSPPosition, dlg.Gesture_RegLoad(104)})
        Assert.Equal({"MEDIUM", "127.0.0.2"}, {sAttachQuality, ProxyIP})
        ' The port typed as the text "8080" comes back as the number 8080, and the mouse and
        ' cursor check boxes come back as the flags.
        Assert.True(ProxyUseOn And ProxyPort = 8080 And bAllowMouseDrawWithPen And Not bShowCursor)
    End Sub

    <Fact>
    Public Sub OptionsCancelChangesNothing()
        Dim dlg = OpenOptions()
        ' The snapshot is taken after the dialog opens but before any change, so Cancel must leave
        ' every registry value as it was.
        Dim before = Settings()
        ChangeEverything(dlg)
        dlg.btnCancel.PerformClick()
        Assert.Equal(DialogResult.Cancel, dlg.DialogResult)
        Assert.Equal(before, Settings())
        Assert.Equal("English", GetLanguage())
    End Sub

    ' Clicks a button of the dialog of type T once it is shown, as its user would.
    Private Shared Sub ClickWhenShown(Of T As Form)(ByVal click As Action(Of T))
        ' A modal ShowDialog blocks the caller, so the click comes from a WinForms Timer. Its Tick
        ' runs on the UI thread inside the dialog's message loop and polls every 50 ms for the
        ' dialog. It must be armed before the call that shows the dialog.
        Dim tmr As New Timer With {.Interval = 50}
        AddHandler tmr.Tick, Sub()
                                 ' Only a visible form counts, so a form of that type that is
                                 ' created but not yet shown, or hidden after an earlier
                                 ' ShowDialog, is passed over.
                                 Dim dlg = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                                 If dlg Is Nothing Then Return
                                 ' The timer stops before the click so each arming acts once. The
                                 ' click ends the dialog's loop and returns control to the waiting
                                 ' caller.
                                 tmr.Stop()
                                 click(dlg)
                             End Sub
        tmr.Start()
    End Sub

    <Fact>
    Public Sub MessageBoxesReturnWhatTheirCallersExpect()
        Dim mdi = CanvasTests.NewPage().frmMDI
        Dim sShown As String = Nothing
        ' The label text is captured before OK is pressed, because the form closes on the click.
        ClickWhenShown(Of ObvanorMsgBox)(Sub(d)
                                             sShown = d.lblMsg.Text
                                             d.btnOK.PerformClick()
                                         End Sub)
        mdi.ShowObvanorMsgBox("saved")
        Assert.Equal("saved", sShown)

        Dim bDontAsk As Boolean
        ' With chkAsk checked and Cancel pressed, the caller gets Cancel, and its ByRef flag comes
        ' back True.
        ClickWhenShown(Of ObvanorMsgBoxOKCancel)(Sub(d)
                                                     d.chkAsk.Checked = True
                                                     d.btnCancel.PerformClick()
                                                 End Sub)
        Assert.Equal(DialogResult.Cancel, mdi.ShowObvanorMsgBoxOkCancel("delete?", True, bDontAsk))
        Assert.True(bDontAsk)

        ' With bShowConnectMsg set, the three-button box maps Retry to 1 and Cancel to -1. Each
        ' call arms a fresh timer because the previous one stopped itself.
        bShowConnectMsg = True
        ClickWhenShown(Of ObvanorMsgBox3Button)(Sub(d) d.btnRetry.PerformClick())
        Assert.Equal(1, mdi.ShowObvanorMsgBox3Button("no pen"))
        ClickWhenShown(Of ObvanorMsgBox3Button)(Sub(d) d.btnCancel.PerformClick())
        Assert.Equal(-1, mdi.ShowObvanorMsgBox3Button("no pen"))

        ClickWhenShown(Of ObvanorMsgKeepData)(Sub(d) d.btnOK.PerformClick())
        Assert.Equal(DialogResult.OK, mdi.ShowObvanorStreamkeepDataMsg())
    End Sub

    <Fact>
    Public Sub PrintOrientationChoiceIsReturned()
        ' The Landscape button ends the dialog with OK and orientation 2. Closing the window
        ' instead gives Cancel and leaves m_nOrientation at 0.
        Dim dlg As New frmOrientationPrint()
        ClickWhenShown(Of frmOrientationPrint)(Sub(d) d.btnLandscape.PerformClick())
        Assert.Equal(DialogResult.OK, dlg.ShowDialog())
        Assert.Equal(2, dlg.m_nOrientation)
        ' The first dialog is hidden once its ShowDialog has returned, so this timer finds only
        ' the new instance.
        ClickWhenShown(Of frmOrientationPrint)(Sub(d) d.Close())
        Dim dlgClosed As New frmOrientationPrint()
        Assert.Equal(DialogResult.Cancel, dlgClosed.ShowDialog())
        Assert.Equal(0, dlgClosed.m_nOrientation)
    End Sub

    <Fact>
    Public Sub ToastShowsItsMessageAndClosesAfterItsTime()
        Dim mdi = CanvasTests.NewPage().frmMDI
        ' The toast is found right after ShowToast returns, so it is already open at that point.
        ' Its label is found by name through a recursive Find, and then the test waits until no
        ' ToastForm remains open.
        mdi.ShowToast(300, "connected")
        Dim toast = Application.OpenForms.OfType(Of ToastForm)().Single()
        Assert.Equal("connected", toast.Controls.Find("messageLabel", True)(0).Text)
        StreamingTests.WaitFor(Function() Not Application.OpenForms.OfType(Of ToastForm)().Any(), 3)
        Assert.Empty(Application.OpenForms.OfType(Of ToastForm)())
    End Sub

    ' A handler of the dialog, run as the control's event runs it.
    Friend Shared Sub Raise(ByVal target As Object, ByVal handler As String, ByVal ParamArray args() As Object)
        ' Finds a non-public instance method by name and invokes it with the given arguments. The
        ' tests pass Nothing for arguments the handler does not read.
        target.GetType().GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, args)
    End Sub

    ' Typed into the search box: the book is found by its name, and a double-click on it opens it.
    <Fact>
    Public Sub SearchFindsABookByNameAndOpensIt()
        Dim gr = CanvasTests.NewPage()
        ' A book with one pen stroke (mode 90) is saved under DEFAULT_PATH by CheckModifySave and
        ' then closed, so the search has to open it again from the file.
        Dim file As String = CBizCom.DEFAULT_PATH & "\Chemistry notes.lol2"
        gr.m_szOPenFileName = file
        gr.BoardSave.bookName = "Chemistry notes"
        gr.m_nMode = 90
        CanvasTests.Drag(gr, New PointF(100, 100), New PointF(200, 130))
        gr.CheckModifySave()
        gr.CloseAllPage()
        Dim search As New frmSearch With {.frmMDI = gr.frmMDI}
        search.Show()
        Dim books = search.SearchResultNoteBook.SearchResultListView
        ' Setting Text runs the search at once: "physics" matches nothing, and "notes" gives two
        ' entries, the first of which is the saved book.
        search.tbSearch.Text = "physics"
        Assert.Equal(0, books.Items.Count)
        search.tbSearch.Text = "notes"
        Assert.Equal(2, books.Items.Count)
        books.SelectedItem = books.Items(0)
        Raise(search.SearchResultNoteBook, "SearchResultListView_MouseDoubleClick", Nothing, Nothing)
        Assert.EndsWith("Chemistry notes.lol2", gr.m_szOPenFileName)
        ' After the double-click the book is open again with its name and its one stroke, and the
        ' search window has been disposed.
        Assert.Equal({"Chemistry notes", "1"}, {gr.BoardSave.bookName, CStr(CanvasTests.Figures(gr).Count)})
        Assert.True(search.IsDisposed)
    End Sub

    ' The tag window of a page, as the tag menu opens it: it reads the page's tags from the database.
    Private Shared Function OpenTags(ByVal gr As frmGround) As frmTagName
        ' The window is given the book and current worksheet ids as text. The test opens a new one
        ' after each action, so the counts reflect what was stored, not what an open window shows.
        Dim tags As New frmTagName With {.strBookID = gr.BoardSave.bookId.ToString(), .strWorkSheetID = gr.GetCurrentWorkSheet().workSheetId.ToString()}
        tags.Show()
        Return tags
    End Function

    <Fact>
    Public Sub TagsAreAddedToAndRemovedFromAPage()
        Dim gr = CanvasTests.NewPage()
        Dim tags = OpenTags(gr)
        tags.TextBox1.Text = "physics"
        ' KeyInput adds the typed text as a tag. The reopened window then shows it both on the
        ' page and in the saved list.
        Raise(tags, "KeyInput")
        tags = OpenTags(gr)
        Assert.Equal({1, 1}, {tags.CurrentTagListView.Count, tags.MasterTagListView.Count})
        ' A double-click on the page's tag detaches it; on the saved tag attaches it again.
        Raise(tags, "MoveListViewItem_RightButtonDown", tags.CurrentTagListView.TagListView.Items(0), Nothing)
        Raise(tags, "CurrentTagListView_MouseDoubleClick", Nothing, Nothing)
        tags = OpenTags(gr)
        Assert.Equal({0, 1}, {tags.CurrentTagListView.Count, tags.MasterTagListView.Count})
        Raise(tags, "MoveListViewItem_RightButtonDown", tags.MasterTagListView.TagListView.Items(0), Nothing)
        Raise(tags, "MasterTagListView_MouseDoubleClick", Nothing, Nothing)
        tags = OpenTags(gr)
        Assert.Equal(1, tags.CurrentTagListView.Count)
        ' The saved tag's menu: Delete removes it from every page.
        Raise(tags, "MoveListViewItem_RightButtonDown", tags.MasterTagListView.TagListView.Items(0), Nothing)
        ' The clicked menu item's Tag, "Delete", chooses the action. It removes the saved tag from
        ' the master list and from the page.
        Raise(tags, "MasterTagListViewPop_Click", Nothing, New ToolStripItemClickedEventArgs(New ToolStripMenuItem() With {.Tag = "Delete"}))
        tags = OpenTags(gr)
        Assert.Equal({0, 0}, {tags.CurrentTagListView.Count, tags.MasterTagListView.Count})
    End Sub

    ' The tutorial of the pen model met for the first time, paged forward and back to its end; only once.
    <Fact>
    Public Sub TutorialShowsItsPagesOnceForANewPenModel()
        ' As from the program's icon: the tutorial pages lie beside it.
        Headless.mono_runtime_set_main_args(1, {GetType(MDIParent1forWPF).Assembly.Location})
        Dim mdi = CanvasTests.NewPage().frmMDI
        ObvanorModelCodeLast = 4
        Dim pages As New List(Of String)
        ' Runs inside the tutorial's modal loop. It records page 1, goes forward to 2, back to 1,
        ' then forward until the window hides after its last page, so the expected list is 1, 2
        ' and then 1 to 20.
        ClickWhenShown(Of frmTutorial)(Sub(d)
                                           pages.Add(d.TutFullPathPage())
                                           Raise(d, "btnNext_Click", d.btnNext, EventArgs.Empty)
                                           pages.Add(d.TutFullPathPage())
                                           Raise(d, "btnPrev_Click", d.btnPrev, EventArgs.Empty)
                                           While d.Visible
                                               pages.Add(d.TutFullPathPage())
                                               Raise(d, "btnNext_Click", d.btnNext, EventArgs.Empty)
                                           End While
                                       End Sub)
        ' CheckTutorial is private and is run through Raise.
        Raise(mdi, "CheckTutorial")
        Dim expected = {1, 2}.Concat(Enumerable.Range(1, 20)).Select(Function(n) String.Format("{0}\Tutorial\SM\{1}.jpg", Application.StartupPath, n))
        Assert.Equal(expected, pages)
        Assert.All(pages, Sub(page) Assert.True(IO.File.Exists(page)))
        pages.Clear()
        ClickWhenShown(Of frmTutorial)(Sub(d)
                                           pages.Add(d.TutFullPathPage())
                                           d.Close()
                                       End Sub)
        ' The second CheckTutorial call shows no tutorial for the same model, so the armed handler
        ' never runs and no page is recorded.
        Raise(mdi, "CheckTutorial")
        Assert.Empty(pages)
    End Sub

    ' The notices as the main window and the canvas open them: the pen search and its connected
    ' notice, the attention screen, the recognizer download, the device-memory question and the pause.
    <Fact>
    Public Sub NoticesShowAndCloseAsTheirCallersExpect()
        ' The environment variable points at a temporary file during ConnectObvanor. It is
        ' cleared, and the file deleted, only after the reader thread and sleep timer are stopped.
        Dim records As String = IO.Path.GetTempFileName()
        Dim gr = CanvasTests.NewPage()
        Environment.SetEnvironmentVariable("MIRALIX_PEN_RECORDS", records)
        Dim mdi = gr.frmMDI
        mdi.ConnectObvanor()
        Assert.True(bShowConnectMsg And Application.OpenForms.OfType(Of frmPenLooking)().Any())
        ' Pump waits until the pen is connected and its status window is open. By then the looking
        ' window is gone, and a further wait sees the status window close.
        Assert.True(PenTests.Pump(Function() bPenConnect And Application.OpenForms.OfType(Of frmPenStatus)().Any()))
        Assert.Empty(Application.OpenForms.OfType(Of frmPenLooking)())
        Assert.True(PenTests.Pump(Function() Not Application.OpenForms.OfType(Of frmPenStatus)().Any()))
        Assert.True(bLoadedDIList)
        mdi.ConnectObvanor()
        gr.ThreadReadQStop()
        gr.PenSleepTimerStop()
        Environment.SetEnvironmentVariable("MIRALIX_PEN_RECORDS", Nothing)
        IO.File.Delete(records)

        ' While the attention screen is shown the main window is disabled. Hiding the screen
        ' enables the window again and closes the form.
        mdi.ShowAttentionScreen(True)
        Assert.True(Not mdi.Enabled And Application.OpenForms.OfType(Of frmAttention)().Single().Visible)
        mdi.ShowAttentionScreen(False)
        Assert.True(mdi.Enabled And Not Application.OpenForms.OfType(Of frmAttention)().Any())

        Dim sLink As String = Nothing
        ClickWhenShown(Of frmInkRecogInstall)(Sub(d)
                                                  sLink = d.lblLink.Text
                                                  d.btnClose.PerformClick()
                                              End Sub)
        ' ViewInkRcogInstallInfo(0) shows the install notice modally. Its link text is read before
        ' Close is pressed.
        gr.ViewInkRcogInstallInfo(0)
        Assert.Contains("FamilyID=", sLink)

        ClickWhenShown(Of EquilmessageBox)(Sub(d)
                                               d.chkNewAlret.Checked = True
                                               Raise(d.ObvanorMsg, "btnImport_Click", Nothing, Nothing)
                                           End Sub)
        ' With chkNewAlret checked, btnImport_Click of the inner box ends the dialog with OK and
        ' stores DIDeleteMemory as "True".
        Assert.Equal(DialogResult.OK, New EquilmessageBox("", MsgBoxState.MSG_DEL, mdi).ShowDialog())
        Assert.Equal("True", Settings()("DIDeleteMemory"))
        ' The invisible pause that lets the streaming socket's messages through.
        Assert.Equal(DialogResult.OK, New frmDelayDummy().ShowDialog())
    End Sub
End Class
