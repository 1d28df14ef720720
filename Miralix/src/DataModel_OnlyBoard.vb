Imports System.Collections.Generic
Imports System.Data
Imports System.IO
Imports BizCom.CBizCom
Imports System.Windows.Ink
Imports System.Xml.Serialization
Imports System.Windows
Imports System.Windows.Controls
Imports ComponentAce.Compression.ZipForge
Imports ComponentAce.Compression.Archiver

''' <summary>
''' Converts a parsed board dictionary into file-table rows, one per worksheet, after settling the
''' book's cover index, revision and title.
''' </summary>
Public Class DataModel_OnlyBoard
    ''' <summary>
    ''' board must hold "bookId", "bookName" and "workSheets", or the dictionary indexer throws.
    ''' bConvert is passed on and decides whether each worksheet's "modified" flag is kept.
    ''' </summary>
    Public Sub New(ByVal board As Dictionary(Of String, Object), ByVal fileName As String, ByVal FullPath As String, ByVal revision As String, Optional ByVal bConvert As Boolean = False)

        Dim bookId As String = board("bookId")
        Dim _bookName As String = String.Empty
        Dim revi As String = revision
        Dim _bookModify As Boolean = False
        Dim _bookCoverIndex As String = "0"
        Dim bookRevision As String
        ' If "bookCoverIdx" is absent or empty, the cover index stays "0".
        If board.ContainsKey("bookCoverIdx") AndAlso Not String.IsNullOrEmpty(board("bookCoverIdx")) Then
            Dim sIndex As Integer = Integer.Parse(board("bookCoverIdx").ToString())
            ' With coverVersion 2 the stored index is used as is. Any other version, or none, maps
            ' it through GalleryColorMatching first. Integer.Parse throws on non-numeric text.
            If board.ContainsKey("coverVersion") AndAlso Integer.Parse(board("coverVersion").ToString()) = 2 Then
                _bookCoverIndex = sIndex.ToString()
            Else
                Dim nIndex As Integer = GalleryColorMatching(sIndex)
                _bookCoverIndex = nIndex.ToString()
            End If
        Else
            _bookCoverIndex = "0"
        End If
        ' Cover version "2" is written for the book in every case, matching the form of the index
        ' passed to the rows below.
        SqliteHelper.InsertCoverVersion(bookId, "2")
        bookRevision = String.Empty

        ' The first matching row, if any, supplies the stored book revision; with no row it stays
        ' empty.
        Dim fileTable As DataTable = SqliteHelper.SelectFileTableToBookID(board("bookId"))

        If fileTable IsNot Nothing Then
            If fileTable.Rows.Count <> 0 Then
                bookRevision = fileTable.Rows(0)("BookRevision").ToString()
            End If
        End If

        ' An empty or "0" incoming revision means the stored one is used. Otherwise the larger of
        ' the two wins: numerically when both parse, so "12" beats "9"; as strings when not, so
        ' "5" beats an empty stored revision.
        If String.IsNullOrEmpty(revi) OrElse revi.Equals("0") Then
            revi = bookRevision
        Else
            Dim nRevi As Long, nBookRevi As Long
            If Long.TryParse(revi, nRevi) AndAlso Long.TryParse(bookRevision, nBookRevi) Then
                revi = If(nRevi >= nBookRevi, revi, bookRevision)
            Else
                revi = If(revi.CompareTo(bookRevision) >= 0, revi, bookRevision)
            End If
        End If

        ' bookModify is always passed to the worksheet rows as False.
        _bookModify = False
        ' Or evaluates both sides, so IsNoTitleText runs even when the name is empty.
        If String.IsNullOrEmpty(board("bookName")) Or IsNoTitleText(board("bookName")) = True Then
            _bookName = PSMGetString(1135)
        Else
            _bookName = board("bookName")
        End If
        ' Each entry is bound late to MakeWorkSheet's Dictionary(Of String, Object) parameter.
        For Each _worksheet In board("workSheets")
            MakeWorkSheet(_worksheet, fileName, bookId, _bookCoverIndex, _bookName, revi, _bookModify, FullPath, bConvert)
        Next
    End Sub

    ''' <summary>
    ''' Inserts the file-table row for one worksheet; the book-level values arrive from the
    ''' constructor unchanged.
    ''' </summary>
    Public Sub MakeWorkSheet(ByVal workSheet As Dictionary(Of String, Object), ByVal m_FileName As String, ByVal bookId As String, ByVal bookCoverIndex As String, ByVal bookName As String, ByVal revision As String, ByVal bookModify As Boolean, ByVal strFilePath As String, ByVal bConvert As Boolean)

        Dim workSheetId = workSheet("workSheetId").ToString()
        Dim worksheetModified As Boolean = False
        Dim _workSheetRevision = String.Empty
        Dim workSheetTitle = String.Empty

        ' For example, "C:\a\b.x" with id "w1" becomes "C:\a\w1.lol".
        m_FileName = Path.GetDirectoryName(m_FileName) + "\" + workSheetId + ".lol"

        Dim workSheetRevision As String = String.Empty

        Dim fileTable As DataTable = SqliteHelper.SelectFileTableToWorkSheetID(bookId, workSheetId)

        If fileTable IsNot Nothing Then
            If fileTable.Rows.Count <> 0 Then
                workSheetRevision = fileTable.Rows(0)("WorkSheetRevision").ToString()
            End If
        End If

        ' A worksheet with no stored row, or with an empty revision, is recorded with revision
        ' "0".
        If String.IsNullOrEmpty(workSheetRevision) Then
            _workSheetRevision = "0"
        Else
            _workSheetRevision = workSheetRevision
        End If

        ' The flag is honoured only when converting and is false otherwise. Boolean.Parse accepts
        ' only "True"/"False" text, ignoring case, and throws on anything else.
        If workSheet.ContainsKey("modified") Then
            worksheetModified = If(bConvert, Boolean.Parse(workSheet("modified")), False)
        End If

        workSheetTitle = If(workSheet.ContainsKey("title"), workSheet("title"), "")
        ' Every occurrence of DEFAULT_PATH is removed, so the row holds the path relative to it.
        strFilePath = strFilePath.Replace(BizCom.CBizCom.DEFAULT_PATH, "")

        SqliteHelper.InsertFileTable(strFilePath, bookCoverIndex, bookId, workSheetId, revision, bookModify, bookName, _workSheetRevision, worksheetModified, workSheetTitle, False, False)
    End Sub

    ''' <summary>
    ''' Extracts every entry with Zip64 disabled. _Path is both input and output: "worksheet"
    ''' extracts into a folder named after the archive beside it, and any other value extracts into
    ''' the archive's own folder. On success _Path is replaced by the stored path of the current
    ''' entry.
    ''' </summary>
    Public Function ExtractZip(ByVal fileName As String, ByRef _Path As String) As Boolean
        Dim zf As New ZipForge()
        Try
            zf.FileName = fileName
            zf.UnicodeFilenames = True
            zf.Zip64Mode = Zip64Mode.Never
            zf.OpenArchive(FileMode.Open)

            ' For "C:\d\book.zip", "worksheet" gives BaseDir "C:\d\book"; any other value gives
            ' "C:\d".
            zf.BaseDir = If(_Path.Equals("worksheet"), System.IO.Path.GetDirectoryName(fileName) + "\" + System.IO.Path.GetFileNameWithoutExtension(fileName), System.IO.Path.GetDirectoryName(fileName))
            zf.ExtractFiles("*.*")
            _Path = zf.Current.StoredPath
            zf.CloseArchive()
        Catch ex As ComponentAce.Compression.Archiver.ArchiverException
            zf.CloseArchive()
            ' A missing file gets the fixed message; any other archiver failure shows the
            ' exception text.
            If File.Exists(fileName) = False Then
                PNFMsgBox(PSMGetString(1047))
            Else
                PNFMsgBox(ex.ToString())
            End If
            Return False
        End Try
        Return True
    End Function
End Class
