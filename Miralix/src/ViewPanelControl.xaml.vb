' Implements the collapsible side panel that lists a collection's note thumbnails, with buttons to
' add, delete, merge and move notes and a menu of move targets. It sets its own DataContext, so
' NoteTitle, EnabledMerge and ViewIcon raise PropertyChanged for the XAML bindings. Most actions
' hand off to ThumnailsListControl1 or to the owner window in frmMDI, so SetOwnerHandle must run
' before expanding, deleting a single note, refreshing the move menu or moving. RefreshMoveNote
' builds the move menu from the book panel's tree. Each menu item routes to MoveNote or
' CreateCollection, and both queue their work on the dispatcher at Background priority.
Option Strict Off
Imports System.ComponentModel
Imports System.IO
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports BizCom

Public Class ViewPanelControl
    Implements INotifyPropertyChanged

    Private frmMDI As MDIParent1forWPF
    Private BeforeStye As String = CBizCom.PSMGetString(1036)
    Private BeforeImgFlag As Boolean = False
    ''' <summary>
    ''' True while the full panel is showing. ViewExpand flips it after every switch and passes the
    ''' new value to the owner's animation.
    ''' </summary>
    Private bExpandMenu As Boolean = True
    Private nViewMaxWidth As Integer = 0

    Private sNoteTitle As String = ""
    Public Property NoteTitle() As String
        Get
            Return sNoteTitle
        End Get
        Set(value As String)
            ' A value that contains the default data path is treated as a full file path and
            ' shortened. For example, DEFAULT_PATH & "\Book1.nb" shows as "Book1". The value must
            ' not be Nothing, because Contains is called on it.
            If value.Contains(CBizCom.DEFAULT_PATH) Then
                sNoteTitle = System.IO.Path.GetFileNameWithoutExtension(value)
            Else
                sNoteTitle = value
            End If
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("NoteTitle"))
        End Set
    End Property

    Private bEnableMerge As Boolean = False
    Public Property EnabledMerge() As Boolean
        Get
            Return bEnableMerge
        End Get
        Set(value As Boolean)
            bEnableMerge = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("EnabledMerge"))
        End Set
    End Property

    Private sViewIconPath As String = "/Miralix;component/Resources/ThumbnailView/notebook_view.png"
    Public Property ViewIcon() As String
        Get
            Return sViewIconPath
        End Get
        Set(value As String)
            sViewIconPath = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ViewIcon"))
        End Set
    End Property

    ''' <summary>
    ''' The assigned integer only triggers the update; the icon is chosen from the shared
    ''' nCurrentNotePanel. Any panel value outside the three cases leaves ViewIcon as it was.
    ''' </summary>
    Public WriteOnly Property SetViewIcon() As Integer
        Set(value As Integer)
            Select Case nCurrentNotePanel
                Case Select_Collection.Collection
                    ViewIcon = String.Format("/Miralix;component/Resources/ThumbnailView/notebook_view.png")
                Case Select_Collection.DI
                    ViewIcon = String.Format("/Miralix;component/Resources/ThumbnailView/import_view.PNG")
                Case Select_Collection.BroadCast
                    ViewIcon = String.Format("/Miralix;component/Resources/ThumbnailView/broadcast_view.png")
            End Select
        End Set
    End Property

    Private Sub ViewPanelControl_KeyUp(sender As Object, e As System.Windows.Input.KeyEventArgs) Handles Me.KeyUp
        ConsoleWriteLine("ViewPanel Key Up {0}", e.Key)
        ' Key presses are ignored in two cases: while streaming with owner user type 17 and the
        ' stream still locked, or while not streaming in the broadcast panel. Because of AndAlso,
        ' GetUserType is called only when m_bStreamConnect is True.
        If ((m_bStreamConnect AndAlso (frmMDI.GetUserType = 17)) And (Not m_bStreamUnLock)) Then
            Exit Sub
        ElseIf (Not m_bStreamConnect) And (nCurrentNotePanel = Select_Collection.BroadCast) Then
            Exit Sub
        End If

        ' Delete goes through the same path as the delete button, so the selection-count rules
        ' there apply to the keyboard too.
        If (e.Key = System.Windows.Input.Key.Delete) Then
            btnDelNote_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub ViewPanelControl_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        LoadToolTip(True)
    End Sub

    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' XAML bindings resolve against this control's own properties.
        DataContext = Me
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    ''' <summary>
    ''' Reapplies the locale font and the localized tooltip strings to the title and the four
    ''' buttons, and forwards bInit to the thumbnail list; Loaded calls it with True.
    ''' </summary>
    Public Sub LoadToolTip(ByVal bInit As Boolean)
        ThumnailsListControl1.LoadToolTip(bInit)
        ViewTitleText.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))

        btnAddNote.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        btnAddNote.ToolTip = CBizCom.PSMGetString(1283)
        btnDelNote.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        btnDelNote.ToolTip = CBizCom.PSMGetString(1034)
        btnMergeNote.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        btnMergeNote.ToolTip = CBizCom.PSMGetString(1246)
        btnPageMove.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        btnPageMove.ToolTip = CBizCom.PSMGetString(1032)
    End Sub

    Public Sub SetOwnerHandle(ByVal hWnd1 As MDIParent1forWPF)
        frmMDI = hWnd1
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private Sub ViewPanelControl_IsEnabledChanged(ByVal sender As Object, ByVal e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.IsEnabledChanged
        ' Disabled buttons are dimmed to 30% opacity and restored to full opacity when the control
        ' is enabled again.
        If Me.IsEnabled Then
            btnExpand.Opacity = 1
            btnAddNote.Opacity = 1
            btnDelNote.Opacity = 1
            btnMergeNote.Opacity = 1
            btnPageMove.Opacity = 1
        Else
            btnExpand.Opacity = 0.3
            btnAddNote.Opacity = 0.3
            btnDelNote.Opacity = 0.3
            btnMergeNote.Opacity = 0.3
            btnPageMove.Opacity = 0.3
        End If
    End Sub

    Private Sub UserControl_MouseEnter(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs) Handles Me.MouseEnter
        ' Taking focus on hover lets KeyUp, and so the Delete shortcut, reach this control without
        ' a click first.
        Me.Focus()
    End Sub

    Private Sub btnExpand_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnExpand.Click, btnExpand_small.Click
        If (frmMDI Is Nothing) Then Exit Sub
        ' Expanding is refused while the owner's frmGr reports a drag in progress.
        If (Me.frmMDI.frmGr.m_bDrag) Then Exit Sub

        ViewExpand()

        frmMDI.CheckExpandItem(False)
    End Sub

    Private Sub btnAddNote_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnAddNote.Click
        ThumnailsListControl1.DoNewNote()
    End Sub

    Private Sub btnDelNote_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnDelNote.Click
        ' With exactly one selected thumbnail, deletion goes through the owner's DelNote. With
        ' none or several selected, nothing happens while streaming; otherwise the thumbnail list
        ' deletes them itself.
        If (ThumnailsListControl1.ThumbnailsListView.SelectedItems.Count = 1) Then
            Me.frmMDI.DelNote()
        Else
            If (m_bStreamConnect) Then
            Else
                ThumnailsListControl1.DoDeleteNote()
            End If
        End If
    End Sub

    Private Sub btnMergeNote_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnMergeNote.Click
        ThumnailsListControl1.DoMergeNote()
        ' Clearing EnabledMerge after a merge notifies its bindings, so merge stays off until
        ' something sets it again.
        Me.EnabledMerge = False
    End Sub

    Private Sub btnPageMove_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnPageMove.Click
        If (Not MoveNoteContextMenu Is Nothing) Then
            ' The menu opens only when it has items and is not already open, and it is anchored
            ' below the move button.
            If (MoveNoteContextMenu.Items.Count > 0 And MoveNoteContextMenu.IsOpen = False) Then
                MoveNoteContextMenu.PlacementTarget = btnPageMove
                MoveNoteContextMenu.Placement = Primitives.PlacementMode.Bottom
                ContextMenuService.SetPlacement(btnPageMove, Primitives.PlacementMode.Bottom)
                MoveNoteContextMenu.IsOpen = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Trace: bExpandMenu starts True, so the first call shows only the small top bar and hides the
    ''' middle and bottom parts, sets the flag to False and calls View_Size_Animation(False). The
    ''' next call reverses this. There is no owner check here, so frmMDI must already be set.
    ''' </summary>
    Public Sub ViewExpand()
        If (bExpandMenu) Then
            ViewPanelTop_Small.Visibility = System.Windows.Visibility.Visible
            ViewPanelTop_big.Visibility = System.Windows.Visibility.Collapsed
            ViewPanelMiddle.Visibility = System.Windows.Visibility.Collapsed
            ViewPanelBottom.Visibility = System.Windows.Visibility.Collapsed
        Else
            ViewPanelTop_Small.Visibility = System.Windows.Visibility.Collapsed
            ViewPanelTop_big.Visibility = System.Windows.Visibility.Visible
            ViewPanelMiddle.Visibility = System.Windows.Visibility.Visible
            ViewPanelBottom.Visibility = System.Windows.Visibility.Visible
        End If
        bExpandMenu = Not bExpandMenu
        frmMDI.View_Size_Animation(bExpandMenu)
        frmMDI.ResizeDrawArea()
    End Sub

    Public Sub SelectedViewItem(ByVal nIndex As Integer)
        ' Invoke is synchronous at Render priority: it marshals the selection to the list's
        ' dispatcher and returns only after SelectOnly has run, so callers on other threads can
        ' use it.
        ThumnailsListControl1.Dispatcher.Invoke(New Action(Sub() ThumnailsListControl1.SelectOnly(nIndex)), DispatcherPriority.Render)
    End Sub

    Public Sub UIEnabled(ByVal bAllEnabled As Boolean, ByVal nUsrType As Integer)
        If (bAllEnabled) Then
            Me.ThumnailsListControl1.IsEnabled = True
            Me.btnAddNote.IsEnabled = True
            Me.btnDelNote.IsEnabled = True
            Me.btnMergeNote.IsEnabled = True
            Me.btnPageMove.IsEnabled = True
            Me.ThumnailsListControl1.UIEnabled(True, nUsrType)
        Else
            ' User type 0 allows only add and delete, types 1 and 2 allow no buttons, and type 3
            ' allows only move. Any other type leaves the buttons as they were. In this branch the
            ' list's own IsEnabled is not changed.
            Select Case (nUsrType)
                Case 0
                    Me.btnAddNote.IsEnabled = True
                    Me.btnDelNote.IsEnabled = True
                    Me.btnMergeNote.IsEnabled = False
                    Me.btnPageMove.IsEnabled = False
                Case 1
                    Me.btnAddNote.IsEnabled = False
                    Me.btnDelNote.IsEnabled = False
                    Me.btnMergeNote.IsEnabled = False
                    Me.btnPageMove.IsEnabled = False
                Case 2
                    Me.btnAddNote.IsEnabled = False
                    Me.btnDelNote.IsEnabled = False
                    Me.btnMergeNote.IsEnabled = False
                    Me.btnPageMove.IsEnabled = False
                Case 3
                    Me.btnAddNote.IsEnabled = False
                    Me.btnDelNote.IsEnabled = False
                    Me.btnMergeNote.IsEnabled = False
                    Me.btnPageMove.IsEnabled = True
            End Select
            Me.ThumnailsListControl1.UIEnabled(False, nUsrType)
        End If
    End Sub

    Public Sub UIEnabledByImport(ByVal bEnabled As Boolean)
        Me.btnAddNote.IsEnabled = bEnabled
        Me.btnDelNote.IsEnabled = bEnabled
        Me.btnMergeNote.IsEnabled = bEnabled
        Me.btnPageMove.IsEnabled = bEnabled

        ' The thumbnail list is told user type 3 when import re-enables the panel and type 1 when
        ' it disables it.
        If (bEnabled = True) Then
            Me.ThumnailsListControl1.UIEnabled(True, 3)
        Else
            Me.ThumnailsListControl1.UIEnabled(False, 1)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the menu as one entry per top-level notebook in the book panel's tree, in tree
    ''' order, followed by a separator and the create entry. It reads the tree through frmMDI.
    ''' </summary>
    Public Sub RefreshMoveNote()
        If (Not MoveNoteContextMenu Is Nothing) Then
            MoveNoteContextMenu.Items.Clear()
            For Each item As TreeViewItem In frmMDI.BookPanelControl.NoteBookListView.FilePathTreeView.Items
                Additem_MoveNote(item.Tag, True)
            Next
            Dim separator As New Separator()
            MoveNoteContextMenu.Items.Add(separator)
            Additem_CreateNote(CBizCom.PSMGetString(1111))
        End If
    End Sub

    Public Sub Additem_MoveNote(ByVal fullName As String, Optional ByVal bAddOption As Boolean = False)
        Dim item As New System.Windows.Controls.MenuItem()
        Dim dt As DataTable
        Dim fileName As String = String.Empty
        ' The database is queried with the path relative to the default folder. For example,
        ' DEFAULT_PATH & "\Book1.nb" is queried as "\Book1.nb". If no row matches, the header
        ' falls back to the file name without its extension.
        Dim sFilePath As String = fullName.Replace(CBizCom.DEFAULT_PATH, "")

        dt = SqliteHelper.SelectFileTableToFilePath(sFilePath)
        If (dt.Rows.Count <> 0) Then
            fileName = dt.Rows(0).Item("BookName").ToString
        Else
            fileName = Path.GetFileNameWithoutExtension(fullName)
        End If

        item.FontSize = 11
        item.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(2))
        item.Header = fileName
        item.Tag = fullName
        If (Not MoveNoteContextMenu.Items.Contains(item)) Then
            item.AddHandler(System.Windows.Controls.MenuItem.ClickEvent, New RoutedEventHandler(AddressOf MoveNote))
            ' RefreshMoveNote appends entries in tree order; the default call inserts the entry at
            ' the top of the menu instead.
            If (bAddOption) Then
                MoveNoteContextMenu.Items.Add(item)
            Else
                MoveNoteContextMenu.Items.Insert(0, item)
            End If
        End If
    End Sub

    ''' <summary>
    ''' fullName here is display text, such as the localized label RefreshMoveNote passes in.
    ''' Clicking the entry runs CreateCollection rather than MoveNote.
    ''' </summary>
    Public Sub Additem_CreateNote(ByVal fullName As String)
        Dim item As New System.Windows.Controls.MenuItem()
        Dim fileName As String = String.Empty
        fileName = fullName

        item.FontSize = 11
        item.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(2))
        item.Header = fileName
        item.Tag = fullName
        If (Not MoveNoteContextMenu.Items.Contains(item)) Then
            item.AddHandler(System.Windows.Controls.MenuItem.ClickEvent, New RoutedEventHandler(AddressOf CreateCollection))
            MoveNoteContextMenu.Items.Add(item)
        End If
    End Sub

    Public Sub Delitem_MoveNote(ByVal fullName As String)
        Try
            ' Exit For right after Remove ends the enumeration before the changed collection is
            ' read again. Any exception stops the search silently.
            For Each delItem As System.Windows.Controls.MenuItem In btnPageMove.ContextMenu.Items
                ConsoleWriteLine("Delitem_MoveNote ==>  delItem.Tag : " + delItem.Tag)
                If (fullName.Equals(delItem.Tag.ToString)) Then
                    MoveNoteContextMenu.Items.Remove(delItem)
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Queued at Background priority just ahead of the real work in CreateCollection and MoveNote.
    ''' It pauses the dispatcher thread for 100 ms before that work runs.
    ''' </summary>
    Private Sub EmptyDelegate()
        System.Threading.Thread.Sleep(100)
    End Sub

    Public Sub MoveNote(ByVal notePath As String)
        ' The path is passed as sender. The private overload treats any sender that is not a
        ' MenuItem as the path string, which relies on late binding under Option Strict Off.
        MoveNote(notePath, Nothing)
    End Sub

    Private Sub CreateCollection(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim sTitle As String = String.Empty

        ' On the UI thread, Dispatcher.CurrentDispatcher is the same dispatcher as Me.Dispatcher.
        ' The sleep and the work share a priority, so they run in the order they were queued.
        Dispatcher.CurrentDispatcher.BeginInvoke(DispatcherPriority.Background, New Action(AddressOf EmptyDelegate))
        Me.Dispatcher.BeginInvoke(DispatcherPriority.Background, New Action(Sub()
                                                                               frmMDI.NewFileSelect(True)
                                                                               btnPageMove_Click(Nothing, Nothing)
                                                                           End Sub))
    End Sub

    Private Sub MoveNote(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim sFullPath As String = String.Empty
        Dim tPath = CBizCom.DEFAULT_PATH & "\BroadCasts\"

        If (sender.GetType Is GetType(System.Windows.Controls.MenuItem)) Then
            Dim item As System.Windows.Controls.MenuItem = CType(sender, System.Windows.Controls.MenuItem)
            sFullPath = item.Tag.ToString
            ' A menu entry whose notebook name, looked up as "\" plus the file name, equals
            ' CURRENTNAME is ignored, so nothing happens when the chosen target is CURRENTNAME.
            If Not SqliteHelper.GetNoteBookName(String.Format("\{0}", IO.Path.GetFileName(sFullPath))).Equals(CURRENTNAME) Then
            Else
                Exit Sub
            End If
        Else
            sFullPath = sender
        End If

        ConsoleWriteLine("tStr={0}", tPath)
        ConsoleWriteLine("notePath={0}", tPath)
        ' Targets inside the broadcasts folder under the default path are refused, but only when
        ' the path starts with that folder.
        If (sFullPath.IndexOf(tPath) = 0) Then
            Exit Sub
        End If

        'current status save...
        Dispatcher.CurrentDispatcher.BeginInvoke(DispatcherPriority.Background, New Action(AddressOf EmptyDelegate))
        ' Order inside the queued action: pending changes are saved, the selected thumbnails are
        ' copied, the target is opened, the selection is cleared, and then the copy is pasted. The
        ' copy is taken before OpenMoveNote and the paste after it.
        Me.Dispatcher.BeginInvoke(DispatcherPriority.Background, New Action(Sub()
                                                                               frmMDI.CheckModifySave()
                                                                               ThumnailsListControl1.NoteCopyItem(False)
                                                                               frmMDI.OpenMoveNote(sFullPath)
                                                                               ThumnailsListControl1.ThumbnailsListView.SelectedIndex = -1
                                                                               ThumnailsListControl1.DoPasteNote(True)
                                                                           End Sub))

        ' These flags are cleared at once, before the queued action runs, because BeginInvoke
        ' returns without waiting.
        bMakeWorkLeftPageNum = False
        bMakeWorkRightPageNum = False
    End Sub
End Class
