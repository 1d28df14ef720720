' Fills the options dialog from the program's global settings and writes gesture choices back to
' the registry. The Load handler first calls LoadToolTip, which sets localized captions, fills the
' auto-save combo and sets up the pen audio panel. It then calls SetPaperString and ComboLang,
' binds each size list, and copies stored values into the checkboxes, radio buttons and proxy
' fields. m_bLoad is True while this runs. The three gesture combos are filled later, on their
' first Layout event, from Gesture_RegLoad. Each committed gesture choice is written straight back
' through Gesture_Regedit.
#Region "Option Setting Form"
Imports System.IO
Imports System.Threading
Imports Microsoft.Win32
Imports System.Collections.Generic
Imports System.Collections
Imports System.Windows.Forms
Imports BizCom
Imports AlphaBlendTextBox
Imports System.IO.IsolatedStorage

Partial Public Class frmOption
    Inherits System.Windows.Forms.Form
#Region "Public Member Variables"
    ''' <summary>
    ''' Set True at the start of frmOption_Load and cleared only as its last step, so it stays True
    ''' if any step throws into the Catch.
    ''' </summary>
    Dim m_bLoad As Boolean = True
    Dim m_iEversyncstate As Integer = 0 'no sync = 0, all sync = 1, selected note sync= 2
    Dim m_iEverdatastate As Integer = 0 ' 0: only image, 1: image&data
    Dim m_iDropboxsyncstate As Integer = 0 'no sync = 0, all sync = 1, selected note sync= 2
    Dim m_iOnenotesyncstate As Integer = 0 'no sync = 0, all sync = 1, selected note sync= 2


    Dim m_SaveFilePath As String = CBizCom.DEFAULT_PATH

#End Region



#Region "Public Member Variables"
    ''' <summary>
    ''' Position k must match the k-th item that ComboLang adds, because ComboLang selects the combo
    ''' index whose entry here equals GetLanguage(). Both hold twelve entries in the same order.
    ''' </summary>
    Dim langArr As String() = New String() {"Korean", "Japanese", "Chinese1", "Chinese2", "English", "German", "French", "Italian", "Spanish", "Russian", "Portuguese", "Arabic"}

#End Region

#Region "Handwriting 관련 변수 및 함수 & 이벤트"

    Dim m_StrokeList As New List(Of CPNFStroke) 'this list save loaded pen data

    ' Create ArrayList for objects drawn on form.
    Dim FigureL As New ArrayList()

    Dim m_PenColor As Color = Color.Black
    Dim m_PenThick As Integer = 1

