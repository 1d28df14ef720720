' Packs book folders under CBizCom.DEFAULT_PATH into .lol2 archives with ZipForge, refreshes book
' data, and then deletes the source folder. It also deletes a batch of Dropbox entries, runs the
' import panel's state and bound properties, and sizes the stacked collection, import and
' broadcast sections. In CompressionBook the archive is written, then DBUpdate reads the book info
' from the folder, which is still on disk. Only then is the folder removed. DeleteDropBoxFile and
' DeleteAction share nDeleteFileCount, deleteSync and the bResetDelete wait handle to know when a
' delete batch is done. Import start and stop go through InitImportChecked, ImportStopImpl and
' CheckContinue.
Imports System.IO
Imports System.ComponentModel
Imports System.Threading.Tasks
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Imports Spring.Social.Dropbox.Api
Imports System.Windows.Threading
Imports ComponentAce.Compression.ZipForge
Imports ComponentAce.Compression.Libs.SevenZip
Imports ComponentAce.Compression.Libs.ZLib
Imports System.Runtime.InteropServices
Imports System.Data.SQLite
Imports Evernote.EDAM.NoteStore
Imports Evernote.EDAM.Type
Imports Evernote.EDAM.UserStore
Imports Thrift.Transport
Imports BizCom

Partial Public Class DropBoxPanelControl
    Inherits System.Windows.Controls.UserControl
    Implements INotifyPropertyChanged

    Friend WithEvents DropBoxPanel As System.Windows.Controls.Grid

    Friend WithEvents NoteBookPanelTop_Small As System.Windows.Controls.Grid

    Friend WithEvents CollectionIcon As System.Windows.Controls.Image

    Friend WithEvents btnExpand_small As System.Windows.Controls.Button

    Friend WithEvents expand_small As System.Windows.Controls.Grid

    Friend WithEvents btnExpandImage_Small As System.Windows.Controls.Image

    Friend WithEvents NoteBookPanelTop_Big As System.Windows.Controls.Grid

    Friend WithEvents lblBrowseTitle As System.Windows.Controls.Label

    ''' <summary>
    ''' Archives a book folder into the Conflict subfolder. The archive name is the file name of the
    ''' first FilePath row for the book id (fileName without ".lol2"), or else the ini "bookName"
    ''' value plus ".lol2". For example, "abc.lol2" with FilePath "X\My Book.lol2" gives
    ''' DEFAULT_PATH\Conflict\My Book.lol2.
    ''' </summary>
    Sub CompressionBookwithConflict(ByVal fileName As String)
        Dim zipEngine As New ZipForge()


        Dim file As String = CBizCom.DEFAULT_PATH + "\" + fileName

        Try
            If Directory.Exists(file) Then
                Dim dt As DataTable = SqliteHelper.SelectFileTableToBookID(fileName.Replace(".lol2", ""))
                Dim nextFile As String = String.Empty
                If dt IsNot Nothing AndAlso dt.Rows.Count <> 0 Then
                    nextFile = System.IO.Path.GetFileName(dt.Rows(0)("FilePath").ToString())
                Else
                    nextFile = CBizCom.FileIniLoad(fileName.Replace(".lol2", ""), "bookName") & ".lol2"
                    If String.IsNullOrEmpty(nextFile) Then
                        nextFile = String.Empty
                    End If
                End If

                ' CompressionLevel None stores the entries without compressing them.
                zipEngine.CompressionLevel = ComponentAce.Compression.Archiver.CompressionLevel.None
                zipEngine.FileName = CBizCom.DEFAULT_PATH + "\Conflict\" + nextFile
                zipEngine.OpenArchive(FileMode.Create)
                zipEngine.BaseDir = System.IO.Path.GetDirectoryName(zipEngine.FileName)

                zipEngine.AddFiles(file)
                zipEngine.CloseArchive()
                ' The folder is removed only after CloseArchive returns. An ArchiverException
                ' skips this and keeps the folder, and any other exception type is not caught
                ' here.
                Directory.Delete(file, True)
            End If
        Catch ex As ComponentAce.Compression.Archiver.ArchiverException
            zipEngine.CloseArchive()
            CBizCom.ZENDERIOMsgBox(CBizCom.PSMGetString(1047), MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the conflict variant, keeps the whole FilePath value and appends it to DEFAULT_PATH,
    ''' so "\Books\b.lol2" gives DEFAULT_PATH\Books\b.lol2. The ini fallback is used only when
    ''' Miralix.ini exists; otherwise the name stays empty. No CompressionLevel is set, so
    ''' ZipForge's default applies.
    ''' </summary>
    Sub CompressionConflictBook(ByVal fileName As String)
        Dim nextFileName As String = String.Empty
        Dim dt As DataTable = SqliteHelper.SelectFileTableToBookID(fileName.Replace(".lol2", ""))
        If dt IsNot Nothing AndAlso dt.Rows.Count <> 0 Then
            nextFileName = dt.Rows(0)("FilePath").ToString()
        Else
            If System.IO.File.Exists(CBizCom.DEFAULT_PATH + "\Miralix.ini") Then
                nextFileName = "\" & CBizCom.FileIniLoad(fileName.Replace(".lol2", ""), "bookName") & ".lol2"
            End If
        End If

        Dim file As String = CBizCom.DEFAULT_PATH + "\" + fileName
        Dim zipEngine As New ZipForge()

        Try
            If Directory.Exists(file) Then
                zipEngine.FileName = CBizCom.DEFAULT_PATH + nextFileName
                zipEngine.OpenArchive(FileMode.Create)
                ' BaseDir is the folder's parent, so the path rebuilt from BaseDir and fileName is
                ' the folder itself.
                zipEngine.BaseDir = System.IO.Path.GetDirectoryName(file)

                zipEngine.AddFiles(zipEngine.BaseDir & "\" & fileName)
                zipEngine.CloseArchive()
                Directory.Delete(file, True)
            End If
        Catch ex As ComponentAce.Compression.Archiver.ArchiverException
            zipEngine.CloseArchive()
            CBizCom.ZENDERIOMsgBox(CBizCom.PSMGetString(1047), MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' Compresses a book without compression, then rebuilds its data through DBUpdate before
    ''' deleting the folder. The archive name comes from FilePath or the ini, as in
    ''' CompressionConflictBook.
    ''' </summary>
    Sub CompressionBook(ByVal fileName As String)
        Dim nextFileName As String = String.Empty
        Dim dt As DataTable = SqliteHelper.SelectFileTableToBookID(fileName.Replace(".lol2", ""))
        If dt IsNot Nothing AndAlso dt.Rows.Count <> 0 Then
            nextFileName = dt.Rows(0)("FilePath").ToString()
        Else
            If System.IO.File.Exists(CBizCom.DEFAULT_PATH + "\Miralix.ini") Then
                nextFileName = "\" & CBizCom.FileIniLoad(fileName.Replace(".lol2", ""), "bookName") & ".lol2"
            End If
        End If

        ' The folder is first looked for inside nextFileName. With nextFileName "\b.lol2" and
        ' fileName "abc.lol2", this gives DEFAULT_PATH\b.lol2\abc.lol2.
        Dim file As String = CBizCom.DEFAULT_PATH + nextFileName + "\" + fileName
        ' In that example the parent DEFAULT_PATH\b.lol2 contains ".lol2", so the path falls back
        ' to DEFAULT_PATH\abc.lol2. With an empty nextFileName the first path is already that one.
        If System.IO.Path.GetDirectoryName(file).Contains(".lol2") Then
            file = CBizCom.DEFAULT_PATH + "\" + fileName
        End If
        Dim zipEngine As New ZipForge()

        Try
            If Directory.Exists(file) Then
                zipEngine.CompressionLevel = ComponentAce.Compression.Archiver.CompressionLevel.None
                zipEngine.FileName = CBizCom.DEFAULT_PATH + nextFileName
                zipEngine.OpenArchive(FileMode.Create)
                zipEngine.BaseDir = System.IO.Path.GetDirectoryName(file)

                zipEngine.AddFiles(zipEngine.BaseDir & "\" & fileName)
                zipEngine.CloseArchive()
                ' Must run before Directory.Delete, because DBUpdate reads info\book.lol from
                ' inside this folder.
                DBUpdate(CBizCom.DEFAULT_PATH + "\" + fileName, CBizCom.DEFAULT_PATH + nextFileName, True)


                Directory.Delete(file, True)
            End If
        Catch ex As ComponentAce.Compression.Archiver.ArchiverException
            zipEngine.CloseArchive()
            CBizCom.ZENDERIOMsgBox(CBizCom.PSMGetString(1047), MsgBoxStyle.SystemModal)
        End Try
    End Sub

    ''' <summary>
    ''' Packs any folder _Path into DEFAULT_PATH\fileName, with entry paths based on DEFAULT_PATH.
    ''' There is no existence check, so errors go to the two catch blocks.
    ''' </summary>
    Sub CompressionBook(ByVal fileName As String, _Path As String)
        Console.WriteLine("CompressionBook fileName=" & fileName & " _Path=" & _Path)
        Dim zipEngine As New ZipForge()

        Try
            zipEngine.CompressionLevel = ComponentAce.Compression.Archiver.CompressionLevel.None
            zipEngine.FileName = CBizCom.DEFAULT_PATH + "\" + fileName
            zipEngine.OpenArchive(FileMode.Create)
            zipEngine.BaseDir = CBizCom.DEFAULT_PATH
            zipEngine.AddFiles(_Path)
            zipEngine.CloseArchive()
            Directory.Delete(_Path, True)

        Catch ex As ComponentAce.Compression.Archiver.ArchiverException
            zipEngine.CloseArchive()
            CBizCom.ZENDERIOMsgBox(CBizCom.PSMGetString(1047), MsgBoxStyle.SystemModal)
        Catch ex As Exception
            ' Any non-archiver exception, such as one from Directory.Delete, is shown with its
            ' message through MsgBoxx.
            MsgBoxx(ex.Message.ToString(), MsgBoxStyle.OkOnly, "")
        End Try
    End Sub

#Region "RemoveBooklistXml"
    ''' <summary>
    ''' Reads the JSON at fileName and builds a DataModel_OnlyBoard. The model gets the JSON's
    ''' directory, the archive path, the current strBookRevision and False.
    ''' </summary>
    Public Function RemakeInfo(ByVal fileName As String, ByVal fileFullPath As String) As DataModel_OnlyBoard

        fileName.Replace("/", "\")
        Dim bookInfoJson As Object = GetJsonFromFile((fileName))
        Dim dataM As New DataModel_OnlyBoard(bookInfoJson, IO.Path.GetDirectoryName(fileName), fileFullPath, strBookRevision, False)

        Return dataM
    End Function

    ''' <summary>
    ''' With bReName, calls ExtractNewBook on the book folder and then points at its info file. For
    ''' example, DEFAULT_PATH\abc.lol2 becomes DEFAULT_PATH\abc.lol2\info\book.lol. The model
    ''' returned by RemakeInfo is dropped at once; only building it matters here.
    ''' </summary>
    Sub DBUpdate(ByVal fileName As String, ByVal fileFullPath As String, bReName As Boolean)
        If bReName Then
            ExtractNewBook(fileName)
            fileName += "\info\book.lol"

        End If
        Dim dtM As DataModel_OnlyBoard = RemakeInfo(fileName, fileFullPath)
        dtM = Nothing
    End Sub

#End Region
    Sub downLoadPartialContent()




    End Sub


#Region "CopyContentInDropBox"

    Private Sub copyAction(ByVal _task As Task(Of Entry))

    End Sub
    Sub copyContentInDropBox()

    End Sub


#End Region

#Region "RenameContentInDropBox"
    Private Sub RenameAction(ByVal _task As Task(Of Entry))

    End Sub
    Sub RenameContentInDropBox()
    End Sub
#End Region




#Region "CopyRefContentInDropBox"
    Private Sub copyRefAction(ByVal _task As Task(Of Entry))

    End Sub
    Sub copyRefContentInDropBox()

    End Sub
#End Region
    ''' <summary>
    ''' Issues DeleteAsync for each path in DropBoxDeleteList while bDropBoxStop equals CONTINUECMD,
    ''' and chains DeleteAction to each task. It then blocks until DeleteAction signals that the
    ''' whole batch is done.
    ''' </summary>
    Sub DeleteDropBoxFile()
        System.Console.WriteLine("DeleteDropBoxFile ==========START")
        Dim _continuationAction As Action(Of Task(Of Entry)) =
                        AddressOf DeleteAction
        For Each delFile As String In DropBoxDeleteList
            If bDropBoxStop = ET_Constants.CONTINUECMD Then
                System.Console.WriteLine("Dropbox DeleteDropBoxFile delFile {0}", delFile)
                dropbox.DeleteAsync(delFile).ContinueWith(_continuationAction)
            Else
                ' On a stop request, marks STOPCONTINUECMD and returns at once, without waiting,
                ' resetting the counter or clearing the list.
                bDropBoxStop = ET_Constants.STOPCONTINUECMD
                Exit Sub
            End If
        Next
        System.Console.WriteLine("DeleteDropBoxFile ==========END")
        ' The counter reset, the handle Reset and the list Clear come after the wait. DeleteAction
        ' compares its count with DropBoxDeleteList.Count, and the next batch must start from a
        ' fresh counter and an unsignalled handle.
        bResetDelete.WaitOne()

        nDeleteFileCount = ET_Constants.INTNORMAL
        bResetDelete.Reset()
        DropBoxDeleteList.Clear()
    End Sub
    ''' <summary>
    ''' Runs once per finished delete, serialized by deleteSync, and removes the matching SQLite
    ''' rows. Entries in the Dropbox root are books, and deeper entries are worksheets. For example,
    ''' "/abc.lol2" has parent "\" and deletes book id "abc", while "/abc/ws1.x" deletes worksheet
    ''' id "ws1".
    ''' </summary>
    Private Sub DeleteAction(ByVal _task As Task(Of Entry))
        SyncLock deleteSync
            Try
                _task.Wait()
                If System.IO.Path.GetDirectoryName(_task.Result.Path).Replace("/", "\").Equals("\") Then
                    SqliteHelper.DeleteFileTableByBookID(System.IO.Path.GetFileNameWithoutExtension(_task.Result.Path))
                Else
                    SqliteHelper.DeleteFileTableByWorksheetID(System.IO.Path.GetFileNameWithoutExtension(_task.Result.Path))
                End If
            Catch ex As AggregateException
                ' A failed delete is reported but still counted below, so one failure does not
                ' keep DeleteDropBoxFile waiting.
                MsgBoxx("delete = " & ex.Message, MsgBoxStyle.SystemModal, "")
            End Try
            nDeleteFileCount += 1
            ' Signals the waiting caller when the completed count reaches the list size.
            If DropBoxDeleteList.Count > 0 AndAlso nDeleteFileCount = DropBoxDeleteList.Count Then
                bResetDelete.Set()
            End If

        End SyncLock
    End Sub

#Region "Add for DI Import"
    ''' <summary>
    ''' Shows label string 1243 and swaps the idle circle for the loading indicator before
    ''' DIImport_Start runs.
    ''' </summary>
    Public Sub DIImport_Start_First()
        ImportLabelText = CBizCom.PSMGetString(1243)
        ImportVisible = True
        DIImport_Start()
    End Sub
    ''' <summary>
    ''' Resets all import flags and buttons through InitImportChecked. It then marks the start as
    ''' button-driven and calls StartDISetup(1).
    ''' </summary>
    Private Sub btnImports_Click(sender As Object, e As RoutedEventArgs) Handles btnImports.Click
        bDIImportContinue = True
        ConsoleWriteLine("btnImports_Click bDIImportContinue={0}", bDIImportContinue)
        InitImportChecked()
        bDIStartByBtn = True
        StartDISetup(1)
    End Sub

    ''' <summary>
    ''' Both toggle handlers act only when their button becomes checked.
    ''' </summary>
    Private Sub btnImports_Cancel_Click(sender As Object, e As RoutedEventArgs) Handles btnImports_Cancel.Click
        If btnImports_Cancel.IsChecked = True Then
            ChangeNewImportVisible(False)
        End If
    End Sub
    Private Sub btnImports_Stop_Click(sender As Object, e As RoutedEventArgs) Handles btnImports_Stop.Click
        If btnImports_Stop.IsChecked = True Then
            ' Only raises bImportStopFlag; the actual stop work is in ImportStopImpl.
            ImportStop()
        End If
    End Sub
    ''' <summary>
    ''' Puts the import UI back to idle with the DI_SMART_IMPORT label, the circle shown and all
    ''' three buttons unchecked. It clears the stop flags, sets continue to True and calls
    ''' frmMDI.MenuLockWithImport(True).
    ''' </summary>
    Sub InitImportChecked()
        ImportLabelText = CBizCom.PSMGetString(PSM_Def.DI_SMART_IMPORT)
        ImportVisible = False

        bImporting = False
        bStopCheck = False
        bDIImportContinue = True
        ConsoleWriteLine("InitImportChecked bDIImportContinue={0}", bDIImportContinue)
        Me.btnImports.IsChecked = False
        Me.btnImports_Stop.IsChecked = False
        Me.btnImports_Cancel.IsChecked = False
        bImportStopFlag = False
        frmMDI.MenuLockWithImport(True)
    End Sub
#End Region
#Region "FadeInFadeOut"

    ''' <summary>
    ''' Hiding applies only when the import list is empty; a list with items keeps the area visible
    ''' even for False.
    ''' </summary>
    Sub ChangeImportVisible(ByVal bVisible As Boolean)
        If bVisible Then
            DIImports.Visibility = Windows.Visibility.Visible
        Else
            If ImportFileList.FilePathTreeView.Items.Count = 0 Then
                DIImports.Visibility = Windows.Visibility.Collapsed
            End If

        End If
    End Sub


    ''' <summary>
    ''' Hiding the new-notes area also resets the whole import state.
    ''' </summary>
    Sub ChangeNewImportVisible(ByVal bVisible As Boolean)
        If bVisible Then
            DINewNotes.Visibility = Windows.Visibility.Visible
        Else

            InitImportChecked()
            DINewNotes.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub

    ''' <summary>
    ''' As with imports, the broadcast area is hidden only when its list has no items.
    ''' </summary>
    Sub ChangeBroadCastsVisible(ByVal bVisible As Boolean)
        If bVisible Then
            BroadcastsMainGrid.Visibility = Windows.Visibility.Visible
        Else
            If BroadCastList.FilePathTreeView.Items.Count = 0 Then
                BroadcastsMainGrid.Visibility = Windows.Visibility.Collapsed
            End If
        End If
    End Sub
#End Region
#Region "Import"
    ''' <summary>
    ''' Returns True only while bDIImportContinue is True and bStopCheck is False. The first call
    ''' after continue is cleared updates the count, closes the current screen and finishes the
    ''' import. It then sets bStopCheck, so later calls just refresh the count and return False.
    ''' </summary>
    Private Function CheckContinue() As Boolean

        If bDIImportContinue = False And bStopCheck = False Then
            DINewNotesCount.Content = openDIFileList.Count
            Try
                frmGr.DeleteCurScreen()
                Import_Finish(True)

                bDIImportContinue = False
            Catch ex As Exception

            End Try
            ' Set even when finishing threw, because the Catch swallows the exception, so the
            ' finish is never attempted twice.
            bStopCheck = True
            Return False
        ElseIf bStopCheck Then
            DINewNotesCount.Content = openDIFileList.Count
            Return False
        Else
            Return True
        End If
    End Function


#Region "Sub Veiws"
    ''' <summary>
    ''' ImportFileList both refreshes itself and decides whether the import area should show.
    ''' </summary>
    Sub DIBookRefresh(ByVal bSelect As Boolean, ByVal sNoteBook As String)
        Dim bVisible As Boolean = ImportFileList.DIBookRefresh(bSelect, sNoteBook)
        ChangeImportVisible(bVisible)

    End Sub

#End Region

#Region "Import Member"

    Sub ImportStop()
        bImportStopFlag = True
    End Sub
    ''' <summary>
    ''' If DIOpenFileStop throws, this beeps, logs and returns, leaving the buttons and the continue
    ''' flag as they were. Otherwise it unchecks the buttons, clears continue, and CheckContinue
    ''' runs the finish.
    ''' </summary>
    Sub ImportStopImpl()
        Try
            DIOpenFileStop()
        Catch ex As Exception
            Beep()
            ConsoleWriteLine(ex.Message)
            Exit Sub
        End Try
        btnImports.IsChecked = False
        btnImports_Stop.IsChecked = False
        bDIImportContinue = False
        ConsoleWriteLine("Import Stop!!! bDIImportContinue={0}", bDIImportContinue)
        CheckContinue()
    End Sub
#End Region
#Region "Implement additional properies to debug label in Interface"

#Region "ImportText"
    ''' <summary>
    ''' Each setter raises PropertyChanged on every assignment, even when the value is unchanged, so
    ''' bound labels always refresh.
    ''' </summary>
    Public Property ImportLabelText As String
        Get
            Return Me.sImportLabelText
        End Get
        Set(value As String)
            Me.sImportLabelText = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ImportLabelText"))
        End Set
    End Property
    ''' <summary>
    ''' Write-only switch that keeps the circle and loading indicators opposite: True shows loading
    ''' and hides the circle.
    ''' </summary>
    Public WriteOnly Property ImportVisible As Boolean
        Set(value As Boolean)
            If value = True Then
                ImportCircleVisible = Visibility.Collapsed
                ImportLoaingVisible = Visibility.Visible
            Else
                ImportCircleVisible = Visibility.Visible
                ImportLoaingVisible = Visibility.Collapsed
            End If
        End Set
    End Property

    Public Property ImportCircleVisible As Visibility
        Get
            Return Me.bImportCircleVisible
        End Get
        Set(value As Visibility)
            Me.bImportCircleVisible = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ImportCircleVisible"))
        End Set
    End Property

    Public Property ImportLoaingVisible As Visibility
        Get
            Return Me.bImportLoading
        End Get
        Set(value As Visibility)
            Me.bImportLoading = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ImportLoaingVisible"))
        End Set
    End Property

#End Region
    ''' <summary>
    ''' Refreshes the broadcast list, updates its file count, then lets the list's result decide
    ''' visibility.
    ''' </summary>
    Sub BroadCastsBookRefresh(ByVal bSelect As Boolean, ByVal sNoteBook As String)
        Dim bVisible As Boolean = BroadCastList.BroadCastBookRefresh(bSelect, sNoteBook)
        SetBroadcastFileCount()
        ChangeBroadCastsVisible(bVisible)
    End Sub


    ''' <summary>
    ''' Adds one broadcast entry and keeps the shown count in step.
    ''' </summary>
    Sub AddFileViewItem_Broadcast(sFileName As String, bSelect As Boolean)
        BroadCastList.AddFileViewItem_Broadcast(sFileName, bSelect)
        SetBroadcastFileCount()
    End Sub
#End Region
#End Region

#Region "gridResize"

    ''' <summary>
    ''' LayoutUpdated from any of the four grids recomputes the maximum heights, except while
    ''' m_bInit is set.
    ''' </summary>
    Private Sub LabelGrid_LayoutUpdated(sender As Object, e As EventArgs) Handles _
        DINewNotes.LayoutUpdated,
        DIImports.LayoutUpdated,
        NoteBookPanelMiddle.LayoutUpdated,
        BroadcastsMainGrid.LayoutUpdated
        If Not m_bInit Then
            SetGridMax()
        End If
    End Sub
    ''' <summary>
    ''' Collapsing a section needs no recompute, but showing one does, so the others' limits account
    ''' for it. The import and broadcast arrows follow the same rule.
    ''' </summary>
    Private Sub CollectionArrow_Click(sender As Object, e As RoutedEventArgs) Handles CollectionArrow.Click

        If CollectionArrow.IsChecked = True Then
            NoteBookPanelTreeView.Visibility = Windows.Visibility.Collapsed
        Else
            NoteBookPanelTreeView.Visibility = Windows.Visibility.Visible
            SetGridMax()
        End If
    End Sub

    Private Sub ImportsArrow_Click(sender As Object, e As RoutedEventArgs) Handles ImportsArrow.Click

        If ImportsArrow.IsChecked = True Then
            ImportNoteGrid.Visibility = Windows.Visibility.Collapsed
        Else
            ImportNoteGrid.Visibility = Windows.Visibility.Visible
            SetGridMax()
        End If
    End Sub
    Private Sub BroadCastArrow_Click(sender As Object, e As RoutedEventArgs) Handles BroadCastArrow.Click
        If BroadCastArrow.IsChecked = True Then
            BroadcastGrid.Visibility = Windows.Visibility.Collapsed
        Else
            BroadcastGrid.Visibility = Windows.Visibility.Visible
            SetGridMax()
        End If
    End Sub
    ''' <summary>
    ''' Each visible section gets its own maximum, and collapsed sections are skipped.
    ''' </summary>
    Sub SetGridMax()

        If Me.NoteBookPanelMiddle.Visibility = Windows.Visibility.Visible Then
            SetNoteGridMax()
        End If

        If Me.DIImports.Visibility = Windows.Visibility.Visible Then
            SetImportGridMax()
        End If
        If Me.BroadcastsMainGrid.Visibility = Windows.Visibility.Visible Then
            SetBroadcastGridMax()
        End If
    End Sub

    ''' <summary>
    ''' Uses 250 when both other sections are visible and 400 when one is. When neither is visible
    ''' it uses the leftover height: the control height minus the import and broadcast grids minus
    ''' the header heights plus 1. For example, 900 - 0 - 0 - (40+30+20+0+20+1) = 789, rounded to
    ''' Integer.
    ''' </summary>
    Private Sub SetNoteGridMax()
        Dim nNoteGridMaxHeight As Integer = 400
        If Me.DIImports.Visibility = Windows.Visibility.Visible And _
            Me.BroadcastsMainGrid.Visibility = Windows.Visibility.Visible Then
            nNoteGridMaxHeight = 250
        ElseIf Me.DIImports.Visibility = Windows.Visibility.Visible Or _
            Me.BroadcastsMainGrid.Visibility = Windows.Visibility.Visible Then
            nNoteGridMaxHeight = 400

        Else
            Dim nNoteOnly = Me.NoteBookPanelTop_Big.ActualHeight + Me.NoteBookPanelMiddle.ActualHeight + Me.ImportLabelGrid.ActualHeight + Me.DINewNotes.ActualHeight + Me.BroadCastLabelGrid.ActualHeight + 1

            nNoteGridMaxHeight = Me.ActualHeight - Me.ImportNoteGrid.ActualHeight - Me.BroadcastsMainGrid.ActualHeight - nNoteOnly


        End If
        NoteGridMaxHeight = nNoteGridMaxHeight
    End Sub

    ''' <summary>
    ''' Uses 200 while broadcasts are visible; otherwise the leftover height after the tree view,
    ''' the broadcast grid and the headers.
    ''' </summary>
    Private Sub SetImportGridMax()
        Dim nImportGridMaxHeight As Integer = 0

        If Me.BroadcastsMainGrid.Visibility = Windows.Visibility.Visible Then
            nImportGridMaxHeight = 200
        Else

            Dim nNoteOnly = Me.NoteBookPanelTop_Big.ActualHeight + Me.NoteBookPanelMiddle.ActualHeight + Me.ImportLabelGrid.ActualHeight + Me.DINewNotes.ActualHeight + Me.BroadCastLabelGrid.ActualHeight + 1

            nImportGridMaxHeight = Me.ActualHeight - Me.NoteBookPanelTreeView.ActualHeight - Me.BroadcastsMainGrid.ActualHeight - nNoteOnly


        End If
        ImportGridMaxHeight = nImportGridMaxHeight
    End Sub


    ''' <summary>
    ''' Always uses the leftover height, with no fixed cap, because the broadcast section is the
    ''' last one.
    ''' </summary>
    Private Sub SetBroadcastGridMax()

        Dim nNoteOnly = Me.NoteBookPanelTop_Big.ActualHeight + Me.NoteBookPanelMiddle.ActualHeight + Me.ImportLabelGrid.ActualHeight + Me.DINewNotes.ActualHeight + Me.BroadCastLabelGrid.ActualHeight + 1
        Dim nBroadcastGridMaxHeight = Me.ActualHeight - Me.NoteBookPanelTreeView.ActualHeight - Me.ImportNoteGrid.ActualHeight - nNoteOnly
        BroadcastGridMaxHeight = nBroadcastGridMaxHeight
    End Sub

#End Region

    ''' <summary>
    ''' Stores the MDI parent and ground form and hands them to the three lists. _frmGr must be a
    ''' frmGround, or the CType throws InvalidCastException.
    ''' </summary>
    Sub SetOwnerHandle(ByVal hWnd As MDIParent1forWPF, ByVal _frmGr As System.Windows.Forms.Form)
        frmMDI = hWnd
        frmGr = _frmGr
        ' The three book lists work through the same owners.
        For Each list As FilePathTreeViewControl In {NoteBookListView, ImportFileList, BroadCastList}
            list.SetOwnerHandle(hWnd, CType(_frmGr, frmGround))
        Next
    End Sub

    ''' <summary>
    ''' Reads the Tag of the selected item in the panel chosen by nCurrentNotePanel. Returns an
    ''' empty string when nothing is selected or the panel value matches no case.
    ''' </summary>
    Function GetCurrentCollectionPath() As String

        Dim dirItem As DirectoryTreeViewItem = Nothing
        Select Case nCurrentNotePanel
            Case Select_Collection.Collection
                dirItem = GetSelectedNoteItem()
            Case Select_Collection.DI
                dirItem = GetSelectedImportItem()
            Case Select_Collection.BroadCast
                dirItem = GetSelectedBroadcastItem()
        End Select
        If Not dirItem Is Nothing Then
            Return dirItem.Tag.ToString()
        Else
            Return String.Empty
        End If

    End Function


    ''' <summary>
    ''' The selected item is cast with CType, which throws if it is not a DirectoryTreeViewItem. The
    ''' import and broadcast lookups below work the same way.
    ''' </summary>
    Function GetSelectedNoteItem() As DirectoryTreeViewItem
        If NoteBookListView.FilePathTreeView.SelectedItem Is Nothing Then
            Return Nothing
        End If
        Return CType(NoteBookListView.FilePathTreeView.SelectedItem, DirectoryTreeViewItem)
    End Function
    Function GetSelectedImportItem() As DirectoryTreeViewItem
        If ImportFileList.FilePathTreeView.SelectedItem Is Nothing Then
            Return Nothing
        End If

        Return CType(ImportFileList.FilePathTreeView.SelectedItem, DirectoryTreeViewItem)

    End Function
    Function GetSelectedBroadcastItem() As DirectoryTreeViewItem
        If BroadCastList.FilePathTreeView.SelectedItem Is Nothing Then
            Return Nothing
        End If

        Return CType(BroadCastList.FilePathTreeView.SelectedItem, DirectoryTreeViewItem)

    End Function


#Region "ExpandMenu"
    ''' <summary>
    ''' When bExpandMenu is True, the panel shrinks to the small header; when False, it restores the
    ''' full layout. The import area is touched only when its list has items, so an empty list keeps
    ''' its visibility. The flag is flipped after this, and the new value drives the MDI animation
    ''' and the draw-area resize.
    ''' </summary>
    Public Sub NoteExpand()

        If bExpandMenu Then
            NoteBookPanelTop_Small.Visibility = Windows.Visibility.Visible
            NoteBookPanelTop_Big.Visibility = Windows.Visibility.Collapsed
            NoteBookPanelMiddle.Visibility = Windows.Visibility.Collapsed
            NoteBookPanelTreeView.Visibility = Windows.Visibility.Collapsed
            If ImportFileList.FilePathTreeView.Items.Count > 0 Then
                DIImports.Visibility = Windows.Visibility.Collapsed
            End If
            BroadcastsMainGrid.Visibility = Windows.Visibility.Collapsed
        Else
            NoteBookPanelTop_Small.Visibility = Windows.Visibility.Collapsed
            NoteBookPanelTop_Big.Visibility = Windows.Visibility.Visible
            NoteBookPanelMiddle.Visibility = Windows.Visibility.Visible
            NoteBookPanelTreeView.Visibility = Windows.Visibility.Visible
            If ImportFileList.FilePathTreeView.Items.Count > 0 Then
                DIImports.Visibility = Windows.Visibility.Visible
            End If
            BroadcastsMainGrid.Visibility = Windows.Visibility.Visible
        End If

        bExpandMenu = Not bExpandMenu
        frmMDI.NoteBook_Size_Animation(bExpandMenu)
        frmMDI.ResizeDrawArea()
    End Sub
#End Region

    ''' <summary>
    ''' Disables the whole control, whereas UIEnabled disables parts of it.
    ''' </summary>
    Public Sub UIBlockDuringSelect(ByVal bEnabled As Boolean)
        Me.IsEnabled = bEnabled
    End Sub
    Public Sub UIEnabled(ByVal bEnabled As Boolean)
        Me.NoteBookPanelTreeView.IsEnabled = bEnabled
        Me.ImportNoteGrid.IsEnabled = bEnabled
        Me.BroadcastGrid.IsEnabled = bEnabled

        Me.btnImports.IsEnabled = bEnabled
        Me.btnImports_Stop.IsEnabled = bEnabled
        Me.btnImports_Cancel.IsEnabled = bEnabled

        Me.btnNewCollection.IsEnabled = bEnabled
        Me.btnDeleteCollection.IsEnabled = bEnabled

        ' Hidden rather than Collapsed keeps the buttons' layout space while they are not shown.
        btnNewCollection.Visibility = If(bEnabled, Windows.Visibility.Visible, Windows.Visibility.Hidden)
        btnDeleteCollection.Visibility = If(bEnabled, Windows.Visibility.Visible, Windows.Visibility.Hidden)
    End Sub


    Private Sub btnNewCollection_Click(sender As Object, e As RoutedEventArgs) Handles btnNewCollection.Click
        NoteBookListView.Contents_NewFile(False)
    End Sub

    Private Sub btnDeleteCollection_Click(sender As Object, e As RoutedEventArgs) Handles btnDeleteCollection.Click
        DeleteSelectedBook()
    End Sub

    ''' <summary>
    ''' Forwards the delete to the list of the current panel; any other panel value does nothing.
    ''' </summary>
    Public Sub DeleteSelectedBook()

        Select Case nCurrentNotePanel
            Case Select_Collection.BroadCast
                BroadCastList.ContentsDeleteExternCall()


            Case Select_Collection.Collection
                NoteBookListView.ContentsDeleteExternCall()

            Case Select_Collection.DI
                ImportFileList.ContentsDeleteExternCall()

        End Select


    End Sub

End Class
