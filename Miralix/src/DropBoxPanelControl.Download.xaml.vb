' Downloads book files from Dropbox into the local folder under CBizCom.DEFAULT_PATH, keeps their
' revision and modify columns in the SQLite file table in step, and retries failed transfers. Each
' download is queued with DownloadFileAsync and finished by a continuation that writes the bytes,
' counts the file in nFileCount and sets bResetDownload when the expected count is reached or on
' an error. The queuing method blocks on bResetDownload.WaitOne, then resets the event and
' nFileCount before the next batch, so that order of calls must be kept. bDropBoxStop is shared
' state: -1 lets work go on, while 2 is set together with bDropBoxError on failure and makes later
' continuations and stages stop. downLoadFileContent runs the whole sync as a chain of stages,
' each guarded by that state.
Imports Spring.Social.OAuth1
Imports System.IO
Imports Spring.Social.Dropbox
Imports Spring.Social.Dropbox.Api
Imports Spring.IO
Imports System.Text
Imports System.Threading
Imports BizCom


Partial Public Class DropBoxPanelControl
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Lock object for FileDownLoadAction, so its continuations update nFileCount and write files
    ''' one at a time.
    ''' </summary>
    Private downLoadSync As String
    ''' <summary>
    ''' Dropbox paths that failed to transfer; DownloadFailList and UploadFailList retry them and
    ''' decide their result from whatever is left in it.
    ''' </summary>
    Private FailList As List(Of String)
    ''' <summary>
    ''' ConflictSync, cloudDownSync and newdownLoadSync are the lock objects of the other three
    ''' continuation kinds, so each kind runs one continuation at a time.
    ''' </summary>
    Private ConflictSync As String
    Private cloudDownSync As String
    Private newdownLoadSync As String
    ''' <summary>
    ''' DownLoadStateChange leaves at most one of these mode flags set; FileDownLoadAction uses
    ''' whichever is set to choose the file total that ends a batch.
    ''' </summary>
    Private bDropboxNew As Boolean
    Private bDropboxOld As Boolean
    Private bDropboxModify As Boolean

    '-----------------------------------------------------------------
    '   DownLoadCallback : 파일 다운로드 후 저장
    '------------------------------------------------------------------
    Private Function DownLoadcallback(ByVal _task As Tasks.Task(Of DropboxFile)) As Boolean
        ' Writes one finished download to disk and returns False on any failure so the calling
        ' continuation can stop the sync. A file inside a .lol2 folder keeps its Dropbox-relative
        ' path, or takes the path DownloadModify picks when downloadList has entries; any other
        ' file is put directly in DEFAULT_PATH by name. An info.lol file is then unpacked briefly
        ' to read its BookName for the loading form.
        Dim filePath As String = CBizCom.DEFAULT_PATH & _task.Result.Metadata.Path
        ' Dropbox paths start with "/" and use forward slashes; for "/abc.lol2/s1.lol"
        ' GetDirectoryName gives "\abc.lol2", and filePath is DEFAULT_PATH & "/abc.lol2/s1.lol"
        ' until the later Replace("/", "\") calls.
        Dim directoryPath As String = Path.GetDirectoryName(_task.Result.Metadata.Path)
        ' Substring(1) drops the leading separator so only the folder name is tested. A root file
        ' such as "/Figure.lol" gives "\", then "", and goes to the Else branch.
        If directoryPath.Substring(1).Contains(".lol2") = True Then
            If downloadList.Count > 0 Then  '파일 변환을 하면서 다운로드
                ' DownloadModify updates the book's file table rows and returns a path under the
                ' book's stored folder instead of the Dropbox-relative one.
                filePath = DownloadModify(_task)
            Else                            '변환할 파일 없이 다운로드
                ' FileStream with FileMode.Create does not make folders, so the book folder is
                ' created here first.
                If Directory.Exists(CBizCom.DEFAULT_PATH & directoryPath) Then

                Else
                    Directory.CreateDirectory(CBizCom.DEFAULT_PATH & directoryPath)
                End If
            End If
        Else
            ' Only the file name is kept, so a file outside a .lol2 folder lands at the top of
            ' DEFAULT_PATH whatever its Dropbox folder was.
            filePath = CBizCom.DEFAULT_PATH & "\" & Path.GetFileName(_task.Result.Metadata.Path)
        End If

        Try
            ' FileMode.Create replaces any existing local copy with the server bytes.
            Using newFile As New FileStream(filePath, FileMode.Create)
                newFile.Write(_task.Result.Content, 0, _task.Result.Content.Length)
                newFile.Close()
            End Using
        Catch ex As Exception
            CBizCom.PNFMsgBox("downloadcallback : " & ex.Message, MsgBoxStyle.SystemModal)
            Return False
        End Try

        ' A stop recorded by another continuation while this file was being written ends the
        ' callback here, after the write, so the info handling below is skipped.
        If bDropBoxStop = 2 Then
            bResetDownload.Set()
            bDropBoxError = True
            Return False
        End If

        Dim zip As ComponentAce.Compression.ZipForge.ZipForge = New ComponentAce.Compression.ZipForge.ZipForge()

        ' Only info.lol is opened as a zip; every other downloaded file is stored as received.
        If File.Exists(filePath.Replace("/", "\")) And Path.GetFileName(_task.Result.Metadata.Path).Equals("info.lol") Then
            Try
                zip.FileName = filePath.Replace("/", "\")
                zip.UnicodeFilenames = True
                zip.Zip64Mode = ComponentAce.Compression.Archiver.Zip64Mode.Always
                zip.OpenArchive(System.IO.FileMode.Open)

                ' E.g. DEFAULT_PATH\abc.lol2\info.lol is unpacked into DEFAULT_PATH\abc.lol2\info,
                ' which is removed again once the book name has been read.
                zip.BaseDir = System.IO.Path.GetDirectoryName(zip.FileName) & "\info"
                zip.ExtractFiles("*.*")

                zip.CloseArchive()
            Catch ex As ComponentAce.Compression.Archiver.ArchiverException
                zip.CloseArchive()
                CBizCom.PNFMsgBox(CBizCom.PSMGetString(1047), MsgBoxStyle.SystemModal)
                Return False
            End Try

            ' The entry named info inside the unpacked folder is parsed; an exception there,
            ' including a missing BookName key, makes the callback return False.
            Dim strInfo As String = System.IO.Path.GetDirectoryName(filePath.Replace("/", "\")) & "\info\info"
            Dim bookName As String = String.Empty

            Try
                Dim _infoDic = Module1.MakeDictionaryFromInfo(strInfo)
                bookName = _infoDic("BookName").ToString
            Catch ex As Exception
                Return False
            End Try

            ' The loading form can be absent; the name is then not shown.
            If Not frmMDI.m_frmLoading2 Is Nothing Then
                frmMDI.m_frmLoading2.UpdateBookName(bookName)
            End If
            ' The recursive delete removes only the temporary info folder; the downloaded info.lol
            ' itself stays on disk.
            Directory.Delete(System.IO.Path.GetDirectoryName(strInfo), True)
        End If

        Return True
    End Function

    '-----------------------------------------------------------------
    '   FileDownLoadAction : 기존 사용자일 경우 Miralix 하부 폴더에 파일 다운로드 
    '------------------------------------------------------------------
    Private Sub FileDownLoadAction(ByVal _task As Tasks.Task(Of DropboxFile))
        ' Continuation for downloads of existing books and for DownloadFailList retries. It holds
        ' downLoadSync for its whole run, so increments of nFileCount and the completion test from
        ' these continuations do not interleave.
        SyncLock downLoadSync
            ' A Nothing task makes Wait throw a NullReferenceException and a faulted task makes
            ' Wait rethrow its exception; both land in the Catch, which sets the same stop state
            ' as the Try and releases the waiting thread.
            If _task Is Nothing OrElse _task.Status = Tasks.TaskStatus.Faulted OrElse bDropBoxStop = 2 Then
                Try
                    _task.Wait()
                    bDropBoxStop = 2
                    bResetDownload.Set()
                    bDropBoxError = True
                    Return
                Catch ex As Exception
                    Console.WriteLine("FileDown error = " & ex.Message)
                    bDropBoxStop = 2
                    bResetDownload.Set()
                    bDropBoxError = True
                    Return
                End Try
            End If

            Try
                ' Wait rethrows a failure that Status did not show, such as a cancelled task,
                ' before Result is read.
                _task.Wait()
            Catch ex As Exception
                Console.WriteLine("Download task wait error = " & ex.Message)
                bDropBoxStop = 2
                bResetDownload.Set()
                bDropBoxError = True
                Return
            End Try

            ' Files are written only while the sync is still running; with any other value that is
            ' not 2, such as 1, the file is skipped but still counted so the batch can finish.
            If bDropBoxStop = -1 Then
                If DownLoadcallback(_task) = False Then
                    bDropBoxStop = 2
                    bResetDownload.Set()
                    bDropBoxError = True
                    Return
                End If
            End If

            nFileCount = nFileCount + 1

            ' info.lol does not advance the book progress bar; only the other files do.
            If _task.Result.Metadata.Path.Contains("info.lol") = False Then
                If Not frmMDI.m_frmLoading2 Is Nothing Then
                    frmMDI.m_frmLoading2.UpdateBookProgress()
                End If
            End If

            ' The total depends on the mode flag: with bDropboxNew set and m_Dropboxfile holding 5
            ' entries, the fifth counted continuation sets bResetDownload.
            If (bDropboxOld AndAlso nFileCount = m_DropboxOldfile.Count) Or (bDropboxNew AndAlso nFileCount = m_Dropboxfile.Count) Or (bDropboxModify AndAlso nFileCount = ModifyDownload) Then
                bResetDownload.Set()
            End If
        End SyncLock
    End Sub

    '-----------------------------------------------------------------
    '   NewBookDownLoadAction : 최초 사용자일 경우 Miralix 하부 폴더에 파일 다운로드 
    '------------------------------------------------------------------
    Private Sub NewBookDownLoadAction(ByVal _task As Tasks.Task(Of DropboxFile))
        ' Continuation for books new to this machine. Unlike FileDownLoadAction, a failed Wait
        ' only releases the waiting thread without marking an error, a missing loading form stops
        ' the sync, and the batch ends when nFileCount equals newDownload.
        SyncLock newdownLoadSync
            If _task Is Nothing OrElse _task.Status = Tasks.TaskStatus.Faulted OrElse bDropBoxStop = 2 Then
                Try
                    _task.Wait()
                    bDropBoxStop = 2
                    bResetDownload.Set()
                    bDropBoxError = True
                    Return
                Catch ex As Exception
                    Console.WriteLine("New book down error = " & ex.Message)
                    bDropBoxStop = 2
                    bResetDownload.Set()
                    bDropBoxError = True
                    Return
                End Try
            End If

            Try
                _task.Wait()
            Catch ex As Exception
                Console.WriteLine("newDownload task wait error = " & ex.Message)
                bResetDownload.Set()
                Return
            End Try

            If bDropBoxStop = -1 Then
                If DownLoadcallback(_task) = False Then
                    bDropBoxStop = 2
                    bResetDownload.Set()
                    bDropBoxError = True
                    Return
                End If
            End If

            nFileCount = nFileCount + 1
            ' The ElseIf runs whenever the loading form is Nothing, for info.lol too, and treats
            ' that as an error; an info.lol with the form present goes on without a progress
            ' update.
            If _task.Result.Metadata.Path.Contains("info.lol") = False AndAlso Not frmMDI.m_frmLoading2 Is Nothing Then
                frmMDI.m_frmLoading2.UpdateBookProgress()
            ElseIf frmMDI.m_frmLoading2 Is Nothing Then
                Console.WriteLine("NewBookDown : 뭔가 남")
                bDropBoxStop = 2
                bResetDownload.Set()
                bDropBoxError = True
                Return
            End If

            If nFileCount = newDownload Then
                bResetDownload.Set()
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Continuation for conflict downloads queued by conflictBookDownload. Unlike the other
    ''' continuations it stops on any bDropBoxStop value other than -1. It writes the file at its
    ''' Dropbox-relative place under DEFAULT_PATH and then stamps the server revision into the file
    ''' table: every row of the book for info.lol, the first matching sheet row otherwise.
    ''' </summary>
    Private Sub ConflictFileDownLoadAction(ByVal _task As Tasks.Task(Of DropboxFile))
        SyncLock ConflictSync
            Console.WriteLine("ConflictFileDownLoadAction ==========")
            If _task Is Nothing OrElse _task.Status = Tasks.TaskStatus.Faulted OrElse bDropBoxStop <> -1 Then

                Try
                    _task.Wait()
                    bDropBoxStop = 2
                    bResetDownload.Set()
                    bDropBoxError = True
                    Return
                Catch ex As Exception
                    Console.WriteLine("conflict error = " & ex.Message)
                    bDropBoxStop = 2
                    bResetDownload.Set()
                    bDropBoxError = True
                    Return
                End Try
            End If

            Try
                _task.Wait()
            Catch ex As Exception
                ' A failed Wait here releases the waiting thread without changing bDropBoxStop or
                ' bDropBoxError.
                Console.WriteLine("conflict task wait error = " & ex.Message)
                bResetDownload.Set()
                Return
            End Try


            ' For "/abc.lol2/s1.lol" this gives "abc.lol2" and the book id "abc".
            Dim _filePath As String = Path.GetDirectoryName(_task.Result.Metadata.Path).Substring(1)
            Dim _bookId As String = _filePath.Replace(".lol2", "")

            Console.WriteLine("ConflictFileDownLoadAction ==========filePath={0} revision={1}", _filePath, _task.Result.Metadata.Revision)

            ' A failed write stops the sync and releases the waiting thread before any row is
            ' updated.
            Dim filePath As String = CBizCom.DEFAULT_PATH & "\" & _task.Result.Metadata.Path.Substring(1)
            Try
                Using newFile As New FileStream(filePath.Replace("/", "\"), FileMode.Create)
                    newFile.Write(_task.Result.Content, 0, _task.Result.Content.Length)
                    newFile.Close()
                End Using
            Catch ex As Exception
                Console.WriteLine("Wrong path : " & ex.Message)
                bDropBoxStop = 2
                bResetDownload.Set()
                bDropBoxError = True
                Return
            End Try

            If Path.GetFileName(_task.Result.Metadata.Path).Contains("info.lol") Then
                Dim bookTable As DataTable = SqliteHelper.SelectFileTableToBookID(_bookId)
                If Not bookTable Is Nothing AndAlso bookTable.Rows.Count <> 0 Then
                    For Each r As DataRow In bookTable.Rows
                        ' Every row of the book gets the server revision and has its modify flag
                        ' cleared. This happens after the file is written.
                        r("BookModify") = False
                        r("BookRevision") = _task.Result.Metadata.Revision
                    Next
                    SqliteHelper.InsertFileTable(bookTable)
                End If
            Else
                ' Sheet rows are looked up by file name alone, e.g. "s1" for "/abc.lol2/s1.lol",
                ' and only the first returned row is updated.
                Dim sheetId As String = Path.GetFileNameWithoutExtension(_task.Result.Metadata.Path)
                Dim sheetTable As DataTable = SqliteHelper.SelectFileTableToWorkSheetID(sheetId)
                If Not sheetTable Is Nothing AndAlso sheetTable.Rows.Count > 0 Then
                    sheetTable.Rows(0)("WorkSheetModify") = False
                    sheetTable.Rows(0)("WorkSheetRevision") = _task.Result.Metadata.Revision
                    SqliteHelper.InsertFileTable(sheetTable)
                End If
            End If

            nFileCount = nFileCount + 1

            ' The +1 counts the single info.lol that conflictBookDownload queues in addition to
            ' the sheet files.
            If nFileCount = conflictList.Count + 1 Then
                bResetDownload.Set()
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Continuation for DownLoadCloudFigure. It ignores bDropBoxStop and replaces the whole
    ''' DEFAULT_PATH\Cloud folder with a single Figure.lol. After a task that is neither Nothing nor
    ''' faulted it ends the loading bar and sets bResetDownload even when saving failed; a faulted
    ''' or Nothing task instead records an error.
    ''' </summary>
    Private Sub CloudFileDownLoadAction(ByVal _task As Tasks.Task(Of DropboxFile))
        SyncLock cloudDownSync
            If _task Is Nothing OrElse _task.Status = Tasks.TaskStatus.Faulted Then
                Try
                    _task.Wait()
                    bDropBoxStop = 2
                    bResetDownload.Set()
                    bDropBoxError = True
                    Return
                Catch ex As Exception
                    Console.WriteLine("Cloud file down error = " & ex.Message)
                    bDropBoxStop = 2
                    bResetDownload.Set()
                    bDropBoxError = True
                    Return
                End Try
            End If

            Try
                ' Deleting and recreating the folder leaves no files from an earlier download
                ' beside the new Figure.lol.
                Dim tmpFile As String = CBizCom.DEFAULT_PATH & "\Cloud"
                If Directory.Exists(tmpFile) Then
                    Directory.Delete(tmpFile, True)
                End If
                Directory.CreateDirectory(tmpFile)
                Using newFile As New FileStream(tmpFile & "\Figure.lol", FileMode.Create)
                    newFile.Write(_task.Result.Content, 0, _task.Result.Content.Length)
                    newFile.Close()
                End Using
            Catch ex As Exception
                Console.WriteLine("Cloud file save error = " & ex.Message)
                ' A save failure only sets bDropBoxError; DownLoadCloudFigure sets bDropBoxStop to
                ' 1 after the wait.
                bDropBoxError = True
            End Try

            frmMDI.LoadingProcessBarEnd(False)

            bResetDownload.Set()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Clears all three mode flags and, when switch is True, sets just the one matching
    ''' bDropboxState; with switch False every flag stays cleared, so FileDownLoadAction's
    ''' completion test can no longer match.
    ''' </summary>
    Public Sub DownLoadStateChange(ByVal bDropboxState As DownLoadState, ByVal switch As Boolean)
        bDropboxOld = False
        bDropboxNew = False
        bDropboxModify = False

        If switch Then
            Select Case bDropboxState
                Case DownLoadState.Convert
                    bDropboxOld = True
                Case DownLoadState.NewFile
                    bDropboxNew = True
                Case DownLoadState.Modify
                    bDropboxModify = True
            End Select
        End If
    End Sub

    '다운로드 실패한 파일목록을 다시 다운로드
    Public Function DownloadFailList(ByVal bDropboxState As DownLoadState) As Boolean
        ' Retries FailList through FileDownLoadAction; the mode flag is set before each round so
        ' that continuation's completion test applies, and cleared after the wait.
        Dim count As Integer = 0
        Dim downLoadFile As Action(Of Tasks.Task(Of DropboxFile)) = AddressOf FileDownLoadAction
        ' Runs three rounds at most. Each round snapshots FailList and clears it, so only entries
        ' added during that round are tried again. The result is False only when entries are
        ' still left after the last round.
        While ((FailList.Count > 0) And (count < 3))
            ' ToArray copies the entries so FailList can be cleared and refilled by failures while
            ' this round's downloads run.
            Dim downloadTempList As String() = FailList.ToArray
            FailList.Clear()
            DownLoadStateChange(bDropboxState, True)
            For Each file As String In downloadTempList
                dropbox.DownloadFileAsync(file).ContinueWith(downLoadFile)
            Next

            ' Blocks until a continuation sets bResetDownload; the event and nFileCount are reset
            ' before the next round so its count starts from zero.
            bResetDownload.WaitOne()
            nFileCount = 0
            bResetDownload.Reset()
            count = count + 1

            DownLoadStateChange(bDropboxState, False)
        End While
        If FailList.Count > 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    '업로드 실패한 파일을 3번 까지 다시 업로드 시도
    Public Function UploadFailList() As Boolean
        ' Same retry pattern as DownloadFailList, but each path is uploaded through upLoadAction
        ' from DEFAULT_PATH joined with that path, e.g. "/abc.lol2/s1.lol" is read from
        ' DEFAULT_PATH & "/abc.lol2/s1.lol", and no mode flag is set.
        Dim count As Integer = 0
        Dim uploadFile As Action(Of Tasks.Task(Of Entry)) = AddressOf upLoadAction
        While ((FailList.Count > 0) And (count < 3))
            Dim uploadTempList As String() = FailList.ToArray
            FailList.Clear()
            For Each file As String In uploadTempList
                dropbox.UploadFileAsync(New FileResource(CBizCom.DEFAULT_PATH + file), file, True, Nothing, CancellationToken.None).ContinueWith(uploadFile)
            Next
            bResetDownload.WaitOne()
            nFileCount = 0
            bResetDownload.Reset()
            count = count + 1
        End While

        If FailList.Count > 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    '구버전 사용자
    Public Sub Download_Old_Book()
        ' Old-layout books: after a notice and a reset of the loading bar, CompareRS queues the
        ' files, this thread waits for bResetDownload, and only after that batch has ended does
        ' ConverterDownloadFile run.
        If m_DropboxOldfile.Count > 0 Then
            bDropboxOld = True
            CBizCom.PNFMsgBox(CBizCom.PSMGetString(1160))
            frmMDI.DropChangeLoadingMaxValue(CBizCom.PSMGetString(1190), 0, UserName)
            CompareRS(m_DropboxOldfile, DownControl.DownLoad.Convert)

            bResetDownload.WaitOne()
            ' The count, the flag and the event are cleared before conversion so later batches
            ' start from zero.
            nFileCount = 0
            bDropboxOld = False
            bResetDownload.Reset()
            ConverterDownloadFile()
        End If
    End Sub

    '최초 사용자
    Public Sub Download_New_Book()
        ' bDropboxNew is set only while CompareRS runs; no wait on bResetDownload happens in this
        ' method.
        If m_Dropboxfile.Count > 0 Then
            bDropboxNew = True
            CompareRS(m_Dropboxfile, DownControl.DownLoad.NewFile)
            bDropboxNew = False
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as Download_New_Book for modified books, with the loading bar reset first and
    ''' bDropboxModify set only for the CompareRS call.
    ''' </summary>
    Public Sub Download_Modify_Book()
        If m_DropboxModify.Count > 0 Then
            bDropboxModify = True
            frmMDI.DropChangeLoadingMaxValue(CBizCom.PSMGetString(1122), 0, String.Empty)
            CompareRS(m_DropboxModify, DownControl.DownLoad.Modify)
            bDropboxModify = False
        End If
    End Sub

    ''' <summary>
    ''' Returns True only while bDropBoxStop is -1; any other value is turned into 1 and the process
    ''' is ended through EndDropBoxProcess, so the caller must not go on.
    ''' </summary>
    Private Function CheckDropBoxStop() As Boolean
        If bDropBoxStop = -1 Then
            Return True
        Else
            bDropBoxStop = 1
            EndDropBoxProcess()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Full sync run. It resets the loading bar, the count and newLocalFile, fetches the Dropbox
    ''' listing, then runs new-book downloads, modified-book downloads, local page deletion, content
    ''' upload, PDF upload and the modify update in that order. Each stage runs only if
    ''' CheckDropBoxStop still sees -1, so a failure in one stage skips every later one and ends the
    ''' process once.
    ''' </summary>
    Public Sub downLoadFileContent()
        frmMDI.DropChangeLoadingMaxValue(CBizCom.PSMGetString(1122), 0, String.Empty)
        frmMDI.DropChangeDownLoadingAnimation()
        ' -1 must be set before any stage, since the continuations and CheckDropBoxStop treat it
        ' as the running state.
        bDropBoxStop = -1
        nFileCount = 0
        newLocalFile.Clear()
        If Not GetFileListInDropBox() Then
            bDropBoxStop = 2
        End If

        Console.WriteLine("downLoadFileContent Download_New_Book")
        If CheckDropBoxStop() Then
            Download_New_Book()
            Console.WriteLine("downLoadFileContent Download_Modify_Book")
            If CheckDropBoxStop() Then
                Download_Modify_Book()
                Console.WriteLine("downLoadFileContent DeleteLocalPage")
                If CheckDropBoxStop() Then
                    DeleteLocalPage()
                    Console.WriteLine("downLoadFileContent uploadContentToDropbox")
                    If CheckDropBoxStop() Then
                        uploadContentToDropbox()
                        Console.WriteLine("downLoadFileContent uploadPDFToDropbox")
                        If CheckDropBoxStop() Then
                            uploadPDFToDropbox()
                            Console.WriteLine("downLoadFileContent UpdateBookModify")
                            If CheckDropBoxStop() Then
                                UpdateBookModify()
                                Console.WriteLine("downLoadFileContent EndDropBoxProcess")
                                EndDropBoxProcess()
                                ' bDropBoxQuit is cleared only when every stage ran.
                                bDropBoxQuit = False
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' SqliteHelper.UpdateFileTableToBookModify runs only when bDropBoxError is False; after any
    ''' recorded error the table is left as it was.
    ''' </summary>
    Public Sub UpdateBookModify()
        If bDropBoxError Then

        Else
            SqliteHelper.UpdateFileTableToBookModify()
        End If

    End Sub

    ''' <summary>
    ''' Blocks the calling thread until CloudFileDownLoadAction has run, then resets the event and
    ''' sets bDropBoxStop to 1.
    ''' </summary>
    Public Sub DownLoadCloudFigure()
        Dim cloudDownLoad As Action(Of Tasks.Task(Of DropboxFile)) = AddressOf CloudFileDownLoadAction
        dropbox.DownloadFileAsync("/Cloud/Figure.lol").ContinueWith(cloudDownLoad)
        bResetDownload.WaitOne()
        bResetDownload.Reset()
        bDropBoxStop = 1
    End Sub

    ''' <summary>
    ''' Chooses where a file of an existing book is saved and updates its rows. The book's first
    ''' stored row gives the folder: with FilePath "\Books\abc.lol" and Dropbox path
    ''' "/abc.lol2/s1.lol" the result is DEFAULT_PATH\Books\abc.lol2\s1.lol. The book must have at
    ''' least one row, since Rows(0) is read without a check.
    ''' </summary>
    Private Function DownloadModify(ByVal _task As Tasks.Task(Of DropboxFile)) As String
        Console.WriteLine("DownloadModify _task.Result.Metadata.Path={0}", _task.Result.Metadata.Path)
        Dim bookId As String = Path.GetDirectoryName(_task.Result.Metadata.Path).Substring(1).Replace(".lol2", "")
        Dim bookTable As DataTable = SqliteHelper.SelectFileTableToBookID(bookId)
        Dim bookPath As String = Path.GetDirectoryName(bookTable.Rows(0).Item("FilePath").ToString) & System.IO.Path.GetDirectoryName(_task.Result.Metadata.Path)

        Dim filePath As String = CBizCom.DEFAULT_PATH & bookPath & "\" & System.IO.Path.GetFileName(_task.Result.Metadata.Path)
        ' info.lol only updates the book revision; any other file is a sheet whose row is updated
        ' or, when missing, created.
        If _task.Result.Metadata.Path.Contains("info.lol") Then
            SqliteHelper.UpdateFileTableRevision(bookId, _task.Result.Metadata.Revision)
        Else
            Dim sheetId As String = Path.GetFileName(_task.Result.Metadata.Path).Replace(".lol", "")
            Dim sheetTable As DataTable = SqliteHelper.SelectFileTableToWorkSheetID(bookId, sheetId)
            If Not sheetTable Is Nothing AndAlso sheetTable.Rows.Count <> 0 Then
                sheetTable.Rows(0)("WorkSheetModify") = False
                sheetTable.Rows(0)("WorkSheetRevision") = _task.Result.Metadata.Revision
            Else
                ' A missing sheet row is made by copying the book's first row and replacing its
                ' sheet id, modify flag and revision, so the new row keeps the book's other
                ' columns.
                sheetTable = bookTable.Clone()
                sheetTable.ImportRow(bookTable.Rows(0))
                sheetTable.Rows(0)("WorkSheetId") = sheetId
                sheetTable.Rows(0)("WorkSheetModify") = False
                sheetTable.Rows(0)("WorkSheetRevision") = _task.Result.Metadata.Revision
            End If
            SqliteHelper.InsertFileTable(sheetTable)
        End If

        Return filePath
    End Function

    ''' <summary>
    ''' Handles conflicting sheet files of one book. The first entry that has a table row names the
    ''' local book archive, which ExtractBook unpacks; after ConflictFileMoveByWorkSheet, each entry
    ''' with a row is queued to ConflictFileDownLoadAction, preceded once by the book's info.lol. It
    ''' then waits for bResetDownload and returns True only when bDropBoxStop is neither 1 nor 2.
    ''' </summary>
    Public Function conflictBookDownload(ByVal _file As List(Of Entry)) As Boolean
        Dim _bookEntry As String = String.Empty
        Dim _bookName As String = String.Empty
        Dim _bookId As String
        Dim _workSheetId As String = String.Empty
        Dim _conflictLoad As Action(Of Tasks.Task(Of DropboxFile)) = AddressOf ConflictFileDownLoadAction

        ' bModifyInfo starts True so the first matched entry below triggers extraction; it is set
        ' True again at the end for the next call.
        bModifyInfo = True
        For Each data As Entry In _file

            _bookEntry = data.Path.Substring(1).Replace("/", "\")
            Console.WriteLine("conflictBookDownload _bookentry={0}", _bookEntry)

            ' _bookId keeps the value from the last entry examined, which after Exit For is the
            ' entry that matched.
            _bookId = Path.GetDirectoryName(_bookEntry).Replace(".lol2", "")
            Dim _fileTable As DataTable = SqliteHelper.SelectFileTableToWorkSheetID(System.IO.Path.GetFileNameWithoutExtension(_bookEntry))

            If Not _fileTable Is Nothing AndAlso _fileTable.Rows.Count <> 0 Then
                _bookName = _fileTable.Rows(0)("FilePath").ToString.Substring(1)
                _workSheetId = _fileTable.Rows(0)("WorkSheetID").ToString

                If bModifyInfo Then
                    Console.WriteLine("conflictBookDownload ExtractBook(BookNameFile={0})", _bookName)
                    ExtractBook(_bookName)

                    Exit For
                End If
            Else

            End If

        Next

        ConflictFileMoveByWorkSheet(_bookName, _bookId, _file)
        For Each data As Entry In _file
            _bookEntry = data.Path.Substring(1).Replace("/", "\")
            Dim _fileTable As DataTable = SqliteHelper.SelectFileTableToWorkSheetID(System.IO.Path.GetFileNameWithoutExtension(_bookEntry))

            If Not _fileTable Is Nothing AndAlso _fileTable.Rows.Count <> 0 Then
                _bookName = _fileTable.Rows(0)("FilePath").ToString.Substring(1)
                _workSheetId = _fileTable.Rows(0)("WorkSheetID").ToString

                Try
                    If bModifyInfo Then
                        ' For "/abc.lol2/s1.lol" this gives "/abc.lol2/info.lol", queued once
                        ' before the first sheet so its continuation counts toward the total.
                        _bookEntry = System.IO.Path.GetDirectoryName(data.Path).Replace("\", "/") & "/info.lol"
                        dropbox.DownloadFileAsync(_bookEntry).ContinueWith(_conflictLoad)

                        bModifyInfo = False
                    End If

                    ' Once a stop is recorded no further sheet is queued and the method returns at
                    ' once, without waiting for downloads already queued.
                    If bDropBoxStop = 2 Then
                        Return False
                    End If

                    dropbox.DownloadFileAsync(data.Path).ContinueWith(_conflictLoad)
                Catch ex As Exception
                    Console.WriteLine("conflictBookDownload = " & ex.Message)
                    bDropBoxStop = 2
                    bResetDownload.Set()
                    bDropBoxError = True
                End Try
            Else
                ' An entry with no sheet row marks an error and releases the event, but the loop
                ' goes on with the remaining entries.
                bDropBoxStop = 2
                bResetDownload.Set()
                bDropBoxError = True
            End If
        Next

        ' Waits for the continuation that reaches the conflict total or reports an error, then
        ' clears the event and count for the next batch.
        bResetDownload.WaitOne()
        bResetDownload.Reset()

        nFileCount = 0

        bModifyInfo = True
        If bDropBoxStop = 1 Then
            ' For a stopped run the folder name of the first entry, e.g. "abc.lol2", is passed to
            ' CheckDropBoxProcessState; this reads _file.Item(0), so the list must not be empty
            ' here.
            CheckDropBoxProcessState(Path.GetDirectoryName(_file.Item(0).Path).Substring(1))
            Return False
        ElseIf bDropBoxStop = 2 Then
            Return False
        Else
            Return True
        End If
    End Function

    Public Sub ConflictBookToMake(ByVal bookId As String)
        CompressionConflictBook(bookId)
    End Sub

    ''' <summary>
    ''' Unpacks the archive DEFAULT_PATH\_fileName into the folder that holds it. A missing archive
    ''' does nothing; an archive error shows a message and keeps the file.
    ''' </summary>
    Public Sub ExtractBook(ByVal _fileName As String)
        If File.Exists(CBizCom.DEFAULT_PATH + "\" + _fileName) Then
            Dim zip As ComponentAce.Compression.ZipForge.ZipForge = New ComponentAce.Compression.ZipForge.ZipForge()
            Try
                zip.FileName = CBizCom.DEFAULT_PATH + "\" + _fileName
                zip.UnicodeFilenames = True
                zip.Zip64Mode = ComponentAce.Compression.Archiver.Zip64Mode.Always
                zip.OpenArchive(System.IO.FileMode.Open)

                zip.BaseDir = System.IO.Path.GetDirectoryName(CBizCom.DEFAULT_PATH + "\" + _fileName)
                zip.ExtractFiles("*.*")

                zip.CloseArchive()
            Catch ex As ComponentAce.Compression.Archiver.ArchiverException
                zip.CloseArchive()
                CBizCom.PNFMsgBox(CBizCom.PSMGetString(1047), MsgBoxStyle.SystemModal)
                Return
            End Try

            ' The archive is deleted only after extraction succeeded.
            File.Delete(CBizCom.DEFAULT_PATH + "\" + _fileName)
        End If
    End Sub

    ''' <summary>
    ''' Returns the first entry whose file name is exactly info.lol, or Nothing; with no As clause
    ''' the return type is Object.
    ''' </summary>
    Public Function FindInfoEntry(ByVal _fileEntries As List(Of Entry))
        For Each fileEntry In _fileEntries
            If Path.GetFileName(fileEntry.Path) = "info.lol" Then
                Return fileEntry
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Matches on the file name with every ".lol" removed, e.g. "s1.lol" matches WorkSheetID "s1",
    ''' and returns the first match or Nothing.
    ''' </summary>
    Public Function FindWorkSheetIDEntry(ByVal _fileEntries As List(Of Entry), ByVal WorkSheetID As String)
        For Each fileEntry In _fileEntries
            If Path.GetFileName(fileEntry.Path).Replace(".lol", "") = WorkSheetID Then
                Return fileEntry
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Unpacks _path\info.lol into _path\info and deletes neither afterwards; an archive error only
    ''' shows a message.
    ''' </summary>
    Public Sub ExtractNewBook(ByVal _path As String)
        Dim zip As ComponentAce.Compression.ZipForge.ZipForge = New ComponentAce.Compression.ZipForge.ZipForge()
        Try
            zip.FileName = _path & "\info.lol"
            zip.UnicodeFilenames = True
            zip.Zip64Mode = ComponentAce.Compression.Archiver.Zip64Mode.Always
            zip.OpenArchive(System.IO.FileMode.Open)

            zip.BaseDir = System.IO.Path.GetDirectoryName(zip.FileName) & "\info"
            zip.ExtractFiles("*.*")

            zip.CloseArchive()
        Catch ex As ComponentAce.Compression.Archiver.ArchiverException
            zip.CloseArchive()
            CBizCom.PNFMsgBox(CBizCom.PSMGetString(1047), MsgBoxStyle.SystemModal)
        End Try
    End Sub

End Class