#End Region

    ''' <summary>
    ''' Paper-size captions filled by SetPaperString according to the UI language. FLIP7X10String is
    ''' never reassigned there, so it reads the same in every language.
    ''' </summary>
    Dim LetterString As String = String.Empty
    Dim A4String As String = String.Empty
    Dim A5String As String = String.Empty
    Dim B5String As String = String.Empty
    Dim B6String As String = String.Empty
    Dim FT6X4String As String = String.Empty
    Dim FT6X5String As String = String.Empty
    Dim FT8X4String As String = String.Empty
    Dim FT8X5String As String = String.Empty
    Dim FT3X5String As String = String.Empty
    Dim FT3X6String As String = String.Empty
    Dim FT4X6String As String = String.Empty
    Dim FLIP7X10String As String = "FlipChart (0.7m x 1m)"

    ''' <summary>
    ''' InitializeComponent runs first so the controls exist. Setting Owner ties this dialog to the
    ''' parent window, so it is minimized and closed together with the parent and stays in front of
    ''' it.
    ''' </summary>
    Public Sub New(ByVal _parent As MDIParent1forWPF)
        InitializeComponent()
        frmMDI = _parent
        Owner = _parent
    End Sub

    ''' <summary>
    ''' Checked on every activation, not just at load, so the proxy group follows the current
    ''' m_bStreamConnect state each time the user returns to the dialog.
    ''' </summary>
    Private Sub frmOption_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        If m_bStreamConnect Then
            grpProxy.Enabled = False
        Else
            grpProxy.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The order matters: LoadToolTip must fill cboAutoSaveTime before its SelectedIndex is set
    ''' further down, because setting an index on an empty ComboBox throws. Any exception aborts the
    ''' rest of the load and is shown in a message box.
    ''' </summary>
    Private Sub frmOption_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            m_bLoad = True

            LoadToolTip()

            SetPaperString(GetLanguage())

            ComboLang()

            ' Shows the folder that contains the default folder. For example, with DEFAULT_PATH
            ' "C:\Docs\Notes" and a label of "Notes", iPos is 8 and the box shows "C:\Docs\". If
            ' the name is not found (-1) or sits at index 0, the full path is shown.
            Dim iPos As Int32 = CBizCom.DEFAULT_PATH.LastIndexOf(lblDefaultFolderName.Text)
            If iPos > 0 Then
                textSavePath.Text = CBizCom.DEFAULT_PATH.Substring(0, iPos)
            Else
                textSavePath.Text = CBizCom.DEFAULT_PATH
            End If

            ' Each list uses the same steps: bind the item source, name the display and value
            ' members, then select the entry GetIndex finds for the stored setting. The quality
            ' list matches a string value, while the size lists below match ItemIntValue.
            QualityList.DataSource = GetQualityListItems()
            QualityList.DisplayMember = "ItemDisplay"
            QualityList.ValueMember = "ItemStringValue"
            QualityList.SelectedIndex = GetIndex(QualityList, sAttachQuality)

            ' All three service panels are initialised before the caller-specific branch below
            ' simulates a click on one of them.
            SetDropboxCondition(True)
            SetEvernoteCondition(True)
            SetOnenoteCondition(True)

            ' When opened from a particular service, the dialog switches to the second tab and
            ' fires that service's click handler directly, with Nothing for sender and event args.
            ' Any other m_Caller value leaves the default tab.
            If m_Caller.Equals("EVERNOTE") Then
                OptionTab.SelectTab(1)
                EvernotePanel_Click(Nothing, Nothing)
            ElseIf m_Caller.Equals("DROPBOX") Then
                OptionTab.SelectTab(1)
                DropboxPanel_Click(Nothing, Nothing)
            ElseIf m_Caller.Equals("ONENOTE") Then
                OptionTab.SelectTab(1)
                picOnenoteLogo_Click(Nothing, Nothing)
            End If

            ' StretchImage scales each gesture picture to its box, whatever the image's own size.
            PicCircleClockwise.SizeMode = PictureBoxSizeMode.StretchImage
            PicCircleCounterClockwise.SizeMode = PictureBoxSizeMode.StretchImage
            PicDoubleClick.SizeMode = PictureBoxSizeMode.StretchImage

            DefaultPaperSizeList.DataSource = GetDefaultPaperSizeListItems()
            DefaultPaperSizeList.DisplayMember = "ItemDisplay"
            DefaultPaperSizeList.ValueMember = "ItemIntValue"
            DefaultPaperSizeList.SelectedIndex = GetIndex(DefaultPaperSizeList, gDefaultWorkAreaTypeForSP)


            ' Only the value 1 means receiver on top. Any other stored value selects bottom.
            If nSPPosition = 1 Then
                rdoReceiverTop.Checked = True
                rdoReceiverBottom.Checked = False
            Else
                rdoReceiverTop.Checked = False
                rdoReceiverBottom.Checked = True
            End If

            BoardHSizeList.DataSource = GetBoardHPaperSizeListItems()
            BoardHSizeList.DisplayMember = "ItemDisplay"
            BoardHSizeList.ValueMember = "ItemIntValue"
            BoardHSizeList.SelectedIndex = GetIndex(BoardHSizeList, gDefaultWorkAreaTypeForSM_H)

            BoardVSizeList.DataSource = GetBoardVPaperSizeListItems()
            BoardVSizeList.DisplayMember = "ItemDisplay"
            BoardVSizeList.ValueMember = "ItemIntValue"
            BoardVSizeList.SelectedIndex = GetIndex(BoardVSizeList, gDefaultWorkAreaTypeForSM_V)

            ImportPaperSizeList.DataSource = GetDIPaperSizeListItems()
            ImportPaperSizeList.DisplayMember = "ItemDisplay"
            ImportPaperSizeList.ValueMember = "ItemIntValue"
            ImportPaperSizeList.SelectedIndex = GetIndex(ImportPaperSizeList, nDIPaperSize)
            ImportBoardHSizeList.DataSource = GetDIBoardHPaperSizeListItems()
            ImportBoardHSizeList.DisplayMember = "ItemDisplay"
            ImportBoardHSizeList.ValueMember = "ItemIntValue"
            ImportBoardHSizeList.SelectedIndex = GetIndex(ImportBoardHSizeList, gDefaultWorkAreaTypeForSM_DI_H)

            ImportBoardVSizeList.DataSource = GetDIBoardVPaperSizeListItems()
            ImportBoardVSizeList.DisplayMember = "ItemDisplay"
            ImportBoardVSizeList.ValueMember = "ItemIntValue"
            ImportBoardVSizeList.SelectedIndex = GetIndex(ImportBoardVSizeList, nDIBoardVPaperSize)
            chkNewAlret.Checked = bDIAlert
            chkNewPage.Checked = bDINewPage
            chkDelDevice.Checked = bDIDeleteMemory
            chkAllowMouse.Checked = bAllowMouseDrawWithPen
            chkShowCursor.Checked = bShowCursor
            ' Maps 10, 20 and 30 to indices 0 to 2. Any other value, including 0, selects index 3,
            ' which LoadToolTip fills as "N/A".
            Select Case nAutoSaveTime
                Case 10
                    cboAutoSaveTime.SelectedIndex = 0
                Case 20
                    cboAutoSaveTime.SelectedIndex = 1
                Case 30
                    cboAutoSaveTime.SelectedIndex = 2
                Case Else
                    cboAutoSaveTime.SelectedIndex = 3
            End Select

            lbImportMessage.Text = CBizCom.PSMGetString(1416)

            ' The checkbox and the enabled state of the proxy fields are kept in step through
            ' ProxyUIOnOff.
            If IsProxy() Then
                chkProxy.Checked = True
                ProxyUIOnOff(True)
            Else
                chkProxy.Checked = False
                ProxyUIOnOff(False)
            End If
            ' A Nothing or empty ProxyIP shows as an empty box.
            If Not String.IsNullOrEmpty(ProxyIP) Then
                txtProxyIP.Text = ProxyIP
            Else
                txtProxyIP.Text = ""
            End If
            txtProxyPort.Text = ProxyPort
            txtProxyUserName.Text = ProxyUserName
            txtProxyPswd.Text = ProxyUserPswd

            ' Made visible regardless of m_Caller, after the caller-specific clicks above have
            ' run.
            OnenotePanel.Visible = True 'Select OneNote default

            m_bLoad = False
        Catch ex As Exception
            ' Shows the full exception text, including the stack trace.
            MessageBox.Show(ex.ToString())
        End Try

    End Sub

