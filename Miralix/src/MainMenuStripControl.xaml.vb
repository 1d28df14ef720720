Imports System.Windows.Controls
Imports System.Windows.Media
Imports BizCom

Partial Public Class MainMenuStripControl
    ''' <summary>
    ''' Host window reference assigned by SetOwnerHandle. Almost every handler below dereferences it
    ''' without a check, so SetOwnerHandle must run before the user can reach any menu item.
    ''' </summary>
    Private frmMDI As MDIParent1forWPF
    ''' <summary>
    ''' Drawing surface that receives the file, edit, print and capture commands. It is also
    ''' assigned only by SetOwnerHandle.
    ''' </summary>
    Private frmGr As frmGround
    ''' <summary>
    ''' Used only by the note cut/copy/paste handlers, which act on its thumbnail list rather than
    ''' on frmGr.
    ''' </summary>
    Private m_ViewPanel As ViewPanelControl
    Private m_WorkPanel As WorkPanelControl
    ''' <summary>
    ''' Public expand flags. Each one is flipped only by its own click handler (book panel, view
    ''' panel, full screen), after the matching frmMDI call has been made.
    ''' </summary>
    Public bExpandCollection As Boolean = False
    Public bExpandView As Boolean = False
    Public bExpandFullScreen As Boolean = False
    ''' <summary>
    ''' Holds the options dialog only while CallOptionDialog has it open; it is reset to Nothing
    ''' after the dialog closes. SetEvernoteCondition and SetDropboxCondition dereference it, so
    ''' they depend on that dialog being open.
    ''' </summary>
    Public m_frmOption As frmOption
    Private ObvanorLogin As ObvanorLogInBox

    Public Sub New()
        InitializeComponent()
        ' btnHost_Click has no Handles clause, so this AddHandler is its only subscription.
        ' Removing it would leave the host button without a handler.
        AddHandler btnHost.Click, AddressOf btnHost_Click
    End Sub

    ''' <summary>
    ''' Loaded can be raised again whenever the control re-enters the visual tree. Re-running
    ''' LoadToolTip does no harm because it only reassigns fonts and texts.
    ''' </summary>
    Private Sub MainMenuStripControl_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        LoadToolTip()
    End Sub

    ''' <summary>
    ''' Every item gets a font family from the locale font table and a caption from the string table
    ''' by numeric ID. Values are reassigned on each call and never cached, so calling it again
    ''' after a language change refreshes the whole menu.
    ''' </summary>
    Public Sub LoadToolTip(Optional ByVal bInit As Boolean = True)
        'File
        MainMenuFiletxt.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        ' Top-level menu captions are TextBlocks and take Text, while submenu entries are
        ' MenuItems and take Header.
        MainMenuFiletxt.Text = CBizCom.PSMGetString(1138)
        NewBookMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        NewBookMenu.Header = CBizCom.PSMGetString(1111)
        OpenMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        OpenMenu.Header = CBizCom.PSMGetString(1112)
        SaveMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        SaveMenu.Header = CBizCom.PSMGetString(1113)
        SaveAsMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        SaveAsMenu.Header = CBizCom.PSMGetString(1114)
        ImportToFileMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        ImportToFileMenu.Header = CBizCom.PSMGetString(1199)
        ExportToFileMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        ExportToFileMenu.Header = CBizCom.PSMGetString(1198)
        PrintMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        PrintMenu.Header = CBizCom.PSMGetString(1014)
        PrintPreviewMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        PrintPreviewMenu.Header = CBizCom.PSMGetString(1115)
        ExitMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        ExitMenu.Header = CBizCom.PSMGetString(1015)

        'Edit
        MainMenuEdittxt.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        MainMenuEdittxt.Text = CBizCom.PSMGetString(1013)
        UndoMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        UndoMenu.Header = CBizCom.PSMGetString(1011)
        RedoMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        RedoMenu.Header = CBizCom.PSMGetString(1012)
        CopyMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        CopyMenu.Header = CBizCom.PSMGetString(1032)
        CutMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        CutMenu.Header = CBizCom.PSMGetString(1031)
        PasteMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        PasteMenu.Header = CBizCom.PSMGetString(1033)
        DeleteMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        DeleteMenu.Header = CBizCom.PSMGetString(1034)
        AllSelectMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        AllSelectMenu.Header = CBizCom.PSMGetString(1053)
        SendBookToEmail.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        SendBookToEmail.Header = CBizCom.PSMGetString(1024)
        ConvertToText.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        ConvertToText.Header = CBizCom.PSMGetString(1231)
        BringToFrontMenuItem.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        BringToFrontMenuItem.Header = CBizCom.PSMGetString(1051)
        BringToBehindMenuItem.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        BringToBehindMenuItem.Header = CBizCom.PSMGetString(1052)

        'View
        MainMenuViewtxt.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        MainMenuViewtxt.Text = CBizCom.PSMGetString(1021)
        SearchviewMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        SearchviewMenu.Header = CBizCom.PSMGetString(1101)
        BookPanelMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        ' This always writes 1095, the caption BookPanelMenu_Click uses for the not-expanded
        ' state, whatever bExpandCollection currently holds. ViewPanelMenu below is handled the
        ' same way with 1097.
        BookPanelMenu.Header = CBizCom.PSMGetString(1095)
        ViewPanelMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        ViewPanelMenu.Header = CBizCom.PSMGetString(1097)
        ViewFullScreen.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        ViewFullScreen.Header = CBizCom.PSMGetString(1421)

        'Note
        MainMenuNotetxt.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        MainMenuNotetxt.Text = CBizCom.PSMGetString(1137)
        NewNoteMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        NewNoteMenu.Header = CBizCom.PSMGetString(1093)
        ShareMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        ShareMenu.Header = CBizCom.PSMGetString(1127)
        btnCaptureTwitter.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        btnCaptureTwitter.Header = CBizCom.PSMGetString(1026)
        ' These two capture items use the eFtAlphabetOrNoString font category instead of eFtFile.
        ' Each header joins two strings as "base [suffix]", where the shared base 1024 is the
        ' SendBookToEmail caption and the bracketed part tells the two variants apart.
        btnCaptureEmail.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtAlphabetOrNoString))
        btnCaptureEmail.Header = CBizCom.PSMGetString(1024) & " [" & CBizCom.PSMGetString(1282) & "]"
        btnCaptureEmailBook.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtAlphabetOrNoString))
        btnCaptureEmailBook.Header = CBizCom.PSMGetString(1024) & " [" & CBizCom.PSMGetString(1298) & "]"
        btnCaptureFaceBook.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        btnCaptureFaceBook.Header = CBizCom.PSMGetString(1025)
        SaveToImage.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        SaveToImage.Header = CBizCom.PSMGetString(1401)
        NoteCutMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        ' The note-level cut, copy and paste reuse the Edit menu string IDs 1031–1033, so the
        ' captions match even though the commands go to the thumbnail list.
        NoteCutMenu.Header = CBizCom.PSMGetString(1031)
        NoteCopyMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        NoteCopyMenu.Header = CBizCom.PSMGetString(1032)
        NotePasteMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        NotePasteMenu.Header = CBizCom.PSMGetString(1033)

        'Pen
        MainMenuPentxt.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        MainMenuPentxt.Text = CBizCom.PSMGetString(1403)
        PenConnectMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        PenConnectMenu.Header = CBizCom.PSMGetString(1317)
        PenCaribrationHeader.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        PenCaribrationHeader.Text = CBizCom.PSMGetString(1251)
        ' The paper-size items get only a font here. No caption is assigned, so they keep the text
        ' they already have.
        letter.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtAlphabetOrNoString))
        A4.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtAlphabetOrNoString))
        A5.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtAlphabetOrNoString))
        B5.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtAlphabetOrNoString))
        B6.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtAlphabetOrNoString))
        ManualText.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        ManualText.Text = CBizCom.PSMGetString(1196)

        'Help
        MainMenuHelptxt.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        MainMenuHelptxt.Text = CBizCom.PSMGetString(1041)
        UpdateMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        UpdateMenu.Header = CBizCom.PSMGetString(1102)
        HelpMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        HelpMenu.Header = CBizCom.PSMGetString(1136)
        InfoMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        InfoMenu.Header = CBizCom.PSMGetString(1022)
        HelpPageMenu.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        HelpPageMenu.Header = CBizCom.PSMGetString(1333)


        ' Tutorial items get captions but no font assignment, so they keep their default font.
        TutorialMenu.Header = CBizCom.PSMGetString(1551)
        TutorialWelcome.Header = CBizCom.PSMGetString(1428)
        TutorialSM.Header = CBizCom.PSMGetString(1554)
        TutorialSP.Header = CBizCom.PSMGetString(1552)
        TutorialSP2.Header = CBizCom.PSMGetString(1553)

        'SubMenu
        btnDropboxSync.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        ' These single-line sync tooltips are overwritten further down by DropboxTooltip and
        ' EvernoteTooltip, which add an account line.
        btnDropboxSync.ToolTip = CBizCom.PSMGetString(1152)
        btnEvernoteSync.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        btnEvernoteSync.ToolTip = CBizCom.PSMGetString(1153)

        btnSearch.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        btnSearch.ToolTip = CBizCom.PSMGetString(1132)
        btnOption.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        btnOption.ToolTip = CBizCom.PSMGetString(1022)
        btnFullScreen.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
        btnFullScreen.ToolTip = CBizCom.PSMGetString(1421)
        ' The host and join buttons get tooltips only; their fonts are left unchanged.
        btnHost.ToolTip = CBizCom.PSMGetString(1274)
        btnJoin.ToolTip = CBizCom.PSMGetString(1276)


        ' These calls must come after the plain sync tooltips above. If they ran earlier, the
        ' account line they add would be overwritten.
        OnenoteTooltip()
        EvernoteTooltip()
        DropboxTooltip()

        ' All four loading-state buttons share the same two-line tooltip: the service label, then
        ' string 1315.
        btnOnenoteLoading.ToolTip = CBizCom.PSMGetString(1154) & vbCrLf & CBizCom.PSMGetString(1315)
        btnOnenoteLoading1.ToolTip = CBizCom.PSMGetString(1154) & vbCrLf & CBizCom.PSMGetString(1315)
        btnOnenoteLoading2.ToolTip = CBizCom.PSMGetString(1154) & vbCrLf & CBizCom.PSMGetString(1315)
        btnOnenoteLoading3.ToolTip = CBizCom.PSMGetString(1154) & vbCrLf & CBizCom.PSMGetString(1315)
    End Sub
    ''' <summary>
    ''' Builds a two-line tooltip from the global login flag: the service label, then the signed-in
    ''' user name, or string 1418 when not logged in.
    ''' </summary>
    Public Sub OnenoteTooltip()
        If bOnenoteLogin Then
            btnOnenoteSync.ToolTip = CBizCom.PSMGetString(1154) + vbCrLf + g_OneNoteUsrName
        Else
            btnOnenoteSync.ToolTip = CBizCom.PSMGetString(1154) + vbCrLf + CBizCom.PSMGetString(1418)
        End If
    End Sub

    ''' <summary>
    ''' Reads its login state and user name from EvernoteNewApi. CallOptionDialog calls it on every
    ''' exit path except restart, so changes made in the options dialog show up in the tooltip.
    ''' </summary>
    Public Sub EvernoteTooltip()
        If EvernoteNewApi.bEvernoteLogin Then
            btnEvernoteSync.ToolTip = CBizCom.PSMGetString(1153) & vbCrLf & EvernoteNewApi.g_EverNoteUsrName
        Else
            btnEvernoteSync.ToolTip = CBizCom.PSMGetString(1153) & vbCrLf & CBizCom.PSMGetString(1418)
        End If
    End Sub

    ''' <summary>
    ''' Same two-line pattern, driven by the global Dropbox login flag. SetDropboxCondition calls it
    ''' and marshals the call onto frmMDI's thread when needed.
    ''' </summary>
    Public Sub DropboxTooltip()
        If bDropboxLogin Then
            btnDropboxSync.ToolTip = CBizCom.PSMGetString(1152) & vbCrLf & g_DropboxUsrName
        Else
            btnDropboxSync.ToolTip = CBizCom.PSMGetString(1152) & vbCrLf & CBizCom.PSMGetString(1418)
        End If
    End Sub

    ''' <summary>
    ''' Despite the hWnd parameter names, these are object references, not window handles. They are
    ''' stored in the order host window, drawing surface, view panel, work panel.
    ''' </summary>
    Public Sub SetOwnerHandle(ByVal hWnd1 As MDIParent1forWPF, ByVal hWnd2 As frmGround, ByVal hWnd3 As ViewPanelControl, ByVal hWnd4 As WorkPanelControl)
        frmMDI = hWnd1
        frmGr = hWnd2
        m_ViewPanel = hWnd3
        m_WorkPanel = hWnd4
    End Sub
    Private Sub MainMenuStripControl_IsEnabledChanged(ByVal sender As System.Object, ByVal e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.IsEnabledChanged
    End Sub
    Private Sub NewBookMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles NewBookMenu.Click
        frmMDI.NewFileSelect(False)
    End Sub

    ''' <summary>
    ''' OpenAll handles the file choice. Only when it returns True is m_szOPenFileName read, and
    ''' Save As is enabled before the file is handed to a panel-specific opener.
    ''' </summary>
    Private Sub OpenMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles OpenMenu.Click

        ' File Open

        If frmGr.OpenAll Then
            SaveAsMenu_Enabled(True)

            ' The panel selected in nCurrentNotePanel decides which frmMDI opener gets the path. A
            ' value other than these three cases passes the file to no opener.
            Select Case nCurrentNotePanel
                Case Select_Collection.Collection
                    frmMDI.OpenFileSelect(frmGr.m_szOPenFileName)
                Case Select_Collection.DI
                    frmMDI.OpenDIFileSelect(frmGr.m_szOPenFileName)
                Case Select_Collection.BroadCast
                    frmMDI.OpenBroadCastFileSelect(frmGr.m_szOPenFileName)
            End Select


        End If

    End Sub

    ''' <summary>
    ''' Pending changes are saved first. The preview refresh happens only after CheckModifySave
    ''' returns.
    ''' </summary>
    Private Sub SaveMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles SaveMenu.Click
        frmGr.CheckModifySave(True)
        frmMDI.RefreshPreview()
    End Sub

    Private Sub SaveAsMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles SaveAsMenu.Click
        ' Save As needs a file that is already open. With an empty or Nothing name the dialog is
        ' never shown.
        If String.IsNullOrEmpty(frmGr.m_szOPenFileName) Then
            Exit Sub
        End If
        SaveFileAs()
    End Sub

    Private Sub ExportToFileMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ExportToFileMenu.Click
        frmGr.SaveFileDialogFunction(True)
    End Sub

    ''' <summary>
    ''' Import is gated on the streaming state. Connected as a plain User, it proceeds only when
    ''' m_bStreamUnLock is True. Connected with any other user type, the Else branch never blocks,
    ''' because m_bStreamConnect is True. Not connected, it is blocked only on the BroadCast panel.
    ''' </summary>
    Private Sub ImportToFileMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ImportToFileMenu.Click
        If m_bStreamConnect AndAlso frmMDI.GetUserType = CConfirm.TypeUser.User Then
            If m_bStreamUnLock = False Then
                Exit Sub
            End If
        Else
            If m_bStreamConnect = False AndAlso nCurrentNotePanel = Select_Collection.BroadCast Then
                Exit Sub
            End If
        End If
        frmGr.OpenFileDialogFunction()
    End Sub

    Private Sub PrintMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles PrintMenu.Click
        frmGr.PrintScreen()
    End Sub

    Private Sub PrintPreviewMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles PrintPreviewMenu.Click
        frmGr.PrintPreview()
    End Sub

    Private Sub ExitMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ExitMenu.Click
        frmGr.AppExit()
    End Sub

    ''' <summary>
    ''' Runs before the Edit menu opens so its items reflect the current selection. SetEditMenuCheck
    ''' fills nine ByRef flags positionally, in the order cut, copy, delete, paste, select-all,
    ''' undo, redo, e-mail, convert, so the argument order matters. Only the cut and paste flags are
    ''' applied here; Undo/Redo state is set separately by Set_UndoAndRedo.
    ''' </summary>
    Private Sub MainMenuEdit_PreviewMouseLeftButtonDown(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs) Handles MainMenuEdit.PreviewMouseLeftButtonDown
        Dim tempUndoEnable As Boolean
        Dim tempRedoEnable As Boolean
        Dim tempCutEnable As Boolean
        Dim tempCopyEnable As Boolean
        Dim tempPasteEnable As Boolean
        Dim tempDeleteEnable As Boolean
        Dim tempSelectAllEnable As Boolean
        Dim tempSendEmail As Boolean
        Dim tempConverToTextEnable As Boolean

        frmGr.SetEditMenuCheck(tempCutEnable, tempCopyEnable, tempDeleteEnable, tempPasteEnable, tempSelectAllEnable, _
                               tempUndoEnable, tempRedoEnable, tempSendEmail, tempConverToTextEnable)

        ' The cut flag alone drives the whole figure group, including copy, delete, select all,
        ' convert to text and both z-order items.
        If tempCutEnable = True Then
            Set_FigureMenuEnabled(True)
        Else
            Set_FigureMenuEnabled(False)
        End If
        If tempPasteEnable = True Then
            Set_EditPasteMenuEnabled(True)
        Else
            Set_EditPasteMenuEnabled(False)
        End If
    End Sub

    Private Sub UndoMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles UndoMenu.Click
        frmGr.setUndo()
    End Sub

    Private Sub RedoMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles RedoMenu.Click
        frmGr.setRedo()
    End Sub

    Private Sub CutMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles CutMenu.Click
        frmGr.DoCutEvent()
    End Sub

    Private Sub CopyMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles CopyMenu.Click
        frmGr.DoCopyEvent()
    End Sub

    Private Sub PasteMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles PasteMenu.Click
        frmGr.DoPasteEvent()
    End Sub

    Private Sub DeleteMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles DeleteMenu.Click
        frmGr.DoDeleteEvent()
    End Sub

    Private Sub AllSelectMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles AllSelectMenu.Click
        frmGr.SelectAllFigure()
    End Sub

    Private Sub SendBookToEmail_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles SendBookToEmail.Click
        frmGr.SendToEmail(True)
    End Sub

    Private Sub ConvertToText_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ConvertToText.Click
        Dim tempText As String = String.Empty
        Dim tempRectF As RectangleF = RectangleF.Empty
        ' GetTranslateText fills the text and its rectangle through ByRef arguments. The text
        ' figure is created only when it returns True; otherwise nothing changes.
        If frmGr.GetTranslateText(tempText, tempRectF, True) Then
            frmGr.TransTextToMake(tempText, tempRectF)
        End If
    End Sub

    Private Sub BringToFrontMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BringToFrontMenuItem.Click
        ' The front item passes 1 and the behind item passes 2. These are the only two values this
        ' control sends to SetFigZOrder.
        frmGr.SetFigZOrder(1)
    End Sub

    Private Sub BringToBehindMenuItem_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BringToBehindMenuItem.Click
        frmGr.SetFigZOrder(2)
    End Sub

    ' View
    Private Sub SearchviewMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles SearchviewMenu.Click
        ' Saves pending changes before the modal search dialog opens. SearchMode below does the
        ' same thing for the toolbar button.
        frmGr.CheckModifySave(True)
        Dim pop As New frmSearch
        pop.frmMDI = frmMDI
        pop.ShowDialog()
    End Sub

    Private Sub BookPanelMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BookPanelMenu.Click
        ' Full screen is left first: ViewFullScreen_Click flips bExpandFullScreen back to False
        ' before the panel is toggled.
        If bExpandFullScreen = True Then
            ViewFullScreen_Click(Nothing, Nothing)
        End If

        ' The caption is chosen from the state before the toggle. Starting from False, the header
        ' becomes 1094 and the flag becomes True; a second click sets 1095 and the flag returns to
        ' False.
        If bExpandCollection = True Then
            BookPanelMenu.Header = CBizCom.PSMGetString(1095)
        Else
            BookPanelMenu.Header = CBizCom.PSMGetString(1094)
        End If
        frmMDI.NoteExpand()
        bExpandCollection = Not bExpandCollection
    End Sub

    Private Sub ViewPanelMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ViewPanelMenu.Click
        ' Panel layout changes are ignored while a drag on the drawing surface is in progress.
        If frmMDI.frmGr.m_bDrag = True Then Exit Sub

        If bExpandFullScreen = True Then
            ViewFullScreen_Click(Nothing, Nothing)
        End If

        If bExpandView = True Then
            ViewPanelMenu.Header = CBizCom.PSMGetString(1097)
        Else
            ViewPanelMenu.Header = CBizCom.PSMGetString(1096)
        End If
        frmMDI.ViewExpand()

        bExpandView = Not bExpandView
    End Sub

    ''' <summary>
    ''' One handler serves both the menu item and the toolbar button, and the panel handlers call it
    ''' with Nothing arguments, which it never reads. The Static lock persists across calls, so a
    ''' call arriving while frmMDI.ViewFullScreen is still running returns immediately.
    ''' </summary>
    Private Sub ViewFullScreen_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles ViewFullScreen.Click, btnFullScreen.Click
        Static bFullScreenLock As Boolean = False
        If bFullScreenLock = True Then Exit Sub
        If frmMDI.frmGr.m_bDrag = True Then Exit Sub
        bFullScreenLock = True
        ' The flag is flipped before the call so that frmMDI receives the new state. Starting from
        ' False, the call gets True.
        bExpandFullScreen = Not bExpandFullScreen
        frmMDI.ViewFullScreen(bExpandFullScreen)
        bFullScreenLock = False
    End Sub

    'Note
    Private Sub NewNoteMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles NewNoteMenu.Click
        frmMDI.AddNote()
    End Sub

    Private Sub btnCaptureTwitter_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnCaptureTwitter.Click
        frmGr.SendToTwitter()
    End Sub

    Private Sub btnCaptureEmail_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnCaptureEmail.Click
        frmGr.SendToEmail(True)
    End Sub

    Private Sub btnCaptureEmailBook_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnCaptureEmailBook.Click
        frmGr.SendToEmail(False)
    End Sub

    Private Sub btnCaptureFaceBook_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnCaptureFaceBook.Click
        frmGr.SendToFaceBook()
    End Sub

    Private Sub SaveToImage_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles SaveToImage.Click
        frmGr.SaveImgFileCurPage()
    End Sub

    Private Sub NoteCutMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles NoteCutMenu.Click
        ' Note-level clipboard commands go to the view panel's thumbnail list, so they act on
        ' whole notes rather than on figures on the page.
        m_ViewPanel.ThumnailsListControl1.DoCutNote()
    End Sub

    Private Sub NoteCopyMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles NoteCopyMenu.Click
        m_ViewPanel.ThumnailsListControl1.DoCopyNote()
    End Sub

    Private Sub NotePasteMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles NotePasteMenu.Click
        m_ViewPanel.ThumnailsListControl1.DoPasteNote(False)
    End Sub

    'Pen
    Private Sub PenConnectMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles PenConnectMenu.Click
        Call frmMDI.ConnectObvanorSmartPen()
    End Sub

    ''' <summary>
    ''' Evaluated each time the calibration submenu opens, so the Manual item follows the current
    ''' global pen-connection flag.
    ''' </summary>
    Private Sub PenCaribrationMenu_MenuItemPopup(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles PenCaribrationMenu.SubmenuOpened
        If bPenConnect = True Then
            Manual.IsEnabled = True
        Else
            Manual.IsEnabled = False
        End If
    End Sub

    ''' <summary>
    ''' Every size item passes bOwnerEvent True, which forwards the choice to frmMDI and records it
    ''' as the default. The check marks themselves are set later, when the choice is reported back
    ''' through the False path.
    ''' </summary>
    Private Sub letter_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles letter.Click
        Call SetCaliWorkAreaChecked(WorkAreaType.SIZE_LETTER, True)
    End Sub

    Private Sub A4_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles A4.Click
        Call SetCaliWorkAreaChecked(WorkAreaType.SIZE_A4, True)
    End Sub

    Private Sub A5_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles A5.Click
        Call SetCaliWorkAreaChecked(WorkAreaType.SIZE_A5, True)
    End Sub

    Private Sub B5_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles B5.Click
        Call SetCaliWorkAreaChecked(WorkAreaType.SIZE_B5, True)
    End Sub

    Private Sub B6_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles B6.Click
        Call SetCaliWorkAreaChecked(WorkAreaType.SIZE_B6, True)
    End Sub

    Private Sub FT_6X4_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles FT_6X4.Click
        Call SetCaliWorkAreaChecked(WorkAreaType.SIZE_6X4, True)
    End Sub

    Private Sub FT_6X5_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles FT_6X5.Click
        Call SetCaliWorkAreaChecked(WorkAreaType.SIZE_6X5, True)
    End Sub

    Private Sub FT_8X4_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles FT_8X4.Click
        Call SetCaliWorkAreaChecked(WorkAreaType.SIZE_8X4, True)
    End Sub

    Private Sub FT_8X5_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles FT_8X5.Click
        Call SetCaliWorkAreaChecked(WorkAreaType.SIZE_8X5, True)
    End Sub

    Private Sub FLIP_7X10_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles FLIP_7X10.Click
        Call SetCaliWorkAreaChecked(WorkAreaType.SIZE_7X10, True)
    End Sub

    Private Sub Manual_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Manual.Click
        Call SetCaliWorkAreaChecked(WorkAreaType.SIZE_MANUAL, True)
    End Sub


    Private Sub TFT_3X5_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles TFT_3X5.Click
        Call SetCaliWorkAreaChecked(WorkAreaType.SMARTBOARD_TAIL_3X5, True)
    End Sub

    Private Sub TFT_3X6_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles TFT_3X6.Click
        Call SetCaliWorkAreaChecked(WorkAreaType.SMARTBOARD_TAIL_3X6, True)
    End Sub

    Private Sub TFT_4X6_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles TFT_4X6.Click
        Call SetCaliWorkAreaChecked(WorkAreaType.SMARTBOARD_TAIL_4X6, True)
    End Sub

    Private Sub BFT_3X5_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BFT_3X5.Click
        Call SetCaliWorkAreaChecked(WorkAreaType.SMARTBOARD_BODY_3X5, True)
    End Sub

    Private Sub BFT_3X6_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BFT_3X6.Click
        Call SetCaliWorkAreaChecked(WorkAreaType.SMARTBOARD_BODY_3X6, True)
    End Sub

    Private Sub BFT_4X6_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles BFT_4X6.Click
        Call SetCaliWorkAreaChecked(WorkAreaType.SMARTBOARD_BODY_4X6, True)
    End Sub

    Private Sub UpdateMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles UpdateMenu.Click
        SelectUpdateMenu()
    End Sub

    Private Sub HelpMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles HelpMenu.Click
        ' Process.Start with an address string hands it to the shell, which opens it in the
        ' default browser.
        System.Diagnostics.Process.Start("http://www.notepen.example")
    End Sub

    Private Sub InfoMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles InfoMenu.Click
        ' The Info menu and the options button both open the options dialog with an empty caller,
        ' so no particular page is requested.
        CallOptionDialog("")
    End Sub

    Private Sub HelpPageMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles HelpPageMenu.Click
        System.Diagnostics.Process.Start("http://www.notepen.example/guide/home/")
    End Sub

    Private Sub btnHost_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' Hosting is refused while a stream is already connected. Otherwise pending changes are
        ' saved before the owner login starts.
        If m_bStreamConnect Then
            Exit Sub
        End If
        frmGr.CheckModifySave(True)
        frmMDI.StartStreamingLogin(Module_Network.UserType.OWNER)
    End Sub

    Private Sub btnJoin_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnJoin.Click
        ' Joining follows the same rule as hosting: no-op while connected, save first otherwise.
        If m_bStreamConnect Then
            Exit Sub
        End If
        frmGr.CheckModifySave(True)
        frmMDI.JoinInviteStreaming()
    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSearch.Click
        SearchMode()
    End Sub

    Private Sub btnOption_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnOption.Click
        CallOptionDialog("")
    End Sub

    Private Sub btnEvernoteSync_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnEvernoteSync.Click
        SetEvernoteSync()
    End Sub

    Private Sub btnDropboxSync_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnDropboxSync.Click
        SetDropBoxSync()
    End Sub
    Private Sub btnOnenoteSync_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnOnenoteSync.Click
        SetOnenoteSync()
    End Sub

    ''' <summary>
    ''' Hides every calibration item, then shows only the ones that fit the model and station
    ''' position. Manual is never touched here, and FLIP_7X10 is never made visible by this method.
    ''' </summary>
    Public Sub CalibrationVisibleChange(ByVal nObvanorModel As Integer, ByVal nStationPosition As Integer)

        If nObvanorModel = CBizCom.OBVANOR_MODEL_SMARTMAKER Then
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

            ' LEFT and RIGHT show the same four FT sizes, TOP shows the three TFT items, and
            ' BOTTOM shows the three BFT items. For example, SMARTMAKER at TOP leaves only
            ' TFT_3X5, TFT_3X6 and TFT_4X6 visible. A position matching no case leaves all size
            ' items hidden.
            Select Case nStationPosition
                Case StationPosition.LEFT
                    FT_6X4.Visibility = Windows.Visibility.Visible
                    FT_6X5.Visibility = Windows.Visibility.Visible
                    FT_8X4.Visibility = Windows.Visibility.Visible
                    FT_8X5.Visibility = Windows.Visibility.Visible
                Case StationPosition.RIGHT
                    FT_6X4.Visibility = Windows.Visibility.Visible
                    FT_6X5.Visibility = Windows.Visibility.Visible
                    FT_8X4.Visibility = Windows.Visibility.Visible
                    FT_8X5.Visibility = Windows.Visibility.Visible
                Case StationPosition.TOP
                    TFT_3X5.Visibility = Windows.Visibility.Visible
                    TFT_3X6.Visibility = Windows.Visibility.Visible
                    TFT_4X6.Visibility = Windows.Visibility.Visible
                Case StationPosition.BOTTOM
                    BFT_3X5.Visibility = Windows.Visibility.Visible
                    BFT_3X6.Visibility = Windows.Visibility.Visible
                    BFT_4X6.Visibility = Windows.Visibility.Visible
            End Select
            PenCaribrationHeader.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
            PenCaribrationHeader.Text = CBizCom.PSMGetString(1378) '2D Model
        Else
            ' Any other model shows only the five paper sizes and restores the default calibration
            ' header caption.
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
            PenCaribrationHeader.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(TypeLocaleFont.eFtFile))
            PenCaribrationHeader.Text = CBizCom.PSMGetString(1251)
        End If
    End Sub


    ''' <summary>
    ''' Works in two modes. With bOwnerEvent True, a user choice is forwarded to frmMDI and saved as
    ''' the default. With False, a reported work area is only reflected in the check marks. If
    ''' frmMDI is Nothing the drag check is skipped.
    ''' </summary>
    Public Sub SetCaliWorkAreaChecked(ByVal workArea As Integer, ByVal bOwnerEvent As Boolean)
        If Not frmMDI Is Nothing Then
            If frmMDI.frmGr.m_bDrag = True Then Exit Sub
        End If

        If bOwnerEvent Then
            ' VB's And evaluates both sides, which is harmless with two Booleans. Choosing Manual
            ' with no pen connected clears that item's check, but the choice is still forwarded
            ' and saved.
            If workArea = WorkAreaType.SIZE_MANUAL And bPenConnect = False Then
                Manual.IsChecked = False
            End If
            frmMDI.SetCaliWorkAreaChecked(workArea)
            SetDefaultWorkAreaType(workArea)
        Else
            ' Every size item is cleared before one is checked, so at most one is ever checked. A
            ' workArea matching no case leaves all of them unchecked.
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

            TFT_3X5.IsChecked = False
            TFT_3X6.IsChecked = False
            TFT_4X6.IsChecked = False
            BFT_3X5.IsChecked = False
            BFT_3X6.IsChecked = False
            BFT_4X6.IsChecked = False

            Select Case workArea
                Case WorkAreaType.SIZE_LETTER
                    letter.IsChecked = True
                Case WorkAreaType.SIZE_A4
                    A4.IsChecked = True
                Case WorkAreaType.SIZE_A5
                    A5.IsChecked = True
                Case WorkAreaType.SIZE_B5
                    B5.IsChecked = True
                Case WorkAreaType.SIZE_B6
                    B6.IsChecked = True
                Case WorkAreaType.SIZE_6X4
                    FT_6X4.IsChecked = True
                Case WorkAreaType.SIZE_6X5
                    FT_6X5.IsChecked = True
                Case WorkAreaType.SIZE_8X4
                    FT_8X4.IsChecked = True
                Case WorkAreaType.SIZE_7X10
                    FLIP_7X10.IsChecked = True
                Case WorkAreaType.SIZE_8X5
                    FT_8X5.IsChecked = True
                Case WorkAreaType.SIZE_MANUAL
                    Manual.IsChecked = True
                Case WorkAreaType.SMARTBOARD_TAIL_3X5
                    TFT_3X5.IsChecked = True
                Case WorkAreaType.SMARTBOARD_TAIL_3X6
                    TFT_3X6.IsChecked = True
                Case WorkAreaType.SMARTBOARD_TAIL_4X6
                    TFT_4X6.IsChecked = True
                Case WorkAreaType.SMARTBOARD_BODY_3X5
                    BFT_3X5.IsChecked = True
                Case WorkAreaType.SMARTBOARD_BODY_3X6
                    BFT_3X6.IsChecked = True
                Case WorkAreaType.SMARTBOARD_BODY_4X6
                    BFT_4X6.IsChecked = True
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The suggested name comes from the window title. When it contains ".lol2", the fixed title
    ''' prefix and the extension are removed, so "&lt;prefix&gt;Lecture.lol2" becomes "Lecture".
    ''' Otherwise the whole title is offered. String 1114 is also the Save As menu caption.
    ''' </summary>
    Public Sub SaveFileAs()
        Dim newFile As dropboxFileName = New dropboxFileName(1114, frmMDI)
        If frmMDI.Text.IndexOf(".lol2") <> -1 Then
            newFile.m_szDefaultName = frmMDI.Text.Replace("Miralix - ", "").Replace(".lol2", "")
        Else
            newFile.m_szDefaultName = frmMDI.Text
        End If

        If newFile.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' CheckFileNameToChange may return a different name. Only its file-name part is kept
            ' and rejoined to DEFAULT_PATH, so the copy always lands in DEFAULT_PATH. The book
            ' name stays the one typed in the dialog even if the file name changed.
            frmGr.m_szOPenFileName = String.Format("{0}\{1}", CBizCom.DEFAULT_PATH, newFile.GetBookname)
            Dim szFileName As String = CheckFileNameToChange(frmGr.m_szOPenFileName, True, String.Empty)
            Dim szFile As String = String.Format("{0}\{1}", CBizCom.DEFAULT_PATH, System.IO.Path.GetFileName(szFileName))
            frmGr.m_szOPenFileName = szFile
            Dim szBookName As String = newFile.GetBookname
            ' The copy is a book of its own: its name and a new book ID keep its rows apart from
            ' the original's, as BroadCast_CopyPage does.
            frmGr.BoardSave.bookName = szBookName
            frmGr.BoardSave.bookId = RandomID()
            frmGr.SaveFile(szFile, szBookName, True)
            ' The new file is added to the file view only after SaveFile has run.
            frmMDI.AddFileViewItem(szFile, szBookName)
        End If


    End Sub

    ''' <summary>
    ''' Returns immediately while frmGr's load timer flag is set. The version text is fetched with a
    ''' 3000 ms timeout through the configured proxy, from a URL read from network settings with a
    ''' built-in fallback.
    ''' </summary>
    Public Sub SelectUpdateMenu()
        If Not frmGr Is Nothing Then
            If frmGr.bLoadTimer = True Then
                Exit Sub
            End If
        End If

        Dim strUrlData As String = String.Empty
        ' Any network or read failure is swallowed; strUrlData keeps the value it had before the
        ' Try and the update dialog is still built.
        Try
            Dim url As String = GetNetworkSetting("UpdateVersionUrl", "http://www.pen-vendor.example/notes/win/version.html")
            Dim req As System.Net.HttpWebRequest = System.Net.WebRequest.Create(url)
            req.Timeout = 3000
            SetProxy(req)
            Using response As System.Net.HttpWebResponse = req.GetResponse()
                Using sr As System.IO.StreamReader = New System.IO.StreamReader(response.GetResponseStream())
                    strUrlData = sr.ReadToEnd
                End Using
            End Using
        Catch ex As Exception
        End Try
        Dim rect As Rectangle = CBizCom.GetWorkingMonitorRect
        Dim cPanVer As New version(strUrlData)
        ' The dialog is centred on the working monitor: x = width/2 + left − dialogWidth/2. For a
        ' monitor at X 0 that is 1920 wide and a 400-wide dialog, x = 960 − 200 = 760.
        cPanVer.Location = New System.Drawing.Point(rect.Width / 2 + rect.Location.X - cPanVer.Width / 2, rect.Height / 2 + rect.Location.Y - cPanVer.Height / 2)
        With cPanVer
            .m_bCheckVersion = frmMDI.m_bCheckVersion
            Dim loadFrm As frmloading = Nothing
            ' When CompareVersion is True, the dialog appears only if m_bCheckVersion is False.
            ' Otherwise it appears only while frmMDI.m_bInit is False. Pressing OK in either case
            ' creates the download form.
            If .CompareVersion Then
                If .m_bCheckVersion = False Then
                    If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        loadFrm = New frmloading()
                    End If
                End If
            Else
                If frmMDI.m_bInit = False Then
                    If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        loadFrm = New frmloading()
                    End If
                End If

            End If
            ' m_bCheckVersion is copied into the dialog before it is shown and copied back
            ' afterwards, so a change made in the dialog persists on frmMDI.
            frmMDI.m_bCheckVersion = .m_bCheckVersion
            .Dispose()
            If Not loadFrm Is Nothing Then
                ' The loading form returns a nullable result. GetValueOrDefault treats Nothing as
                ' False, so only an explicit True starts the installer.
                Dim result As Nullable(Of Boolean) = loadFrm.ShowDialog()
                If result.GetValueOrDefault Then
                    UpdateStart(loadFrm.fileFullPath)
                End If
                loadFrm = Nothing
                Call GC.Collect()
            End If
        End With
    End Sub

    ''' <summary>
    ''' The sync lists and properties are persisted first because the process ends once the
    ''' installer starts. The "runas" verb requests elevation and works only with UseShellExecute
    ''' True. The working directory is set to the installer's own folder.
    ''' </summary>
    Private Sub UpdateStart(ByVal filefullpath As String)
        SqliteHelper.InsertSyncListDataTable(SyncList)
        SqliteHelper.InsertEverSyncListDataTable(EverSyncList)
        frmMDI.SaveProperty()
        Dim oProcessStartInfo As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo()
        oProcessStartInfo.UseShellExecute = True
        oProcessStartInfo.Verb = "runas"
        oProcessStartInfo.WorkingDirectory = IO.Path.GetDirectoryName(filefullpath)
        oProcessStartInfo.FileName = filefullpath
        Try
            ' Environment.Exit runs only if Start does not throw. If the launch fails, for example
            ' when elevation is declined, the exception is swallowed and the application keeps
            ' running.
            System.Diagnostics.Process.Start(oProcessStartInfo)
            Environment.Exit(0)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SetEvernoteSync()
        ' When logged in, pending edits and thumbnail titles are saved before the sync selection
        ' is reloaded. EverSyncList is refilled only on Success, but the loading progress starts
        ' either way. When not logged in, the options dialog opens with "EVERNOTE" as caller.
        If EvernoteNewApi.bEvernoteLogin Then
            frmMDI.frmGr.CheckModifySave(True)
            frmMDI.ViewPanelControl1.ThumnailsListControl1.SaveThumbnailsTitleChange(0)
            If EvernoteSyncSelect_RegLoad(False) = CDropBox.DeviceResult.Success Then
                GetFileList(EverSyncList)
            End If
            frmGr.EvernoteLoadingProcessBarStart()



        Else
            Call CallOptionDialog("EVERNOTE")
        End If

    End Sub

    ''' <summary>
    ''' Dereferences m_frmOption, so it is valid only while CallOptionDialog has the options dialog
    ''' open.
    ''' </summary>
    Public Sub SetEvernoteCondition()
        m_frmOption.SetEvernoteCondition(False)


    End Sub
    Private Sub SetOnenoteSync()
        ' Same flow as the Evernote sync, but no local file list is built before loading starts.
        If bOnenoteLogin Then
            frmMDI.frmGr.CheckModifySave(True)
            frmMDI.ViewPanelControl1.ThumnailsListControl1.SaveThumbnailsTitleChange(0)
            frmGr.OnenoteLoadingProcessBarStart()
        Else
            Call CallOptionDialog("ONENOTE")
        End If
    End Sub

    Private Sub SetDropBoxSync()
        ' Polls every 100 ms until bStartDrop clears, blocking the calling thread for the whole
        ' wait.
        While bStartDrop
            Threading.Thread.Sleep(100)
        End While
        ' bSyncState keeps a second sync from starting. It is set before any work, and is reset
        ' here only when Dropbox is not configured; the sync path leaves it True.
        If bSyncState = False Then
            bSyncState = True
            frmGr.CheckModifySave(True)
            frmMDI.ViewPanelControl1.ThumnailsListControl1.SaveThumbnailsTitleChange(0)
            If frmMDI.m_bDropBox Then
                ' Pages are closed before the registry selection is reloaded and SyncList is
                ' refilled with the local .lol2 names.
                frmGr.CloseAllPage(False)
                If DropboxSyncSelect_RegLoad() = CDropBox.DeviceResult.Success Then
                    GetFileList(SyncList)
                End If
                frmMDI.DropboxLoadingStart()
            Else
                Call CallOptionDialog("DROPBOX")
                bSyncState = False
            End If
        End If
    End Sub

    Public Sub SetDropboxCondition()
        m_frmOption.SetDropboxCondition(False)
        ' The tooltip update is marshalled onto frmMDI's thread when the caller is on another
        ' thread. The option-dialog call just before it still runs on the calling thread.
        If frmMDI.InvokeRequired Then
            frmMDI.Invoke(New MethodInvoker(Sub() DropboxTooltip()))
        Else
            DropboxTooltip()
        End If
    End Sub

    Public Sub Set_UndoAndRedo()
        ' Both undo and redo are disabled while streaming, whatever the worksheet history holds.
        If m_bStreamConnect Then
            UndoMenu.IsEnabled = False
            RedoMenu.IsEnabled = False
            Exit Sub
        End If

        ' With no worksheets, the menus keep their previous state. Otherwise the current sheet's
        ' Cnt and Offset decide: Cnt ≤ 1 disables both, Offset 0 enables only Redo, and Offset
        ' Cnt−1 enables only Undo. For example, Cnt 5 with Offset 2 enables both.
        If frmGr.BoardSave.Cnt > 0 Then
            Dim cWorkSheet As CWorkSheet = frmGr.BoardSave.GetCurrentWorkSheet
            If cWorkSheet.Cnt <= 1 Then
                UndoMenu.IsEnabled = False
                RedoMenu.IsEnabled = False
            Else
                If cWorkSheet.Offset = 0 Then
                    UndoMenu.IsEnabled = False
                    RedoMenu.IsEnabled = True
                ElseIf cWorkSheet.Offset = cWorkSheet.Cnt - 1 Then
                    UndoMenu.IsEnabled = True
                    RedoMenu.IsEnabled = False
                Else
                    UndoMenu.IsEnabled = True
                    RedoMenu.IsEnabled = True
                End If
            End If
        End If

    End Sub

    Public Sub Set_PenCalibMenuEnabled(ByVal bEnabled As Boolean)
        PenCaribrationMenu.IsEnabled = bEnabled
    End Sub

    Public Sub Set_EditPasteMenuEnabled(ByVal bEnabled As Boolean)
        PasteMenu.IsEnabled = bEnabled
    End Sub

    ''' <summary>
    ''' Enables or disables the whole figure command group together. The Edit menu preview handler
    ''' drives it from the cut flag alone.
    ''' </summary>
    Public Sub Set_FigureMenuEnabled(ByVal bEnabled As Boolean)
        CutMenu.IsEnabled = bEnabled
        CopyMenu.IsEnabled = bEnabled
        DeleteMenu.IsEnabled = bEnabled
        AllSelectMenu.IsEnabled = bEnabled
        ConvertToText.IsEnabled = bEnabled
        BringToFrontMenuItem.IsEnabled = bEnabled
        BringToBehindMenuItem.IsEnabled = bEnabled
    End Sub

    Public Sub NotePasteNoteEnabled(ByVal bEnable As Boolean)
        NotePasteMenu.IsEnabled = bEnable
    End Sub
    ''' <summary>
    ''' Switches import, the entire Edit and Note top-level menus, and pen calibration together.
    ''' Items inside a disabled top-level menu become unreachable without being changed themselves.
    ''' </summary>
    Public Sub Set_MenuEnabled(ByVal bEnabled As Boolean)

        ImportToFileMenu.IsEnabled = bEnabled
        MainMenuEdit.IsEnabled = bEnabled
        MainMenuNote.IsEnabled = bEnabled
        PenCaribrationMenu.IsEnabled = bEnabled
    End Sub

    Public Sub SaveAsMenu_Enabled(ByVal bEnable As Boolean)
        SaveAsMenu.IsEnabled = bEnable
    End Sub

    ''' <summary>
    ''' Only flips the check mark. The bExpand flags and the panel headers are not touched.
    ''' </summary>
    Public Sub CheckExpandItem(ByVal bNote As Boolean)
        If bNote = True Then
            BookPanelMenu.IsChecked = Not BookPanelMenu.IsChecked
        Else
            ViewPanelMenu.IsChecked = Not ViewPanelMenu.IsChecked
        End If
    End Sub

    Public Sub SearchMode()
        frmGr.CheckModifySave(True)
        Dim pop As New frmSearch
        pop.frmMDI = frmMDI
        pop.ShowDialog()

    End Sub

    ''' <summary>
    ''' Clears the passed list, then fills it with bare file names (no directory) of the .lol2 files
    ''' directly in DEFAULT_PATH. An empty folder leaves the list empty. Exceptions from GetFiles,
    ''' such as a missing directory, reach the caller.
    ''' </summary>
    Public Sub GetFileList(ByVal syncList As ArrayList)

        syncList.Clear()
        Dim elem = IO.Directory.GetFiles(CBizCom.DEFAULT_PATH, "*.lol2", IO.SearchOption.TopDirectoryOnly)
        For Each path As String In elem
            syncList.Add(IO.Path.GetFileName(path))
        Next

    End Sub

    Public Sub CallOptionDialog(ByVal Caller As String)
        Try
            ' A new dialog is created only when none exists. A call made while one is already open
            ' skips straight to refreshing the Evernote tooltip.
            If (m_frmOption Is Nothing) Then
                m_frmOption = New frmOption(frmMDI)
                m_frmOption.m_Caller = Caller
                m_frmOption.frmGr = frmGr
                If System.Windows.Forms.DialogResult.OK = m_frmOption.ShowDialog() Then


                    ' After OK, a firmware update launches the updater executable, resolved from
                    ' the current directory or search path. Otherwise a restart request takes
                    ' precedence over a language change, which reloads the host's tooltips.
                    If m_frmOption.bFirmUpdate = True Then
                        System.Diagnostics.Process.Start("ObvanorSmartMarkerUpdater.exe")
                    Else
                        If m_frmOption.bRestart = True Then
                            System.Windows.Forms.Application.Restart()
                            ' Exiting here skips the Dispose, the reset to Nothing and the tooltip
                            ' refresh below, because Application.Restart is closing the
                            ' application.
                            Exit Sub
                        End If
                        If m_frmOption.IsChangeLanguage = True Then
                            frmMDI.LoadToolTip()
                        End If
                    End If

                End If

                m_frmOption.Dispose()
                m_frmOption = Nothing
            End If
            Call EvernoteTooltip()
        Catch ex As Exception
            ' Any exception from the dialog flow is shown in full to the user rather than
            ' rethrown.
            MessageBox.Show(ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' The tutorial indices are not in menu order: Welcome passes 0, SP passes 1, SP2 passes 2 and
    ''' SM passes 3.
    ''' </summary>
    Private Sub TutorialWelcome_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles TutorialWelcome.Click
        frmMDI.ShowTutorial(0)
    End Sub

    Private Sub TutorialSM_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles TutorialSM.Click
        frmMDI.ShowTutorial(3)
    End Sub

    Private Sub TutorialSP2_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles TutorialSP2.Click
        frmMDI.ShowTutorial(2)
    End Sub

    Private Sub TutorialSP_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles TutorialSP.Click
        frmMDI.ShowTutorial(1)
    End Sub

    Private Sub DuplicateNoteMenu_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles DuplicateNoteMenu.Click
        frmMDI.DuplicateNote()
    End Sub

End Class
