' Uploads local books, converted files, changed worksheets and generated PDFs to Dropbox, and
' handles the completion of a delta-page request. Each upload process walks its list book by book.
' For each book it creates a remote folder and starts uploads asynchronously, handing their
' continuations to upLoadAction or upLoadActionPDF. It then blocks on bResetUpload, the same event
' this code sets once nFileCount reaches updataCount, and after that resets both and calls
' CompressionBook. Work proceeds only while the shared bDropBoxStop is -1, and CheckDropBoxStop is
' consulted between steps; a False result from any stage ends the remaining stages.
' deltapage_Completed stores the fetched delta page or records an error, then releases
' bResetDelta.
#Region " Imports "

Imports System.Collections.Generic

Imports System.Linq

Imports System.IO



Imports System.Threading.Tasks

Imports System.Threading

Imports System.ComponentModel

Imports BizCom.CBizCom

#End Region

Partial Public Class DropBoxPanelControl
    Inherits System.Windows.Controls.UserControl
    Implements INotifyPropertyChanged
#Region " Declare Area "

    ''' <summary>
    ''' Supplies the converted-file list used as the first upload stage and the PDF export used by
    ''' both PDF processes.
    ''' </summary>
    Dim frmGr As frmGround

    ''' <summary>
    ''' Receives the entry returned by each CreateFolderAsync call and is overwritten by every
    ''' folder creation in this code.
    ''' </summary>
    Private createFolderEntry As Spring.Social.Dropbox.Api.Entry

    ''' <summary>
    ''' Zeroed before each remote delete of a worksheet marked as deleted.
    ''' </summary>
    Private nDeleteFileCount As Integer


    ''' <summary>
    ''' Signaled by deltapage_Completed on every outcome, success or failure, so a thread waiting
    ''' for the delta page is always released.
    ''' </summary>
    Private bResetDelta As ManualResetEvent

#End Region

#Region " Private Function (upload) Area "


    ''' <summary>
    ''' Runs three stages in a fixed order: converted files through UploadNewFileProcess(True),
    ''' changed sheets in uploadList, then new books. A stage that returns False ends the sub, so
    ''' the later stages do not run in that pass.
    ''' </summary>
    Public Sub uploadContentToDropbox()
        'Show animation icon on DropBox panel 
        frmMDI.DropChangeUpLoadingAnimation()

        'Convert File
        Console.WriteLine("uploadContentToDropbox convertFile count={0}", frmGr.convertFile.Count)
        If frmGr.convertFile.Count > 0 Then
            ' The maximum is first shown as zero with the status label; the process that follows
            ' sets the real count once it knows it.
            frmMDI.DropChangeLoadingMaxValue(PSMGetString(1192), 0, UserName)
            If UploadNewFileProcess(True) = False Then
                Exit Sub
            End If
            ' The list is cleared only after a successful pass, so a failed or stopped pass leaves
            ' the converted files queued.
            frmGr.convertFile.Clear()
        End If

        'Upload File
        Console.WriteLine("UploadFileProcess uploadList count={0}", uploadList.Count)
        If uploadList.Count > 0 Then
            frmMDI.DropChangeLoadingMaxValue(PSMGetString(1192), 0, UserName)
            If UploadFileProcess() = False Then
                Exit Sub
            End If
        End If

        'Upload New Book File
        Console.WriteLine("UploadNewFileProcess newLocalFile count={0}", newLocalFile.Count)
        If newLocalFile.Count > 0 Then
            frmMDI.DropChangeLoadingMaxValue(PSMGetString(1192), 0, UserName)
            If UploadNewFileProcess(False) = False Then
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' PDF counterpart of uploadContentToDropbox. Sheets in uploadList are grouped into books and
    ''' exported first, then whole new books are exported; if the first stage fails, the second is
    ''' skipped.
    ''' </summary>
    Public Sub uploadPDFToDropbox()
        'Show animation icon on DropBox panel 
        frmMDI.DropChangeUpLoadingAnimation()

        If uploadList.Count > 0 Then
            frmMDI.DropChangeLoadingMaxValue(PSMGetString(1192), 0, UserName)
            If UploadPDFProcess(uploadList) = False Then
                Exit Sub
            End If
        End If

        If newLocalFile.Count > 0 Then
            frmMDI.DropChangeLoadingMaxValue(PSMGetString(1192), 0, UserName)
            If UploadPDFProcessByNewBook(newLocalFile) = False Then
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Makes sure a remote Cloud folder exists, uploads the local Cloud\Figure.lol to
    ''' /Cloud/Figure.lol, and blocks until bResetUpload is signaled.
    ''' </summary>
    Public Sub UploadCloudFigure()
        Dim sLocalFilePath As String

        ' Either exception type from folder creation is swallowed, because an existing folder is
        ' the expected case. The upload goes ahead regardless.
        Try
            'Step1 : Create  /Cloud folder

            createFolderEntry = Me.dropbox.CreateFolderAsync("Cloud").Result
        Catch ex As Spring.Social.Dropbox.Api.DropboxApiException
        Catch ex As Exception
            Console.WriteLine("Exist the Cloud folder")
        End Try

        'Step2 : Upload figure.lol 
        sLocalFilePath = DEFAULT_PATH & "\" & "Cloud" & "\" & "Figure.lol"

        With Me
            ' Here only one response and retrieve the entry result
            Me.dropbox.UploadFileAsync(New Spring.IO.FileResource(sLocalFilePath), "/Cloud/Figure.lol", True, Nothing, CancellationToken.None).ContinueWith(AddressOf .upLoadCloudAction)
        End With

        'check status
        Me.bResetUpload.WaitOne()

        ' A ManualResetEvent stays signaled until it is reset, so it must be reset here or the
        ' next WaitOne would return at once.
        Me.bResetUpload.Reset()

        ' The stop state is set to 1 once the single figure upload has been waited for.
        bDropBoxStop = 1
    End Sub

    ''' <summary>
    ''' Uploads each book in newLocalFile, or with bConvert in the converted files, as a remote folder
    ''' named from its BookID, then compresses it locally. bConvert resets the per-book progress bar
    ''' for converted files. Returns False when stopped or on any uncaught exception.
    ''' </summary>
    Public Function UploadNewFileProcess(ByVal bConvert As Boolean) As Boolean
        Try
            Dim DropBoxPath As String
            Dim localbookPath As String
            ' The same list object is used, not a copy, so the caller's Clear of convertFile after
            ' success empties the list this loop walked.
            Dim books As List(Of String) = If(bConvert, frmGr.convertFile, Me.newLocalFile)

            DropBoxPath = String.Empty

            With Me
                'upload count = n file
                frmMDI.DropChangeLoadingMaxValue(PSMGetString(1192), books.Count, UserName)
            End With

            ' The overall bar counts the pending upload rows plus the books, for example 3 rows
            ' and 2 books give 5. With no rows, the maximum is left as it was.
            Using tbl As DataTable = SqliteHelper.SelectFileTableToUploadCount()
                If tbl.Rows.Count > 0 Then
                    frmMDI.m_frmLoading2.ProcessMaximumValue(tbl.Rows.Count + books.Count)
                End If
            End Using

            ' Counts finished books for UpdateFileCount. A book skipped by Continue For is never
            ' counted.
            Dim nIdex As Integer = 0
            ' ToArray iterates over a snapshot, so changing the list during the loop does not break
            ' the enumeration.
            For Each sLocalFilePath As String In books.ToArray

                ' Only state -1 lets a book be processed. Any other value is turned into 1 and the
                ' whole process reports False.
                If bDropBoxStop = -1 Then
                    Try

                        Dim dt As DataTable

                        ' Lookups by path prepend a backslash, so a list entry "x" is queried as
                        ' "\x".
                        dt = SqliteHelper.SelectFileTableToFilePath("\" & sLocalFilePath)

                        If dt.Rows.Count > 0 Then
                            'Show more book information
                            frmMDI.m_frmLoading2.UpdateBookName(dt.Rows(0)("BookName"))
                            ' The remote folder is the BookID plus ".lol2", for example BookID 42
                            ' gives "42.lol2". The same name is used below as the local directory
                            ' under DEFAULT_PATH.
                            DropBoxPath = dt.Rows(0)("BookID").ToString() & ".lol2"

                            ' .Result blocks until the folder call finishes. A failure, such as an
                            ' existing folder, only reaches the logging catches below, so
                            ' processing of the book continues.
                            createFolderEntry = Me.dropbox.CreateFolderAsync(DropBoxPath).Result
                        Else
                            'New file has sync to Dropbox
                            PNFMsgBox(PSMGetString(1157) & vbLf & PSMGetString(1158))
                            ' A book with no table row is skipped after the message, without
                            ' extraction, upload, compression or a progress update.
                            Continue For
                        End If
                    Catch ex As Spring.Social.Dropbox.Api.DropboxApiException
                        Console.WriteLine("Exist the folder = " & DropBoxPath.ToString)
                    Catch ex As Exception
                        Console.WriteLine("Exist the folder = " & DropBoxPath.ToString)
                    End Try

                    If Not CheckDropBoxStop() Then
                        Return False
                    End If

                    ExtractBook(sLocalFilePath)

                    ' If this directory does not exist after ExtractBook, nothing is uploaded for
                    ' the book, yet it still counts as finished.
                    localbookPath = DEFAULT_PATH & "\" & DropBoxPath

                    If Directory.Exists(localbookPath) Then

                        Dim localWorkFiles() As String = System.IO.Directory.GetFiles(localbookPath)

                        ' The number of files in the folder becomes the completion target that
                        ' nFileCount must reach before bResetUpload is released.
                        Me.updataCount = localWorkFiles.Length

                        ' Converted files get a fresh per-book bar sized to this book's file
                        ' count. New books keep the overall maximum set earlier.
                        If bConvert = True Then
                            frmMDI.m_frmLoading2.ProcessMaximumValue(Me.updataCount)
                            frmMDI.m_frmLoading2.BookResetValue()
                            frmMDI.m_frmLoading2.ResetValue()
                        End If

                        frmMDI.DropChangeBookLoadingMaxValue(Me.updataCount)

                        If Not CheckDropBoxStop() Then
                            Return False
                        End If

                        ' Every file is uploaded under the same name into the book's remote
                        ' folder, for example "/42.lol2/info.lol". The uploads are only started
                        ' here; their completion is tracked through upLoadAction.
                        For Each sModifyFilePath As String In localWorkFiles
                            Dim sModifyName As String
                            sModifyName = System.IO.Path.GetFileName(sModifyFilePath)

                            Dim updateFileName As String = "/" & DropBoxPath & "/" & sModifyName

                            With Me
                                ' Here only one response and retrieve the entry result
                                .dropbox.UploadFileAsync(New Spring.IO.FileResource(sModifyFilePath), updateFileName, True, Nothing, CancellationToken.None).ContinueWith(AddressOf .upLoadAction)
                            End With
                        Next

                        'check status
                        Me.bResetUpload.WaitOne()

                        ' After the wait above returns, zeroing the counter and resetting the
                        ' event prepare both for the next book, so the next WaitOne blocks again.
                        Me.nFileCount = 0
                        Me.bResetUpload.Reset()

                        ' The book is compressed only after all of its uploads are complete.
                        CompressionBook(DropBoxPath)
                    End If
                Else
                    bDropBoxStop = 1
                    Return False
                End If

                nIdex += 1

                frmMDI.m_frmLoading2.UpdateFileCount(nIdex)

                If Not CheckDropBoxStop() Then
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            ConsoleWriteLineErr("UploadNewFileProcess {0}", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Groups uploadList into books with FileSortForBook2. For each book, it uploads the book's
    ''' info.lol once, uploads every sheet not marked deleted, and deletes the remote copy of
    ''' deleted sheets. It then waits for the book's count and compresses the book. It returns False
    ''' when stopped or on any exception.
    ''' </summary>
    Public Function UploadFileProcess() As Boolean
        Dim DirPath As String
        Dim nIndex As Integer
        Dim targetList As Dictionary(Of String, List(Of String))

        Try
            DirPath = String.Empty

            nIndex = 0
            targetList = FileSortForBook2(Me.uploadList)
            ' True means the current book's info.lol has not been sent yet. It is cleared after
            ' the first sheet that has a row and restored after each book.
            bModifyInfo = True

            'upload count = book count
            frmMDI.DropChangeLoadingMaxValue(PSMGetString(1192), targetList.Count, UserName)

            'set progress bar total count
            frmMDI.m_frmLoading2.ProcessMaximumValue(Me.uploadList.Count)

            For Each o As Object In targetList.Keys
                If bDropBoxStop = -1 Then
                    If Not CheckDropBoxStop() Then
                        Return False
                    End If

                    'reset the counting
                    Me.updataCount = targetList(o).Count + 1
                    ' The target is the number of sheets plus one for info.lol, so 3 sheets give a
                    ' target of 4 while the book bar shows 3.
                    frmMDI.DropChangeBookLoadingMaxValue(Me.updataCount - 1)
                    Me.nFileCount = 0

                    For Each targetSheet As String In targetList(o)

                        If bDropBoxStop = -1 Then
                            Console.WriteLine("Dropbox Loading ----------------targetSheet = {0}", targetSheet)

                            Dim dt As DataTable
                            ' The worksheet ID is the file name without extension, so a sheet path
                            ' ending in "7.lol" is looked up as "7".
                            dt = SqliteHelper.SelectFileTableToWorkSheetID(System.IO.Path.GetFileNameWithoutExtension(targetSheet))

                            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                                Dim bookID As String
                                Dim bookName As String
                                Dim bookPath As String

                                bookID = dt.Rows(0)("BookID")
                                bookName = dt.Rows(0)("BookName")
                                ' The stored FilePath starts with a one-character prefix that is
                                ' dropped here, matching the backslash that path lookups prepend.
                                bookPath = dt.Rows(0)("FilePath").ToString.Substring(1)
                                'Show more book information
                                frmMDI.m_frmLoading2.UpdateBookName(bookName)

                                DirPath = bookID & ".lol2"

                                If bModifyInfo Then
                                    ExtractBook(bookPath)

                                    Dim sModifyFilePath As String

                                    ' info.lol is taken from the same directory as the sheet.
                                    ' Locally it is read under DEFAULT_PATH with backslashes, and
                                    ' remotely it is written with forward slashes.
                                    sModifyFilePath = Path.GetDirectoryName(targetSheet) & "\" & "info.lol"

                                    Try
                                        ' These catches see only errors thrown while starting the
                                        ' upload. A failure of the upload itself reaches
                                        ' upLoadAction through the continuation.
                                        Me.dropbox.UploadFileAsync(New Spring.IO.FileResource(DEFAULT_PATH & sModifyFilePath.Replace("/", "\")), sModifyFilePath.Replace("\", "/"), True, Nothing, CancellationToken.None).ContinueWith(AddressOf upLoadAction)

                                    Catch ex As Spring.Social.Dropbox.Api.DropboxApiException
                                        MsgBoxx(ex.Message, MsgBoxStyle.OkOnly, "")
                                    Catch ex As Exception
                                        MsgBoxx(ex.Message, MsgBoxStyle.OkOnly, "")
                                    End Try

                                    ' Later sheets of the same book skip this block, so info.lol
                                    ' is sent only once per book.
                                    bModifyInfo = False
                                End If

                                'Except the Deleted WorkSheet
                                If dt.Rows(0)("WorkSheetDelete").ToString.Equals("False") Or String.IsNullOrEmpty(dt.Rows(0)("WorkSheetDelete").ToString) Then
                                    Try
                                        Me.dropbox.UploadFileAsync(New Spring.IO.FileResource(DEFAULT_PATH & targetSheet.Replace("/", "\")), targetSheet, True, Nothing, CancellationToken.None).ContinueWith(AddressOf upLoadAction)
                                    Catch ex As Spring.Social.Dropbox.Api.DropboxApiException
                                        MsgBoxx(ex.Message, MsgBoxStyle.OkOnly, "")
                                    Catch ex As Exception
                                        MsgBoxx(ex.Message, MsgBoxStyle.OkOnly, "")
                                    End Try
                                Else
                                    Me.nDeleteFileCount = 0
                                    Me.DropBoxDeleteList.Clear()
                                    ' The remote copy is addressed as "/<BookID>.lol2/<worksheet
                                    ' ID>.lol" and removed by DeleteDropBoxFile through a one-item
                                    ' delete list.
                                    Me.DropBoxDeleteList.Add("/" & bookID & ".lol2/" & Path.GetFileNameWithoutExtension(targetSheet) & ".lol")

                                    DeleteDropBoxFile()

                                    'Note : add to check update file count for fix the bug of the delete workSheet.
                                    Me.nFileCount += 1
                                    If Not frmMDI.m_frmLoading2 Is Nothing Then
                                        frmMDI.m_frmLoading2.UpdateBookProgress()
                                    End If
                                    frmMDI.DropChangeLoadingCount()
                                    ' A deleted sheet has no upload callback to count it, so when
                                    ' this deletion reaches the target, the event has to be set
                                    ' here.
                                    If Me.updataCount = nFileCount Then
                                        bResetUpload.Set()
                                    End If
                                End If
                            Else
                                ' A sheet with no row is not uploaded, so it leaves the book's count.
                                Me.updataCount -= 1
                            End If

                            If Not CheckDropBoxStop() Then
                                Return False
                            End If
                        Else
                            bDropBoxStop = 1
                            Return False
                        End If
                    Next

                    ' Waits only when the book's upload began (its info.lol was sent) and its count
                    ' is not yet reached, then resets state for the next book.
                    If Me.updataCount <> Me.nFileCount AndAlso Not bModifyInfo Then
                        'check status
                        Me.bResetUpload.WaitOne()
                    End If

                    ' Prepares the counter, the event and the info flag for the next book.
                    Me.nFileCount = 0
                    Me.bResetUpload.Reset()
                    bModifyInfo = True

                    ' DirPath holds the folder of the last sheet in this book that had a row.
                    CompressionBook(DirPath)
                    nIndex += 1
                    frmMDI.m_frmLoading2.UpdateFileCount(nIndex)
                Else
                    bDropBoxStop = 1
                    Return False
                End If

                If Not CheckDropBoxStop() Then
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            ' Any exception ends the whole pass with False, without a message.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' For each book group in targetList, exports the whole book once as a PDF and uploads it to
    ''' /pdf, using the first sheet that has a table row. It then waits for the upload count and
    ''' calls CompressionBook with "pdf".
    ''' </summary>
    Public Function UploadPDFProcess(ByVal targetList As List(Of String)) As Boolean
        Dim DirPath As String
        Dim nIndex As Integer
        Dim targetList2 As Dictionary(Of String, List(Of String))

        Try
            DirPath = String.Empty

            nIndex = 0
            targetList2 = FileSortForBook2(targetList)

            bModifyInfo = True

            'upload count = book count
            frmMDI.DropChangeLoadingMaxValue(PSMGetString(1192), targetList2.Count, UserName)

            'set progress bar total count
            frmMDI.m_frmLoading2.ProcessMaximumValue(targetList.Count)

            For Each key In targetList2.Keys
                If bDropBoxStop = -1 Then
                    If Not CheckDropBoxStop() Then
                        Return False
                    End If

                    'reset the counting
                    Me.updataCount = targetList2(key).Count + 1
                    ' The target is the sheet count plus one, but once a row is found a single PDF
                    ' stands for the whole book.
                    frmMDI.DropChangeBookLoadingMaxValue(Me.updataCount - 1)
                    Me.nFileCount = 0

                    For Each targetSheet As String In targetList2(key)

                        If bDropBoxStop = -1 Then
                            Console.WriteLine("Dropbox PDF ----------------targetSheet = {0}", targetSheet)

                            Dim dt As DataTable

                            dt = SqliteHelper.SelectFileTableToWorkSheetID(System.IO.Path.GetFileNameWithoutExtension(targetSheet))

                            If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                                Dim bookID As String
                                Dim bookName As String
                                Dim bookPath As String
                                Dim sPDFFilePath As String

                                bookID = dt.Rows(0)("BookID")
                                bookName = dt.Rows(0)("BookName")
                                bookPath = dt.Rows(0)("FilePath").ToString.Substring(1)
                                'Show more book information
                                frmMDI.m_frmLoading2.UpdateBookName(bookName)
                                ' With this value, CompressionBook below is called with "pdf"
                                ' rather than a book folder.
                                DirPath = "pdf"

                                Try
                                    ' Folder creation errors are ignored, because the folder
                                    ' normally already exists after the first book.
                                    createFolderEntry = Me.dropbox.CreateFolderAsync(DirPath).Result
                                Catch ex As Spring.Social.Dropbox.Api.DropboxApiException
                                Catch ex As Exception
                                End Try

                                ' The export returns the local path of the PDF it wrote. The
                                ' remote name below reuses that file name under /pdf.
                                sPDFFilePath = frmGr.SaveFileToPdfByBookPath(DEFAULT_PATH & "\" & bookPath, bookName, bookID)

                                ' Spring Dropbox Rest API
                                Try
                                    Me.dropbox.UploadFileAsync(New Spring.IO.FileResource(sPDFFilePath), "/pdf/" & Path.GetFileName(sPDFFilePath), True, Nothing, CancellationToken.None).ContinueWith(AddressOf upLoadActionPDF)

                                Catch ex As Spring.Social.Dropbox.Api.DropboxApiException
                                    MsgBoxx(ex.Message, MsgBoxStyle.OkOnly, "")
                                Catch ex As Exception
                                    MsgBoxx(ex.Message, MsgBoxStyle.OkOnly, "")
                                End Try

                                ' Marks the book as fully counted by this loop, since one PDF
                                ' covers all of its sheets.
                                nFileCount = updataCount

                                'Show upload count message
                                If Not frmMDI.m_frmLoading2 Is Nothing Then
                                    frmMDI.m_frmLoading2.UpdateBookProgress()
                                End If
                                frmMDI.DropChangeLoadingCount()

                                ' Either branch ends the inner loop after the first sheet with a
                                ' row. When the counts match, the event is set so that the wait
                                ' after the loop does not block.
                                If Me.updataCount <> Me.nFileCount Then
                                    Exit For
                                Else
                                    bResetUpload.Set()
                                    Exit For
                                End If
                            Else
                                ' A sheet with no row has no PDF to wait for, so a book none of whose
                                ' sheets has a row does not wait after the loop.
                                nFileCount = updataCount
                                If CheckDropBoxStop() = False Then
                                    Return False
                                End If
                            End If
                        Else
                            bDropBoxStop = 1
                            Return False
                        End If
                    Next

                    If Me.updataCount <> Me.nFileCount Then
                        'check status
                        Me.bResetUpload.WaitOne()
                    End If

                    Me.nFileCount = 0
                    Me.bResetUpload.Reset()
                    bModifyInfo = True

                    ' Called with "pdf", the folder used for every exported book.
                    CompressionBook(DirPath)

                    nIndex += 1
                    If Not frmMDI.m_frmLoading2 Is Nothing Then
                        frmMDI.m_frmLoading2.UpdateFileCount(nIndex)
                    End If
                Else
                    bDropBoxStop = 1
                    Return False
                End If

                If Not CheckDropBoxStop() Then
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Treats each entry of targetList as a whole new book, found by its path. It exports one PDF
    ''' per book to /pdf and waits after each book until the count is met or the event is set. It
    ''' returns False when stopped or on any exception.
    ''' </summary>
    Public Function UploadPDFProcessByNewBook(ByVal targetList As List(Of String)) As Boolean
        Dim DirPath As String
        Dim nIndex As Integer

        Try
            DirPath = String.Empty

            nIndex = 0
            bModifyInfo = True

            'upload count = book count
            frmMDI.DropChangeLoadingMaxValue(PSMGetString(1192), targetList.Count, UserName)

            'set progress bar total count
            frmMDI.m_frmLoading2.ProcessMaximumValue(targetList.Count)

            For Each sPath In targetList
                If bDropBoxStop = -1 Then
                    If Not CheckDropBoxStop() Then
                        Return False
                    End If

                    'reset the counting: one PDF a book, counted by this loop and by its upload's callback
                    Me.updataCount = 1 + 1
                    ' The book bar shows a single step, the book's one PDF.
                    frmMDI.DropChangeBookLoadingMaxValue(Me.updataCount - 1)
                    Me.nFileCount = 0

                    If bDropBoxStop = -1 Then
                        Console.WriteLine("Dropbox PDF BOOK ----------------sPath = {0}", sPath)

                        Dim dt As DataTable

                        ' As in UploadNewFileProcess, a backslash is prepended to the path before
                        ' the lookup.
                        dt = SqliteHelper.SelectFileTableToFilePath("\" & sPath)

                        If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                            Dim bookID As String
                            Dim bookName As String
                            Dim bookPath As String
                            Dim sPDFFilePath As String

                            bookID = dt.Rows(0)("BookID")
                            bookName = dt.Rows(0)("BookName")
                            bookPath = dt.Rows(0)("FilePath").ToString.Substring(1)

                            'Show more book information
                            frmMDI.m_frmLoading2.UpdateBookName(bookName)
                            DirPath = "pdf"

                            Try
                                createFolderEntry = Me.dropbox.CreateFolderAsync(DirPath).Result
                            Catch ex As Spring.Social.Dropbox.Api.DropboxApiException
                            Catch ex As Exception
                            End Try

                            sPDFFilePath = frmGr.SaveFileToPdfByBookPath(DEFAULT_PATH & "\" & bookPath, bookName, bookID)

                            ' Spring Dropbox Rest API
                            Try
                                Me.dropbox.UploadFileAsync(New Spring.IO.FileResource(sPDFFilePath), "/pdf/" & Path.GetFileName(sPDFFilePath), True, Nothing, CancellationToken.None).ContinueWith(AddressOf upLoadActionPDF)

                            Catch ex As Spring.Social.Dropbox.Api.DropboxApiException
                                MsgBoxx(ex.Message, MsgBoxStyle.OkOnly, "")
                            Catch ex As Exception
                                MsgBoxx(ex.Message, MsgBoxStyle.OkOnly, "")
                            End Try

                            ' This loop's share of the target of 2.
                            nFileCount += 1

                            'Show upload count message
                            If Not frmMDI.m_frmLoading2 Is Nothing Then
                                frmMDI.m_frmLoading2.UpdateBookProgress()
                            End If
                            frmMDI.DropChangeLoadingCount()

                            ' The event is set here only if the upload callback has already
                            ' counted; otherwise the wait below blocks until it is signaled.
                            If Me.updataCount = Me.nFileCount Then
                                bResetUpload.Set()
                            End If
                        Else
                            ' A book with no row has no PDF to wait for.
                            nFileCount = updataCount
                        End If

                        If CheckDropBoxStop() = False Then
                            Return False
                        End If
                    Else
                        bDropBoxStop = 1
                        Return False
                    End If

                    ' A book with no row already has nFileCount equal to the target and does not
                    ' wait.
                    If Me.updataCount <> Me.nFileCount Then
                        'check status
                        Me.bResetUpload.WaitOne()
                    End If

                    Me.nFileCount = 0
                    Me.bResetUpload.Reset()
                    bModifyInfo = True

                    ' Every book is compressed under the same "pdf" name.
                    CompressionBook(DirPath)

                    nIndex += 1
                    frmMDI.m_frmLoading2.UpdateFileCount(nIndex)
                Else
                    bDropBoxStop = 1
                    Return False
                End If

                If Not CheckDropBoxStop() Then
                    Return False
                End If
            Next
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#End Region

#Region "Public Function / upload"

    ''' <summary>
    ''' Continuation for a delta-page request. A null or faulted task, or a stop state already at 2,
    ''' sets the state to 2, flags an error and releases bResetDelta, and in that case any result is
    ''' discarded. Otherwise it stores the page, clears the error flag and releases the waiter.
    ''' </summary>
    Public Sub deltapage_Completed(ByVal _task As Task(Of Spring.Social.Dropbox.Api.DeltaPage))

        ' The value is 0 for a non-null task that did not fault and 1 otherwise. A canceled task
        ' gives 0 here and is caught by the Wait below.
        Dim isFaulted As Integer = If(_task IsNot Nothing AndAlso _task.Status <> TaskStatus.Faulted, 0, 1)

        If isFaulted Or bDropBoxStop = 2 Then
            Try
                bDropBoxStop = 2
                bDropBoxError = True

                bResetDelta.Set()
            Catch ex As Exception
                Console.WriteLine("delta error = " & ex.Message)
            End Try
        Else
            Try
                ' Wait rethrows the task's failure, for example a cancellation. The catch records
                ' the error and returns before Result is read.
                _task.Wait()
            Catch ex As Exception
                Console.WriteLine("delta task wait error = " & ex.Message)

                bDropBoxStop = 2
                bDropBoxError = True

                bResetDelta.Set()

                Return
            End Try
            ' The page is stored before the event is set, so the released thread finds it in
            ' place.
            deltaPage = _task.Result

            bDropBoxError = False

            bResetDelta.Set()
        End If
    End Sub
#End Region

End Class
