' Searches notebooks, worksheets and tags as the user types, and shows each kind of match in its
' own result list. Load binds the three list views from the embedded result controls and hooks up
' the text box and double-click events; the Disposed handler removes those same handlers. Each
' text change clears all lists and runs three SqliteHelper queries. Every returned row becomes a
' Grid, tagged with its book name and followed by a Separator, and note and tag grids also carry a
' collapsed TextBlock holding the worksheet ID.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging
Imports BizCom

Public Class frmSearch
    ''' <summary>
    ''' Handed to each result control in Load through SetOwnerHandle, so it must be assigned before
    ''' the form loads.
    ''' </summary>
    Public frmMDI As MDIParent1forWPF
    Public m_SearchTreeViewItem As DirectoryTreeViewItem

    ''' <summary>
    ''' Bound in Load; ClearList, InitListView and the searches all depend on these three being set
    ''' first.
    ''' </summary>
    Private lvNoteBook As System.Windows.Controls.ListView
    Private lvNote As System.Windows.Controls.ListView
    Private lvTag As System.Windows.Controls.ListView

	Public Enum ClearListType As Byte

		All = 0
		NoteBook = 1
		Note = 2
		Tag = 3

	End Enum

	''' <summary>
	''' LoadToolTip runs first so the font and captions are localized before display, and the list
	''' view fields are bound before InitListView clears them.
	''' </summary>
	Private Sub frmSearch_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

        Call LoadToolTip()

		'Init
        lvNoteBook = Me.SearchResultNoteBook.SearchResultListView
        lvNote = Me.SearchResultNote.SearchResultListView
        lvTag = Me.SearchResultTag.SearchResultListView

        'Set The Controls Uniform Handle
        Me.SearchResultNoteBook.SetOwnerHandle(Me.frmMDI, ColumeType.SEARCH_NOTEBOOK)
        Me.SearchResultNote.SetOwnerHandle(Me.frmMDI, ColumeType.SEARCH_NOTE)
        Me.SearchResultTag.SetOwnerHandle(Me.frmMDI, ColumeType.SEARCH_TAG)

		'Hook Up Events
		AddHandler tbSearch.TextChanged, AddressOf tbSearch_TextChanged

		AddHandler SearchResultNoteBook.SearchitemDoubleClick, AddressOf CloseDialog
		AddHandler SearchResultNote.SearchitemDoubleClick, AddressOf CloseDialog
		AddHandler SearchResultTag.SearchitemDoubleClick, AddressOf CloseDialog
		tbSearch.Focus()

		Call InitListView()

	End Sub

    ''' <summary>
    ''' Applies the locale font family while keeping the current size, and loads the form title and
    ''' label caption from localized string resources.
    ''' </summary>
    Public Sub LoadToolTip()

        Me.Font = New Font(CBizCom.GetLocaleFont(1), Me.Font.Size)

        Me.Text = CBizCom.PSMGetString(1101)
        lbSearch.Text = CBizCom.PSMGetString(1132)
        lbSearch.Font = New Font(CBizCom.GetLocaleFont(1), lbSearch.Font.Size)

    End Sub

	Public Sub InitListView()

		Me.lvNoteBook.Items.Clear()
		Me.lvNote.Items.Clear()
		Me.lvTag.Items.Clear()

	End Sub

	''' <summary>
	''' Detaches exactly the handlers attached in Load.
	''' </summary>
	Private Sub frmSearch_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed

		RemoveHandler tbSearch.TextChanged, AddressOf tbSearch_TextChanged

		RemoveHandler SearchResultNoteBook.SearchitemDoubleClick, AddressOf CloseDialog
		RemoveHandler SearchResultNote.SearchitemDoubleClick, AddressOf CloseDialog
		RemoveHandler SearchResultTag.SearchitemDoubleClick, AddressOf CloseDialog

	End Sub

	''' <summary>
	''' Reached from a result double-click, Escape in the search box, or Enter anywhere on the form.
	''' </summary>
	Sub CloseDialog()

		Me.Dispose()
		Me.Close()

	End Sub

	Private Sub tbSearch_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles tbSearch.KeyDown

		' An unshifted Oemtilde makes the box read-only so that key press adds no character; any
		' other key except Escape makes it editable again, and Shift+Oemtilde still types
		' normally.
		If e.KeyCode = Keys.Oemtilde And My.Computer.Keyboard.ShiftKeyDown = False Then

			Me.tbSearch.ReadOnly = True

        ElseIf e.KeyCode = Keys.Escape Then

            CloseDialog()
		Else

			Me.tbSearch.ReadOnly = False

		End If

	End Sub

	Private Sub frmSearch_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles Me.PreviewKeyDown

		' The form-level preview sees Enter before the focused control handles it, so Enter closes
		' the dialog wherever focus is.
		If e.KeyCode = Keys.Enter Then
			Me.CloseDialog()
		End If

	End Sub

	Private Sub tbSearch_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

		' The current text is kept in Tag, and the empty check and search both read it from there.
		Me.tbSearch.Tag = Me.tbSearch.Text

		'Validation Check
		If String.IsNullOrEmpty(CStr(Me.tbSearch.Tag)) = True Then
			' Clearing an emptied box removes stale results and skips querying with an empty
			' pattern.
			Me.ClearList(ClearListType.All)
			Exit Sub
		End If

		Dim searchString As String = CType(Me.tbSearch.Tag, String)

		Me.ClearList(ClearListType.All)

		Me.SearchForBookname(searchString)
		Me.SearchForWorksheet(searchString)
		Me.SearchForTag(searchString)

	End Sub

	''' <summary>
	''' With three matching rows the list holds six items, each grid followed by its separator.
	''' </summary>
	Public Sub SearchForBookname(ByVal SearchText As String)

		Dim temp As System.Data.DataRowCollection = SqliteHelper.SelectBookNameLikeBookName(SearchText).Rows

		Me.ClearList(ClearListType.NoteBook)

		If temp.Count > 0 Then

			Dim gridParent As System.Windows.Controls.Grid = Nothing
			Dim txtIndex As System.Windows.Controls.TextBox = Nothing

			For Each row As System.Data.DataRow In temp

				Dim BookName As String = row.Item("BookName").ToString

				gridParent = Me.MakeGrid(BookName, False, -1)
				' Index -1 leaves the TextBlock without a row setting and always visible.
				Me.MakeTextBlock(gridParent, BookName, TextAlignment.Left, VerticalAlignment.Center, -1, True)

				Me.lvNoteBook.Items.Add(gridParent)
                Me.lvNoteBook.Items.Add(Me.MakeSeparator())
			Next
		End If

	End Sub

	Public Sub SearchForWorksheet(ByVal SearchText As String)

		Dim temp As System.Data.DataRowCollection = SqliteHelper.SelectNameWorkSheetTagByName(SearchText).Rows

		Me.ClearList(ClearListType.Note)

		If temp.Count > 0 Then

			Dim gridParent As System.Windows.Controls.Grid = Nothing
			Dim txtIndex As System.Windows.Controls.TextBox = Nothing

			For Each row As System.Data.DataRow In temp

				Dim BookName As String = row.Item("BookName").ToString

				' Two rows hold book name and worksheet name; the worksheet ID is added afterwards
				' at index 2 and collapsed.
				gridParent = Me.MakeGrid(BookName, True, 2)
				Me.MakeTextBlock(gridParent, BookName, TextAlignment.Left, VerticalAlignment.Center, 0, True)
				Me.MakeTextBlock(gridParent, row.Item("WorkSheetName").ToString, TextAlignment.Left, VerticalAlignment.Center, 1, True)

				Me.lvNote.Items.Add(gridParent)
                Me.lvNote.Items.Add(Me.MakeSeparator())
				Me.MakeTextBlock(gridParent, row.Item("WorkSheetID").ToString, TextAlignment.Left, VerticalAlignment.Center, 2, False)
			Next
		End If

	End Sub

	Public Sub SearchForTag(ByVal SearchText As String)

		' Unlike the other two searches, this list is cleared before the query rather than after
		' it.
		Me.ClearList(ClearListType.Tag)

		Dim temp As System.Data.DataRowCollection = SqliteHelper.SelectNameWorkSheetTagByTag(SearchText).Rows

		If temp.Count > 0 Then

			Dim gridParent As System.Windows.Controls.Grid = Nothing
			Dim txtIndex As System.Windows.Controls.TextBox = Nothing


			For Each row As System.Data.DataRow In temp

				Dim BookName As String = row.Item("BookName").ToString

				' Three visible rows show book, worksheet and tag name, and a fourth TextBlock at
				' index 3 holds the collapsed worksheet ID.
				gridParent = Me.MakeGrid(BookName, True, 3)
				Me.MakeTextBlock(gridParent, BookName, TextAlignment.Left, VerticalAlignment.Center, 0, True)
				Me.MakeTextBlock(gridParent, row.Item("WorkSheetName").ToString, TextAlignment.Left, VerticalAlignment.Center, 1, True)
				Me.MakeTextBlock(gridParent, row.Item("Name").ToString, TextAlignment.Left, VerticalAlignment.Center, 2, True)

				Me.lvTag.Items.Add(gridParent)
                Me.lvTag.Items.Add(Me.MakeSeparator)
				Me.MakeTextBlock(gridParent, row.Item("WorkSheetID").ToString, TextAlignment.Left, VerticalAlignment.Center, 3, False)
			Next
		End If

	End Sub

	Public Sub ClearList(ByVal clearType As ClearListType)

		' Case Else handles All and any value without its own case by clearing every list.
		Select Case clearType
			Case ClearListType.NoteBook

				Me.lvNoteBook.Items.Clear()

			Case ClearListType.Note

				Me.lvNote.Items.Clear()

			Case ClearListType.Tag

				Me.lvTag.Items.Clear()

			Case Else

				Me.lvNoteBook.Items.Clear()
				Me.lvNote.Items.Clear()
				Me.lvTag.Items.Clear()

		End Select

	End Sub

    ''' <summary>
    ''' The icon goes in a 22-pixel column and the text in an Auto column; the grid is disabled so
    ''' the header cannot be interacted with.
    ''' </summary>
    Public Function MakeGrid(ByVal imgSource As String, ByVal txt As String) As System.Windows.Controls.Grid

        Dim HeaderGrid As New System.Windows.Controls.Grid
        HeaderGrid.Margin = New Thickness(0, 2, 0, 2)
        HeaderGrid.Height = 22
        HeaderGrid.ColumnDefinitions.Add(Me.MakeColumnDefinition(22))
        HeaderGrid.ColumnDefinitions.Add(Me.MakeColumnDefinition(-1))

		Me.MakeImage(HeaderGrid, imgSource)
		Me.MakeTextBlock(HeaderGrid, txt, TextAlignment.Center, VerticalAlignment.Center, -1, True)

		HeaderGrid.IsEnabled = False

		Return HeaderGrid

	End Function

	''' <summary>
	''' nLine rows are added only when bRow is True; for example nLine 3 gives rows 0 to 2, and
	''' nLine of zero or less adds none.
	''' </summary>
	Public Function MakeGrid(ByVal sBookname As String, ByVal bRow As Boolean, ByVal nLine As Integer) As System.Windows.Controls.Grid

		Dim HeaderGrid As New System.Windows.Controls.Grid
		Dim rowIndex As Integer
		HeaderGrid.Margin = New Thickness(0, 2, 0, 2)
		HeaderGrid.Tag = sBookname

		If bRow = True Then

			For rowIndex = 0 To nLine - 1
				HeaderGrid.RowDefinitions.Add(New RowDefinition)
			Next

		End If

		Return HeaderGrid

	End Function

	Public Sub MakeImage(ByRef HeaderGrid As System.Windows.Controls.Grid, ByVal imgSource As String)

		' Notebook Icon
		Dim headerImage As New System.Windows.Controls.Image
		' The file name is resolved against the Resources/Search folder of the application
		' assembly through a pack URI.
		headerImage.Source = New BitmapImage(New Uri(String.Format("pack://application:,,,/Resources/Search/{0}", imgSource)))
		headerImage.Margin = New Thickness(0, 0, 2, 0)
		HeaderGrid.Children.Add(headerImage)
		Grid.SetColumn(headerImage, 0)

	End Sub

	''' <summary>
	''' A row index and the hidden state take effect only when bIndex is above -1; with -1, bVisible
	''' is ignored and the block stays visible.
	''' </summary>
	Public Sub MakeTextBlock(ByRef HeaderGrid As System.Windows.Controls.Grid, ByVal txt As String, _
							 ByVal txtAlign As TextAlignment, ByVal txtVertical As VerticalAlignment, _
							 ByVal bIndex As Integer, ByVal bVisible As Boolean)

		' Notebook Text
		Dim headerLabel As New System.Windows.Controls.TextBlock

		' Empty text, or text that IsNoTitleText flags, is replaced by a localized placeholder
		' string.
		If String.IsNullOrEmpty(txt) Or IsNoTitleText(txt) = True Then
			headerLabel.Text = CBizCom.PSMGetString(1135)
		Else
			headerLabel.Text = txt
		End If

		headerLabel.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
		headerLabel.FontSize = 13
		headerLabel.Padding = New Thickness(35, 0, 0, 0)
		headerLabel.TextAlignment = txtAlign
		headerLabel.VerticalAlignment = txtVertical

		HeaderGrid.Children.Add(headerLabel)

		If bIndex > -1 Then

			Grid.SetRow(headerLabel, bIndex)
			If bVisible = False Then
				headerLabel.Visibility = Visibility.Collapsed
				' Hidden blocks get the name WorkSheetID, which sets them apart from the visible
				' text blocks in the same grid.
				headerLabel.Name = "WorkSheetID"
			End If
		End If

	End Sub

	Public Function MakeColumnDefinition(ByVal nWidth As Integer) As System.Windows.Controls.ColumnDefinition

		Dim xColumn As New System.Windows.Controls.ColumnDefinition
		' Any positive nWidth gives a fixed 22-pixel column, while zero or a negative width gives
		' Auto sizing.
		If nWidth > 0 Then
			xColumn.Width = New GridLength(22)
		Else
			xColumn.Width = GridLength.Auto
		End If

		Return xColumn

	End Function

	Public Function MakeSeparator() As System.Windows.Controls.Separator

		Dim newSeparator As New System.Windows.Controls.Separator
        ' Alpha 180 of 255 makes the separator partly transparent over the list background.
        newSeparator.Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Color.FromArgb(CByte(180), CByte(209), CByte(199), CByte(199)))

		Return newSeparator

	End Function
End Class
