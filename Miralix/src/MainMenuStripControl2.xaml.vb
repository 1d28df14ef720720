' Drives the main toolbar strip of the note window. It fills button texts and fonts from CBizCom,
' keeps the zoom combo box ScaleWorkSpace in step with the drawing surface frmGr, applies a paper
' size to the current page, shows pen and station battery levels, chooses and connects a pen
' device, and runs the page actions (add, delete, previous, next, title edit). SetOwnerHandle must
' run before most handlers, because they reach frmGr, frmMDI and the panels through the references
' it stores. Page actions share the bRunning flag so that one cannot start while another runs.
' When the session streams as user type 0 in STATE_ON_ROOM_CONNECTION, add, delete and page moves
' wrap their work in a lock, a SendAction call and an unlock on frmMDI.
Imports System.Windows
Imports System.Windows.Controls
Imports System.ComponentModel
Imports System.Windows.Media
Imports BizCom

Partial Public Class MainMenuStripControl2
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Reentrancy guard shared by the page actions and the toolbar click handlers. Each of them
    ''' returns at once while it is True. AddNote, DelNote, PrevNote, NextNote and DuplicateNote
    ''' hold it for the length of their work.
    ''' </summary>
    Private bRunning As Boolean

    ''' <summary>
    ''' References handed in by SetOwnerHandle. They stay Nothing until that call, so any handler
    ''' that reaches through them needs SetOwnerHandle to have run first.
    ''' </summary>
    Private frmMDI As MDIParent1forWPF
    Private frmGr As frmGround
    ''' <summary>
    ''' DelNote uses this panel's ImportFileList to delete a whole imported file when only one page
    ''' of it remains.
    ''' </summary>
    Private m_DropboxPanel As DropBoxPanelControl
    Private m_ViewPanel As ViewPanelControl
    Private m_WorkPanel As WorkPanelControl
    Private dlist As Dictionary(Of String, Object)
    ''' <summary>
    ''' Title as it was when the title box gained keyboard focus. InputTitle saves only when the
    ''' edited text differs from it, and then stores the new text here as the next comparison base.
    ''' </summary>
    Private m_OriginalTitleText As String
    Private copyWorkSheet As New CWorkSheet
    Private bRunCalibration As Boolean = False
    ''' <summary>
    ''' Zoom combo index before the latest selection change. ScaleWorkSpace_SelectionChanged reads
    ''' it to magnify by the difference between the old and the new index, so it must be stored
    ''' before the selection is changed.
    ''' </summary>
    Private nOldindex As Integer = 0
    ''' <summary>
    ''' Last index of the zoom list, set by LoadScaleSize. With the ten entries built there it is 9,
    ''' the fit page entry. nMaxIndex - 1 = 8 is fit width, and indexes 0 to 7 are the percentages
    ''' 25% to 200%.
    ''' </summary>
    Private nMaxIndex As Integer = 0
    ''' <summary>
    ''' Index of the 100% entry in the zoom list: 25%, 50%, 75%, 100% gives index 3. Magnify steps
    ''' for percentage entries are counted from here.
    ''' </summary>
    Private Const ZoomRate100Idx As Integer = 3
    'Add page index property 2015.02.03
    Private m_curPageIndex As String = "1"
    ''' <summary>
    ''' Page counters are held as text for data binding. The property setters below raise
    ''' PropertyChanged so the bound page text blocks refresh.
    ''' </summary>
    Private m_totalPageIndex As String = "1"
    ''' <summary>
    ''' The control is its own DataContext, so XAML bindings to CurPageIndex and TotalPageIndex
    ''' resolve against the properties of this class.
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、IntelliSense と互換性のある WPF デザイナで必要です。
        InitializeComponent()
        Me.DataContext = Me
    End Sub
    ''' <summary>
    ''' Fills texts and fonts once the control is loaded, which is when its named parts are all
    ''' available.
    ''' </summary>
    Private Sub MainMenuStripControl2_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        LoadToolTip(True)
    End Sub
    ''' <summary>
    ''' Applies fonts from CBizCom.GetLocaleFont and texts from CBizCom.PSMGetString to the toolbar
    ''' buttons, share menu items and paper-size entries. Toolbar buttons use font 1 and menu items
    ''' font 2. It then reloads the saved pen ports and rebuilds the zoom list. It can be called
    ''' again later to refresh the texts.
    ''' </summary>
    Public Sub LoadToolTip(ByVal bInit As Boolean)
        btnConnectObvanor.ToolTip = CBizCom.PSMGetString(1099)
        '------------New implement Note Book Title 20130219
        txtInputTitle.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        txtInputTitle.Text = CBizCom.PSMGetString(1135)
        '-------------Add New Note Book, EditorMode = None Add_Comment 20130718 (start)
        btnNewNote.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        btnNewNote.ToolTip = CBizCom.PSMGetString(1283)
        btnDeleteNote.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        btnDeleteNote.ToolTip = CBizCom.PSMGetString(1034)
        btnPrev.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        btnPrev.ToolTip = CBizCom.PSMGetString(1007)
        CurPageInfo.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        TotalPageInfo.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        btnNext.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        btnNext.ToolTip = CBizCom.PSMGetString(1008)
        '-------------Add New Note Book, EditorMode = None Add_Comment 20130718 (end)
        ScaleWorkSpace.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        btnZoomIn.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        btnZoomIn.ToolTip = CBizCom.PSMGetString(1019)
        btnZoomOut.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        btnZoomOut.ToolTip = CBizCom.PSMGetString(1020)
        btnCariContext.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        btnCariContext.ToolTip = CBizCom.PSMGetString(1251)
        btnShare.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        btnShare.ToolTip = CBizCom.PSMGetString(1127)
        btnNewTag.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        btnNewTag.ToolTip = CBizCom.PSMGetString(1125)
        BtnPenDrawMode.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        BtnPenDrawMode.ToolTip = CBizCom.PSMGetString(1100)
        ExportContextMenu.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        btnCaptureTwitter.FontFamily = New FontFamily(CBizCom.GetLocaleFont(2))
        btnCaptureTwitter.Header = CBizCom.PSMGetString(1026)
        btnCaptureEmail.FontFamily = New FontFamily(CBizCom.GetLocaleFont(2))
        ' Both e-mail entries share the same base text and differ only in the bracketed suffix
        ' appended to it, so the two must be changed together.
        btnCaptureEmail.Header = CBizCom.PSMGetString(1024) & " [" & CBizCom.PSMGetString(1282) & "]"
        btnCaptureEmailBook.FontFamily = New FontFamily(CBizCom.GetLocaleFont(2))
        btnCaptureEmailBook.Header = CBizCom.PSMGetString(1024) & " [" & CBizCom.PSMGetString(1298) & "]"
        btnCaptureFaceBook.FontFamily = New FontFamily(CBizCom.GetLocaleFont(2))
        btnCaptureFaceBook.Header = CBizCom.PSMGetString(1025)

        CariContextMenuText.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
        letterText.FontFamily = New FontFamily(CBizCom.GetLocaleFont(2))
        A4Text.FontFamily = New FontFamily(CBizCom.GetLocaleFont(2))
        A5Text.FontFamily = New FontFamily(CBizCom.GetLocaleFont(2))
        B5Text.FontFamily = New FontFamily(CBizCom.GetLocaleFont(2))
        B6Text.FontFamily = New FontFamily(CBizCom.GetLocaleFont(2))
        ManualText.FontFamily = New FontFamily(CBizCom.GetLocaleFont(2))
        ManualText.Text = CBizCom.PSMGetString(1196)
        ManualForm.ToolTip = CBizCom.PSMGetString(1604)
        ManualFormText.Text = CBizCom.PSMGetString(1604)
        ' Ports are read before the zoom list is built. The pen connect path later relies on these
        ' fields holding the registry values.
        CheckRegistryPen()
        LoadScaleSize()
    End Sub
    ''' <summary>
    ''' Stores the main window, drawing surface and panel controls that this strip talks to. It also
    ''' subscribes to frmGr.ScaleChanged so that a zoom change made elsewhere resets the combo box
    ''' to 100%. Each call adds the handler once more.
    ''' </summary>
    Public Sub SetOwnerHandle(ByVal hWnd1 As MDIParent1forWPF, ByVal hWnd2 As frmGround, ByVal hWnd3 As DropBoxPanelControl, ByVal hWnd4 As ViewPanelControl, ByVal hWnd5 As WorkPanelControl)
        frmMDI = hWnd1
        frmGr = hWnd2
        m_DropboxPanel = hWnd3
        m_ViewPanel = hWnd4
        m_WorkPanel = hWnd5

        AddHandler frmGr.ScaleChanged, AddressOf frmGround_ScaleChanged
    End Sub
    ''' <summary>
    ''' Loads the three saved device ports from the registry key that GetRegistryKey opens, passing
    ''' True here and False when saving. A missing value comes back as String.Empty, which
    ''' SmartPen_Connect_helper treats as no port saved.
    ''' </summary>
    Private Sub CheckRegistryPen()
        Dim rSubKey As Microsoft.Win32.RegistryKey = Nothing
        If GetRegistryKey(rSubKey, True) = True Then
            Obvanor1Port = CStr(rSubKey.GetValue("Obvanor1Port", String.Empty))
            Obvanor2Port = CStr(rSubKey.GetValue("Obvanor2Port", String.Empty))
            ObvanorMarkerPort = CStr(rSubKey.GetValue("ObvanorMarkerPort", String.Empty))
        End If

        rSubKey.Dispose()
        rSubKey.Close()
    End Sub
    ''' <summary>
    ''' Writes only the ports passed as non-empty strings. A caller can therefore update one
    ''' device's port by passing String.Empty for the other two, as ChangedObvanorPenChecked does
    ''' for each device.
    ''' </summary>
    Private Sub SaveRegistyPen(ByVal _obvanor1Port As String, ByVal _obvanor2Port As String, ByVal _obvanorMarkerPort As String)
        Dim rSubKey As Microsoft.Win32.RegistryKey = Nothing
        If GetRegistryKey(rSubKey, False) = True Then
            If String.IsNullOrEmpty(_obvanor1Port) = False Then
                rSubKey.SetValue("Obvanor1Port", _obvanor1Port)
            End If

            If String.IsNullOrEmpty(_obvanor2Port) = False Then
                rSubKey.SetValue("Obvanor2Port", _obvanor2Port)
            End If

            If String.IsNullOrEmpty(_obvanorMarkerPort) = False Then
                rSubKey.SetValue("ObvanorMarkerPort", _obvanorMarkerPort)
            End If
        End If

        rSubKey.Dispose()
        rSubKey.Close()
    End Sub
    ''' <summary>
    ''' Current text of the title box. When the page has no title, SetInputTitleText has filled it
    ''' with string 1135 from CBizCom.
    ''' </summary>
    Public ReadOnly Property GetWorkSheetTitle() As String
        Get
            Return txtInputTitle.Text
        End Get
    End Property

    Public Property CurPageIndex() As String
        Get
            Return m_curPageIndex
        End Get
        Set(ByVal value As String)
            m_curPageIndex = value
            ' The name passed here must match the XAML binding path exactly, or the bound text
            ' will not refresh.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("CurPageIndex"))
        End Set
    End Property

    Public Property TotalPageIndex() As String
        Get
            Return m_totalPageIndex
        End Get
        Set(ByVal value As String)
            m_totalPageIndex = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("TotalPageIndex"))
        End Set
    End Property
#Region "Add Zoom Rate on StatusStrip 2014/05/23"
    ''' <summary>
    ''' Builds the ten zoom entries: eight percentages followed by two texts from CBizCom, which
    ''' ScaleWorkSpace_SelectionChanged handles as fit width (index 8) and fit page (index 9). On
    ''' the first load it selects 100%. On a reload it keeps the previous index.
    ''' </summary>
    Public Sub LoadScaleSize()
        Dim idx As Integer
        Dim scaleSize As String() = New String(9) {"25%", "50%", "75%", "100%", "125%",
            "150%", "175%", "200%", CBizCom.PSMGetString(1596), CBizCom.PSMGetString(1077)}
        idx = ZoomRate100Idx
        nMaxIndex = scaleSize.Length - 1
        ' BeginInit is closed by the EndInit inside ScaleWorkSpace_Assist, which both branches
        ' below call.
        Me.ScaleWorkSpace.BeginInit()
        If ScaleWorkSpace.ItemsSource Is Nothing Then
            idx = 3
            ScaleWorkSpace_Assist(scaleSize, idx)
        Else
            ' Detaching the handler stops the new ItemsSource and the restored index from zooming
            ' the page. The handler is attached again right after.
            RemoveHandler ScaleWorkSpace.SelectionChanged, AddressOf ScaleWorkSpace_SelectionChanged
            idx = nOldindex
            ScaleWorkSpace_Assist(scaleSize, idx)
            AddHandler ScaleWorkSpace.SelectionChanged, AddressOf ScaleWorkSpace_SelectionChanged
        End If
    End Sub
    ''' <summary>
    ''' Sets the items, closes the init block opened by LoadScaleSize and selects nSelectidx. It
    ''' records that index as the old one, so the next selection change computes its step from here.
    ''' </summary>
    Public Sub ScaleWorkSpace_Assist(ByVal scaleSize As String(), ByVal nSelectidx As Integer)
        Me.ScaleWorkSpace.ItemsSource = scaleSize
        Me.ScaleWorkSpace.EndInit()
        Me.ScaleWorkSpace.SelectedIndex = nSelectidx
        nOldindex = ScaleWorkSpace.SelectedIndex
    End Sub
    ''' <summary>
    ''' Selects index nMaxIndex - 1 (8 of 0 to 9). The SelectionChanged handler processes that index
    ''' through Select_FitWidth.
    ''' </summary>
    Public Sub DefaultFitPage()
        ScaleWorkSpace.SelectedIndex = nMaxIndex - 1
    End Sub


    ''' <summary>
    ''' Handler for frmGr.ScaleChanged. It puts the combo box back on the 100% entry inside a
    ''' BeginInit/EndInit pair.
    ''' </summary>
    Public Sub frmGround_ScaleChanged()
        Me.ScaleWorkSpace.BeginInit()
        Me.ScaleWorkSpace.SelectedIndex = ZoomRate100Idx
        Me.ScaleWorkSpace.EndInit()
    End Sub
    ''' <summary>
    ''' Records the fit width state so that RefreshZoom can reapply it after a resize. It then zooms
    ''' frmGr by the ratio that GetRatioPage derives from the client size and the page's original
    ''' size.
    ''' </summary>
    Public Sub Select_FitWidth()
        scaleState = ZoomState.FITWIDTH
        Dim scale As Double = GetRatioPage(frmGr.ClientSize, frmGr.m_MainOrgSize)
        frmGr.Zoom(scale, False)
    End Sub
    ''' <summary>
    ''' Same zoom as Select_FitWidth, but in the fit page state. It also refreshes the zoom buttons
    ''' and selects the last entry. When called from RefreshZoom while another entry is selected,
    ''' that assignment raises SelectionChanged, which calls this method once more. The second
    ''' assignment changes nothing, so no further event follows.
    ''' </summary>
    Public Sub Select_FitPage()
        scaleState = ZoomState.FITPAGE
        Dim scale As Double = GetRatioPage(frmGr.ClientSize, frmGr.m_MainOrgSize)
        frmGr.Zoom(scale, False)
        ZoomInOutVisible(True)
        ScaleWorkSpace.SelectedIndex = nMaxIndex
    End Sub
    ''' <summary>
    ''' Runs before the paper-size menu opens. With no pen connected, both manual entries are
    ''' disabled. With a pen, Manual is enabled, and ManualForm is enabled only when the current
    ''' page does not use the default background.
    ''' </summary>
    Private Sub CheckManualEnabled()
        If bPenConnect = True Then
            Manual.IsEnabled = True
        Else
            Manual.IsEnabled = False
        End If


        If bPenConnect = True Then
            If frmGr.BoardSave.GetCurrentDrawings().IsDefaultBackGround Then
                ManualForm.IsEnabled = False
            Else
                ManualForm.IsEnabled = True
            End If
            Manual.IsEnabled = True
        Else
            Manual.IsEnabled = False
            ManualForm.IsEnabled = False
        End If
    End Sub

    'Step Of Implement Manual Calibration 20140512
    'Step 1. Modify the screen preview event
    'Step 2. Create calibration UI toolstrip(button) 
    'Step 3. Add calibration paper and connection of manual functions
    'Add New Calibration Type 2 20140519 (start)
    Public Sub CalibrationVisibleChange(ByVal nObvanorModel As Integer, _
                                        ByVal nStationPosition As Integer)
        ' Device model 4 hides the standard paper sizes and shows only the group for
        ' nStationPosition: 2 and 3 show the FT sizes, 1 the TFT sizes, 4 the BFT sizes, and any
        ' other value none. Other models show letter, A4, A5, B5 and B6 and hide the rest.
        ' FLIP_7X10 is collapsed in both branches. The paper button's tooltip switches between
        ' strings 1378 and 1251.
        If nObvanorModel = 4 Then
            letter.Visibility = Windows.Visibility.Collapsed
            A4.Visibility = Windows.Visibility.Collapsed
            A5.Visibility = Windows.Visibility.Collapsed
            B5.Visibility = Windows.Visibility.Collapsed
            B6.Visibility = Windows.Visibility.Collapsed
            FT_6X4.Visibility = Windows.Visibility.Collapsed
            FT_6X5.Visibility = Windows.Visibility.Collapsed
            FT_8X4.Visibility = Windows.Visibility.Collapsed
            FT_8X5.Visibility = Windows.Visibility.Collapsed
            FLIP_7X10.Visibility = Windows.Visibility.Collapsed
            TFT_3X5.Visibility = Windows.Visibility.Collapsed
            TFT_3X6.Visibility = Windows.Visibility.Collapsed
            TFT_4X6.Visibility = Windows.Visibility.Collapsed
            BFT_3X5.Visibility = Windows.Visibility.Collapsed
            BFT_3X6.Visibility = Windows.Visibility.Collapsed
            BFT_4X6.Visibility = Windows.Visibility.Collapsed
            Select Case nStationPosition
                Case 2 'Note 16:9
                    FT_6X4.Visibility = Windows.Visibility.Visible
                    FT_6X5.Visibility = Windows.Visibility.Visible
                    FT_8X4.Visibility = Windows.Visibility.Visible
                    FT_8X5.Visibility = Windows.Visibility.Visible
                Case 3  'Note 4:3
                    FT_6X4.Visibility = Windows.Visibility.Visible
                    FT_6X5.Visibility = Windows.Visibility.Visible
                    FT_8X4.Visibility = Windows.Visibility.Visible
                    FT_8X5.Visibility = Windows.Visibility.Visible
                Case 1
                    TFT_3X5.Visibility = Windows.Visibility.Visible
                    TFT_3X6.Visibility = Windows.Visibility.Visible
                    TFT_4X6.Visibility = Windows.Visibility.Visible
                Case 4
                    BFT_3X5.Visibility = Windows.Visibility.Visible
                    BFT_3X6.Visibility = Windows.Visibility.Visible
                    BFT_4X6.Visibility = Windows.Visibility.Visible
            End Select
            btnCariContext.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
            btnCariContext.ToolTip = CBizCom.PSMGetString(1378)
        Else
            letter.Visibility = Windows.Visibility.Visible
            A4.Visibility = Windows.Visibility.Visible
            A5.Visibility = Windows.Visibility.Visible
            B5.Visibility = Windows.Visibility.Visible
            B6.Visibility = Windows.Visibility.Visible
            FT_6X4.Visibility = Windows.Visibility.Collapsed
            FT_6X5.Visibility = Windows.Visibility.Collapsed
            FT_8X4.Visibility = Windows.Visibility.Collapsed
            FT_8X5.Visibility = Windows.Visibility.Collapsed
            FLIP_7X10.Visibility = Windows.Visibility.Collapsed
            TFT_3X5.Visibility = Windows.Visibility.Collapsed
            TFT_3X6.Visibility = Windows.Visibility.Collapsed
            TFT_4X6.Visibility = Windows.Visibility.Collapsed
            BFT_3X5.Visibility = Windows.Visibility.Collapsed
            BFT_3X6.Visibility = Windows.Visibility.Collapsed
            BFT_4X6.Visibility = Windows.Visibility.Collapsed

            btnCariContext.FontFamily = New FontFamily(CBizCom.GetLocaleFont(1))
            btnCariContext.ToolTip = CBizCom.PSMGetString(1251)
        End If
    End Sub
    'Add New Calibration Type 2 20140519 (end)
    Public Sub SetCalibration(ByVal workArea As Integer)
        ' Public entry that takes the work area as a plain integer. It is cast to WorkAreaType and
        ' applied with bResizeWorkArea False.
        SetCalibration(CType(workArea, WorkAreaType), False)
    End Sub
    ''' <summary>
    ''' Maps a menu item's Name back to its paper type by comparing it with each item's own Name, so
    ''' the mapping follows the XAML names. A name that matches none falls through to AUTO.
    ''' </summary>
    Private Function GetWorkAreaCurrentSize(ByVal workArea As String) As WorkAreaType

        Select Case workArea
            Case letter.Name
                Return WorkAreaType.LETTER
            Case A4.Name
                Return WorkAreaType.A4
            Case A5.Name
                Return WorkAreaType.A5
            Case B5.Name
                Return WorkAreaType.B5
            Case B6.Name
                Return WorkAreaType.B6
            Case FT_6X4.Name
                Return WorkAreaType.FT_6X4
            Case FT_6X5.Name
                Return WorkAreaType.FT_6X5
            Case FT_8X4.Name
                Return WorkAreaType.FT_8X4
            Case FT_8X5.Name
                Return WorkAreaType.FT_8X5
            Case FLIP_7X10.Name
                Return WorkAreaType.FLIP_7X10
            Case Manual.Name
                Return WorkAreaType.MANUAL
            Case ManualForm.Name
                Return WorkAreaType.MANUAL_FORM
            Case TFT_3X5.Name
                Return WorkAreaType.TFT_3X5
            Case TFT_3X6.Name
                Return WorkAreaType.TFT_3X6
            Case TFT_4X6.Name
                Return WorkAreaType.TFT_4X6
            Case BFT_3X5.Name
                Return WorkAreaType.BFT_3X5
            Case BFT_3X6.Name
                Return WorkAreaType.BFT_3X6
            Case BFT_4X6.Name
                Return WorkAreaType.BFT_4X6
        End Select
        Return WorkAreaType.AUTO
    End Function
    ''' <summary>
    ''' Paper type that was checked before SetCaliWorkAreaChecked cleared the checks. If several
    ''' entries were checked, the last one tested in the list wins.
    ''' </summary>
    Dim bOldCaliWorkArea As WorkAreaType
    ''' <summary>
    ''' Leaves only the entry that matches workArea checked, after remembering which standard size
    ''' was checked before. Manual and ManualForm are cleared but are never recorded. A value of 18
    ''' returns without touching the menu. A value that matches no case leaves every entry
    ''' unchecked.
    ''' </summary>
    Public Sub SetCaliWorkAreaChecked(ByVal workArea As Integer)
        If workArea = 18 Then
            Return
        End If

        If letter.IsChecked Then
            bOldCaliWorkArea = WorkAreaType.LETTER
        End If
        If A4.IsChecked Then
            bOldCaliWorkArea = WorkAreaType.A4
        End If
        If A5.IsChecked Then
            bOldCaliWorkArea = WorkAreaType.A5
        End If
        If B5.IsChecked Then
            bOldCaliWorkArea = WorkAreaType.B5
        End If
        If B6.IsChecked Then
            bOldCaliWorkArea = WorkAreaType.B6
        End If
        If FT_6X4.IsChecked Then
            bOldCaliWorkArea = WorkAreaType.FT_6X4
        End If
        If FT_6X5.IsChecked Then
            bOldCaliWorkArea = WorkAreaType.FT_6X5
        End If
        If FT_8X4.IsChecked Then
            bOldCaliWorkArea = WorkAreaType.FT_8X4
        End If
        If FT_8X5.IsChecked Then
            bOldCaliWorkArea = WorkAreaType.FT_8X5
        End If
        If FLIP_7X10.IsChecked Then
            bOldCaliWorkArea = WorkAreaType.FLIP_7X10
        End If
        If TFT_3X5.IsChecked Then
            bOldCaliWorkArea = WorkAreaType.TFT_3X5
        End If
        If TFT_3X6.IsChecked Then
            bOldCaliWorkArea = WorkAreaType.TFT_3X6
        End If
        If TFT_4X6.IsChecked Then
            bOldCaliWorkArea = WorkAreaType.TFT_4X6
        End If
        If BFT_3X5.IsChecked Then
            bOldCaliWorkArea = WorkAreaType.BFT_3X5
        End If
        If BFT_3X6.IsChecked Then
            bOldCaliWorkArea = WorkAreaType.BFT_3X6
        End If
        If BFT_4X6.IsChecked Then
            bOldCaliWorkArea = WorkAreaType.BFT_4X6
        End If

        letter.IsChecked = False
        A4.IsChecked = False
        A5.IsChecked = False
        B5.IsChecked = False
        B6.IsChecked = False
        FT_6X4.IsChecked = False
        FT_6X5.IsChecked = False
        FT_8X4.IsChecked = False
        FT_8X5.IsChecked = False
        FLIP_7X10.IsChecked = False
        Manual.IsChecked = False
        ManualForm.IsChecked = False
        TFT_3X5.IsChecked = False
        TFT_3X6.IsChecked = False
        TFT_4X6.IsChecked = False
        BFT_3X5.IsChecked = False
        BFT_3X6.IsChecked = False
        BFT_4X6.IsChecked = False

        Select Case workArea
            Case WorkAreaType.LETTER
                letter.IsChecked = True
            Case WorkAreaType.A4
                A4.IsChecked = True
            Case WorkAreaType.A5
                A5.IsChecked = True
            Case WorkAreaType.B5
                B5.IsChecked = True
            Case WorkAreaType.B6
                B6.IsChecked = True
            Case WorkAreaType.FT_6X4
                FT_6X4.IsChecked = True
            Case WorkAreaType.FT_6X5
                FT_6X5.IsChecked = True
            Case WorkAreaType.FT_8X4
                FT_8X4.IsChecked = True
            Case WorkAreaType.FLIP_7X10
                FLIP_7X10.IsChecked = True
            Case WorkAreaType.FT_8X5
                FT_8X5.IsChecked = True
            Case WorkAreaType.MANUAL
                Manual.IsChecked = True
            Case WorkAreaType.MANUAL_FORM
                ManualForm.IsChecked = True
            Case WorkAreaType.TFT_3X5
                TFT_3X5.IsChecked = True
            Case WorkAreaType.TFT_3X6
                TFT_3X6.IsChecked = True
            Case WorkAreaType.TFT_4X6
                TFT_4X6.IsChecked = True
            Case WorkAreaType.BFT_3X5
                BFT_3X5.IsChecked = True
            Case WorkAreaType.BFT_3X6
                BFT_3X6.IsChecked = True
            Case WorkAreaType.BFT_4X6
                BFT_4X6.IsChecked = True
        End Select
    End Sub
    ''' <summary>
    ''' Hides the loading image and swaps the connect icon for one taken from the application
    ''' resources. On disconnect it also collapses the pen draw mode toggle. This method does not
    ''' show the toggle again on connect.
    ''' </summary>
    Public Sub PenConnect_Change_Icon(ByVal bConnect As Boolean)
        ConnectLoadingImage.Visibility = Windows.Visibility.Hidden
        If bConnect = True Then
            ConnectObvanorImage.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri("pack://application:,,,/Resources/WorkMenu/pen_connect.png"))
        Else
            ConnectObvanorImage.Source = New System.Windows.Media.Imaging.BitmapImage(New System.Uri("pack://application:,,,/Resources/WorkMenu/obvanor_device.png"))
            BtnPenDrawMode.Visibility = Windows.Visibility.Collapsed
        End If
    End Sub
    ''' <summary>
    ''' Enables or dims the zoom buttons based on the combo index. Zoom in goes off at nMaxIndex - 2
    ''' (index 7, 200%), and zoom out goes off at index 0 (25%). Keyboard focus then returns to the
    ''' drawing surface.
    ''' </summary>
    Private Sub ZoomInOutVisible(ByVal bVisible As Boolean)
        If ScaleWorkSpace.SelectedIndex = nMaxIndex - 2 Then
            ZoomInVisible(False)
        Else
            ZoomInVisible(True)
        End If

        If ScaleWorkSpace.SelectedIndex = 0 Then
            ZoomOutVisible(False)
        Else
            ZoomOutVisible(True)
        End If
        frmGr.Focus()
    End Sub
    ''' <summary>
    ''' Disabled zoom buttons are drawn at 30% opacity, the same value Controls_IsEnabledChanged
    ''' uses for the other controls.
    ''' </summary>
    Private Sub ZoomOutVisible(ByVal bVisible As Boolean)
        If bVisible = True Then
            btnZoomOut.IsEnabled = True
            btnZoomOut.Opacity = 1.0
        Else
            btnZoomOut.IsEnabled = False
            btnZoomOut.Opacity = 0.3
        End If
    End Sub
    Private Sub ZoomInVisible(ByVal bVisible As Boolean)
        If bVisible = True Then
            btnZoomIn.IsEnabled = True
            btnZoomIn.Opacity = 1.0
        Else
            btnZoomIn.IsEnabled = False
            btnZoomIn.Opacity = 0.3
        End If
    End Sub
    ''' <summary>
    ''' Splits text of the form current/total at the first slash. For example, "3/12" gives
    ''' CurPageIndex "3" and TotalPageIndex "12". The input is expected to contain a slash.
    ''' </summary>
    Public Sub SetPageInfo(ByVal sPageInfo As String)
        Dim indexOfSlash = sPageInfo.IndexOf("/")
        CurPageIndex = sPageInfo.Substring(0, indexOfSlash)
        TotalPageIndex = sPageInfo.Substring(indexOfSlash + 1, sPageInfo.Length - indexOfSlash - 1)
    End Sub
    ''' <summary>
    ''' With bAllEnabled, every page control is on and the share button is shown. Otherwise nUsrType
    ''' picks the set. Type 0 and unlisted types keep new, delete and page moves. Type 3 keeps page
    ''' moves but not new or delete. Types 1 and 2 lock all four. The paper button is hidden for
    ''' types 1 to 3. Only types 0 to 3 set the share menu items, and only type 3 enables the e-mail
    ''' book entry.
    ''' </summary>
    Public Sub UIEnabled(ByVal bAllEnabled As Boolean, ByVal nUsrType As Integer)

        If bAllEnabled = True Then
            Me.ScaleWorkSpace.IsEnabled = True
            Me.btnNewNote.IsEnabled = True
            Me.btnDeleteNote.IsEnabled = True
            Me.btnPrev.IsEnabled = True
            Me.btnNext.IsEnabled = True
            btnCariContext.Visibility = Windows.Visibility.Visible
            btnNewTag.Visibility = Windows.Visibility.Visible
            btnShare.Visibility = Windows.Visibility.Visible
            Me.txtInputTitle.IsEnabled = True
        Else
            Select Case nUsrType
                Case 0   'Guest
                    Me.ScaleWorkSpace.IsEnabled = True
                    Me.btnNewNote.IsEnabled = True
                    Me.btnDeleteNote.IsEnabled = True
                    Me.btnPrev.IsEnabled = True
                    Me.btnNext.IsEnabled = True
                    btnCariContext.Visibility = Windows.Visibility.Visible
                    btnNewTag.Visibility = Windows.Visibility.Visible

                    Me.txtInputTitle.IsEnabled = True
                    btnCaptureEmail.IsEnabled = True
                    btnCaptureEmailBook.IsEnabled = False
                    btnCaptureTwitter.IsEnabled = True
                Case 3   'Reader
                    Me.ScaleWorkSpace.IsEnabled = True
                    Me.btnNewNote.IsEnabled = False
                    Me.btnDeleteNote.IsEnabled = False
                    Me.btnPrev.IsEnabled = True
                    Me.btnNext.IsEnabled = True
                    btnCariContext.Visibility = Windows.Visibility.Collapsed
                    btnNewTag.Visibility = Windows.Visibility.Visible

                    Me.txtInputTitle.IsEnabled = True
                    btnCaptureEmail.IsEnabled = True
                    btnCaptureEmailBook.IsEnabled = True
                    btnCaptureTwitter.IsEnabled = True
                Case 1
                    Me.ScaleWorkSpace.IsEnabled = True
                    Me.btnNewNote.IsEnabled = False
                    Me.btnDeleteNote.IsEnabled = False
                    Me.btnPrev.IsEnabled = False
                    Me.btnNext.IsEnabled = False
                    btnCariContext.Visibility = Windows.Visibility.Collapsed
                    btnNewTag.Visibility = Windows.Visibility.Visible

                    btnCaptureEmail.IsEnabled = True
                    btnCaptureEmailBook.IsEnabled = False
                    btnCaptureTwitter.IsEnabled = True
                    Me.txtInputTitle.IsEnabled = True
                Case 2
                    Me.ScaleWorkSpace.IsEnabled = True
                    Me.btnNewNote.IsEnabled = False
                    Me.btnDeleteNote.IsEnabled = False
                    Me.btnPrev.IsEnabled = False
                    Me.btnNext.IsEnabled = False
                    btnCariContext.Visibility = Windows.Visibility.Collapsed
                    btnNewTag.Visibility = Windows.Visibility.Visible

                    btnCaptureEmail.IsEnabled = True
                    btnCaptureEmailBook.IsEnabled = False
                    btnCaptureTwitter.IsEnabled = True
                    Me.txtInputTitle.IsEnabled = True
                Case Else   'Owner
                    Me.ScaleWorkSpace.IsEnabled = True
                    Me.btnNewNote.IsEnabled = True
                    Me.btnDeleteNote.IsEnabled = True
                    Me.btnPrev.IsEnabled = True
                    Me.btnNext.IsEnabled = True
                    btnCariContext.Visibility = Windows.Visibility.Visible
                    btnNewTag.Visibility = Windows.Visibility.Visible
                    txtInputTitle.IsEnabled = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Finds the battery bars and labels inside the template of the checked device entry. If
    ''' several entries are checked, the later one wins, and if none is checked nothing changes. Bar
    ''' width is level * 18 / 100, so 50% gives a width of 9. For the marker, a level of 0 becomes
    ''' 100 (HIGH, green) and any other value becomes 25 (LOW, shown red through GetFillColor(9)).
    ''' </summary>
    Public Sub SetBatteryInfo(ByVal nPenBattery As Integer, ByVal nStationBattery As Integer)
        Dim RetcCtlBattery As System.Windows.Shapes.Rectangle = Nothing
        Dim txtCtrlBattery As TextBlock = Nothing
        Dim RetcStationBattery As System.Windows.Shapes.Rectangle = Nothing
        Dim txtStationBattery As TextBlock = Nothing
        Dim bSetBattery As Boolean = False
        If btnSmartPen1.IsChecked = True Then
            RetcCtlBattery = CType(btnSmartPen1.Template.FindName("PenBattery", btnSmartPen1), System.Windows.Shapes.Rectangle)
            txtCtrlBattery = CType(btnSmartPen1.Template.FindName("txtPen", btnSmartPen1), TextBlock)
            RetcStationBattery = CType(btnSmartPen1.Template.FindName("StationBattery", btnSmartPen1), System.Windows.Shapes.Rectangle)
            txtStationBattery = CType(btnSmartPen1.Template.FindName("txtStation", btnSmartPen1), TextBlock)
            bSetBattery = True
        End If
        If btnSmartPen2.IsChecked = True Then
            RetcCtlBattery = CType(btnSmartPen2.Template.FindName("PenBattery", btnSmartPen2), System.Windows.Shapes.Rectangle)
            txtCtrlBattery = CType(btnSmartPen2.Template.FindName("txtPen", btnSmartPen2), TextBlock)
            RetcStationBattery = CType(btnSmartPen2.Template.FindName("StationBattery", btnSmartPen2), System.Windows.Shapes.Rectangle)
            txtStationBattery = CType(btnSmartPen2.Template.FindName("txtStation", btnSmartPen2), TextBlock)
            bSetBattery = True
        End If
        If btnSmartMarker.IsChecked = True Then
            If nPenBattery = 0 Then
                nPenBattery = 100
            Else
                nPenBattery = 25
            End If

            ' Over USB, the marker header depends on the product id that GetUSBPID returns. Over
            ' any other link it is always plain SMARTMARKER.
            If bUSBPenConnect = True Then
                If GetUSBPID() = 5397 Then
                    btnSmartMarker.Header = "SMARTMARKER"

                Else
                    btnSmartMarker.Header = "SMARTMARKER USB"
                End If

            Else
                btnSmartMarker.Header = "SMARTMARKER"
            End If

            RetcCtlBattery = CType(btnSmartMarker.Template.FindName("PenBattery", btnSmartMarker), System.Windows.Shapes.Rectangle)
            txtCtrlBattery = CType(btnSmartMarker.Template.FindName("txtPen", btnSmartMarker), TextBlock)
            RetcStationBattery = CType(btnSmartMarker.Template.FindName("StationBattery", btnSmartMarker), System.Windows.Shapes.Rectangle)
            txtStationBattery = CType(btnSmartMarker.Template.FindName("txtStation", btnSmartMarker), TextBlock)
            bSetBattery = True
        End If

        If bSetBattery = True Then
            Try
                Dim nStationBatteryWidth As Double
                Dim nBatteryWidth As Double
                ' A USB link with model code 4 and product id 5376 hides the station bar and
                ' updates only the pen bar. All other cases show and fill both bars.
                If bUSBPenConnect = True And ObvanorModelCode = 4 And GetUSBPID() = 5376 Then
                    RetcStationBattery.Visibility = Windows.Visibility.Hidden

                    txtStationBattery.Visibility = Windows.Visibility.Hidden
                    nStationBatteryWidth = (nStationBattery * 18) / 100.0
                    nBatteryWidth = (nPenBattery * 18) / 100.0
                    RetcCtlBattery.Width = nBatteryWidth
                    If btnSmartMarker.IsChecked = True Then
                        RetcCtlBattery.Visibility = Windows.Visibility.Visible
                        txtCtrlBattery.Visibility = Windows.Visibility.Visible
                        RetcCtlBattery.Fill = GetFillColor(If(nPenBattery = 100, 100, 9))
                        txtCtrlBattery.Text = If(nPenBattery = 100, "HIGH", "LOW")
                    Else
                        ' With pen 1 selected, the pen bar and label are hidden and both fills are
                        ' set to grey with empty text. The second branch below does the same.
                        If btnSmartPen1.IsChecked = True Then
                            RetcCtlBattery.Visibility = Windows.Visibility.Hidden
                            txtCtrlBattery.Visibility = Windows.Visibility.Hidden

                            RetcStationBattery.Fill = Brushes.Gray
                            txtStationBattery.Text = ""
                            RetcCtlBattery.Fill = Brushes.Gray
                            txtCtrlBattery.Text = ""
                        Else
                            RetcCtlBattery.Visibility = Windows.Visibility.Visible
                            txtCtrlBattery.Visibility = Windows.Visibility.Visible
                            RetcCtlBattery.Fill = GetFillColor(nPenBattery)
                            txtCtrlBattery.Text = String.Format("{0}%", nPenBattery.ToString)
                        End If
                    End If
                Else
                    RetcStationBattery.Visibility = Windows.Visibility.Visible
                    txtStationBattery.Visibility = Windows.Visibility.Visible
                    ' Example: a station at 20% gives width 3.6 with an orange fill, and a pen at
                    ' 85% gives width 15.3 with a green fill.
                    nStationBatteryWidth = (nStationBattery * 18) / 100.0
                    RetcStationBattery.Width = nStationBatteryWidth
                    RetcStationBattery.Fill = GetFillColor(nStationBattery)
                    txtStationBattery.Text = String.Format("{0}%", nStationBattery.ToString)

                    nBatteryWidth = (nPenBattery * 18) / 100.0
                    RetcCtlBattery.Width = nBatteryWidth
                    If btnSmartMarker.IsChecked = True Then
                        RetcCtlBattery.Visibility = Windows.Visibility.Visible
                        txtCtrlBattery.Visibility = Windows.Visibility.Visible
                        RetcCtlBattery.Fill = GetFillColor(If(nPenBattery = 100, 100, 9))

                        txtCtrlBattery.Text = If(nPenBattery = 100, "HIGH", "LOW")
                    Else
                        If btnSmartPen1.IsChecked = True Then
                            RetcCtlBattery.Visibility = Windows.Visibility.Hidden
                            txtCtrlBattery.Visibility = Windows.Visibility.Hidden

                            RetcStationBattery.Fill = Brushes.Gray
                            txtStationBattery.Text = ""
                            RetcCtlBattery.Fill = Brushes.Gray
                            txtCtrlBattery.Text = ""
                        Else
                            RetcCtlBattery.Visibility = Windows.Visibility.Visible
                            txtCtrlBattery.Visibility = Windows.Visibility.Visible
                            RetcCtlBattery.Fill = GetFillColor(nPenBattery)
                            txtCtrlBattery.Text = String.Format("{0}%", nPenBattery.ToString)
                        End If
                    End If
                End If
            Catch ex As Exception
                ' FindName returns Nothing when a named part is absent from the template. Any
                ' error that follows is written to the console log here instead of propagating out
                ' of the method.
                ConsoleWriteLine("Battery Info error - {0}", ex.Message)
            End Try
        End If

    End Sub
    ''' <summary>
    ''' Below 10 gives red, below 30 gives orange, and anything else gives green. For example, 9 is
    ''' red, 25 is orange and 30 is green.
    ''' </summary>
    Private Function GetFillColor(ByVal nPercent As Integer) As Brush
        If nPercent < 10 Then
            Return Brushes.Red
        ElseIf nPercent < 30 Then
            Return Brushes.Orange
        Else
            Return New SolidColorBrush(System.Windows.Media.Color.FromArgb(255, 55, 183, 80))
        End If
    End Function

#End Region

    ''' <summary>
    ''' While frmGr is dragging, opening the zoom list disables the combo box and closing it enables
    ''' it again. Any exception, such as one from frmMDI not yet being set, is swallowed.
    ''' </summary>
    Private Sub ScaleWorkSpace_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScaleWorkSpace.DropDownClosed
        Try
            If frmMDI.frmGr.m_bDrag = True Then
                ScaleWorkSpace.IsEnabled = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ScaleWorkSpace_DropDownOpened(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScaleWorkSpace.DropDownOpened
        Try
            If frmMDI.frmGr.m_bDrag = True Then
                ScaleWorkSpace.IsEnabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Dims any of the listed controls to 30% opacity when it is disabled and restores full opacity
    ''' when it is enabled again. sender is late-bound, so every listed control must expose Opacity.
    ''' </summary>
    Private Sub Controls_IsEnabledChanged(ByVal sender As System.Object, ByVal e As System.Windows.DependencyPropertyChangedEventArgs) Handles btnNewNote.IsEnabledChanged, btnDeleteNote.IsEnabledChanged, btnPrev.IsEnabledChanged, btnNext.IsEnabledChanged, ScaleWorkSpace.IsEnabledChanged, btnZoomIn.IsEnabledChanged, btnZoomOut.IsEnabledChanged, _
        letter.IsEnabledChanged, A4.IsEnabledChanged, A5.IsEnabledChanged, B5.IsEnabledChanged, B6.IsEnabledChanged, FT_6X4.IsEnabledChanged, FT_6X5.IsEnabledChanged, FT_8X4.IsEnabledChanged, FT_8X5.IsEnabledChanged, FLIP_7X10.IsEnabledChanged, _
        TFT_3X5.IsEnabledChanged, TFT_3X6.IsEnabledChanged, TFT_4X6.IsEnabledChanged, BFT_3X5.IsEnabledChanged, BFT_3X6.IsEnabledChanged, BFT_4X6.IsEnabledChanged, Manual.IsEnabledChanged, ManualForm.IsEnabledChanged
        If CBool(e.NewValue) Then
            sender.Opacity = 1
        Else
            sender.Opacity = 0.3
        End If
    End Sub

#Region "Good Notes Feature"

    ''' <summary>
    ''' Shows the progress bar around AddNote. Its own bRunning check stops a second add from
    ''' starting while one is running.
    ''' </summary>
    Private Sub btnNewNote_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnNewNote.Click
        If bRunning = True Then
            Return
        End If

        frmMDI.LoadingProcessBarStart()
        AddNote()
        frmMDI.LoadingProcessBarEnd(False)

    End Sub


    ''' <summary>
    ''' No progress bar is started here. DelNote ends the bar itself once the delete is done.
    ''' </summary>
    Private Sub btnDeleteNote_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnDeleteNote.Click
        If bRunning = True Then
            Return
        End If

        DelNote()

    End Sub


    Private Sub btnPrev_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnPrev.Click
        If bRunning = True Then
            Return
        End If
        frmMDI.LoadingProcessBarStart()
        PrevNote()
        frmMDI.LoadingProcessBarEnd(False)
    End Sub


    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnNext.Click
        If bRunning = True Then
            Return
        End If
        frmMDI.LoadingProcessBarStart()
        NextNote()
        frmMDI.LoadingProcessBarEnd(False)
    End Sub

    Private Sub btnNewTag_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnNewTag.Click
        If bRunning = True Then
            Return
        End If

        TagMode()
    End Sub

    ''' <summary>
    ''' When the toolbar has overflow items, the share menu is placed under the template part named
    ''' OverflowGrid. Otherwise it is placed under the button itself, opening below its anchor.
    ''' </summary>
    Private Sub btnShare_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnShare.Click
        If bRunning = True Then
            Return
        End If
        Dim wrapgrid As FrameworkElement = Nothing
        If MenuToolBar.HasOverflowItems = True Then
            Dim grid = TryCast(MenuToolBar.Template.FindName("OverflowGrid", MenuToolBar), FrameworkElement)
            wrapgrid = CType(grid, FrameworkElement)
        Else
            wrapgrid = btnShare
        End If

        btnShare.ContextMenu.PlacementTarget = wrapgrid
        btnShare.ContextMenu.Placement = Primitives.PlacementMode.Bottom
        ContextMenuService.SetPlacement(wrapgrid, Primitives.PlacementMode.Bottom)
        btnShare.ContextMenu.IsOpen = True
    End Sub
    ''' <summary>
    ''' Dispatches on the clicked item's Name. SendToEmail receives True for the plain e-mail entry
    ''' and False for the book entry.
    ''' </summary>
    Private Sub btnShareContext_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnCaptureEmail.Click, btnCaptureEmailBook.Click, btnCaptureTwitter.Click, btnCaptureFaceBook.Click
        Dim miMenuItem As MenuItem = DirectCast(sender, MenuItem)
        Dim miName As String = DirectCast(sender, MenuItem).Name.ToString
        Select Case miName
            Case "btnCaptureTwitter"
                frmGr.SendToTwitter()
            Case "btnCaptureEmail"
                frmGr.SendToEmail(True)
            Case "btnCaptureEmailBook"
                frmGr.SendToEmail(False)
            Case "btnCaptureFaceBook"
                frmGr.SendToFaceBook()
        End Select

    End Sub

