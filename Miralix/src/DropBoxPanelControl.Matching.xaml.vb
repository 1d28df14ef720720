' Works out which books and worksheets need syncing between the local store and Dropbox, and
' handles the callbacks that finish each upload. GetFileListInDropBox is the entry point: it turns
' pending-delete rows from SQLite into Dropbox paths, keeps only paths that still exist there and
' deletes them, then calls MatchFileLocalToDropBox. That method compares each synced book with its
' Dropbox folder and fills newLocalFile, m_DropboxModify and m_DropboxDelFile, then
' SearchNewBookInDropBox adds Dropbox-only books to m_Dropboxfile. Any bDropBoxStop value other
' than -1 makes the loops return False, and errors set it to 2. The upload callbacks count
' finished files against updataCount and signal bResetUpload, while DeleteLocalPage uses
' m_DropboxDelFile to strip deleted worksheets from the local book archives.
Imports System.ComponentModel
Imports System.Threading
Imports AdvImageProc.AdvancedImageProcess
Imports ComponentAce.Compression.ZipForge
Imports ComponentAce.Compression.Archiver
Imports Miralix.CustomControl
Imports EvernoteSDK
Imports Spring.Social.Core
Imports Spring.Social.Dropbox
Imports Spring.Social.Dropbox.Api
Imports System.Net.Json
Imports System.IO
Imports System.Data.SQLite
Imports BizCom
Imports System.Runtime.InteropServices
Imports System.Windows.Threading

