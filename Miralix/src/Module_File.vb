' Extracts and creates zip archives with ZipForge, saves objects as JSON and reads a JSON file
' back as a dictionary, and defines comparers for sorting. Each archive routine opens one ZipForge
' instance and closes it on every path it catches. ArchiverException is logged and not passed on.
' The JSON reader changes escaped newlines into real line breaks before deserializing. The
' comparers sort CFigure items by m_orderKey and then m_idx, ascending or descending, and strings
' with the language's own string comparison.
Imports System.IO
Imports System.Web.Script.Serialization
Imports ComponentAce.Compression.Archiver
Imports ComponentAce.Compression.ZipForge

Module Module_File

#Region "File Compression"

    ''' <summary>
    ''' With no decompressPath, files are extracted next to the archive. All entries matching "*.*"
    ''' are written under BaseDir.
    ''' </summary>
    Public Sub ExtractCompressFile(compressPath As String, Optional decompressPath As String = Nothing)
        Dim archiver As New ZipForge()
        Dim decompressDir As String
        If decompressPath IsNot Nothing Then
            decompressDir = decompressPath
        Else
            decompressDir = Path.GetDirectoryName(compressPath)
        End If
        Try
            archiver.FileName = compressPath
            archiver.UnicodeFilenames = True
            ' Zip64 is turned off, so the archive is read in the plain zip format only.
            archiver.Zip64Mode = ComponentAce.Compression.Archiver.Zip64Mode.Never
            archiver.OpenArchive(FileMode.Open)
            archiver.BaseDir = decompressDir
            archiver.ExtractFiles("*.*")
            archiver.CloseArchive()
        Catch ex As ArchiverException
            ' An ArchiverException is only logged, so the caller cannot tell a failed extraction
            ' from a successful one.
            archiver.CloseArchive()
            ConsoleWriteLineErr("ExtractConflictBook File={0} Error={1}", {compressPath, ex.Message})
        Catch ex As Exception
            ' Any other exception is passed back to the caller after the archive is closed.
            archiver.CloseArchive()
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' srcDirName itself is the base, so entries are stored relative to it, without the folder
    ''' name. On success the source folder and everything under it is deleted unless bDeleteSrcDir
    ''' is False.
    ''' </summary>
    Public Sub CompressFileAll(compressFileName As String, srcDirName As String, Optional bDeleteSrcDir As Boolean = True)
        Console.WriteLine("CompressionBook fileName=" + compressFileName + " _Path=" + srcDirName)
        Dim archiver As New ZipForge()
        Try
            archiver.CompressionLevel = ComponentAce.Compression.Archiver.CompressionLevel.Normal
            archiver.FileName = compressFileName
            archiver.OpenArchive(FileMode.Create)
            archiver.BaseDir = srcDirName
            archiver.AddFiles()
            archiver.CloseArchive()
            ' Deletion happens only after CloseArchive succeeds. Any exception before this leaves
            ' the source folder in place.
            If bDeleteSrcDir Then
                Directory.Delete(srcDirName, True)
            End If
        Catch ex As ArchiverException
            archiver.CloseArchive()
            ConsoleWriteLineErr("CompressionDirFile File={0}  srcDir={2} Error={1}", {compressFileName, ex.Message, srcDirName})
        Catch ex As Exception
            ' Other exceptions are shown in a message box and not rethrown.
            archiver.CloseArchive()
            MsgBoxx(ex.Message.ToString, MsgBoxStyle.OkOnly, "")
        End Try

    End Sub

    ''' <summary>
    ''' Unlike CompressFileAll, the base is the parent folder and srcDirName is added by name, so
    ''' the folder's own name starts each stored path.
    ''' </summary>
    Public Sub CompressDirAll(compressFileName As String, srcDirName As String, Optional bDeleteSrcDir As Boolean = True)
        Console.WriteLine("CompressionBook fileName=" + compressFileName + " _Path=" + srcDirName)
        Dim archiver As New ZipForge()
        Try
            archiver.CompressionLevel = ComponentAce.Compression.Archiver.CompressionLevel.Normal
            archiver.FileName = compressFileName
            archiver.OpenArchive(FileMode.Create)
            archiver.BaseDir = Path.GetDirectoryName(srcDirName)
            archiver.AddFiles(srcDirName)
            archiver.CloseArchive()
            If bDeleteSrcDir Then
                Directory.Delete(srcDirName, True)
            End If
        Catch ex As ArchiverException
            archiver.CloseArchive()
            ConsoleWriteLineErr("CompressionDirFile File={0}  srcDir={2} Error={1}", {compressFileName, ex.Message, srcDirName})
        Catch ex As Exception
            archiver.CloseArchive()
            MsgBoxx(ex.Message.ToString, MsgBoxStyle.OkOnly, "")
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Serializes sender with JavaScriptSerializer and writes it as UTF-8. Errors are shown in a
    ''' message box and not rethrown, and the stream is closed in every case.
    ''' </summary>
    Public Sub SaveObjectToJsonFile(sender As Object, fileName As String)
        Dim serializer As New JavaScriptSerializer()
        Dim writeStream As FileStream = Nothing
        ' The file is created or truncated before serializing, so a serialization failure leaves
        ' it empty.
        Try
            ' file open
            writeStream = New FileStream(fileName, FileMode.Create, FileAccess.Write)

            ' serialized to json
            Dim data As String = serializer.Serialize(sender)

            ' write file 
            Dim dataByte() As Byte = System.Text.Encoding.UTF8.GetBytes(data)
            writeStream.Write(dataByte, 0, dataByte.Length)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        Finally
            If writeStream IsNot Nothing Then
                writeStream.Close()
                writeStream.Dispose()
            End If
        End Try
    End Sub

    Public Function GetJsonFromFile(fileName As String) As Object
        Dim jsonStr As New System.Text.StringBuilder
        ' There is no Try around opening and reading, so a missing or locked file throws to the
        ' caller. Only deserialization errors are caught below.
        Dim readStream As New FileStream(fileName, FileMode.Open, FileAccess.Read)
        ' The buffer is sized to the whole file. An empty file gives a zero-length array and an
        ' empty string.
        Dim readByte(CInt(readStream.Length - 1)) As Byte
        Dim readBytelen As Integer = readStream.Read(readByte, 0, CInt(readStream.Length))
        Dim readJson As String = System.Text.Encoding.UTF8.GetString(readByte, 0, readBytelen)
        ' This applies only when the text lacks the four literal characters \r\n. Each escaped \n
        ' then becomes a real CR LF, unless its backslash is itself escaped. For example, a\nb
        ' becomes a, line break, b. In a\\nb the n stays, because the pattern needs an even run of
        ' backslashes before the escaping one.
        If (Not readJson.Contains("\r\n")) Then readJson = System.Text.RegularExpressions.Regex.Replace(readJson, "(?<!\\)((?:\\\\)*)\\n", "$1" & vbCrLf)
        jsonStr.Append(readJson)
        readStream.Dispose()
        readStream.Close()

        Dim Serializer As New JavaScriptSerializer()
        Dim retValue As Dictionary(Of String, Object) = Nothing
        Try
            ' The top level must be a JSON object. An array or bad text is logged, and the
            ' function returns Nothing.
            retValue = Serializer.Deserialize(Of Dictionary(Of String, Object))(jsonStr.ToString())
        Catch ex As Exception
            ConsoleWriteLineErr("GetJsonFromFile fileName={0} Error={1}", {fileName, ex.Message})
        End Try

        Return retValue

    End Function

End Module

#Region "Temp"


    ''' <summary>
    ''' Sorts ascending by m_orderKey, then by m_idx. It returns 0 only when both are equal.
    ''' </summary>
    Public Class PairComparer
        Inherits Comparer(Of CFigure)
        Public Overrides Function Compare(ByVal x As CFigure, ByVal y As CFigure) As Integer
            If (x.m_orderKey > y.m_orderKey) Then
                Return 1
            ElseIf (x.m_orderKey < y.m_orderKey) Then
                Return -1
            End If
            If (x.m_idx > y.m_idx) Then
                Return 1
            ElseIf (x.m_idx < y.m_idx) Then
                Return -1
            Else
                Return 0
            End If
        End Function
    End Class

    ''' <summary>
    ''' Gives the exact reverse of PairComparer: descending by m_orderKey, then by m_idx.
    ''' </summary>
    Public Class PairComparerReverse
        Inherits Comparer(Of CFigure)
        Public Overrides Function Compare(ByVal x As CFigure, ByVal y As CFigure) As Integer
            If (x.m_orderKey > y.m_orderKey) Then
                Return -1
            ElseIf (x.m_orderKey < y.m_orderKey) Then
                Return 1
            End If
            If (x.m_idx > y.m_idx) Then
                Return -1
            ElseIf (x.m_idx < y.m_idx) Then
                Return 1
            Else
                Return 0
            End If
        End Function
    End Class

    ''' <summary>
    ''' Uses VB string operators, which follow the project's Option Compare setting and treat
    ''' Nothing as an empty string. The sort is descending.
    ''' </summary>
    Public Class PairComparerReverseS
        Inherits Comparer(Of String)
        Public Overrides Function Compare(ByVal x As String, ByVal y As String) As Integer
            If (x > y) Then
                Return -1
            ElseIf (x < y) Then
                Return 1
            Else
                Return 0
            End If
        End Function
    End Class

    ''' <summary>
    ''' This is the ascending counterpart of PairComparerReverseS, with the same string comparison
    ''' rules.
    ''' </summary>
    Public Class PairComparerS
        Inherits Comparer(Of String)
        Public Overrides Function Compare(ByVal x As String, ByVal y As String) As Integer
            If (x > y) Then
                Return 1
            ElseIf (x < y) Then
                Return -1
            Else
                Return 0
            End If
        End Function
    End Class

#End Region
