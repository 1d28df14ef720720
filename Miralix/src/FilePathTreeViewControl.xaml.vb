' Shows notebook files as a flat list of DirectoryTreeViewItem entries and lets the user select,
' open, create, rename and delete them, keeping the disk files, the SQLite tables and the owning
' MDIParent1forWPF and frmGround windows in step. The same control can be filled from three
' sources: the main folder plus its Conflict subfolder, the Imports folder, or the BroadCasts
' folder. Each item's Tag holds its full file path, which the selection and duplicate checks
' compare against. Two kinds of selection run side by side: the tree's own IsSelected, tracked in
' CurrentTreeviewitem for the open book, and a Ctrl/Shift multi-selection kept in selectedItems
' and shown by repainting brushes. SetOwnerHandle must be called before any menu, drop or delete
' path runs, since those call into frmMDI and frmGr.
Imports System.Windows.Controls
Imports System.IO
Imports System.Windows
Imports System.Windows.Media
Imports System.Threading
Imports BizCom

Partial Public Class FilePathTreeViewControl
    Inherits UserControl
    ''' <summary>
    ''' Used as a set of the items in the Ctrl/Shift multi-selection, and the String values are
    ''' always Nothing. Adds go through ChangeSelectedState, which paints the item first, and
    ''' removes go through Deselect, which repaints it, so the dictionary and the brushes stay in
    ''' step.
    ''' </summary>
    Private selectedItems As Dictionary(Of TreeViewItem, String) = New Dictionary(Of TreeViewItem, String)
    ''' <summary>
    ''' Owner windows; both stay Nothing until SetOwnerHandle runs.
    ''' </summary>
    Private frmMDI As MDIParent1forWPF
    Private frmGr As frmGround
    ''' <summary>
    ''' Only the left Ctrl key is read, so holding right Ctrl gives a plain click in
    ''' ClickTreeViewItem.
    ''' </summary>
    Private ReadOnly Property CtrlPressed() As Boolean
        Get
            Return (System.Windows.Input.Keyboard.IsKeyDown(System.Windows.Input.Key.LeftCtrl))
        End Get
    End Property

    ''' <summary>
    ''' Only the left Shift key is read, as with CtrlPressed.
    ''' </summary>
    Private ReadOnly Property ShiftPressed() As Boolean
        Get
            Return (System.Windows.Input.Keyboard.IsKeyDown(System.Windows.Input.Key.LeftShift))
        End Get
    End Property

    ''' <summary>
    ''' Restores the unselected brushes and drops the item from the multi-selection; an item not in
    ''' the dictionary is harmless here, since Dictionary.Remove then just returns False.
    ''' </summary>
    Private Sub Deselect(ByVal treeViewItem As TreeViewItem)
        treeViewItem.Foreground = New SolidColorBrush(Color.FromArgb(&HFF, &HAF, &HAF, &HAF))
        treeViewItem.Background = New SolidColorBrush(Color.FromArgb(&HC8, &H33, &H33, &H33))
        selectedItems.Remove(treeViewItem)
    End Sub
    ''' <summary>
    ''' Adds an unselected item to the multi-selection. For an item already in it, bToggle True
    ''' removes it (Ctrl-click), while bToggle False leaves it selected, as Shift ranges and
    ''' OpenFileSelect need.
    ''' </summary>
    Private Sub ChangeSelectedState(ByVal treeViewItem As TreeViewItem, Optional ByVal bToggle As Boolean = True)
        If Not selectedItems.ContainsKey(treeViewItem) Then
            PaintSelectedState(treeViewItem)
            selectedItems.Add(treeViewItem, Nothing)
        Else
            If bToggle Then
                Deselect(treeViewItem)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Paints the highlight only; callers add the item to selectedItems themselves.
    ''' </summary>
    Private Sub PaintSelectedState(ByVal treeViewItem As TreeViewItem)
        treeViewItem.Foreground = New SolidColorBrush(Color.FromArgb(&HFF, &HFF, &HFF, &HFF))
        treeViewItem.Background = New SolidColorBrush(Color.FromArgb(&HFF, &H26, &H26, &H26))
    End Sub

    ''' <summary>
    ''' A drag over the control is refused while the broadcast panel is active, so nothing can be
    ''' dropped into the broadcast list.
    ''' </summary>
    Private Sub FilePathTreeViewControl_DragEnter(sender As Object, e As DragEventArgs) Handles Me.DragEnter

        If nCurrentNotePanel = Select_Collection.BroadCast Then
            e.Effects = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Delete acts on the whole multi-selection, not just the focused item.
    ''' </summary>
    Private Sub FilePathTreeViewControl_KeyUp(sender As Object, e As Input.KeyEventArgs) Handles Me.KeyUp
        If e.Key = Input.Key.Delete Then
            ContentsDeleteExternCall()
        End If
    End Sub

    Private Sub FilePathTreeViewControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        LoadToolTip(True)

    End Sub

    ''' <summary>
    ''' Re-reads the locale font and the menu header strings each time, so calling it again picks up
    ''' the current locale.
    ''' </summary>
    Public Sub LoadToolTip(ByVal bInit As Boolean)

        FilePathTreeView.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))

        ContentsNewBookAdd.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        ContentsNewBookAdd.Header = CBizCom.PSMGetString(1111)

        ContentsDelete.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        ContentsDelete.Header = CBizCom.PSMGetString(1034)

        ContentsNameChange.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        ContentsNameChange.Header = CBizCom.PSMGetString(1133)

    End Sub

    ''' <summary>
    ''' Most handlers here dereference frmMDI or frmGr, so this must run before the user can open
    ''' the menu, drop files or delete.
    ''' </summary>
    Public Sub SetOwnerHandle(ByVal hWnd As MDIParent1forWPF, ByVal _frmGr As frmGround)
        frmMDI = hWnd
        frmGr = _frmGr
    End Sub

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Binding expressions in the XAML resolve against the control itself.
        Me.DataContext = Me
        ' SyncList is replaced with a new empty list every time an instance is built.
        SyncList = New ArrayList

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Newtreeviewitem As DirectoryTreeViewItem
    ''' <summary>
    ''' The book whose item is the tree's current selection; OpenFileSelect sets it and
    ''' Contents_Delete clears it when that item is removed.
    ''' </summary>
    Public CurrentTreeviewitem As DirectoryTreeViewItem
    ''' <summary>
    ''' The item the context menu acts on, set by a right-click outside network/stream mode and by
    ''' ContentsDeleteExternCall for each item it deletes.
    ''' </summary>
    Public ContextTreeviewItem As DirectoryTreeViewItem
    ''' <summary>
    ''' Enables the context-menu entries as (delete, rename, new). While networking or streaming all
    ''' three are off. Otherwise the Miralix folder gives new only. The Conflict root gives rename
    ''' only, and other Conflict items give delete and rename. DI gives delete only, and BroadCasts
    ''' gives delete and rename. Any other folder, including items whose Folder was set to "1",
    ''' gives all three.
    ''' </summary>
    Public Sub FilePathTreeViewControl_MouseRightButtonUp(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles Me.MouseRightButtonUp
        Dim tvItem As DirectoryTreeViewItem = SearchContentParent(e.OriginalSource, GetType(DirectoryTreeViewItem))
        ' When no DirectoryTreeViewItem is found for the clicked element, at most the new-book
        ' entry is enabled and the menu opens without changing ContextTreeviewItem.
        If tvItem Is Nothing Then
            If m_bStartNetworking Or m_bStreamConnect Then
                ContextMenuItem_Visible(False, False, False)
            Else
                ContextMenuItem_Visible(False, False, True)
            End If
            Me.FilePathTreeView.ContextMenu.IsOpen = True
            Return
        End If

        If FilePathTreeView.ContextMenu.IsOpen = False Then
            FilePathTreeView.ContextMenu.IsOpen = True
        End If

        ' In network or stream mode ContextTreeviewItem keeps the item from an earlier
        ' right-click, but every entry is disabled then.
        If m_bStartNetworking Or m_bStreamConnect Then
            ContextMenuItem_Visible(False, False, False)
        Else
            ContextTreeviewItem = tvItem
            Select Case tvItem.Folder
                Case "Miralix"
                    ContextMenuItem_Visible(False, False, True)
                Case "Conflict"
                    If tvItem.Text.Equals("Conflict") Then
                        ContextMenuItem_Visible(False, True, False)
                    Else
                        ContextMenuItem_Visible(True, True, False)
                    End If
                Case "DI"
                    ContextMenuItem_Visible(True, False, False)
                Case "BroadCasts"
                    ContextMenuItem_Visible(True, True, False)
                Case Else
                    ContextMenuItem_Visible(True, True, True)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' File drops are ignored here and left to FilePathTreeView_Drop; any other drop moves the note
    ''' whose path is in the selected item's Tag.
    ''' </summary>
    Private Sub FilePathTreeViewControl_Drop(sender As Object, e As DragEventArgs) Handles Me.Drop
        If e.Data.GetDataPresent(System.Windows.Forms.DataFormats.FileDrop) Then
        ElseIf FilePathTreeView.SelectedItem IsNot Nothing Then
            frmMDI.MoveNote(FilePathTreeView.SelectedItem.Tag)
        End If
    End Sub

    ''' <summary>
    ''' Opens only the first dropped file whose extension, compared in lower case, is lol2 or
    ''' miralix, then stops. For example, dropping a.txt, b.LOL2 and c.lol2 opens b.LOL2 alone.
    ''' </summary>
    Private Sub FilePathTreeView_Drop(ByVal sender As Object, ByVal e As System.Windows.DragEventArgs) Handles FilePathTreeView.Drop
        If e.Data.GetDataPresent(System.Windows.Forms.DataFormats.FileDrop) Then
            Dim files() As String = CType(e.Data.GetData(System.Windows.Forms.DataFormats.FileDrop), String())
            Dim i As Integer
            For i = 0 To files.Length - 1
                Dim mType As String = System.IO.Path.GetExtension(files(i)).TrimStart("."c)
                Select Case mType.ToLower
                    Case "lol2", "miralix"
                        frmGr.OpenFile(files(i))
                        Return
                End Select
            Next
        End If
    End Sub

    Private Sub ContentsNewBookAdd_Click(sender As Object, e As RoutedEventArgs) Handles ContentsNewBookAdd.Click
        Contents_NewFile()
    End Sub

    Private Sub ContentsNameChange_Click(sender As Object, e As RoutedEventArgs) Handles ContentsNameChange.Click
        Contents_NameChange(ContextTreeviewItem)
    End Sub

    ''' <summary>
    ''' Menu deletion goes through the main window rather than calling Contents_Delete here.
    ''' </summary>
    Private Sub ContentsDelete_Click(sender As Object, e As RoutedEventArgs) Handles ContentsDelete.Click
        frmMDI.DeleteSelectedBook()
    End Sub


    ''' <summary>
    ''' Deletes every multi-selected item, asking for confirmation for each one. The keys are copied
    ''' first because each Contents_Delete calls Deselect, which removes from selectedItems and
    ''' would break a loop over its live Keys.
    ''' </summary>
    Public Sub ContentsDeleteExternCall()
        Dim nSelectCount As Integer = selectedItems.Count
        Dim selectList As New ArrayList

        For Each v As DirectoryTreeViewItem In selectedItems.Keys
            selectList.Add(v)
        Next
        Dim nCount As Integer = 0
        ConsoleWriteLine("ncurrentnotepanel = {0}", nCurrentNotePanel)
        For Each v As DirectoryTreeViewItem In selectList
            nCount += 1
            ContextTreeviewItem = v
            ' Only the last deletion passes bPageRefresh True, so pages are reset at most once.
            ' With three items selected, calls one and two pass False and call three passes True.
            If nCount = nSelectCount Then
                Contents_Delete(ContextTreeviewItem, False, True)
            Else
                Contents_Delete(ContextTreeviewItem, False, False)
            End If
        Next
        ConsoleWriteLine("ncurrentnotepanel = {0}", nCurrentNotePanel)
        ' Pages are also reset here when no book is current afterwards, which covers an empty
        ' selection, where no Contents_Delete ran.
        If CurrentTreeviewitem Is Nothing Then
            frmGr.CloseAllPage(False)
            frmGr.OpenInitFile2(False)

            bMakeWorkLeftPageNum = False
            bMakeWorkRightPageNum = False
            frmMDI.CheckClientInfoOpen()
        End If
    End Sub


    ''' <summary>
    ''' Creates a new notebook after asking for its name. With bSilent the file is built and saved
    ''' directly without disturbing the open pages; otherwise the open pages are closed and the new
    ''' book becomes the current one. Returns the file name prefixed with a backslash, or an empty
    ''' string if the dialog is not confirmed.
    ''' </summary>
    Public Function Contents_NewFile(Optional ByVal bSilent As Boolean = False) As String
        If FilePathTreeView.Items.Count = 0 Then 'first generate new book
            frmGr.m_bModified = True
        End If

        frmGr.CheckModifySave(True)

        Dim frmImage As dropboxFileName

        frmImage = New dropboxFileName(1111, frmMDI)

        Dim bConfirm As Boolean
        ' Finds the first free default name. With 4 books it tries the prefix plus " 5"; if a book
        ' already has that name it tries " 6", and so on until SelectBookIDByBookName returns no
        ' rows.
        Dim nBookCnt As Integer = SqliteHelper.GetBookCount
        Dim newFilename As String = ""
        bConfirm = False
        While bConfirm = False
            newFilename = CBizCom.PSMGetString(1273) & " " & (nBookCnt + 1).ToString
            Dim dt As DataTable = SqliteHelper.SelectBookIDByBookName(newFilename)
            If dt.Rows.Count > 0 Then
                nBookCnt = nBookCnt + 1
            Else
                bConfirm = True
            End If
        End While

        Dim szFileName As String = newFilename
        frmImage.m_szDefaultName = szFileName

        Dim retFileName As String = ""
        If frmImage.ShowDialog() = Windows.Forms.DialogResult.OK Then
            UnSelectedItem()
            If (bSilent) Then
                ' Only the file name of CheckFileNameToChange's result is kept and re-joined to
                ' DEFAULT_PATH, while the name typed in the dialog stays the display name.
                Dim tempFilename As String = String.Format("{0}\{1}", CBizCom.DEFAULT_PATH, frmImage.GetBookname)
                tempFilename = CheckFileNameToChange(tempFilename, True, String.Empty)


                Dim szDisplayName As String = frmImage.GetBookname
                Dim nWritefile As String = String.Format("{0}\{1}", CBizCom.DEFAULT_PATH, Path.GetFileName(tempFilename))

                ' Builds a one-page book in memory from the bundled note background with default
                ' calibration, then saves it through a new CRedo instead of frmGr.BoardSave, so
                ' the book already open is untouched.
                Dim tmpNewImage As CDrawings
                tmpNewImage = New CDrawings
                Dim szBgFile As String = System.Windows.Forms.Application.StartupPath & "\Gallery\Note\no_01.png"
                Dim bgBmp As Object = New Bitmap(szBgFile)
                tmpNewImage.SetBKImg(bgBmp)
                tmpNewImage.m_Layout = 3

                Dim workSheet As CWorkSheet
                workSheet = New CWorkSheet
                workSheet.Add(tmpNewImage)
                workSheet.smartMakerPosition = SmartMakerStationPosition
                workSheet.modelCode = ObvanorModelCodeLast

                'set caliRect, CaliSize
                workSheet.calibrationRect = WORKAREA_RECT_DEFAULT
                workSheet.calibrationSize = CInt(Fix(GetCaliSizeFromWorkToStream(WORKAREA_RECT_DEFAULT)))

                Dim BoardSave As CRedo = New CRedo(frmGr)
                BoardSave.Add(workSheet)
                BoardSave.bookName = szDisplayName
                frmGr.SaveFileToPnf(nWritefile, BoardSave, szDisplayName, False, True, nWritefile)

                DoAddFileViewItem(nWritefile, szDisplayName, True)
                ' Registers the new file in the file table under its backslash-prefixed name,
                ' using BoardSave.bookId and workSheet.workSheetId.
                SqliteHelper.InsertFileTable("\" & Path.GetFileName(tempFilename), 0, BoardSave.bookId, workSheet.workSheetId, 0, False, BoardSave.bookName, 0, False, workSheet.title, False, False)
                retFileName = "\" & Path.GetFileName(tempFilename)
            Else

                ' The open book is closed, and frmGr's own board is renamed and pointed at the new
                ' path, so the new book replaces what was on screen.
                frmGr.CloseAllPage(False)

                Dim tempFilename As String = String.Format("{0}\{1}", CBizCom.DEFAULT_PATH, frmImage.GetBookname)
                tempFilename = CheckFileNameToChange(tempFilename, True, String.Empty)


                Dim szDisplayName As String = frmImage.GetBookname
                Dim nWritefile As String = String.Format("{0}\{1}", CBizCom.DEFAULT_PATH, Path.GetFileName(tempFilename))

                frmGr.m_szOPenFileName = nWritefile
                frmGr.BoardSave.bookName = szDisplayName
                frmGr.DoTimeTravel(frmGr.BoardSave, True, True)

                ' Calibration is reset to the default work area in the board, the global setting
                ' and both menu checkmarks before the first save.
                frmGr.SetCaliWorkSheet(WORKAREA_RECT_DEFAULT)
                SetCaliWorkArea(WORKAREA_RECT_DEFAULT, False)
                frmMDI.SetCaliWorkAreaChecked(GetDefaultWorkAreaType(False), False)
                frmMDI.WorkPanelControl1.MenuToolBar.SetCaliWorkAreaChecked(GetDefaultWorkAreaType(False))
                frmGr.SetCaliWorkAreaEachPage(frmGr.GetCurrentWorkSheet, True, False)

                frmGr.SaveFile(nWritefile, szDisplayName, True)

                DoAddFileViewItem(nWritefile, szDisplayName)

                bMakeWorkLeftPageNum = False
                bMakeWorkRightPageNum = False
                frmMDI.CheckClientInfoOpen()
                retFileName = "\" & Path.GetFileName(tempFilename)

            End If

            frmMDI.MainMenuUIEnabled(True, 3)
            frmMDI.ViewPanelControl1.UIEnabled(True, 3)
            frmMDI.WorkPanelControl1.UIEnabled(True, 3)
        End If
        Return retFileName
    End Function

    ''' <summary>
    ''' Adds the list item. In the normal case it then selects it, adds it to the move-note targets,
    ''' refreshes the preview and marks the board modified; silent mode only refreshes the move-note
    ''' list.
    ''' </summary>
    Public Sub DoAddFileViewItem(ByVal fullFileName As String, ByVal sDisplay As String, Optional ByVal bSilent As Boolean = False)
        AddFileViewItem(fullFileName, sDisplay)
        If (bSilent = False) Then
            OpenFileSelect(fullFileName)
            frmMDI.Additem_MoveNote(fullFileName)
            frmMDI.RefreshPreview()
            frmGr.m_bModified = True
            frmMDI.UnSelectedNoteBook(0)
        Else
            frmMDI.ViewPanelControl1.RefreshMoveNote()
        End If

    End Sub
    ''' <summary>
    ''' Renames a book's display name, not its file. The tree label, the open board's name and the
    ''' window title all change at once, even when the renamed item is not the open book.
    ''' </summary>
    Public Sub Contents_NameChange(ByVal _treeViewItem As DirectoryTreeViewItem)

        ' Notebooks in the Miralix folder cannot be renamed.
        If _treeViewItem.Folder.Equals("Miralix") Then
            Return
        End If

        Dim frmImage As dropboxFileName
        frmImage = New dropboxFileName(1133, frmMDI)

        frmImage.m_szDefaultName = _treeViewItem.Text
        If _treeViewItem.Folder.Equals("BroadCasts") Then
            frmImage.m_bBroadcast = True
        End If

        If Windows.Forms.DialogResult.OK = frmImage.ShowDialog Then
            Dim szRename As String
            Dim szCurrent As String
            ' m_szOPenFileName is repointed in the else branch and restored afterwards, so the
            ' open book's path is unchanged when this returns.
            szCurrent = frmGr.m_szOPenFileName
            szRename = frmImage.GetBookname
            _treeViewItem.Text = szRename
            frmGr.BoardSave.bookName = szRename

            frmMDI.SetTitleText(szRename)

            Dim strOpenFile As String = _treeViewItem.Tag.ToString()
            ' For an existing file, BookName and BookModify are set on the rows of the returned
            ' DataTable, and the book table is updated by BookID; with several rows, the BookID of
            ' the last row is used.
            If File.Exists(strOpenFile) Then
                Dim dtFileList As DataTable = SqliteHelper.SelectFileTableToFilePath(strOpenFile.Replace(CBizCom.DEFAULT_PATH, ""))
                If dtFileList IsNot Nothing AndAlso dtFileList.Rows.Count <> 0 Then
                    Dim strBookID As String = ""
                    For Each row As DataRow In dtFileList.Rows
                        row("BookName") = szRename
                        row("BookModify") = True
                        strBookID = row("BookID")
                    Next
                    SqliteHelper.UpdateBookInfoTableByBookID(strBookID, szRename)
                End If

                frmGr.CopyPNF(strOpenFile, True)
            Else
                ' When the file is missing, the board is saved under a path produced by
                ' CheckFileNameToChange.
                szRename = CheckFileNameToChange(strOpenFile, False, String.Empty)
                frmGr.m_szOPenFileName = szRename
                frmGr.SaveFile(szRename, frmImage.GetBookname, True)
            End If

            frmGr.m_szOPenFileName = szCurrent
            frmMDI.SelectBook(_treeViewItem.Tag.ToString)
            frmMDI.CheckClientInfoOpen()
        End If

    End Sub

    ''' <summary>
    ''' Removes one book from the list, the disk and the database. bConfirmMessageOff skips the
    ''' OK/Cancel prompt, and bPageRefresh lets batch callers defer resetting the pages to their
    ''' last call.
    ''' </summary>
    Public Sub Contents_Delete(ByVal _treeViewItem As DirectoryTreeViewItem, ByVal bConfirmMessageOff As Boolean, ByVal bPageRefresh As Boolean)
        ' Only the root entry, whose Tag is DEFAULT_PATH itself, is protected when it is the
        ' Miralix folder or is labelled Conflict. Any other item can be deleted.
        If _treeViewItem.Tag.ToString = CBizCom.DEFAULT_PATH Then
            If _treeViewItem.Folder.Equals("Miralix") Or _treeViewItem.Text.Equals("Conflict") Then
                Return
            End If
        End If

        Dim bRet As Boolean = True

        If bConfirmMessageOff = False Then
            Dim strMsg As String = ""
            ' The prompt shows a panel label, a backslash and the item text; the label is chosen
            ' by the active panel and stays empty for any other panel.
            Select Case nCurrentNotePanel
                Case Select_Collection.BroadCast
                    strMsg = CBizCom.PSMGetString(1269)
                Case Select_Collection.Collection
                    strMsg = CBizCom.PSMGetString(1273)
                Case Select_Collection.DI
                    strMsg = CBizCom.PSMGetString(1241)
            End Select

            bRet = (CBizCom.PNFMsgBox(CBizCom.PSMGetString(1050) & vbCrLf & "[" & strMsg & "\" & _treeViewItem.Text & "]", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok)
        End If

        If bRet Then
            Dim strPath As String = _treeViewItem.Tag.ToString
            ' Builds the file-table key. For a Tag under DEFAULT_PATH, the key is the part after
            ' that prefix: DEFAULT_PATH\BroadCasts\b.lol2 gives BroadCasts\b.lol2, so the lookup
            ' uses \BroadCasts\b.lol2. For any other Tag, only the file name is kept.
            Dim idx As Integer = strPath.IndexOf(CBizCom.DEFAULT_PATH)

            Dim BookID As String = ""

            Dim strFileName As String = ""
            If idx = 0 Then
                strFileName = strPath.Substring(idx + CBizCom.DEFAULT_PATH.Length).TrimStart("\"c)
            Else
                strFileName = Path.GetFileName(strPath)
            End If
            Dim dt As DataTable = SqliteHelper.SelectFileTableToFilePath(String.Format("\{0}", strFileName))

            ' The BookID is queued in the delete cache before the book's rows are removed further
            ' down.
            If Not dt Is Nothing And dt.Rows.Count > 0 Then
                BookID = dt.Rows(0)("BookID")
                SqliteHelper.InsertDeleteCacheBook(BookID)
            End If

            DeleteSyncList(strFileName)

            ' Detaching txtChanged stops the removed item from reselecting the context item later.
            RemoveHandler _treeViewItem.txtChanged, AddressOf OpenFileSelect_Before

            ' Items in this control's list are removed directly; otherwise the item is removed
            ' from whatever TreeView contains it.
            If FilePathTreeView.Items.IndexOf(_treeViewItem) > -1 Then
                FilePathTreeView.Items.Remove(_treeViewItem)
                _treeViewItem.Items.SortDescriptions.Add(New System.ComponentModel.SortDescription("Folder", System.ComponentModel.ListSortDirection.Ascending))
                _treeViewItem.Items.SortDescriptions.Add(New System.ComponentModel.SortDescription("Text", System.ComponentModel.ListSortDirection.Ascending))
            Else
                Dim tv As TreeView = SearchContentParent(_treeViewItem, GetType(TreeView))
                If tv.Items.IndexOf(_treeViewItem) > -1 Then
                    tv.Items.Remove(_treeViewItem)
                End If
            End If
            ' A failed delete is retried once after 100 ms. A second failure is ignored, leaving
            ' the file on disk while its list and database entries go.
            If File.Exists(strPath) Then
                Try
                    File.Delete(strPath)
                Catch ex As Exception
                    Thread.Sleep(100)
                    Try
                        File.Delete(strPath)
                    Catch ex2 As Exception

                    End Try

                End Try
            End If

            ' Clears both kinds of selection for the removed item before CurrentTreeviewitem is
            ' compared below.
            If selectedItems IsNot Nothing Then
                Deselect(_treeViewItem)
                _treeViewItem.IsSelected = False
            End If
            If _treeViewItem Is CurrentTreeviewitem Then
                CurrentTreeviewitem = Nothing
            End If

            ' Import and broadcast items refresh their counters in the main window instead of
            ' running DBDelete and the move-note removal that other books need.
            If (_treeViewItem.Folder.Equals("DI")) Then
                SqliteHelper.DeleteDIImportFileTableWithFileName(_treeViewItem.Tag.ToString())
                frmMDI.RefreshImportCount()
                frmMDI.ChangeImportVisible(False)
            ElseIf _treeViewItem.Folder.Equals("BroadCasts") Then
                frmMDI.RefreshBroadcastCount()
                frmMDI.BroadCastVisible(False)
            Else
                DBDelete(Path.GetFileNameWithoutExtension(strPath), String.Format("\{0}", strFileName))
                frmMDI.Delitem_MoveNote(strPath)
            End If

            ConsoleWriteLine("nCurrent = {0}", nCurrentNotePanel)

            ' CurrentTreeviewitem is Nothing at this point whenever the deleted item was current,
            ' so the reset runs in that case and whenever no book was open.
            If bPageRefresh = True Then
                If _treeViewItem Is CurrentTreeviewitem Or CurrentTreeviewitem Is Nothing Then
                    CurrentTreeviewitem = Nothing
                    frmGr.CloseAllPage(False)
                    frmGr.OpenInitFile2(False)

                    bMakeWorkLeftPageNum = False
                    bMakeWorkRightPageNum = False
                    frmMDI.CheckClientInfoOpen()
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Clears only the tree's IsSelected flags; multi-selection highlights stay.
    ''' </summary>
    Public Sub UnSelectAllItems()
        For Each _treeViewItem As TreeViewItem In FilePathTreeView.Items
            _treeViewItem.IsSelected = False
        Next
    End Sub

    ''' <summary>
    ''' Deletes every item whose Tag is in arrList, without a prompt and without resetting pages,
    ''' then empties arrList. Matches are collected first because Contents_Delete removes items from
    ''' the collection being scanned.
    ''' </summary>
    Public Sub DeleteStreamDupFile(ByVal arrList As ArrayList)
        UnSelectedItem()
        Dim list As New ArrayList
        For Each _treeViewItem As TreeViewItem In FilePathTreeView.Items
            If arrList.Contains(_treeViewItem.Tag) Then
                list.Add(_treeViewItem)
            End If
        Next
        For Each _treeViewItem As TreeViewItem In list
            Contents_Delete(_treeViewItem, True, False)
        Next
        arrList.Clear()
    End Sub

    ''' <summary>
    ''' bStreamFailDelete doubles as the no-prompt flag, so True deletes silently. The tree's
    ''' selection takes precedence over ContextTreeviewItem.
    ''' </summary>
    Public Sub CurrentContentsDelete(ByVal bStreamFailDelete As Boolean)
        If FilePathTreeView.SelectedItem IsNot Nothing Then
            Contents_Delete(FilePathTreeView.SelectedItem, bStreamFailDelete, True)
        Else
            Contents_Delete(ContextTreeviewItem, bStreamFailDelete, True)
        End If

    End Sub

    ''' <summary>
    ''' Sets IsEnabled, so disabled entries stay visible in the menu.
    ''' </summary>
    Private Sub ContextMenuItem_Visible(ByVal bDel As Boolean, ByVal bName As Boolean, ByVal bNew As Boolean)
        ContentsDelete.IsEnabled = bDel
        ContentsNameChange.IsEnabled = bName
        ContentsNewBookAdd.IsEnabled = bNew

    End Sub

    ''' <summary>
    ''' Clears the tree's selection and the whole multi-selection; the keys are copied to a list
    ''' first because Deselect removes from selectedItems.
    ''' </summary>
    Public Sub UnSelectedItem()
        If FilePathTreeView.SelectedItem IsNot Nothing Then
            Dim TargetItem As DirectoryTreeViewItem = FilePathTreeView.SelectedItem
            TargetItem.IsSelected = False
        End If

        Dim deselectList As List(Of TreeViewItem) = New List(Of TreeViewItem)()

        For Each v As TreeViewItem In selectedItems.Keys
            deselectList.Add(v)
        Next

        For Each v As TreeViewItem In deselectList
            Deselect(v)
        Next
    End Sub

    Public Sub VisibleCloudList(ByVal bVisible As Boolean)
        ' Collapsed, not Hidden, so the control gives up its layout space.
        Me.Visibility = If(bVisible, System.Windows.Visibility.Visible, System.Windows.Visibility.Collapsed)
    End Sub

    Public Function getItemCount() As Integer
        Return FilePathTreeView.Items.Count
    End Function

    ''' <summary>
    ''' Rebuilds the main list from .lol2 files directly in DEFAULT_PATH and in its Conflict
    ''' subfolder. A missing Conflict folder throws inside the Try, and then only the main files are
    ''' listed.
    ''' </summary>
    Public Sub BookRefresh()

        If FilePathTreeView IsNot Nothing Then
            FilePathTreeView.Items.Clear()

            Dim di As DirectoryInfo = New DirectoryInfo(CBizCom.DEFAULT_PATH)
            Dim fis() As FileInfo
            fis = di.GetFiles("*.lol2", SearchOption.TopDirectoryOnly)

            Dim diConflict As DirectoryInfo = New DirectoryInfo(CBizCom.DEFAULT_PATH & "\Conflict")
            Dim afs() As FileInfo

            Dim fs As List(Of FileSystemInfo)
            fs = New List(Of FileSystemInfo)
            fs.AddRange(fis)

            If diConflict IsNot Nothing Then
                Try
                    afs = diConflict.GetFiles("*.lol2", SearchOption.TopDirectoryOnly)
                    fs.AddRange(afs)
                Catch ex As Exception

                End Try

            End If

            ' Sorted with the oldest creation time first. AddFileViewItemInTreeView inserts each
            ' item at index 0, so the newest file ends up at the top.
            fs.Sort(Function(d1 As FileSystemInfo, d2 As FileSystemInfo) d1.CreationTime.CompareTo(d2.CreationTime))

            For Each FileSystemInfo As FileSystemInfo In fs
                ' The path is written as the program writes its own (DEFAULT_PATH & "\" & name), which FullName
                ' matches on Windows only: under Mono its separators are '/'.
                Dim FileItem As String = CBizCom.DEFAULT_PATH & If(Array.IndexOf(fis, FileSystemInfo) < 0, "\Conflict\", "\") & FileSystemInfo.Name

                If Path.GetExtension(FileItem).ToLower.Equals(".lol2") Then
                    If FilePathTreeView.Items.Contains(New Predicate(Of DirectoryTreeViewItem)(Function(ByVal s1 As DirectoryTreeViewItem) (s1.Tag.ToString.Equals(FileItem)))) = False Then
                        AddFileViewItem(FileItem, String.Empty)
                    Else
                        ConsoleWriteLine("{0} not found===================", FileItem)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as OpenFileSelect without touching cover images. Returns Nothing when no Tag
    ''' matches, and then CurrentTreeviewitem still refers to the old item although it is no longer
    ''' selected.
    ''' </summary>
    Public Function OpenFileSelectAll(ByVal filepath As String) As DirectoryTreeViewItem
        If CurrentTreeviewitem IsNot Nothing Then
            CurrentTreeviewitem.IsSelected = False
            ConsoleWriteLine("before current tree item = {0}", CurrentTreeviewitem.Tag.ToString())
            Deselect(CurrentTreeviewitem)
        End If


        For Each _treeViewItem As DirectoryTreeViewItem In FilePathTreeView.Items
            If _treeViewItem.Tag.ToString().Equals(filepath) Then
                ConsoleWriteLine("changed current tree item = {0}", filepath)
                CurrentTreeviewitem = _treeViewItem
                CurrentTreeviewitem.IsSelected = True
                ChangeSelectedState(_treeViewItem, False)
                Return _treeViewItem
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Makes the item whose Tag equals filepath the current one and returns it, or Nothing if no
    ''' Tag matches. Non-Conflict items get Folder "1" and open/closed cover images built from
    ''' coverIdx, and Int32.Parse throws if coverIdx is not numeric. Conflict items keep their fixed
    ''' cover.
    ''' </summary>
    Public Function OpenFileSelect(ByVal filepath As String) As DirectoryTreeViewItem
        Dim defaultCoverIdx As Object
        If CurrentTreeviewitem IsNot Nothing Then
            CurrentTreeviewitem.IsSelected = False
            ConsoleWriteLine("before current tree item = {0}", CurrentTreeviewitem.Tag.ToString())

            If CurrentTreeviewitem.Folder = "Conflict" Then

            Else
                If (Int32.Parse(CurrentTreeviewitem.coverIdx) > 12 Or Int32.Parse(CurrentTreeviewitem.coverIdx) < 1) Then
                    defaultCoverIdx = "1"
                End If

                Dim newSelectedCoverImagePath As String = "pack://application:,,,/Resources/Folder/closeNote/" + String.Format("collection_{0:00#}", CurrentTreeviewitem.coverIdx) + ".png"
                Dim newUnSelectedCoverImagePath As String = "pack://application:,,,/Resources/Folder/openNote/" + String.Format("open_collection_{0:00#}", CurrentTreeviewitem.coverIdx) + ".png"
                CurrentTreeviewitem.Folder = "1"
                CurrentTreeviewitem.SelectedCoverImage = New System.Windows.Media.Imaging.BitmapImage(New Uri(newUnSelectedCoverImagePath))
                CurrentTreeviewitem.UnSelectedCoverImage = New System.Windows.Media.Imaging.BitmapImage(New Uri(newSelectedCoverImagePath))
            End If

            ' The old item leaves the multi-selection. ChangeSelectedState with bToggle False
            ' below keeps the new item highlighted even if it was already selected.
            Deselect(CurrentTreeviewitem)
        End If


        For Each _treeViewItem As DirectoryTreeViewItem In FilePathTreeView.Items
            If _treeViewItem.Tag.ToString().Equals(filepath) Then
                ConsoleWriteLine("changed current tree item = {0}", filepath)
                CurrentTreeviewitem = _treeViewItem
                CurrentTreeviewitem.IsSelected = True

                If CurrentTreeviewitem.Folder = "Conflict" Then

                Else
                    If (Int32.Parse(CurrentTreeviewitem.coverIdx) > 12 Or Int32.Parse(CurrentTreeviewitem.coverIdx) < 1) Then
                        defaultCoverIdx = "1"
                    End If

                    Dim newSelectedCoverImagePath As String = "pack://application:,,,/Resources/Folder/openNote/" + String.Format("open_collection_{0:00#}", CurrentTreeviewitem.coverIdx) + ".png"
                    Dim newUnSelectedCoverImagePath As String = "pack://application:,,,/Resources/Folder/closeNote/" + String.Format("collection_{0:00#}", CurrentTreeviewitem.coverIdx) + ".png"
                    CurrentTreeviewitem.Folder = "1"
                    CurrentTreeviewitem.SelectedCoverImage = New System.Windows.Media.Imaging.BitmapImage(New Uri(newSelectedCoverImagePath))
                    CurrentTreeviewitem.UnSelectedCoverImage = New System.Windows.Media.Imaging.BitmapImage(New Uri(newUnSelectedCoverImagePath))
                End If

                ChangeSelectedState(_treeViewItem, False)
                Return _treeViewItem
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Handler for each book item's txtChanged event; reselects the last right-clicked item.
    ''' </summary>
    Public Sub OpenFileSelect_Before()
        If ContextTreeviewItem IsNot Nothing Then
            OpenFileSelect(ContextTreeviewItem.Tag)

        End If
    End Sub

    ''' <summary>
    ''' Only the first row's BookID is used, and the loop exits after one pass, so a name shared by
    ''' several books deletes data for one of them only. With no row nothing is deleted, including
    ''' the file-table entry.
    ''' </summary>
    Private Sub DBDelete(ByVal FileName As String, ByVal FilePath As String)

        Dim dt As DataTable = SqliteHelper.SelectBookIDByBookName(FileName)
        Dim strBookID As String = String.Empty

        For Each row As DataRow In dt.Rows
            If String.IsNullOrEmpty(strBookID) Then strBookID = row("BookID")
            SqliteHelper.DeleteWorkSheetTagById(strBookID)
            SqliteHelper.DeleteTagDataTableByBookId(strBookID)
            SqliteHelper.DeleteFileTableToFilePath(FilePath)
            SqliteHelper.DeleteBookOpenInfoTableToBookID(strBookID)
            SqliteHelper.DeleteCoverVersionWithBookID(strBookID)
            Exit For
        Next
    End Sub

    ''' <summary>
    ''' Builds a list item for a book file. The label is the BookName from the file table if a row
    ''' exists. Otherwise it is the given displayName without its extension, then the name
    ''' frmGr.SetInfo returns, then the file name without its extension.
    ''' </summary>
    Public Sub AddFileViewItem(ByVal fullname As String, ByVal displayName As String)
        Dim dt As DataTable = SqliteHelper.SelectFileTableToFilePath(String.Format("\{0}", Path.GetFileName(fullname)))
        Dim _fileTreeViewItem As DirectoryTreeViewItem = New DirectoryTreeViewItem(New DirectoryInfo(CBizCom.DEFAULT_PATH), False)
        ' A path containing Conflict anywhere gets the fixed conflict cover and keeps Folder
        ' "Conflict".
        If fullname.Contains("Conflict") Then
            _fileTreeViewItem.Folder = "Conflict"
            _fileTreeViewItem.SelectedCoverImage = New System.Windows.Media.Imaging.BitmapImage(New Uri("pack://application:,,,/Resources/Folder/nb_30.png"))
            _fileTreeViewItem.UnSelectedCoverImage = New System.Windows.Media.Imaging.BitmapImage(New Uri("pack://application:,,,/Resources/Folder/nb_30.png"))
        Else
            Dim strColorNo As String = String.Empty
            ' For cover version 2 or later the stored index is used directly, with empty counting
            ' as 0; older versions map it through GalleryColorMatching. The value is then raised
            ' by one and kept in 1 to 12: stored 4 shows image 5, stored 12 becomes 13 and falls
            ' back to 1, and a book with no row gets 1.
            If (dt.Rows.Count > 0) Then
                Dim version As String = SqliteHelper.SelectCoverVersionWithBookID(dt.Rows(0)("BookID"))
                If Int32.Parse(version) >= 2 Then
                    strColorNo = If(String.IsNullOrEmpty(dt.Rows(0)("BookCoverIdx").ToString()), "0", dt.Rows(0)("BookCoverIdx").ToString())
                Else
                    strColorNo = GalleryColorMatching(dt.Rows(0)("BookCoverIdx").ToString())
                End If

            Else
                strColorNo = "0"
            End If
            strColorNo = (Int32.Parse(strColorNo) + 1).ToString()
            If (Int32.Parse(strColorNo) > 12 Or Int32.Parse(strColorNo) < 1) Then
                strColorNo = "1"
            End If
            Dim newUnSelectedCoverImagePath As String = "pack://application:,,,/Resources/Folder/closeNote/" + String.Format("collection_{0:00#}", strColorNo) + ".png"
            Dim newSelectedCoverImagePath As String = "pack://application:,,,/Resources/Folder/openNote/" + String.Format("open_collection_{0:00#}", strColorNo) + ".png"
            _fileTreeViewItem.Folder = "1"
            _fileTreeViewItem.SelectedCoverImage = New System.Windows.Media.Imaging.BitmapImage(New Uri(newSelectedCoverImagePath))
            _fileTreeViewItem.UnSelectedCoverImage = New System.Windows.Media.Imaging.BitmapImage(New Uri(newUnSelectedCoverImagePath))
            _fileTreeViewItem.coverIdx = strColorNo
        End If

        If (dt.Rows.Count > 0) Then
            _fileTreeViewItem.Text = dt.Rows(0)("BookName").ToString
        Else
            If String.IsNullOrEmpty(displayName) Then
                displayName = frmGr.SetInfo(fullname, String.Empty, True)
                If String.IsNullOrEmpty(displayName) Then
                    _fileTreeViewItem.Text = Path.GetFileNameWithoutExtension(fullname)
                Else
                    _fileTreeViewItem.Text = displayName
                End If

            Else
                _fileTreeViewItem.Text = Path.GetFileNameWithoutExtension(displayName)
            End If

        End If

        _fileTreeViewItem.ChangeText = _fileTreeViewItem.Text
        ' The full path in Tag is what BookRefresh, OpenFileSelect and Contents_Delete compare
        ' against.
        _fileTreeViewItem.Tag = fullname
        _fileTreeViewItem.OwnerHandler = frmMDI.frmGr
        _fileTreeViewItem.parentTree = Me
        _fileTreeViewItem.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        AddHandler _fileTreeViewItem.txtChanged, AddressOf OpenFileSelect_Before

        If Not FilePathTreeView.Items.Contains(_fileTreeViewItem) Then
            AddFileViewItemInTreeView(_fileTreeViewItem, True, False)
        End If
    End Sub

    Public Sub AddFileViewItemInTreeView(ByVal _fileTreeViewItem As DirectoryTreeViewItem, ByVal bSortAscending As Boolean, Optional ByVal bSelect As Boolean = True)

        ' Runs on the UI thread through Dispatcher.Invoke, so callers on other threads can add
        ' items. Every item goes in at index 0, so the last one added appears first.
        Dispatcher.Invoke(New Action(Sub()
                                         FilePathTreeView.Items.Insert(0, _fileTreeViewItem)
                                         _fileTreeViewItem.IsSelected = bSelect
                                     End Sub))

    End Sub

    ''' <summary>
    ''' Adds an import entry whose Tag is DEFAULT_PATH\Imports\&lt;sNotePath&gt;.lol2. If an item
    ''' already has that Tag, it is selected instead, whatever bSelect is, and nothing is added.
    ''' </summary>
    Public Sub AddFileViewItem_Imports(ByVal sNotePath As String, ByVal sDisplayName As String, ByVal bSelect As Boolean)

        For Each item As DirectoryTreeViewItem In FilePathTreeView.Items
            If (item.Tag.Equals(String.Format("{0}\{1}\{2}.lol2", CBizCom.DEFAULT_PATH, "Imports", sNotePath))) Then
                frmMDI.UnSelectedNoteBook(1)
                item.IsSelected = True
                Exit Sub
            End If
        Next

        Dim newSelectedCoverImagePath As String
        Dim newUnSelectedCoverImagePath As String

        newSelectedCoverImagePath = "pack://application:,,,/Resources/CollectionView/imports_01.png"
        newUnSelectedCoverImagePath = "pack://application:,,,/Resources/CollectionView/imports_02.png"

        Dim _fileTreeViewItem As DirectoryTreeViewItem = New DirectoryTreeViewItem(New DirectoryInfo(String.Format("{0}\{1}", CBizCom.DEFAULT_PATH, "Imports")), True)
        _fileTreeViewItem.Folder = "DI"
        _fileTreeViewItem.IsImportFile = True
        _fileTreeViewItem.SelectedCoverImage = New System.Windows.Media.Imaging.BitmapImage(New Uri(newSelectedCoverImagePath))
        _fileTreeViewItem.UnSelectedCoverImage = New System.Windows.Media.Imaging.BitmapImage(New Uri(newUnSelectedCoverImagePath))
        _fileTreeViewItem.Text = sDisplayName
        _fileTreeViewItem.ChangeText = _fileTreeViewItem.Text
        _fileTreeViewItem.Tag = String.Format("{0}\{1}\{2}.lol2", CBizCom.DEFAULT_PATH, "Imports", sNotePath)
        _fileTreeViewItem.parentTree = Me

        AddFileViewItemInTreeView(_fileTreeViewItem, False, bSelect)
    End Sub

    ''' <summary>
    ''' Fills the list from .lol2 files in the Imports folder. The list is cleared only when bSelect
    ''' is True; otherwise entries are appended, and existing ones are reselected by
    ''' AddFileViewItem_Imports. The entry whose full path equals sNoteBook is selected, and its
    ''' label is stored in CURRENTNAME.
    ''' </summary>
    Public Function DIBookRefresh(ByVal bSelect As Boolean, ByVal sNoteBook As String) As Boolean
        If (bSelect) Then
            FilePathTreeView.Items.Clear()
        End If

        Dim diImport As DirectoryInfo = New DirectoryInfo(String.Format("{0}\{1}", CBizCom.DEFAULT_PATH, "Imports"))
        If diImport.Exists Then
            For Each FileItem As String In Directory.GetFiles(diImport.FullName, "*.lol2", SearchOption.TopDirectoryOnly)
                If Path.GetExtension(FileItem).ToLower.Equals(".lol2") Then
                    Dim bTargetBook As Boolean = False
                    If bSelect And sNoteBook.Equals(FileItem) Then
                        bTargetBook = True
                    End If
                    Dim strDisplayName As String = Path.GetFileNameWithoutExtension(FileItem)
                    ' The label comes from the file name read as a date: characters 0-3 as year,
                    ' 4-5 as month and 6-7 as day. A name shorter than eight characters makes
                    ' Substring throw, and non-date characters make DateTime.Parse throw.
                    Dim sDisplayName As String = GetDisplayDIFile(DateTime.Parse(String.Format("{0}-{1}-{2}", strDisplayName.Substring(0, 4),
                                                                                      strDisplayName.Substring(4, 2),
                                                                                      strDisplayName.Substring(6, 2))))
                    AddFileViewItem_Imports(Path.GetFileNameWithoutExtension(FileItem), sDisplayName, bTargetBook)

                    If (bTargetBook) Then
                        CURRENTNAME = sDisplayName
                    End If

                End If
            Next
        End If

        If FilePathTreeView.Items.Count > 0 Then

            Return True
        Else
            ' An empty list also clears the DI import table.
            SqliteHelper.DeleteDIImportFileTable()
            Return False
        End If

    End Function

    ''' <summary>
    ''' Recomputes each label from the Tag's file name with the same date rule as DIBookRefresh, so
    ''' every item here must follow that rule.
    ''' </summary>
    Public Sub DIBookChangeTitle()
        For Each item As DirectoryTreeViewItem In FilePathTreeView.Items
            Dim strDisplayName As String = Path.GetFileNameWithoutExtension(item.Tag.ToString())
            Dim sDisplayName As String = GetDisplayDIFile(DateTime.Parse(String.Format("{0}-{1}-{2}", strDisplayName.Substring(0, 4), strDisplayName.Substring(4, 2),
                                                                                      strDisplayName.Substring(6, 2))))
            item.Text = sDisplayName
        Next
    End Sub

    ''' <summary>
    ''' Fills the list from .lol2 files in the BroadCasts folder and marks the one whose full path
    ''' equals sNoteBook as selected. Returns whether any item is listed; if FilePathTreeView is
    ''' Nothing, the function falls through and returns the default False.
    ''' </summary>
    Public Function BroadCastBookRefresh(ByVal bSelect As Boolean, ByVal sNoteBook As String) As Boolean
        If (bSelect) Then
            FilePathTreeView.Items.Clear()
        End If

        Dim di As DirectoryInfo = Nothing
        Dim fis() As FileInfo
        If FilePathTreeView IsNot Nothing Then
            FilePathTreeView.Items.Clear()
            di = New DirectoryInfo(String.Format("{0}\{1}", CBizCom.DEFAULT_PATH, "BroadCasts"))
            If di.Exists Then
                fis = di.GetFiles("*.lol2", SearchOption.TopDirectoryOnly)
                ' Sorted with the oldest last write time first. With insertion at index 0, the
                ' most recently written broadcast ends up at the top.
                Array.Sort(fis, Function(d1 As FileSystemInfo, d2 As FileSystemInfo) d1.LastWriteTime.CompareTo(d2.LastWriteTime))
                For Each file As FileSystemInfo In fis
                    Dim FileItem As String = file.FullName
                    If Path.GetExtension(FileItem).ToLower.Equals(".lol2") Then
                        ' CompareTo returns an Integer, and 0 means the names match.
                        If bSelect And sNoteBook.CompareTo(FileItem) = 0 Then
                            AddFileViewItem_Broadcast(Path.GetFileNameWithoutExtension(FileItem), True)
                        Else
                            AddFileViewItem_Broadcast(Path.GetFileNameWithoutExtension(FileItem), False)
                        End If

                    End If
                Next
            End If

            If FilePathTreeView.Items.Count > 0 Then

                Return True
            Else

                Return False
            End If

        End If


    End Function

    ''' <summary>
    ''' Both cover images are the same, so broadcast items look alike whether selected or not. The
    ''' label is the BookName stored under \BroadCasts\&lt;name&gt;.lol2 in the file table, or else
    ''' the file name.
    ''' </summary>
    Public Sub AddFileViewItem_Broadcast(ByVal sNotePath As String, ByVal bSelect As Boolean)
        Dim newSelectedCoverImagePath As String = "pack://application:,,,/Resources/Streamming/broadcasts_01.png"
        Dim newUnSelectedCoverImagePath As String = "pack://application:,,,/Resources/Streamming/broadcasts_01.png"
        Dim _fileTreeViewItem As DirectoryTreeViewItem = New DirectoryTreeViewItem(New DirectoryInfo(String.Format("{0}\{1}", CBizCom.DEFAULT_PATH, "BroadCasts")), True)
        _fileTreeViewItem.Folder = "BroadCasts"
        _fileTreeViewItem.IsImportFile = True
        _fileTreeViewItem.SelectedCoverImage = New System.Windows.Media.Imaging.BitmapImage(New Uri(newSelectedCoverImagePath))
        _fileTreeViewItem.UnSelectedCoverImage = New System.Windows.Media.Imaging.BitmapImage(New Uri(newUnSelectedCoverImagePath))
        _fileTreeViewItem.Tag = String.Format("{0}\{1}\{2}.lol2", CBizCom.DEFAULT_PATH, "BroadCasts", sNotePath)

        Dim dt As DataTable = SqliteHelper.SelectFileTableToFilePath(String.Format("\{0}\{1}.lol2", "BroadCasts", sNotePath))
        If dt.Rows.Count > 0 Then
            _fileTreeViewItem.Text = dt.Rows(0)("BookName").ToString
        Else
            _fileTreeViewItem.Text = Path.GetFileNameWithoutExtension(sNotePath)
        End If

        _fileTreeViewItem.parentTree = Me
        _fileTreeViewItem.ChangeText = _fileTreeViewItem.Text
        AddFileViewItemInTreeView(_fileTreeViewItem, False, bSelect)
    End Sub

    ''' <summary>
    ''' Deletes the file at the current item's old Tag, then points the item at the new title and
    ''' path. CurrentTreeviewitem must be set; a failed delete is only logged, and the item is
    ''' updated anyway.
    ''' </summary>
    Public Sub ChangeCurrentNoteTitle(ByVal sTitle As String, ByVal sFilePath As String)
        Try
            If System.IO.File.Exists(CurrentTreeviewitem.Tag.ToString()) Then
                System.IO.File.Delete(CurrentTreeviewitem.Tag.ToString())
            End If
        Catch ex As Exception
            ConsoleWriteLine("File delete err in broadcast change title")
        End Try

        CurrentTreeviewitem.Text = sTitle
        CurrentTreeviewitem.Tag = sFilePath
    End Sub


    Private Sub FilePathTreeView_PreviewMouseLeftButtonDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles FilePathTreeView.PreviewMouseLeftButtonDown
        ConsoleWriteLine("FilePathTreeView_PreviewMouseLeftButtonDown")
    End Sub

    ''' <summary>
    ''' Selection logic runs on button release, when the tree has already moved its own SelectedItem
    ''' to the clicked item.
    ''' </summary>
    Private Sub FilePathTreeView_PreviewMouseLeftButtonUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs) Handles FilePathTreeView.PreviewMouseLeftButtonUp
        ConsoleWriteLine("FilePathTreeView_PreviewMouseLeftButtonUp")
        ClickTreeViewItem()
    End Sub

    ''' <summary>
    ''' Shift and Ctrl act only when this instance's Name matches the active panel: NoteBookListView
    ''' for Collection, ImportFileList for DI, BroadCastList for BroadCast. On a mismatch the click
    ''' is dropped, and any other Name is not checked.
    ''' </summary>
    Public Sub ClickTreeViewItem()
        ConsoleWriteLine("ClickTreeViewItem")

        Dim tviSelected As TreeViewItem = TryCast(FilePathTreeView.SelectedItem, TreeViewItem)

        If tviSelected Is Nothing Then
            Return
        End If

        tviSelected.Focus()

        If ShiftPressed Then

            If Name = "NoteBookListView" Then
                If nCurrentNotePanel <> Select_Collection.Collection Then
                    Return
                End If
            ElseIf Name = "ImportFileList" Then
                If nCurrentNotePanel <> Select_Collection.DI Then
                    Return
                End If

            ElseIf Name = "BroadCastList" Then
                If nCurrentNotePanel <> Select_Collection.BroadCast Then
                    Return
                End If
            End If

            ' A Shift-click replaces the multi-selection with the range between
            ' CurrentTreeviewitem and the clicked item, both included. Current at index 2 and a
            ' click at 5 highlight items 2 to 5, as does a click at 2 with current at 5. If no
            ' item is current, the range starts at index 0.
            UnSelectedItem() ' CLEAR ALL ITEM'S SELECTED

            Dim nClickItem As Integer = 0
            Dim nCurrentItem As Integer = 0
            Dim idx As Integer = 0
            For Each _treeViewItem As TreeViewItem In FilePathTreeView.Items
                If _treeViewItem Is CurrentTreeviewitem Then
                    nCurrentItem = idx
                End If
                If _treeViewItem Is tviSelected Then
                    nClickItem = idx
                End If
                idx = idx + 1
            Next

            idx = 0
            Dim nStartItem As Integer = Math.Min(nClickItem, nCurrentItem)
            Dim nEndItem As Integer = Math.Max(nClickItem, nCurrentItem)


            For Each _treeViewItem As TreeViewItem In FilePathTreeView.Items
                If nStartItem <= idx And nEndItem >= idx Then
                    ChangeSelectedState(_treeViewItem, False)
                End If
                idx = idx + 1
            Next


            Return
        ElseIf CtrlPressed Then
            If Name = "NoteBookListView" Then
                If nCurrentNotePanel <> Select_Collection.Collection Then
                    Return
                End If
            ElseIf Name = "ImportFileList" Then
                If nCurrentNotePanel <> Select_Collection.DI Then
                    Return
                End If

            ElseIf Name = "BroadCastList" Then
                If nCurrentNotePanel <> Select_Collection.BroadCast Then
                    Return
                End If
            End If
            ' The tree's selection is put back on the current book, so a Ctrl-click only toggles
            ' the clicked item's highlight and does not open it.
            tviSelected.IsSelected = False
            If CurrentTreeviewitem IsNot Nothing Then CurrentTreeviewitem.IsSelected = True
            ChangeSelectedState(tviSelected, True)


            Return
        Else
            ' A plain click clears the multi-selection first, so the ChangeSelectedState call
            ' below always adds the clicked item, even with bToggle True.
            Dim deselectList As List(Of TreeViewItem) = New List(Of TreeViewItem)()

            For Each v As TreeViewItem In selectedItems.Keys
                deselectList.Add(v)
            Next

            For Each v As TreeViewItem In deselectList
                Deselect(v)
            Next

            ChangeSelectedState(tviSelected, True)

        End If

    End Sub


End Class