#Region "[Load ToolTip]"
    ''' <summary>
    ''' Sets captions from the string table by numeric id, reads account names, and builds the
    ''' firmware and audio panel only when a pen is connected. It also rebuilds the auto-save combo
    ''' items, which frmOption_Load relies on before it selects an index.
    ''' </summary>
    Public Sub LoadToolTip()
        Me.Text = CBizCom.PSMGetString(1022)
        GeneralPage.Text = CBizCom.PSMGetString(1202)
        AccountPage.Text = CBizCom.PSMGetString(1200)
        DevicePage.Text = "Obvanor SmartPen/Marker"
        ImportPage.Text = CBizCom.PSMGetString(1241)

        btnOk.Text = CBizCom.PSMGetString(1029)
        btnCancel.Text = CBizCom.PSMGetString(1030)

        Group_LocalLang.Text = CBizCom.PSMGetString(1091)
        FolderGroupBox.Text = CBizCom.PSMGetString(1108)
        ChkMove.Text = CBizCom.PSMGetString(1109)
        btnChangeSavePath.Text = CBizCom.PSMGetString(1038)
        SetTooltip(btnChangeSavePath, btnChangeSavePath.Text)

        GrupBox_Sharing.Text = CBizCom.PSMGetString(1186)
        lblQuality.Text = String.Format("{0} :", CBizCom.PSMGetString(1386))

        Group_HandWriting.Text = CBizCom.PSMGetString(1252)
        ' When m_bTextConvert equals CryptResult.USED, the OCR button shows the chosen OCR
        ' language's display name. Otherwise it gets a fixed string-table caption.
        If m_bTextConvert = CryptResult.USED Then
            Dim sLang As String = GetOCRSelectLanguage()
            btnOCR.Text = GetDisplayLanguage(sLang)
        Else
            btnOCR.Text = CBizCom.PSMGetString(1267)
        End If

        AccountGroupBox.Text = CBizCom.PSMGetString(1200)
        lbOBVANOR_ACCOUNT_DESC1.Text = CBizCom.PSMGetString(1201)
        lbLogin.Text = String.Format("{0} :", CBizCom.PSMGetString(1207))

        lbOnenoteLogin.Text = String.Format("{0} :", CBizCom.PSMGetString(1207))

        lblOnenoteSrcBooks.Text = CBizCom.PSMGetString(1092) & " :"

        rdoOneNoteSrcAll.Text = CBizCom.PSMGetString(1209)
        rdoOneNoteSrcSelect.Text = CBizCom.PSMGetString(1210)
        btnOnenoteSrc.Text = CBizCom.PSMGetString(1213)
        SetTooltip(btnOnenoteSrc, btnOnenoteSrc.Text)
        lblOneNoteTaregetBook.Text = String.Format("{0} :", CBizCom.PSMGetString(1208))

        lbSync.Text = CBizCom.PSMGetString(1092) & " :"
        rbAllnote.Text = CBizCom.PSMGetString(1209)
        rbSelectnote.Text = CBizCom.PSMGetString(1210)
        Me(2) = EverSyncList.Count
        Me(1) = SyncList.Count

        btSelect.Text = CBizCom.PSMGetString(1213)
        SetTooltip(btSelect, btSelect.Text)

        lbSavenote.Text = String.Format("{0} :", CBizCom.PSMGetString(1208))

        'Dropbox
        lbContent.Text = String.Format("{0} :", CBizCom.PSMGetString(1203))
        rbImageOnly.Text = CBizCom.PSMGetString(1204)
        rbImageandData.Text = CBizCom.PSMGetString(1205)

        lbDropboxLogin.Text = String.Format("{0} :", CBizCom.PSMGetString(1207))
        lbDropboxSync.Text = String.Format("{0} :", CBizCom.PSMGetString(1092))
        rbDropboxAllnote.Text = CBizCom.PSMGetString(1209)
        rbDropboxSelectnote.Text = CBizCom.PSMGetString(1210)

        btSelectDropbox.Text = CBizCom.PSMGetString(1213)
        SetTooltip(btSelectDropbox, btSelectDropbox.Text)

        ' The ID and Email labels for each service get the same value, read from the same source.
        lbOnenoteEmail.Text = SqliteHelper.SelectOneNoteTableByUsrName()
        lbDropboxEmail.Text = SqliteHelper.SelectUserTableByEmail()
        lbEvernoteEmail.Text = EvernoteNewApi.g_EverNoteUsrName

        lbOnenoteID.Text = SqliteHelper.SelectOneNoteTableByUsrName()
        lbEvernoteID.Text = EvernoteNewApi.g_EverNoteUsrName
        lbDropboxID.Text = SqliteHelper.SelectUserTableByEmail()

        btnCreatenote.Text = CBizCom.PSMGetString(1216)
        SetTooltip(btnCreatenote, btnCreatenote.Text)


        'SMPEN
        lblPenPaperSize.Text = String.Format("{0}:", CBizCom.PSMGetString(1397))
        lblGestures.Text = CBizCom.PSMGetString(1141)
        lblClockwise.Text = CBizCom.PSMGetString(1359)
        lblCounterclockwise.Text = CBizCom.PSMGetString(1360)
        lblDoubleclick.Text = CBizCom.PSMGetString(1361)
        lblBoardHSize.Text = String.Format("{0} ({1})", CBizCom.PSMGetString(1368), CBizCom.PSMGetString(1369))
        lblBoardVSize.Text = String.Format("{0} ({1})", CBizCom.PSMGetString(1368), CBizCom.PSMGetString(1370))


        grpReceiverOrientation.Text = CBizCom.PSMGetString(1407)
        rdoReceiverBottom.Text = CBizCom.PSMGetString(1409)
        rdoReceiverTop.Text = CBizCom.PSMGetString(1408)

        'Import
        Group_ImportSize.Text = CBizCom.PSMGetString(1397)
        lblImportPaperSize.Text = CBizCom.PSMGetString(1251)
        lblImportBoardHSize.Text = String.Format("{0} ({1})", CBizCom.PSMGetString(1378), CBizCom.PSMGetString(1369))
        lblImportBoardVSize.Text = String.Format("{0} ({1})", CBizCom.PSMGetString(1378), CBizCom.PSMGetString(1370))

        Group_ImportOption.Text = CBizCom.PSMGetString(1362)
        chkNewAlret.Text = CBizCom.PSMGetString(1248)
        chkNewPage.Text = CBizCom.PSMGetString(1249)
        chkDelDevice.Text = CBizCom.PSMGetString(1250)

        ' Detaches the handlers before the trackbar and radio buttons are set in code, so that
        ' setup does not fire them. Removing first also means a repeated LoadToolTip call never
        ' attaches them twice, since RemoveHandler on a handler that is not attached does nothing.
        RemoveHandler tbAudioVolume.ValueChanged, AddressOf tbAudioVolume_ValueChanged
        RemoveHandler rbBeep.CheckedChanged, AddressOf VoiceRadio_CheckedChanged

        If bPenConnect = True Then
            lblFwUpdate.Visible = True
            lblFwUpdate.Text = "Firmware Version : " & "Version " & MCU2CURRENTVERSION.ToString
            ' The update button appears only when the pen's current firmware number is below
            ' MCU2VERSION2. Equal or higher shows the "latest" label instead.
            If MCU2CURRENTVERSION < MCU2VERSION2 Then
                lblFWLastest.Visible = False
                btnFWUpdate.Visible = True
                btnFWUpdate.Text = "Update"
            Else
                lblFWLastest.Visible = True
                btnFWUpdate.Visible = False
                lblFWLastest.Text = CBizCom.PSMGetString(1105)
            End If

            pAudioSetting.Visible = True
            lblAudioSetting.Text = CBizCom.PSMGetString(1388)
            rbBeep.Text = CBizCom.PSMGetString(1304)
            rbBeepAndAudio.Text = CBizCom.PSMGetString(1305)
            lblAudioMode.Text = CBizCom.PSMGetString(1303)
            lblAudioVolume.Text = CBizCom.PSMGetString(1302)

            ' Setting a TrackBar Value outside Minimum..Maximum throws, so the stored volume is
            ' clamped first. For example, a stored 250 becomes 210 and a stored 30 becomes 50, and
            ' that clamped value is also kept in bAudioVolume.
            tbAudioVolume.Maximum = 210
            tbAudioVolume.Minimum = 50
            Dim iVolume As Integer = GetAudioVolume()
            If iVolume > 210 Then
                iVolume = 210
            ElseIf iVolume < 50 Then
                iVolume = 50
            End If
            tbAudioVolume.Value = iVolume
            bAudioVolume = iVolume
            chkAllowMouse.Text = CBizCom.PSMGetString(1557)

            ' Mode 0 selects beep only. Any other number selects beep plus audio. GetAudioMode
            ' must return something Convert.ToInt32 accepts.
            If Convert.ToInt32(GetAudioMode()) = 0 Then
                rbBeep.Checked = True
                rbBeepAndAudio.Checked = False
            Else
                rbBeep.Checked = False
                rbBeepAndAudio.Checked = True
            End If
            bAudioMode = Convert.ToInt32(GetAudioMode())

            ' Re-attached only in the connected branch, so the audio handlers stay detached
            ' whenever no pen is connected.
            AddHandler tbAudioVolume.ValueChanged, AddressOf tbAudioVolume_ValueChanged
            AddHandler rbBeep.CheckedChanged, AddressOf VoiceRadio_CheckedChanged
        Else
            ' Without a pen, the thickness, firmware and audio controls are hidden, and the audio
            ' handlers stay removed.
            lblSMThick.Visible = False
            btnThick1.Visible = False
            btnThick2.Visible = False
            btnThick3.Visible = False
            lblFWLastest.Visible = False
            lblFwUpdate.Visible = False
            btnFWUpdate.Visible = False
            pAudioSetting.Visible = False
            RemoveHandler tbAudioVolume.ValueChanged, AddressOf tbAudioVolume_ValueChanged
            RemoveHandler rbBeep.CheckedChanged, AddressOf VoiceRadio_CheckedChanged

        End If

        ' Cleared before refilling so repeated calls do not duplicate entries. The four items line
        ' up with the index mapping in frmOption_Load, where index 3 is the fallback.
        cboAutoSaveTime.Items.Clear()
        cboAutoSaveTime.Items.Add(String.Format("10{0}", CBizCom.PSMGetString(1555)))
        cboAutoSaveTime.Items.Add(String.Format("20{0}", CBizCom.PSMGetString(1555)))
        cboAutoSaveTime.Items.Add(String.Format("30{0}", CBizCom.PSMGetString(1555)))
        cboAutoSaveTime.Items.Add("N/A")

        grpWorkEnv.Text = CBizCom.PSMGetString(1013)
        lblAutoSaveTime.Text = CBizCom.PSMGetString(1556)
        chkAllowMouse.Text = CBizCom.PSMGetString(1557)
        chkShowCursor.Text = CBizCom.PSMGetString(1558)
    End Sub

#End Region

#Region "Combombox Basic & Utility Thread Function"


#Region "Utility Functions for ComboBox"
    ''' <summary>
    ''' Moves the shared check-mark picture into the chosen thickness button, 10 pixels from its
    ''' left edge and centred vertically. For example, a height of 40 and a mark of 16 gives Top =
    ''' 20 - 8 = 12. The chosen button's Tag is set to 1, other buttons' Tags are left unchanged,
    ''' and an idx outside 1 to 3 does nothing.
    ''' </summary>
    Public Sub SetBtnThickByIdx(ByVal idx As Integer)
        Select Case idx
            Case 1
                picCheck.Parent = btnThick1
                picCheck.Left = 10
                picCheck.Top = btnThick1.Height / 2 - picCheck.Height / 2
                btnThick1.Tag = 1
            Case 2
                picCheck.Parent = btnThick2
                picCheck.Left = 10
                picCheck.Top = btnThick1.Height / 2 - picCheck.Height / 2
                btnThick2.Tag = 1
            Case 3
                picCheck.Parent = btnThick3
                picCheck.Left = 10
                picCheck.Top = btnThick1.Height / 2 - picCheck.Height / 2
                btnThick3.Tag = 1
        End Select
    End Sub
    ''' <summary>
    ''' Late-bound: sender must expose Items and SelectedIndex, and SelectedIndex must be a valid
    ''' index when this is called.
    ''' </summary>
    Public Sub SetComboTooltip(ByVal sender As Object)
        Dim tmp As Object = sender
        SetTooltip(tmp, sender.Items(sender.SelectedIndex).ToString)
    End Sub
#End Region
 
#Region "Combobox Basic Setting Function"
    ''' <summary>
    ''' After Clear the selection is -1. It stays -1 if GetLanguage() matches no langArr entry,
    ''' because the loop exits on the first match.
    ''' </summary>
    Public Sub ComboLang()
        cboLang.Items.Clear()
        cboLang.Items.Add(CBizCom.PSMGetString(1079))
        cboLang.Items.Add(CBizCom.PSMGetString(1083))
        cboLang.Items.Add(CBizCom.PSMGetString(1081))
        cboLang.Items.Add(CBizCom.PSMGetString(1082))
        cboLang.Items.Add(CBizCom.PSMGetString(1080))
        cboLang.Items.Add(CBizCom.PSMGetString(1084))
        cboLang.Items.Add(CBizCom.PSMGetString(1085))
        cboLang.Items.Add(CBizCom.PSMGetString(1086))
        cboLang.Items.Add(CBizCom.PSMGetString(1087))
        cboLang.Items.Add(CBizCom.PSMGetString(1088))
        cboLang.Items.Add(CBizCom.PSMGetString(1089))
        cboLang.Items.Add(CBizCom.PSMGetString(1090))

        For k As Integer = 0 To langArr.Length - 1
            If langArr(k) = GetLanguage() Then
                cboLang.SelectedIndex = k
                Exit For
            End If
        Next k

    End Sub
    ''' <summary>
    ''' Only an exact, case-sensitive "English" gets the *_America captions; every other language
    ''' gets *_Other. The board-size captions are identical in both branches. sLang must not be
    ''' Nothing.
    ''' </summary>
    Private Sub SetPaperString(ByVal sLang As String)
        If sLang.Equals("English") Then
            LetterString = Letter_America
            A4String = A4_America
            A5String = A5_America
            B5String = B5_America
            B6String = B6_America '155 × 228
            FT6X4String = "6' x 4' (1.8m x 1.2m)"
            FT6X5String = "6' x 5' (1.8m x 1.5m)"
            FT8X4String = "8' x 4' (2.4m x 1.2m)"
            FT8X5String = "8' x 5' (2.4m x 1.5m)"
            FT3X5String = "3' x 5' (0.9m x 1.5m)"
            FT3X6String = "3' x 6' (0.9m x 1.8m)"
            FT4X6String = "4' x 6' (1.2m x 1.8m)"
        Else
            LetterString = Letter_Other
            A4String = A4_Other
            A5String = A5_Other
            B5String = B5_Other
            B6String = B6_Other '157 × 225
            FT6X4String = "6' x 4' (1.8m x 1.2m)"
            FT6X5String = "6' x 5' (1.8m x 1.5m)"
            FT8X4String = "8' x 4' (2.4m x 1.2m)"
            FT8X5String = "8' x 5' (2.4m x 1.5m)"
            FT3X5String = "3' x 5' (0.9m x 1.5m)"
            FT3X6String = "3' x 6' (0.9m x 1.8m)"
            FT4X6String = "4' x 6' (1.2m x 1.8m)"
        End If
    End Sub
