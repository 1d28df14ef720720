Imports System.IO
Imports EvernoteSDK

' Sharing jobs run from the canvas (frmGround) that the main window owns, against the stand-ins of the
' outside services, each pointed at a folder of its own.
<Collection("UI")>
Public Class SharingTests
    Private Shared Function Folder(ByVal variable As String) As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "miralix-share-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Environment.SetEnvironmentVariable(variable, dir)
        Return dir
    End Function

    ' Answers each modal dialog that the share call shows, as its user would.
    Private Shared Function Answering(ByVal answer As Action(Of Form)) As Timer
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
    Private Shared Function SavedBook(ByVal name As String) As frmGround
        If String.IsNullOrEmpty(CBizCom.DEFAULT_PATH) Then CBizCom.DEFAULT_PATH = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\PNF\Miralix\SaveFile"
        Directory.CreateDirectory(CBizCom.DEFAULT_PATH)
        SqliteHelper.CreateDB()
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

End Class