#End Region


    ''' <summary>
    ''' Does nothing while a page action runs or frmGr is dragging. Otherwise it refreshes the
    ''' manual entries' enabled state and opens the paper-size menu, anchored the same way as the
    ''' share menu.
    ''' </summary>
    Private Sub btnCariContext_Clicked(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnCariContext.Click
        If bRunning = True Then
            Return
        End If
        If frmMDI.frmGr.m_bDrag = True Then
            Return
        End If
        Dim wrapgrid As FrameworkElement = Nothing
        If MenuToolBar.HasOverflowItems = True Then
            Dim grid = TryCast(MenuToolBar.Template.FindName("OverflowGrid", MenuToolBar), FrameworkElement)
            wrapgrid = CType(grid, FrameworkElement)
        Else
            wrapgrid = btnCariContext
        End If
        CheckManualEnabled()

        btnCariContext.ContextMenu.PlacementTarget = wrapgrid
        btnCariContext.ContextMenu.Placement = Primitives.PlacementMode.Bottom
        ContextMenuService.SetPlacement(wrapgrid, Primitives.PlacementMode.Bottom)
        btnCariContext.ContextMenu.IsOpen = True

    End Sub
    ''' <summary>
    ''' The clicked item's Name selects the paper type, which is applied to the current page without
    ''' resizing the work area.
    ''' </summary>
    Private Sub btnCariContextMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles letter.Click, A4.Click, A5.Click, B5.Click, B6.Click, FT_6X4.Click, FT_6X5.Click, FT_8X4.Click, FT_8X5.Click, FLIP_7X10.Click, _
        TFT_3X5.Click, TFT_3X6.Click, TFT_4X6.Click, BFT_3X5.Click, BFT_3X6.Click, BFT_4X6.Click, Manual.Click, ManualForm.Click
        If frmMDI.frmGr.m_bDrag = True Then
            Return
        End If
        Dim miName As String = DirectCast(sender, MenuItem).Name.ToString
        SetCalibration(GetWorkAreaCurrentSize(miName), False)
    End Sub

    ''' <summary>
    ''' From a percentage entry, zoom in steps one index up. From fit width or fit page it picks the
    ''' entry from the actual scale instead, where the actual scale is picMain width divided by 768.
    ''' The old index is stored first, so SelectionChanged sees that it came from a fit entry and
    ''' counts the magnify step from 100%.
    ''' </summary>
    Private Sub btnZoomIn_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnZoomIn.Click
        If bRunning = True Then
            Return
        End If
        If frmMDI.frmGr.m_bDrag = True Then
            Return
        End If
        If ScaleWorkSpace.SelectedIndex >= nMaxIndex - 1 Then
            Dim nCalcIndex As Integer
            Dim fSize As Single
            ' The first percentage strictly above the scale is chosen, capped at 200%. Example: a
            ' width of 1000 gives 1.302, which falls below 1.5, so index 5 (150%) is selected.
            fSize = CSng(frmGr.picMain.Width / 768)
            nCalcIndex = 0
            If fSize < 0.25 Then
                nCalcIndex = 0
            ElseIf fSize < 0.5 Then
                nCalcIndex = 1
            ElseIf fSize < 0.75 Then
                nCalcIndex = 2
            ElseIf fSize < 1 Then
                nCalcIndex = 3
            ElseIf fSize < 1.25 Then
                nCalcIndex = 4
            ElseIf fSize < 1.5 Then
                nCalcIndex = 5
            ElseIf fSize < 1.75 Then
                nCalcIndex = 6
            Else
                nCalcIndex = 7
            End If

            frmMDI.LoadingProcessBarStart()
            If ScaleWorkSpace.SelectedIndex > -1 Then
                nOldindex = ScaleWorkSpace.SelectedIndex
                ScaleWorkSpace.SelectedIndex = nCalcIndex
            End If
            frmMDI.LoadingProcessBarEnd(False)
        Else
            frmMDI.LoadingProcessBarStart()
            If ScaleWorkSpace.SelectedIndex > -1 Then
                nOldindex = ScaleWorkSpace.SelectedIndex
                ScaleWorkSpace.SelectedIndex += 1
            End If
            frmMDI.LoadingProcessBarEnd(False)
        End If

    End Sub

    ''' <summary>
    ''' Mirror of zoom in. From a percentage entry it steps one index down. From a fit entry the new
    ''' index comes from picMain width / 768 through the thresholds below, with a floor of 25%.
    ''' </summary>
    Private Sub btnZoomOut_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnZoomOut.Click
        If bRunning = True Then
            Return
        End If
        If frmMDI.frmGr.m_bDrag = True Then
            Return
        End If
        If ScaleWorkSpace.SelectedIndex >= nMaxIndex - 1 Then
            Dim nCalcIndex As Integer
            Dim fSize As Single
            ' Example: a width of 1000 gives 1.302, which is above 1.25, so index 3 (100%) is
            ' chosen. A width of 500 gives 0.651, which is above 0.5, so index 0 (25%) is chosen.
            fSize = CSng(frmGr.picMain.Width / 768)
            nCalcIndex = 0
            If fSize > 1.75 Then
                nCalcIndex = 5
            ElseIf fSize > 1.5 Then
                nCalcIndex = 4
            ElseIf fSize > 1.25 Then
                nCalcIndex = 3
            ElseIf fSize > 1.0 Then
                nCalcIndex = 2
            ElseIf fSize > 0.75 Then
                nCalcIndex = 1
            ElseIf fSize > 0.5 Then
                nCalcIndex = 0
            End If
            frmMDI.LoadingProcessBarStart()
            If ScaleWorkSpace.SelectedIndex > -1 Then
                nOldindex = ScaleWorkSpace.SelectedIndex
                ScaleWorkSpace.SelectedIndex = nCalcIndex
            End If
            frmMDI.LoadingProcessBarEnd(False)
        Else
            frmMDI.LoadingProcessBarStart()
            If ScaleWorkSpace.SelectedIndex > -1 Then
                nOldindex = ScaleWorkSpace.SelectedIndex
                ScaleWorkSpace.SelectedIndex -= 1
            End If
            frmMDI.LoadingProcessBarEnd(False)
        End If
    End Sub

    ''' <summary>
    ''' On gaining focus, all text is selected and the current title is remembered. On losing focus,
    ''' InputTitle saves the edit if it differs from that remembered title.
    ''' </summary>
    Private Sub txtInputTitle_IsKeyboardFocusedChanged(ByVal sender As System.Object, ByVal e As System.Windows.DependencyPropertyChangedEventArgs) Handles txtInputTitle.IsKeyboardFocusedChanged
        If txtInputTitle.IsKeyboardFocused = True Then
            SelectAllText(txtInputTitle)
            m_OriginalTitleText = txtInputTitle.Text
        Else
            InputTitle(txtInputTitle.Text)
        End If
    End Sub
    ''' <summary>
    ''' Enter moves focus to frmGr, which ends editing and triggers the save through the focus
    ''' handler. The Oem3 key is swallowed unless Shift is the only modifier held.
    ''' </summary>
    Private Sub txtInputTitle_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.KeyEventArgs) Handles txtInputTitle.KeyDown
        If e.Key = System.Windows.Input.Key.Enter Then
            frmGr.Focus()
        ElseIf e.Key = System.Windows.Input.Key.Oem3 And System.Windows.Input.Keyboard.Modifiers.Equals(System.Windows.Input.ModifierKeys.Shift) = False Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Index 3 returns to normal zoom. The last entry goes through Select_FitPage and returns
    ''' early, since that method refreshes the buttons itself. Index nMaxIndex - 1 fits the width.
    ''' Any other percentage magnifies by the index difference, so 3 to 5 passes +2. Coming from a
    ''' fit entry, frmGr.Zoom(0) runs first and the step is counted from index 3, so fit page to 6
    ''' passes 3.
    ''' </summary>
    Public Sub ScaleWorkSpace_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles ScaleWorkSpace.SelectionChanged
        ' Selections made while frmGr is still Nothing, before SetOwnerHandle, do nothing.
        If frmGr Is Nothing Then
            Return
        End If
        Dim bZoomInOut As Boolean = True
        Dim oIndex As Integer = nOldindex
        bZoomInOut = True
        nOldindex = ScaleWorkSpace.SelectedIndex
        If ScaleWorkSpace.SelectedIndex = ZoomRate100Idx Then
            scaleState = ZoomState.NORMAL
            frmGr.Zoom(0)
        ElseIf ScaleWorkSpace.SelectedIndex = nMaxIndex Then
            Select_FitPage()
            Return
        ElseIf ScaleWorkSpace.SelectedIndex = nMaxIndex - 1 Then
            Select_FitWidth()
            bZoomInOut = False
            nOldindex = ScaleWorkSpace.SelectedIndex
        Else
            scaleState = ZoomState.NORMAL
            If oIndex = nMaxIndex Then
                frmGr.Zoom(0)
                frmGr.SetMagnify(ScaleWorkSpace.SelectedIndex - ZoomRate100Idx)
            ElseIf oIndex = nMaxIndex - 1 Then
                frmGr.Zoom(0)
                frmGr.SetMagnify(ScaleWorkSpace.SelectedIndex - ZoomRate100Idx)
            Else

                frmGr.SetMagnify((ScaleWorkSpace.SelectedIndex - oIndex))

            End If

        End If
        ZoomInOutVisible(bZoomInOut)

    End Sub