Partial Public Class DropBoxPanelControl
    Inherits System.Windows.Controls.UserControl
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Fetched on the first match and kept for later calls; if the fetch fails, the whole match
    ''' returns False.
    ''' </summary>
    Private deltaPage As DeltaPage

    Private m_bCloud As Boolean


    ''' <summary>
    ''' Number of uploads expected in a batch; the upload callbacks compare nFileCount with it to
    ''' decide when to signal bResetUpload.
    ''' </summary>
    Private updataCount As Integer
    ''' <summary>
    ''' Entries from Dropbox book folders that have no local database row, filled by
    ''' SearchNewBookInDropBox.
    ''' </summary>
    Public m_Dropboxfile As List(Of Entry)
    ''' <summary>
    ''' Every entry found in the Dropbox folder of each matched book, added whether or not it
    ''' changed.
    ''' </summary>
    Public m_DropboxModify As List(Of Entry)
    ''' <summary>
    ''' Non-directory entries found by the root ".lol" search in SearchOldBookInDropBox.
    ''' </summary>
    Public m_DropboxOldfile As List(Of Entry)
    ''' <summary>
    ''' BookID mapped to the worksheet IDs that were uploaded before but are now missing from
    ''' Dropbox; DeleteLocalPage reads this map.
    ''' </summary>
    Public m_DropboxDelFile As Dictionary(Of String, ArrayList)

    ''' <summary>
    ''' Local books to upload, either never uploaded or kept by the user after their cloud copy
    ''' vanished.
    ''' </summary>
    Private newLocalFile As List(Of String)
    ''' <summary>
    ''' Dropbox paths waiting to be deleted, rebuilt from the database on each GetFileListInDropBox
    ''' call.
    ''' </summary>
    Private DropBoxDeleteList As List(Of String)
    ''' <summary>
    ''' Released when a batch of uploads finishes or any upload fails, so a waiting thread can go
    ''' on.
    ''' </summary>
    Private bResetUpload As ManualResetEvent
    ''' <summary>
    ''' Each upload callback kind locks its own object, so calls of one kind are serialized but
    ''' different kinds are not serialized against each other.
    ''' </summary>
    Private UploadPDFLock As String
    Private UploadLock As String
    Private UploadCloudLock As String


    Public Function MatchFileLocalToDropBox() As Boolean
        Try
            If (deltaPage Is Nothing) Then
                ' Result blocks until the call ends; a failure surfaces as an exception caught
                ' below.
                deltaPage = dropbox.DeltaAsync(Nothing).Result()
            End If

        Catch ex As Exception
            Console.WriteLine("deltaPage init - MatchFile : " & ex.Message)
            Return False
        End Try

        ' Loops over a copy because the body removes books from SyncList.
        For Each _book As String In SyncList.ToArray
            If bDropBoxStop = -1 Then
                Console.WriteLine("MatchFileLocalToDropBox SyncList _book={0} SearchDB", _book)
                ' The lookup key is the book path with a leading backslash; the first row supplies
                ' the book-level columns.
                Dim dt As DataTable = SqliteHelper.SelectFileTableToFilePath("\" & _book)
                If Not (dt Is Nothing) AndAlso dt.Rows.Count > 0 Then
                    Dim strFile As String = Path.GetFileName(dt.Rows(0)("FilePath").ToString())
                    Dim strBookid As String = dt.Rows(0)("BookID").ToString()
                    Dim strBookModify As String = dt.Rows(0)("BookModify")
                    Dim _entryItems As Object = Nothing

                    Try
                        'find dropbox file
                        Console.WriteLine("MatchFileLocalToDropBox dropbox.SearchAsync {0}", "/" & strBookid & ".lol2")
                        ' Searches inside the book's Dropbox folder; a failed search shows a
                        ' message and ends the whole match, not just this book.
                        _entryItems = dropbox.SearchAsync("/" & strBookid & ".lol2", ".").Result()
                    Catch ex As Exception
                        MsgBoxx(CBizCom.PSMGetString(1159), MsgBoxStyle.SystemModal, "")
                        Return False
                    End Try

                    'local book is not in the dropbox
                    If _entryItems Is Nothing Then
                        Console.WriteLine("MatchFileLocalToDropBox dropbox.SearchAsync {0} NOT FOUND", "/" & strBookid & ".lol2")
                        Return False
                    ElseIf _entryItems.Count <= 1 Then
                        Dim nRevision As String = dt.Rows(0)("BookRevision")
                        If Convert.ToInt64(nRevision) > 0 Then
                            Dim _deleteEntry As New DropBoxDelete(Path.GetFileName(strFile))
                            ' OK removes the local file and its rows. Otherwise the revision is
                            ' reset and the book is queued for a fresh upload. In both cases it
                            ' leaves the sync lists.
                            If (_deleteEntry.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                                File.Delete(CBizCom.DEFAULT_PATH + "\" & strFile)
                                SqliteHelper.DeleteFileTableByBookID(strBookid)
                                SyncList.Remove(_book)
                                EverSyncList.Remove(_book)
                            Else
                                SqliteHelper.UpdateFileTableRevision(strBookid)
                                newLocalFile.Add(_book)
                            End If

                            SyncList.Remove(_book)
                            EverSyncList.Remove(_book)

                        Else
                            newLocalFile.Add(_book)
                        End If
                    Else
                        For Each _row As DataRow In dt.Rows
                            Dim bFound As Boolean = False
                            Console.WriteLine("MatchFileLocalToDropBox BOOKID = {0} WK={1} WKRevision", _row("BookID"), _row("WorkSheetID"), _row("WorkSheetRevision"))
                            ' A worksheet with revision "0" was never uploaded, so its absence in
                            ' Dropbox is not treated as a remote delete.
                            If (_row("WorkSheetRevision") = "0") Then
                                Continue For
                            End If
                            For Each _entry As Entry In _entryItems
                                Console.WriteLine("MatchFileLocalToDropBox _entry.Path = {0} Path.GetFileNameWithoutExtension(_entry.Path)={1}", _entry.Path(), Path.GetFileNameWithoutExtension(_entry.Path))
                                ' Compares by name without extension, e.g. entry "/B1.lol2/W7.lol"
                                ' gives "W7".
                                If Path.GetFileNameWithoutExtension(_entry.Path) = _row("WorkSheetID") Then
                                    bFound = True
                                    Exit For
                                End If
                            Next
                            If bFound = False Then
                                Dim _row_bookid As Object = _row("BookID")
                                Dim _row_worksheetid As Object = _row("WorkSheetID")

                                Console.WriteLine("m_DropboxDelFile.Add({0}, {1}", _row_bookid, _row_worksheetid)
                                ' Groups the missing worksheet IDs under their BookID.
                                If m_DropboxDelFile.ContainsKey(_row_bookid) Then
                                    m_DropboxDelFile(_row_bookid).Add(_row_worksheetid)
                                Else
                                    Dim ar As ArrayList = New ArrayList()
                                    ar.Add(_row_worksheetid)
                                    m_DropboxDelFile.Add(_row_bookid, ar)
                                End If


                            End If
                        Next

                        ' Queues every entry of the book's folder; later sync steps decide which
                        ' ones actually changed.
                        For Each _entry As Entry In _entryItems
                            m_DropboxModify.Add(_entry)
                        Next

                    End If
                Else
                    ' A book with no matching row is no longer tracked and is dropped from both
                    ' sync lists.
                    SyncList.Remove(_book)
                    EverSyncList.Remove(_book)
                End If
            Else
                Return False
            End If
        Next

        ' Runs after all local books are checked, so Dropbox-only books are collected last.
        If SearchNewBookInDropBox() = False Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Searches the root for ".lol2" folders whose name without extension (e.g. "/B9.lol2" gives
    ''' "B9") has no local row. It adds every entry inside such a folder to m_Dropboxfile, and any
    ''' exception returns False.
    ''' </summary>
    Public Function SearchNewBookInDropBox() As Boolean
        Try
            Dim _newBooks As Object = dropbox.SearchAsync("/", ".lol2").Result()

            For Each _newBook As Entry In _newBooks
                If _newBook.IsDirectory Then
                    'find new book id
                    Console.WriteLine("SearchNewBookInDropBox _newBook.Path={0} Search DB", _newBook.Path)

                    Dim _dt2 As DataTable = SqliteHelper.SelectFileTableToBookID(Path.GetFileNameWithoutExtension(_newBook.Path))
                    If (_dt2 Is Nothing) OrElse _dt2.Rows.Count = 0 Then

                        Dim _newbooklist As Object = dropbox.SearchAsync(_newBook.Path(), ".").Result()

                        For Each _newfile As Entry In _newbooklist
                            Console.WriteLine("SearchNewBookInDropBox m_Dropboxfile.Add({0})", _newBook.Path())
                            m_Dropboxfile.Add(_newfile)
                        Next
                    End If
                End If
            Next
        Catch ex As Exception
            Console.WriteLine("SearchNewBook Error : " & ex.Message)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' No exception handling here, so a failed search propagates to the caller.
    ''' </summary>
    Public Sub SearchOldBookInDropBox()
        Dim _items As Object = dropbox.SearchAsync("/", ".lol").Result()
        For Each _entry As Entry In _items
            If Not _entry.IsDirectory Then
                m_DropboxOldfile.Add(_entry)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns True only when matching succeeded, no stop was raised, and at least one of the four
    ''' sync queues holds something.
    ''' </summary>
    Private Function GetFileListInDropBox() As Boolean
        Dim strPath As String = String.Empty

        'check need delete file
        DropBoxDeleteList = New List(Of String)
        Dim dtDeleteSyncFiles As DataTable = SqliteHelper.GetDeleteSyncFiles()

        If Not (dtDeleteSyncFiles Is Nothing) Then
            Dim strDeleteName As String = String.Empty

            For Each _row As DataRow In dtDeleteSyncFiles.Rows
                If Convert.ToBoolean(_row("IsBook")) = True Then
                    ' A book delete targets its folder, and a worksheet delete targets the file
                    ' inside it, e.g. BookID B1 with WorkSheetID W3 gives "/B1.lol2/W3.lol".
                    strDeleteName = String.Format("/{0}.lol2", _row("BookID"))
                Else
                    strDeleteName = String.Format("/{0}.lol2/{1}.lol", _row("BookID"), _row("WorkSheetID"))
                End If

                If DropBoxDeleteList.Contains(strDeleteName) = False Then
                    Console.WriteLine("Dropbox GetFileListInDropBox DropBoxDeleteList.Add {0}", strDeleteName)
                    DropBoxDeleteList.Add(strDeleteName)
                End If
            Next
        End If

        Try
            If Not (DropBoxDeleteList Is Nothing) Then
                ' Copy again, because paths not found in Dropbox are removed from the list inside
                ' the loop.
                For Each _name As String In DropBoxDeleteList.ToArray()
                    If bDropBoxStop = -1 Then
                        Dim _strDir As String = String.Empty
                        Dim _strFile As String = String.Empty
                        ' For "/B1.lol2" the directory name is "\", so the folder itself is
                        ' searched with ".". For "/B1.lol2/W3.lol" the directory "\B1.lol2" is
                        ' turned back into "/B1.lol2" and "W3.lol" is searched.
                        If Path.GetDirectoryName(_name).Replace("/", "\").Equals("\") Then
                            _strDir = _name
                            _strFile = "."
                        Else
                            _strDir = Path.GetDirectoryName(_name).Replace("\", "/")
                            _strFile = Path.GetFileName(_name)
                        End If
                        Console.WriteLine("Dropbox GetFileListInDropBox dropbox.SearchAsync strDir={0} strFile={1}", _strDir, _strFile)

                        Dim _entrys As Object = dropbox.SearchAsync(_strDir, _strFile).Result()
                        ' Nothing in Dropbox to delete, so the path is dropped rather than sent to
                        ' DeleteDropBoxFile.
                        If _entrys.Count <= 0 Then
                            Console.WriteLine("Dropbox GetFileListInDropBox dropbox.SearchAsync strDir={0} strFile={1} NOT FOUND!!", _strDir, _strFile)

                            DropBoxDeleteList.Remove(_name)
                        End If
                    Else
                        Return False
                    End If
                Next
            End If
        Catch ex As Exception
            Console.WriteLine("delete search : " & ex.Message)
            Return False
        End Try

        If DropBoxDeleteList.Count > 0 Then
            DeleteDropBoxFile()
        End If

        ' The pending-delete rows are cleared only once the cloud deletions above have been
        ' carried out; a stop that cut them short keeps the rows for the next sync.
        If bDropBoxStop = -1 Then SqliteHelper.RemoveDeleteSyncFile()

        ' Matching fills the queues tested at the end, so it must run after the cloud deletions.
        If MatchFileLocalToDropBox() = False Then
            Return False
        End If

        ' Catches a stop raised during the new-book search, which does not check the flag itself.
        If bDropBoxStop = 2 Then
            Return False
        End If

        If m_Dropboxfile.Count > 0 Or m_DropboxOldfile.Count > 0 Or m_DropboxModify.Count > 0 Or newLocalFile.Count > 0 Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Final step for a cloud upload task. Whatever the outcome, it ends the progress bar and
    ''' releases bResetUpload.
    ''' </summary>
    Private Sub upLoadCloudAction(ByVal _task As Task(Of Entry))
        SyncLock UploadCloudLock
            Dim _bFailed = False
            ' Wait rethrows for a faulted task, so only the log line runs then. The stop and error
            ' flags are set here when Wait returns normally, as when a stop was already requested.
            If (_task Is Nothing OrElse _task.Status = TaskStatus.Faulted) Or Not bDropBoxStop = -1 Then
                Try
                    _task.Wait()
                    bDropBoxStop = 2
                    bDropBoxError = True

                Catch ex As Exception

                    Console.WriteLine("Upload cloud error = " & ex.Message)

                End Try
            ElseIf _task.Status = TaskStatus.RanToCompletion Then
                m_bCloud = True

            End If

            ' While still running, waiting once more turns a task failure into a stop with the
            ' error flag set.
            If bDropBoxStop = -1 Then
                Try
                    _task.Wait()
                Catch ex As AggregateException
                    Console.WriteLine("upload cloud task wait error = " & ex.Message)
                    bDropBoxStop = 2
                    bDropBoxError = True
                End Try

            End If

            frmMDI.LoadingProcessBarEnd(False)
            bResetUpload.Set()
        End SyncLock

    End Sub
    ''' <summary>
    ''' Callback for one PDF upload. A failure or an earlier stop sets the stop and error flags and
    ''' releases the waiter at once. A success counts the file, and the event is released only when
    ''' the count reaches updataCount, e.g. the third success when updataCount is 3.
    ''' </summary>
    Private Sub upLoadActionPDF(ByVal _task As Task(Of Entry))
        SyncLock UploadPDFLock
            If (_task Is Nothing OrElse _task.Status = TaskStatus.Faulted) Or Not bDropBoxStop = -1 Then
                Try
                    _task.Wait()
                    bDropBoxStop = 2
                    bResetUpload.Set()
                    bDropBoxError = True
                    Exit Sub
                Catch e As Exception
                    Console.WriteLine("Upload error = " & e.Message)
                    bDropBoxStop = 2
                    bResetUpload.Set()
                    bDropBoxError = True
                    Exit Sub
                End Try
            End If

            Try
                _task.Wait()
            Catch e As Exception
                Console.WriteLine("Upload tast wait error = " & e.Message)
                bDropBoxStop = 2
                bResetUpload.Set()
                bDropBoxError = True
                Exit Sub
            End Try

            ' nFileCount is shared with upLoadAction and is incremented only while holding this
            ' callback's lock.
            nFileCount += 1
            frmMDI.DropChangeLoadingCount()
            If (updataCount = nFileCount) Then
                bResetUpload.Set()
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Like upLoadActionPDF, but also stores the revision Dropbox returned for the uploaded file.
    ''' The outer Try turns database errors into a stop as well.
    ''' </summary>
    Private Sub upLoadAction(ByVal _task As Task(Of Entry))
        Try
            SyncLock UploadLock
                Dim _fileName As String
                If (_task Is Nothing OrElse _task.Status = TaskStatus.Faulted) Or Not bDropBoxStop = -1 Then
                    Try
                        _task.Wait()
                        bDropBoxStop = 2
                        bResetUpload.Set()
                        bDropBoxError = True
                        Exit Sub
                    Catch e As Exception
                        Console.WriteLine("Upload error = " & e.Message)
                        bDropBoxStop = 2
                        bResetUpload.Set()
                        bDropBoxError = True
                        Exit Sub
                    End Try
                End If

                Try
                    _task.Wait()
                Catch e As Exception
                    Console.WriteLine("Upload tast wait error = " & e.Message)
                    bDropBoxStop = 2
                    bResetUpload.Set()
                    bDropBoxError = True
                    Exit Sub
                End Try

                _fileName = Path.GetFileNameWithoutExtension(_task.Result.Path)
                ' Paths containing "info.lol" are book info files. The BookID comes from the
                ' parent folder, e.g. "/B1.lol2/info.lol" gives "B1".
                If (_task.Result.Path.Contains("info.lol")) Then 'processing book info.lol
                    Dim dt As DataTable = SqliteHelper.SelectFileTableToBookID(Path.GetFileNameWithoutExtension(Path.GetDirectoryName(_task.Result.Path)))

                    If Not (dt Is Nothing) AndAlso dt.Rows.Count <> 0 Then
                        For Each _row As DataRow In dt.Rows
                            ' Clearing the modify flag and storing the new revision marks the book
                            ' as uploaded. A non-zero revision is what later matching relies on.
                            _row("BookModify") = False
                            _row("BookRevision") = _task.Result.Revision
                        Next
                        SqliteHelper.InsertFileTable(dt)
                    End If
                Else 'processing worksheet lol
                    ' Worksheet ID taken from the file name, e.g. "/B1.lol2/W3.lol" gives "W3".
                    Dim dt As DataTable = SqliteHelper.SelectFileTableToWorkSheetID(Path.GetFileNameWithoutExtension(_task.Result.Path))
                    If Not (dt Is Nothing) AndAlso dt.Rows.Count <> 0 Then
                        For Each _row As DataRow In dt.Rows
                            _row("WorkSheetModify") = False
                            _row("WorkSheetRevision") = _task.Result.Revision
                        Next
                        SqliteHelper.InsertFileTable(dt)
                    End If
                End If
                nFileCount += 1
                ' Book progress moves only for worksheet files, not for info files.
                If (_task.Result.Path.Contains("info.lol") = False) AndAlso (frmMDI.m_frmLoading2 IsNot Nothing) Then
                    frmMDI.m_frmLoading2.UpdateBookProgress()
                End If

                frmMDI.DropChangeLoadingCount()
                If (updataCount = nFileCount) Then
                    bResetUpload.Set()
                End If
            End SyncLock
        Catch err As Exception
            Console.WriteLine("Upload result error = " & err.Message)
            bDropBoxStop = 2
            bDropBoxError = True
            bResetUpload.Set()
        End Try
    End Sub

    ''' <summary>
    ''' For each book in m_DropboxDelFile, it unpacks the book, removes the deleted worksheets from
    ''' the workSheets list in book.lol and repacks info.lol. It then deletes the worksheet files
    ''' and rows and repacks the whole folder into the book archive. One ZipForge instance is
    ''' reused, and an archive error at a stage closes it and moves to the next book.
    ''' </summary>
    Public Sub DeleteLocalPage()
        Dim bookfile As String = String.Empty
        Dim b As String = String.Empty
        Dim zip As ZipForge = New ZipForge()

        For Each _bookid As String In m_DropboxDelFile.Keys
            b = _bookid
            ' The archive is named after the book name from the database, while the working folder
            ' is named by BookID.
            Dim zipbook As String = SqliteHelper.SelectBookNameByBookId(b)
            zipbook += ".lol2"
            bookfile = CBizCom.DEFAULT_PATH + "\" & b & ".lol2"

            ExtractBook(zipbook)

            Dim infoPath As String = bookfile & "\info.lol"
            Try
                zip.FileName = infoPath
                zip.UnicodeFilenames = True
                zip.Zip64Mode = Zip64Mode.Disabled
                ' info.lol is itself an archive and is unpacked into a sibling "info" folder.
                zip.OpenArchive(FileMode.Open)
                zip.BaseDir = Path.GetDirectoryName(infoPath) & "\info"
                zip.ExtractFiles("*.*")
                zip.CloseArchive()
            Catch ex As ArchiverException
                zip.CloseArchive()
                CBizCom.PNFMsgBox(CBizCom.PSMGetString(1047), MsgBoxStyle.SystemModal)
                Continue For
            End Try

            Dim bookinfo As String = bookfile & "\info\book.lol"
            Dim infojson As Dictionary(Of String, Object) = GetJsonFromFile(bookinfo)

            ' Each item in workSheets is a dictionary with a "workSheetId" key.
            Dim bookList As ArrayList = infojson("workSheets")

            For Each _book As Dictionary(Of String, Object) In bookList
                Console.WriteLine("wkList = {0}", _book("workSheetId"))

            Next

            ' Matches are collected first and removed afterwards, because removing from an
            ' ArrayList during For Each makes the enumerator throw.
            Dim deleteList As ArrayList = New ArrayList

            For Each _delete As String In m_DropboxDelFile.Item(_bookid)
                For Each bk As Dictionary(Of String, Object) In bookList
                    If bk("workSheetId") = _delete Then
                        deleteList.Add(bk)
                        Exit For
                    End If
                Next
            Next

            For Each o3 As Object In deleteList
                bookList.Remove(o3)
            Next


            ' Reads the same list object again, so the log shows the worksheets left after
            ' removal.
            Dim bookList2 As ArrayList = infojson("workSheets")

            For Each _book As Dictionary(Of String, Object) In bookList2
                Console.WriteLine("wkList = {0}", _book("workSheetId"))

            Next

            SaveObjectToFile(infojson, bookinfo, False)

            Try
                zip.FileName = infoPath
                ' Create rebuilds info.lol from just the "info" file and the edited book.lol.
                zip.OpenArchive(FileMode.Create)
                zip.BaseDir = bookfile & "\info"
                zip.AddFiles(bookfile & "\info\info")
                zip.AddFiles(bookfile & "\info\book.lol")
                zip.CloseArchive()

                Try 'delete info dir
                    Directory.Delete(bookfile & "\info", True)
                Catch ex As Exception

                End Try
            Catch ex As ArchiverException
                zip.CloseArchive()
                Continue For
            End Try

            Dim fileTmp As String

            ' Deleting each worksheet's file and rows and taking it off uploadList keeps the next
            ' sync from uploading it again.
            For Each _delete As String In m_DropboxDelFile.Item(_bookid)
                fileTmp = CBizCom.DEFAULT_PATH + "\" & b & ".lol2\" & _delete & ".lol"
                Try
                    File.Delete(fileTmp)
                Catch e As Exception
                End Try
                SqliteHelper.DeleteFileTableByWorksheetID(_delete)
                uploadList.Remove(_delete)

            Next

            Try
                ' Repacks the book folder into the archive under DEFAULT_PATH and then removes the
                ' folder, ignoring any error from that removal.
                zip.FileName = CBizCom.DEFAULT_PATH + "\" + zipbook
                zip.OpenArchive(FileMode.Create)
                zip.BaseDir = CBizCom.DEFAULT_PATH
                zip.AddFiles(zip.BaseDir & "\" & b & ".lol2")
                zip.CloseArchive()

                Try
                    Directory.Delete(CBizCom.DEFAULT_PATH + "\" & b & ".lol2", True)
                Catch ex As Exception

                End Try
            Catch ex As ArchiverException
                zip.CloseArchive()
            End Try
        Next

    End Sub
End Class
