Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Reads and writes a book. The book's values and one dictionary per page go to book.lol (JSON,
''' written by the caller with SaveObjectToFile); each page is a zip &lt;workSheetId&gt;.lol that
''' frmGround.CompressionZip "worksheet" builds from the files this class writes:
''' Stroke_0.lol the page's own figures (CFigure list, BinaryFormatter), Stroke_1.lol the page's
''' ink (Microsoft.Ink Base64 data), Stroke_2.lol the figures received from other participants
''' (dictionary of user id to CFigure list), Stroke_3.lol to Stroke_5.lol reserved (empty),
''' PDFbg.png the background image and sound.wav the page's recording.
''' </summary>
Public Class DataModel_MintNote
    Private Const STROKE_FILE_COUNT As Integer = 6

    Private m_frmGr As frmGround
    Private m_Board As CRedo
    Private m_Size As Size
    Private m_Dic As IDictionary
    Private m_UsrId As String
    ''' <summary>
    ''' Loading: the book.lol beside the extracted page zips. Saving: the file name passed in; after
    ''' SaveDataBoard, book.lol in the throw-away work folder that CompressionZip packs and deletes.
    ''' </summary>
    Public m_FileName As String
    ''' <summary>
    ''' The .lol2 the book was read from, when it is not the book open on the board.
    ''' </summary>
    Public m_FileOrgPath As String

    ''' <summary>
    ''' For reading: obj is book.lol's dictionary and infoPath its path. With usrId, the pages'
    ''' own figures are loaded as figures received from that user.
    ''' </summary>
    Public Sub New(ByVal frmGr As frmGround, ByVal obj As IDictionary, ByVal infoPath As String, Optional ByVal usrId As String = "")
        m_frmGr = frmGr
        m_Dic = obj
        m_FileName = infoPath
        m_UsrId = usrId
    End Sub

    Public Sub New(ByVal frmGr As frmGround, ByVal board As CRedo, ByVal size As Size, ByVal fileName As String)
        m_frmGr = frmGr
        m_Board = board
        m_Size = size
        m_FileName = fileName
    End Sub

