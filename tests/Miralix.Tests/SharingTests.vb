Imports System.IO
Imports EvernoteSDK

' Sharing jobs run from the canvas (frmGround) that the main window owns, against the stand-ins of the
' outside services, each pointed at a folder of its own.
<Collection("UI")>
Public Class SharingTests
    Friend Shared Function Folder(ByVal variable As String) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "miralix-share-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Environment.SetEnvironmentVariable(variable, dir)
        Return dir
    End Function

    ' Answers each modal dialog that the share call shows, as its user would.
    Friend Shared Function Answering(ByVal answer As Action(Of Form)) As Timer
        Dim answered As New HashSet(Of Form)
        Dim dialogs As New Timer With {.Interval = 100}
        AddHandler dialogs.Tick, Sub()
                                     For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                         If frm.Modal AndAlso answered.Add(frm) Then answer(frm)
                                     Next
                                 End Sub
        dialogs.Start()
        Return dialogs
    End Function

    ' A book of two pages (the canvas's new book and one page pushed) saved in the library, as
    ' SaveNewFile does once it has the name.
    Friend Shared Function SavedBook(ByVal name As String) As frmGround
        Dim gr = CanvasTests.NewPage()
        gr.PushBoardSave()
        gr.m_szOPenFileName = String.Format("{0}\{1}.lol2", CBizCom.DEFAULT_PATH, name)
        gr.BoardSave.bookName = name
        gr.CheckModifySave()
        Return gr
    End Function

    <Fact>
    Public Sub EvernoteSyncKeepsOneNotePerBookWithAJpegPerPage()
        Dim account = Folder("MIRALIX_EVERNOTE_DIR")
        Dim gr = SavedBook("Evernote book")
        ENSession.SharedSession.AuthenticateToEvernote()
        ' The menu's sync checks the sign-in, then takes the books chosen in frmSyncFileList.
        Assert.True(EvernoteNewApi.bEvernoteLogin)
        EverSyncList.Add(Path.GetFileName(gr.m_szOPenFileName))
        ' The loading window runs the upload once it is on screen (WPF, which the shells never render).
        For sync As Integer = 1 To 2
            gr.EvernoteLoadingProcessBarStart()
            Call New EverNoteAPI(gr).SendNote()
        Next
        Dim notes = Directory.GetFiles(account, "note.xml", SearchOption.AllDirectories)
        Assert.Single(notes)
        Dim pages = Directory.GetFiles(Path.GetDirectoryName(notes(0))).Where(Function(f) Not f.EndsWith("note.xml")).ToArray()
        Assert.Equal(2, pages.Length)
        For Each resource In pages
            Dim head = File.ReadAllBytes(resource).Take(2).ToArray()
            Assert.Equal(New Byte() {&HFF, &HD8}, head)
        Next
    End Sub

    <Fact>
    Public Sub EvernoteOptionsSignInMakeAndPickANotebookChooseTheBooksAndSignOut()
        Folder("MIRALIX_EVERNOTE_DIR")
        Dim gr = SavedBook("Evernote book")
        Dim dlg As New frmOption(gr.frmMDI) With {.frmGr = gr}
        Dim click = Sub(ByVal handler As String) DialogTests.Raise(dlg, handler, Nothing, EventArgs.Empty)
        click("lbSignState_Click")
        Assert.Equal(Environment.UserName, dlg.lbEvernoteID.Text)
        For Each sName In {"Lessons", "Archive"}
            click("btAddNotebook_Click")
            dlg.tbNoteBookName.Text = sName
            click("btnCreatenote_Click")
        Next
        Assert.Equal({"Archive", "Lessons"}, dlg.cbNotebooklist.Items.Cast(Of String)())
        ' OK stores the pick; the list shows it again the next time.
        dlg.cbNotebooklist.SelectedIndex = 1
        dlg.SetAccountProperty()
        Dim again As New frmOption(gr.frmMDI) With {.frmGr = gr}
        again.SetNotebookCombo()
        Assert.Equal("Lessons", again.cbNotebooklist.SelectedItem)

        Using Answering(Sub(frm)
                            Dim list = CType(frm, frmSyncFileList)
                            list.FlowLayoutPanel1.Controls.Cast(Of CheckPictureBox)().Single(Function(b) b.m_sBookFilePath = "Evernote book.lol2").Checked = True
                            list.btnSave.PerformClick()
                        End Sub)
            click("btSelect_Click")
        End Using
        Assert.Equal({"Evernote book.lol2"}, EverSyncList.Cast(Of String)())
        EverSyncList.Clear()
        SqliteHelper.SelectEverSyncListDataTable()
        Assert.Equal({"Evernote book.lol2"}, EverSyncList.Cast(Of String)())

        click("lbSignState_Click")
        Assert.False(EvernoteNewApi.bEvernoteLogin)
        Assert.Equal("", dlg.lbEvernoteID.Text)
    End Sub

    <Fact>
    Public Sub TwitterTweetsThePageWithTheMessage()
        Dim tweets = Folder("MIRALIX_TWITTER_DIR")
        Dim gr = SavedBook("Twitter book")
        gr.SetPen()
        CanvasTests.Drag(gr, Enumerable.Range(0, 30).Select(Function(i) New PointF(20 + i * 10, 60)).ToArray())
        ' The PIN sign-in (when no sign-in is stored yet), then the message box of frmTwitter.
        Using Answering(Sub(frm)
                            If TypeOf frm Is frmTwitterPin Then
                                CType(frm, frmTwitterPin).txtPin.Text = "4711"
                                CType(frm, frmTwitterPin).btnOk.PerformClick()
                            ElseIf TypeOf frm Is frmTwitter Then
                                CType(frm, frmTwitter).txtMessage.Text = "Minutes of today"
                                CType(frm, frmTwitter).btnUpLoad.PerformClick()
                            Else
                                Console.WriteLine("Closing " & frm.Text)
                                frm.Close()
                            End If
                        End Sub)
            gr.SendToTwitter()
        End Using
        Dim status = Directory.GetFiles(tweets, "status.txt", SearchOption.AllDirectories).Single()
        Assert.EndsWith("Minutes of today", File.ReadAllText(status))
        Using img As New Bitmap(Directory.GetFiles(Path.GetDirectoryName(status), "*.jpg").Single())
            Assert.Equal(gr.picMain.Width, img.Width)
            Assert.True(img.GetPixel(150, 60).GetBrightness() < 0.5, "the stroke is on the image")
            Assert.True(img.GetPixel(150, 200).GetBrightness() > 0.5, "the paper is blank below it")
        End Using
    End Sub

    <Fact>
    Public Sub EmailCarriesThePageTheBookAndTheRecognizedText()
        Dim mails = Folder("MIRALIX_OUTLOOK_DIR")
        Dim gr = SavedBook("Mail book")
        gr.SendToEmail(True)
        gr.SendToEmail(False)
        gr.TranslateToEmail("Call the printer on Monday")
        Dim sent = Directory.GetDirectories(mails).OrderBy(Function(d) d).ToArray()
        Assert.Equal(3, sent.Length)
        Dim heads = {New Byte() {&HFF, &HD8}, Text.Encoding.ASCII.GetBytes("%P")}
        For i As Integer = 0 To 1
            Dim attached = Directory.GetFiles(sent(i)).Where(Function(f) Not f.EndsWith("mail.txt")).Single()
            Assert.Contains("Attachment: " & Path.GetFileName(attached), File.ReadAllText(Path.Combine(sent(i), "mail.txt")))
            Assert.Equal(heads(i), File.ReadAllBytes(attached).Take(2).ToArray())
        Next
        Assert.EndsWith(Environment.NewLine & "Call the printer on Monday", File.ReadAllText(Path.Combine(sent(2), "mail.txt")))
    End Sub

    Private Shared Function Field(ByVal gr As frmGround, ByVal name As String) As Object
        Return GetType(frmGround).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(gr)
    End Function

    ' The menu's OneNote sync shows the loading window, which starts the push once it is on screen (WPF: its
    ' ContentRendered, which the shells never raise); the push ends by closing it.
    Private Shared Sub SyncOneNote(ByVal gr As frmGround)
        gr.OnenoteLoadingProcessBarStart()
        Dim loading = Field(gr, "m_frmEvernoteLoading")
        GetType(frmloading2).GetMethod("frmloading2_ContentRendered", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(loading, {loading, EventArgs.Empty})
        ' No events meanwhile: the page is drawn on the push thread (GDI+ under Mono is not safe across threads).
        StreamingTests.WaitFor(Function() Field(gr, "m_frmEvernoteLoading") Is Nothing AndAlso Field(gr, "m_OnenotePushThread") Is Nothing, 60, False)
    End Sub

    <Fact>
    Public Sub OneNoteGetsTheBooksPagesThenTheirUpdatesAndKeepsTheQueueAcrossARestart()
        Dim account = Path.Combine(Path.GetTempPath(), "miralix-onenote-" & Guid.NewGuid().ToString("N"))
        Dim port As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        port.Start()
        Dim sUrl = "http://127.0.0.1:" & CType(port.LocalEndpoint, Net.IPEndPoint).Port
        port.Stop()
        Dim exe = Path.GetFullPath(Path.Combine(ThisFile(), "../../../stubs/OneNoteServer/bin/Debug/OneNoteServer.exe"))
        Dim server = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}""", exe, sUrl.Split(":"c)(2), account)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Try
            server.StandardOutput.ReadLine() ' it has started listening
            For Each sKey In {"OneNoteLoginUrl", "OneNoteUserUrl", "OneNoteApiUrl"}
                SetRegistryKey(sKey, sUrl)
            Next
            Dim mdi = Headless.MainWindow()
            Dim gr = mdi.frmGr
            gr.SetPen()
            CanvasTests.Drag(gr, Enumerable.Range(0, 30).Select(Function(i) New PointF(20 + i * 10, 60)).ToArray())
            gr.PushBoardSave()
            CanvasTests.Drag(gr, Enumerable.Range(0, 30).Select(Function(i) New PointF(20 + i * 10, 160)).ToArray())
            gr.CheckModifySave()

            ' The sign-in page (WPF browser) ends at the redirect that carries the code; then Options finds or
            ' makes the target notebook and the queue takes the book's pages.
            Dim redirect = Net.WebRequest.Create(OnenoteAPI.LiveLoginUrl & "/oauth20_authorize.srf?redirect_uri=" & OnenoteAPI.LiveLoginUrl & "/oauth20_desktop.srf").GetResponse().ResponseUri
            Dim login As New frmOneNote(mdi.MainMenuStripControl1)
            Dim loaded = GetType(frmOneNote).GetMethod("wbLogin_LoadCompleted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim args = Activator.CreateInstance(loaded.GetParameters()(1).ParameterType, True)
            args.GetType().GetProperty("Uri").SetValue(args, redirect)
            loaded.Invoke(login, {Nothing, args})
            Assert.True(bOnenoteLogin)
            Dim dlg As New frmOption(mdi) With {.frmGr = gr}
            dlg.SetOnenoteCondition(False)
            Assert.Equal("Obvanor Note", dlg.cboOnenoteTarget.SelectedItem)
            gr.LoadOnenoteSendArrDB()
            gr.SetOneNoteRunBook()
            SyncOneNote(gr)
            Dim pages = Directory.GetFiles(account, "page.html", SearchOption.AllDirectories).Select(Function(f) Path.GetDirectoryName(f)).ToArray()
            Assert.Equal(2, pages.Length)
            Assert.Equal("Obvanor Note", File.ReadAllText(Path.Combine(pages(0), "..", "..", "name.txt")))
            Assert.Equal(gr.BoardSave.bookName, File.ReadAllText(Path.Combine(pages(0), "..", "name.txt")))
            For Each sPage In pages
                Assert.Equal(Text.Encoding.ASCII.GetBytes("PNG"), File.ReadAllBytes(Path.Combine(sPage, "image1.png")).Skip(1).Take(3).ToArray())
            Next

            ' A stroke more on page 2 queues it once its edit is taken, and replaces its image; a new
            ' title on page 1 its title.
            Dim first = gr.BoardSave.GetWorkSheet(0), second = gr.BoardSave.GetWorkSheet(1)
            Dim secondPage = pages.Single(Function(p) File.ReadAllText(Path.Combine(p, "page.html")).Contains(second.title & "-02"))
            Dim before = File.ReadAllBytes(Path.Combine(secondPage, "image1.png"))
            CanvasTests.Drag(gr, Enumerable.Range(0, 30).Select(Function(i) New PointF(20 + i * 10, 260)).ToArray())
            Assert.True(StreamingTests.WaitFor(Function() CType(Field(gr, "OneNoteSendArr"), ArrayList).Cast(Of frmGround.OneNoteSendCls)().Any(Function(c) c.workSheetId = CStr(second.workSheetId) And c.sendFlag = 1)))
            first.title = "Renamed"
            gr.PushOnenoteSendArr(first.workSheetId, 2)
            SyncOneNote(gr)
            Assert.Equal(2, Directory.GetFiles(account, "page.html", SearchOption.AllDirectories).Length)
            Assert.NotEqual(before, File.ReadAllBytes(Path.Combine(secondPage, "image1.png")))
            Assert.Single(pages, Function(p) File.ReadAllText(Path.Combine(p, "page.html")).Contains("<title data-id='titleID'>Renamed-01 ("))

            ' What is still queued at close is queued again at the next start.
            gr.PushOnenoteSendArr(second.workSheetId, 2)
            mdi.Close()
            bOnenoteLogin = False
            g_OneNoteUsrID = ""
            Dim restarted = Headless.MainWindow().frmGr
            Dim queue = CType(Field(restarted, "OneNoteSendArr"), ArrayList).Cast(Of frmGround.OneNoteSendCls)()
            Assert.Contains(queue, Function(c) c.workSheetId = CStr(second.workSheetId) And c.sendFlag = 2)

            ' With the service gone and a new book open, the failed page is queued again as its own book's (the
            ' push then retries it on its own, so the queue is read from a copy without pumping events).
            Dim sBookId = CStr(gr.BoardSave.bookId)
            server.Kill()
            server.WaitForExit()
            Using SharingTests.Answering(Sub(frm) If TypeOf frm Is dropboxFileName Then frm.DialogResult = DialogResult.OK Else frm.Close())
                DialogTests.Raise(restarted.frmMDI.MainMenuStripControl1, "NewBookMenu_Click", Nothing, Nothing)
            End Using
            Assert.NotEqual(sBookId, CStr(restarted.BoardSave.bookId))
            SyncOneNote(restarted)
            Dim requeued = Function() CType(Field(restarted, "OneNoteSendArr"), ArrayList).ToArray().Cast(Of frmGround.OneNoteSendCls)().Any(Function(c) c IsNot Nothing AndAlso c.bookId = sBookId And c.workSheetId = CStr(second.workSheetId))
            Assert.True(StreamingTests.WaitFor(requeued, 10, False))
        Finally
            If Not server.HasExited Then server.Kill()
        End Try
    End Sub

    Private Shared Function ThisFile(<Runtime.CompilerServices.CallerFilePath> Optional ByVal f As String = "") As String
        Return f
    End Function

End Class
