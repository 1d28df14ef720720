' Opens, copies, converts and re-packs zipped book files for the drawing form, and builds
' worksheet thumbnails. ExtractZip unpacks an archive under a "temp" folder beside it and returns,
' through its ByRef path, the folder the entries landed in; SetInfo and CheckFileNameToBookID call
' it twice, first for the book and then for the inner info.lol, before reading book.lol as JSON.
' CompressionZip runs the other way: "info" and "worksheet" pack loose files into a
' "<bookId>.lol2" staging folder, then "lol2" zips that folder into the book file and deletes the
' working directory. SetFileInfo stores the book path in m_szOPenFileName, which "lol2" writes to
' by default.
Imports System.IO
Imports System.Windows.Media.Imaging
Imports ComponentAce.Compression.Archiver
Imports ComponentAce.Compression.ZipForge
Imports Microsoft.StylusInput
Imports BizCom
Imports TalreLor

Partial Public Class frmGround
    Inherits System.Windows.Forms.Form
    Implements IStylusAsyncPlugin

#Region "MDI Related Member"

#End Region

    ''' <summary>
    ''' Unpacks the book, then its inner info.lol, deletes that inner archive, and reads "BookName"
    ''' from the extracted info file only when bReturn is set. It returns Nothing if either
    ''' extraction fails, and String.Empty when bReturn is False or the key is absent. openFileName
    ''' comes back holding the deleted info.lol path, which SetFileInfo rewrites.
    ''' </summary>
    Public Function SetInfo(ByVal fileName As String, ByRef openFileName As String, ByVal bReturn As Boolean) As String
        Dim _path As String = String.Empty

        If ExtractZip(fileName, _path, True) = False Then
            ' The temp folder is passed so RefreshFileTree can remove it, which only succeeds when
            ' the folder is empty.
            RefreshFileTree(Path.GetDirectoryName(fileName) & "\" & _path)
            MsgBox("wrong file format!!")
            Return Nothing
        End If

        ' For "C:\Notes\a.miralix" holding folder X, this gives "C:\Notes\temp\X\info.lol".
        openFileName = String.Format("{0}\{1}\info.lol", Path.GetDirectoryName(fileName), _path)

        ' With bBook False, BaseDir is info.lol's own folder, so its entries (the info file and
        ' book.lol that CompressionZip's "info" case packs) land beside it. _path is overwritten
        ' here.
        If ExtractZip(openFileName, _path, False) = False Then
            RefreshFileTree(Path.GetDirectoryName(openFileName))
            Return Nothing
        End If

        ' Only the unpacked contents are kept; later steps look for book.lol and info in this
        ' folder.
        System.IO.File.Delete(openFileName)
        ConsoleWriteLine("SetInfo Delete {0}", openFileName)

        If bReturn Then
            Dim info As Dictionary(Of String, Object) = MakeDictionaryFromInfo(String.Format("{0}\info", Path.GetDirectoryName(openFileName)))
            If info.ContainsKey("BookName") Then
                Return info("BookName").ToString()
            End If
            Return String.Empty
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Returns book.lol parsed as JSON, or Nothing if SetInfo failed. openFileName ends at book.lol
    ''' so callers can delete its folder, and m_szOPenFileName is set only on success.
    ''' </summary>
    Private Function SetFileInfo(ByVal fileName As String, ByRef openFileName As String) As IDictionary
        If SetInfo(fileName, openFileName, False) Is Nothing Then
            Return Nothing
        End If

        m_szOPenFileName = fileName
        ' Replace acts on every "info.lol" in the path, not just the file name.
        openFileName = openFileName.Replace("info.lol", "book.lol")
        Dim obj As Object = GetJsonFromFile(openFileName)

        Return obj
    End Function

    ''' <summary>
    ''' Places an incoming book in the store. If its id is already recorded, the incoming file is
    ''' deleted when the stored file exists and moved into its place when it is missing. Otherwise
    ''' the file is moved into DEFAULT_PATH under a name from CheckFileNameToChange and added to the
    ''' MDI file list. The return value is the final path.
    ''' </summary>
    Public Function CheckFileNameInStored(ByVal fileName As String) As String
        Dim fromname As String = fileName
        Dim toName As String = String.Empty
        ' fromname is ByRef and, on a match, becomes DEFAULT_PATH plus the stored FilePath.
        If CheckFileNameToBookID(fromname) Then
            If System.IO.File.Exists(fromname) Then
                System.IO.File.Delete(fileName)
            Else
                File.Move(fileName, fromname)
            End If

            toName = fromname
        Else
            toName = String.Format("{0}\{1}", CBizCom.DEFAULT_PATH, CheckFileNameToChange(fromname, True, String.Empty))
            File.Move(fileName, toName)
            frmMDI.AddFileViewItem(toName, Path.GetFileNameWithoutExtension(toName))
        End If
        ' The temp folder that CheckFileNameToBookID's extraction created beside the incoming file
        ' is removed recursively.
        Dim tempDir As String = String.Format("{0}\temp", Path.GetDirectoryName(fileName))
        If Directory.Exists(tempDir) Then Directory.Delete(tempDir, True)

        Return toName
    End Function

    ''' <summary>
    ''' For ".miralix" the id is read from "bookId" in book.lol after both extractions. For other
    ''' extensions the id is the extracted folder name without extension, e.g. "temp\abc.lol2\"
    ''' becomes "abc". Returns True, with fileName rewritten, only when the database has a row for
    ''' that id.
    ''' </summary>
    Public Function CheckFileNameToBookID(ByRef fileName As String) As Boolean
        Dim fromname As String = fileName
        Dim bookID As String = String.Empty
        If ExtractZip(fromname, bookID, True) = False Then
            Return False
        End If
        ' ExtractZip appends a trailing backslash when the stored path is not empty; trimming it
        ' makes "temp\X\" into "temp\X".
        If bookID.LastIndexOf("\") = bookID.Length - 1 Then
            bookID = bookID.Substring(0, bookID.Length - 1)
        End If
        If Path.GetExtension(fromname).ToLower().Equals(".miralix") Then

            fromname = String.Format("{0}\{1}\info.lol", Path.GetDirectoryName(fromname), bookID)

            If ExtractZip(fromname, bookID, False) = False Then
                Return False
            End If

            Dim obj As Object = GetJsonFromFile(fromname.Replace("info.lol", "book.lol"))
            bookID = obj("bookId")
        Else
            bookID = Path.GetFileNameWithoutExtension(bookID)
        End If

        Dim dt As DataTable = SqliteHelper.SelectFileTableToBookID(bookID)

        If Not dt Is Nothing Then
            If dt.Rows.Count > 0 Then
                ' No separator is inserted, which matches CopyPNF looking paths up with
                ' DEFAULT_PATH removed, so the leading backslash stays in FilePath.
                fileName = String.Format("{0}{1}", CBizCom.DEFAULT_PATH, dt.Rows(0)("FilePath"))
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Each sheet's thumbnail comes from "&lt;dir&gt;\&lt;sheetId&gt;\thumbnail_full.jpg", else
    ''' thumbnail.png, else a screenshot at picMain's size. It is re-encoded as JPEG in memory and
    ''' passed to MakeBitmapImage with the sheet's calibration rectangle. An id already in
    ''' ThumbnailImgList keeps its existing image.
    ''' </summary>
    Private Sub SetPreviewImage(ByVal fileName As String)

        For Each p As CWorkSheet In BoardSave.WorkSheets
            Dim bm As Bitmap = Nothing
            Dim bmGet As BitmapImage = Nothing

            Dim fileFullName As String = String.Format("{0}\{1}\thumbnail_full.jpg", Path.GetDirectoryName(fileName), p.workSheetId)
            Dim filePng As String = String.Format("{0}\{1}\thumbnail.png", Path.GetDirectoryName(fileName), p.workSheetId)

            Dim ms As MemoryStream = New MemoryStream()
            Using (ms)
                If System.IO.File.Exists(fileFullName) Then
                    bm = New Bitmap(fileFullName)
                ElseIf System.IO.File.Exists(filePng) Then
                    bm = New Bitmap(filePng)
                Else
                    Using g As Graphics = picMain.CreateGraphics()
                        bm = BoardSave.MakeScreenShot(BoardSave.WorkSheets.IndexOf(p), picMain.Width, picMain.Height, g)
                    End Using
                End If
                If Not bm Is Nothing Then
                    bm.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
                    bm.Dispose()
                    bm = Nothing
                    ' The stream is rewound so MakeBitmapImage reads the JPEG from the start.
                    ms.Seek(0, SeekOrigin.Begin)
                    bmGet = MakeBitmapImage(ms, p.calibrationRect)

                End If

                ms.Dispose()
                ms.Close()
            End Using
            If Not bmGet Is Nothing Then
                If Not ThumbnailImgList.ContainsKey(p.workSheetId) Then
                    ThumbnailImgList.Add(p.workSheetId, bmGet.Clone)
                End If
                bmGet = Nothing
            End If
        Next
    End Sub

    ''' <summary>
    ''' Duplicates the current worksheet (index BoardSave.OffSet) into the book described by obj,
    ''' then saves that book to m_szOPenFileName, not to fileName.
    ''' </summary>
    Public Sub WorkSheetMovePNF(ByVal fileName As String, ByVal obj As IDictionary)
        Dim board As New CRedo(Me)
        Dim target As New DataModel_MintNote(Me, obj, fileName)
        ' Removes the whole folder that held the extracted book.lol.
        Directory.Delete(Path.GetDirectoryName(fileName), True)
        board = target.GetBoard()

        Dim currentSheet As New CWorkSheet()
        BoardSave.WorkSheets(BoardSave.OffSet).CopyTo(currentSheet)

        ' A fresh id keeps the copy from sharing the source sheet's id and its Sound folder.
        currentSheet.workSheetId = RandomID()

        If currentSheet.sound Then
            ' File.Copy below does not overwrite, so a leftover wav at the new id would make it
            ' throw.
            If System.IO.File.Exists(CBizCom.DEFAULT_PATH & "\Sound\" & currentSheet.workSheetId.ToString & "\sound.wav") Then
                System.IO.File.Delete(CBizCom.DEFAULT_PATH & "\Sound\" & currentSheet.workSheetId.ToString & "\sound.wav")
            End If
            System.IO.Directory.CreateDirectory(CBizCom.DEFAULT_PATH & "\Sound\" & currentSheet.workSheetId.ToString)
            System.IO.File.Copy(CBizCom.DEFAULT_PATH & "\Sound\" & BoardSave.WorkSheets(BoardSave.OffSet).workSheetId.ToString & "\sound.wav", CBizCom.DEFAULT_PATH & "\Sound\" & currentSheet.workSheetId.ToString & "\sound.wav")
        End If

        board.Add(currentSheet)

        SaveFileToPnf(m_szOPenFileName, board, board.bookName, False, True, "")
    End Sub

    ''' <summary>
    ''' Rebuilds a book from its own extracted data and writes it back. Order matters:
    ''' SaveObjectToFile writes the JSON, "info" packs info and book.lol into the staging folder,
    ''' and "lol2" zips that folder and deletes the whole working directory. szZipFileName is empty,
    ''' so "lol2" writes to m_szOPenFileName, which SetFileInfo has just set to fileName.
    ''' </summary>
    Public Sub CopyPNF(ByVal fileName As String, Optional ByVal bNameChange As Boolean = False)
        Dim _path As String = String.Empty

        Dim obj As Object = SetFileInfo(fileName, _path)

        If obj Is Nothing Then Return

        Dim board As New CRedo(Me)
        Dim target As New DataModel_MintNote(Me, obj, _path)
        board = target.GetBoard()

        Directory.Delete(Path.GetDirectoryName(_path), True)

        ' FilePath rows are matched with DEFAULT_PATH stripped, so the key keeps its leading
        ' backslash.
        Dim tb As DataTable = SqliteHelper.SelectFileTableToFilePath(fileName.Replace(CBizCom.DEFAULT_PATH, ""))
        If Not tb Is Nothing AndAlso tb.Rows.Count <> 0 Then
            board.bookName = tb.Rows(0)("BookName").ToString()
        End If

        Dim keywordMap As New Dictionary(Of String, String)

        defaultName = Path.GetFileNameWithoutExtension(fileName)
        Dim target2020 As Object = New DataModel_MintNote(Me, board, Me.picMain.Size, fileName)

        Dim obj2020 As Dictionary(Of String, Object) = target2020.SaveDataBoard(False, True)

        SaveObjectToFile(obj2020, target2020.m_FileName, True)
        CompressionZip(target2020.m_FileName, "info", board)
        CompressionZip(target2020.m_FileName, "lol2", board)
    End Sub

    ''' <summary>
    ''' Removes any folder named after the file, unpacks it, reads book.lol (or the fallback name),
    ''' deletes that file and its info file, and hands the JSON to ConvertToNew.
    ''' </summary>
    Public Sub SetConvertlol(ByVal fileName As String, ByVal maxValue As Integer)
        If frmMDI IsNot Nothing Then frmMDI.LoadingProcessBarStart()

        If System.IO.Directory.Exists(Path.GetDirectoryName(fileName) & "\" & Path.GetFileNameWithoutExtension(fileName)) Then
            System.IO.Directory.Delete(Path.GetDirectoryName(fileName) & "\" & Path.GetFileNameWithoutExtension(fileName), True)
        End If

        defaultName = Path.GetFileNameWithoutExtension(fileName)

        Dim _path As String = String.Empty

        If ExtractZip(fileName, _path, True) = False Then
            RefreshFileTree(Path.GetDirectoryName(fileName) & "\" & _path)
            Return
        End If

        ' ConvertToNew writes nothing (the old drawings' layout is not known), so the old book is
        ' kept and no converted book is queued for upload.
        Dim changeFile As String = Path.GetDirectoryName(fileName) & "\" & _path & "\book.lol"

        If Not System.IO.File.Exists(changeFile) Then
            Dim filehead As String = Path.GetFileNameWithoutExtension(fileName)
            ' Example: "Math_pnf" upper-cases to "MATH_PNF", so cut is 4 and the file becomes
            ' "Math.lol"; "Notes" has no "_PNF", so cut is the full length and gives "Notes.lol".
            Dim cut As Integer = filehead.ToUpper().LastIndexOf("_PNF")
            If cut < 0 Then cut = filehead.Length
            changeFile = Path.GetDirectoryName(fileName) & "\" & _path & "\" & filehead.Substring(0, cut) & ".lol"
        End If

        Dim obj As Object = GetJsonFromFile(changeFile)

        System.IO.File.Delete(changeFile)
        ' With the fallback name, Replace finds no "book.lol", so this names the file just
        ' deleted; File.Delete does not throw for a missing file.
        System.IO.File.Delete(changeFile.Replace("book.lol", "info"))

        ConvertToNew(changeFile, obj)

    End Sub

    Public Sub ConvertToNew(ByVal fileName As String, ByVal obj As IDictionary)
    End Sub

    Public Sub RefreshMoveNote()
        frmMDI.RefreshMoveNote()
    End Sub

    ''' <summary>
    ''' Refreshes the MDI tree, then tries to remove directoryName unless its last folder is
    ''' DEFAULT_PATH's own folder. The delete is not recursive, so a non-empty folder raises an
    ''' exception, which is logged.
    ''' </summary>
    Public Sub RefreshFileTree(ByVal directoryName As String)
        frmMDI.RefreshFileTree()
        ' The last character is dropped because callers pass a trailing backslash: "C:\N\temp\X\"
        ' gives "X". An empty directoryName makes Substring throw.
        If Path.GetFileName(directoryName.Substring(0, directoryName.Length - 1)).Equals(Path.GetFileName(CBizCom.DEFAULT_PATH)) = False _
                AndAlso System.IO.Directory.Exists(directoryName) Then
            Try
                System.IO.Directory.Delete(directoryName)
            Catch ex As Exception
                ConsoleWriteLine("Refresh file tree delete error : {0}", ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' All three modes use "&lt;dir&gt;\&lt;bookId&gt;.lol2" as the staging folder and create it if
    ''' needed. "info" and "worksheet" write archives into it, and "lol2" zips it into the book
    ''' file.
    ''' </summary>
    Public Sub CompressionZip(ByVal fileName As String, ByVal ZipChoice As String, ByVal TargetBoard As CRedo, Optional ByVal TargetSheet As CWorkSheet = Nothing, Optional ByVal szZipFileName As String = "")
        ConsoleWriteLine("Compress Start Time= {0}:{1}:{2}.{3} ", Now.Hour, Now.Minute, Now.Second, Now.Millisecond)

        Dim archive As New ZipForge
        Dim destFile As String = String.Empty
        ConsoleWriteLine("CompressionZip fileName={0} ZipChoice={1}", fileName, ZipChoice)
        Try
            Dim Bookid As String = "\" & TargetBoard.bookId.ToString & ".lol2"
            Dim dirName As String = Path.GetDirectoryName(fileName)
            archive.EncryptionAlgorithm = EncryptionAlgorithm.Rijndael

            If Not Directory.Exists(dirName & Bookid) Then
                Directory.CreateDirectory(dirName & Bookid)
            End If

            Select Case ZipChoice
                Case "info"
                    destFile = dirName & Bookid & "\info.lol"
                    archive.CompressionLevel = CompressionLevel.Fastest
                    archive.BaseDir = dirName
                    archive.FileName = destFile
                    archive.OpenArchive(FileMode.Create)
                    archive.AddFiles(dirName & "\info")
                    archive.AddFiles(dirName & "\book.lol")
                    archive.CloseArchive()
                Case "worksheet"
                    destFile = dirName & Bookid & "\" & TargetSheet.workSheetId.ToString & ".lol"
                    archive.CompressionLevel = CompressionLevel.Fastest
                    archive.BaseDir = dirName
                    archive.FileName = destFile
                    archive.OpenArchive(FileMode.Create)

                    ' Stroke_0.lol to Stroke_5.lol (six files) are added without an existence
                    ' check, unlike the optional files below.
                    For i = 0 To 5
                        archive.AddFiles(dirName & String.Format("\Stroke_{0}.lol", i))
                    Next
                    If File.Exists(dirName & "\thumbnail.png") Then archive.AddFiles(dirName & "\thumbnail.png")
                    If File.Exists(dirName & "\thumbnail_full.jpg") Then archive.AddFiles(dirName & "\thumbnail_full.jpg")
                    If TargetSheet.sound Then archive.AddFiles(dirName & "\sound.wav")
                    If File.Exists(dirName & "\PDFbg.png") Then archive.AddFiles(dirName & "\PDFbg.png")

                    ' Figure images are stored by file name only, taken from each image's Tag
                    ' path.
                    For Each fig As CFigure In TargetSheet.GetCurrentDrawings.FigBuf
                        If fig.imageExist Then
                            archive.AddFiles(dirName & "\" & Path.GetFileName(fig.m_Img.Tag))
                        End If
                    Next
                    archive.CloseArchive()
                Case "lol2"
                    If String.IsNullOrEmpty(szZipFileName) Then
                        archive.FileName = m_szOPenFileName
                    Else
                        archive.FileName = szZipFileName
                    End If

                    archive.CompressionLevel = CompressionLevel.Fastest
                    archive.OpenArchive(FileMode.Create)
                    archive.BaseDir = dirName
                    archive.AddFiles(dirName & Bookid)
                    archive.CloseArchive()

                    ' Everything in dirName goes, including the staging folder, so "lol2" must be
                    ' the last step for a book.
                    Directory.Delete(dirName, True)

            End Select

        Catch pe As ArchiverException
            frmMDI.LoadingProcessBarEnd(False)
            Try
                archive.CloseArchive()
            Catch ex As Exception

            End Try

            ' destFile is set only by "info" and "worksheet"; for "lol2" it stays empty, so this
            ' test fails and message 1047 is shown.
            If Not System.IO.File.Exists(destFile) Then
                CBizCom.PNFMsgBox(CBizCom.PSMGetString(1047))
            Else
                CBizCom.PNFMsgBox(pe.ToString())
            End If

        Catch ex As Exception
            ' Other errors, such as an IO error while adding files or deleting the folder, close
            ' the archive and are shown as the archiver's are.
            ConsoleWriteLine(ZipChoice)
            frmMDI.LoadingProcessBarEnd(False)
            Try
                archive.CloseArchive()
            Catch ex2 As Exception

            End Try
            CBizCom.PNFMsgBox(CBizCom.PSMGetString(1047))

        End Try

        ConsoleWriteLine("Compress End Time= {0}:{1}:{2}.{3} ", Now.Hour, Now.Minute, Now.Second, Now.Millisecond)
    End Sub

    ''' <summary>
    ''' Unpacks every entry after checking that each stays inside BaseDir, and returns True on
    ''' success. Only ArchiverException is caught: it closes the archive, ends the progress bar, and
    ''' deletes the source file if it exists. Any other exception propagates. _Path must not be
    ''' Nothing, since Equals is called on it.
    ''' </summary>
    Public Function ExtractZip(ByVal fileName As String, ByRef _Path As String, ByVal bBook As Boolean) As Boolean
        SyncLock extractSync
            Dim unzip As New ZipForge
            Dim targetPath As String = String.Empty

            Try
                If bBook Then
                    ' Example: "C:\B\a.miralix" gives targetPath "C:\B\temp\a.miralix", so BaseDir
                    ' becomes "C:\B\temp".
                    targetPath = String.Format("{0}\temp\{1}", Path.GetDirectoryName(fileName), Path.GetFileName(fileName))
                Else
                    targetPath = fileName
                End If
                ConsoleWriteLine("ExtractZip file = {0}", fileName)

                unzip.FileName = fileName
                unzip.UnicodeFilenames = True
                unzip.Zip64Mode = Zip64Mode.Disabled
                unzip.OpenArchive(IO.FileMode.Open)
                ' Passing "worksheet" unpacks into a folder named after the file: "C:\B\123.lol"
                ' extracts to "C:\B\123".
                unzip.BaseDir = If(_Path.Equals("worksheet"), Path.GetDirectoryName(targetPath) & "\" & Path.GetFileNameWithoutExtension(targetPath), Path.GetDirectoryName(targetPath))

                Dim entry As New ArchiveItem()
                ' Every entry is checked before ExtractFiles runs, so one escaping entry rejects
                ' the archive with nothing written.
                If unzip.FindFirst("*.*", entry) Then
                    Do
                        If Not IsEntryInsideFolder(unzip.BaseDir, entry.StoredPath, entry.FileName) Then
                            ConsoleWriteLine("Extract Error : entry outside target folder {0}", fileName)
                            unzip.CloseArchive()
                            frmMDI.LoadingProcessBarEnd(False)
                            Return False
                        End If
                    Loop While unzip.FindNext(entry)
                End If

                unzip.ExtractFiles("*.*")
                ' The "temp\" prefix is added even when bBook is False, e.g. "temp\X\" or just
                ' "temp\" for an empty stored path.
                If String.IsNullOrEmpty(unzip.Current.StoredPath) Then
                    _Path = String.Format("temp\{0}", unzip.Current.StoredPath)
                Else
                    _Path = String.Format("temp\{0}\", unzip.Current.StoredPath)
                End If
                unzip.CloseArchive()

            Catch ex As ArchiverException
                unzip.CloseArchive()
                frmMDI.LoadingProcessBarEnd(False)
                If Not System.IO.File.Exists(fileName) Then
                    CBizCom.PNFMsgBox(CBizCom.PSMGetString(1047))
                Else
                    ConsoleWriteLine("Extract Error : {0}", ex.ToString())
                    Try
                        System.IO.File.Delete(fileName)

                    Catch e As Exception

                    End Try

                End If
                Return False
            End Try
            Return True
        End SyncLock
    End Function

    ''' <summary>
    ''' The root gets exactly one trailing separator, so "C:\temp" cannot match "C:\temp2\...".
    ''' GetFullPath resolves "..", so "..\x.txt" under "C:\B\temp\" becomes "C:\B\x.txt" and fails
    ''' the prefix test. A rooted entry name replaces the root in Path.Combine and is judged by
    ''' where it points. Invalid path characters throw and count as outside.
    ''' </summary>
    Private Function IsEntryInsideFolder(ByVal baseDir As String, ByVal storedPath As String, ByVal entryName As String) As Boolean
        Try
            Dim root As String = Path.GetFullPath(baseDir).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim full As String = Path.GetFullPath(Path.Combine(root, If(storedPath, String.Empty), If(entryName, String.Empty)))
            Return full.StartsWith(root, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Stretches to a fixed 140x140 regardless of aspect ratio and appends a JPEG to ms. The
    ''' caller's bitmap is disposed here and cannot be used afterwards.
    ''' </summary>
    Public Sub ResizeImage(ByVal bm As Bitmap, ByRef ms As IO.MemoryStream)
        Dim width As Integer = 140
        Dim height As Integer = 140
        Dim newBitmap As Bitmap = New Bitmap(width, height)
        Dim g As Graphics = Graphics.FromImage(newBitmap)
        g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.Low
        g.DrawImage(bm, New Rectangle(0, 0, width, height), New Rectangle(0, 0, bm.Width, bm.Height), GraphicsUnit.Pixel)
        g.Dispose()
        bm.Dispose()
        newBitmap.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
        newBitmap.Dispose()
    End Sub

    ''' <summary>
    ''' Same 140x140 JPEG output as the Bitmap overload, but it loads from a file and uses bicubic
    ''' interpolation.
    ''' </summary>
    Protected Sub ResizeImage(ByVal fileName As String, ByRef ms As MemoryStream)
        Dim bm As New Bitmap(fileName)
        Dim width As Integer = 140
        Dim height As Integer = 140
        Dim newBitmap As Bitmap = New Bitmap(width, height)
        Dim g As Graphics = Graphics.FromImage(newBitmap)
        g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        g.DrawImage(bm, New Rectangle(0, 0, width, height), New Rectangle(0, 0, bm.Width, bm.Height), GraphicsUnit.Pixel)
        g.Dispose()
        bm.Dispose()
        newBitmap.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
        newBitmap.Dispose()
    End Sub

    Public Sub SetOffice(ByVal fileName As String)
        ' CInt rounds halves to even, so a width of 301 gives x = 150.
        SetOffice(fileName, New System.Drawing.Point(CInt(picMain.Width / 2), CInt(picMain.Height / 2)))
    End Sub
End Class