#Region "Read"
    Public Function GetBoard() As CRedo
        Dim board As New CRedo(m_frmGr)
        board.bookId = CLng(m_Dic("bookId"))
        board.bookName = GetValue("bookName", String.Empty)
        board.bookCoverIdx = CInt(GetValue("bookCoverIdx", 0))
        board.coverVersion = CInt(GetValue("coverVersion", 2))
        board.revision = CStr(GetValue("revision", "0"))
        board.sJoinCode = GetValue("joinCode", Nothing)
        board.sStreamIP = GetValue("StreamIP", Nothing)
        board.sStreamName = GetValue("sStreamName", Nothing)
        board.bIsPaper = CBool(GetValue("bIsPaper", False))
        board.m_nPageOrient = CSng(GetValue("m_nPageOrient", 0))
        Dim sDir As String = Path.GetDirectoryName(m_FileName)
        If m_Dic.Contains("workSheets") Then
            For Each wsDic As Dictionary(Of String, Object) In m_Dic("workSheets")
                board.Add(ReadWorkSheet(sDir, wsDic))
            Next
        End If
        board.SetOffSet(CInt(GetValue("OffSet", 0)))
        Return board
    End Function

    Private Function GetValue(ByVal key As String, ByVal defaultValue As Object) As Object
        Return GetValue(m_Dic, key, defaultValue)
    End Function

    Private Shared Function GetValue(ByVal dic As IDictionary, ByVal key As String, ByVal defaultValue As Object) As Object
        If dic.Contains(key) AndAlso dic(key) IsNot Nothing Then Return dic(key)
        Return defaultValue
    End Function

    Private Function ReadWorkSheet(ByVal sDir As String, ByVal wsDic As Dictionary(Of String, Object)) As CWorkSheet
        Dim sheet As New CWorkSheet
        sheet.workSheetId = CLng(wsDic("workSheetId"))
        sheet.title = GetValue(wsDic, "title", String.Empty)
        sheet.Modified = CBool(GetValue(wsDic, "modified", False))
        sheet.revision = CStr(GetValue(wsDic, "revision", "0"))
        sheet.szLastUpdateDate = GetValue(wsDic, "szLastUpdateDate", sheet.szLastUpdateDate)
        sheet.calibrationRect = New Rectangle(CInt(GetValue(wsDic, "caliX", 0)), CInt(GetValue(wsDic, "caliY", 0)), CInt(GetValue(wsDic, "caliWidth", 0)), CInt(GetValue(wsDic, "caliHeight", 0)))
        sheet.calibrationSize = CInt(GetValue(wsDic, "calibrationSize", 0))
        sheet.smartMakerPosition = CInt(GetValue(wsDic, "smartMakerPosition", 0))
        sheet.modelCode = CInt(GetValue(wsDic, "modelCode", 0))

        Dim drawing As New CDrawings
        drawing.m_Layout = CSng(GetValue(wsDic, "layout", 3.0F))
        drawing.m_ImgFail = CBool(GetValue(wsDic, "imgFail", False))
        Dim sZip As String = String.Format("{0}\{1}.lol", sDir, sheet.workSheetId)
        Dim sSheetDir As String = String.Format("{0}\{1}", sDir, sheet.workSheetId)
        Dim sMode As String = "worksheet"
        If File.Exists(sZip) AndAlso m_frmGr.ExtractZip(sZip, sMode, False) Then
            ReadDrawings(sSheetDir, drawing)
            Dim sBg As String = sSheetDir & "\PDFbg.png"
            If File.Exists(sBg) Then
                Using bg As New Bitmap(Path.GetFullPath(sBg))
                    drawing.SetBKImg(bg)
                End Using
                drawing.m_ImgTag = GetValue(wsDic, "imgTag", String.Empty)
            End If
            Dim sSound As String = sSheetDir & "\sound.wav"
            If File.Exists(sSound) Then
                Dim sTarget As String = String.Format("{0}\Sound\{1}\sound.wav", CBizCom.DEFAULT_PATH, sheet.workSheetId)
                Directory.CreateDirectory(Path.GetDirectoryName(sTarget))
                File.Copy(sSound, sTarget, True)
                sheet.sound = True
            End If
        End If
        sheet.Add(drawing)
        Return sheet
    End Function

    Private Sub ReadDrawings(ByVal sSheetDir As String, ByVal drawing As CDrawings)
        Dim figList As ArrayList = ReadObject(sSheetDir & "\Stroke_0.lol")
        If figList IsNot Nothing Then
            For Each fig As CFigure In figList
                drawing.Add(fig, m_UsrId, String.IsNullOrEmpty(m_UsrId))
            Next
        End If
        Dim sInk As String = sSheetDir & "\Stroke_1.lol"
        If File.Exists(sInk) AndAlso New FileInfo(sInk).Length > 0 Then drawing.InkBuf = File.ReadAllBytes(sInk)
        Dim recv As Dictionary(Of String, ArrayList) = ReadObject(sSheetDir & "\Stroke_2.lol")
        If recv IsNot Nothing Then
            For Each sUsrId As String In recv.Keys
                For Each fig As CFigure In recv(sUsrId)
                    drawing.Add(fig, sUsrId, False)
                Next
            Next
        End If
    End Sub

    Friend Shared Function ReadObject(ByVal fileName As String) As Object
        If Not File.Exists(fileName) OrElse New FileInfo(fileName).Length = 0 Then Return Nothing
        Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read)
            Return New BinaryFormatter().Deserialize(fs)
        End Using
    End Function
#End Region