#Region "Smart Pen Control"
    ''' <summary>
    ''' Ignored while bConnectObvanor is set. It shows only the checked device entry. If none is
    ''' checked, it shows the entry for ObvanorModelCodeLast: 2 for pen 1, 3 for pen 2, 4 for the
    ''' marker, and other codes change nothing. Then, when a pen is connected it opens the device
    ''' menu, otherwise it starts a search for any pen. A click while the menu is open closes it.
    ''' </summary>
    Private Sub btnConnectObvanor_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnConnectObvanor.Click
        If bConnectObvanor = True Then
            Return
        End If
        If btnSmartPen1.IsChecked Then
            btnSmartPen2.Visibility = Windows.Visibility.Collapsed
            btnSmartMarker.Visibility = Windows.Visibility.Collapsed
            btnSmartPen1.Visibility = Windows.Visibility.Visible
        ElseIf btnSmartPen2.IsChecked Then
            btnSmartPen1.Visibility = Windows.Visibility.Collapsed
            btnSmartMarker.Visibility = Windows.Visibility.Collapsed
            btnSmartPen2.Visibility = Windows.Visibility.Visible
        ElseIf btnSmartMarker.IsChecked Then
            btnSmartPen2.Visibility = Windows.Visibility.Collapsed
            btnSmartPen1.Visibility = Windows.Visibility.Collapsed
            btnSmartMarker.Visibility = Windows.Visibility.Visible
        Else
            Select Case ObvanorModelCodeLast
                Case 2

                    btnSmartPen2.Visibility = Windows.Visibility.Collapsed
                    btnSmartMarker.Visibility = Windows.Visibility.Collapsed
                    btnSmartPen1.Visibility = Windows.Visibility.Visible
                Case 3

                    btnSmartPen1.Visibility = Windows.Visibility.Collapsed
                    btnSmartMarker.Visibility = Windows.Visibility.Collapsed
                    btnSmartPen2.Visibility = Windows.Visibility.Visible

                Case 4

                    btnSmartPen2.Visibility = Windows.Visibility.Collapsed
                    btnSmartPen1.Visibility = Windows.Visibility.Collapsed
                    btnSmartMarker.Visibility = Windows.Visibility.Visible

                Case Else


            End Select


        End If
        Dim rate = frmGr.CurrentAutoScaleDimensions.Width / 96.0F
        If btnConnectObvanor.ContextMenu IsNot Nothing And btnConnectObvanor.ContextMenu.IsOpen = False Then
            If bPenConnect = True Then
                Dim position = btnConnectObvanor.PointToScreen(New System.Windows.Point(0.0, 0.0))
                position.X = position.X * rate
                position.Y = position.Y * rate

                btnConnectObvanor.ContextMenu.IsOpen = True
            Else
                ConnectObvanorSmartPen(False, -1)
            End If
        ElseIf btnConnectObvanor.ContextMenu IsNot Nothing And btnConnectObvanor.ContextMenu.IsOpen = True Then
            btnConnectObvanor.ContextMenu.IsOpen = False
        End If

    End Sub
    ''' <summary>
    ''' Device chosen in the menu as an ObvanorCheckPen value, or -1 for none. btnSmartPen_Click
    ''' starts a connection only when this holds a device.
    ''' </summary>
    Dim m_nSelectObvanor As Integer = -1

    ''' <summary>
    ''' Checks the entry for the given device and stores the port from GetPort, both in the field
    ''' and in the registry, for that device only. It enables the drawing toolbar's pen button for
    ''' the two pens and disables it for the marker. The value is compared directly with
    ''' ObvanorCheckPen, and CheckConnectObvanorPen passes the model code here.
    ''' </summary>
    Public Sub ChangedObvanorPenChecked(ByVal nSelectObvanor As Integer)
        If m_nSelectObvanor <> nSelectObvanor Then
            m_nSelectObvanor = nSelectObvanor
        End If

        Select Case m_nSelectObvanor
            Case ObvanorCheckPen.CheckPen1
                btnSmartPen1.IsChecked = True
                Obvanor1Port = GetPort().ToString
                SaveRegistyPen(Obvanor1Port, String.Empty, String.Empty)
                frmMDI.WorkPanelControl1.DrawToolBar.BPenButtonEnabled(True)
            Case ObvanorCheckPen.CheckPen2
                btnSmartPen2.IsChecked = True
                Obvanor2Port = GetPort.ToString()
                SaveRegistyPen(String.Empty, Obvanor2Port, String.Empty)

                frmMDI.WorkPanelControl1.DrawToolBar.BPenButtonEnabled(True)
            Case ObvanorCheckPen.CheckMarker
                btnSmartMarker.IsChecked = True
                ObvanorMarkerPort = GetPort.ToString()
                SaveRegistyPen(String.Empty, String.Empty, ObvanorMarkerPort)

                frmMDI.WorkPanelControl1.DrawToolBar.BPenButtonEnabled(False)
        End Select
    End Sub
    ''' <summary>
    ''' Reacts to a connect result. -1 forgets the selection. 0 and 1 start a search for any pen. 2
    ''' forgets the selection, unchecks every device entry and disables the drawing toolbar's pen
    ''' button. Other values do nothing.
    ''' </summary>
    Public Sub ResetObvanorPenChecked(ByVal nResult As Integer)
        Select Case nResult
            Case -1
                m_nSelectObvanor = -1
            Case 0, 1
                ConnectObvanorSmartPen(False, "-1")
            Case 2
                m_nSelectObvanor = -1
                If btnSmartPen1.IsChecked Then
                    btnSmartPen1.IsChecked = False
                End If
                If btnSmartPen2.IsChecked Then
                    btnSmartPen2.IsChecked = False
                End If
                If btnSmartMarker.IsChecked Then
                    btnSmartMarker.IsChecked = False
                End If
                frmMDI.WorkPanelControl1.DrawToolBar.BPenButtonEnabled(False)
        End Select

    End Sub
    ''' <summary>
    ''' Port numbers kept as text for each device, loaded from and saved to the registry. An empty
    ''' string means no port is saved.
    ''' </summary>
    Private Obvanor1Port As String = String.Empty
    Private Obvanor2Port As String = String.Empty
    Private ObvanorMarkerPort As String = String.Empty

    ''' <summary>
    ''' Menu item of the device last picked in SetCheckEquilpen. btnSmartPen_UnChecked uses it to
    ''' keep that item checked while a pen is connected.
    ''' </summary>
    Private curbtnObject As MenuItem = Nothing

    ''' <summary>
    ''' Records the device named by sName as the selection and returns True. Picking the same device
    ''' again clears the selection to -1 and returns False, so a second pick toggles it off. An
    ''' unknown name keeps the old value, which then equals itself, so the selection is cleared and
    ''' False is returned.
    ''' </summary>
    Private Function SetCheckEquilpen(ByVal sName As String) As Boolean
        If curbtnObject IsNot Nothing Then
            curbtnObject = Nothing
        End If

        Dim eOldPenType As ObvanorCheckPen = CType(m_nSelectObvanor, ObvanorCheckPen)

        Select Case sName
            Case "btnSmartPen1"
                m_nSelectObvanor = ObvanorCheckPen.CheckPen1
                curbtnObject = Me.btnSmartPen1
            Case "btnSmartPen2"
                m_nSelectObvanor = ObvanorCheckPen.CheckPen2
                curbtnObject = Me.btnSmartPen2
            Case "btnSmartMarker"
                m_nSelectObvanor = ObvanorCheckPen.CheckMarker
                curbtnObject = Me.btnSmartMarker
            Case Else

        End Select

        If eOldPenType = m_nSelectObvanor Then
            m_nSelectObvanor = -1
            Return False
        End If

        If curbtnObject IsNot Nothing Then
            Dim btnDisconnect As Button = CType(curbtnObject.Template.FindName("btnDisconnect", curbtnObject), Button)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Pressed and hover feedback for a disconnect button in the device item template: dark grey
    ''' while pressed, light grey once the pointer leaves.
    ''' </summary>
    Private Sub btnDisconnect_PreviewMouseDown(ByVal sender As Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        CType(sender, Button).Background = New SolidColorBrush(Colors.DarkGray)
    End Sub
    Private Sub btnDisconnect_MouseLeave(ByVal sender As Object, ByVal e As System.Windows.Input.MouseEventArgs)
        CType(sender, Button).Background = New SolidColorBrush(Color.FromArgb(255, 238, 238, 238))
    End Sub
    ''' <summary>
    ''' While a pen is connected, a click detaches all three button handlers and calls
    ''' ConnectObvanorSmartPen(False, "-1"), which goes to frmMDI.ConnectObvanor.
    ''' </summary>
    Private Sub btnDisconnect_MouseLeftButtonUp(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        If bPenConnect = True Then
            RemoveHandler (CType(sender, Button).PreviewMouseDown), AddressOf btnDisconnect_PreviewMouseDown
            RemoveHandler (CType(sender, Button).MouseLeave), AddressOf btnDisconnect_MouseLeave
            RemoveHandler (CType(sender, Button).Click), AddressOf btnDisconnect_MouseLeftButtonUp
            ConnectObvanorSmartPen(False, "-1")

        End If
    End Sub
    ''' <summary>
    ''' With no port saved for any device, it falls back to a search without a port. Otherwise it
    ''' reloads the ports from the registry and connects to the saved port of the selected device. A
    ''' port that is empty or not a number also ends in a plain search inside
    ''' ConnectObvanorSmartPen.
    ''' </summary>
    Private Sub SmartPen_Connect_helper()
        If String.IsNullOrEmpty(Obvanor1Port) = True And String.IsNullOrEmpty(Obvanor2Port) = True And String.IsNullOrEmpty(ObvanorMarkerPort) = True Then
            ConnectObvanorSmartPen(False, "-1")
            Return
        End If

        CheckRegistryPen()
        Select Case m_nSelectObvanor
            Case ObvanorCheckPen.CheckPen1
                ConnectObvanorSmartPen(True, Obvanor1Port)
            Case ObvanorCheckPen.CheckPen2
                ConnectObvanorSmartPen(True, Obvanor2Port)
            Case ObvanorCheckPen.CheckMarker
                ConnectObvanorSmartPen(True, ObvanorMarkerPort)
        End Select
    End Sub
    Private Sub btnSmartPen_Checked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSmartPen1.Checked, btnSmartPen2.Checked, btnSmartMarker.Checked
        ' While a different device entry is already checked, the new check is undone and the event
        ' is marked handled, so at most one entry stays checked.
        If btnSmartPen1 IsNot CType(sender, MenuItem) And btnSmartPen1.IsChecked = True Or btnSmartPen2 IsNot CType(sender, MenuItem) And btnSmartPen2.IsChecked = True Or _
            btnSmartMarker IsNot CType(sender, MenuItem) And btnSmartMarker.IsChecked = True Then
            CType(sender, MenuItem).IsChecked = False
            e.Handled = True
            Return
        End If

        ' A new choice removes the check mark again; ChangedObvanorPenChecked sets it later.
        ' Choosing the same device a second time clears the selection, and the item stays checked.
        If SetCheckEquilpen(CType(sender, MenuItem).Name) = True Then
            CType(sender, MenuItem).IsChecked = False
        End If

    End Sub

    ''' <summary>
    ''' While a pen is connected, the entry of the current device cannot be unchecked, because it is
    ''' checked again immediately. Other entries uncheck normally.
    ''' </summary>
    Private Sub btnSmartPen_UnChecked(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSmartPen1.Unchecked, btnSmartPen2.Unchecked, btnSmartMarker.Unchecked
        If bPenConnect = True Then

            If Not CType(curbtnObject, MenuItem) Is sender Then
                Return
            End If
            sender.IsChecked = True
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' A checkable MenuItem toggles IsChecked before raising Click, so the Checked handler has
    ''' already updated m_nSelectObvanor. A connection starts only when no pen is connected and a
    ''' device is selected.
    ''' </summary>
    Private Sub btnSmartPen_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSmartPen1.Click, btnSmartPen2.Click, btnSmartMarker.Click
        If bPenConnect = True Then
            Return

        End If
        If m_nSelectObvanor <= -1 Then
            Return
        End If

        SmartPen_Connect_helper()

    End Sub
