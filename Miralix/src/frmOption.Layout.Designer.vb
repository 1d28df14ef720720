Partial Class frmOption
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOption))
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnOk = New System.Windows.Forms.Button
        Me.FolderGroupBox = New System.Windows.Forms.GroupBox
        Me.lblDefaultFolderName = New System.Windows.Forms.Label
        Me.ChkMove = New System.Windows.Forms.CheckBox
        Me.btnChangeSavePath = New System.Windows.Forms.Button
        Me.textSavePath = New System.Windows.Forms.TextBox
        Me.OptionTab = New System.Windows.Forms.TabControl
        Me.GeneralPage = New System.Windows.Forms.TabPage
        Me.grpWorkEnv = New System.Windows.Forms.GroupBox
        Me.chkAllowMouse = New System.Windows.Forms.CheckBox
        Me.cboAutoSaveTime = New System.Windows.Forms.ComboBox
        Me.lblAutoSaveTime = New System.Windows.Forms.Label
        Me.GrupBox_Sharing = New System.Windows.Forms.GroupBox
        Me.QualityList = New System.Windows.Forms.ComboBox
        Me.lblQuality = New System.Windows.Forms.Label
        Me.Group_HandWriting = New System.Windows.Forms.GroupBox
        Me.btnOCR = New System.Windows.Forms.Button
        Me.Group_LocalLang = New System.Windows.Forms.GroupBox
        Me.cboLang = New System.Windows.Forms.ComboBox
        Me.AccountPage = New System.Windows.Forms.TabPage
        Me.AccountGroupBox = New System.Windows.Forms.GroupBox
        Me.OnenoteListPanel = New System.Windows.Forms.Panel
        Me.PnlOnenote = New System.Windows.Forms.Panel
        Me.PnlOnenoteSrcSelect = New System.Windows.Forms.Panel
        Me.btnOnenoteSrc = New System.Windows.Forms.Button
        Me.LblOnenoteSrcSelected = New System.Windows.Forms.Label
        Me.PnlOneNoteSync = New System.Windows.Forms.Panel
        Me.rdoOneNoteSrcAll = New System.Windows.Forms.RadioButton
        Me.rdoOneNoteSrcSelect = New System.Windows.Forms.RadioButton
        Me.cboOnenoteTarget = New System.Windows.Forms.ComboBox
        Me.lblOneNoteTaregetBook = New System.Windows.Forms.Label
        Me.lblOnenoteSrcBooks = New System.Windows.Forms.Label
        Me.picOnenoteFullLogo = New System.Windows.Forms.PictureBox
        Me.lbOnenoteLogin = New System.Windows.Forms.Label
        Me.lbOnenoteEmail = New System.Windows.Forms.Label
        Me.lbOnenoteSignState = New System.Windows.Forms.Label
        Me.SurviceList = New System.Windows.Forms.FlowLayoutPanel
        Me.EvernotePanel = New System.Windows.Forms.Panel
        Me.lbEvernoteID = New System.Windows.Forms.Label
        Me.lbEvernoteName = New System.Windows.Forms.Label
        Me.picEvernotelogo = New System.Windows.Forms.PictureBox
        Me.DropboxPanel = New System.Windows.Forms.Panel
        Me.lbDropboxID = New System.Windows.Forms.Label
        Me.lbDropboxName = New System.Windows.Forms.Label
        Me.picDropboxlogo = New System.Windows.Forms.PictureBox
        Me.OnenotePanel = New System.Windows.Forms.Panel
        Me.lbOnenoteID = New System.Windows.Forms.Label
        Me.lbOnenoteName = New System.Windows.Forms.Label
        Me.picOnenoteLogo = New System.Windows.Forms.PictureBox
        Me.DropboxListPanel = New System.Windows.Forms.Panel
        Me.DropboxLogingPanel = New System.Windows.Forms.Panel
        Me.ViewDropboxSelectCntPanel = New System.Windows.Forms.Panel
        Me.btSelectDropbox = New System.Windows.Forms.Button
        Me.lbSelectDropboxCnt = New System.Windows.Forms.Label
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.rbDropboxAllnote = New System.Windows.Forms.RadioButton
        Me.rbDropboxSelectnote = New System.Windows.Forms.RadioButton
        Me.lbDropboxSync = New System.Windows.Forms.Label
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.lbDropboxLogin = New System.Windows.Forms.Label
        Me.lbDropboxEmail = New System.Windows.Forms.Label
        Me.lbDropboxSignState = New System.Windows.Forms.Label
        Me.lbOBVANOR_ACCOUNT_DESC1 = New System.Windows.Forms.Label
        Me.EvernoteListPanel = New System.Windows.Forms.Panel
        Me.EvernoteLogingPanel = New System.Windows.Forms.Panel
        Me.btnCreatenote = New System.Windows.Forms.Button
        Me.tbNoteBookName = New System.Windows.Forms.TextBox
        Me.ViewSelectCntPanel = New System.Windows.Forms.Panel
        Me.btSelect = New System.Windows.Forms.Button
        Me.lbSelectEvernoteCnt = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.rbImageandData = New System.Windows.Forms.RadioButton
        Me.rbImageOnly = New System.Windows.Forms.RadioButton
        Me.lbContent = New System.Windows.Forms.Label
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.rbAllnote = New System.Windows.Forms.RadioButton
        Me.rbSelectnote = New System.Windows.Forms.RadioButton
        Me.btAddNotebook = New System.Windows.Forms.Button
        Me.cbNotebooklist = New System.Windows.Forms.ComboBox
        Me.lbSavenote = New System.Windows.Forms.Label
        Me.lbSync = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.lbLogin = New System.Windows.Forms.Label
        Me.lbEvernoteEmail = New System.Windows.Forms.Label
        Me.lbSignState = New System.Windows.Forms.Label
        Me.DevicePage = New System.Windows.Forms.TabPage
        Me.Group_Marker = New System.Windows.Forms.GroupBox
        Me.lblFWLastest = New System.Windows.Forms.Label
        Me.btnFWUpdate = New System.Windows.Forms.Button
        Me.lblFwUpdate = New System.Windows.Forms.Label
        Me.pAudioSetting = New System.Windows.Forms.Panel
        Me.rbBeepAndAudio = New System.Windows.Forms.RadioButton
        Me.rbBeep = New System.Windows.Forms.RadioButton
        Me.tbAudioVolume = New System.Windows.Forms.TrackBar
        Me.lblAudioSetting = New System.Windows.Forms.Label
        Me.lblAudioVolume = New System.Windows.Forms.Label
        Me.lblAudioMode = New System.Windows.Forms.Label
        Me.BoardHSizeList = New System.Windows.Forms.ComboBox
        Me.BoardVSizeList = New System.Windows.Forms.ComboBox
        Me.lblBoardHSize = New System.Windows.Forms.Label
        Me.lblBoardVSize = New System.Windows.Forms.Label
        Me.Group_Pen = New System.Windows.Forms.GroupBox
        Me.chkShowCursor = New System.Windows.Forms.CheckBox
        Me.grpReceiverOrientation = New System.Windows.Forms.GroupBox
        Me.rdoReceiverTop = New System.Windows.Forms.RadioButton
        Me.rdoReceiverBottom = New System.Windows.Forms.RadioButton
        Me.lblDoubleclick = New System.Windows.Forms.Label
        Me.DefaultPaperSizeList = New System.Windows.Forms.ComboBox
        Me.lblGestures = New System.Windows.Forms.Label
        Me.lblPenPaperSize = New System.Windows.Forms.Label
        Me.lblCounterclockwise = New System.Windows.Forms.Label
        Me.ComboCircleClockwise = New System.Windows.Forms.ComboBox
        Me.ComboDoubleClick = New System.Windows.Forms.ComboBox
        Me.ComboCircleCounterClockwise = New System.Windows.Forms.ComboBox
        Me.lblClockwise = New System.Windows.Forms.Label
        Me.PicDoubleClick = New System.Windows.Forms.PictureBox
        Me.PicCircleClockwise = New System.Windows.Forms.PictureBox
        Me.PicCircleCounterClockwise = New System.Windows.Forms.PictureBox
        Me.ImportPage = New System.Windows.Forms.TabPage
        Me.lblSMThick = New System.Windows.Forms.Label
        Me.picCheck = New System.Windows.Forms.PictureBox
        Me.btnThick3 = New System.Windows.Forms.Button
        Me.btnThick2 = New System.Windows.Forms.Button
        Me.btnThick1 = New System.Windows.Forms.Button
        Me.lbImportMessage = New System.Windows.Forms.Label
        Me.Group_ImportSize = New System.Windows.Forms.GroupBox
        Me.ImportBoardVSizeList = New System.Windows.Forms.ComboBox
        Me.lblImportBoardVSize = New System.Windows.Forms.Label
        Me.ImportBoardHSizeList = New System.Windows.Forms.ComboBox
        Me.lblImportBoardHSize = New System.Windows.Forms.Label
        Me.ImportPaperSizeList = New System.Windows.Forms.ComboBox
        Me.lblImportPaperSize = New System.Windows.Forms.Label
        Me.chkNewPage = New System.Windows.Forms.CheckBox
        Me.Group_ImportOption = New System.Windows.Forms.GroupBox
        Me.chkDelDevice = New System.Windows.Forms.CheckBox
        Me.chkNewAlret = New System.Windows.Forms.CheckBox
        Me.StreamPage = New System.Windows.Forms.TabPage
        Me.grpProxy = New System.Windows.Forms.GroupBox
        Me.txtProxyPswd = New System.Windows.Forms.TextBox
        Me.txtProxyUserName = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtProxyIP = New System.Windows.Forms.MaskedTextBox
        Me.chkProxy = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtProxyPort = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.FolderGroupBox.SuspendLayout()
        Me.OptionTab.SuspendLayout()
        Me.GeneralPage.SuspendLayout()
        Me.grpWorkEnv.SuspendLayout()
        Me.GrupBox_Sharing.SuspendLayout()
        Me.Group_HandWriting.SuspendLayout()
        Me.Group_LocalLang.SuspendLayout()
        Me.AccountPage.SuspendLayout()
        Me.AccountGroupBox.SuspendLayout()
        Me.OnenoteListPanel.SuspendLayout()
        Me.PnlOnenote.SuspendLayout()
        Me.PnlOnenoteSrcSelect.SuspendLayout()
        Me.PnlOneNoteSync.SuspendLayout()
        CType(Me.picOnenoteFullLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SurviceList.SuspendLayout()
        Me.EvernotePanel.SuspendLayout()
        CType(Me.picEvernotelogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DropboxPanel.SuspendLayout()
        CType(Me.picDropboxlogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OnenotePanel.SuspendLayout()
        CType(Me.picOnenoteLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DropboxListPanel.SuspendLayout()
        Me.DropboxLogingPanel.SuspendLayout()
        Me.ViewDropboxSelectCntPanel.SuspendLayout()
        Me.Panel9.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.EvernoteListPanel.SuspendLayout()
        Me.EvernoteLogingPanel.SuspendLayout()
        Me.ViewSelectCntPanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel5.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DevicePage.SuspendLayout()
        Me.Group_Marker.SuspendLayout()
        Me.pAudioSetting.SuspendLayout()
        CType(Me.tbAudioVolume, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_Pen.SuspendLayout()
        Me.grpReceiverOrientation.SuspendLayout()
        CType(Me.PicDoubleClick, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicCircleClockwise, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicCircleCounterClockwise, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ImportPage.SuspendLayout()
        CType(Me.picCheck, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Group_ImportSize.SuspendLayout()
        Me.Group_ImportOption.SuspendLayout()
        Me.StreamPage.SuspendLayout()
        Me.grpProxy.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.btnCancel.Location = New System.Drawing.Point(504, 774)
        Me.btnCancel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 38)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "취소"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnOk
        '
        Me.btnOk.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.btnOk.Location = New System.Drawing.Point(396, 774)
        Me.btnOk.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(100, 38)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "확인"
        Me.btnOk.UseVisualStyleBackColor = True
        '
        'FolderGroupBox
        '
        Me.FolderGroupBox.Controls.Add(Me.lblDefaultFolderName)
        Me.FolderGroupBox.Controls.Add(Me.ChkMove)
        Me.FolderGroupBox.Controls.Add(Me.btnChangeSavePath)
        Me.FolderGroupBox.Controls.Add(Me.textSavePath)
        Me.FolderGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FolderGroupBox.Location = New System.Drawing.Point(8, 102)
        Me.FolderGroupBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.FolderGroupBox.Name = "FolderGroupBox"
        Me.FolderGroupBox.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.FolderGroupBox.Size = New System.Drawing.Size(568, 105)
        Me.FolderGroupBox.TabIndex = 3
        Me.FolderGroupBox.TabStop = False
        Me.FolderGroupBox.Text = "작업 폴더"
        '
        'lblDefaultFolderName
        '
        Me.lblDefaultFolderName.AutoSize = True
        Me.lblDefaultFolderName.Location = New System.Drawing.Point(269, 39)
        Me.lblDefaultFolderName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDefaultFolderName.Name = "lblDefaultFolderName"
        Me.lblDefaultFolderName.Size = New System.Drawing.Size(133, 18)
        Me.lblDefaultFolderName.TabIndex = 5
        Me.lblDefaultFolderName.Text = "\Miralix\SaveFile"
        '
        'ChkMove
        '
        Me.ChkMove.Checked = True
        Me.ChkMove.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkMove.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.ChkMove.Location = New System.Drawing.Point(18, 71)
        Me.ChkMove.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ChkMove.Name = "ChkMove"
        Me.ChkMove.Padding = New System.Windows.Forms.Padding(1, 0, 0, 0)
        Me.ChkMove.Size = New System.Drawing.Size(202, 26)
        Me.ChkMove.TabIndex = 4
        Me.ChkMove.Text = "현재 작업 폴더의 북 이동"
        Me.ChkMove.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ChkMove.UseVisualStyleBackColor = True
        Me.ChkMove.Visible = False
        '
        'btnChangeSavePath
        '
        Me.btnChangeSavePath.BackColor = System.Drawing.SystemColors.Control
        Me.btnChangeSavePath.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnChangeSavePath.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.btnChangeSavePath.Location = New System.Drawing.Point(450, 31)
        Me.btnChangeSavePath.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnChangeSavePath.Name = "btnChangeSavePath"
        Me.btnChangeSavePath.Size = New System.Drawing.Size(105, 38)
        Me.btnChangeSavePath.TabIndex = 2
        Me.btnChangeSavePath.Text = "경로 변경"
        Me.btnChangeSavePath.UseVisualStyleBackColor = False
        '
        'textSavePath
        '
        Me.textSavePath.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.textSavePath.Location = New System.Drawing.Point(18, 36)
        Me.textSavePath.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.textSavePath.Name = "textSavePath"
        Me.textSavePath.ReadOnly = True
        Me.textSavePath.Size = New System.Drawing.Size(243, 21)
        Me.textSavePath.TabIndex = 0
        '
        'OptionTab
        '
        Me.OptionTab.Controls.Add(Me.GeneralPage)
        Me.OptionTab.Controls.Add(Me.AccountPage)
        Me.OptionTab.Controls.Add(Me.DevicePage)
        Me.OptionTab.Controls.Add(Me.ImportPage)
        Me.OptionTab.Controls.Add(Me.StreamPage)
        Me.OptionTab.Location = New System.Drawing.Point(15, 15)
        Me.OptionTab.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OptionTab.Name = "OptionTab"
        Me.OptionTab.SelectedIndex = 0
        Me.OptionTab.Size = New System.Drawing.Size(594, 751)
        Me.OptionTab.TabIndex = 1
        '
        'GeneralPage
        '
        Me.GeneralPage.Controls.Add(Me.grpWorkEnv)
        Me.GeneralPage.Controls.Add(Me.GrupBox_Sharing)
        Me.GeneralPage.Controls.Add(Me.Group_HandWriting)
        Me.GeneralPage.Controls.Add(Me.Group_LocalLang)
        Me.GeneralPage.Controls.Add(Me.FolderGroupBox)
        Me.GeneralPage.Location = New System.Drawing.Point(4, 24)
        Me.GeneralPage.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GeneralPage.Name = "GeneralPage"
        Me.GeneralPage.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GeneralPage.Size = New System.Drawing.Size(586, 723)
        Me.GeneralPage.TabIndex = 0
        Me.GeneralPage.Text = "General"
        Me.GeneralPage.UseVisualStyleBackColor = True
        '
        'grpWorkEnv
        '
        Me.grpWorkEnv.Controls.Add(Me.chkAllowMouse)
        Me.grpWorkEnv.Controls.Add(Me.cboAutoSaveTime)
        Me.grpWorkEnv.Controls.Add(Me.lblAutoSaveTime)
        Me.grpWorkEnv.Location = New System.Drawing.Point(9, 229)
        Me.grpWorkEnv.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpWorkEnv.Name = "grpWorkEnv"
        Me.grpWorkEnv.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpWorkEnv.Size = New System.Drawing.Size(566, 92)
        Me.grpWorkEnv.TabIndex = 5
        Me.grpWorkEnv.TabStop = False
        Me.grpWorkEnv.Text = "작업환경"
        '
        'chkAllowMouse
        '
        Me.chkAllowMouse.AutoSize = True
        Me.chkAllowMouse.Location = New System.Drawing.Point(18, 44)
        Me.chkAllowMouse.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkAllowMouse.Name = "chkAllowMouse"
        Me.chkAllowMouse.Size = New System.Drawing.Size(189, 20)
        Me.chkAllowMouse.TabIndex = 2
        Me.chkAllowMouse.Text = "펜 연결시 마우스로 그리기 허용"
        Me.chkAllowMouse.UseVisualStyleBackColor = True
        '
        'cboAutoSaveTime
        '
        Me.cboAutoSaveTime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAutoSaveTime.FormattingEnabled = True
        Me.cboAutoSaveTime.Items.AddRange(New Object() {"10(초)", "20(초)", "30(초)", "60(초)", "안함"})
        Me.cboAutoSaveTime.Location = New System.Drawing.Point(179, 31)
        Me.cboAutoSaveTime.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cboAutoSaveTime.Name = "cboAutoSaveTime"
        Me.cboAutoSaveTime.Size = New System.Drawing.Size(235, 23)
        Me.cboAutoSaveTime.TabIndex = 1
        Me.cboAutoSaveTime.Visible = False
        '
        'lblAutoSaveTime
        '
        Me.lblAutoSaveTime.AutoSize = True
        Me.lblAutoSaveTime.Location = New System.Drawing.Point(15, 35)
        Me.lblAutoSaveTime.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAutoSaveTime.Name = "lblAutoSaveTime"
        Me.lblAutoSaveTime.Size = New System.Drawing.Size(82, 16)
        Me.lblAutoSaveTime.TabIndex = 0
        Me.lblAutoSaveTime.Text = "자동 저장 시간"
        Me.lblAutoSaveTime.Visible = False
        '
        'GrupBox_Sharing
        '
        Me.GrupBox_Sharing.Controls.Add(Me.QualityList)
        Me.GrupBox_Sharing.Controls.Add(Me.lblQuality)
        Me.GrupBox_Sharing.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GrupBox_Sharing.Location = New System.Drawing.Point(10, 330)
        Me.GrupBox_Sharing.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GrupBox_Sharing.Name = "GrupBox_Sharing"
        Me.GrupBox_Sharing.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.GrupBox_Sharing.Size = New System.Drawing.Size(568, 71)
        Me.GrupBox_Sharing.TabIndex = 4
        Me.GrupBox_Sharing.TabStop = False
        Me.GrupBox_Sharing.Text = "Sharing"
        '
        'QualityList
        '
        Me.QualityList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.QualityList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.QualityList.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.QualityList.FormattingEnabled = True
        Me.QualityList.Location = New System.Drawing.Point(282, 26)
        Me.QualityList.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.QualityList.Name = "QualityList"
        Me.QualityList.Size = New System.Drawing.Size(259, 22)
        Me.QualityList.TabIndex = 1
        '
        'lblQuality
        '
        Me.lblQuality.AutoSize = True
        Me.lblQuality.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lblQuality.Location = New System.Drawing.Point(14, 30)
        Me.lblQuality.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblQuality.Name = "lblQuality"
        Me.lblQuality.Size = New System.Drawing.Size(96, 16)
        Me.lblQuality.TabIndex = 4
        Me.lblQuality.Text = "Export quality :"
        '
        'Group_HandWriting
        '
        Me.Group_HandWriting.Controls.Add(Me.btnOCR)
        Me.Group_HandWriting.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_HandWriting.Location = New System.Drawing.Point(11, 420)
        Me.Group_HandWriting.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_HandWriting.Name = "Group_HandWriting"
        Me.Group_HandWriting.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_HandWriting.Size = New System.Drawing.Size(568, 78)
        Me.Group_HandWriting.TabIndex = 4
        Me.Group_HandWriting.TabStop = False
        Me.Group_HandWriting.Text = "Handwriting Recognition"
        '
        'btnOCR
        '
        Me.btnOCR.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOCR.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.btnOCR.Location = New System.Drawing.Point(16, 25)
        Me.btnOCR.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnOCR.Name = "btnOCR"
        Me.btnOCR.Size = New System.Drawing.Size(525, 36)
        Me.btnOCR.TabIndex = 9
        Me.btnOCR.Text = "언어 선택"
        Me.btnOCR.UseVisualStyleBackColor = True
        '
        'Group_LocalLang
        '
        Me.Group_LocalLang.Controls.Add(Me.cboLang)
        Me.Group_LocalLang.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_LocalLang.Location = New System.Drawing.Point(8, 11)
        Me.Group_LocalLang.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_LocalLang.Name = "Group_LocalLang"
        Me.Group_LocalLang.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_LocalLang.Size = New System.Drawing.Size(568, 74)
        Me.Group_LocalLang.TabIndex = 4
        Me.Group_LocalLang.TabStop = False
        Me.Group_LocalLang.Text = "사용 언어"
        '
        'cboLang
        '
        Me.cboLang.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cboLang.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLang.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.cboLang.FormattingEnabled = True
        Me.cboLang.Location = New System.Drawing.Point(18, 28)
        Me.cboLang.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.cboLang.Name = "cboLang"
        Me.cboLang.Size = New System.Drawing.Size(536, 22)
        Me.cboLang.TabIndex = 1
        '
        'AccountPage
        '
        Me.AccountPage.Controls.Add(Me.AccountGroupBox)
        Me.AccountPage.Location = New System.Drawing.Point(4, 24)
        Me.AccountPage.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.AccountPage.Name = "AccountPage"
        Me.AccountPage.Size = New System.Drawing.Size(586, 723)
        Me.AccountPage.TabIndex = 5
        Me.AccountPage.Text = "AccountPage"
        Me.AccountPage.UseVisualStyleBackColor = True
        '
        'AccountGroupBox
        '
        Me.AccountGroupBox.Controls.Add(Me.OnenoteListPanel)
        Me.AccountGroupBox.Controls.Add(Me.SurviceList)
        Me.AccountGroupBox.Controls.Add(Me.DropboxListPanel)
        Me.AccountGroupBox.Controls.Add(Me.lbOBVANOR_ACCOUNT_DESC1)
        Me.AccountGroupBox.Controls.Add(Me.EvernoteListPanel)
        Me.AccountGroupBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AccountGroupBox.Location = New System.Drawing.Point(8, 6)
        Me.AccountGroupBox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.AccountGroupBox.Name = "AccountGroupBox"
        Me.AccountGroupBox.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.AccountGroupBox.Size = New System.Drawing.Size(568, 618)
        Me.AccountGroupBox.TabIndex = 0
        Me.AccountGroupBox.TabStop = False
        Me.AccountGroupBox.Text = "Account"
        '
        'OnenoteListPanel
        '
        Me.OnenoteListPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.OnenoteListPanel.Controls.Add(Me.PnlOnenote)
        Me.OnenoteListPanel.Controls.Add(Me.picOnenoteFullLogo)
        Me.OnenoteListPanel.Controls.Add(Me.lbOnenoteLogin)
        Me.OnenoteListPanel.Controls.Add(Me.lbOnenoteEmail)
        Me.OnenoteListPanel.Controls.Add(Me.lbOnenoteSignState)
        Me.OnenoteListPanel.Location = New System.Drawing.Point(256, 56)
        Me.OnenoteListPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OnenoteListPanel.Name = "OnenoteListPanel"
        Me.OnenoteListPanel.Size = New System.Drawing.Size(301, 544)
        Me.OnenoteListPanel.TabIndex = 22
        Me.OnenoteListPanel.Visible = False
        '
        'PnlOnenote
        '
        Me.PnlOnenote.Controls.Add(Me.PnlOnenoteSrcSelect)
        Me.PnlOnenote.Controls.Add(Me.PnlOneNoteSync)
        Me.PnlOnenote.Controls.Add(Me.cboOnenoteTarget)
        Me.PnlOnenote.Controls.Add(Me.lblOneNoteTaregetBook)
        Me.PnlOnenote.Controls.Add(Me.lblOnenoteSrcBooks)
        Me.PnlOnenote.Location = New System.Drawing.Point(9, 226)
        Me.PnlOnenote.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PnlOnenote.Name = "PnlOnenote"
        Me.PnlOnenote.Size = New System.Drawing.Size(289, 318)
        Me.PnlOnenote.TabIndex = 19
        Me.PnlOnenote.Visible = False
        '
        'PnlOnenoteSrcSelect
        '
        Me.PnlOnenoteSrcSelect.Controls.Add(Me.btnOnenoteSrc)
        Me.PnlOnenoteSrcSelect.Controls.Add(Me.LblOnenoteSrcSelected)
        Me.PnlOnenoteSrcSelect.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.PnlOnenoteSrcSelect.Location = New System.Drawing.Point(0, 86)
        Me.PnlOnenoteSrcSelect.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PnlOnenoteSrcSelect.Name = "PnlOnenoteSrcSelect"
        Me.PnlOnenoteSrcSelect.Size = New System.Drawing.Size(286, 55)
        Me.PnlOnenoteSrcSelect.TabIndex = 18
        '
        'btnOnenoteSrc
        '
        Me.btnOnenoteSrc.BackColor = System.Drawing.SystemColors.Control
        Me.btnOnenoteSrc.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.btnOnenoteSrc.Location = New System.Drawing.Point(195, 4)
        Me.btnOnenoteSrc.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnOnenoteSrc.Name = "btnOnenoteSrc"
        Me.btnOnenoteSrc.Size = New System.Drawing.Size(82, 31)
        Me.btnOnenoteSrc.TabIndex = 13
        Me.btnOnenoteSrc.Text = "선택"
        Me.btnOnenoteSrc.UseVisualStyleBackColor = False
        '
        'LblOnenoteSrcSelected
        '
        Me.LblOnenoteSrcSelected.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.LblOnenoteSrcSelected.Location = New System.Drawing.Point(5, 9)
        Me.LblOnenoteSrcSelected.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblOnenoteSrcSelected.Name = "LblOnenoteSrcSelected"
        Me.LblOnenoteSrcSelected.Size = New System.Drawing.Size(180, 38)
        Me.LblOnenoteSrcSelected.TabIndex = 12
        Me.LblOnenoteSrcSelected.Text = "1 개의 노트북 선택됨"
        '
        'PnlOneNoteSync
        '
        Me.PnlOneNoteSync.Controls.Add(Me.rdoOneNoteSrcAll)
        Me.PnlOneNoteSync.Controls.Add(Me.rdoOneNoteSrcSelect)
        Me.PnlOneNoteSync.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.PnlOneNoteSync.Location = New System.Drawing.Point(8, 29)
        Me.PnlOneNoteSync.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PnlOneNoteSync.Name = "PnlOneNoteSync"
        Me.PnlOneNoteSync.Size = New System.Drawing.Size(269, 50)
        Me.PnlOneNoteSync.TabIndex = 4
        '
        'rdoOneNoteSrcAll
        '
        Me.rdoOneNoteSrcAll.AutoSize = True
        Me.rdoOneNoteSrcAll.Checked = True
        Me.rdoOneNoteSrcAll.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.rdoOneNoteSrcAll.Location = New System.Drawing.Point(0, 0)
        Me.rdoOneNoteSrcAll.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rdoOneNoteSrcAll.Name = "rdoOneNoteSrcAll"
        Me.rdoOneNoteSrcAll.Size = New System.Drawing.Size(110, 20)
        Me.rdoOneNoteSrcAll.TabIndex = 10
        Me.rdoOneNoteSrcAll.TabStop = True
        Me.rdoOneNoteSrcAll.Text = "All Notebooks"
        Me.rdoOneNoteSrcAll.UseVisualStyleBackColor = True
        '
        'rdoOneNoteSrcSelect
        '
        Me.rdoOneNoteSrcSelect.AutoSize = True
        Me.rdoOneNoteSrcSelect.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.rdoOneNoteSrcSelect.Location = New System.Drawing.Point(0, 28)
        Me.rdoOneNoteSrcSelect.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rdoOneNoteSrcSelect.Name = "rdoOneNoteSrcSelect"
        Me.rdoOneNoteSrcSelect.Size = New System.Drawing.Size(132, 20)
        Me.rdoOneNoteSrcSelect.TabIndex = 11
        Me.rdoOneNoteSrcSelect.Text = "Select Notebooks"
        Me.rdoOneNoteSrcSelect.UseVisualStyleBackColor = True
        '
        'cboOnenoteTarget
        '
        Me.cboOnenoteTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOnenoteTarget.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.cboOnenoteTarget.FormattingEnabled = True
        Me.cboOnenoteTarget.Location = New System.Drawing.Point(5, 172)
        Me.cboOnenoteTarget.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cboOnenoteTarget.Name = "cboOnenoteTarget"
        Me.cboOnenoteTarget.Size = New System.Drawing.Size(272, 25)
        Me.cboOnenoteTarget.TabIndex = 15
        '
        'lblOneNoteTaregetBook
        '
        Me.lblOneNoteTaregetBook.AutoSize = True
        Me.lblOneNoteTaregetBook.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lblOneNoteTaregetBook.Location = New System.Drawing.Point(2, 150)
        Me.lblOneNoteTaregetBook.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOneNoteTaregetBook.Name = "lblOneNoteTaregetBook"
        Me.lblOneNoteTaregetBook.Size = New System.Drawing.Size(86, 16)
        Me.lblOneNoteTaregetBook.TabIndex = 14
        Me.lblOneNoteTaregetBook.Text = "저장될 노트북 :"
        '
        'lblOnenoteSrcBooks
        '
        Me.lblOnenoteSrcBooks.AutoSize = True
        Me.lblOnenoteSrcBooks.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lblOnenoteSrcBooks.Location = New System.Drawing.Point(2, 10)
        Me.lblOnenoteSrcBooks.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblOnenoteSrcBooks.Name = "lblOnenoteSrcBooks"
        Me.lblOnenoteSrcBooks.Size = New System.Drawing.Size(49, 16)
        Me.lblOnenoteSrcBooks.TabIndex = 9
        Me.lblOnenoteSrcBooks.Text = "동기화 :"
        '
        'picOnenoteFullLogo
        '
        Me.picOnenoteFullLogo.BackgroundImage = CType(resources.GetObject("picOnenoteFullLogo.BackgroundImage"), System.Drawing.Image)
        Me.picOnenoteFullLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.picOnenoteFullLogo.Location = New System.Drawing.Point(30, 35)
        Me.picOnenoteFullLogo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.picOnenoteFullLogo.Name = "picOnenoteFullLogo"
        Me.picOnenoteFullLogo.Size = New System.Drawing.Size(240, 51)
        Me.picOnenoteFullLogo.TabIndex = 5
        Me.picOnenoteFullLogo.TabStop = False
        '
        'lbOnenoteLogin
        '
        Me.lbOnenoteLogin.AutoSize = True
        Me.lbOnenoteLogin.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lbOnenoteLogin.Location = New System.Drawing.Point(8, 125)
        Me.lbOnenoteLogin.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbOnenoteLogin.Name = "lbOnenoteLogin"
        Me.lbOnenoteLogin.Size = New System.Drawing.Size(86, 16)
        Me.lbOnenoteLogin.TabIndex = 6
        Me.lbOnenoteLogin.Text = "로그인된 계정 :"
        '
        'lbOnenoteEmail
        '
        Me.lbOnenoteEmail.AutoSize = True
        Me.lbOnenoteEmail.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lbOnenoteEmail.Location = New System.Drawing.Point(8, 152)
        Me.lbOnenoteEmail.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbOnenoteEmail.Name = "lbOnenoteEmail"
        Me.lbOnenoteEmail.Size = New System.Drawing.Size(92, 16)
        Me.lbOnenoteEmail.TabIndex = 7
        Me.lbOnenoteEmail.Text = "sampleuser01"
        '
        'lbOnenoteSignState
        '
        Me.lbOnenoteSignState.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.lbOnenoteSignState.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel)
        Me.lbOnenoteSignState.ForeColor = System.Drawing.Color.White
        Me.lbOnenoteSignState.Location = New System.Drawing.Point(8, 180)
        Me.lbOnenoteSignState.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbOnenoteSignState.Name = "lbOnenoteSignState"
        Me.lbOnenoteSignState.Size = New System.Drawing.Size(282, 31)
        Me.lbOnenoteSignState.TabIndex = 8
        Me.lbOnenoteSignState.Text = "Sign in"
        Me.lbOnenoteSignState.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SurviceList
        '
        Me.SurviceList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SurviceList.Controls.Add(Me.EvernotePanel)
        Me.SurviceList.Controls.Add(Me.DropboxPanel)
        Me.SurviceList.Controls.Add(Me.OnenotePanel)
        Me.SurviceList.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.SurviceList.Location = New System.Drawing.Point(10, 56)
        Me.SurviceList.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.SurviceList.Name = "SurviceList"
        Me.SurviceList.Size = New System.Drawing.Size(238, 544)
        Me.SurviceList.TabIndex = 1
        '
        'EvernotePanel
        '
        Me.EvernotePanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(174, Byte), Integer), CType(CType(173, Byte), Integer), CType(CType(174, Byte), Integer))
        Me.EvernotePanel.Controls.Add(Me.lbEvernoteID)
        Me.EvernotePanel.Controls.Add(Me.lbEvernoteName)
        Me.EvernotePanel.Controls.Add(Me.picEvernotelogo)
        Me.EvernotePanel.Location = New System.Drawing.Point(4, 4)
        Me.EvernotePanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.EvernotePanel.Name = "EvernotePanel"
        Me.EvernotePanel.Size = New System.Drawing.Size(228, 82)
        Me.EvernotePanel.TabIndex = 0
        '
        'lbEvernoteID
        '
        Me.lbEvernoteID.Font = New System.Drawing.Font("Arial Narrow", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.lbEvernoteID.Location = New System.Drawing.Point(86, 41)
        Me.lbEvernoteID.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbEvernoteID.Name = "lbEvernoteID"
        Me.lbEvernoteID.Size = New System.Drawing.Size(132, 28)
        Me.lbEvernoteID.TabIndex = 2
        Me.lbEvernoteID.Text = "Evernote"
        Me.lbEvernoteID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbEvernoteName
        '
        Me.lbEvernoteName.AutoSize = True
        Me.lbEvernoteName.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbEvernoteName.Location = New System.Drawing.Point(86, 11)
        Me.lbEvernoteName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbEvernoteName.Name = "lbEvernoteName"
        Me.lbEvernoteName.Size = New System.Drawing.Size(88, 23)
        Me.lbEvernoteName.TabIndex = 1
        Me.lbEvernoteName.Text = "Evernote"
        '
        'picEvernotelogo
        '
        Me.picEvernotelogo.BackgroundImage = My.Resources.Resources.evernote70
        Me.picEvernotelogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picEvernotelogo.Location = New System.Drawing.Point(4, 4)
        Me.picEvernotelogo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.picEvernotelogo.Name = "picEvernotelogo"
        Me.picEvernotelogo.Size = New System.Drawing.Size(75, 75)
        Me.picEvernotelogo.TabIndex = 0
        Me.picEvernotelogo.TabStop = False
        '
        'DropboxPanel
        '
        Me.DropboxPanel.Controls.Add(Me.lbDropboxID)
        Me.DropboxPanel.Controls.Add(Me.lbDropboxName)
        Me.DropboxPanel.Controls.Add(Me.picDropboxlogo)
        Me.DropboxPanel.Location = New System.Drawing.Point(4, 94)
        Me.DropboxPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DropboxPanel.Name = "DropboxPanel"
        Me.DropboxPanel.Size = New System.Drawing.Size(228, 82)
        Me.DropboxPanel.TabIndex = 3
        '
        'lbDropboxID
        '
        Me.lbDropboxID.Font = New System.Drawing.Font("Arial Narrow", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.lbDropboxID.Location = New System.Drawing.Point(86, 42)
        Me.lbDropboxID.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbDropboxID.Name = "lbDropboxID"
        Me.lbDropboxID.Size = New System.Drawing.Size(132, 30)
        Me.lbDropboxID.TabIndex = 2
        Me.lbDropboxID.Text = "dropbox"
        Me.lbDropboxID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbDropboxName
        '
        Me.lbDropboxName.AutoSize = True
        Me.lbDropboxName.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDropboxName.Location = New System.Drawing.Point(86, 12)
        Me.lbDropboxName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbDropboxName.Name = "lbDropboxName"
        Me.lbDropboxName.Size = New System.Drawing.Size(84, 23)
        Me.lbDropboxName.TabIndex = 1
        Me.lbDropboxName.Text = "Dropbox"
        '
        'picDropboxlogo
        '
        Me.picDropboxlogo.BackgroundImage = My.Resources.Resources.dropbox
        Me.picDropboxlogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picDropboxlogo.Location = New System.Drawing.Point(4, 4)
        Me.picDropboxlogo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.picDropboxlogo.Name = "picDropboxlogo"
        Me.picDropboxlogo.Size = New System.Drawing.Size(75, 75)
        Me.picDropboxlogo.TabIndex = 0
        Me.picDropboxlogo.TabStop = False
        '
        'OnenotePanel
        '
        Me.OnenotePanel.Controls.Add(Me.lbOnenoteID)
        Me.OnenotePanel.Controls.Add(Me.lbOnenoteName)
        Me.OnenotePanel.Controls.Add(Me.picOnenoteLogo)
        Me.OnenotePanel.Location = New System.Drawing.Point(4, 184)
        Me.OnenotePanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.OnenotePanel.Name = "OnenotePanel"
        Me.OnenotePanel.Size = New System.Drawing.Size(228, 82)
        Me.OnenotePanel.TabIndex = 4
        '
        'lbOnenoteID
        '
        Me.lbOnenoteID.Font = New System.Drawing.Font("Arial Narrow", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(0, Byte))
        Me.lbOnenoteID.Location = New System.Drawing.Point(86, 42)
        Me.lbOnenoteID.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbOnenoteID.Name = "lbOnenoteID"
        Me.lbOnenoteID.Size = New System.Drawing.Size(132, 30)
        Me.lbOnenoteID.TabIndex = 2
        Me.lbOnenoteID.Text = "onenote"
        Me.lbOnenoteID.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbOnenoteName
        '
        Me.lbOnenoteName.AutoSize = True
        Me.lbOnenoteName.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbOnenoteName.Location = New System.Drawing.Point(86, 12)
        Me.lbOnenoteName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbOnenoteName.Name = "lbOnenoteName"
        Me.lbOnenoteName.Size = New System.Drawing.Size(88, 23)
        Me.lbOnenoteName.TabIndex = 1
        Me.lbOnenoteName.Text = "OneNote"
        '
        'picOnenoteLogo
        '
        Me.picOnenoteLogo.BackgroundImage = CType(resources.GetObject("picOnenoteLogo.BackgroundImage"), System.Drawing.Image)
        Me.picOnenoteLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.picOnenoteLogo.Location = New System.Drawing.Point(4, 4)
        Me.picOnenoteLogo.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.picOnenoteLogo.Name = "picOnenoteLogo"
        Me.picOnenoteLogo.Size = New System.Drawing.Size(75, 75)
        Me.picOnenoteLogo.TabIndex = 0
        Me.picOnenoteLogo.TabStop = False
        '
        'DropboxListPanel
        '
        Me.DropboxListPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DropboxListPanel.Controls.Add(Me.DropboxLogingPanel)
        Me.DropboxListPanel.Controls.Add(Me.PictureBox2)
        Me.DropboxListPanel.Controls.Add(Me.lbDropboxLogin)
        Me.DropboxListPanel.Controls.Add(Me.lbDropboxEmail)
        Me.DropboxListPanel.Controls.Add(Me.lbDropboxSignState)
        Me.DropboxListPanel.Location = New System.Drawing.Point(256, 56)
        Me.DropboxListPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DropboxListPanel.Name = "DropboxListPanel"
        Me.DropboxListPanel.Size = New System.Drawing.Size(301, 544)
        Me.DropboxListPanel.TabIndex = 19
        Me.DropboxListPanel.Visible = False
        '
        'DropboxLogingPanel
        '
        Me.DropboxLogingPanel.Controls.Add(Me.ViewDropboxSelectCntPanel)
        Me.DropboxLogingPanel.Controls.Add(Me.Panel9)
        Me.DropboxLogingPanel.Controls.Add(Me.lbDropboxSync)
        Me.DropboxLogingPanel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.DropboxLogingPanel.Location = New System.Drawing.Point(5, 221)
        Me.DropboxLogingPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DropboxLogingPanel.Name = "DropboxLogingPanel"
        Me.DropboxLogingPanel.Size = New System.Drawing.Size(289, 301)
        Me.DropboxLogingPanel.TabIndex = 18
        '
        'ViewDropboxSelectCntPanel
        '
        Me.ViewDropboxSelectCntPanel.Controls.Add(Me.btSelectDropbox)
        Me.ViewDropboxSelectCntPanel.Controls.Add(Me.lbSelectDropboxCnt)
        Me.ViewDropboxSelectCntPanel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.ViewDropboxSelectCntPanel.Location = New System.Drawing.Point(0, 86)
        Me.ViewDropboxSelectCntPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ViewDropboxSelectCntPanel.Name = "ViewDropboxSelectCntPanel"
        Me.ViewDropboxSelectCntPanel.Size = New System.Drawing.Size(286, 55)
        Me.ViewDropboxSelectCntPanel.TabIndex = 18
        '
        'btSelectDropbox
        '
        Me.btSelectDropbox.BackColor = System.Drawing.SystemColors.Control
        Me.btSelectDropbox.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.btSelectDropbox.Location = New System.Drawing.Point(195, 4)
        Me.btSelectDropbox.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btSelectDropbox.Name = "btSelectDropbox"
        Me.btSelectDropbox.Size = New System.Drawing.Size(82, 31)
        Me.btSelectDropbox.TabIndex = 13
        Me.btSelectDropbox.Text = "선택"
        Me.btSelectDropbox.UseVisualStyleBackColor = False
        '
        'lbSelectDropboxCnt
        '
        Me.lbSelectDropboxCnt.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lbSelectDropboxCnt.Location = New System.Drawing.Point(5, 9)
        Me.lbSelectDropboxCnt.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbSelectDropboxCnt.Name = "lbSelectDropboxCnt"
        Me.lbSelectDropboxCnt.Size = New System.Drawing.Size(180, 38)
        Me.lbSelectDropboxCnt.TabIndex = 12
        Me.lbSelectDropboxCnt.Text = "0 개의 노트북 선택됨"
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.rbDropboxAllnote)
        Me.Panel9.Controls.Add(Me.rbDropboxSelectnote)
        Me.Panel9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.Panel9.Location = New System.Drawing.Point(6, 29)
        Me.Panel9.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(270, 50)
        Me.Panel9.TabIndex = 4
        '
        'rbDropboxAllnote
        '
        Me.rbDropboxAllnote.AutoSize = True
        Me.rbDropboxAllnote.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.rbDropboxAllnote.Location = New System.Drawing.Point(0, 0)
        Me.rbDropboxAllnote.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rbDropboxAllnote.Name = "rbDropboxAllnote"
        Me.rbDropboxAllnote.Size = New System.Drawing.Size(110, 20)
        Me.rbDropboxAllnote.TabIndex = 10
        Me.rbDropboxAllnote.TabStop = True
        Me.rbDropboxAllnote.Text = "All Notebooks"
        Me.rbDropboxAllnote.UseVisualStyleBackColor = True
        '
        'rbDropboxSelectnote
        '
        Me.rbDropboxSelectnote.AutoSize = True
        Me.rbDropboxSelectnote.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.rbDropboxSelectnote.Location = New System.Drawing.Point(0, 28)
        Me.rbDropboxSelectnote.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rbDropboxSelectnote.Name = "rbDropboxSelectnote"
        Me.rbDropboxSelectnote.Size = New System.Drawing.Size(132, 20)
        Me.rbDropboxSelectnote.TabIndex = 11
        Me.rbDropboxSelectnote.TabStop = True
        Me.rbDropboxSelectnote.Text = "Select Notebooks"
        Me.rbDropboxSelectnote.UseVisualStyleBackColor = True
        '
        'lbDropboxSync
        '
        Me.lbDropboxSync.AutoSize = True
        Me.lbDropboxSync.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lbDropboxSync.Location = New System.Drawing.Point(2, 10)
        Me.lbDropboxSync.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbDropboxSync.Name = "lbDropboxSync"
        Me.lbDropboxSync.Size = New System.Drawing.Size(49, 16)
        Me.lbDropboxSync.TabIndex = 9
        Me.lbDropboxSync.Text = "동기화 :"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackgroundImage = My.Resources.Resources._16_drop
        Me.PictureBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox2.Location = New System.Drawing.Point(30, 35)
        Me.PictureBox2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(240, 51)
        Me.PictureBox2.TabIndex = 5
        Me.PictureBox2.TabStop = False
        '
        'lbDropboxLogin
        '
        Me.lbDropboxLogin.AutoSize = True
        Me.lbDropboxLogin.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lbDropboxLogin.Location = New System.Drawing.Point(8, 125)
        Me.lbDropboxLogin.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbDropboxLogin.Name = "lbDropboxLogin"
        Me.lbDropboxLogin.Size = New System.Drawing.Size(86, 16)
        Me.lbDropboxLogin.TabIndex = 6
        Me.lbDropboxLogin.Text = "로그인된 계정 :"
        '
        'lbDropboxEmail
        '
        Me.lbDropboxEmail.AutoSize = True
        Me.lbDropboxEmail.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lbDropboxEmail.Location = New System.Drawing.Point(8, 152)
        Me.lbDropboxEmail.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbDropboxEmail.Name = "lbDropboxEmail"
        Me.lbDropboxEmail.Size = New System.Drawing.Size(92, 16)
        Me.lbDropboxEmail.TabIndex = 7
        Me.lbDropboxEmail.Text = "sampleuser01"
        '
        'lbDropboxSignState
        '
        Me.lbDropboxSignState.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(126, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.lbDropboxSignState.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel)
        Me.lbDropboxSignState.ForeColor = System.Drawing.Color.White
        Me.lbDropboxSignState.Location = New System.Drawing.Point(8, 180)
        Me.lbDropboxSignState.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbDropboxSignState.Name = "lbDropboxSignState"
        Me.lbDropboxSignState.Size = New System.Drawing.Size(282, 31)
        Me.lbDropboxSignState.TabIndex = 8
        Me.lbDropboxSignState.Text = "Sign in"
        Me.lbDropboxSignState.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbOBVANOR_ACCOUNT_DESC1
        '
        Me.lbOBVANOR_ACCOUNT_DESC1.AutoSize = True
        Me.lbOBVANOR_ACCOUNT_DESC1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbOBVANOR_ACCOUNT_DESC1.Location = New System.Drawing.Point(8, 29)
        Me.lbOBVANOR_ACCOUNT_DESC1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbOBVANOR_ACCOUNT_DESC1.Name = "lbOBVANOR_ACCOUNT_DESC1"
        Me.lbOBVANOR_ACCOUNT_DESC1.Size = New System.Drawing.Size(297, 17)
        Me.lbOBVANOR_ACCOUNT_DESC1.TabIndex = 0
        Me.lbOBVANOR_ACCOUNT_DESC1.Text = "Manage accounts set up with your Miralix."
        '
        'EvernoteListPanel
        '
        Me.EvernoteListPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.EvernoteListPanel.Controls.Add(Me.EvernoteLogingPanel)
        Me.EvernoteListPanel.Controls.Add(Me.PictureBox1)
        Me.EvernoteListPanel.Controls.Add(Me.lbLogin)
        Me.EvernoteListPanel.Controls.Add(Me.lbEvernoteEmail)
        Me.EvernoteListPanel.Controls.Add(Me.lbSignState)
        Me.EvernoteListPanel.Location = New System.Drawing.Point(256, 56)
        Me.EvernoteListPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.EvernoteListPanel.Name = "EvernoteListPanel"
        Me.EvernoteListPanel.Size = New System.Drawing.Size(301, 544)
        Me.EvernoteListPanel.TabIndex = 2
        '
        'EvernoteLogingPanel
        '
        Me.EvernoteLogingPanel.Controls.Add(Me.btnCreatenote)
        Me.EvernoteLogingPanel.Controls.Add(Me.tbNoteBookName)
        Me.EvernoteLogingPanel.Controls.Add(Me.ViewSelectCntPanel)
        Me.EvernoteLogingPanel.Controls.Add(Me.Panel2)
        Me.EvernoteLogingPanel.Controls.Add(Me.lbContent)
        Me.EvernoteLogingPanel.Controls.Add(Me.Panel5)
        Me.EvernoteLogingPanel.Controls.Add(Me.btAddNotebook)
        Me.EvernoteLogingPanel.Controls.Add(Me.cbNotebooklist)
        Me.EvernoteLogingPanel.Controls.Add(Me.lbSavenote)
        Me.EvernoteLogingPanel.Controls.Add(Me.lbSync)
        Me.EvernoteLogingPanel.Location = New System.Drawing.Point(5, 221)
        Me.EvernoteLogingPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.EvernoteLogingPanel.Name = "EvernoteLogingPanel"
        Me.EvernoteLogingPanel.Size = New System.Drawing.Size(289, 318)
        Me.EvernoteLogingPanel.TabIndex = 18
        '
        'btnCreatenote
        '
        Me.btnCreatenote.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.btnCreatenote.Location = New System.Drawing.Point(204, 209)
        Me.btnCreatenote.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnCreatenote.Name = "btnCreatenote"
        Me.btnCreatenote.Size = New System.Drawing.Size(81, 25)
        Me.btnCreatenote.TabIndex = 20
        Me.btnCreatenote.Text = "Createsess"
        Me.btnCreatenote.UseVisualStyleBackColor = True
        Me.btnCreatenote.Visible = False
        '
        'tbNoteBookName
        '
        Me.tbNoteBookName.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.tbNoteBookName.Location = New System.Drawing.Point(5, 174)
        Me.tbNoteBookName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbNoteBookName.Name = "tbNoteBookName"
        Me.tbNoteBookName.Size = New System.Drawing.Size(224, 21)
        Me.tbNoteBookName.TabIndex = 19
        Me.tbNoteBookName.Visible = False
        '
        'ViewSelectCntPanel
        '
        Me.ViewSelectCntPanel.Controls.Add(Me.btSelect)
        Me.ViewSelectCntPanel.Controls.Add(Me.lbSelectEvernoteCnt)
        Me.ViewSelectCntPanel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.ViewSelectCntPanel.Location = New System.Drawing.Point(0, 86)
        Me.ViewSelectCntPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ViewSelectCntPanel.Name = "ViewSelectCntPanel"
        Me.ViewSelectCntPanel.Size = New System.Drawing.Size(286, 55)
        Me.ViewSelectCntPanel.TabIndex = 18
        '
        'btSelect
        '
        Me.btSelect.BackColor = System.Drawing.SystemColors.Control
        Me.btSelect.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.btSelect.Location = New System.Drawing.Point(195, 4)
        Me.btSelect.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btSelect.Name = "btSelect"
        Me.btSelect.Size = New System.Drawing.Size(82, 31)
        Me.btSelect.TabIndex = 13
        Me.btSelect.Text = "선택"
        Me.btSelect.UseVisualStyleBackColor = False
        '
        'lbSelectEvernoteCnt
        '
        Me.lbSelectEvernoteCnt.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lbSelectEvernoteCnt.Location = New System.Drawing.Point(5, 9)
        Me.lbSelectEvernoteCnt.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbSelectEvernoteCnt.Name = "lbSelectEvernoteCnt"
        Me.lbSelectEvernoteCnt.Size = New System.Drawing.Size(180, 38)
        Me.lbSelectEvernoteCnt.TabIndex = 12
        Me.lbSelectEvernoteCnt.Text = "1 개의 노트북 선택됨"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.rbImageandData)
        Me.Panel2.Controls.Add(Me.rbImageOnly)
        Me.Panel2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.Panel2.Location = New System.Drawing.Point(25, 251)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(251, 50)
        Me.Panel2.TabIndex = 4
        Me.Panel2.Visible = False
        '
        'rbImageandData
        '
        Me.rbImageandData.AutoSize = True
        Me.rbImageandData.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.rbImageandData.Location = New System.Drawing.Point(0, 26)
        Me.rbImageandData.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rbImageandData.Name = "rbImageandData"
        Me.rbImageandData.Size = New System.Drawing.Size(127, 20)
        Me.rbImageandData.TabIndex = 19
        Me.rbImageandData.TabStop = True
        Me.rbImageandData.Text = "Images and Data"
        Me.rbImageandData.UseVisualStyleBackColor = True
        '
        'rbImageOnly
        '
        Me.rbImageOnly.AutoSize = True
        Me.rbImageOnly.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.rbImageOnly.Location = New System.Drawing.Point(0, 0)
        Me.rbImageOnly.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rbImageOnly.Name = "rbImageOnly"
        Me.rbImageOnly.Size = New System.Drawing.Size(102, 20)
        Me.rbImageOnly.TabIndex = 18
        Me.rbImageOnly.TabStop = True
        Me.rbImageOnly.Text = "Images Only"
        Me.rbImageOnly.UseVisualStyleBackColor = True
        '
        'lbContent
        '
        Me.lbContent.AutoSize = True
        Me.lbContent.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.lbContent.Location = New System.Drawing.Point(2, 232)
        Me.lbContent.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbContent.Name = "lbContent"
        Me.lbContent.Size = New System.Drawing.Size(52, 17)
        Me.lbContent.TabIndex = 17
        Me.lbContent.Text = "컨텐츠 :"
        Me.lbContent.Visible = False
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.rbAllnote)
        Me.Panel5.Controls.Add(Me.rbSelectnote)
        Me.Panel5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.Panel5.Location = New System.Drawing.Point(8, 29)
        Me.Panel5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(269, 50)
        Me.Panel5.TabIndex = 4
        '
        'rbAllnote
        '
        Me.rbAllnote.AutoSize = True
        Me.rbAllnote.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.rbAllnote.Location = New System.Drawing.Point(0, 0)
        Me.rbAllnote.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rbAllnote.Name = "rbAllnote"
        Me.rbAllnote.Size = New System.Drawing.Size(110, 20)
        Me.rbAllnote.TabIndex = 10
        Me.rbAllnote.TabStop = True
        Me.rbAllnote.Text = "All Notebooks"
        Me.rbAllnote.UseVisualStyleBackColor = True
        '
        'rbSelectnote
        '
        Me.rbSelectnote.AutoSize = True
        Me.rbSelectnote.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.rbSelectnote.Location = New System.Drawing.Point(0, 28)
        Me.rbSelectnote.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rbSelectnote.Name = "rbSelectnote"
        Me.rbSelectnote.Size = New System.Drawing.Size(132, 20)
        Me.rbSelectnote.TabIndex = 11
        Me.rbSelectnote.TabStop = True
        Me.rbSelectnote.Text = "Select Notebooks"
        Me.rbSelectnote.UseVisualStyleBackColor = True
        '
        'btAddNotebook
        '
        Me.btAddNotebook.BackgroundImage = My.Resources.Resources.e_p
        Me.btAddNotebook.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btAddNotebook.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.btAddNotebook.Location = New System.Drawing.Point(235, 172)
        Me.btAddNotebook.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btAddNotebook.Name = "btAddNotebook"
        Me.btAddNotebook.Size = New System.Drawing.Size(50, 25)
        Me.btAddNotebook.TabIndex = 16
        Me.btAddNotebook.UseVisualStyleBackColor = True
        '
        'cbNotebooklist
        '
        Me.cbNotebooklist.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.cbNotebooklist.FormattingEnabled = True
        Me.cbNotebooklist.Location = New System.Drawing.Point(5, 172)
        Me.cbNotebooklist.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cbNotebooklist.Name = "cbNotebooklist"
        Me.cbNotebooklist.Size = New System.Drawing.Size(224, 25)
        Me.cbNotebooklist.TabIndex = 15
        '
        'lbSavenote
        '
        Me.lbSavenote.AutoSize = True
        Me.lbSavenote.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lbSavenote.Location = New System.Drawing.Point(2, 150)
        Me.lbSavenote.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbSavenote.Name = "lbSavenote"
        Me.lbSavenote.Size = New System.Drawing.Size(86, 16)
        Me.lbSavenote.TabIndex = 14
        Me.lbSavenote.Text = "저장될 노트북 :"
        '
        'lbSync
        '
        Me.lbSync.AutoSize = True
        Me.lbSync.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lbSync.Location = New System.Drawing.Point(2, 10)
        Me.lbSync.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbSync.Name = "lbSync"
        Me.lbSync.Size = New System.Drawing.Size(49, 16)
        Me.lbSync.TabIndex = 9
        Me.lbSync.Text = "동기화 :"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImage = My.Resources.Resources._16_ever
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox1.Location = New System.Drawing.Point(30, 35)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(240, 51)
        Me.PictureBox1.TabIndex = 5
        Me.PictureBox1.TabStop = False
        '
        'lbLogin
        '
        Me.lbLogin.AutoSize = True
        Me.lbLogin.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lbLogin.Location = New System.Drawing.Point(8, 125)
        Me.lbLogin.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbLogin.Name = "lbLogin"
        Me.lbLogin.Size = New System.Drawing.Size(86, 16)
        Me.lbLogin.TabIndex = 6
        Me.lbLogin.Text = "로그인된 계정 :"
        '
        'lbEvernoteEmail
        '
        Me.lbEvernoteEmail.AutoSize = True
        Me.lbEvernoteEmail.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lbEvernoteEmail.Location = New System.Drawing.Point(8, 152)
        Me.lbEvernoteEmail.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbEvernoteEmail.Name = "lbEvernoteEmail"
        Me.lbEvernoteEmail.Size = New System.Drawing.Size(92, 16)
        Me.lbEvernoteEmail.TabIndex = 7
        Me.lbEvernoteEmail.Text = "sampleuser01"
        '
        'lbSignState
        '
        Me.lbSignState.BackColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(193, Byte), Integer), CType(CType(66, Byte), Integer))
        Me.lbSignState.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel)
        Me.lbSignState.ForeColor = System.Drawing.Color.White
        Me.lbSignState.Location = New System.Drawing.Point(8, 180)
        Me.lbSignState.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbSignState.Name = "lbSignState"
        Me.lbSignState.Size = New System.Drawing.Size(282, 31)
        Me.lbSignState.TabIndex = 8
        Me.lbSignState.Text = "Sign in"
        Me.lbSignState.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DevicePage
        '
        Me.DevicePage.Controls.Add(Me.Group_Marker)
        Me.DevicePage.Controls.Add(Me.Group_Pen)
        Me.DevicePage.Location = New System.Drawing.Point(4, 24)
        Me.DevicePage.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DevicePage.Name = "DevicePage"
        Me.DevicePage.Size = New System.Drawing.Size(586, 723)
        Me.DevicePage.TabIndex = 6
        Me.DevicePage.Text = "Devices"
        Me.DevicePage.UseVisualStyleBackColor = True
        '
        'Group_Marker
        '
        Me.Group_Marker.BackColor = System.Drawing.Color.Transparent
        Me.Group_Marker.Controls.Add(Me.lblFWLastest)
        Me.Group_Marker.Controls.Add(Me.btnFWUpdate)
        Me.Group_Marker.Controls.Add(Me.lblFwUpdate)
        Me.Group_Marker.Controls.Add(Me.pAudioSetting)
        Me.Group_Marker.Controls.Add(Me.BoardHSizeList)
        Me.Group_Marker.Controls.Add(Me.BoardVSizeList)
        Me.Group_Marker.Controls.Add(Me.lblBoardHSize)
        Me.Group_Marker.Controls.Add(Me.lblBoardVSize)
        Me.Group_Marker.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Marker.Location = New System.Drawing.Point(8, 416)
        Me.Group_Marker.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_Marker.Name = "Group_Marker"
        Me.Group_Marker.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_Marker.Size = New System.Drawing.Size(568, 402)
        Me.Group_Marker.TabIndex = 8
        Me.Group_Marker.TabStop = False
        Me.Group_Marker.Text = "Obvanor Smart Marker"
        '
        'lblFWLastest
        '
        Me.lblFWLastest.AutoSize = True
        Me.lblFWLastest.Location = New System.Drawing.Point(15, 249)
        Me.lblFWLastest.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFWLastest.Name = "lblFWLastest"
        Me.lblFWLastest.Size = New System.Drawing.Size(59, 20)
        Me.lblFWLastest.TabIndex = 13
        Me.lblFWLastest.Text = "Label1"
        '
        'btnFWUpdate
        '
        Me.btnFWUpdate.Location = New System.Drawing.Point(11, 245)
        Me.btnFWUpdate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnFWUpdate.Name = "btnFWUpdate"
        Me.btnFWUpdate.Size = New System.Drawing.Size(529, 36)
        Me.btnFWUpdate.TabIndex = 12
        Me.btnFWUpdate.Text = "Update (Version 4)"
        Me.btnFWUpdate.UseVisualStyleBackColor = True
        '
        'lblFwUpdate
        '
        Me.lblFwUpdate.AutoSize = True
        Me.lblFwUpdate.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFwUpdate.Location = New System.Drawing.Point(8, 220)
        Me.lblFwUpdate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFwUpdate.Name = "lblFwUpdate"
        Me.lblFwUpdate.Size = New System.Drawing.Size(73, 17)
        Me.lblFwUpdate.TabIndex = 11
        Me.lblFwUpdate.Text = "FirmWare"
        '
        'pAudioSetting
        '
        Me.pAudioSetting.Controls.Add(Me.rbBeepAndAudio)
        Me.pAudioSetting.Controls.Add(Me.rbBeep)
        Me.pAudioSetting.Controls.Add(Me.tbAudioVolume)
        Me.pAudioSetting.Controls.Add(Me.lblAudioSetting)
        Me.pAudioSetting.Controls.Add(Me.lblAudioVolume)
        Me.pAudioSetting.Controls.Add(Me.lblAudioMode)
        Me.pAudioSetting.Location = New System.Drawing.Point(8, 102)
        Me.pAudioSetting.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.pAudioSetting.Name = "pAudioSetting"
        Me.pAudioSetting.Size = New System.Drawing.Size(552, 100)
        Me.pAudioSetting.TabIndex = 10
        '
        'rbBeepAndAudio
        '
        Me.rbBeepAndAudio.AutoSize = True
        Me.rbBeepAndAudio.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.rbBeepAndAudio.Location = New System.Drawing.Point(255, 36)
        Me.rbBeepAndAudio.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rbBeepAndAudio.Name = "rbBeepAndAudio"
        Me.rbBeepAndAudio.Size = New System.Drawing.Size(108, 20)
        Me.rbBeepAndAudio.TabIndex = 12
        Me.rbBeepAndAudio.TabStop = True
        Me.rbBeepAndAudio.Text = "Beep && Audio"
        Me.rbBeepAndAudio.UseVisualStyleBackColor = True
        '
        'rbBeep
        '
        Me.rbBeep.AutoSize = True
        Me.rbBeep.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.rbBeep.Location = New System.Drawing.Point(141, 36)
        Me.rbBeep.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rbBeep.Name = "rbBeep"
        Me.rbBeep.Size = New System.Drawing.Size(59, 20)
        Me.rbBeep.TabIndex = 11
        Me.rbBeep.TabStop = True
        Me.rbBeep.Text = "Beep"
        Me.rbBeep.UseVisualStyleBackColor = True
        '
        'tbAudioVolume
        '
        Me.tbAudioVolume.AutoSize = False
        Me.tbAudioVolume.BackColor = System.Drawing.Color.White
        Me.tbAudioVolume.Location = New System.Drawing.Point(131, 65)
        Me.tbAudioVolume.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.tbAudioVolume.Maximum = 255
        Me.tbAudioVolume.Name = "tbAudioVolume"
        Me.tbAudioVolume.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.tbAudioVolume.Size = New System.Drawing.Size(400, 31)
        Me.tbAudioVolume.TabIndex = 10
        Me.tbAudioVolume.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'lblAudioSetting
        '
        Me.lblAudioSetting.AutoSize = True
        Me.lblAudioSetting.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAudioSetting.Location = New System.Drawing.Point(0, 10)
        Me.lblAudioSetting.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAudioSetting.Name = "lblAudioSetting"
        Me.lblAudioSetting.Size = New System.Drawing.Size(109, 17)
        Me.lblAudioSetting.TabIndex = 7
        Me.lblAudioSetting.Text = "Audio Settings :"
        '
        'lblAudioVolume
        '
        Me.lblAudioVolume.AutoSize = True
        Me.lblAudioVolume.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lblAudioVolume.Location = New System.Drawing.Point(6, 65)
        Me.lblAudioVolume.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAudioVolume.Name = "lblAudioVolume"
        Me.lblAudioVolume.Size = New System.Drawing.Size(51, 16)
        Me.lblAudioVolume.TabIndex = 9
        Me.lblAudioVolume.Text = "Volume"
        '
        'lblAudioMode
        '
        Me.lblAudioMode.AutoSize = True
        Me.lblAudioMode.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lblAudioMode.Location = New System.Drawing.Point(6, 36)
        Me.lblAudioMode.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAudioMode.Name = "lblAudioMode"
        Me.lblAudioMode.Size = New System.Drawing.Size(77, 16)
        Me.lblAudioMode.TabIndex = 8
        Me.lblAudioMode.Text = "Audio Mode"
        '
        'BoardHSizeList
        '
        Me.BoardHSizeList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.BoardHSizeList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BoardHSizeList.Enabled = False
        Me.BoardHSizeList.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.BoardHSizeList.FormattingEnabled = True
        Me.BoardHSizeList.Location = New System.Drawing.Point(305, 25)
        Me.BoardHSizeList.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.BoardHSizeList.Name = "BoardHSizeList"
        Me.BoardHSizeList.Size = New System.Drawing.Size(234, 22)
        Me.BoardHSizeList.TabIndex = 2
        Me.BoardHSizeList.Tag = ""
        '
        'BoardVSizeList
        '
        Me.BoardVSizeList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.BoardVSizeList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BoardVSizeList.Enabled = False
        Me.BoardVSizeList.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.BoardVSizeList.FormattingEnabled = True
        Me.BoardVSizeList.Location = New System.Drawing.Point(305, 68)
        Me.BoardVSizeList.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.BoardVSizeList.Name = "BoardVSizeList"
        Me.BoardVSizeList.Size = New System.Drawing.Size(234, 22)
        Me.BoardVSizeList.TabIndex = 2
        Me.BoardVSizeList.Tag = ""
        '
        'lblBoardHSize
        '
        Me.lblBoardHSize.AutoSize = True
        Me.lblBoardHSize.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBoardHSize.Location = New System.Drawing.Point(8, 29)
        Me.lblBoardHSize.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBoardHSize.Name = "lblBoardHSize"
        Me.lblBoardHSize.Size = New System.Drawing.Size(209, 17)
        Me.lblBoardHSize.TabIndex = 6
        Me.lblBoardHSize.Text = "Default Board Size (Horizontal)"
        '
        'lblBoardVSize
        '
        Me.lblBoardVSize.AutoSize = True
        Me.lblBoardVSize.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBoardVSize.Location = New System.Drawing.Point(8, 71)
        Me.lblBoardVSize.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBoardVSize.Name = "lblBoardVSize"
        Me.lblBoardVSize.Size = New System.Drawing.Size(191, 17)
        Me.lblBoardVSize.TabIndex = 6
        Me.lblBoardVSize.Text = "Default Board Size (Vertical)"
        '
        'Group_Pen
        '
        Me.Group_Pen.BackColor = System.Drawing.Color.Transparent
        Me.Group_Pen.Controls.Add(Me.chkShowCursor)
        Me.Group_Pen.Controls.Add(Me.grpReceiverOrientation)
        Me.Group_Pen.Controls.Add(Me.lblDoubleclick)
        Me.Group_Pen.Controls.Add(Me.DefaultPaperSizeList)
        Me.Group_Pen.Controls.Add(Me.lblGestures)
        Me.Group_Pen.Controls.Add(Me.lblPenPaperSize)
        Me.Group_Pen.Controls.Add(Me.lblCounterclockwise)
        Me.Group_Pen.Controls.Add(Me.ComboCircleClockwise)
        Me.Group_Pen.Controls.Add(Me.ComboDoubleClick)
        Me.Group_Pen.Controls.Add(Me.ComboCircleCounterClockwise)
        Me.Group_Pen.Controls.Add(Me.lblClockwise)
        Me.Group_Pen.Controls.Add(Me.PicDoubleClick)
        Me.Group_Pen.Controls.Add(Me.PicCircleClockwise)
        Me.Group_Pen.Controls.Add(Me.PicCircleCounterClockwise)
        Me.Group_Pen.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_Pen.Location = New System.Drawing.Point(8, 6)
        Me.Group_Pen.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_Pen.Name = "Group_Pen"
        Me.Group_Pen.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_Pen.Size = New System.Drawing.Size(568, 402)
        Me.Group_Pen.TabIndex = 8
        Me.Group_Pen.TabStop = False
        Me.Group_Pen.Text = "Obvanor Smart Pen"
        '
        'chkShowCursor
        '
        Me.chkShowCursor.AutoSize = True
        Me.chkShowCursor.Location = New System.Drawing.Point(361, 355)
        Me.chkShowCursor.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkShowCursor.Name = "chkShowCursor"
        Me.chkShowCursor.Size = New System.Drawing.Size(138, 22)
        Me.chkShowCursor.TabIndex = 11
        Me.chkShowCursor.Text = "chkShowCursor"
        Me.chkShowCursor.UseVisualStyleBackColor = True
        '
        'grpReceiverOrientation
        '
        Me.grpReceiverOrientation.Controls.Add(Me.rdoReceiverTop)
        Me.grpReceiverOrientation.Controls.Add(Me.rdoReceiverBottom)
        Me.grpReceiverOrientation.Location = New System.Drawing.Point(11, 325)
        Me.grpReceiverOrientation.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpReceiverOrientation.Name = "grpReceiverOrientation"
        Me.grpReceiverOrientation.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpReceiverOrientation.Size = New System.Drawing.Size(342, 60)
        Me.grpReceiverOrientation.TabIndex = 10
        Me.grpReceiverOrientation.TabStop = False
        Me.grpReceiverOrientation.Text = "grpReceiverOrientation"
        '
        'rdoReceiverTop
        '
        Me.rdoReceiverTop.AutoSize = True
        Me.rdoReceiverTop.Location = New System.Drawing.Point(24, 29)
        Me.rdoReceiverTop.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rdoReceiverTop.Name = "rdoReceiverTop"
        Me.rdoReceiverTop.Size = New System.Drawing.Size(55, 22)
        Me.rdoReceiverTop.TabIndex = 8
        Me.rdoReceiverTop.TabStop = True
        Me.rdoReceiverTop.Text = "Top"
        Me.rdoReceiverTop.UseVisualStyleBackColor = True
        '
        'rdoReceiverBottom
        '
        Me.rdoReceiverBottom.AutoSize = True
        Me.rdoReceiverBottom.Location = New System.Drawing.Point(155, 29)
        Me.rdoReceiverBottom.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.rdoReceiverBottom.Name = "rdoReceiverBottom"
        Me.rdoReceiverBottom.Size = New System.Drawing.Size(78, 22)
        Me.rdoReceiverBottom.TabIndex = 9
        Me.rdoReceiverBottom.TabStop = True
        Me.rdoReceiverBottom.Text = "Bottom"
        Me.rdoReceiverBottom.UseVisualStyleBackColor = True
        '
        'lblDoubleclick
        '
        Me.lblDoubleclick.AutoSize = True
        Me.lblDoubleclick.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lblDoubleclick.Location = New System.Drawing.Point(84, 254)
        Me.lblDoubleclick.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDoubleclick.MaximumSize = New System.Drawing.Size(469, 40)
        Me.lblDoubleclick.Name = "lblDoubleclick"
        Me.lblDoubleclick.Size = New System.Drawing.Size(74, 15)
        Me.lblDoubleclick.TabIndex = 6
        Me.lblDoubleclick.Text = "Double click"
        '
        'DefaultPaperSizeList
        '
        Me.DefaultPaperSizeList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.DefaultPaperSizeList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DefaultPaperSizeList.Enabled = False
        Me.DefaultPaperSizeList.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.DefaultPaperSizeList.FormattingEnabled = True
        Me.DefaultPaperSizeList.Location = New System.Drawing.Point(11, 51)
        Me.DefaultPaperSizeList.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.DefaultPaperSizeList.Name = "DefaultPaperSizeList"
        Me.DefaultPaperSizeList.Size = New System.Drawing.Size(298, 22)
        Me.DefaultPaperSizeList.TabIndex = 2
        Me.DefaultPaperSizeList.Tag = ""
        '
        'lblGestures
        '
        Me.lblGestures.AutoSize = True
        Me.lblGestures.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGestures.Location = New System.Drawing.Point(8, 86)
        Me.lblGestures.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGestures.Name = "lblGestures"
        Me.lblGestures.Size = New System.Drawing.Size(72, 17)
        Me.lblGestures.TabIndex = 6
        Me.lblGestures.Text = "Gestures:"
        '
        'lblPenPaperSize
        '
        Me.lblPenPaperSize.AutoSize = True
        Me.lblPenPaperSize.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPenPaperSize.Location = New System.Drawing.Point(8, 28)
        Me.lblPenPaperSize.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblPenPaperSize.Name = "lblPenPaperSize"
        Me.lblPenPaperSize.Size = New System.Drawing.Size(130, 17)
        Me.lblPenPaperSize.TabIndex = 6
        Me.lblPenPaperSize.Text = "Default paper size:"
        '
        'lblCounterclockwise
        '
        Me.lblCounterclockwise.AutoSize = True
        Me.lblCounterclockwise.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lblCounterclockwise.Location = New System.Drawing.Point(84, 181)
        Me.lblCounterclockwise.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCounterclockwise.MaximumSize = New System.Drawing.Size(444, 40)
        Me.lblCounterclockwise.Name = "lblCounterclockwise"
        Me.lblCounterclockwise.Size = New System.Drawing.Size(428, 30)
        Me.lblCounterclockwise.TabIndex = 6
        Me.lblCounterclockwise.Text = "Draw a circle counterclockwise in the air while holding down the pen's power butt" & _
            "on"
        '
        'ComboCircleClockwise
        '
        Me.ComboCircleClockwise.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboCircleClockwise.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCircleClockwise.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.ComboCircleClockwise.FormattingEnabled = True
        Me.ComboCircleClockwise.Location = New System.Drawing.Point(84, 145)
        Me.ComboCircleClockwise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComboCircleClockwise.Name = "ComboCircleClockwise"
        Me.ComboCircleClockwise.Size = New System.Drawing.Size(455, 22)
        Me.ComboCircleClockwise.TabIndex = 2
        Me.ComboCircleClockwise.Tag = ""
        '
        'ComboDoubleClick
        '
        Me.ComboDoubleClick.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboDoubleClick.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboDoubleClick.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.ComboDoubleClick.FormattingEnabled = True
        Me.ComboDoubleClick.Location = New System.Drawing.Point(84, 290)
        Me.ComboDoubleClick.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComboDoubleClick.Name = "ComboDoubleClick"
        Me.ComboDoubleClick.Size = New System.Drawing.Size(455, 22)
        Me.ComboDoubleClick.TabIndex = 5
        Me.ComboDoubleClick.Tag = ""
        '
        'ComboCircleCounterClockwise
        '
        Me.ComboCircleCounterClockwise.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboCircleCounterClockwise.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboCircleCounterClockwise.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.ComboCircleCounterClockwise.FormattingEnabled = True
        Me.ComboCircleCounterClockwise.Location = New System.Drawing.Point(84, 218)
        Me.ComboCircleCounterClockwise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ComboCircleCounterClockwise.Name = "ComboCircleCounterClockwise"
        Me.ComboCircleCounterClockwise.Size = New System.Drawing.Size(455, 22)
        Me.ComboCircleCounterClockwise.TabIndex = 3
        '
        'lblClockwise
        '
        Me.lblClockwise.AutoSize = True
        Me.lblClockwise.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lblClockwise.Location = New System.Drawing.Point(84, 109)
        Me.lblClockwise.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblClockwise.MaximumSize = New System.Drawing.Size(469, 40)
        Me.lblClockwise.Name = "lblClockwise"
        Me.lblClockwise.Size = New System.Drawing.Size(421, 15)
        Me.lblClockwise.TabIndex = 6
        Me.lblClockwise.Text = "Draw a circle clockwise in the air while holding down the pen's power button"
        '
        'PicDoubleClick
        '
        Me.PicDoubleClick.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PicDoubleClick.Image = My.Resources.Resources.DoubleClick
        Me.PicDoubleClick.Location = New System.Drawing.Point(11, 254)
        Me.PicDoubleClick.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PicDoubleClick.Name = "PicDoubleClick"
        Me.PicDoubleClick.Size = New System.Drawing.Size(65, 65)
        Me.PicDoubleClick.TabIndex = 4
        Me.PicDoubleClick.TabStop = False
        '
        'PicCircleClockwise
        '
        Me.PicCircleClockwise.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PicCircleClockwise.Image = My.Resources.Resources.CircleClockwise
        Me.PicCircleClockwise.Location = New System.Drawing.Point(11, 109)
        Me.PicCircleClockwise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PicCircleClockwise.Name = "PicCircleClockwise"
        Me.PicCircleClockwise.Size = New System.Drawing.Size(65, 65)
        Me.PicCircleClockwise.TabIndex = 0
        Me.PicCircleClockwise.TabStop = False
        '
        'PicCircleCounterClockwise
        '
        Me.PicCircleCounterClockwise.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PicCircleCounterClockwise.Image = My.Resources.Resources.CircleCounterClockwise
        Me.PicCircleCounterClockwise.Location = New System.Drawing.Point(11, 181)
        Me.PicCircleCounterClockwise.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PicCircleCounterClockwise.Name = "PicCircleCounterClockwise"
        Me.PicCircleCounterClockwise.Size = New System.Drawing.Size(65, 65)
        Me.PicCircleCounterClockwise.TabIndex = 1
        Me.PicCircleCounterClockwise.TabStop = False
        '
        'ImportPage
        '
        Me.ImportPage.Controls.Add(Me.lblSMThick)
        Me.ImportPage.Controls.Add(Me.picCheck)
        Me.ImportPage.Controls.Add(Me.btnThick3)
        Me.ImportPage.Controls.Add(Me.btnThick2)
        Me.ImportPage.Controls.Add(Me.btnThick1)
        Me.ImportPage.Controls.Add(Me.lbImportMessage)
        Me.ImportPage.Controls.Add(Me.Group_ImportSize)
        Me.ImportPage.Controls.Add(Me.chkNewPage)
        Me.ImportPage.Controls.Add(Me.Group_ImportOption)
        Me.ImportPage.Location = New System.Drawing.Point(4, 24)
        Me.ImportPage.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ImportPage.Name = "ImportPage"
        Me.ImportPage.Size = New System.Drawing.Size(586, 723)
        Me.ImportPage.TabIndex = 8
        Me.ImportPage.Text = "Import"
        Me.ImportPage.UseVisualStyleBackColor = True
        '
        'lblSMThick
        '
        Me.lblSMThick.AutoSize = True
        Me.lblSMThick.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSMThick.Location = New System.Drawing.Point(19, 262)
        Me.lblSMThick.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSMThick.Name = "lblSMThick"
        Me.lblSMThick.Size = New System.Drawing.Size(73, 17)
        Me.lblSMThick.TabIndex = 18
        Me.lblSMThick.Text = "FirmWare"
        Me.lblSMThick.Visible = False
        '
        'picCheck
        '
        Me.picCheck.Image = CType(resources.GetObject("picCheck.Image"), System.Drawing.Image)
        Me.picCheck.Location = New System.Drawing.Point(22, 296)
        Me.picCheck.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.picCheck.Name = "picCheck"
        Me.picCheck.Size = New System.Drawing.Size(25, 25)
        Me.picCheck.TabIndex = 22
        Me.picCheck.TabStop = False
        Me.picCheck.Visible = False
        '
        'btnThick3
        '
        Me.btnThick3.BackColor = System.Drawing.Color.Black
        Me.btnThick3.BackgroundImage = CType(resources.GetObject("btnThick3.BackgroundImage"), System.Drawing.Image)
        Me.btnThick3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnThick3.Location = New System.Drawing.Point(410, 285)
        Me.btnThick3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnThick3.Name = "btnThick3"
        Me.btnThick3.Size = New System.Drawing.Size(150, 45)
        Me.btnThick3.TabIndex = 21
        Me.btnThick3.UseVisualStyleBackColor = False
        Me.btnThick3.Visible = False
        '
        'btnThick2
        '
        Me.btnThick2.BackColor = System.Drawing.Color.Black
        Me.btnThick2.BackgroundImage = CType(resources.GetObject("btnThick2.BackgroundImage"), System.Drawing.Image)
        Me.btnThick2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnThick2.Location = New System.Drawing.Point(204, 285)
        Me.btnThick2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnThick2.Name = "btnThick2"
        Me.btnThick2.Size = New System.Drawing.Size(150, 45)
        Me.btnThick2.TabIndex = 20
        Me.btnThick2.UseVisualStyleBackColor = False
        Me.btnThick2.Visible = False
        '
        'btnThick1
        '
        Me.btnThick1.BackColor = System.Drawing.Color.Black
        Me.btnThick1.BackgroundImage = CType(resources.GetObject("btnThick1.BackgroundImage"), System.Drawing.Image)
        Me.btnThick1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnThick1.Location = New System.Drawing.Point(11, 285)
        Me.btnThick1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnThick1.Name = "btnThick1"
        Me.btnThick1.Size = New System.Drawing.Size(150, 45)
        Me.btnThick1.TabIndex = 19
        Me.btnThick1.UseVisualStyleBackColor = False
        Me.btnThick1.Visible = False
        '
        'lbImportMessage
        '
        Me.lbImportMessage.AutoEllipsis = True
        Me.lbImportMessage.Location = New System.Drawing.Point(19, 29)
        Me.lbImportMessage.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbImportMessage.Name = "lbImportMessage"
        Me.lbImportMessage.Size = New System.Drawing.Size(556, 61)
        Me.lbImportMessage.TabIndex = 10
        Me.lbImportMessage.Text = "lbImportMessage"
        '
        'Group_ImportSize
        '
        Me.Group_ImportSize.Controls.Add(Me.ImportBoardVSizeList)
        Me.Group_ImportSize.Controls.Add(Me.lblImportBoardVSize)
        Me.Group_ImportSize.Controls.Add(Me.ImportBoardHSizeList)
        Me.Group_ImportSize.Controls.Add(Me.lblImportBoardHSize)
        Me.Group_ImportSize.Controls.Add(Me.ImportPaperSizeList)
        Me.Group_ImportSize.Controls.Add(Me.lblImportPaperSize)
        Me.Group_ImportSize.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel)
        Me.Group_ImportSize.Location = New System.Drawing.Point(12, 386)
        Me.Group_ImportSize.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_ImportSize.Name = "Group_ImportSize"
        Me.Group_ImportSize.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_ImportSize.Size = New System.Drawing.Size(568, 219)
        Me.Group_ImportSize.TabIndex = 9
        Me.Group_ImportSize.TabStop = False
        Me.Group_ImportSize.Text = "Default Size"
        Me.Group_ImportSize.Visible = False
        '
        'ImportBoardVSizeList
        '
        Me.ImportBoardVSizeList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ImportBoardVSizeList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ImportBoardVSizeList.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.ImportBoardVSizeList.FormattingEnabled = True
        Me.ImportBoardVSizeList.Location = New System.Drawing.Point(10, 171)
        Me.ImportBoardVSizeList.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ImportBoardVSizeList.Name = "ImportBoardVSizeList"
        Me.ImportBoardVSizeList.Size = New System.Drawing.Size(298, 22)
        Me.ImportBoardVSizeList.TabIndex = 3
        '
        'lblImportBoardVSize
        '
        Me.lblImportBoardVSize.AutoSize = True
        Me.lblImportBoardVSize.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel)
        Me.lblImportBoardVSize.Location = New System.Drawing.Point(6, 146)
        Me.lblImportBoardVSize.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblImportBoardVSize.Name = "lblImportBoardVSize"
        Me.lblImportBoardVSize.Size = New System.Drawing.Size(138, 16)
        Me.lblImportBoardVSize.TabIndex = 4
        Me.lblImportBoardVSize.Text = "Board Size (Vertical)"
        '
        'ImportBoardHSizeList
        '
        Me.ImportBoardHSizeList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ImportBoardHSizeList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ImportBoardHSizeList.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.ImportBoardHSizeList.FormattingEnabled = True
        Me.ImportBoardHSizeList.Location = New System.Drawing.Point(10, 114)
        Me.ImportBoardHSizeList.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ImportBoardHSizeList.Name = "ImportBoardHSizeList"
        Me.ImportBoardHSizeList.Size = New System.Drawing.Size(298, 22)
        Me.ImportBoardHSizeList.TabIndex = 3
        '
        'lblImportBoardHSize
        '
        Me.lblImportBoardHSize.AutoSize = True
        Me.lblImportBoardHSize.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel)
        Me.lblImportBoardHSize.Location = New System.Drawing.Point(6, 89)
        Me.lblImportBoardHSize.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblImportBoardHSize.Name = "lblImportBoardHSize"
        Me.lblImportBoardHSize.Size = New System.Drawing.Size(155, 16)
        Me.lblImportBoardHSize.TabIndex = 4
        Me.lblImportBoardHSize.Text = "Board Size (Horizontal)"
        '
        'ImportPaperSizeList
        '
        Me.ImportPaperSizeList.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ImportPaperSizeList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ImportPaperSizeList.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.ImportPaperSizeList.FormattingEnabled = True
        Me.ImportPaperSizeList.Location = New System.Drawing.Point(10, 56)
        Me.ImportPaperSizeList.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.ImportPaperSizeList.Name = "ImportPaperSizeList"
        Me.ImportPaperSizeList.Size = New System.Drawing.Size(298, 22)
        Me.ImportPaperSizeList.TabIndex = 3
        '
        'lblImportPaperSize
        '
        Me.lblImportPaperSize.AutoSize = True
        Me.lblImportPaperSize.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel)
        Me.lblImportPaperSize.Location = New System.Drawing.Point(6, 31)
        Me.lblImportPaperSize.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblImportPaperSize.Name = "lblImportPaperSize"
        Me.lblImportPaperSize.Size = New System.Drawing.Size(75, 16)
        Me.lblImportPaperSize.TabIndex = 4
        Me.lblImportPaperSize.Text = "Paper size"
        '
        'chkNewPage
        '
        Me.chkNewPage.AutoSize = True
        Me.chkNewPage.Checked = True
        Me.chkNewPage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNewPage.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.chkNewPage.Location = New System.Drawing.Point(334, 662)
        Me.chkNewPage.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkNewPage.Name = "chkNewPage"
        Me.chkNewPage.Size = New System.Drawing.Size(163, 20)
        Me.chkNewPage.TabIndex = 0
        Me.chkNewPage.Text = "Auto detect new pages"
        Me.chkNewPage.UseVisualStyleBackColor = True
        Me.chkNewPage.Visible = False
        '
        'Group_ImportOption
        '
        Me.Group_ImportOption.Controls.Add(Me.chkDelDevice)
        Me.Group_ImportOption.Controls.Add(Me.chkNewAlret)
        Me.Group_ImportOption.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group_ImportOption.Location = New System.Drawing.Point(8, 124)
        Me.Group_ImportOption.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_ImportOption.Name = "Group_ImportOption"
        Me.Group_ImportOption.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Group_ImportOption.Size = New System.Drawing.Size(568, 125)
        Me.Group_ImportOption.TabIndex = 9
        Me.Group_ImportOption.TabStop = False
        Me.Group_ImportOption.Text = "Option"
        '
        'chkDelDevice
        '
        Me.chkDelDevice.AutoSize = True
        Me.chkDelDevice.Checked = True
        Me.chkDelDevice.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDelDevice.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.chkDelDevice.Location = New System.Drawing.Point(15, 38)
        Me.chkDelDevice.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkDelDevice.Name = "chkDelDevice"
        Me.chkDelDevice.Size = New System.Drawing.Size(217, 20)
        Me.chkDelDevice.TabIndex = 0
        Me.chkDelDevice.Text = "Prompt to delete device memory"
        Me.chkDelDevice.UseVisualStyleBackColor = True
        '
        'chkNewAlret
        '
        Me.chkNewAlret.AutoSize = True
        Me.chkNewAlret.Checked = True
        Me.chkNewAlret.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNewAlret.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.chkNewAlret.Location = New System.Drawing.Point(15, 69)
        Me.chkNewAlret.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkNewAlret.Name = "chkNewAlret"
        Me.chkNewAlret.Size = New System.Drawing.Size(208, 20)
        Me.chkNewAlret.TabIndex = 0
        Me.chkNewAlret.Text = "Alert when new notes detected"
        Me.chkNewAlret.UseVisualStyleBackColor = True
        Me.chkNewAlret.Visible = False
        '
        'StreamPage
        '
        Me.StreamPage.Controls.Add(Me.grpProxy)
        Me.StreamPage.Location = New System.Drawing.Point(4, 24)
        Me.StreamPage.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.StreamPage.Name = "StreamPage"
        Me.StreamPage.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.StreamPage.Size = New System.Drawing.Size(586, 723)
        Me.StreamPage.TabIndex = 9
        Me.StreamPage.Text = "Network"
        Me.StreamPage.UseVisualStyleBackColor = True
        '
        'grpProxy
        '
        Me.grpProxy.Controls.Add(Me.txtProxyPswd)
        Me.grpProxy.Controls.Add(Me.txtProxyUserName)
        Me.grpProxy.Controls.Add(Me.Label2)
        Me.grpProxy.Controls.Add(Me.Label3)
        Me.grpProxy.Controls.Add(Me.txtProxyIP)
        Me.grpProxy.Controls.Add(Me.chkProxy)
        Me.grpProxy.Controls.Add(Me.Label5)
        Me.grpProxy.Controls.Add(Me.txtProxyPort)
        Me.grpProxy.Controls.Add(Me.Label1)
        Me.grpProxy.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpProxy.Location = New System.Drawing.Point(9, 8)
        Me.grpProxy.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpProxy.Name = "grpProxy"
        Me.grpProxy.Padding = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.grpProxy.Size = New System.Drawing.Size(568, 266)
        Me.grpProxy.TabIndex = 6
        Me.grpProxy.TabStop = False
        Me.grpProxy.Text = "Proxy"
        '
        'txtProxyPswd
        '
        Me.txtProxyPswd.Location = New System.Drawing.Point(112, 194)
        Me.txtProxyPswd.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtProxyPswd.Name = "txtProxyPswd"
        Me.txtProxyPswd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtProxyPswd.Size = New System.Drawing.Size(420, 24)
        Me.txtProxyPswd.TabIndex = 4
        '
        'txtProxyUserName
        '
        Me.txtProxyUserName.Location = New System.Drawing.Point(112, 150)
        Me.txtProxyUserName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtProxyUserName.Name = "txtProxyUserName"
        Me.txtProxyUserName.Size = New System.Drawing.Size(420, 24)
        Me.txtProxyUserName.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.Label2.Location = New System.Drawing.Point(15, 194)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(65, 16)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = "Password"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.Label3.Location = New System.Drawing.Point(15, 150)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(73, 16)
        Me.Label3.TabIndex = 26
        Me.Label3.Text = "UserName:"
        '
        'txtProxyIP
        '
        Me.txtProxyIP.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProxyIP.Location = New System.Drawing.Point(112, 85)
        Me.txtProxyIP.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtProxyIP.Name = "txtProxyIP"
        Me.txtProxyIP.Size = New System.Drawing.Size(278, 30)
        Me.txtProxyIP.TabIndex = 1
        '
        'chkProxy
        '
        Me.chkProxy.AutoSize = True
        Me.chkProxy.Location = New System.Drawing.Point(19, 39)
        Me.chkProxy.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.chkProxy.Name = "chkProxy"
        Me.chkProxy.Size = New System.Drawing.Size(103, 22)
        Me.chkProxy.TabIndex = 0
        Me.chkProxy.Text = "Use Proxy "
        Me.chkProxy.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.Label5.Location = New System.Drawing.Point(399, 90)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(36, 16)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Port:"
        '
        'txtProxyPort
        '
        Me.txtProxyPort.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtProxyPort.Location = New System.Drawing.Point(446, 85)
        Me.txtProxyPort.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.txtProxyPort.MaxLength = 5
        Me.txtProxyPort.Name = "txtProxyPort"
        Me.txtProxyPort.Size = New System.Drawing.Size(85, 30)
        Me.txtProxyPort.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.Label1.Location = New System.Drawing.Point(15, 94)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 16)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Address:"
        '
        'frmOption
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(624, 820)
        Me.ControlBox = False
        Me.Controls.Add(Me.OptionTab)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOption"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "환경설정"
        Me.FolderGroupBox.ResumeLayout(False)
        Me.FolderGroupBox.PerformLayout()
        Me.OptionTab.ResumeLayout(False)
        Me.GeneralPage.ResumeLayout(False)
        Me.grpWorkEnv.ResumeLayout(False)
        Me.grpWorkEnv.PerformLayout()
        Me.GrupBox_Sharing.ResumeLayout(False)
        Me.GrupBox_Sharing.PerformLayout()
        Me.Group_HandWriting.ResumeLayout(False)
        Me.Group_LocalLang.ResumeLayout(False)
        Me.AccountPage.ResumeLayout(False)
        Me.AccountGroupBox.ResumeLayout(False)
        Me.AccountGroupBox.PerformLayout()
        Me.OnenoteListPanel.ResumeLayout(False)
        Me.OnenoteListPanel.PerformLayout()
        Me.PnlOnenote.ResumeLayout(False)
        Me.PnlOnenote.PerformLayout()
        Me.PnlOnenoteSrcSelect.ResumeLayout(False)
        Me.PnlOneNoteSync.ResumeLayout(False)
        Me.PnlOneNoteSync.PerformLayout()
        CType(Me.picOnenoteFullLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SurviceList.ResumeLayout(False)
        Me.EvernotePanel.ResumeLayout(False)
        Me.EvernotePanel.PerformLayout()
        CType(Me.picEvernotelogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DropboxPanel.ResumeLayout(False)
        Me.DropboxPanel.PerformLayout()
        CType(Me.picDropboxlogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OnenotePanel.ResumeLayout(False)
        Me.OnenotePanel.PerformLayout()
        CType(Me.picOnenoteLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DropboxListPanel.ResumeLayout(False)
        Me.DropboxListPanel.PerformLayout()
        Me.DropboxLogingPanel.ResumeLayout(False)
        Me.DropboxLogingPanel.PerformLayout()
        Me.ViewDropboxSelectCntPanel.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.EvernoteListPanel.ResumeLayout(False)
        Me.EvernoteListPanel.PerformLayout()
        Me.EvernoteLogingPanel.ResumeLayout(False)
        Me.EvernoteLogingPanel.PerformLayout()
        Me.ViewSelectCntPanel.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DevicePage.ResumeLayout(False)
        Me.Group_Marker.ResumeLayout(False)
        Me.Group_Marker.PerformLayout()
        Me.pAudioSetting.ResumeLayout(False)
        Me.pAudioSetting.PerformLayout()
        CType(Me.tbAudioVolume, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_Pen.ResumeLayout(False)
        Me.Group_Pen.PerformLayout()
        Me.grpReceiverOrientation.ResumeLayout(False)
        Me.grpReceiverOrientation.PerformLayout()
        CType(Me.PicDoubleClick, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicCircleClockwise, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicCircleCounterClockwise, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ImportPage.ResumeLayout(False)
        Me.ImportPage.PerformLayout()
        CType(Me.picCheck, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Group_ImportSize.ResumeLayout(False)
        Me.Group_ImportSize.PerformLayout()
        Me.Group_ImportOption.ResumeLayout(False)
        Me.Group_ImportOption.PerformLayout()
        Me.StreamPage.ResumeLayout(False)
        Me.grpProxy.ResumeLayout(False)
        Me.grpProxy.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
