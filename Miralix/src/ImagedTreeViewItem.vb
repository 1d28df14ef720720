Imports System.Windows.Markup
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' A tree item whose header shows a fixed-width icon next to a label, with a hidden text box in the
''' same cell for renaming in place. Selection swaps the icon and the text colour, and callers learn
''' that an edit has ended through txtChanged.
''' </summary>
Public Class DirectoryTreeViewItem
    Inherits TreeViewItem

#Region "変数"
    Private stack As New StackPanel
    Private Bd As Border
    Private grd As Grid
    Private PART_Text As TextBlock
    Private FolderNum As New TextBlock
    Private img As Image
    ''' <summary>
    ''' OnSelected and OnUnselected switch the image between this source and srcUnselected, so each
    ''' item keeps both sources for its whole life.
    ''' </summary>
    Private srcSelected As ImageSource     '選択時のアイコン
    Private srcUnselected As ImageSource  '非選択時のアイコン
    Private bImportDI As Boolean
    Private m_bImeMode As Boolean

    ''' <summary>
    ''' WithEvents is needed for the Handles clauses on LostFocus and IsVisibleChanged further down.
    ''' </summary>
    Protected WithEvents Change_Text As TextBox

    ''' <summary>
    ''' Raised only when ChangeTextVisibility is set to Collapsed. Callers use it to read ChangeText
    ''' after an edit.
    ''' </summary>
    Public Event txtChanged()

    ''' <summary>
    ''' The book's cover number (1 to 12) as text, the tree that shows the item and the canvas
    ''' that opens it.
    ''' </summary>
    Public coverIdx As String
    Public parentTree As FilePathTreeViewControl
    Public OwnerHandler As frmGround
#End Region

#Region "プロパティ"
    Public Property Text() As String
        Get
            Return PART_Text.Text
        End Get
        Set(ByVal value As String)
            PART_Text.Text = value
        End Set
    End Property
    Public Property ChangeText() As String
        Get
            Return Change_Text.Text
        End Get
        Set(ByVal value As String)
            Change_Text.Text = value
        End Set
    End Property

    Public Property ChangeTextVisibility() As Visibility
        Get
            Return Change_Text.Visibility
        End Get
        Set(ByVal value As Visibility)
            Change_Text.Visibility = value
            ' Every set to Collapsed raises the event, even if the box was already collapsed.
            ' Change_Text_LostFocus collapses the box directly, not through this property, so
            ' losing focus does not raise txtChanged.
            If (value = Visibility.Collapsed) Then
                RaiseEvent txtChanged()
            End If
        End Set
    End Property

    Public Property Folder() As String
        Get
            Return FolderNum.Text
        End Get
        Set(ByVal value As String)
            FolderNum.Text = value
        End Set
    End Property

    Public Property SelectedCoverImage() As ImageSource
        Get
            Return srcSelected
        End Get
        Set(ByVal value As ImageSource)
            srcSelected = value
            ' A new source is shown at once only if it matches the current selection state.
            ' Otherwise it waits for the next OnSelected or OnUnselected.
            If (Me.IsSelected) Then
                img.Source = srcSelected
                ' Stretch.None draws the icon at its natural size inside the 42-unit column rather
                ' than scaling it to fit.
                img.Stretch = Stretch.None
            End If
        End Set
    End Property

    Public Property UnSelectedCoverImage() As ImageSource
        Get
            Return srcUnselected
        End Get
        Set(ByVal value As ImageSource)
            srcUnselected = value
            If (Me.IsSelected = False) Then
                img.Source = srcUnselected
                img.Stretch = Stretch.None
            End If

        End Set
    End Property

    Public Property IsImportFile() As Boolean
        Get
            Return bImportDI
        End Get
        Set(ByVal value As Boolean)
            bImportDI = value
        End Set
    End Property

    Public Property ImeModeChange() As Boolean
        Get
            Return m_bImeMode
        End Get
        Set(ByVal value As Boolean)
            m_bImeMode = value
        End Set
    End Property
#End Region