#Region "Write"
    ''' <summary>
    ''' Writes every page zip into a throw-away work folder and returns the book's dictionary;
    ''' m_FileName is then book.lol in that folder. bWithRecv also keeps the figures received
    ''' from other participants; bDBSave records every page of a book under DEFAULT_PATH in the
    ''' File table.
    ''' </summary>
    Public Function SaveDataBoard(ByVal bWithRecv As Boolean, ByVal bDBSave As Boolean) As Dictionary(Of String, Object)
        Dim sTarget As String = m_FileName
        Dim sWorkDir As String = String.Format("{0}\Miralix_{1}", Path.GetTempPath().TrimEnd("\"c, "/"c), Guid.NewGuid().ToString("N"))
        Dim dic As Dictionary(Of String, Object) = WriteBook(sWorkDir, bWithRecv)
        If bDBSave AndAlso Not String.IsNullOrEmpty(sTarget) AndAlso sTarget.StartsWith(CBizCom.DEFAULT_PATH) Then
            m_Board.SaveAllDB(sTarget)
        End If
        Return dic
    End Function

    ''' <summary>
    ''' The auto-save: the same work folder as SaveDataBoard, kept as &lt;auto-save dir&gt;\&lt;bookId&gt;,
    ''' with the book's file in "filePath". CompressionZip "info" and "lol2" on its book.lol
    ''' turn it into the book file again.
    ''' </summary>
    Public Function SaveDataBoardTemp(ByVal bWithRecv As Boolean, ByVal bDBSave As Boolean) As Dictionary(Of String, Object)
        Dim sWorkDir As String = String.Format("{0}\{1}", m_FileName, m_Board.bookId)
        If Directory.Exists(sWorkDir) Then Directory.Delete(sWorkDir, True)
        Dim dic As Dictionary(Of String, Object) = WriteBook(sWorkDir, bWithRecv)
        dic("filePath") = If(m_frmGr Is Nothing, String.Empty, m_frmGr.m_szOPenFileName)
        Return dic
    End Function

    Private Function WriteBook(ByVal sWorkDir As String, ByVal bWithRecv As Boolean) As Dictionary(Of String, Object)
        Directory.CreateDirectory(sWorkDir)
        m_FileName = sWorkDir & "\book.lol"
        File.WriteAllText(sWorkDir & "\info", "BookName=" & m_Board.bookName)

        Dim sheets As New ArrayList
        For Each sheet As CWorkSheet In m_Board.WorkSheets
            sheets.Add(WriteWorkSheet(sWorkDir, sheet, bWithRecv))
        Next

        Dim dic As New Dictionary(Of String, Object)
        dic("bookId") = m_Board.bookId
        dic("bookName") = m_Board.bookName
        dic("bookCoverIdx") = m_Board.bookCoverIdx
        dic("coverVersion") = m_Board.coverVersion
        dic("revision") = m_Board.revision
        dic("OffSet") = m_Board.OffSet
        dic("joinCode") = m_Board.sJoinCode
        dic("StreamIP") = m_Board.sStreamIP
        dic("sStreamName") = m_Board.sStreamName
        dic("bIsPaper") = m_Board.bIsPaper
        dic("m_nPageOrient") = m_Board.m_nPageOrient
        dic("workSheets") = sheets
        Return dic
    End Function

    Private Function WriteWorkSheet(ByVal sWorkDir As String, ByVal sheet As CWorkSheet, ByVal bWithRecv As Boolean) As Dictionary(Of String, Object)
        Dim drawing As CDrawings = sheet.GetCurrentDrawings()
        If drawing Is Nothing Then drawing = New CDrawings
        Dim pageFiles As New List(Of String)
        For i As Integer = 0 To STROKE_FILE_COUNT - 1
            pageFiles.Add(String.Format("{0}\Stroke_{1}.lol", sWorkDir, i))
            File.WriteAllBytes(pageFiles(i), New Byte() {})
        Next
        WriteObject(pageFiles(0), drawing.FigBuf)
        If drawing.InkBuf IsNot Nothing Then File.WriteAllBytes(pageFiles(1), drawing.InkBuf)
        If bWithRecv Then WriteObject(pageFiles(2), drawing.FigRecv)

        If Not String.IsNullOrEmpty(drawing.m_ImgPath) AndAlso File.Exists(drawing.m_ImgPath) Then
            pageFiles.Add(sWorkDir & "\PDFbg.png")
            File.Copy(drawing.m_ImgPath, pageFiles(pageFiles.Count - 1), True)
        End If
        Dim sSound As String = String.Format("{0}\Sound\{1}\sound.wav", CBizCom.DEFAULT_PATH, sheet.workSheetId)
        sheet.sound = File.Exists(sSound)
        If sheet.sound Then
            pageFiles.Add(sWorkDir & "\sound.wav")
            File.Copy(sSound, pageFiles(pageFiles.Count - 1), True)
        End If

        m_frmGr.CompressionZip(m_FileName, "worksheet", m_Board, sheet)
        For Each sFile As String In pageFiles
            File.Delete(sFile)
        Next

        Dim dic As New Dictionary(Of String, Object)
        dic("workSheetId") = sheet.workSheetId
        dic("bookId") = m_Board.bookId
        dic("title") = sheet.title
        dic("modified") = sheet.Modified
        dic("revision") = sheet.revision
        dic("szLastUpdateDate") = sheet.szLastUpdateDate
        dic("caliX") = sheet.calibrationRect.X
        dic("caliY") = sheet.calibrationRect.Y
        dic("caliWidth") = sheet.calibrationRect.Width
        dic("caliHeight") = sheet.calibrationRect.Height
        dic("calibrationSize") = sheet.calibrationSize
        dic("smartMakerPosition") = sheet.smartMakerPosition
        dic("modelCode") = sheet.modelCode
        dic("layout") = drawing.m_Layout
        dic("imgFail") = drawing.m_ImgFail
        dic("imgTag") = drawing.m_ImgTag
        Return dic
    End Function

    Friend Shared Sub WriteObject(ByVal fileName As String, ByVal obj As Object)
        Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
            Call New BinaryFormatter().Serialize(fs, obj)
        End Using
    End Sub
#End Region
End Class
