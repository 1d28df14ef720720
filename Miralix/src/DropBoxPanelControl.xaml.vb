' Brings notebooks from a Dropbox account into the local DEFAULT_PATH folder and sorts changed
' sheets into download, upload and conflict queues. CompareRS groups Dropbox entries by book. For
' new books it starts asynchronous downloads, blocks on bResetDownload until the batch ends, then
' unpacks the book, records it with CreateDB and repacks it. For changed books, ModifyBookSplit
' compares each sheet's stored revision and modify flag with Dropbox, and ModifyBookProcess then
' handles conflicts, runs downloadBook and calls ConflictBookToMake. Work proceeds only while the
' shared bDropBoxStop flag is -1, and Option Strict Off permits the late-bound dictionary access
' used when conflicting sheets are copied into a new book.
Option Strict Off

Imports System.ComponentModel
Imports System.Threading
Imports LunNotePanel.PenNotePanelLibrary

Imports TalreLor
Imports BizCom
Imports System.Threading.Tasks
Imports Spring.Social.Dropbox
Imports Spring.Social.Dropbox.Api
Imports Miralix.SqliteHelper


Partial Public Class DropBoxPanelControl
    Inherits System.Windows.Controls.UserControl
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Main window that receives every progress update here and owns the m_frmLoading2 progress
    ''' form.
    ''' </summary>
    Dim frmMDI As MDIParent1forWPF

    ''' <summary>
    ''' Dropbox client whose DownloadFileAsync starts every download here; the handler passed to
    ''' ContinueWith runs when each download finishes.
    ''' </summary>
    Dim dropbox As IDropbox
    ''' <summary>
    ''' File count of the book being downloaded in case 2 of CompareRS, set before that book's
    ''' downloads start.
    ''' </summary>
    Dim newDownload As Integer
    ''' <summary>
    ''' Set by downloadBook to the sheet count plus one, matching the single info.lol download
    ''' started with the first sheet.
    ''' </summary>
    Dim ModifyDownload As Integer
    ''' <summary>
    ''' Reset to 0 before each book batch and again after each wait on bResetDownload.
    ''' </summary>
    Dim nFileCount As Integer
    Public UserName As String
    Public m_localfile As List(Of DirectoryTreeViewItem)

    ''' <summary>
    ''' Cleared only at the start of case 3, so it gathers sheet paths from every modified book in
    ''' one pass; ModifyBookSplit checks it before adding, so a path is not queued twice.
    ''' </summary>
    Dim uploadList As List(Of String)
    ''' <summary>
    ''' Cleared for each book by ModifyBookSplit, together with downloadList.
    ''' </summary>
    Dim conflictList As List(Of Entry)
    Dim downloadList As List(Of String)

    ''' <summary>
    ''' Manual-reset event that stays signaled until Reset is called; each batch waits on it and
    ''' then resets it, so the next book's wait blocks again.
    ''' </summary>
    Dim bResetDownload As ManualResetEvent

    ''' <summary>
    ''' Set True when a stop is seen in the middle of a download batch.
    ''' </summary>
    Public bDropBoxError As Boolean

    ''' <summary>
    ''' True until the info.lol download has been started for the current downloadBook batch, and
    ''' set back to True after the batch.
    ''' </summary>
    Dim bModifyInfo As Boolean
    ''' <summary>
    ''' Revision of the book's info entry, assigned in CreateDB just before DBUpdate is called.
    ''' </summary>
    Dim strBookRevision As String

    ''' <summary>
    ''' Its first root item holds the book list that UpLoadFile reads.
    ''' </summary>
    Friend WithEvents NoteBookListView As FilePathTreeViewControl

    ''' <summary>
    ''' fState selects the phase: 1 does nothing, 2 downloads new books and 3 checks modified books.
    ''' In case 2 the ByRef list is emptied and refilled with the entries whose download was
    ''' started; in case 3 it is left empty. Exceptions are logged here and not rethrown.
    ''' </summary>
    Public Sub CompareRS(ByRef _fileEntries As List(Of Entry), fState As Integer)
        Dim path As String = String.Empty
        Dim fd As Action(Of Task(Of Spring.Social.Dropbox.Api.DropboxFile)) = AddressOf FileDownLoadAction
        Try
            Select Case fState
                Case 1

                Case 2
                    If bDropBoxStop = 2 Then Return

                    Dim fe As System.Action(Of Task(Of Spring.Social.Dropbox.Api.DropboxFile)) = AddressOf NewBookDownLoadAction
                    ' Entries are grouped by book, and the group count sets the overall progress
                    ' maximum.
                    Dim _bookSplits As Dictionary(Of String, List(Of Entry)) = FileSortForBook(_fileEntries)
                    frmMDI.DropChangeLoadingMaxValue(PSMGetString(1190), _bookSplits.Count, UserName)
                    frmMDI.m_frmLoading2.ProcessMaximumValue(_bookSplits.Count)
                    Dim nBookProcess As Integer = 0
                    ' The list is cleared after grouping, so the caller ends up holding only
                    ' entries that were actually requested.
                    _fileEntries.Clear()

                    For Each key As String In _bookSplits.Keys
                        ' A book is processed only while bDropBoxStop is -1; any other value sets
                        ' it to 1 and ends the loop.
                        If bDropBoxStop = -1 Then
                            Dim _booknewfiles As List(Of Entry) = _bookSplits(key)
                            newDownload = _booknewfiles.Count

                            ' The maximum is zero-based, so a book of 5 files sets it to 4.
                            frmMDI.DropChangeBookLoadingMaxValue(newDownload - 1)

                            nFileCount = 0
                            For Each _file As Entry In _booknewfiles
                                If bDropBoxStop = -1 Then
                                    path = _file.Path.ToString
                                    ' The loop does not wait for each file; NewBookDownLoadAction
                                    ' runs as each download completes.
                                    dropbox.DownloadFileAsync(path).ContinueWith(fe)
                                    _fileEntries.Add(_file)
                                Else
                                    ' A stop in the middle of a book sets 2 and signals the event,
                                    ' so the WaitOne after the loop returns instead of blocking.
                                    bDropBoxStop = 2
                                    Me.bResetDownload.Set()

                                    Me.bDropBoxError = True
                                    Exit For
                                End If
                                If CheckDropBoxStop() = False Then Return
                            Next
                            ' Blocks until the event is signaled for this book's batch, then
                            ' clears the counter and the event before the next book.
                            Me.bResetDownload.WaitOne()
                            Me.nFileCount = 0
                            Me.bResetDownload.Reset()
                            nBookProcess += 1

                            If bDropBoxStop = 2 Then
                                ' After a stop, the local folder of the last requested file is
                                ' passed on; for "/abc.lol2/s1.lol" that is "\abc.lol2". A False
                                ' result skips the stop check and the progress count for this
                                ' book.
                                If CheckDropBoxProcessState(System.IO.Path.GetDirectoryName(path)) = False Then Continue For
                            Else
                                If Not frmMDI.m_frmLoading2 Is Nothing Then frmMDI.m_frmLoading2.UpdateFileCount(nBookProcess)

                                Dim _entry As Entry = FindInfoEntry(_booknewfiles)
                                ' The info entry's folder becomes the local book folder; for
                                ' "/abc.lol2/info.lol" this is DEFAULT_PATH & "\abc.lol2".
                                Dim bookfullpath As String = DEFAULT_PATH & System.IO.Path.GetDirectoryName(_entry.Path).Replace("/", "\")
                                ExtractNewBook(bookfullpath)
                                CreateDB(bookfullpath, _entry.Revision, _booknewfiles)
                            End If
                        Else
                            bDropBoxStop = 1
                            Exit For
                        End If
                        If CheckDropBoxStop() = False Then Return
                        frmMDI.DropChangeLoadingCount()
                    Next
                Case 3
                    If bDropBoxStop = 2 Then Return
                    ' Cleared once here, so upload paths from every book in this pass accumulate.
                    uploadList.Clear()
                    Dim _bookSplits As Dictionary(Of String, List(Of Entry)) = FileSortForBook(_fileEntries)
                    _fileEntries.Clear()
                    frmMDI.DropChangeLoadingMaxValue(PSMGetString(1190), _bookSplits.Count, UserName)
                    frmMDI.m_frmLoading2.ProcessMaximumValue(_bookSplits.Count)
                    Dim nBookProcess As Integer = 0
                    For Each key As String In _bookSplits.Keys
                        If bDropBoxStop = -1 Then
                            Dim modibooks As List(Of Entry) = _bookSplits(key)
                            ' A False from ModifyBookSplit ends the pass at that book, before its
                            ' progress step.
                            If ModifyBookSplit(modibooks) = False Then Exit For
                            frmMDI.DropChangeLoadingCount()
                            nBookProcess += 1
                            frmMDI.m_frmLoading2.UpdateFileCount(nBookProcess)
                        Else
                            ' A stop sets 1, signals the event and leaves CompareRS at once.
                            bDropBoxStop = 1
                            Me.bResetDownload.Set()
                            Exit Sub
                        End If
                    Next
            End Select
        Catch ex As Exception
            ConsoleWriteLineErr("Dropbox Compare Error : {0}", ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the extracted book.lol, picks the final local file name, writes the book to the
    ''' database, stores the Dropbox revision of each sheet, then repacks the book and adds it to
    ''' both sync lists. Missing keys or a non-numeric "OffSet" value throw, and the exception is
    ''' caught in CompareRS.
    ''' </summary>
    Public Function CreateDB(_path As String, infoRevision As String, _fileEntries As List(Of Entry)) As Boolean
        Dim bookInfo As Dictionary(Of String, Object) = MakeDictionaryFromInfo(_path & "\info\book.lol")

        If bookInfo Is Nothing Then
            Return False
        Else
            Dim bookId As String = bookInfo("bookId").ToString
            Dim bookName As String = bookInfo("bookName").ToString
            Dim offSet As Integer = Integer.Parse(bookInfo("OffSet").ToString)
            Dim sID As Integer = 1

            Dim FileTb As DataTable = SelectFileTableToBookID(bookId)
            Dim _booklol2 As String() = System.IO.Directory.GetFiles(DEFAULT_PATH, "*.lol2", System.IO.SearchOption.TopDirectoryOnly)
            ' Spaces are trimmed from both ends before ".lol2" is appended when it is absent from
            ' the name.
            Dim bookFileName As String = bookName.Trim(Char.Parse(" "))

            If bookFileName.Contains(".lol2") = False Then bookFileName &= ".lol2"

            ' A local book of the same name is another book: the user overwrites it (3), or the new book takes the next
            ' free name (1 another name, 2 new).
            Dim bOverwrite As Boolean = False
            If System.IO.File.Exists(DEFAULT_PATH & "\" & bookFileName) Then
                Using warning As New DropBoxwarning
                    warning.ShowDialog()
                    bOverwrite = (warning.m_ReturnIndex = 3)
                End Using
            End If
            If Not bOverwrite Then
                ' The name returned by CheckFileNameToChange replaces the clashing name, so the
                ' existing local book is kept.
                bookFileName = CheckFileNameToChange(String.Format("{0}\{1}", DEFAULT_PATH, bookFileName), True, String.Empty)
            Else
                ' The overwritten book leaves this sync, whose modify phase would look for its rows, and, as a book
                ' deleted from the list does, leaves the account at the next sync.
                Dim replaced As DataTable = SelectFileTableToFilePath("\" & bookFileName)
                If replaced IsNot Nothing AndAlso replaced.Rows.Count > 0 Then
                    ' Pending modify entries under "/<BookID>.lol2/" of the replaced book are
                    ' dropped, using the BookID of the first matching row.
                    m_DropboxModify.RemoveAll(Function(item) item.Path.StartsWith("/" & replaced.Rows(0)("BookID").ToString & ".lol2/"))
                    DeleteSyncList(bookFileName)
                End If
                ' The rows for the replaced path are deleted even when the lookup above returned
                ' none.
                DeleteFileTableToFilePath("\" & bookFileName)
            End If

            Dim nLenght As Integer = DEFAULT_PATH.Length
            ' The name is cut so that the path length stays near 250: with a 40-character
            ' DEFAULT_PATH, the stem is cut to 250 - 40 - 4 = 206 characters and ".lol2" is added
            ' back.
            If nLenght + bookFileName.Length > 250 Then
                bookFileName = bookFileName.Replace(".lol2", "").Substring(0, 250 - nLenght - 4) & ".lol2"
            End If

            strBookRevision = infoRevision
            ' Uses the extracted book.lol and the final local file path chosen above.
            DBUpdate(_path & "\info\book.lol", DEFAULT_PATH & "\" & bookFileName, False)

            For Each item As Entry In _fileEntries
                If Not item.Path.Contains("info.lol") Then

                    ' The sheet id is the file name up to its first space, so "/abc.lol2/xyz
                    ' 2.lol" gives "xyz".
                    Dim sheetName As String = System.IO.Path.GetFileNameWithoutExtension(item.Path.ToString)
                    Dim bookSheet As String() = sheetName.Split(" "c)
                    If bookSheet.Length > 1 Then
                        sheetName = bookSheet(0)
                    End If

                    Dim workSheet As DataTable = SelectFileTableToWorkSheetID(bookId, sheetName)
                    ' Only sheets that already have a row are updated; others are passed over.
                    If workSheet.Rows.Count > 0 Then
                        workSheet.Rows(0)("WorkSheetRevision") = item.Revision
                        UpdateFileTable(workSheet)
                    End If
                End If
            Next

            ' The extracted info folder is removed before CompressionBook packs the book folder.
            System.IO.Directory.Delete(_path & "\info", True)
            CompressionBook(bookFileName, _path)

            If Not SyncList.Contains(bookFileName) Then SyncList.Add(bookFileName)
            If Not EverSyncList.Contains(bookFileName) Then EverSyncList.Add(bookFileName)
        End If
        ' Nothing converts to False for a Boolean, so this path also returns False; CompareRS does
        ' not read the result.
        Return Nothing
    End Function


    ''' <summary>
    ''' Sorts one book's Dropbox sheet entries into download, conflict and upload queues, then hands
    ''' the book to ModifyBookProcess and returns its result. Entries are matched to local rows by
    ''' sheet id, which is the file name without its extension.
    ''' </summary>
    Public Function ModifyBookSplit(bookList As List(Of Entry)) As Boolean
        conflictList.Clear()
        downloadList.Clear()

        Dim _bookentry As String = String.Empty
        Dim bookId As String
        Dim bookName As String = String.Empty
        bookId = String.Empty

        Dim bRevision As String = String.Empty
        Dim bSheetModify As String = String.Empty

        For Each obj As Entry In bookList
            _bookentry = obj.Path.ToString

            Console.WriteLine("ModifyBookSplit _bookentry={0}", _bookentry)

            If Not _bookentry.Contains("info.lol") Then
                Dim bookTb As DataTable = SelectFileTableToWorkSheetID(System.IO.Path.GetFileNameWithoutExtension(_bookentry))
                If bookTb IsNot Nothing AndAlso bookTb.Rows.Count > 0 Then
                    bookId = bookTb.Rows(0)("BookID").ToString
                    ' FilePath loses its leading separator, so "\Notes.lol2" becomes "Notes.lol2",
                    ' the form stored in SyncList.
                    bookName = bookTb.Rows(0)("FilePath").ToString.Substring(1)

                    bRevision = bookTb.Rows(0)("WorkSheetRevision").ToString
                    bSheetModify = bookTb.Rows(0)("WorkSheetModify").ToString

                    Console.WriteLine("ModifyBookSplit GetDB Info BookId={0} BookName={1} bRevision={2} bSheetModify={3}", bookId, bookName, bRevision, bSheetModify)
                Else
                    Console.WriteLine("ModifyBookSplit GetDB _bookentry={0} NOT FOUND  downloadList.Add({1}) ", _bookentry, obj.Path.ToString)
                    ' A sheet with no local row is new here and is simply queued for download.
                    downloadList.Add(obj.Path.ToString)
                    Continue For
                End If

                ' Only books already in SyncList with a known name are compared.
                If SyncList.Contains(bookName) AndAlso Not bookName = String.Empty Then
                    Console.WriteLine("ModifyBookSplit obj.Revision={0} bRevision={1} ", obj.Revision, bRevision)
                    ' bRevision is text, so the revisions are compared as strings.
                    If obj.Revision > bRevision Then
                        ' A modify flag of "" or "False" means unchanged. A newer remote sheet
                        ' goes to conflicts if it was changed locally and to downloads otherwise;
                        ' a sheet that is not newer remotely but changed locally goes to uploads.
                        If Boolean.Parse(CBool(If(bSheetModify = "" Or bSheetModify = "False", 0, 1))) Then
                            Console.WriteLine("conflictList.Add _bookentry={0} ", _bookentry)
                            conflictList.Add(obj)
                        Else
                            Console.WriteLine("downloadList.Add _bookentry={0} ", _bookentry)
                            downloadList.Add(obj.Path.ToString)
                        End If
                    ElseIf Boolean.Parse(CBool(If(bSheetModify = "" Or bSheetModify = "False", 0, 1))) AndAlso Not uploadList.Contains(obj.Path.ToString) Then
                        Console.WriteLine("uploadList.Add _bookentry={0} ", _bookentry)
                        uploadList.Add(obj.Path.ToString)
                    End If
                End If
            End If
        Next

        ' Every locally modified sheet of the book is also queued, unless it is already queued for
        ' upload or download, or is in conflict. bookId comes from the last sheet that matched and
        ' is empty if none matched.
        For Each obj As String In SelectFileTableToWorkSheetModifyTrue(bookId).ToArray
            If Not uploadList.Contains(obj) And Not downloadList.Contains(obj) And Not conflictList.Exists(Function(item) item.Path = obj) Then
                Console.WriteLine("ModifyBookSplit  uploadList.Add({0}) ", obj)
                uploadList.Add(obj)
            End If
        Next

        ' The folder of the last entry becomes the book id; for "/abc.lol2/s1.lol" this gives
        ' "abc.lol2".
        If ModifyBookProcess(System.IO.Path.GetDirectoryName(_bookentry).Substring(1)) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Downloads every queued sheet of one book, plus the book's info.lol once, then waits for the
    ''' batch. Returns False if a stop is seen and True otherwise. It reads downloadList(0), so the
    ''' list must not be empty; ModifyBookProcess calls it only when the list has entries.
    ''' </summary>
    Public Function downloadBook() As Boolean

        Dim fl As Action(Of Task(Of Spring.Social.Dropbox.Api.DropboxFile)) = AddressOf FileDownLoadAction
        Dim _bookentry As String = String.Empty

        Dim bookId As String
        bookId = String.Empty

        If conflictList.Count = 0 Then
            ' Book id from the first queued path: "/abc.lol2/s1.lol" gives "abc".
            bookId = System.IO.Path.GetDirectoryName(downloadList(0)).Substring(1).Replace(".lol2", "")
            Dim bookTb As DataTable = SelectFileTableToBookID(bookId)

            If bookTb IsNot Nothing Then
                If bookTb.Rows.Count = 0 Then
                Else
                    Dim bookName As String = bookTb.Rows(0)("FilePath").ToString.Substring(1)
                    ' The local book is extracted only when there are no conflicts and a row
                    ' exists for it, before any of its sheets are replaced.
                    ExtractBook(bookName)
                End If
            End If
        End If
        ModifyDownload = downloadList.Count + 1

        frmMDI.DropChangeBookLoadingMaxValue(downloadList.Count)
        bModifyInfo = True

        For Each fName As String In downloadList.ToArray
            _bookentry = fName
            If bDropBoxStop = -1 Then
                If bModifyInfo Then
                    ' Built from the sheet's folder with separators turned back to "/":
                    ' "/abc.lol2/s1.lol" gives "/abc.lol2/info.lol".
                    Dim bookInfo = System.IO.Path.GetDirectoryName(_bookentry).Replace("\", "/") & "/info.lol"
                    dropbox.DownloadFileAsync(bookInfo).ContinueWith(AddressOf BookInfoAction)
                    bModifyInfo = False
                End If

                If bDropBoxStop = 2 Then Return False

                ' The old local copy is deleted before its replacement is downloaded.
                If System.IO.File.Exists(DEFAULT_PATH & _bookentry.Replace("/", "\")) Then
                    System.IO.File.Delete(DEFAULT_PATH & _bookentry.Replace("/", "\"))
                End If
                dropbox.DownloadFileAsync(_bookentry).ContinueWith(AddressOf ModifyFileDownLoadAction)
            Else
                bDropBoxStop = 2
                Me.bResetDownload.Set()
                Me.bDropBoxError = True
                Return False
            End If
        Next

        Me.bResetDownload.WaitOne()
        Me.nFileCount = 0
        Me.bResetDownload.Reset()
        bModifyInfo = True

        ' A stop that arrives during the wait sends the book folder to CheckDropBoxProcessState
        ' and reports failure.
        If bDropBoxStop = 1 Then
            CheckDropBoxProcessState(DEFAULT_PATH & "\" & bookId & ".lol2")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Order matters: conflicts are handled first, then downloads, and only then is
    ''' ConflictBookToMake called, and only when either queue had entries. A failure in either
    ''' earlier step returns False and skips the rest.
    ''' </summary>
    Public Function ModifyBookProcess(bookId As String) As Boolean

        If conflictList.Count > 0 AndAlso Not conflictBookDownload(conflictList) Then Return False

        If downloadList.Count > 0 Then
            If Not downloadBook() Then Return False

        End If

        If conflictList.Count > 0 Or downloadList.Count > 0 Then
            ConflictBookToMake(bookId)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Copies a book file into the Conflict folder, overwriting any earlier copy. Only the Conflict
    ''' folder itself is created, so any subfolder named in _filePath must already exist.
    ''' </summary>
    Public Sub ConflictFileMove(_filePath As String)

        Dim sourceFile As String = DEFAULT_PATH & "\Conflict\" & _filePath
        If Not System.IO.Directory.Exists(DEFAULT_PATH & "\Conflict") Then
            System.IO.Directory.CreateDirectory(DEFAULT_PATH & "\Conflict")
        End If
        System.IO.File.Copy(DEFAULT_PATH & "\" & _filePath, DEFAULT_PATH & "\Conflict\" & _filePath, True)
    End Sub


    ''' <summary>
    ''' Makes a separate book under the Conflict folder from the local copies of the given sheets.
    ''' It unpacks the book's info.lol, gives the book and each matched sheet a fresh RandomID,
    ''' renames the sheet files to their new ids, repacks the info and then compresses the folder
    ''' under a free name.
    ''' </summary>
    Public Sub ConflictFileMoveByWorkSheet(bookName As String, bookId As String, inworkSheetArr As List(Of Entry))
        Console.WriteLine("ConflictFileMoveByWorkSheet bookName={2} bookId={0}, workSheet count={1}", bookId, inworkSheetArr.Count, bookName)

        Dim sourceFile As String = DEFAULT_PATH & "\Conflict\" & bookId & ".lol2"
        If Not System.IO.Directory.Exists(DEFAULT_PATH & "\Conflict") Then
            System.IO.Directory.CreateDirectory(DEFAULT_PATH & "\Conflict")
        End If
        If Not System.IO.Directory.Exists(sourceFile) Then
            System.IO.Directory.CreateDirectory(sourceFile)
        End If

        Dim info_book As Dictionary(Of String, Object)
        Dim new_info_book As Dictionary(Of String, Object)
        Dim sourceFullPath As String
        Dim dirctoryPath As String
        Dim destFullPath As String

        sourceFullPath = DEFAULT_PATH & "\" & bookId & ".lol2"

        Dim sourceCopyPath As String = DEFAULT_PATH & "\Conflict\" & bookId & ".lol2"

        Dim book_info As String = sourceCopyPath & "\info.lol"

        Dim _bookinfofull As String = sourceFullPath & "\info.lol"

        Console.WriteLine("ConflictFileMoveByWorkSheet File.Copy({0}, {1}, True)", _bookinfofull, book_info)

        ' The packed info.lol is copied into the working folder and extracted to its info
        ' subfolder, where book.lol is read.
        System.IO.File.Copy(_bookinfofull, book_info, True)

        Call ExtractCompressFile(book_info, sourceCopyPath & "\info")

        destFullPath = DEFAULT_PATH & "\Conflict\" & bookId & ".lol2" & "\info\book.lol"

        info_book = GetJsonFromFile(destFullPath)
        new_info_book = New Dictionary(Of String, Object)

        Dim NewbookID As String = RandomID()
        Dim workSheets As System.Collections.ArrayList
        ' Every top-level key is copied except workSheets, which is rebuilt below. "bookId" gets
        ' the new id and "Offset" is reset to "0".
        For Each key As String In info_book.Keys

            If key = "workSheets" Then
            ElseIf key = "bookId" Then
                new_info_book.Add(key, NewbookID)
            ElseIf key = "Offset" Then
                new_info_book.Add(key, "0")
            Else
                new_info_book.Add(key, info_book(key))
            End If

        Next

        workSheets = New System.Collections.ArrayList

        For Each workSheet As Entry In inworkSheetArr
            Dim workSheetid As String = System.IO.Path.GetFileNameWithoutExtension(workSheet.Path)
            Dim _workSheetFile = sourceFullPath & "\" & workSheetid & ".lol"

            Dim workSheetNewpath As String = sourceCopyPath & "\" & workSheetid & ".lol"
            Console.WriteLine("ConflictFileMoveByWorkSheet File.Copy({0}, {1}, True)", _workSheetFile, workSheetNewpath)
            ' Each sheet file is copied with overwrite from the local book folder.
            System.IO.File.Copy(_workSheetFile, workSheetNewpath, True)

            ' info_book values are Object, so this enumeration and the id comparison below are
            ' late-bound under Option Strict Off.
            For Each item1 As Object In info_book("workSheets")
                'PenNotePanelLibrary.workSheetsに所属するデータコレクションを辞書型で代入
                Dim infosheets As Dictionary(Of String, Object) = CType(item1, Dictionary(Of String, Object))

                ' On a match the sheet's entry is copied with new sheet and book ids, and its file
                ' is renamed to NewsheetId.lol. A sheet with no matching entry keeps its old file
                ' name and is left out of workSheets.
                If infosheets("workSheetId") = workSheetid Then
                    Dim NewsheetId As String = RandomID()
                    Dim dic As New Dictionary(Of String, Object)

                    For Each childKey As String In infosheets.Keys
                        If childKey = "workSheetId" Then
                            dic.Add(childKey, NewsheetId)
                        ElseIf childKey = "bookId" Then
                            dic.Add(childKey, NewbookID)
                        Else
                            dic.Add(childKey, infosheets(childKey))
                        End If
                    Next

                    workSheets.Add(dic)

                    Console.WriteLine("ConflictFileMoveByWorkSheet RenameFile({0}, {1}, True)", workSheetNewpath, NewsheetId & ".lol")
                    My.Computer.FileSystem.RenameFile(workSheetNewpath, NewsheetId & ".lol")

                End If
            Next
        Next
        new_info_book.Add("workSheets", workSheets)

        SaveObjectToJsonFile(new_info_book, destFullPath)

        ' The edited book.lol is packed back into info.lol.
        Call CompressFileAll(book_info, sourceCopyPath & "\info", True)


        Dim destzipFullPath As String

        destzipFullPath = DEFAULT_PATH & "\Conflict\" & NewbookID & ".lol2"

        Console.WriteLine("ConflictFileMoveByWorkSheet RenameFile({0}, {1}, True)", sourceCopyPath, NewbookID & ".lol2")

        ' After the rename the folder is the one destzipFullPath names.
        My.Computer.FileSystem.RenameDirectory(sourceCopyPath, NewbookID & ".lol2")


        dirctoryPath = DEFAULT_PATH & "\Conflict\" & bookName
        ' If the name is taken, numbers are tried from 0, so "Notes.lol2" becomes "Notes(0).lol2",
        ' then "Notes(1).lol2", up to 1000. If all are taken, the original name is kept.
        If System.IO.File.Exists(dirctoryPath) Then
            Dim name As String = System.IO.Path.GetFileNameWithoutExtension(dirctoryPath)
            Dim num As Integer = 0
            Do
                Dim _fileName As String = String.Format("{0}({1}).lol2", name, num)
                If Not System.IO.File.Exists(System.IO.Path.GetDirectoryName(dirctoryPath) & "\" & _fileName) Then
                    dirctoryPath = DEFAULT_PATH & "\Conflict\" & _fileName
                    Exit Do
                End If
                num += 1
            Loop While num <= 1000
        End If

        ' The chosen name and the renamed book folder are passed to CompressDirAll.
        Call CompressDirAll(dirctoryPath, destzipFullPath, True)


    End Sub

    ''' <summary>
    ''' Clears m_localfile, then calls CollectionFile on the first tree item if it has children and
    ''' shows a message if it has none. It returns True either way.
    ''' </summary>
    Private Function UpLoadFile() As Boolean
        m_localfile.Clear()

        Dim bookItem As DirectoryTreeViewItem = CType(NoteBookListView.FilePathTreeView.Items(0), DirectoryTreeViewItem)
        If bookItem.HasItems Then
            CollectionFile(bookItem)
        Else

            PNFMsgBox(PSMGetString(1047))
            Return True
        End If
        Return True

    End Function

End Class