#Region "ツリーサブフォルダ用コンストラクタ"
    ''' <summary>
    ''' An item for a book or an import folder under dirInfo.
    ''' </summary>
    Public Sub New(ByVal dirInfo As System.IO.DirectoryInfo, ByVal bImport As Boolean)
        ' Builds the same visuals as the Boolean constructor. dirInfo is not read here.
        Me.New(bImport)
    End Sub

    ''' <summary>
    ''' The header nests StackPanel &gt; Border &gt; Grid. The grid has a fixed 42-unit icon column
    ''' and an Auto text column. The label and the edit box share column 1 and overlap, so showing
    ''' the box covers the label.
    ''' </summary>
    Public Sub New(ByVal bImport As Boolean)
        Me.VerticalAlignment = VerticalAlignment.Stretch
        Me.HorizontalAlignment = HorizontalAlignment.Stretch
        stack = New StackPanel
        stack.Orientation = Orientation.Horizontal
        stack.VerticalAlignment = VerticalAlignment.Stretch
        stack.HorizontalAlignment = HorizontalAlignment.Stretch
        Me.Header = stack

        Bd = New Border
        stack.Children.Add(Bd)

        grd = New Grid
        grd.HorizontalAlignment = HorizontalAlignment.Stretch
        grd.VerticalAlignment = VerticalAlignment.Stretch
        Bd.Child = grd

        '列０（画像）の設定
        Dim cd As ColumnDefinition = New ColumnDefinition
        cd.Width = New GridLength(42)
        grd.ColumnDefinitions.Add(cd)

        '列１（テキスト）の設定
        cd = New ColumnDefinition
        cd.Width = GridLength.Auto
        grd.ColumnDefinitions.Add(cd)

        img = New Image()
        img.VerticalAlignment = VerticalAlignment.Center
        img.Margin = New Thickness(0, 0, 2, 0)
        grd.Children.Add(img)
        Grid.SetColumn(img, 0)

        PART_Text = New TextBlock()
        PART_Text.VerticalAlignment = VerticalAlignment.Center
        '　↓の設定でも末尾の５点リーダーはなぜか描画されないが
        PART_Text.TextTrimming = TextTrimming.CharacterEllipsis
        PART_Text.TextWrapping = TextWrapping.NoWrap
        '　↓の設定なら長くなったときちんと削除される５点リーダーも
        System.Windows.Media.TextOptions.SetTextFormattingMode(PART_Text, System.Windows.Media.TextFormattingMode.Display)
        System.Windows.Media.TextOptions.SetTextRenderingMode(PART_Text, System.Windows.Media.TextRenderingMode.ClearType)
        grd.Children.Add(PART_Text)
        Grid.SetColumn(PART_Text, 1)

        Change_Text = New TextBox
        Change_Text.VerticalAlignment = VerticalAlignment.Center
        Change_Text.Margin = New Thickness(0, 0, 0, 0)
        Change_Text.Padding = New Thickness(0, 0, 6, 0)
        Change_Text.BorderBrush = New SolidColorBrush(Colors.Black)
        Change_Text.FontSize = 12
        ' MaxLength limits only what the user types; text assigned through ChangeText is not cut
        ' to 100 characters.
        Change_Text.MaxLength = 100
        Change_Text.Visibility = Windows.Visibility.Collapsed
        System.Windows.Media.TextOptions.SetTextFormattingMode(Change_Text, System.Windows.Media.TextFormattingMode.Display)
        System.Windows.Media.TextOptions.SetTextRenderingMode(Change_Text, System.Windows.Media.TextRenderingMode.ClearType)
        grd.Children.Add(Change_Text)
        Grid.SetColumn(Change_Text, 1)
        ' Both flags start False no matter which argument was passed. Callers change them through
        ' IsImportFile and ImeModeChange.
        bImportDI = False

        m_bImeMode = False
    End Sub
#End Region

#Region "タブ名変更イベント処理"
    ''' <summary>
    ''' Clicking or tabbing away ends the edit by hiding the box, which brings the label back into
    ''' view.
    ''' </summary>
    Private Sub Change_Text_LostFocus(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Change_Text.LostFocus
        Change_Text.Visibility = Windows.Visibility.Collapsed
    End Sub

    ''' <summary>
    ''' Also fires when the box is collapsed, so the Visible check stops focus from being pulled
    ''' back while hiding. On showing, the box takes focus and the selection is stretched to the
    ''' text length, so with the caret at the start the whole name is selected and ready to
    ''' overwrite.
    ''' </summary>
    Private Sub FilePathTreeView_IsVisibleChanged(ByVal sender As System.Object, ByVal e As System.Windows.DependencyPropertyChangedEventArgs) Handles Change_Text.IsVisibleChanged
        If (Change_Text.Visibility = Windows.Visibility.Visible) Then
            Change_Text.Focus()
            Change_Text.SelectionLength = Change_Text.Text.Length
        End If
    End Sub
#End Region

#Region "ツリー選択イベント"
    Protected Overrides Sub OnSelected(ByVal args As RoutedEventArgs)
        ' The base call runs first so the normal TreeViewItem selection handling happens before
        ' the header is restyled.
        MyBase.OnSelected(args)
        img.Source = srcSelected
        ' White text for the selected item, against grey (ARGB 255,175,175,175) in OnUnselected.
        Me.Foreground = New SolidColorBrush(Colors.White)
        ' The font is set again on every selection change, so both states always end up with the
        ' same UI font.
        Me.FontFamily = New FontFamily(BizCom.CBizCom.GetLocaleFont(BizCom.CBizCom.FontType.ftUIFont))   'UIフォント指定 20160628
    End Sub

    Protected Overrides Sub OnUnselected(ByVal args As RoutedEventArgs)
        MyBase.OnUnselected(args)
        img.Source = srcUnselected
        Me.Foreground = New SolidColorBrush(Color.FromArgb(255, 175, 175, 175))
        Me.FontFamily = New FontFamily(BizCom.CBizCom.GetLocaleFont(BizCom.CBizCom.FontType.ftUIFont))   'UIフォント指定 20160628
    End Sub
#End Region
End Class
