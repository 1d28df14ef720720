Imports System.IO
Imports ComponentAce.Compression.Archiver
Imports ComponentAce.Compression.ZipForge
Imports Xunit

' The ZipForge replacement driven with the calls that 004's frmGround.9.vb CompressionZip / ExtractZip make.
Public Class ZipForgeTests
    Private Shared Function NewFolder() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), "zf" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    <Fact>
    Public Sub Lol2NotebookIsWrittenAndReadBack()
        Dim work As String = NewFolder()
        File.WriteAllText(Path.Combine(work, "info"), "BookName=한글 Book")
        File.WriteAllText(Path.Combine(work, "book.lol"), "{""bookId"":123,""workSheets"":[{""workSheetId"":456}]}")
        For i = 0 To 5
            File.WriteAllText(Path.Combine(work, String.Format("Stroke_{0}.lol", i)), "stroke" & i)
        Next
        Directory.CreateDirectory(Path.Combine(work, "123.lol2"))

        ' worksheet, then info, then the notebook itself
        Dim archive As New ZipForge
        archive.EncryptionAlgorithm = EncryptionAlgorithm.Rijndael
        archive.CompressionLevel = CompressionLevel.Fastest
        archive.BaseDir = work
        archive.FileName = work & "\123.lol2\456.lol"
        archive.OpenArchive(FileMode.Create)
        For i = 0 To 5
            archive.AddFiles(work & String.Format("\Stroke_{0}.lol", i))
        Next
        archive.AddFiles(work & "\sound.wav")
        archive.CloseArchive()
        archive.FileName = work & "\123.lol2\info.lol"
        archive.OpenArchive(FileMode.Create)
        archive.AddFiles(work & "\info")
        archive.AddFiles(work & "\book.lol")
        archive.CloseArchive()
        Dim notebook As String = Path.Combine(NewFolder(), "Book 1.lol2")
        archive.FileName = notebook
        archive.OpenArchive(FileMode.Create)
        archive.BaseDir = work
        archive.AddFiles(work & "\123.lol2")
        archive.CloseArchive()

        Dim unzip As New ZipForge
        unzip.FileName = notebook
        unzip.OpenArchive(FileMode.Open)
        unzip.BaseDir = Path.GetDirectoryName(notebook) & "\temp"
        Dim entry As New ArchiveItem()
        Dim names As New List(Of String)
        If unzip.FindFirst("*.*", entry) Then
            Do
                names.Add(entry.StoredPath & "|" & entry.FileName)
            Loop While unzip.FindNext(entry)
        End If
        unzip.ExtractFiles("*.*")
        Assert.Equal("123.lol2", unzip.Current.StoredPath)
        unzip.CloseArchive()
        names.Sort()
        Assert.Equal({"123.lol2|456.lol", "123.lol2|info.lol"}, names)

        Dim book As String = Path.Combine(Path.GetDirectoryName(notebook), "temp", "123.lol2")
        unzip.FileName = book & "\info.lol"
        unzip.OpenArchive(FileMode.Open)
        unzip.BaseDir = book & "\info"
        unzip.ExtractFiles("*.*")
        unzip.CloseArchive()
        Assert.Equal("BookName=한글 Book", File.ReadAllText(Path.Combine(book, "info", "info")))
        unzip.FileName = book & "\456.lol"
        unzip.OpenArchive(FileMode.Open)
        unzip.BaseDir = book & "\456"
        unzip.ExtractFiles("*.*")
        unzip.CloseArchive()
        Assert.Equal(6, Directory.GetFiles(Path.Combine(book, "456")).Length)
        Assert.Equal("stroke5", File.ReadAllText(Path.Combine(book, "456", "Stroke_5.lol")))
    End Sub

    Private Shared Function ZipWith(ByVal dir As String, ByVal ParamArray names() As String) As String
        Dim file As String = Path.Combine(dir, "in.zip")
        Using zip As New Compression.ZipArchive(New FileStream(file, FileMode.Create), Compression.ZipArchiveMode.Create)
            For Each name In names
                Using w As New StreamWriter(zip.CreateEntry(name).Open())
                    w.Write(name)
                End Using
            Next
        End Using
        Return file
    End Function

    <Fact>
    Public Sub BackslashNamesLandInFoldersAndNoEntryLeavesBaseDir()
        Dim dir As String = NewFolder()
        Dim unzip As New ZipForge
        unzip.FileName = ZipWith(dir, "a\b.txt", "c/d.txt")
        unzip.OpenArchive(FileMode.Open)
        unzip.BaseDir = Path.Combine(dir, "out")
        Dim entry As New ArchiveItem()
        Assert.True(unzip.FindFirst("*.*", entry))
        Assert.Equal("a|b.txt", entry.StoredPath & "|" & entry.FileName)
        unzip.ExtractFiles("*.*")
        unzip.CloseArchive()
        Assert.Equal("a\b.txt", File.ReadAllText(Path.Combine(dir, "out", "a", "b.txt")))
        Assert.True(File.Exists(Path.Combine(dir, "out", "c", "d.txt")))

        unzip.FileName = ZipWith(dir, "ok.txt", "..\evil.txt")
        unzip.OpenArchive(FileMode.Open)
        unzip.BaseDir = Path.Combine(dir, "out2")
        Assert.Throws(Of ArchiverException)(Sub() unzip.ExtractFiles("*.*"))
        unzip.CloseArchive()
        Assert.False(File.Exists(Path.Combine(dir, "evil.txt")))
        Assert.False(Directory.Exists(Path.Combine(dir, "out2")))
    End Sub

    <Fact>
    Public Sub OpeningAMissingOrBrokenArchiveRaisesArchiverException()
        Dim dir As String = NewFolder()
        Dim unzip As New ZipForge
        unzip.FileName = Path.Combine(dir, "none.lol2")
        Assert.Throws(Of ArchiverException)(Sub() unzip.OpenArchive(FileMode.Open))
        File.WriteAllText(Path.Combine(dir, "bad.lol2"), "not a zip")
        unzip.FileName = Path.Combine(dir, "bad.lol2")
        Assert.Throws(Of ArchiverException)(Sub() unzip.OpenArchive(FileMode.Open))
        unzip.CloseArchive()
    End Sub
End Class
