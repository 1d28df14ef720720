' Lets the user tag one worksheet, identified by strBookID and strWorkSheetID, using two
' SQLite-backed tag lists reached through SqliteHelper: a master list of all tags and a current
' list of the tags linked to that worksheet. Each list entry is a Grid built by ItemAdd, whose
' first child TextBlock carries the tag name and ID. Item mouse handlers record the pointed item
' in MoveItem. The list-level double-click and context-menu handlers then act on it by copying it
' to the current list, unlinking it, or deleting the tag, and then clear MoveItem. Names typed and
' entered with the button or Enter create a new tag and link it at once.
Imports System.Windows.Controls
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Input
Imports System.Data

Public Class frmTagName
    ''' <summary>
    ''' Both IDs must be set before the form loads, since SetCurrentTag in Load filters on them;
    ''' every link insert and delete also uses them.
    ''' </summary>
    Public strBookID As String = ""
    Public strWorkSheetID As String = ""
    Dim numLastID As Integer = 1
    ''' <summary>
    ''' Becomes True only in the current-list removal handler.
    ''' </summary>
    Public bResult As Boolean = False

    ''' <summary>
    ''' Holds the item under the last right press or left double-click. It is set by the item
    ''' handlers from ItemAdd and consumed and cleared by the list handlers; Nothing means no action
    ''' is pending.
    ''' </summary>
    Dim MoveItem As Grid
    ''' <summary>
    ''' Kept so the previous context menu can be disposed when a new one opens.
    ''' </summary>
    Dim MasterMenu As ContextMenuStrip

    Private Sub frmTagName_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call SetCurrentTag()
        Call SetMasterTag()
        Call Me.TextBox1.Focus()
        ' Read after both lists are loaded. KeyInput uses it as the display ID of newly typed
        ' tags, while database links always look the ID up by name.
        numLastID = SqliteHelper.GetLastTagID

        ' Handlers go on the inner TagListView. The item handlers from ItemAdd run first as the
        ' mouse event bubbles up from the Grid, so MoveItem is already set when these fire.
        AddHandler Me.MasterTagListView.TagListView.MouseDoubleClick, AddressOf MasterTagListView_MouseDoubleClick
        AddHandler Me.CurrentTagListView.TagListView.MouseDoubleClick, AddressOf CurrentTagListView_MouseDoubleClick

        AddHandler Me.MasterTagListView.TagListView.MouseRightButtonUp, AddressOf MasterTagListView_MouseRightButtonUp

        AddHandler MasterTagListView.TagListView.MouseDown, AddressOf ListView_MouseLeftButtonDown
        AddHandler CurrentTagListView.TagListView.MouseDown, AddressOf ListView_MouseLeftButtonDown

        Call LoadToolTip()
    End Sub

    Sub SetMasterTag()
        Dim datTable As Object
        Dim DataRow As DataRow
        Dim Name As String
        Me.MasterTagListView.Clear()
        ' WHERE ID keeps only rows whose ID is non-zero and non-null under SQLite's truth rules;
        ' entries with blank names are skipped below.
        datTable = SqliteHelper.GetDataTable("SELECT DISTINCT ID,Name FROM Tag WHERE ID")

        For Each DataRow In datTable.Rows
            Name = DataRow("Name").ToString
            If Not String.IsNullOrEmpty(Name.Trim) Then
                Me.MasterTagListView.TagListView.Items.Add(ItemAdd(DataRow("ID"), Name))
            End If
        Next
    End Sub

    Public Sub SetCurrentTag()
        Dim datTable As Object
        Dim DataRow As DataRow
        Dim Name As String
        Me.CurrentTagListView.Clear()
        ' Single quotes in both IDs are doubled so they stay inside the string literals, e.g. a'b
        ' becomes 'a''b'. The subquery yields the TagIDs linked to this worksheet, and joining on
        ' Tag.ID turns them into ID and name pairs.
        datTable = SqliteHelper.GetDataTable("SELECT " + "ID,Name" + " FROM Tag," & _
                                            "(SELECT TagID FROM WorkSheetTag WHERE WorkSheetID = '" & Replace(strWorkSheetID, "'", "''") & "' AND BookID = '" & Replace(strBookID, "'", "''") & "') " _
                                            & "As WorkSheetTag ON Tag.ID = WorkSheetTag.TagID")

        For Each DataRow In datTable.Rows
            Name = DataRow("Name").ToString
            If Not String.IsNullOrEmpty(Name.Trim) Then
                CurrentTagListView.TagListView.Items.Add(ItemAdd(DataRow("ID"), Name))
            End If
        Next
    End Sub

    Sub LoadToolTip()
        ' Every caption comes from a localized string looked up by number, and each font is
        ' swapped for the locale font while keeping its designer size.
        Me.Text = BizCom.CBizCom.PSMGetString(1125)
        Me.Label1.Text = BizCom.CBizCom.PSMGetString(1116)
        Me.Label1.Font = New System.Drawing.Font(BizCom.CBizCom.GetLocaleFont(1), Me.Label1.Font.Size)
        Me.Label2.Text = BizCom.CBizCom.PSMGetString(1118)
        Me.Label2.Font = New System.Drawing.Font(BizCom.CBizCom.GetLocaleFont(1), Me.Label2.Font.Size)
        Me.Label3.Text = BizCom.CBizCom.PSMGetString(1119)
        Me.Label3.Font = New System.Drawing.Font(BizCom.CBizCom.GetLocaleFont(1), Me.Label3.Font.Size)
        Me.CTextInputButton.Text = BizCom.CBizCom.PSMGetString(1117)
        Me.CTextInputButton.Font = New System.Drawing.Font(BizCom.CBizCom.GetLocaleFont(1), Me.CTextInputButton.Font.Size)
    End Sub

    Private Sub CTextInputButton_Click(ByVal Sender As Object, ByVal e As System.EventArgs) Handles CTextInputButton.Click
        KeyInput()
    End Sub

    Private Sub MasterTagListView_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        If Not IsNothing(MoveItem) Then
            Dim TagItem As TextBlock = MoveItem.Children(0)
            ' A new Grid is built rather than moving the clicked one, since a WPF element can have
            ' only one parent.
            Dim CurItem As Grid = ItemAdd(TagItem.Tag, TagItem.Text)

            ' Duplicates are detected by tag name, and the database link uses the ID looked up by
            ' name rather than the TextBlock's Tag.
            If Not CurrentTagListView.Contains(TagItem.Text) Then
                CurrentTagListView.Add(CurItem)
                Dim TagID As Object = SqliteHelper.GetTagID(TagItem.Text)
                SqliteHelper.InsertWorkSheetTagDataTable(strBookID, strWorkSheetID, TagID)
            End If

            ' Cleared so a later double-click elsewhere in the list does nothing until another
            ' item is pointed at.
            MoveItem = Nothing
        End If
    End Sub

    Private Sub MasterTagListView_MouseRightButtonUp(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        If Not IsNothing(MasterMenu) Then MasterMenu.Dispose()
        Dim menuStrip As New ContextMenuStrip
        MasterMenu = menuStrip

        ' Each menu item carries a string Tag that MasterTagListViewPop_Click dispatches on.
        ' MoveItem was set by the item's right-button-down handler before this button-up.
        menuStrip.Items.Add(BizCom.CBizCom.PSMGetString(1234)).Tag = "Add"
        menuStrip.Items.Add(BizCom.CBizCom.PSMGetString(1034)).Tag = "Delete"
        menuStrip.Show(System.Windows.Forms.Control.MousePosition)

        AddHandler menuStrip.ItemClicked, AddressOf MasterTagListViewPop_Click
    End Sub

    Private Sub MasterTagListViewPop_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs)
        If e.ClickedItem.Tag = "Add" Then
            ' Add reuses the double-click path; its arguments are unused, so Nothing is passed.
            MasterTagListView_MouseDoubleClick(Nothing, Nothing)
        ElseIf e.ClickedItem.Tag = "Delete" Then
            If Not IsNothing(MoveItem) Then
                Dim TagItem As TextBlock = MoveItem.Children(0)
                SqliteHelper.DeleteTagDataTable(TagItem.Text)

                ' Both lists are rebuilt from the database because deleting the tag can also
                ' remove it from the current list.
                SetMasterTag()
                SetCurrentTag()
                MoveItem = Nothing
            End If
        End If
    End Sub

    Private Sub CurrentTagListView_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        If Not IsNothing(MoveItem) Then
            If CurrentTagListView.Count > 0 Then bResult = True

            Dim TagItem As TextBlock = MoveItem.Children(0)
            ' The displayed Grid is removed directly, then the worksheet link is deleted using the
            ' ID looked up from the tag's name.
            CurrentTagListView.Remove(MoveItem)
            SqliteHelper.DeleteWorkSheetTagById(strBookID, strWorkSheetID, SqliteHelper.GetTagID(TagItem.Text))

            MoveItem = Nothing
        End If
    End Sub

    Private Sub MoveListViewItem_MouseClick(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        ' Only the second press of a double-click records the item, so single clicks do not arm an
        ' action.
        If e.ClickCount = 2 Then
            MoveItem = sender
        End If
    End Sub

    Private Sub MoveListViewItem_RightButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        MoveItem = sender
    End Sub

    Private Sub frmTagName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyValue = Keys.Enter Then
            KeyInput()
        End If
    End Sub

    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        ' The Oemtilde key is swallowed unless exactly Shift is held; any other modifier
        ' combination, including none, suppresses it.
        If e.KeyCode = Keys.Oemtilde And Not (Keyboard.Modifiers.Equals(System.Windows.Input.ModifierKeys.Shift)) Then
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub ListView_MouseLeftButtonDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        sender.Focus()
    End Sub

    Private Sub KeyInput()
        Dim tagName As String
        tagName = Me.TextBox1.Text

        ' Whitespace-only input is ignored, but a non-blank name is stored untrimmed. A name
        ' already in the master list adds nothing to either list, yet the box is still cleared.
        If Not String.IsNullOrEmpty(tagName.Trim) Then
            If Not Me.MasterTagListView.Contains(tagName) Then
                ' The item shows numLastID, fixed at load time, as its ID; the link below uses
                ' GetTagID instead.
                Me.MasterTagListView.Add(ItemAdd(numLastID.ToString, tagName))
                SqliteHelper.InsertTagDataTable(tagName)

                If Not Me.CurrentTagListView.Contains(tagName) Then
                    Me.CurrentTagListView.Add(ItemAdd(numLastID.ToString, tagName))
                    Dim TagID As String = SqliteHelper.GetTagID(tagName)
                    SqliteHelper.InsertWorkSheetTagDataTable(strBookID, strWorkSheetID, TagID)
                End If
            End If
        End If

        Me.TextBox1.Text = ""
    End Sub

    ''' <summary>
    ''' Builds one list entry. Child 0 is the TextBlock holding the name, with the ID in its Tag,
    ''' and every handler reads it via Children(0). The Grid's own Tag holds the name. The mouse
    ''' handlers attached here are what set MoveItem.
    ''' </summary>
    Function ItemAdd(ByVal TagID As String, ByVal TagName As String) As Grid
        Dim ListBoxGrid As New Grid()
        ListBoxGrid.Margin = New Thickness(0, 2, 0, 2)

        Dim ListText As TextBlock
        ListText = New TextBlock

        ListText = New TextBlock
        ListText.Text = TagName
        ListText.Tag = TagID
        ListText.FontFamily = New System.Windows.Media.FontFamily("Microsoft Sans Serif")
        ListText.FontSize = 13.0F
        ListText.Padding = New Thickness(35, 0, 0, 0)
        ListText.TextAlignment = TextAlignment.Left
        ListBoxGrid.Children.Add(ListText)
        ListBoxGrid.Tag = TagName

        AddHandler ListBoxGrid.MouseLeftButtonDown, AddressOf MoveListViewItem_MouseClick
        AddHandler ListBoxGrid.MouseRightButtonDown, AddressOf MoveListViewItem_RightButtonDown

        Return ListBoxGrid
    End Function

End Class
