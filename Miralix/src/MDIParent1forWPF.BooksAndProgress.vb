' Implements part of the main window: opening a book chosen from one of three lists (notebooks, DI
' imports, broadcasts), showing loading and progress windows, cleaning up after a sync session,
' collapsing and restoring split panels, and showing modal message boxes. Opening a book goes
' through frmGr, which holds the open file name, the board of worksheets and the rich-text box.
' Each Select*Book function saves and closes the current book before it loads the new one and
' refreshes the title, toolbar and menus. The loading windows run on their own STA threads and are
' reached through the m_frmLoading, m_frmLoadingProgress and m_frmLoading2 fields. The update
' methods skip their work whenever the matching field is Nothing.
Imports System.Threading
Imports System.Windows.Forms.ComponentModel.Com2Interop
Imports WPFFolderBrose = Microsoft.Win32
Imports WPFPenAttributes = System.Windows.Ink.DrawingAttributes
Imports System.Windows.Forms.Form
Imports BizCom
Imports System.Windows.Ink
Imports System.Windows.Input


Partial Public Class MDIParent1forWPF
    Inherits System.Windows.Forms.Form

    ' Grid view area in Xaml 


#Region "Drobox Login Function"

    ''' <summary>
    ''' Removes every database record tied to a book whose file is no longer on disk. Stored paths
    ''' are relative and are appended to DEFAULT_PATH. The two sync-list tables are keyed by the
    ''' path with its backslashes removed, so "\Folder\Book" is deleted as "FolderBook".
    ''' </summary>
    Public Sub DeleteFileMatchDB()
        Dim dt As DataTable = SqliteHelper.SelectFilePathBookIDToFileTable()
        For Each dr As DataRow In dt.Rows

            Dim sBookID As String = dr("BookID").ToString()
            Dim sFilePath As String = BizCom.CBizCom.DEFAULT_PATH + dr("FilePath").ToString()
            If System.IO.File.Exists(sFilePath) = False Then
                ConsoleWriteLine("{0}", sFilePath)
                Call SqliteHelper.DeleteFileTableToFilePath(dr("FilePath").ToString())
                Call SqliteHelper.DeleteWorkSheetTagById(sBookID)
                Call SqliteHelper.DeleteTagDataTableByBookId(sBookID)
                Call SqliteHelper.DeleteSyncListDataTable(dr("FilePath").ToString().Replace("\", String.Empty))
                Call SqliteHelper.DeleteEverSyncListDataTable(dr("FilePath").ToString().Replace("\", String.Empty))
                Call SqliteHelper.DeleteBookOpenInfoTableToBookID(sBookID)
                Call SqliteHelper.DeleteCoverVersionWithBookID(sBookID)


            End If
        Next
    End Sub

    ''' <summary>
    ''' Blocks the calling thread for five seconds, then deletes the Update folder and everything in
    ''' it. Any failure, such as a missing folder, is ignored.
    ''' </summary>
    Public Sub DeleteUpdataFolder()

        Thread.Sleep(5000)

        Try
            System.IO.Directory.Delete(BizCom.CBizCom.DEFAULT_PATH + "\Update", True)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Refreshes the undo and redo state in both the drawing toolbar and the main menu so the two
    ''' stay in step. Each Select*Book calls it once a book is open.
    ''' </summary>
    Public Sub Set_UndoRedoUI()
        Me.WorkPanelControl1.DrawToolBar.Set_UndoAndRedo()
        Me.MainMenuStripControl1.Set_UndoAndRedo()
    End Sub
    ''' <summary>
    ''' This overload updates only the main menu, passing the caller's flag through.
    ''' </summary>
    Public Sub SetCaliWorkAreaChecked(ByVal workArea As Integer, ByVal bReturn As Boolean)
        Me.MainMenuStripControl1.SetCaliWorkAreaChecked(workArea, bReturn)
    End Sub
    ''' <summary>
    ''' Maps the rectangle to a work-area type, then marks it in both the main menu (always with
    ''' False) and the work panel's toolbar.
    ''' </summary>
    Public Sub SetCaliWorkAreaChecked(ByVal cariRect As Rectangle)
        Dim workArea As WorkAreaType = GetWorkAreaType(cariRect)
        Me.MainMenuStripControl1.SetCaliWorkAreaChecked(workArea, False)
        Me.WorkPanelControl1.MenuToolBar.SetCaliWorkAreaChecked(workArea)
    End Sub
    ''' <summary>
    ''' This overload touches only the toolbar's calibration setting and leaves the menu alone.
    ''' </summary>
    Public Sub SetCaliWorkAreaChecked(ByVal workArea As Integer)

        Me.WorkPanelControl1.MenuToolBar.SetCalibration(workArea)

    End Sub
    Public Function SetPage(ByVal retVal As Integer) As Boolean
        Return frmGr.SetPage(retVal)
    End Function
    ''' <summary>
    ''' Checks the OCR licence through frmGr. For NOFILE and NOMATCH, models with ObvanorModelCode
    ''' of 3 or more get an empty crypt value set on frmGr's own thread, and lower models have the
    ''' licence deleted instead. USED and any other result change nothing, and every exception is
    ''' swallowed.
    ''' </summary>
    Private Sub CheckOCRCrypt()
        Try
            Dim ret As CryptResult = frmGr.CheckCrypt()
            Select Case ret
                Case CryptResult.NOFILE, CryptResult.NOMATCH
                    If ObvanorModelCode >= 3 Then

                        ' Invoke runs SetCrypt synchronously on the thread that owns frmGr when
                        ' the caller is on a different thread.
                        If frmGr.InvokeRequired Then
                            frmGr.Invoke(New MethodInvoker(Sub() frmGr.SetCrypt(String.Empty)))
                        Else
                            frmGr.SetCrypt(String.Empty)
                        End If
                    Else
                        frmGr.DeleteOCRLicense(ret)
                    End If

                Case CryptResult.USED
                Case Else

            End Select


        Catch ex As Exception

        End Try
    End Sub

    Public Function GetCurrentOffset() As Integer
        Return frmGr.BoardSave.OffSet
    End Function

    Public Function GetWorkSheetOffset(ByVal sheetID As String) As Integer
        Return frmGr.BoardSave.GetWorkSheetWithID(sheetID)
    End Function

    Public Sub SetTitleText(ByVal szTitle As String)
        ' A null title is treated like an empty one, which shows the bare program name and leaves
        ' CURRENTNAME unchanged.
        If szTitle Is Nothing Then szTitle = String.Empty

        Dim strNotePanel As String = String.Empty
        ' For any other panel value, the panel name stays empty and the title reads "Miralix -  -
        ' name".
        Select Case nCurrentNotePanel

            Case Select_Collection.BroadCast
                strNotePanel = PSMGetString(1269)
            Case Select_Collection.Collection
                strNotePanel = PSMGetString(1273)
            Case Select_Collection.DI
                strNotePanel = PSMGetString(1199)
        End Select

        If String.IsNullOrEmpty(szTitle) Then
            Me.Text = "Miralix"
        Else
            ' Only the file name part is shown and stored: for "C:\Books\Math.ext" both the title
            ' and CURRENTNAME end in "Math.ext".
            Me.Text = "Miralix - " + strNotePanel + " - " + System.IO.Path.GetFileName(szTitle)
            CURRENTNAME = System.IO.Path.GetFileName(szTitle)
        End If


        Me.ViewPanelControl1.Dispatcher.BeginInvoke(New System.Action(Sub()


                                                                      End Sub), System.Windows.Threading.DispatcherPriority.DataBind)

    End Sub



    ''' <summary>
    ''' When the file is missing, frmGr reopens its initial file before this returns False, so the
    ''' board is not left pointing at a deleted book.
    ''' </summary>
    Private Function CheckExistFile(ByVal sFilePath As String) As Boolean
        If System.IO.File.Exists(sFilePath) = False Then

            frmGr.OpenInitFile2(False)

            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' The selection is ignored while left Ctrl or left Shift is held, so only a plain selection
    ''' opens a book.
    ''' </summary>
    Public Sub SelectBook()
        If Keyboard.IsKeyDown(Key.LeftCtrl) Or Keyboard.IsKeyDown(Key.LeftShift) Then
            Exit Sub
        End If

        SelectBook(String.Empty)
    End Sub
    ''' <summary>
    ''' Opens a notebook by path, or by the selected tree item's Tag when the path is empty. Every
    ''' return after UIBlockDuringSelect(False) calls UIBlockDuringSelect(True), and any new exit
    ''' path must do the same. When the file is already open, the reload is skipped, but the client
    ''' info check, the loading-bar close and the focus still run.
    ''' </summary>
    Public Function SelectBook(ByVal sFilePath As String) As Boolean

        ConsoleWriteLine("SelectBook file={0}", sFilePath)
        ' While an import is running, the call returns before touching any UI, so nothing has to
        ' be restored.
        If bImporting Then
            Return False
        End If
        Me.BookPanelControl.UIBlockDuringSelect(False)

        Dim fItem As DirectoryTreeViewItem = Me.BookPanelControl.GetSelectedNoteItem()
        If String.IsNullOrEmpty(sFilePath) Then
            If fItem Is Nothing Then
                BookPanelControl.UIBlockDuringSelect(True)
                Return False
            Else
                sFilePath = fItem.Tag.ToString()
            End If
        End If

        If String.IsNullOrEmpty(frmGr.m_szOPenFileName) OrElse Not frmGr.m_szOPenFileName.Equals(sFilePath) Then
            ' A missing file also makes frmGr reopen its initial file (see CheckExistFile).
            If CheckExistFile(sFilePath) = False Then
                BookPanelControl.UIBlockDuringSelect(True)
                Return False
            End If

            bMakeWorkLeftPageNum = False
            bMakeWorkRightPageNum = False

            ' The loading window is raised before the save prompt and the page close, so it stays
            ' up through the whole switch.
            LoadingProcessBarStart()

            If bImporting = False Then
                If Not frmGr.RTB Is Nothing Then
                    ' Focus is taken from the rich-text box and CheckModifySave runs before
                    ' CloseAllPage, so pending edits are handled while the old pages still exist.
                    frmGr.RTB_LostFocus(True)
                End If
                frmGr.CheckModifySave(True)
            End If

            Call UnSelectedNoteBook(0)
            frmGr.CloseAllPage(False)

            ' This turns off the Windows Forms cross-thread check process-wide from here on, not
            ' only for this call.
            Control.CheckForIllegalCrossThreadCalls = False
            If System.IO.File.Exists(sFilePath) = False Then
                Call BookRefresh()
            End If

            ViewPanelControl1.ThumnailsListControl1.ThumbnailsListView.Items.Clear()
            MainMenuStripControl1.SaveAsMenu.IsEnabled = False

            ' Set PNF when Open
            frmGr.SetPNF(sFilePath)


            OpenFileSelect(sFilePath)


            Dim szTitle As String
            ' The title box shows the first worksheet's title. An empty title or one IsNoTitleText
            ' rejects is replaced by localized placeholder text in the locale font.
            szTitle = frmGr.BoardSave.GetCurrentWorkSheet().title

            If String.IsNullOrEmpty(szTitle) Or IsNoTitleText(szTitle) Then
                WorkPanelControl1.MenuToolBar.txtInputTitle.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))

                WorkPanelControl1.MenuToolBar.txtInputTitle.Text = PSMGetString(1135)
            Else
                WorkPanelControl1.MenuToolBar.txtInputTitle.Text = szTitle

            End If


            ' Notebooks open fully editable: menus, panels and dropping are enabled.
            ' SelectBroadcastBook does the opposite.
            MainMenuUIEnabled(True, 3)
            Me.ViewPanelControl1.UIEnabled(True, 3)
            Me.WorkPanelControl1.UIEnabled(True, 3)
            frmGr.ChangeAllowDrop(True)

            Set_UndoRedoUI()

            ' Collect garbage earlier than normal
            GC.Collect(1)

            ' Wait for all finalizers to run, 
            ' including all cascading objects that are finalized in response to the initial collection
            GC.WaitForPendingFinalizers()
        End If


        CheckClientInfoOpen()

        LoadingProcessBarEnd(False)

        Me.BookPanelControl.NoteBookListView.FilePathTreeView.Focus()
        BookPanelControl.UIBlockDuringSelect(True)
        Return True
    End Function

    Public Sub SelectDIBook()
        If Keyboard.IsKeyDown(Key.LeftCtrl) Or Keyboard.IsKeyDown(Key.LeftShift) Then
            Exit Sub
        End If

        SelectDIBook(String.Empty)
    End Sub

    ''' <summary>
    ''' Opens a DI import file. Unlike SelectBook, a path equal to the open file returns True at
    ''' once, before the UI is blocked or a tree item is read.
    ''' </summary>
    Public Function SelectDIBook(ByVal sFilePath As String) As Boolean

        If bImporting Then
            Return False
        End If

        If sFilePath.Equals(frmGr.m_szOPenFileName) Then
            Return True
        End If
        Me.BookPanelControl.UIBlockDuringSelect(False)
        If String.IsNullOrEmpty(sFilePath) Then
            Dim fItem As DirectoryTreeViewItem = Me.BookPanelControl.GetSelectedImportItem()
            If fItem Is Nothing Then
                BookPanelControl.UIBlockDuringSelect(True)
                Return False
            Else
                sFilePath = fItem.Tag.ToString()
            End If
        End If

        ' A vanished import file has its import-table record deleted and the DI list rebuilt, and
        ' the call returns False.
        If System.IO.File.Exists(sFilePath) = False Then
            SqliteHelper.DeleteDIImportFileTableWithFileName(sFilePath)
            BookRefresh_DI(False, String.Empty)

            BookPanelControl.UIBlockDuringSelect(True)
            Return False
        End If

        If String.IsNullOrEmpty(frmGr.m_szOPenFileName) OrElse Not frmGr.m_szOPenFileName.Equals(sFilePath) Then
            bMakeWorkLeftPageNum = False
            bMakeWorkRightPageNum = False
            If Not frmGr.RTB Is Nothing Then
                frmGr.RTB_LostFocus(True)
            End If
            frmGr.CheckModifySave(True)
            frmGr.CloseAllPage(False)

            LoadingProcessBarStart()

            Call UnSelectedNoteBook(1)
            Control.CheckForIllegalCrossThreadCalls = False
            ViewPanelControl1.ThumnailsListControl1.ThumbnailsListView.Items.Clear()

            MainMenuStripControl1.SaveAsMenu.IsEnabled = False

            ' If frmGr cannot open the file, the loading window is closed here, because the normal
            ' close at the end of the function is skipped.
            If Not frmGr.DI_OpenFile(sFilePath) Then
                LoadingProcessBarEnd(False)

                BookPanelControl.UIBlockDuringSelect(True)
                Return False
            End If
            OpenDIFileSelect(sFilePath)

            LoadingProcessBarStart()

            Dim szTitle As String
            szTitle = frmGr.BoardSave.GetCurrentWorkSheet().title

            If String.IsNullOrEmpty(szTitle) Or IsNoTitleText(szTitle) Then
                WorkPanelControl1.MenuToolBar.txtInputTitle.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
                WorkPanelControl1.MenuToolBar.txtInputTitle.Text = PSMGetString(1135)
            Else
                WorkPanelControl1.MenuToolBar.txtInputTitle.Text = szTitle
            End If


            MainMenuUIEnabled(True, 3)
            Me.ViewPanelControl1.UIEnabled(True, 3)
            Me.WorkPanelControl1.UIEnabled(True, 3)
            frmGr.ChangeAllowDrop(True)

            Set_UndoRedoUI()
            ' Collect garbage earlier than normal
            GC.Collect(1)

            ' Wait for all finalizers to run, 
            ' including all cascading objects that are finalized in response to the initial collection
            GC.WaitForPendingFinalizers()
        End If

        CheckClientInfoOpen()
        LoadingProcessBarEnd(False)

        ' Cleared after loading so that opening the file is not itself counted as an unsaved
        ' change.
        frmGr.m_bModified = False

        BookPanelControl.ImportFileList.FilePathTreeView.Focus()
        BookPanelControl.UIBlockDuringSelect(True)
        Return True
    End Function


    Public Sub SelectBroadcastBook()
        If Keyboard.IsKeyDown(Key.LeftCtrl) Or Keyboard.IsKeyDown(Key.LeftShift) Then
            Exit Sub
        End If

        SelectBroadcastBook(String.Empty)
    End Sub
    ''' <summary>
    ''' Opens a broadcast file read-only. The same-file check runs twice: once for an explicit path,
    ''' and again after an empty path has been replaced by the selected tree item, so reselecting
    ''' the open broadcast returns True without reloading.
    ''' </summary>
    Public Function SelectBroadcastBook(ByVal sFilePath As String) As Boolean
        If bImporting Then
            Return False
        End If

        If sFilePath.Equals(frmGr.m_szOPenFileName) Then
            Return True
        End If
        Me.BookPanelControl.UIBlockDuringSelect(False)
        If String.IsNullOrEmpty(sFilePath) Then
            Dim fItem As DirectoryTreeViewItem = Me.BookPanelControl.GetSelectedBroadcastItem()
            If fItem Is Nothing Then
                BookPanelControl.UIBlockDuringSelect(True)
                Return False
            Else
                sFilePath = fItem.Tag.ToString()
            End If
        End If

        If sFilePath.Equals(frmGr.m_szOPenFileName) Then
            BookPanelControl.UIBlockDuringSelect(True)
            Return True
        End If
        ' A missing broadcast file only refreshes the broadcast list. No database record is
        ' removed, unlike the DI case.
        If Not System.IO.File.Exists(sFilePath) Then
            Call BookRefresh_BroadCasts(False, String.Empty)
            BookPanelControl.UIBlockDuringSelect(True)
            Return False
        End If
        If String.IsNullOrEmpty(frmGr.m_szOPenFileName) OrElse Not frmGr.m_szOPenFileName.Equals(sFilePath) Then
            bMakeWorkLeftPageNum = False
            bMakeWorkRightPageNum = False
            If Not frmGr.RTB Is Nothing Then
                frmGr.RTB_LostFocus(True)
            End If
            frmGr.CheckModifySave(True)
            frmGr.CloseAllPage(False)

            LoadingProcessBarStart()

            Call UnSelectedNoteBook(2)
            Control.CheckForIllegalCrossThreadCalls = False


            ViewPanelControl1.ThumnailsListControl1.ThumbnailsListView.Items.Clear()
            MainMenuStripControl1.SaveAsMenu.IsEnabled = False


            If Not frmGr.BroadCast_OpenFile(sFilePath, False, "") Then
                LoadingProcessBarEnd(False)
                BookPanelControl.UIBlockDuringSelect(True)
                Return False
            End If
            OpenBroadCastFileSelect(sFilePath)

            LoadingProcessBarStart()

            Dim szTitle As String
            szTitle = frmGr.BoardSave.GetCurrentWorkSheet().title

            If String.IsNullOrEmpty(szTitle) Or IsNoTitleText(szTitle) Then
                WorkPanelControl1.MenuToolBar.txtInputTitle.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
                WorkPanelControl1.MenuToolBar.txtInputTitle.Text = PSMGetString(1135)
            Else
                WorkPanelControl1.MenuToolBar.txtInputTitle.Text = szTitle
            End If
            ' Broadcasts are view-only: the book panel stays usable while menus, panels and
            ' dropping are disabled.
            BookPanelControl.UIEnabled(True)
            MainMenuUIEnabled(False, 3)
            Me.ViewPanelControl1.UIEnabled(False, 3)
            Me.WorkPanelControl1.UIEnabled(False, 3)
            frmGr.ChangeAllowDrop(False)

            Set_UndoRedoUI()
            ' Collect garbage earlier than normal
            GC.Collect(1)

            ' Wait for all finalizers to run, 
            ' including all cascading objects that are finalized in response to the initial collection
            GC.WaitForPendingFinalizers()
        End If

        CheckClientInfoOpen()
        LoadingProcessBarEnd(False)

        frmGr.m_bModified = False

        BookPanelControl.BroadCastList.FilePathTreeView.Focus()
        BookPanelControl.UIBlockDuringSelect(True)
        Return True
    End Function
    ''' <summary>
    ''' Any failure while decoding the stored model code gives 0 instead of an exception.
    ''' </summary>
    Public Function GetDeviceVersion() As Integer
        ' ONET-49
        '   when changed by thired party tool, crashed by parsing int 

        Dim ret As Integer = 0
        Try

            Dim secure As New SecurityMake("ObvanorModelCode")
            ret = secure.DecodingCryptWithPort()

        Catch ex As Exception

        End Try

        Return ret
    End Function
    ''' <summary>
    ''' Fills the sync loading window for a new phase. The overall and per-book bars both take the
    ''' same maximum and restart from zero.
    ''' </summary>
    Public Sub DropChangeLoadingMaxValue(ByVal sText As String, ByVal maxValue As Integer, ByVal UserName As String)
        ' DropboxLoadingStart shows its window modally and returns only after it closes, when the
        ' field is cleared and there is nothing left to update.
        If m_frmLoading2 Is Nothing Then
            DropboxLoadingStart()
            Exit Sub
        End If

        m_frmLoading2.procState_TextChange(False)
        m_frmLoading2.UpdateStatusTitle1(sText)

        m_frmLoading2.ProcessMaximumValue(maxValue)
        m_frmLoading2.BookProcessMaximumValue(maxValue)

        m_frmLoading2.ResetValue()
        m_frmLoading2.BookResetValue()

        ' For the four listed languages, the user name goes in the Asian-order label with a
        ' trailing space. Every other language puts it in the English label with a leading space.
        ' The unused label is cleared either way.
        Select Case GetLanguage()
            Case "Korean", "Japanese", "Chinese1", "Chinese2"
                m_frmLoading2.UpdateEnglish_Auth(String.Empty)
                m_frmLoading2.UpdateAsia_Auth(UserName + " ")
            Case Else
                m_frmLoading2.UpdateEnglish_Auth(" " + UserName)
                m_frmLoading2.UpdateAsia_Auth(String.Empty)
        End Select

        ' The Case expression is compared at run time: text equal to string 1122 hides both state
        ' indicators, and any other text shows them.
        Select Case sText

            Case PSMGetString(1122)
                m_frmLoading2.ChangeVisibilityprocState1(System.Windows.Visibility.Hidden)
                m_frmLoading2.ChangeVisibilityprocState(System.Windows.Visibility.Hidden)
            Case Else
                m_frmLoading2.ChangeVisibilityprocState1(System.Windows.Visibility.Visible)
                m_frmLoading2.ChangeVisibilityprocState(System.Windows.Visibility.Visible)

        End Select

    End Sub

    Public Sub DropChangeDownLoadingAnimation()
        If m_frmLoading2 Is Nothing Then Exit Sub

        m_frmLoading2.ChangeDownLoadingAnimation()

    End Sub

    Public Sub DropChangeUpLoadingAnimation()
        If m_frmLoading2 Is Nothing Then Exit Sub

        m_frmLoading2.ChangeUpLoadingAnimation()

    End Sub

    Public Sub DropChangeLoadingCount()
        If m_frmLoading2 Is Nothing Then Exit Sub

        m_frmLoading2.UpdateProgress()

    End Sub

    ''' <summary>
    ''' Resets only the per-book bar. With no window open it starts the modal window instead, like
    ''' DropChangeLoadingMaxValue.
    ''' </summary>
    Public Sub DropChangeBookLoadingMaxValue(ByVal maxValue As Integer)
        If m_frmLoading2 Is Nothing Then
            DropboxLoadingStart()
            Exit Sub
        End If

        m_frmLoading2.BookProcessMaximumValue(maxValue)
        m_frmLoading2.BookResetValue()
    End Sub

    Public Sub DropLoadingProcessBarEnd(Optional ByVal bDownload As Boolean = False)
        If Me.m_frmLoading2 IsNot Nothing Then
            Me.m_frmLoading2.Finish()
            Me.m_frmLoading2 = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Shows the sync loading window modally and blocks until it closes. While it is open,
    ''' m_frmLoading2 is set and the Drop* methods update it. Afterward the field is cleared so
    ''' those methods do nothing, and the working folders are reset, recovered, purged of records
    ''' for missing files and the book list rebuilt.
    ''' </summary>
    Public Sub DropboxLoadingStart()
        Me.BookPanelControl.ResetAllList()
        m_frmLoading2 = New frmloading2(frmGr, BookPanelControl)

        ' Centers on the form's size, not its screen position: a 1200-pixel-wide form and a
        ' 400-pixel-wide window give Left = 600 - 200 = 400.
        m_frmLoading2.Left = Me.Width / 2 - m_frmLoading2.Width / 2
        m_frmLoading2.Top = Me.Height / 2 - m_frmLoading2.Height / 2

        m_frmLoading2.ShowDialog()
        m_frmLoading2 = Nothing

        ' Both branches run the same sequence. DeleteFileMatchDB must follow the folder reset and
        ' recovery so that it only removes records for files that are still gone afterward.
        If bDropBoxQuit = True Then
            GC.Collect(1)
            ResetDropbox()
            DropboxWorkFolderRecoverProcess()
            DeleteFileMatchDB()
            BookRefresh()

        Else
            GC.Collect(1)
            ' UI 동작을 새로 정한다

            ResetDropbox()


            DropboxWorkFolderRecoverProcess()
            DeleteFileMatchDB()
            BookRefresh()


        End If

    End Sub

    ''' <summary>
    ''' Deletes every subfolder of DEFAULT_PATH recursively, except those whose full path contains
    ''' "Conflict", "Sound", "Imports" or "BroadCasts". The test is case-sensitive and matches
    ''' anywhere in the path. After that it clears the sync flags and reopens the initial file.
    ''' </summary>
    Private Sub ResetDropbox()

        Dim sChildrenFolders() As String = System.IO.Directory.GetDirectories(CBizCom.DEFAULT_PATH)
        For Each sChildFolder As String In sChildrenFolders
            If sChildFolder.Contains("Conflict") Or sChildFolder.Contains("Sound") Or sChildFolder.Contains("Imports") Or sChildFolder.Contains("BroadCasts") Then
                Continue For
            End If
            System.IO.Directory.Delete(sChildFolder, True)
        Next

        bStartDrop = False
        bSyncState = False


        ' A connected pen is put back into calibration mode.
        If bPenConnect = True Then
            bPenCCalibMode = True
        End If

        frmGr.OpenInitFile2(False)

    End Sub
#End Region

    ''' <summary>
    ''' Runs only when no loading window exists and m_bInit is False. It pauses frmGr's read queue,
    ''' starts a foreground STA thread (WPF windows need STA) that creates and shows the window, and
    ''' waits until that thread signals the window is ready.
    ''' </summary>
    Public Sub LoadingProcessBarStart()
        If m_frmLoading Is Nothing And m_bInit = False Then

            frmGr.m_ReadQThreadPause = True
            Dim loadPro As New Threading.Thread(AddressOf Me.LoadProcessBar)
            loadPro.SetApartmentState(ApartmentState.STA)
            loadPro.IsBackground = False
            loadPro.Start()
            bResetLoading.WaitOne()
            ' The event is reset right after the wait so the next start blocks again until its own
            ' window is ready.
            bResetLoading.Reset()
        End If
    End Sub

    Public Sub LoadProcessBar()
        Try
            m_frmLoading = New frmloadingCircled2()

            m_frmLoading.Topmost = True
            m_frmLoading.Left = Me.Left + Me.Width / 2 - m_frmLoading.Width / 2
            m_frmLoading.Top = Me.Top + Me.Height / 2 - m_frmLoading.Height / 2
            ' Converts the pixel position into WPF's 96-per-inch units: with a scale width of 144,
            ' a Left of 600 becomes 400.
            m_frmLoading.Left *= 96.0 / (Me.CurrentAutoScaleDimensions.Width)
            m_frmLoading.Top *= 96.0 / (Me.CurrentAutoScaleDimensions.Height)

            ' This signals only after m_frmLoading is assigned and positioned, because ShowDialog
            ' below blocks this thread until the window closes. ShowDialog goes through a local, as
            ' LoadingProcessBarEnd may clear m_frmLoading once this thread has signalled.
            Dim frm As frmloadingCircled2 = m_frmLoading
            bResetLoading.Set()
            frm.ShowDialog()

        Catch ex As Exception
            MsgBox("Loading start - " + ex.Message)
        End Try

    End Sub

    Public Sub LoadProcessUpdate(ByVal szStr As String)
        Try
            If m_frmLoading IsNot Nothing Then
                ' Invoke blocks the caller until the loading window's own thread runs draw at
                ' ApplicationIdle priority.
                m_frmLoading.Dispatcher.Invoke(New System.Action(Sub() m_frmLoading.draw(szStr)), System.Windows.Threading.DispatcherPriority.ApplicationIdle, Nothing)
            End If

        Catch ex As Exception
            MsgBox("Loading LoadProcessUpdate - " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern as LoadingProcessBarStart, but with a separate window and event, and the read
    ''' queue is not paused.
    ''' </summary>
    Public Sub LoadingProgressBarStart()
        ConsoleWriteLine("LoadingProgressBarStart")
        If m_frmLoadingProgress Is Nothing And m_bInit = False Then
            Dim loadPro As New Threading.Thread(AddressOf Me.LoadProgressBar)
            loadPro.SetApartmentState(ApartmentState.STA)
            loadPro.IsBackground = False
            loadPro.Start()
            bResetLoadingProgress.WaitOne()
            bResetLoadingProgress.Reset()
        End If
    End Sub

    Public Sub LoadProgressBar()
        Try
            ConsoleWriteLine("LoadProgressBar")
            m_frmLoadingProgress = New frmloadingProgress()
            m_frmLoadingProgress.Topmost = True
            m_frmLoadingProgress.Left = Me.Left + Me.Width / 2 - m_frmLoadingProgress.Width / 2
            m_frmLoadingProgress.Top = Me.Top + Me.Height / 2 - m_frmLoadingProgress.Height / 2
            m_frmLoadingProgress.Left *= 96.0 / (Me.CurrentAutoScaleDimensions.Width)
            m_frmLoadingProgress.Top *= 96.0 / (Me.CurrentAutoScaleDimensions.Height)
            bResetLoadingProgress.Set()


            m_frmLoadingProgress.ShowDialog()

        Catch ex As Exception
            MsgBox("Loading start - " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the progress window's caption and range, then waits for the window's thread to apply
    ''' it. It does nothing if the window is not up.
    ''' </summary>
    Public Sub LoadProgressUpdateInit(ByVal szStr As String, ByVal maxVal As Double, ByVal minVal As Double)

        Try
            ConsoleWriteLine("LoadProgressUpdateInit szStr={0}, maxVal={1}, minVal={2}", szStr, maxVal, minVal)
            If m_frmLoadingProgress IsNot Nothing Then
                m_frmLoadingProgress.Dispatcher.Invoke(New System.Action(Sub() m_frmLoadingProgress.init(szStr, maxVal, minVal)), System.Windows.Threading.DispatcherPriority.ApplicationIdle, Nothing)
            End If

        Catch ex As Exception
            MsgBox("Loading LoadProcessUpdate - " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Moves the progress bar to val with new text, synchronously on the window's own thread.
    ''' </summary>
    Public Sub LoadProgressUpdate(ByVal szStr As String, ByVal val As Double)

        Try
            ConsoleWriteLine("LoadProgressUpdate szStr={0}, val={1}, ", szStr, val)
            If m_frmLoadingProgress IsNot Nothing Then
                m_frmLoadingProgress.Dispatcher.Invoke(New System.Action(Sub() m_frmLoadingProgress.draw(szStr, val)), System.Windows.Threading.DispatcherPriority.ApplicationIdle, Nothing)
            End If

        Catch ex As Exception
            MsgBox("Loading LoadProcessUpdate - " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Collapsing saves the current width and shrinks the panel to MinSize scaled by DPI. Expanding
    ''' restores the saved width, but a saved width of 45 scaled units or less is replaced by 270
    ''' scaled units. At a scale of 120 the factor is 1.25, so any saved width up to 56.25 expands
    ''' to 337.5.
    ''' </summary>
    Public Sub NoteBook_Size_Animation(ByVal bExpand As Boolean)
        Dim magnification As Single = Me.CurrentAutoScaleDimensions.Width / 96
        If bExpand Then
            If nNoteMaxWidth <= 45 * magnification Then
                nNoteMaxWidth = 270 * magnification
            End If
            Me.Split_With_NoteBook.Width = nNoteMaxWidth
        Else
            ' Collapsing twice stores the already-collapsed width, which the threshold above then
            ' turns into the default width.
            nNoteMaxWidth = Me.Split_With_NoteBook.Width
            Me.Split_With_NoteBook.Width = magnification * Me.Split_With_NoteBook.MinSize
        End If
    End Sub

    ''' <summary>
    ''' Same collapse and restore rule as NoteBook_Size_Animation, applied to the view splitter.
    ''' </summary>
    Public Sub View_Size_Animation(ByVal bExpand As Boolean)
        Dim magnification As Single = Me.CurrentAutoScaleDimensions.Width / 96
        If bExpand Then
            If nViewMaxWidth <= 45 * magnification Then
                nViewMaxWidth = 270 * magnification
            End If
            Me.Split_With_View.Width = nViewMaxWidth
        Else
            nViewMaxWidth = Me.Split_With_View.Width
            Me.Split_With_View.Width = magnification * Me.Split_With_View.MinSize
        End If
    End Sub

    ''' <summary>
    ''' Unlike the width versions, there is no minimum check: expanding sets exactly the height
    ''' saved by the last collapse.
    ''' </summary>
    Public Sub Work_Size_Animation(ByVal bExpand As Boolean)

        If bExpand Then
            Me.Split_WorkPanel.Height = nWorkMaxHeight
        Else
            nWorkMaxHeight = Me.Split_WorkPanel.Height
            Dim magnification As Single = Me.CurrentAutoScaleDimensions.Height / 96
            Me.Split_WorkPanel.Height = magnification * Me.Split_WorkPanel.MinSize
        End If

    End Sub

    ''' <summary>
    ''' Same as Work_Size_Animation, for the menu splitter's height.
    ''' </summary>
    Public Sub MainMenu_Size_Animation(ByVal bExpand As Boolean)

        If bExpand Then
            Me.Split_Menu_Others.Height = nMenuMaxHeight
        Else
            nMenuMaxHeight = Me.Split_Menu_Others.Height
            Dim magnification As Single = Me.CurrentAutoScaleDimensions.Height / 96
            Me.Split_Menu_Others.Height = magnification * Me.Split_Menu_Others.MinSize
        End If

    End Sub

    ''' <summary>
    ''' Takes focus from the rich-text box first so that its edits are committed before the modal
    ''' box takes input.
    ''' </summary>
    Public Sub ShowObvanorMsgBox(ByVal sMsg As String)
        If Not frmGr.RTB Is Nothing Then
            frmGr.RTB_LostFocus(True)
        End If
        Dim msgBox1 As New ObvanorMsgBox(sMsg, Me)
        msgBox1.ShowDialog()
        msgBox1.Dispose()
    End Sub

    ''' <summary>
    ''' Behaves exactly like ShowObvanorMsgBox.
    ''' </summary>
    Public Sub ShowObvanorMsgBoxWithMaker(ByVal sMsg As String)
        If Not frmGr.RTB Is Nothing Then
            frmGr.RTB_LostFocus(True)
        End If
        Dim msgBox1 As New ObvanorMsgBox(sMsg, Me)
        msgBox1.ShowDialog()
        msgBox1.Dispose()
    End Sub

    Public Function ShowObvanorStreamkeepDataMsg() As DialogResult

        Dim StramkeepDataMSG As New ObvanorMsgKeepData(Me)
        Dim ret As DialogResult = StramkeepDataMSG.ShowDialog()

        Return ret
    End Function
    ''' <summary>
    ''' Hides the "don't show again" option and discards its result.
    ''' </summary>
    Public Function ShowObvanorMsgBoxOkCancel(ByVal sMsg As String) As DialogResult
        Dim bAsk As Boolean
        Return ShowObvanorMsgBoxOkCancel(sMsg, False, bAsk)
    End Function

    ''' <summary>
    ''' bAskDntShow decides whether the box offers the "don't show again" option. The user's choice
    ''' is copied back through bAskDntShowRtn after the dialog closes.
    ''' </summary>
    Public Function ShowObvanorMsgBoxOkCancel(ByVal sMsg As String, ByVal bAskDntShow As Boolean, ByRef bAskDntShowRtn As Boolean) As DialogResult
        If Not frmGr.RTB Is Nothing Then
            frmGr.RTB_LostFocus(True)
        End If

        Dim msgBox1 As New ObvanorMsgBoxOKCancel(sMsg, Me)
        msgBox1.bCheckAsk = bAskDntShow
        Dim ret As Object = msgBox1.ShowDialog()
        bAskDntShowRtn = msgBox1.bCheckAskRtn
        Return CType(ret, DialogResult)
    End Function

    ''' <summary>
    ''' Returns -1 without showing anything when connect messages are turned off. Otherwise it maps
    ''' Retry to 0, OK to 1 and Cancel to -1, and any other result returns 0, the default value of
    ''' rr.
    ''' </summary>
    Public Function ShowObvanorMsgBox3Button(ByVal sMsg As String) As Integer


        If bShowConnectMsg = False Then
            Return -1
        End If

        If Not frmGr.RTB Is Nothing Then
            frmGr.RTB_LostFocus(True)
        End If
        Dim msgBox1 As New ObvanorMsgBox3Button(sMsg, Me)
        Dim ret As DialogResult = msgBox1.ShowDialog()
        msgBox1.Dispose()

        If ret = DialogResult.Retry Then
            Return 0
        ElseIf ret = DialogResult.OK Then
            Return 1
        ElseIf ret = DialogResult.Cancel Then
            Return -1
        End If
        Dim rr As Integer
        Return rr

    End Function

End Class