#End Region
    ''' <summary>
    ''' Checked means draw mode, so calibration mode is turned off. Unchecked turns calibration mode
    ''' on. The global flag and SetCalibMode always receive the same value.
    ''' </summary>
    Private Sub BtnPenDrawMode_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BtnPenDrawMode.Unchecked, BtnPenDrawMode.Checked
        If BtnPenDrawMode.IsChecked.GetValueOrDefault() Then
            bPenCCalibMode = False
            SetCalibMode(False)
        Else
            bPenCCalibMode = True
            SetCalibMode(True)
        End If
    End Sub


#Region "Basic Resource"
    ''' <summary>
    ''' Adds a page through frmGr.AddCurScreen and shows its title. While streaming as user type 0
    ''' in STATE_ON_ROOM_CONNECTION, the change is sent as action 97 with code 0 between a lock and
    ''' an unlock on frmMDI. The lock, the figure deselection and the progress bar at the start are
    ''' skipped while m_bStreamAckWait is set.
    ''' </summary>
    Public Sub AddNote()
        If bRunning = True Then
            Return
        End If
        bRunning = True
        ' bStreamingAction is the Integer 1 or 0. And with the Boolean below is a bitwise test: 1
        ' And True (-1) is 1, and 1 And False is 0, so the block runs only when streaming and no
        ' ack is awaited.
        Dim bStreamingAction = If((m_bStreamConnect = True AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION AndAlso frmMDI.GetUserType = 0), 1, 0)

        If bStreamingAction And m_bStreamAckWait = False Then
            m_bMarkerFirstDirection = 0
            frmMDI.LoadingProcessBarStart()
            frmMDI.frmGr.SetFigUnSelect()

            ' The byte passed to SendLockOrUnLock matches the second SendAction argument in each
            ' page action: 0 for add, 1 for delete, 2 for next and 3 for previous.
            frmMDI.SendLockOrUnLock(True, CByte(0))
            bRunning = False
        End If
        frmGr.AddCurScreen()
        SetInputTitleText()

        ' This condition is evaluated again after the page is added and does not test
        ' m_bStreamAckWait. The action message and unlock are therefore sent even while an ack is
        ' awaited.
        If (m_bStreamConnect = True AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION AndAlso frmMDI.GetUserType = 0) Then
            frmMDI.SendAction(97, 0, 1, -1)
            frmMDI.SendLockOrUnLock(False)
            frmMDI.LoadingProcessBarEnd(False)
        End If
        bRunning = False
    End Sub
    ''' <summary>
    ''' Same flow as AddNote, but the page is added at nIndex through AddCurScreen(nIndex, True,
    ''' False). bInsert chooses the code sent with action 97: 193 for an insert and 0 otherwise.
    ''' </summary>
    Public Sub AddNote(ByVal nIndex As Integer, ByVal bInsert As Boolean)
        If bRunning = True Then
            Return
        End If
        bRunning = True
        Dim bStreamingAction = If((m_bStreamConnect = True AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION AndAlso frmMDI.GetUserType = 0), 1, 0)

        If bStreamingAction And m_bStreamAckWait = False Then
            frmMDI.LoadingProcessBarStart()
            frmMDI.frmGr.SetFigUnSelect()

            frmMDI.SendLockOrUnLock(True, CByte(0))
            m_bMarkerFirstDirection = 0
        End If
        frmGr.AddCurScreen(nIndex, True, False)
        SetInputTitleText()

        If (m_bStreamConnect = True AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION AndAlso frmMDI.GetUserType = 0) Then
            If bInsert Then
                frmMDI.SendAction(97, 193, 1, -1)
            Else
                frmMDI.SendAction(97, 0, 1, -1)
            End If

            frmMDI.SendLockOrUnLock(False)
            frmMDI.LoadingProcessBarEnd(False)
        End If
        bRunning = False
    End Sub

    ''' <summary>
    ''' Clears both page number flags before frmGr.DuplicateScreen copies the current page. No
    ''' streaming message is sent for a duplicate.
    ''' </summary>
    Public Sub DuplicateNote()
        If bRunning = True Then
            Return
        End If
        bRunning = True
        bMakeWorkLeftPageNum = False
        bMakeWorkRightPageNum = False
        frmGr.DuplicateScreen()
        SetInputTitleText()
        bRunning = False
    End Sub
    ''' <summary>
    ''' In the import panel (Select_Collection.DI) with one page left, the whole imported file is
    ''' deleted through the drop box panel instead, and the method returns before taking bRunning.
    ''' </summary>
    Public Sub DelNote()
        If bRunning = True Then
            Return
        End If
        If nCurrentNotePanel = Select_Collection.DI And frmGr.BoardSave.Cnt() = 1 Then
            ConsoleWriteLine("Import. Just one page remains. should delete whole book.")
            Select Case nCurrentNotePanel
                Case Select_Collection.DI
                    m_DropboxPanel.ImportFileList.ContentsDeleteExternCall()
            End Select

            Return
        End If
        bRunning = True

        ' Deletion asks for confirmation when not streaming, or when streaming as user type 0 in
        ' state STATE_ON_ROOM_CONNECTION. Other streaming users delete without being asked.
        Dim bNetworkStreamingAction = If(m_bStreamConnect = False, 1, 0)
        Dim bPCStreamingAction = If((m_bStreamConnect = True AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION AndAlso frmMDI.GetUserType = 0), 1, 0)
        ' Integer Or is nonzero when either flag is 1, so the prompt appears when not streaming or
        ' when streaming as user type 0.
        If (bNetworkStreamingAction Or bPCStreamingAction) Then
            If frmMDI.ShowObvanorMsgBoxOkCancel(CBizCom.PSMGetString(1423)) = Windows.Forms.DialogResult.Cancel Then
                bRunning = False
                Return
            End If
        End If
        Dim bStreamingAction = If((m_bStreamConnect = True AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION AndAlso frmMDI.GetUserType = 0), 1, 0)

        If bStreamingAction And m_bStreamAckWait = False Then
            m_bMarkerFirstDirection = 0
            frmMDI.frmGr.SetFigUnSelect()
            frmMDI.SendLockOrUnLock(True, CByte(1))
        End If
        frmGr.DeleteCurScreen()
        SetInputTitleText()

        If (m_bStreamConnect = True AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION AndAlso frmMDI.GetUserType = 0) Then
            frmMDI.SendAction(97, 1, 1, -1)
            frmMDI.SendLockOrUnLock(False)

        End If
        bRunning = False
        ' The progress bar is ended on every path that reaches the delete, whether streaming or
        ' not.
        frmMDI.LoadingProcessBarEnd(False)
    End Sub

    Public Sub PrevNote()
        If bRunning = True Then
            Return
        End If
        bRunning = True
        m_bMarkerFirstDirection = 0
        ' Like the other page actions, the lock condition here checks the user type, as the
        ' SendAction below does.
        Dim bStreamingAction = If(((m_bStreamConnect = True AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION AndAlso frmMDI.GetUserType = 0)), 1, 0)

        If bStreamingAction And m_bStreamAckWait = False Then
            ' The lock and progress bar are taken only when frmGr.GetOffSet is above 0, which
            ' means a previous page exists.
            If frmGr.GetOffSet > 0 Then
                frmMDI.LoadingProcessBarStart()
                frmMDI.frmGr.SetFigUnSelect()
                frmMDI.SendLockOrUnLock(True, CByte(3))
            End If
        End If
        frmGr.GetSavedBoardPrev()
        SetInputTitleText()

        If (m_bStreamConnect = True AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION AndAlso frmMDI.GetUserType = 0) Then
            frmMDI.SendAction(97, 3, 1, -1)
            frmMDI.SendLockOrUnLock(False)
            frmMDI.LoadingProcessBarEnd(False)
        End If
        bRunning = False
    End Sub

    ''' <summary>
    ''' When a next page exists, it moves there and takes the lock only if the offset is below Cnt -
    ''' 1. At the last page it adds a new page instead, but only if the current page has figures and
    ''' the session is streaming or the collection panel is active.
    ''' </summary>
    Public Sub NextNote()
        If bRunning = True Then
            Return
        End If
        bRunning = True
        If frmGr.BoardSave.IsNext() Then
            m_bMarkerFirstDirection = 0
            Dim bStreamingAction = If((m_bStreamConnect = True AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION AndAlso frmMDI.GetUserType = 0), 1, 0)

            If bStreamingAction And m_bStreamAckWait = False Then
                If frmGr.GetOffSet < frmGr.BoardSave.Cnt - 1 Then
                    frmMDI.LoadingProcessBarStart()
                    frmMDI.frmGr.SetFigUnSelect()

                    frmMDI.SendLockOrUnLock(True, CByte(2))
                End If
            End If
            frmGr.GetSavedBoardNext()
            SetInputTitleText()

            If (m_bStreamConnect = True AndAlso frmMDI.ClientState = eNetNoteStateCollections.STATE_ON_ROOM_CONNECTION AndAlso frmMDI.GetUserType = 0) Then
                frmMDI.SendAction(97, 2, 1, -1)
                frmMDI.SendLockOrUnLock(False)
                frmMDI.LoadingProcessBarEnd(False)
            End If
        Else
            If (frmGr.GetCurrentFigureCount > 0 And (m_bStreamConnect Or nCurrentNotePanel = Select_Collection.Collection)) Then
                ' bRunning is cleared first so that AddNote's own guard lets it run.
                bRunning = False
                AddNote()
                m_bMarkerFirstDirection = 0
            End If
        End If
        bRunning = False
    End Sub


    ''' <summary>
    ''' Fills a new tag dialog through frmGr.SetTagArray and shows it modally. The call blocks until
    ''' the dialog closes.
    ''' </summary>
    Public Sub TagMode()
        Dim frmTag As New frmTagName()
        frmGr.SetTagArray(frmTag)
        frmTag.ShowDialog()

    End Sub


    Public Sub SelectAllText(ByVal tb As TextBox)
        ' Selection is queued on the dispatcher at Input priority, so it runs after the focus
        ' change that triggered it has finished processing.
        tb.Dispatcher.BeginInvoke(System.Windows.Threading.DispatcherPriority.Input, New Action(Sub() tb.SelectAll()))

    End Sub
    ''' <summary>
    ''' An empty title shows the default text in the box. A changed title is written to the
    ''' worksheet and saved with SqliteHelper by worksheet id. It is also queued with code 2 through
    ''' PushOnenoteSendArr, the preview is refreshed and the board is marked modified. The new text
    ''' then becomes the comparison base.
    ''' </summary>
    Public Sub InputTitle(ByVal sTitle As String)
        If String.IsNullOrEmpty(sTitle) Then
            SetInputTitleText(String.Empty)
        End If

        If sTitle.Equals(m_OriginalTitleText) = False Then
            Dim szTitle As String
            Dim workSheet As CWorkSheet = frmGr.GetCurrentWorkSheet()


            szTitle = sTitle
            workSheet.title = szTitle

            SqliteHelper.UpdatePageTitleByWorkSheetID(workSheet.workSheetId, sTitle)
            frmGr.PushOnenoteSendArr(workSheet.workSheetId, 2)

            frmMDI.RefreshPreview(frmGr.BoardSave.OffSet, False)
            frmGr.m_bModified = True
            m_OriginalTitleText = sTitle

        End If
    End Sub
    Public Sub SetInputTitleText()
        ' With no pages on the board, the box keeps its current text.
        If frmGr.BoardSave.Cnt > 0 Then
            SetInputTitleText(frmGr.BoardSave.GetCurrentWorkSheet().title)
        End If
    End Sub

    '=========================================================================
    ' NAME:SetInpTitleText
    ' DESCRIPTION:
    '   Set Input Title Text 
    ' INPUT:
    '   bookName:
    '=========================================================================
    Public Sub SetInputTitleText(ByVal bookName As String)
        ' Empty titles, and titles that IsNoTitleText recognises, both show string 1135 from
        ' CBizCom.
        If String.IsNullOrEmpty(bookName) Or IsNoTitleText(bookName) Then
            txtInputTitle.Text = CBizCom.PSMGetString(1135)
        Else
            txtInputTitle.Text = bookName
        End If
    End Sub
#End Region


#Region "Calls of the main window"
    ''' <summary>
    ''' Gives the current page the paper size of workArea and fits the canvas to it.
    ''' </summary>
    Private Sub SetCalibration(ByVal workArea As WorkAreaType, ByVal bResizeWorkArea As Boolean)
        ' With no pages there is no current worksheet to change, so nothing happens.
        If frmGr.BoardSave.Cnt = 0 Then
            Return
        End If
        Dim curWorkSheet As CWorkSheet = frmGr.BoardSave.GetCurrentWorkSheet()
        ' The chosen type also becomes the default through SetDefaultWorkAreaType. The page's
        ' calibration rectangle is then replaced by the rectangle GetWorkAreaRect gives for that
        ' type.
        SetDefaultWorkAreaType(workArea)
        curWorkSheet.calibrationRect = GetWorkAreaRect(workArea)
        frmGr.SetCaliWorkAreaEachPage(curWorkSheet, bResizeWorkArea, True)
        frmGr.m_bModified = True
        frmMDI.RefreshPreview(frmGr.BoardSave.OffSet, False)
    End Sub

    ''' <summary>
    ''' Pen menu: searches for a pen, or disconnects the one that is connected.
    ''' </summary>
    Public Sub ConnectObvanorSmartPen()
        ConnectObvanorSmartPen(False, "-1")
    End Sub

    ''' <summary>
    ''' With bPort the saved port sPort is tried; otherwise any pen is searched for.
    ''' </summary>
    Public Sub ConnectObvanorSmartPen(ByVal bPort As Boolean, ByVal sPort As String)
        Dim nPort As Integer
        ' A port that fails Integer.TryParse, such as an empty string, falls back to the call
        ' without a port, as does any call with bPort False.
        If bPort AndAlso Integer.TryParse(sPort, nPort) Then
            frmMDI.ConnectObvanorWithPort(nPort)
        Else
            frmMDI.ConnectObvanor()
        End If
    End Sub

    ''' <summary>
    ''' Shows the connect state of the pen on the toolbar after a connect attempt.
    ''' </summary>
    Public Sub CheckConnectObvanorPen(ByVal _parent As System.Windows.Forms.Form)
        ' The icon is updated first. Then, only when connected, the device entry is checked and
        ' its port saved for ObvanorModelCode.
        PenConnect_Change_Icon(bPenConnect)
        If bPenConnect Then
            ChangedObvanorPenChecked(ObvanorModelCode)
        End If
    End Sub

    ''' <summary>
    ''' Join button and invitation: signs in to the stream as a participant.
    ''' </summary>
    Public Sub SelectLockInvite()
        ' Returns while already streaming, so a second login is not started.
        If m_bStreamConnect Then
            Return
        End If
        frmMDI.StartStreamingLogin(Module_Network.UserType.JOINER)
    End Sub

    Public Sub DefaultNormalPage()
        ' Selecting the 100% entry lets SelectionChanged set the normal zoom state.
        ScaleWorkSpace.SelectedIndex = ZoomRate100Idx
    End Sub

    Public Sub SetStatus()
        ' frmGr.GetPageInfo must yield text of the form current/total, because SetPageInfo splits
        ' it at the slash.
        SetPageInfo(frmGr.GetPageInfo)
        SetInputTitleText()
    End Sub

    ''' <summary>
    ''' Fits the page again after the drawing area changed size.
    ''' </summary>
    Public Sub RefreshZoom()
        ' Only the two fit states are recomputed. A percentage zoom is left as it is.
        Select Case scaleState
            Case ZoomState.FITPAGE
                Select_FitPage()
            Case ZoomState.FITWIDTH
                Select_FitWidth()
        End Select
    End Sub
#End Region


#Region "Property Changed Event"
    ''' <summary>
    ''' Raised by the page index setters. The XAML bindings that use this control as DataContext
    ''' listen to it.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
#End Region

End Class
