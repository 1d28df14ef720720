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

    ' A book of two pages (the canvas's new book and one page pushed) saved in the library, as
    ' SaveNewFile does once it has the name.
    Private Shared Function SavedBook(ByVal name As String) As frmGround
        If String.IsNullOrEmpty(CBizCom.DEFAULT_PATH) Then CBizCom.DEFAULT_PATH = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\PNF\Miralix\SaveFile"
        Directory.CreateDirectory(CBizCom.DEFAULT_PATH)
        SqliteHelper.CreateDB()
        Dim gr = CanvasTests.NewPage()
        gr.PushBoardSave()
        ' Pages as the pen's calibration leaves them (the work-area rectangles are not set up here yet).
        For Each ws As CWorkSheet In gr.BoardSave.WorkSheets
            ws.calibrationRect = New Rectangle(0, 0, 600, 800)
        Next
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
End Class