#End Region

 

#End Region


#Region "Registry"
    '- Smartpen
    Public Sub PenThreshold_Regedit(ByVal nThreshold As Integer)
        ' Stored under the value name "PenThreshold" through SetRegistryKey.
        SetRegistryKey("PenThreshold", nThreshold)
    End Sub

#Region "Sync with Evernote service --- 2012.09.20"
    ''' <summary>
    ''' Each setter below writes its argument under its own value name through SetRegistryKey.
    ''' </summary>
    Public Sub SetRegistry_Evernote(ByVal iSelect As Integer)
        SetRegistryKey("EvernoteSyncSelect", iSelect)
    End Sub
    Public Sub SetRegistry_EvernoteData(ByVal iSelect As Integer)
        SetRegistryKey("EvernoteDataSelect", iSelect)
    End Sub

    Public Sub SetRegistry_Dropbox(ByVal iSelect As Integer)
        SetRegistryKey("DropboxSyncSelect", iSelect)
    End Sub

    Public Sub SetRegistry_Onenote(ByVal iSelect As Integer)
        SetRegistryKey("OnenoteSyncSelect", iSelect)
    End Sub
#End Region
#End Region

#Region "Gesture Registry"


    ''' <summary>
    ''' The value name is the gesture number as text (for example "104"), and the value is the combo
    ''' index chosen for it.
    ''' </summary>
    Public Sub Gesture_Regedit(ByVal regName As String, ByVal index As Integer)
        SetRegistryKey(regName, index)
    End Sub
    ''' <summary>
    ''' Reads the stored combo index for a gesture number. The built-in default is 15 for 104, 14
    ''' for 106, 2 for 113 and 0 for any other number. That default is passed to GetRegistryValue as
    ''' its fallback. The function returns -1 when the key cannot be opened, and it closes the key
    ''' after reading.
    ''' </summary>
    Public Function Gesture_RegLoad(ByVal GestureNum As Integer) As Integer
        Dim RetValue As Integer = 0
        Dim rkWACOMtuxDB As RegistryKey = Nothing
        If GetRegistryKey(rkWACOMtuxDB, True) Then
            'Open WACOMtux path
            Select Case GestureNum
                Case 104
                    RetValue = 15
                Case 106
                    RetValue = 14
                Case 113
                    RetValue = 2
            End Select
            RetValue = GetRegistryValue(rkWACOMtuxDB, GestureNum.ToString(), RetValue)

            rkWACOMtuxDB.Close()
        Else
            RetValue = -1
        End If
        Return RetValue
    End Function
#End Region

#Region "Gesture ComboBox"
    ''' <summary>
    ''' Appends sixteen entries without clearing, so indices run 0 to 15. The defaults in
    ''' Gesture_RegLoad therefore mean the last entry for 104 (15), the second-to-last for 106 (14)
    ''' and the third for 113 (2).
    ''' </summary>
    Public Sub AddItem(ByVal AddCombo As ComboBox)
        AddCombo.Items.Add(CBizCom.PSMGetString(1168))
        AddCombo.Items.Add(CBizCom.PSMGetString(1171))
        AddCombo.Items.Add(CBizCom.PSMGetString(1172))
        AddCombo.Items.Add(CBizCom.PSMGetString(1173))
        AddCombo.Items.Add(CBizCom.PSMGetString(1174))
        AddCombo.Items.Add(CBizCom.PSMGetString(1175))
        AddCombo.Items.Add(CBizCom.PSMGetString(1176))
        AddCombo.Items.Add(CBizCom.PSMGetString(1177))
        AddCombo.Items.Add(CBizCom.PSMGetString(1179))
        AddCombo.Items.Add(CBizCom.PSMGetString(1180))
        AddCombo.Items.Add(CBizCom.PSMGetString(1181))
        AddCombo.Items.Add(CBizCom.PSMGetString(1182))
        AddCombo.Items.Add(CBizCom.PSMGetString(1183))
        AddCombo.Items.Add(CBizCom.PSMGetString(1187))
        AddCombo.Items.Add(CBizCom.PSMGetString(1188))
        AddCombo.Items.Add(CBizCom.PSMGetString(1022))
    End Sub



    ''' <summary>
    ''' The handler removes itself first, so the combo is filled exactly once, on its first layout.
    ''' Otherwise the layouts caused by adding items would append the list again.
    ''' </summary>
    Private Sub ComboCircleClockwise_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles ComboCircleClockwise.Layout
        RemoveHandler ComboCircleClockwise.Layout, AddressOf ComboCircleClockwise_Layout

        AddItem(ComboCircleClockwise)

        ' Accepts the stored index only if it fits the list. For example, a stored 20 exceeds 15,
        ' so index 0 is selected instead.
        If Gesture_RegLoad(104) <= ComboCircleClockwise.Items.Count - 1 Then
            ComboCircleClockwise.SelectedIndex = Gesture_RegLoad(104)
        Else
            ComboCircleClockwise.SelectedIndex = 0
        End If
        ' Keeps the value exactly as read from the registry, even when it was out of range and
        ' index 0 was shown.
        originCircleClockwise = Gesture_RegLoad(104)


        SetComboTooltip(sender)

    End Sub

    ''' <summary>
    ''' Writes the new index to the registry as soon as the user commits a choice, not when the
    ''' dialog's OK button is pressed.
    ''' </summary>
    Private Sub ComboCircleClockwise_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCircleClockwise.SelectionChangeCommitted
        Gesture_Regedit(CStr(104), ComboCircleClockwise.SelectedIndex)
        SetComboTooltip(sender)
    End Sub


    ''' <summary>
    ''' Same one-time fill as the clockwise combo, but for gesture number 106.
    ''' </summary>
    Private Sub ComboCircleCounterClockwise_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles ComboCircleCounterClockwise.Layout
        RemoveHandler ComboCircleCounterClockwise.Layout, AddressOf ComboCircleCounterClockwise_Layout

        AddItem(ComboCircleCounterClockwise)
        If Gesture_RegLoad(106) <= ComboCircleCounterClockwise.Items.Count - 1 Then
            ComboCircleCounterClockwise.SelectedIndex = Gesture_RegLoad(106)
        Else
            ComboCircleCounterClockwise.SelectedIndex = 0
        End If

        originCircleCounterClockwise = Gesture_RegLoad(106)
        SetComboTooltip(sender)

    End Sub

    ''' <summary>
    ''' Commits the counter-clockwise choice to the registry immediately under "106".
    ''' </summary>
    Private Sub ComboCircleCounterClockwise_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboCircleCounterClockwise.SelectionChangeCommitted
        Gesture_Regedit(CStr(106), ComboCircleCounterClockwise.SelectedIndex)
        SetComboTooltip(sender)
    End Sub


    ''' <summary>
    ''' Same one-time fill for gesture number 113, whose default index is 2.
    ''' </summary>
    Private Sub ComboDoubleClick_Layout(ByVal sender As Object, ByVal e As System.Windows.Forms.LayoutEventArgs) Handles ComboDoubleClick.Layout
        RemoveHandler ComboDoubleClick.Layout, AddressOf ComboDoubleClick_Layout

        AddItem(ComboDoubleClick)
        If Gesture_RegLoad(113) <= ComboDoubleClick.Items.Count - 1 Then
            ComboDoubleClick.SelectedIndex = Gesture_RegLoad(113)
        Else
            ComboDoubleClick.SelectedIndex = 0
        End If
        originComboDoubleClick = Gesture_RegLoad(113)
        SetComboTooltip(sender)
    End Sub

    ''' <summary>
    ''' Commits the double-click choice to the registry immediately under "113".
    ''' </summary>
    Private Sub ComboDoubleClick_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboDoubleClick.SelectionChangeCommitted
        Gesture_Regedit(CStr(113), ComboDoubleClick.SelectedIndex)
        SetComboTooltip(sender)
    End Sub
#End Region


End Class
#End Region
