' Runs the drawing toolbar of a WPF user control: tool buttons, their drop-down menus and the text
' formatting combos turn user choices into calls on the frmGround surface handed in through
' SetOwnerHandle, and the click handlers dereference frmGr directly, so the owner must be set
' first. SetBtnChecked is the hub for pen, eraser, edit, text and shape selections: it clears the
' top-level toggles, records nSelectMode and configures frmGr for the chosen tool. nOldSelectPen,
' nEditMode and nEraserMode remember the last pen-like, edit and eraser choices so their buttons
' can restore them. The thickness choice lives in nSelectThick and flows through
' SetPenThickChecked into frmGr.SetThick and into the image-path properties. Text formatting
' changes are pushed into frmGr.RTB and its figure RTBfg, and the control is its own DataContext
' so its PropertyChanged properties can be bound.
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Drawing.Text
Imports System.Windows
Imports BizCom


Partial Public Class WorkToolbarControl
    Inherits System.Windows.Controls.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Drawing surface the toolbar configures; Nothing until SetOwnerHandle is called.
    ''' SetBtnChecked checks it for Nothing, while the click handlers use it directly and so need
    ''' the owner set first.
    ''' </summary>
    Private frmGr As frmGround
    Private mainmenu As MainMenuStripControl
    ''' <summary>
    ''' Sound player created on demand when BtnMic is checked and released, set back to Nothing,
    ''' when it is unchecked.
    ''' </summary>
    Private media As MediaElement
    ''' <summary>
    ''' True between a color menu's Opened and Closed events.
    ''' </summary>
    Private _isContexMenuOpened As Boolean = False
    ''' <summary>
    ''' Re-entrancy flag shared by undo and redo: a click that arrives while frmGr.SetUndo or
    ''' SetRedo is still running returns at once instead of nesting.
    ''' </summary>
    Private bRunning As Boolean = False
    ''' <summary>
    ''' Last pen-like tool chosen; pens and shapes write it in SetBtnChecked. The thickness and
    ''' color buttons use it to switch back to that pen, and BtnAllClear returns to it, falling back
    ''' to Pen when it holds a shape.
    ''' </summary>
    Dim nOldSelectPen As ToggleState = ToggleState.Pen
    ''' <summary>
    ''' Edit sub-mode (Edit or EditLasso) last picked from the edit menu; clicking BtnEdit reselects
    ''' it.
    ''' </summary>
    Dim nEditMode As ToggleState = ToggleState.Edit
    ''' <summary>
    ''' Eraser sub-mode last picked (Eraser, Eraser_Cut_B or Eraser_Cut_S); clicking BtnEraserMode
    ''' reselects it.
    ''' </summary>
    Dim nEraserMode As ToggleState = ToggleState.Eraser
    ''' <summary>
    ''' Set by SetBtnChecked when an eraser or edit mode is chosen, and cleared by SetBtnUnChecked
    ''' before each switch.
    ''' </summary>
    Dim bEraserClick As Boolean = False
    Dim bEditClick As Boolean = False
    ''' <summary>
    ''' User type last passed to UIEnabled; it starts at 3, and Set_UndoAndRedo only updates the
    ''' undo and redo buttons while it equals 3.
    ''' </summary>
    Dim m_nUsrType As Integer = 3
    ''' <summary>
    ''' Tool modes numbered 1 to 18 in declaration order. The Edit To EditLasso ranges in
    ''' SetThickMenuImage and SetStorkeSource depend on Edit (7) being directly followed by
    ''' EditLasso (8), so no member may be inserted between them.
    ''' </summary>
    Enum ToggleState
        Pen = 1
        HPen
        BPen
        Eraser
        Eraser_Cut_B
        Eraser_Cut_S
        Edit
        EditLasso
        Text
        EditAll
        RectFill
        RectUnFill
        RectTrans
        CircleFill
        CircleUnFill
        Arrow
        ArrowBoth
        Segment
    End Enum
    ''' <summary>
    ''' Installed font families accepted by LoadFtName; a non-empty list means the combo has already
    ''' been filled.
    ''' </summary>
    Dim FontFamilyList As New List(Of System.Drawing.FontFamily)
    ''' <summary>
    ''' Names kept in the same order as FontFamilyList and the ComboFontName items, so an index
    ''' found here is a valid combo index, which SetFontComboBox relies on.
    ''' </summary>
    Public FamilyList As New List(Of String)
    Private bUseThickAndColor As Boolean = True
    Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' 선택된 펜 굵기
    ''' </summary>
    ''' <remarks></remarks>
    Private nSelectThick As Integer = -1
    ''' <summary>
    ''' Current tool mode, written only by SetBtnChecked; the thickness and color buttons compare it
    ''' with nOldSelectPen.
    ''' </summary>
    Private nSelectMode As ToggleState = ToggleState.Pen
    ''' <summary>
    ''' Image paths for the thickness button, exposed as UnFocusThick and FocusThick and rewritten
    ''' by SetThickMenuImage.
    ''' </summary>
    Dim sUnForce As String = "/Miralix;component/Resources/ToolMenu/stroke_button/pen_s2.png"
    Dim sForce As String = "/Miralix;component/Resources/ToolMenu/stroke_button/pen_s2_on.png"


    ''' <summary>
    ''' Image paths for the six thickness menu entries, exposed as Stroke1 to Stroke6 and rewritten
    ''' by SetStorkeSource.
    ''' </summary>
    Dim sS1 As String = "/Miralix;component/Resources/ToolMenu/stroke/pen_s_s1.PNG"
    Dim sS2 As String = "/Miralix;component/Resources/ToolMenu/stroke/pen_s_s2.PNG"
    Dim sS3 As String = "/Miralix;component/Resources/ToolMenu/stroke/pen_s_s3.PNG"
    Dim sS4 As String = "/Miralix;component/Resources/ToolMenu/stroke/pen_s_s4.PNG"
    Dim sS5 As String = "/Miralix;component/Resources/ToolMenu/stroke/pen_s_s5.PNG"
    Dim sS6 As String = "/Miralix;component/Resources/ToolMenu/stroke/pen_s_s6.PNG"
    ''' <summary>
    ''' Backing value for MicVisibled; the mic button starts collapsed.
    ''' </summary>
    Private micVisibleProperty As Visibility = Visibility.Collapsed

    ''' <summary>
    ''' Returns the selected combo item's text, or Arial when the combo is missing, nothing is
    ''' selected or the text is empty.
    ''' </summary>
    Public ReadOnly Property GetFontName() As String
        Get
            Dim sFontName As String = String.Empty
            If Not ComboFontName Is Nothing AndAlso Not ComboFontName.SelectedItem Is Nothing Then
                sFontName = CType(ComboFontName.SelectedItem, ComboBoxItem).Content
            End If
            If Not String.IsNullOrEmpty(sFontName) Then Return sFontName
            Return "Arial"
        End Get
    End Property
    ''' <summary>
    ''' Parses the combo's current text, so typed values count as well as list picks; defaults to 14
    ''' when the combo is missing or its text is empty.
    ''' </summary>
    Public ReadOnly Property GetFontSize() As Single
        Get
            Dim nfontsize As Single = 14.0
            If Not ComboFontSize Is Nothing AndAlso Not String.IsNullOrEmpty(ComboFontSize.Text) Then
                nfontsize = Single.Parse(ComboFontSize.Text)
            End If
            Return nfontsize
        End Get
    End Property
    ''' <summary>
    ''' Converts the text color picker's chosen brush to a System.Drawing color, or black when no
    ''' brush has been chosen.
    ''' </summary>
    Public ReadOnly Property GetFontColor() As System.Drawing.Color
        Get
            If Not txtcp Is Nothing AndAlso Not txtcp.m_selectedBrush Is Nothing Then
                Return txtcp.GetColor(CType(txtcp.m_selectedBrush, System.Windows.Media.SolidColorBrush))
            End If
            Return System.Drawing.Color.Black
        End Get
    End Property
    ''' <summary>
    ''' The three alignment button tags act as a radio group with "1" marking the active one; they
    ''' are tested center, left, right, and left is returned when none is marked.
    ''' </summary>
    Public ReadOnly Property GetTextAlign() As Single
        Get
            If BtnAlignCenter.Tag = "1" Then Return System.Windows.Forms.HorizontalAlignment.Center
            If BtnAlignLeft.Tag = "1" Then Return System.Windows.Forms.HorizontalAlignment.Left
            If BtnAlignRight.Tag = "1" Then Return System.Windows.Forms.HorizontalAlignment.Right
            Return System.Windows.Forms.HorizontalAlignment.Left
        End Get
    End Property

    ''' <summary>
    ''' Wires the color menus after InitializeComponent has created the buttons and their menus.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' Being its own DataContext lets XAML bindings resolve against this control's properties
        ' such as UnFocusThick, FocusThick, Stroke1 to Stroke6 and MicVisibled.
        Me.DataContext = Me
        ' Both color buttons share ContextMenu_Opened but close through different handlers: the
        ' pen menu through ContextMenu_Closed and the text menu through txtcp_ContextMenu_Closed.
        ' Changes in the cp picker apply at once through cp_SelectedColorChanged.
        AddHandler Me.btnPenColor.ContextMenu.Opened, AddressOf ContextMenu_Opened
        AddHandler Me.btnPenColor.ContextMenu.Closed, AddressOf ContextMenu_Closed
        AddHandler Me.cp.SelectedColorChanged, AddressOf cp_SelectedColorChanged
        AddHandler Me.BtnTextColor.ContextMenu.Opened, AddressOf ContextMenu_Opened
        AddHandler Me.BtnTextColor.ContextMenu.Closed, AddressOf txtcp_ContextMenu_Closed
    End Sub


    ''' <summary>
    ''' Tooltips and both font combos are filled before a tool is chosen, so a later switch to Text
    ''' finds the combos populated.
    ''' </summary>
    Private Sub WorkToolbarControl_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        LoadToolTip()
        LoadFtName()
        LoadFtSize()

        ' With bPenConnect the toolbar starts on Pen, otherwise on Edit. If SetOwnerHandle has not
        ' run yet, SetBtnChecked only records the mode.
        If bPenConnect Then
            SetBtnChecked(ToggleState.Pen)
        Else
            SetBtnChecked(ToggleState.Edit)
        End If
    End Sub
    ''' <summary>
    ''' Stores the drawing surface and menu strip, and follows frmGr's default color changes so the
    ''' pen swatch stays in step with it.
    ''' </summary>
    Public Sub SetOwnerHandle(_frmGr As frmGround, _mainmenu As MainMenuStripControl)
        frmGr = _frmGr
        mainmenu = _mainmenu

        AddHandler frmGr.SelectedDefaultColorChanged, AddressOf frmGround_SelectedDefaultColorChanged
    End Sub


    ''' <summary>
    ''' Applies the localized font and strings from CBizCom to the toolbar's buttons and menu items,
    ''' as tooltips for buttons and headers for menu items; the numeric arguments select entries
    ''' from CBizCom. It also sets the starting text alignment tags.
    ''' </summary>
    Public Sub LoadToolTip()
        btnPenThick.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        btnPenThick.ToolTip = CBizCom.PSMGetString(1018)
        Me.btnPenColor.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        Me.btnPenColor.ToolTip = CBizCom.PSMGetString(1017)
        Me.BtnPen.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        Me.BtnPen.ToolTip = CBizCom.PSMGetString(1002)
        Me.BtnHPen.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        Me.BtnHPen.ToolTip = CBizCom.PSMGetString(1003)
        Me.BtnBPen.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        Me.BtnBPen.ToolTip = CBizCom.PSMGetString(1004)
        Me.BtnEdit.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        Me.BtnEdit.ToolTip = CBizCom.PSMGetString(1013)

        Me.BtnEraserMode.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        Me.BtnEraserStroke.Header = CBizCom.PSMGetString(1016)
        Me.BtnEraserCutS.Header = CBizCom.PSMGetString(1330)
        Me.BtnEraserCutB.Header = CBizCom.PSMGetString(1331)
        Me.BtnEraserStroke.Header = CBizCom.PSMGetString(1016)

        Me.BtnTextMode.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        Me.BtnTextMode.ToolTip = CBizCom.PSMGetString(1006)
        Me.ComboFontSize.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        Me.BtnTextColor.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        Me.BtnTextColor.ToolTip = CBizCom.PSMGetString(1017)
        Me.BtnImage.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        Me.BtnImage.ToolTip = CBizCom.PSMGetString(1035)
        BtnBGImage.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        BtnBGImage.ToolTip = CBizCom.PSMGetString(1023)

        BtnUndo.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        BtnUndo.ToolTip = CBizCom.PSMGetString(1011)

        BtnRedo.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        BtnRedo.ToolTip = CBizCom.PSMGetString(1012)

        Me.btnEditSelect.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(2))
        Me.btnEditSelect.Header = CBizCom.PSMGetString(1229)
        Me.btnEditLasso.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(2))
        Me.btnEditLasso.Header = CBizCom.PSMGetString(1230)
        Me.btnEditAll.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
        Me.btnEditAll.Header = CBizCom.PSMGetString(1053)


        Me.BtnAllEraser.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(2))
        Me.BtnAllEraser.Header = CBizCom.PSMGetString(1005)
        BtnMic.ToolTip = CBizCom.PSMGetString(1078)
        ' The starting alignment follows the locale, right for Arabic and left otherwise, written
        ' in the same tag format GetTextAlign reads.
        If CBizCom.GetLocale() = "Arabic" Then
            BtnAlignRight.Tag = "1"
            BtnAlignLeft.Tag = "0"
            BtnAlignCenter.Tag = "0"
        Else
            BtnAlignLeft.Tag = "1"
            BtnAlignRight.Tag = "0"
            BtnAlignCenter.Tag = "0"
        End If
        BtnAlignLeft.ToolTip() = CBizCom.PSMGetString(1573)
        BtnAlignCenter.ToolTip() = CBizCom.PSMGetString(1574)
        BtnAlignRight.ToolTip() = CBizCom.PSMGetString(1575)
        BtnShape.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(2))
        BtnShape.ToolTip = CBizCom.PSMGetString(1587)
        Me.btnShapeArrow.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(2))
        Me.btnShapeArrow.Header = CBizCom.PSMGetString(1593)
        Me.btnShapeArrowBoth.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(2))
        Me.btnShapeArrowBoth.Header = CBizCom.PSMGetString(1594)
        Me.btnShapeArrowSeg.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(2))
        Me.btnShapeArrowSeg.Header = CBizCom.PSMGetString(1595)
        Me.btnShapeCircleFill.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(2))
        Me.btnShapeCircleFill.Header = CBizCom.PSMGetString(1591)
        Me.btnShapeCircleUnFill.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(2))
        Me.btnShapeCircleUnFill.Header = CBizCom.PSMGetString(1592)
        Me.btnShapeRectFill.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(2))
        Me.btnShapeRectFill.Header = CBizCom.PSMGetString(1588)
        Me.btnShapeRectTrans.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(2))
        Me.btnShapeRectTrans.Header = CBizCom.PSMGetString(1590)
        Me.btnShapeRectUnFill.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(2))
        Me.btnShapeRectUnFill.Header = CBizCom.PSMGetString(1589)


    End Sub


    ''' <summary>
    ''' Fills ComboFontName once with installed families whose names are not on the list below,
    ''' adding to FontFamilyList, FamilyList and the combo in the same order, then selects the
    ''' locale font.
    ''' </summary>
    Public Sub LoadFtName()
        ComboFontName.BeginInit()
        Dim blackListFontNames As String() = New String() {"Bookshelf Symbol 7", "Euclid Extra", "Euclid Math One", "Euclid Math Two", "Euclid Symbol", "Marlett", "MS Outlook", "MS Reference Specialty", "MT Extra", "NewJumja", "Symbol", "Symbol Tiger", "Symbol Tiger Expert", "TeamViewer11", "Webdings", "Wingdings", "Wingdings 2", "Wingdings 3", "Segoe MDL2 Assets", "MT Extra Tiger"}
        ' Later calls skip the scan and only reselect the locale font.
        If FontFamilyList.Count <= 0 Then
            Dim fonts As New System.Drawing.Text.InstalledFontCollection()
            For Each fm As System.Drawing.FontFamily In fonts.Families
                Dim bInBlack As Boolean = False
                For Each s As String In blackListFontNames
                    If fm.Name = s Then
                        bInBlack = True
                        Exit For
                    End If
                Next
                ' Each accepted family adds one entry to each of the three collections, which
                ' keeps their indexes aligned.
                If Not bInBlack Then
                    Dim cItem As New ComboBoxItem()
                    FontFamilyList.Add(fm)
                    FamilyList.Add(fm.Name)
                    ComboFontName.Items.Add(GetFontStyle(fm, cItem))
                End If
            Next
        End If
        ' IndexOf returns -1 when the locale font is not found, which leaves the combo with no
        ' selection.
        ComboFontName.SelectedIndex = FontFamilyList.IndexOf(New System.Drawing.FontFamily(CBizCom.GetLocaleFont(1)))
        ComboFontName.EndInit()
    End Sub
    ''' <summary>
    ''' Adds the fixed ascending sizes 8 to 52 only while the combo is empty, so repeated Loaded
    ''' events add no duplicates; SetFontComboBox depends on the ascending order.
    ''' </summary>
    Public Sub LoadFtSize()
        Dim ArrListFtsize As Single() = New Single() {8, 9, 10, 11, 12, 14, 16, 18, 22, 26, 32, 38, 44, 52}
        ComboFontSize.BeginInit()
        If ComboFontSize.Items.Count <= 0 Then
            For i As Integer = 0 To ArrListFtsize.Length - 1
                ComboFontSize.Items.Add(ArrListFtsize(i))
            Next
        End If
        ComboFontSize.EndInit()
    End Sub

    ''' <summary>
    ''' Shows each font name in its own face at size 14; the passed item is filled in place and
    ''' returned for the caller to add.
    ''' </summary>
    Public Function GetFontStyle(ByVal fm As System.Drawing.FontFamily, ByVal cItem As ComboBoxItem) As ComboBoxItem
        cItem.FontStyle = System.Windows.FontStyles.Normal
        cItem.FontFamily = New System.Windows.Media.FontFamily(fm.Name)
        cItem.FontSize = 14.0
        cItem.Content = fm.Name

        Return cItem
    End Function

    ''' <summary>
    ''' Before opening the color menu, a non-edit mode that differs from the last pen switches back
    ''' to that pen so the chosen color goes to a pen. Example: with HPen last used and the eraser
    ''' active, Select_HPen runs first. If nOldSelectPen holds a shape, no case matches and the mode
    ''' stays.
    ''' </summary>
    Private Sub BtnPenDown_PreviewMouseLeftButtonUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles btnPenColor.PreviewMouseLeftButtonUp
        If nSelectMode = ToggleState.Edit Or nSelectMode = ToggleState.EditLasso Then
            bUseThickAndColor = False
        Else
            bUseThickAndColor = True

            If nSelectMode <> Me.nOldSelectPen Then
                Select Case nOldSelectPen
                    Case ToggleState.Pen
                        Select_Pen()
                    Case ToggleState.HPen
                        Select_HPen()
                    Case ToggleState.BPen
                        Select_BPen()
                End Select
            End If
        End If


        ' The menu is anchored below its button and only opened when it is not already open.
        If Not Me.btnPenColor.ContextMenu Is Nothing And Not Me.btnPenColor.ContextMenu.IsOpen Then
            Me.btnPenColor.ContextMenu.PlacementTarget = Me.btnPenColor
            Me.btnPenColor.ContextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom
            System.Windows.Controls.ContextMenuService.SetPlacement(Me.btnPenColor, System.Windows.Controls.Primitives.PlacementMode.Bottom)
            Me.btnPenColor.ContextMenu.IsOpen = True
        End If
    End Sub
    ''' <summary>
    ''' Same return to the last pen as the color button, then the thickness menu opens below its
    ''' button.
    ''' </summary>
    Private Sub btnDownThick_PreviewMouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles btnPenThick.PreviewMouseUp
        If nSelectMode = ToggleState.Edit Or nSelectMode = ToggleState.EditLasso Then
            bUseThickAndColor = False
        Else
            bUseThickAndColor = True
            If nSelectMode <> Me.nOldSelectPen Then
                Select Case nOldSelectPen
                    Case ToggleState.Pen
                        Select_Pen()
                    Case ToggleState.HPen
                        Select_HPen()
                    Case ToggleState.BPen
                        Select_BPen()
                End Select
            End If
        End If
        If Not Me.btnPenThick.ContextMenu Is Nothing And Not Me.btnPenThick.ContextMenu.IsOpen Then
            Me.btnPenThick.ContextMenu.PlacementTarget = Me.btnPenThick
            Me.btnPenThick.ContextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom
            System.Windows.Controls.ContextMenuService.SetPlacement(Me.btnPenThick, System.Windows.Controls.Primitives.PlacementMode.Bottom)
            Me.btnPenThick.ContextMenu.IsOpen = True
        End If
    End Sub
    Private Sub BtnPen_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnPen.Click
        Select_Pen()

    End Sub
    Private Sub BtnBPen_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnBPen.Click
        Select_BPen()

    End Sub
    Private Sub BtnHPen_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnHPen.Click
        Select_HPen()
    End Sub
    ''' <summary>
    ''' Handles all six thickness entries; nIndex is the clicked entry's position in
    ''' ThickContextMenu, 0 for Thick1 to 5 for Thick6, the same index frmGr.SetThick receives.
    ''' </summary>
    Private Sub PenThick_Checked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Thick6.Click, Thick5.Click, Thick4.Click, Thick3.Click, Thick2.Click, Thick1.Click
        Dim nIndex As Integer = Me.ThickContextMenu.Items.IndexOf(e.OriginalSource)

        ' An entry that now reports checked clears the previous entry and becomes the thickness
        ' without being checked a second time.
        If CType(e.OriginalSource, System.Windows.Controls.MenuItem).IsChecked Then
            SetPenThickUnChecked(nIndex, False)
        Else
            ' Clicking the entry that is already the thickness leaves it unchecked, so it is
            ' checked again and the current thickness stays marked. In edit modes this goes
            ' through SetPenThickUnChecked, which also resends the thickness to frmGr and rebuilds
            ' the images.
            If nIndex = nSelectThick Then
                Select Case Me.nSelectMode
                    Case ToggleState.Edit, ToggleState.EditLasso
                        SetPenThickUnChecked(nIndex, True)
                    Case Else
                        CType(e.OriginalSource, System.Windows.Controls.MenuItem).IsChecked = True
                End Select
            End If
        End If
    End Sub
    Private Sub btnPenColor_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnPenColor.Click
        Select_PenColor()
    End Sub
    ''' <summary>
    ''' Opens the edit sub-menu and, through SetBtnChecked, restores the edit sub-mode last used.
    ''' </summary>
    Private Sub BtnEdit_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnEdit.Click

        If Not Me.BtnEdit.ContextMenu Is Nothing And Not Me.BtnEdit.ContextMenu.IsOpen Then
            Me.BtnEdit.ContextMenu.PlacementTarget = Me.BtnEdit
            Me.BtnEdit.ContextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom
            System.Windows.Controls.ContextMenuService.SetPlacement(Me.BtnEdit, System.Windows.Controls.Primitives.PlacementMode.Bottom)
            Me.BtnEdit.ContextMenu.IsOpen = True
        End If
        SetBtnChecked(nEditMode)
    End Sub
    Private Sub btnEditSelect_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnEditSelect.Click
        Select_Edit()
    End Sub
    Private Sub btnEditLesso_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnEditLasso.Click
        Select_EditLasso()
    End Sub
    ''' <summary>
    ''' Selects all figures on frmGr without changing the tool mode.
    ''' </summary>
    Private Sub btnEditAll_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnEditAll.Click

        frmGr.SelectAllFigure()
    End Sub
    ''' <summary>
    ''' Opens the eraser sub-menu and restores the eraser sub-mode last used, as BtnEdit_Click does
    ''' for editing.
    ''' </summary>
    Private Sub BtnEraserMode_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnEraserMode.Click
        If Not Me.BtnEraserMode.ContextMenu Is Nothing And Not Me.BtnEraserMode.ContextMenu.IsOpen Then
            Me.BtnEraserMode.ContextMenu.PlacementTarget = Me.BtnEraserMode
            Me.BtnEraserMode.ContextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom
            System.Windows.Controls.ContextMenuService.SetPlacement(Me.BtnEraserMode, System.Windows.Controls.Primitives.PlacementMode.Bottom)
            Me.BtnEraserMode.ContextMenu.IsOpen = True
        End If
        SetBtnChecked(nEraserMode)
    End Sub
    Private Sub BtnEraserStroke_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnEraserStroke.Click
        Select_Eraser()
    End Sub
    Private Sub BtnEraserCutB_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnEraserCutB.Click
        Select_EraserCutB()
    End Sub
    Private Sub BtnEraserCutS_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnEraserCutS.Click
        Select_EraserCutS()
    End Sub
    ''' <summary>
    ''' Clears the board, then returns to the last pen; a shape stored in nOldSelectPen falls to
    ''' Case Else and Pen is selected. The reselect runs whether or not frmGr agreed to the clear.
    ''' </summary>
    Private Sub BtnAllClear_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnAllEraser.Click
        Select_AllClear(0)
        Select Case nOldSelectPen
            Case ToggleState.Pen
                Select_Pen()
            Case ToggleState.HPen
                Select_HPen()
            Case ToggleState.BPen
                Select_BPen()
            Case Else
                Select_Pen()
        End Select
    End Sub
    Private Sub BtnTextMode_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnTextMode.Click

        Select_Text()
    End Sub
    ''UNDO
    Private Sub BtnUndo_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnUndo.Click
        ' The flag is lowered as soon as SetUndo returns; focus then goes back to frmGr.
        If bRunning Then Return
        bRunning = True
        frmGr.SetUndo()
        bRunning = False
        frmGr.Focus()

    End Sub
    '' REDO
    Private Sub BtnRedo_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnRedo.Click
        ' Same guard as undo; because the flag is shared, a redo click is also dropped while an
        ' undo is running.
        If bRunning Then Return
        bRunning = True
        frmGr.SetRedo()
        bRunning = False
        frmGr.Focus()


    End Sub

    Private Sub BtnImage_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnImage.Click
        Select_Image()
    End Sub


    ''' <summary>
    ''' Asks frmGr to set the background image, then returns focus to it.
    ''' </summary>
    Private Sub BtnBGImage_Click(sender As Object, e As RoutedEventArgs) Handles BtnBGImage.Click
        frmGr.SetBKImage()


        frmGr.Focus()
    End Sub

    ''' <summary>
    ''' Repaints the pen swatch from frmGr.m_PenColor when frmGr reports a default color change.
    ''' </summary>
    Sub frmGround_SelectedDefaultColorChanged(ByVal obj As System.Drawing.Color)
        SelectPenColor.Fill = cp.GetBrush(frmGr.m_PenColor)

    End Sub

    ''' <summary>
    ''' When the mic button becomes shown in any state other than Collapsed while checked, it is
    ''' unchecked, which runs the stop path in BtnMic_Checked.
    ''' </summary>
    Private Sub BtnMic_IsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles BtnMic.IsVisibleChanged
        If BtnMic.Visibility <> Windows.Visibility.Collapsed Then
            If BtnMic.IsChecked Then BtnMic.IsChecked = False
        End If

    End Sub

    ''' <summary>
    ''' Dims disabled buttons to 0.3 opacity and restores 1 when enabled; sender and e.NewValue are
    ''' used late-bound.
    ''' </summary>
    Private Sub Controls_IsEnabledChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles btnPenThick.IsEnabledChanged, btnPenColor.IsEnabledChanged, BtnPen.IsEnabledChanged, BtnBPen.IsEnabledChanged, BtnHPen.IsEnabledChanged, BtnEdit.IsEnabledChanged, BtnEraserMode.IsEnabledChanged, BtnTextMode.IsEnabledChanged, BtnImage.IsEnabledChanged, BtnBGImage.IsEnabledChanged, BtnUndo.IsEnabledChanged, BtnRedo.IsEnabledChanged

        If e.NewValue Then
            sender.Opacity = 1
        Else
            sender.Opacity = 0.3
        End If

    End Sub

    ''' <summary>
    ''' One handler for both Checked and Unchecked; it branches on the button's current state rather
    ''' than on which event fired.
    ''' </summary>
    Private Sub BtnMic_Checked(sender As Object, e As RoutedEventArgs) Handles BtnMic.Unchecked, BtnMic.Checked
        If BtnMic.IsChecked Then
            ' Plays the recording for the current work sheet; for sheet id 7 the path is
            ' DEFAULT_PATH\Sound\7\sound.wav.
            Dim soundPath As String = CBizCom.DEFAULT_PATH & "\" & "Sound" & "\" & frmGr.BoardSave.GetCurrentWorkSheet().workSheetId.ToString() & "\" & "sound" & ".wav"
            If media Is Nothing Then media = New MediaElement()
            ' Manual loaded behavior is what lets Play and Stop be called directly; the element is
            ' collapsed and added to FontStyleToolbar so it sits in the visual tree without
            ' showing.
            media.LoadedBehavior = MediaState.Manual
            media.Source = New Uri(soundPath)
            media.Visibility = Visibility.Collapsed
            FontStyleToolbar.Items.Add(media)
            media.Play()

            ' MediaEnded unchecks the button, so the end of the sound leads into the same stop
            ' path as a user uncheck.
            AddHandler media.MediaEnded, AddressOf MediaElement_MediaEnded
        Else
            ' The stop path stops and closes the player, detaches the handler, removes it from the
            ' toolbar and drops it, so the next check builds a new one.
            media.Stop()
            media.Close()
            RemoveHandler media.MediaEnded, AddressOf MediaElement_MediaEnded
            FontStyleToolbar.Items.Remove(media)
            media = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Preloads the picker with frmGr's current color and shows its slider only when IsHPEN accepts
    ''' frmGr's mode.
    ''' </summary>
    Private Sub cp_Loaded(sender As Object, e As RoutedEventArgs) Handles cp.Loaded
        cp.SetBrush(frmGr.GetColor)
        cp.SliderVisible(IsHPEN(frmGr.m_nMode))
    End Sub

    ''' <summary>
    ''' When the picker unloads while frmGr is still in that mode, frmGr.SetHPenAlpha is called.
    ''' </summary>
    Private Sub cp_Unloaded(sender As Object, e As RoutedEventArgs) Handles cp.Unloaded
        If IsHPEN(frmGr.m_nMode) Then
            frmGr.SetHPenAlpha()
        End If
    End Sub

    ''' <summary>
    ''' Runs when the font drop-down closes, not on each selection change. Any exception from
    ''' reading the selection or applying it, including when no item is selected, is logged instead
    ''' of raised, and focus then returns to the text box if one is open.
    ''' </summary>
    Public Sub FontNameComboBox_ChangedEvent(ByVal sender As Object, ByVal e As Object) Handles ComboFontName.DropDownClosed
        Try
            ChangeFont(ComboFontName.SelectedItem.Content)
        Catch ex As Exception
            ConsoleWriteLine("FontNameComboBox_ChangedEvent={0}", ex.Message)
        End Try
        If Not frmGr.RTB Is Nothing Then frmGr.RTB.Focus()
    End Sub

    ''' <summary>
    ''' Copies the selected size into the editable text and applies it through ChangeFontSize; parse
    ''' or conversion failures are logged, and focus returns to the text box if one is open.
    ''' </summary>
    Private Sub FontSizeComboBox_ChangedEvent(ByVal sender As Object, ByVal e As Object) Handles ComboFontSize.SelectionChanged
        Try
            If String.IsNullOrEmpty(ComboFontSize.Text) Then
                ComboFontSize.Text = ComboFontSize.SelectedItem
                ChangeFontSize(Single.Parse(ComboFontSize.Text))
            Else
                If ComboFontSize.Text.Equals(ComboFontSize.SelectedItem) Then
                Else
                    ComboFontSize.Text = ComboFontSize.SelectedItem
                    ChangeFontSize(Single.Parse(ComboFontSize.Text))
                End If
            End If
        Catch ex As Exception
            ConsoleWriteLine("Font Size ComboBox Change error : {0}", ex.Message)
        End Try
        If Not frmGr.RTB Is Nothing Then frmGr.RTB.Focus()
    End Sub
    ''' <summary>
    ''' Opens the text color menu below its button; the color is only applied when the menu closes,
    ''' in txtcp_ContextMenu_Closed.
    ''' </summary>
    Private Sub BtnTextColor_PreviewMouseLeftButtonUp(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles BtnTextColor.PreviewMouseLeftButtonUp

        If Not Me.BtnTextColor.ContextMenu Is Nothing And Not Me.BtnTextColor.ContextMenu.IsOpen Then
            Me.BtnTextColor.ContextMenu.PlacementTarget = Me.BtnTextColor
            Me.BtnTextColor.ContextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom
            System.Windows.Controls.ContextMenuService.SetPlacement(Me.BtnTextColor, System.Windows.Controls.Primitives.PlacementMode.Bottom)
            Me.BtnTextColor.ContextMenu.IsOpen = True
        End If
    End Sub
    ''' <summary>
    ''' Each pen selection switches mode first, then shows that pen's own stored color in the
    ''' swatch, so Pen, HPen and BPen keep separate colors.
    ''' </summary>
    Public Sub Select_Pen()
        SetBtnChecked(ToggleState.Pen)
        SelectPenColor.Fill = cp.GetBrush(frmGr.m_PenColor)
        frmGr.Focus()

    End Sub
    Public Sub Select_BPen()
        SetBtnChecked(ToggleState.BPen)
        SelectPenColor.Fill = cp.GetBrush(frmGr.m_BPenColor)
        frmGr.Focus()

    End Sub
    Public Sub Select_HPen()
        SetBtnChecked(ToggleState.HPen)
        SelectPenColor.Fill = cp.GetBrush(frmGr.m_HPenColor)
        frmGr.Focus()

    End Sub
    ''' <summary>
    ''' Sets the swatch from outside and pushes it to frmGr along the same path the picker uses.
    ''' </summary>
    Public Sub SetPenColor(ByVal _color As System.Drawing.Color)
        SelectPenColor.Fill = cp.GetBrush(_color)
        Select_PenColor()
    End Sub
    ''' <summary>
    ''' Reads the color back from the swatch, which makes the swatch the source of the pen color
    ''' sent to frmGr; its fill must be a SolidColorBrush for the cast. Alpha is kept: WPF ARGB
    ''' (128, 255, 0, 0) becomes Drawing ARGB (128, 255, 0, 0).
    ''' </summary>
    Private Sub Select_PenColor()
        Dim mediaColor As System.Windows.Media.Color = CType(SelectPenColor.Fill, SolidColorBrush).Color
        frmGr.SetColor(System.Drawing.Color.FromArgb(mediaColor.A, mediaColor.R, mediaColor.G, mediaColor.B))
    End Sub
    ''' <summary>
    ''' The eraser selectors store the sub-mode before SetBtnChecked so BtnEraserMode can restore it
    ''' later.
    ''' </summary>
    Public Sub Select_Eraser()
        nEraserMode = ToggleState.Eraser
        SetBtnChecked(ToggleState.Eraser)
        frmGr.Focus()

    End Sub
    Public Sub Select_EraserCutB()
        nEraserMode = ToggleState.Eraser_Cut_B
        SetBtnChecked(nEraserMode)
        frmGr.Focus()

    End Sub
    Public Sub Select_EraserCutS()
        nEraserMode = ToggleState.Eraser_Cut_S
        SetBtnChecked(nEraserMode)
        frmGr.Focus()

    End Sub
    ''' <summary>
    ''' Acts only when frmGr.SendAllClear returns True; then clears with netAction, takes a
    ''' snapshot, refreshes the preview and refocuses frmGr.
    ''' </summary>
    Public Sub Select_AllClear(Optional ByVal netAction As Byte = 0)
        If frmGr.SendAllClear() Then
            frmGr.AllClear(netAction)
            frmGr.SnapShot(True)
            frmGr.RefreshPreview(False, False)
            frmGr.Focus()
        End If
    End Sub
    ''' <summary>
    ''' SetBtnChecked fills the font combos from the current getters for text mode.
    ''' </summary>
    Public Sub Select_Text()
        SetBtnChecked(ToggleState.Text)
        frmGr.Focus()
    End Sub

    ''' <summary>
    ''' AndAlso keeps the visibility check and repaint for after a successful OpenImage.
    ''' </summary>
    Public Sub Select_Image()
        If frmGr.OpenImage() AndAlso frmGr.picEditLayer.Visible Then
            frmGr.picEditLayer.Invalidate()
        End If

    End Sub
    ''' <summary>
    ''' Like the eraser selectors, the edit selectors store their sub-mode before switching.
    ''' </summary>
    Public Sub Select_EditLasso()
        nEditMode = ToggleState.EditLasso
        SetBtnChecked(nEditMode)
        frmGr.Focus()

    End Sub
    Public Sub Select_Edit()
        nEditMode = ToggleState.Edit
        SetBtnChecked(nEditMode)
        frmGr.Focus()

    End Sub
    ''' <summary>
    ''' Maps the flag to Visible or Collapsed through MicVisibled, whose PropertyChanged lets a
    ''' binding on it update.
    ''' </summary>
    Public Sub Select_Mic(ByVal bVisible As Boolean)

        If bVisible Then
            MicVisibled = System.Windows.Visibility.Visible
        Else
            MicVisibled = System.Windows.Visibility.Collapsed
        End If
    End Sub
    ''' <summary>
    ''' Seeds the pen picker with the swatch's current brush before the menu shows.
    ''' </summary>
    Public Sub ContextMenu_Opened(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        _isContexMenuOpened = True
        cp.m_selectedBrush = SelectPenColor.Fill
    End Sub
    ''' <summary>
    ''' Applies the picker's brush only once the pen menu is no longer open, by copying it to the
    ''' swatch and running the same path as a swatch click.
    ''' </summary>
    Public Sub ContextMenu_Closed(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        If Not Me.btnPenColor.ContextMenu.IsOpen Then

            SelectPenColor.Fill = cp.m_selectedBrush
            Me.btnPenColor_Click(Nothing, Nothing)
        End If
        _isContexMenuOpened = False
    End Sub
    ''' <summary>
    ''' Applies each picker change at once, without waiting for the menu to close.
    ''' </summary>
    Public Sub cp_SelectedColorChanged(ByVal obj As System.Windows.Media.Brush)
        SelectPenColor.Fill = cp.m_selectedBrush
        Me.btnPenColor_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Once the text color menu is closed, copies the chosen brush to the text swatch, applies its
    ''' color to the open text box and returns focus to it.
    ''' </summary>
    Public Sub txtcp_ContextMenu_Closed(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        If Not Me.BtnTextColor.ContextMenu.IsOpen Then
            SelectTextColor.Fill = txtcp.m_selectedBrush
            ChangeFontColor(txtcp.GetColor(CType(txtcp.m_selectedBrush, System.Windows.Media.SolidColorBrush)))
            If Not frmGr.RTB Is Nothing Then frmGr.RTB.Focus()
        End If


        _isContexMenuOpened = False
    End Sub


    ''' <summary>
    ''' Unchecking the mic here runs the stop path in BtnMic_Checked.
    ''' </summary>
    Public Sub MediaElement_MediaEnded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        BtnMic.IsChecked = False
    End Sub
    ''' <summary>
    ''' Enables undo and redo from the current work sheet's history. Example: Cnt 5 with Offset 0
    ''' gives undo off and redo on; Offset 4 gives undo on and redo off; Offset 2 enables both; Cnt
    ''' 1 or less disables both.
    ''' </summary>
    Public Sub Set_UndoAndRedo()
        ' Nothing changes unless the user type is 3 and the board holds at least one work sheet.
        If m_nUsrType <> 3 OrElse frmGr.BoardSave.Cnt <= 0 Then Return
        Dim cws As CWorkSheet = frmGr.BoardSave.GetCurrentWorkSheet()
        If cws.Cnt <= 1 Then
            BtnUndo.IsEnabled = False
            BtnRedo.IsEnabled = False
        Else
            If cws.Offset = 0 Then
                BtnUndo.IsEnabled = False
                BtnRedo.IsEnabled = True
            ElseIf cws.Offset = cws.Cnt - 1 Then
                BtnUndo.IsEnabled = True
                BtnRedo.IsEnabled = False
            Else
                BtnUndo.IsEnabled = True
                BtnRedo.IsEnabled = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Unchecks the entry of the current thickness nSelectThick (0 to 5 map to Thick1 to Thick6; -1
    ''' or any other value matches none), then selects nThickIndex. The order matters because
    ''' nSelectThick still holds the old index here.
    ''' </summary>
    Public Sub SetPenThickUnChecked(ByVal nThickIndex As Integer, ByVal bCheck As Boolean)

        Select Case nSelectThick
            Case 0
                Thick1.IsChecked = False
            Case 1
                Thick2.IsChecked = False
            Case 2
                Thick3.IsChecked = False
            Case 3
                Thick4.IsChecked = False
            Case 4
                Thick5.IsChecked = False
            Case 5
                Thick6.IsChecked = False
        End Select
        SetPenThickChecked(nThickIndex, bCheck)
    End Sub
    ''' <summary>
    ''' bCheck is False when the entry is already checked. Whatever bCheck is, the index is
    ''' recorded, sent to frmGr.SetThick, and the button and menu images are rebuilt.
    ''' </summary>
    Public Sub SetPenThickChecked(ByVal nThickIndex As Integer, ByVal bCheck As Boolean)
        If bCheck Then

            Select Case nThickIndex
                Case 0
                    Me.Thick1.IsChecked = True
                Case 1
                    Me.Thick2.IsChecked = True
                Case 2
                    Me.Thick3.IsChecked = True
                Case 3
                    Me.Thick4.IsChecked = True
                Case 4
                    Me.Thick5.IsChecked = True
                Case 5
                    Me.Thick6.IsChecked = True
            End Select


        End If
        ' nSelectThick must be stored before SetThickMenuImage, which builds file names from
        ' nSelectThick + 1.
        nSelectThick = nThickIndex
        frmGr.SetThick(nThickIndex)
        SetThickMenuImage = nSelectMode

    End Sub
    ''' <summary>
    ''' Clears the top-level tool toggles and the eraser and edit flags; sub-menu item checks are
    ''' left for SetBtnChecked to set per mode.
    ''' </summary>
    Private Sub SetBtnUnChecked()
        BtnPen.IsChecked = False
        BtnHPen.IsChecked = False
        BtnBPen.IsChecked = False
        BtnEraserMode.IsChecked = False
        BtnTextMode.IsChecked = False
        BtnEdit.IsChecked = False
        BtnShape.IsChecked = False
        bEraserClick = False
        bEditClick = False
    End Sub
    ''' <summary>
    ''' Switches the toolbar and frmGr to one tool mode. The mode is recorded even when frmGr is
    ''' Nothing, but buttons and frmGr are only touched once the owner is set.
    ''' </summary>
    Public Sub SetBtnChecked(ByVal btnObject As ToggleState)
        SetBtnUnChecked()
        nSelectMode = btnObject
        If Not frmGr Is Nothing Then

            Select Case nSelectMode
                ' For each pen: check its button, end any open text box, set that pen on frmGr,
                ' restore that pen's stored thickness in the menu and remember it as the last pen.
                Case ToggleState.Pen '1
                    BtnPen.IsChecked = True
                    If Not frmGr.RTB Is Nothing Then frmGr.RTB_LostFocus(True)
                    frmGr.SetNEWPen(False)
                    SetPenThickUnChecked(frmGr.m_PenThick, True)
                    nOldSelectPen = nSelectMode
                Case ToggleState.HPen
                    BtnHPen.IsChecked = True
                    If Not frmGr.RTB Is Nothing Then frmGr.RTB_LostFocus(True)
                    frmGr.SetNewHPen(False)
                    SetPenThickUnChecked(frmGr.m_HPenThick, True)
                    nOldSelectPen = nSelectMode
                Case ToggleState.BPen
                    BtnBPen.IsChecked = True
                    If Not frmGr.RTB Is Nothing Then frmGr.RTB_LostFocus(True)
                    frmGr.SetNewBPen(False)
                    SetPenThickUnChecked(frmGr.m_BPenThick, True)
                    nOldSelectPen = nSelectMode
                ' Eraser variants mark the eraser toggle, check only the matching sub-menu item,
                ' end any open text box and pass their own fixed code to frmGr.SetEraser.
                Case ToggleState.Eraser
                    bEraserClick = True
                    BtnEraserMode.IsChecked = True
                    BtnEraserStroke.IsChecked = True
                    BtnEraserCutB.IsChecked = False
                    BtnEraserCutS.IsChecked = False
                    If Not frmGr.RTB Is Nothing Then frmGr.RTB_LostFocus(True)
                    frmGr.SetEraser(41, False)
                Case ToggleState.Eraser_Cut_B
                    bEraserClick = True
                    BtnEraserMode.IsChecked = True
                    BtnEraserStroke.IsChecked = False
                    BtnEraserCutB.IsChecked = True
                    BtnEraserCutS.IsChecked = False
                    If Not frmGr.RTB Is Nothing Then frmGr.RTB_LostFocus(True)
                    frmGr.SetEraser(93, False)
                Case ToggleState.Eraser_Cut_S
                    bEraserClick = True
                    BtnEraserMode.IsChecked = True
                    BtnEraserStroke.IsChecked = False
                    BtnEraserCutB.IsChecked = False
                    BtnEraserCutS.IsChecked = True
                    If Not frmGr.RTB Is Nothing Then frmGr.RTB_LostFocus(True)
                    frmGr.SetEraser(95, False)
                ' Rectangle select clears frmGr.m_bEditLasso before SetEditFig; lasso instead
                ' calls SetEditFig with its own arguments.
                Case ToggleState.Edit
                    bEditClick = True
                    BtnEdit.IsChecked = True
                    btnEditSelect.IsChecked = True
                    btnEditLasso.IsChecked = False
                    frmGr.m_bEditLasso = False
                    frmGr.SetEditFig()
                Case ToggleState.EditLasso
                    bEditClick = True
                    BtnEdit.IsChecked = True
                    btnEditSelect.IsChecked = False
                    btnEditLasso.IsChecked = True
                    frmGr.SetEditFig(False, 96)
                ' Refreshes the font combos, text swatch and alignment tags from the current
                ' getters before frmGr enters text mode.
                Case ToggleState.Text
                    BtnTextMode.IsChecked = True
                    SetFontComboBox(GetFontName, GetFontSize, GetFontColor, GetTextAlign)
                    frmGr.SetModeChange(9, 9)
                ' EditAll only clears the toggles; selecting all figures is done by
                ' btnEditAll_Click.
                Case ToggleState.EditAll
                ' Each shape sets its figure on frmGr, shows the shared figure thickness
                ' frmGr.m_FigThick, marks BtnShape and just one of the eight shape items, and is
                ' remembered in nOldSelectPen.
                Case ToggleState.RectFill
                    frmGr.SetShape(6, 31, True, False)
                    SetPenThickUnChecked(frmGr.m_FigThick, True)
                    nOldSelectPen = nSelectMode
                    BtnShape.IsChecked = True
                    btnShapeRectFill.IsChecked = True
                    btnShapeRectTrans.IsChecked = False
                    btnShapeArrow.IsChecked = False
                    btnShapeArrowBoth.IsChecked = False
                    btnShapeArrowSeg.IsChecked = False
                    btnShapeRectUnFill.IsChecked = False
                    btnShapeCircleFill.IsChecked = False
                    btnShapeCircleUnFill.IsChecked = False
                Case ToggleState.RectUnFill
                    frmGr.SetShape(6, 31, False, False)
                    SetPenThickUnChecked(frmGr.m_FigThick, True)
                    BtnShape.IsChecked = True
                    btnShapeRectFill.IsChecked = False
                    btnShapeRectTrans.IsChecked = False
                    btnShapeArrow.IsChecked = False
                    btnShapeArrowBoth.IsChecked = False
                    btnShapeArrowSeg.IsChecked = False
                    btnShapeRectUnFill.IsChecked = True
                    btnShapeCircleFill.IsChecked = False
                    btnShapeCircleUnFill.IsChecked = False
                    nOldSelectPen = nSelectMode
                Case ToggleState.RectTrans
                    frmGr.SetShape(6, 31, True, True)
                    SetPenThickUnChecked(frmGr.m_FigThick, True)
                    BtnShape.IsChecked = True
                    btnShapeRectFill.IsChecked = False
                    btnShapeRectTrans.IsChecked = True
                    btnShapeArrow.IsChecked = False
                    btnShapeArrowBoth.IsChecked = False
                    btnShapeArrowSeg.IsChecked = False
                    btnShapeRectUnFill.IsChecked = False
                    btnShapeCircleFill.IsChecked = False
                    btnShapeCircleUnFill.IsChecked = False
                    nOldSelectPen = nSelectMode
                Case ToggleState.CircleFill
                    frmGr.SetShape(5, 38, True, False)
                    SetPenThickUnChecked(frmGr.m_FigThick, True)
                    BtnShape.IsChecked = True
                    btnShapeRectFill.IsChecked = False
                    btnShapeRectTrans.IsChecked = False
                    btnShapeArrow.IsChecked = False
                    btnShapeArrowBoth.IsChecked = False
                    btnShapeArrowSeg.IsChecked = False
                    btnShapeRectUnFill.IsChecked = False
                    btnShapeCircleFill.IsChecked = True
                    btnShapeCircleUnFill.IsChecked = False
                    nOldSelectPen = nSelectMode
                Case ToggleState.CircleUnFill
                    frmGr.SetShape(5, 38, False, False)
                    SetPenThickUnChecked(frmGr.m_FigThick, True)
                    BtnShape.IsChecked = True
                    btnShapeRectFill.IsChecked = False
                    btnShapeRectTrans.IsChecked = False
                    btnShapeArrow.IsChecked = False
                    btnShapeArrowBoth.IsChecked = False
                    btnShapeArrowSeg.IsChecked = False
                    btnShapeRectUnFill.IsChecked = False
                    btnShapeCircleFill.IsChecked = False
                    btnShapeCircleUnFill.IsChecked = True
                    nOldSelectPen = nSelectMode
                Case ToggleState.Arrow
                    frmGr.SetShape(4, 34, False, False)
                    SetPenThickUnChecked(frmGr.m_FigThick, True)
                    BtnShape.IsChecked = True
                    btnShapeRectFill.IsChecked = False
                    btnShapeRectTrans.IsChecked = False
                    btnShapeArrow.IsChecked = True
                    btnShapeArrowBoth.IsChecked = False
                    btnShapeArrowSeg.IsChecked = False
                    btnShapeRectUnFill.IsChecked = False
                    btnShapeCircleFill.IsChecked = False
                    btnShapeCircleUnFill.IsChecked = False
                    nOldSelectPen = nSelectMode
                Case ToggleState.ArrowBoth
                    frmGr.SetShape(4, 36, False, False)
                    SetPenThickUnChecked(frmGr.m_FigThick, True)
                    BtnShape.IsChecked = True
                    btnShapeRectFill.IsChecked = False
                    btnShapeRectTrans.IsChecked = False
                    btnShapeArrow.IsChecked = False
                    btnShapeArrowBoth.IsChecked = True
                    btnShapeArrowSeg.IsChecked = False
                    btnShapeRectUnFill.IsChecked = False
                    btnShapeCircleFill.IsChecked = False
                    btnShapeCircleUnFill.IsChecked = False
                    nOldSelectPen = nSelectMode
                Case ToggleState.Segment
                    frmGr.SetShape(4, 33, False, False)
                    SetPenThickUnChecked(frmGr.m_FigThick, True)
                    BtnShape.IsChecked = True
                    btnShapeRectFill.IsChecked = False
                    btnShapeRectTrans.IsChecked = False
                    btnShapeArrow.IsChecked = False
                    btnShapeArrowBoth.IsChecked = False
                    btnShapeArrowSeg.IsChecked = True
                    btnShapeRectUnFill.IsChecked = False
                    btnShapeCircleFill.IsChecked = False
                    btnShapeCircleUnFill.IsChecked = False
                    nOldSelectPen = nSelectMode
            End Select

        End If

    End Sub
    ''' <summary>
    ''' True only for mode 91, the value frmGr.m_nMode is tested against when the picker loads and
    ''' unloads.
    ''' </summary>
    Protected Function IsHPEN(ByVal nMode As Integer) As Boolean

        If nMode = 91 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Loads the text controls from the given font name, size, color and alignment.
    ''' </summary>
    Public Sub SetFontComboBox(ByVal sFontName As String, ByVal dFontSize As Single, ByVal fontColor As System.Drawing.Color, ByVal alignmentt As Integer)
        ' An unknown name falls back to the locale font; if that is missing too, IndexOf gives -1
        ' and the combo has no selection.
        If FamilyList.IndexOf(sFontName) > -1 Then
            ComboFontName.SelectedIndex = FamilyList.IndexOf(sFontName)
        Else
            ComboFontName.SelectedIndex = FamilyList.IndexOf(CBizCom.GetLocaleFont(1))
        End If

        ' Picks the first listed size at or above dFontSize. Example: 15 passes 8 to 14 and stops
        ' at 16, index 6; 60 runs past the end and leaves the last entry, 52; an empty list leaves
        ' -1.
        Dim nIndex As Integer = -1
        For Each dSize As Single In ComboFontSize.Items
            nIndex += 1

            If dFontSize <= dSize Then
                Exit For
            End If
        Next

        ComboFontSize.SelectedIndex = nIndex
        SelectTextColor.Fill = New SolidColorBrush(System.Windows.Media.Color.FromArgb(fontColor.A, fontColor.R, fontColor.G, fontColor.B))
        ' All tags are cleared first; an alignment other than the three handled leaves none
        ' marked, and GetTextAlign then reports left.
        BtnAlignLeft.Tag = "0"
        BtnAlignRight.Tag = "0"
        BtnAlignCenter.Tag = "0"
        Select Case alignmentt
            Case System.Windows.Forms.HorizontalAlignment.Center
                BtnAlignCenter.Tag = "1"
            Case System.Windows.Forms.HorizontalAlignment.Left
                BtnAlignLeft.Tag = "1"
            Case System.Windows.Forms.HorizontalAlignment.Right
                BtnAlignRight.Tag = "1"
        End Select

    End Sub
    ''' <summary>
    ''' Only changes the button's checked look, not nSelectMode or frmGr.
    ''' </summary>
    Public Sub TurnOnOffText(ByVal bOn As Boolean)
        BtnTextMode.IsChecked = bOn

    End Sub
    ''' <summary>
    ''' Does nothing without an open text box. The name is stored on frmGr.RTBfg first; an empty box
    ''' is handled by replaying a mouse down and up at the figure's start point through frmGr, while
    ''' a box with text is committed, rebuilt from the figure, redrawn and resized, and
    ''' Module_Network.bEditOriginalText is set.
    ''' </summary>
    Public Sub ChangeFont(ByVal sfName As String)

        If Not frmGr.RTB Is Nothing Then
            frmGr.RTBfg.m_FontName = sfName
            Dim actfig As CFigure = frmGr.RTBfg
            Dim pt As System.Drawing.PointF = actfig.m_ptStart

            If frmGr.RTB.Text = "" Then
                frmGr.RTB_LostFocus(True)
                frmGr.picMainDoMouseDown(pt, 1048576, 100)
                frmGr.picMainDoMouseUp(pt, 1048576, 100)
            Else
                frmGr.RTB_LostFocus(True)
                frmGr.RTB_Make(actfig, True)
                frmGr.TextReDraw(actfig)
                frmGr.Outside_RTBResize()
                Module_Network.bEditOriginalText = True
                ConsoleWriteLine("ChangeFont bEditOriginalText = True")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same sequence as ChangeFont, storing the size on the figure instead of the name.
    ''' </summary>
    Private Sub ChangeFontSize(ByVal dFontSize As Single)
        If Not frmGr.RTB Is Nothing Then
            frmGr.RTBfg.m_FontSize = Convert.ToSingle(dFontSize)
            Dim actfig As CFigure = frmGr.RTBfg
            Dim pt As System.Drawing.PointF = actfig.m_ptStart
            If frmGr.RTB.Text = "" Then
                frmGr.RTB_LostFocus(True)
                frmGr.picMainDoMouseDown(pt, 1048576, 100)
                frmGr.picMainDoMouseUp(pt, 1048576, 100)
            Else
                frmGr.RTB_LostFocus(True)
                frmGr.RTB_Make(actfig, True)

                frmGr.TextReDraw(actfig)
                frmGr.Outside_RTBResize()
                ConsoleWriteLine("ChangeFontSize bEditOriginalText = True")
                Module_Network.bEditOriginalText = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' For a box with text, the alignment is applied to the whole text, stored on the figure and
    ''' the caret moved to the end; the box is then committed and rebuilt, the alignment applied
    ''' once more so the box shown after the rebuild carries it, and RTB_MakeImage called.
    ''' </summary>
    Private Sub ChangeTextAlign(ByVal align As Integer)
        If Not frmGr.RTB Is Nothing Then
            Dim actfig As CFigure = frmGr.RTBfg
            Dim pt As System.Drawing.PointF = actfig.m_ptStart
            If frmGr.RTB.Text = "" Then
                frmGr.RTB_LostFocus(True)
                frmGr.picMainDoMouseDown(pt, 1048576, 100)
                frmGr.picMainDoMouseUp(pt, 1048576, 100)
            Else


                frmGr.RTB.SelectAll()
                frmGr.RTB.SelectionStart = frmGr.RTB.TextLength
                frmGr.RTB.SelectionAlignment = align
                frmGr.RTBfg.m_Align = align
                frmGr.RTB.SelectionStart = frmGr.RTB.TextLength

                frmGr.RTB_LostFocus(True)
                frmGr.RTB_Make(actfig, True)

                frmGr.TextReDraw(actfig)
                frmGr.Outside_RTBResize()
                frmGr.RTB.SelectAll()
                frmGr.RTB.SelectionAlignment = align
                frmGr.RTBfg.m_Align = align
                frmGr.RTB.SelectionStart = frmGr.RTB.TextLength
                frmGr.RTB_MakeImage(Nothing)
                ConsoleWriteLine("ChangeTextAlign bEditOriginalText = True")
                Module_Network.bEditOriginalText = True

            End If
        End If
    End Sub

    ''' <summary>
    ''' Colors the whole text box through ForeColor, stores the color on the figure and calls
    ''' RTB_MakeImage, after moving the caret to the end.
    ''' </summary>
    Private Sub ChangeFontColor(ByVal _color As System.Drawing.Color)
        If Not frmGr.RTB Is Nothing Then
            frmGr.RTB.SelectionStart = frmGr.RTB.TextLength
            frmGr.RTB.ForeColor = _color
            frmGr.RTBfg.m_Color = _color
            frmGr.RTB_MakeImage(Nothing)
        End If
    End Sub

    ''' <summary>
    ''' When enabling, a stream-connected type 1 user gets BPen shown only if the stream is
    ''' unlocked, otherwise it is left as it was; every other case shows it. Disabling always
    ''' collapses it.
    ''' </summary>
    Public Sub BPenButtonEnabled(ByVal bEnabled As Boolean)

        If bEnabled Then
            If m_bStreamConnect = True And m_nUsrType = 1 Then
                If m_bStreamUnLock Then
                    BtnBPen.Visibility = Visibility.Visible
                End If
            Else
                BtnBPen.Visibility = Visibility.Visible
            End If
        Else
            BtnBPen.Visibility = Visibility.Collapsed
        End If

    End Sub
    ''' <summary>
    ''' With bAllEnabled the eleven listed buttons and the toolbar are shown and the user type is
    ''' not stored. Otherwise the visible set depends on nUsrType, and the type is stored for
    ''' Set_UndoAndRedo.
    ''' </summary>
    Public Sub UIEnabled(ByVal bAllEnabled As Boolean, ByVal nUsrType As Integer)  'Adapter Type 0->로드안된 화면, 1->방송사용자 2->청취사용자 이부분은 문서관리자가 판단해야하는것.
        If bAllEnabled = True Then
            btnPenThick.Visibility = Windows.Visibility.Visible
            btnPenColor.Visibility = Windows.Visibility.Visible
            BtnPen.Visibility = Windows.Visibility.Visible
            BtnHPen.Visibility = Windows.Visibility.Visible
            BtnEdit.Visibility = Windows.Visibility.Visible
            BtnEraserMode.Visibility = Windows.Visibility.Visible
            BtnTextMode.Visibility = Windows.Visibility.Visible
            BtnImage.Visibility = Windows.Visibility.Visible
            BtnBGImage.Visibility = Windows.Visibility.Visible
            BtnUndo.Visibility = Windows.Visibility.Visible
            BtnRedo.Visibility = Windows.Visibility.Visible
            Me.Visibility = Windows.Visibility.Visible
        Else
            Select Case nUsrType
                ' Type 2: drawing tools shown; background image, undo and redo hidden.
                Case 2
                    btnPenThick.Visibility = Windows.Visibility.Visible
                    btnPenColor.Visibility = Windows.Visibility.Visible
                    BtnPen.Visibility = Windows.Visibility.Visible
                    BtnHPen.Visibility = Windows.Visibility.Visible
                    BtnEdit.Visibility = Windows.Visibility.Visible
                    BtnEraserMode.Visibility = Windows.Visibility.Visible
                    BtnTextMode.Visibility = Windows.Visibility.Visible
                    BtnImage.Visibility = Windows.Visibility.Visible
                    Me.Visibility = Windows.Visibility.Visible
                    BtnBGImage.Visibility = Windows.Visibility.Collapsed
                    BtnUndo.Visibility = Windows.Visibility.Collapsed
                    BtnRedo.Visibility = Windows.Visibility.Collapsed
                ' Type 1: drawing tools shown only while m_bStreamUnLock is True, otherwise the
                ' whole toolbar is collapsed; undo and redo are hidden in both cases.
                Case 1
                    If m_bStreamUnLock = True Then

                        btnPenThick.Visibility = Windows.Visibility.Visible
                        btnPenColor.Visibility = Windows.Visibility.Visible
                        BtnPen.Visibility = Windows.Visibility.Visible
                        BtnHPen.Visibility = Windows.Visibility.Visible
                        BtnEdit.Visibility = Windows.Visibility.Visible
                        BtnEraserMode.Visibility = Windows.Visibility.Visible
                        BtnTextMode.Visibility = Windows.Visibility.Visible
                        BtnImage.Visibility = Windows.Visibility.Visible
                        Me.Visibility = Windows.Visibility.Visible
                        BtnBGImage.Visibility = Windows.Visibility.Collapsed
                    Else
                        btnPenThick.Visibility = Windows.Visibility.Collapsed
                        btnPenColor.Visibility = Windows.Visibility.Collapsed
                        BtnPen.Visibility = Windows.Visibility.Collapsed
                        BtnHPen.Visibility = Windows.Visibility.Collapsed
                        BtnEdit.Visibility = Windows.Visibility.Collapsed
                        BtnEraserMode.Visibility = Windows.Visibility.Collapsed
                        BtnTextMode.Visibility = Windows.Visibility.Collapsed
                        BtnImage.Visibility = Windows.Visibility.Collapsed
                        BtnBGImage.Visibility = Windows.Visibility.Collapsed
                        Me.Visibility = Windows.Visibility.Collapsed

                    End If
                    BtnUndo.Visibility = Windows.Visibility.Collapsed
                    BtnRedo.Visibility = Windows.Visibility.Collapsed
                ' Type 3 collapses the whole toolbar.
                Case 3 'Observer
                    BtnBGImage.Visibility = Windows.Visibility.Collapsed
                    BtnUndo.Visibility = Windows.Visibility.Collapsed
                    BtnRedo.Visibility = Windows.Visibility.Collapsed

                    btnPenThick.Visibility = Windows.Visibility.Collapsed
                    btnPenColor.Visibility = Windows.Visibility.Collapsed
                    BtnPen.Visibility = Windows.Visibility.Collapsed
                    BtnHPen.Visibility = Windows.Visibility.Collapsed
                    BtnEdit.Visibility = Windows.Visibility.Collapsed
                    BtnEraserMode.Visibility = Windows.Visibility.Collapsed
                    BtnTextMode.Visibility = Windows.Visibility.Collapsed
                    BtnImage.Visibility = Windows.Visibility.Collapsed
                    BtnBGImage.Visibility = Windows.Visibility.Collapsed
                    BtnUndo.Visibility = Windows.Visibility.Collapsed
                    BtnRedo.Visibility = Windows.Visibility.Collapsed
                    Me.Visibility = Windows.Visibility.Collapsed
                ' Type 0: everything shown except undo and redo.
                Case 0
                    btnPenThick.Visibility = Windows.Visibility.Visible
                    btnPenColor.Visibility = Windows.Visibility.Visible
                    BtnPen.Visibility = Windows.Visibility.Visible
                    BtnHPen.Visibility = Windows.Visibility.Visible
                    BtnEdit.Visibility = Windows.Visibility.Visible
                    BtnEraserMode.Visibility = Windows.Visibility.Visible
                    BtnTextMode.Visibility = Windows.Visibility.Visible
                    BtnImage.Visibility = Windows.Visibility.Visible
                    BtnBGImage.Visibility = Windows.Visibility.Visible
                    BtnUndo.Visibility = Windows.Visibility.Collapsed
                    BtnRedo.Visibility = Windows.Visibility.Collapsed
                    Me.Visibility = Windows.Visibility.Visible
            End Select
            ' Any other value changes no visibility but is still stored.
            m_nUsrType = nUsrType
        End If

    End Sub

    ' 그리기 실행창, 펜굵기에서 펜굵기 선택 버튼의 기본 이미지를 표시합니다.
    Public Property UnFocusThick() As String

        Set(ByVal Value As String)
            ' Raises PropertyChanged so a binding on this path is refreshed.
            sUnForce = Value
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("UnFocusThick"))
        End Set
        Get
            Return sUnForce
        End Get
    End Property
    ' 그리기 실행창, 펜굵기에서 펜굵기 선택 버튼의 포커스시 이미지를 표시합니다.
    Public Property FocusThick() As String

        Set(ByVal Value As String)
            sForce = Value
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("FocusThick"))
        End Set
        Get
            Return sForce
        End Get
    End Property


    ''' <summary>
    ''' Stroke1 to Stroke6 store their paths without raising PropertyChanged, unlike UnFocusThick
    ''' and FocusThick; Stroke1 is also read by SetStorkeSource for edit modes.
    ''' </summary>
    Public Property Stroke1() As String

        Set(ByVal Value As String)
            sS1 = Value

        End Set
        Get
            Return sS1
        End Get
    End Property

    Public Property Stroke2() As String

        Set(ByVal Value As String)
            sS2 = Value

        End Set
        Get
            Return sS2
        End Get
    End Property

    Public Property Stroke3() As String

        Set(ByVal Value As String)
            sS3 = Value

        End Set
        Get
            Return sS3
        End Get
    End Property

    Public Property Stroke4() As String

        Set(ByVal Value As String)
            sS4 = Value

        End Set
        Get
            Return sS4
        End Get
    End Property

    Public Property Stroke5() As String

        Set(ByVal Value As String)
            sS5 = Value

        End Set
        Get
            Return sS5
        End Get
    End Property

    Public Property Stroke6() As String

        Set(ByVal Value As String)
            sS6 = Value

        End Set
        Get
            Return sS6
        End Get
    End Property
    ''' <summary>
    ''' Rebuilds the thickness button image paths from a tool mode and nSelectThick. Example: HPen
    ''' with nSelectThick 2 gives .../stroke_button/hpen_s3.png and .../hpen_s3_on.png. Shapes and
    ''' other modes fall to the pen images.
    ''' </summary>
    Public WriteOnly Property SetThickMenuImage() As Integer
        Set(ByVal value As Integer)
            Dim sBasePath As String = String.Empty
            Select Case value
                Case ToggleState.Pen
                    sBasePath = "/Miralix;component/Resources/ToolMenu/stroke_button/pen_s"
                Case ToggleState.HPen
                    sBasePath = "/Miralix;component/Resources/ToolMenu/stroke_button/hpen_s"
                Case ToggleState.BPen
                    sBasePath = "/Miralix;component/Resources/ToolMenu/stroke_button/bpen_s"
                ' Edit modes keep the current image family: UnFocusThick is cut after its last
                ' "s", so .../bpen_s4.png gives .../bpen_s, and with nSelectThick 0 the new path
                ' is .../bpen_s1.png.
                Case ToggleState.Edit To ToggleState.EditLasso
                    Dim s As String = Me.UnFocusThick
                    sBasePath = s.Substring(0, s.LastIndexOf("s") + 1)
                Case Else
                    sBasePath = "/Miralix;component/Resources/ToolMenu/stroke_button/pen_s"
            End Select

            ' The file number is nSelectThick + 1, so thickness indexes 0 to 5 map to files 1 to
            ' 6.
            UnFocusThick = String.Format("{0}{1}.png", sBasePath, nSelectThick + 1)
            FocusThick = String.Format("{0}{1}_on.png", sBasePath, nSelectThick + 1)
            ' The menu entry images are rebuilt for the same mode.
            Me.SetStorkeSource = value
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds the six menu entry paths from a base chosen per mode. Example: BPen gives
    ''' .../stroke/bpen_s_s1.PNG through bpen_s_s6.PNG.
    ''' </summary>
    Public WriteOnly Property SetStorkeSource() As Integer
        Set(ByVal value As Integer)
            Dim sBasePath As String = String.Empty
            Select Case value
                Case ToggleState.Pen
                    sBasePath = "/Miralix;component/Resources/ToolMenu/stroke/pen_s_s"
                Case ToggleState.HPen
                    sBasePath = "/Miralix;component/Resources/ToolMenu/stroke/hpen_s_s"
                Case ToggleState.BPen
                    sBasePath = "/Miralix;component/Resources/ToolMenu/stroke/bpen_s_s"
                ' Edit modes reuse Stroke1 up to its last "s": .../hpen_s_s1.PNG gives
                ' .../hpen_s_s. The uppercase .PNG holds no lowercase s, so the cut lands just
                ' before the digit.
                Case ToggleState.Edit To ToggleState.EditLasso
                    Dim s As String = Me.Stroke1
                    sBasePath = s.Substring(0, s.LastIndexOf("s") + 1)
                Case Else
                    sBasePath = "/Miralix;component/Resources/ToolMenu/stroke/pen_s_s"
            End Select
            Me.Stroke1 = String.Format("{0}1.PNG", sBasePath)
            Me.Stroke2 = String.Format("{0}2.PNG", sBasePath)
            Me.Stroke3 = String.Format("{0}3.PNG", sBasePath)
            Me.Stroke4 = String.Format("{0}4.PNG", sBasePath)
            Me.Stroke5 = String.Format("{0}5.PNG", sBasePath)
            Me.Stroke6 = String.Format("{0}6.PNG", sBasePath)
        End Set
    End Property
    ''' <summary>
    ''' Raises PropertyChanged so a binding on the mic button's visibility follows Select_Mic.
    ''' </summary>
    Public Property MicVisibled() As Visibility

        Set(ByVal Value As Visibility)
            micVisibleProperty = Value
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("MicVisibled"))
        End Set
        Get
            Return micVisibleProperty
        End Get
    End Property


    ''' <summary>
    ''' Each alignment button marks itself in the tags read by GetTextAlign, applies the alignment
    ''' to an open text box and returns focus to it.
    ''' </summary>
    Private Sub BtnAlignCenter_Click(sender As Object, e As RoutedEventArgs) Handles BtnAlignCenter.Click
        BtnAlignLeft.Tag = "0"
        BtnAlignRight.Tag = "0"
        BtnAlignCenter.Tag = "1"
        ChangeTextAlign(System.Windows.Forms.HorizontalAlignment.Center)
        If Not frmGr.RTB Is Nothing Then frmGr.RTB.Focus()

    End Sub

    Private Sub BtnAlignLeft_Click(sender As Object, e As RoutedEventArgs) Handles BtnAlignLeft.Click
        BtnAlignLeft.Tag = "1"
        BtnAlignRight.Tag = "0"
        BtnAlignCenter.Tag = "0"
        ChangeTextAlign(System.Windows.Forms.HorizontalAlignment.Left)
        If Not frmGr.RTB Is Nothing Then frmGr.RTB.Focus()
    End Sub

    Private Sub BtnAlignRight_Click(sender As Object, e As RoutedEventArgs) Handles BtnAlignRight.Click
        BtnAlignLeft.Tag = "0"
        BtnAlignRight.Tag = "1"
        BtnAlignCenter.Tag = "0"
        ChangeTextAlign(System.Windows.Forms.HorizontalAlignment.Right)
        If Not frmGr.RTB Is Nothing Then frmGr.RTB.Focus()
    End Sub

    ''' <summary>
    ''' Opens the shape menu and resends the checked shape and the figure thickness to frmGr, using
    ''' the same arguments SetBtnChecked sends for that shape.
    ''' </summary>
    Private Sub BtnShape_Click(sender As Object, e As RoutedEventArgs) Handles BtnShape.Click
        If Not Me.BtnShape.ContextMenu Is Nothing And Not Me.BtnShape.ContextMenu.IsOpen Then

            Me.BtnShape.ContextMenu.PlacementTarget = Me.BtnShape
            Me.BtnShape.ContextMenu.Placement = System.Windows.Controls.Primitives.PlacementMode.Bottom
            System.Windows.Controls.ContextMenuService.SetPlacement(Me.BtnShape, System.Windows.Controls.Primitives.PlacementMode.Bottom)
            Me.BtnShape.ContextMenu.IsOpen = True
            If Me.btnShapeRectFill.IsChecked = True Then
                frmGr.SetShape(6, 31, True, False)
                SetPenThickUnChecked(frmGr.m_FigThick, True)

            ElseIf Me.btnShapeRectTrans.IsChecked = True Then
                frmGr.SetShape(6, 31, True, True)
                SetPenThickUnChecked(frmGr.m_FigThick, True)

            ElseIf Me.btnShapeRectUnFill.IsChecked = True Then
                frmGr.SetShape(6, 31, False, False)
                SetPenThickUnChecked(frmGr.m_FigThick, True)

            ElseIf Me.btnShapeCircleFill.IsChecked = True Then
                frmGr.SetShape(5, 38, True, False)
                SetPenThickUnChecked(frmGr.m_FigThick, True)
            ElseIf Me.btnShapeCircleUnFill.IsChecked = True Then
                frmGr.SetShape(5, 38, False, False)
                SetPenThickUnChecked(frmGr.m_FigThick, True)
            ElseIf Me.btnShapeArrow.IsChecked = True Then
                frmGr.SetShape(4, 34, False, False)
                SetPenThickUnChecked(frmGr.m_FigThick, True)
            ElseIf Me.btnShapeArrowBoth.IsChecked = True Then
                frmGr.SetShape(4, 36, False, False)
                SetPenThickUnChecked(frmGr.m_FigThick, True)
            ElseIf Me.btnShapeArrowSeg.IsChecked = True Then
                frmGr.SetShape(4, 33, False, False)
                SetPenThickUnChecked(frmGr.m_FigThick, True)
            Else
                ' With no shape item checked yet, RectFill is chosen through SetBtnChecked, which
                ' checks its item and records the mode.
                SetBtnChecked(ToggleState.RectFill)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each shape item goes through SetBtnChecked, which also updates the shape item checks and
    ''' nOldSelectPen.
    ''' </summary>
    Private Sub btnShapeArrow_Click(sender As Object, e As RoutedEventArgs) Handles btnShapeArrow.Click
        SetBtnChecked(ToggleState.Arrow)
    End Sub

    Private Sub btnShapeArrowBoth_Click(sender As Object, e As RoutedEventArgs) Handles btnShapeArrowBoth.Click
        SetBtnChecked(ToggleState.ArrowBoth)
    End Sub

    Private Sub btnShapeArrowSeg_Click(sender As Object, e As RoutedEventArgs) Handles btnShapeArrowSeg.Click
        SetBtnChecked(ToggleState.Segment)
    End Sub

    Private Sub btnShapeCircleFill_Click(sender As Object, e As RoutedEventArgs) Handles btnShapeCircleFill.Click
        SetBtnChecked(ToggleState.CircleFill)
    End Sub

    Private Sub btnShapeCircleUnFill_Click(sender As Object, e As RoutedEventArgs) Handles btnShapeCircleUnFill.Click
        SetBtnChecked(ToggleState.CircleUnFill)
    End Sub

    Private Sub btnShapeRectFill_Click(sender As Object, e As RoutedEventArgs) Handles btnShapeRectFill.Click
        SetBtnChecked(ToggleState.RectFill)
    End Sub

    Private Sub btnShapeRectUnFill_Click(sender As Object, e As RoutedEventArgs) Handles btnShapeRectUnFill.Click
        SetBtnChecked(ToggleState.RectUnFill)
    End Sub

    Private Sub btnShapeRectTrans_Click(sender As Object, e As RoutedEventArgs) Handles btnShapeRectTrans.Click
        SetBtnChecked(ToggleState.RectTrans)
    End Sub
End Class
