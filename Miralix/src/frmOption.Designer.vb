<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOption
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents FolderGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents btnChangeSavePath As System.Windows.Forms.Button
    Friend WithEvents textSavePath As System.Windows.Forms.TextBox
    Friend WithEvents ChkMove As System.Windows.Forms.CheckBox
    Friend WithEvents OptionTab As System.Windows.Forms.TabControl
    Friend WithEvents GeneralPage As System.Windows.Forms.TabPage
    Friend WithEvents Group_LocalLang As System.Windows.Forms.GroupBox
    Friend WithEvents cboLang As System.Windows.Forms.ComboBox
    Friend WithEvents AccountPage As System.Windows.Forms.TabPage
    Friend WithEvents AccountGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents SurviceList As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lbOBVANOR_ACCOUNT_DESC1 As System.Windows.Forms.Label
    Friend WithEvents EvernotePanel As System.Windows.Forms.Panel
    Friend WithEvents lbEvernoteID As System.Windows.Forms.Label
    Friend WithEvents lbEvernoteName As System.Windows.Forms.Label
    Friend WithEvents picEvernotelogo As System.Windows.Forms.PictureBox
    Friend WithEvents DropboxPanel As System.Windows.Forms.Panel
    Friend WithEvents lbDropboxID As System.Windows.Forms.Label
    Friend WithEvents lbDropboxName As System.Windows.Forms.Label
    Friend WithEvents picDropboxlogo As System.Windows.Forms.PictureBox
    Friend WithEvents EvernoteListPanel As System.Windows.Forms.Panel
    Friend WithEvents rbImageandData As System.Windows.Forms.RadioButton
    Friend WithEvents rbImageOnly As System.Windows.Forms.RadioButton
    Friend WithEvents lbContent As System.Windows.Forms.Label
    Friend WithEvents btAddNotebook As System.Windows.Forms.Button
    Friend WithEvents cbNotebooklist As System.Windows.Forms.ComboBox
    Friend WithEvents lbSavenote As System.Windows.Forms.Label
    Friend WithEvents btSelect As System.Windows.Forms.Button
    Friend WithEvents rbSelectnote As System.Windows.Forms.RadioButton
    Friend WithEvents rbAllnote As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lbLogin As System.Windows.Forms.Label
    Friend WithEvents lbEvernoteEmail As System.Windows.Forms.Label
    Friend WithEvents lbSignState As System.Windows.Forms.Label
    Friend WithEvents lbSync As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents EvernoteLogingPanel As System.Windows.Forms.Panel
    Friend WithEvents tbNoteBookName As System.Windows.Forms.TextBox
    Friend WithEvents btnCreatenote As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GrupBox_Sharing As System.Windows.Forms.GroupBox
    Friend WithEvents DevicePage As System.Windows.Forms.TabPage
    Friend WithEvents ComboDoubleClick As System.Windows.Forms.ComboBox
    Friend WithEvents PicDoubleClick As System.Windows.Forms.PictureBox
    Friend WithEvents ComboCircleCounterClockwise As System.Windows.Forms.ComboBox
    Friend WithEvents ComboCircleClockwise As System.Windows.Forms.ComboBox
    Friend WithEvents PicCircleCounterClockwise As System.Windows.Forms.PictureBox
    Friend WithEvents ImportPage As System.Windows.Forms.TabPage
    Friend WithEvents QualityList As System.Windows.Forms.ComboBox
    Friend WithEvents lblQuality As System.Windows.Forms.Label
    Friend WithEvents Group_ImportOption As System.Windows.Forms.GroupBox
    Friend WithEvents lblImportPaperSize As System.Windows.Forms.Label
    Friend WithEvents chkDelDevice As System.Windows.Forms.CheckBox
    Friend WithEvents chkNewAlret As System.Windows.Forms.CheckBox
    Friend WithEvents chkNewPage As System.Windows.Forms.CheckBox
    Friend WithEvents ImportPaperSizeList As System.Windows.Forms.ComboBox
    Friend WithEvents PicCircleClockwise As System.Windows.Forms.PictureBox
    Friend WithEvents lblDoubleclick As System.Windows.Forms.Label
    Friend WithEvents lblCounterclockwise As System.Windows.Forms.Label
    Friend WithEvents lblClockwise As System.Windows.Forms.Label
    Friend WithEvents Group_Pen As System.Windows.Forms.GroupBox
    Friend WithEvents DefaultPaperSizeList As System.Windows.Forms.ComboBox
    Friend WithEvents lblPenPaperSize As System.Windows.Forms.Label
    Friend WithEvents Group_Marker As System.Windows.Forms.GroupBox
    Friend WithEvents BoardVSizeList As System.Windows.Forms.ComboBox
    Friend WithEvents lblBoardHSize As System.Windows.Forms.Label
    Friend WithEvents lblBoardVSize As System.Windows.Forms.Label
    Friend WithEvents lblGestures As System.Windows.Forms.Label
    Friend WithEvents BoardHSizeList As System.Windows.Forms.ComboBox
    Friend WithEvents Group_ImportSize As System.Windows.Forms.GroupBox
    Friend WithEvents ImportBoardHSizeList As System.Windows.Forms.ComboBox
    Friend WithEvents lblImportBoardHSize As System.Windows.Forms.Label
    Friend WithEvents ImportBoardVSizeList As System.Windows.Forms.ComboBox
    Friend WithEvents lblImportBoardVSize As System.Windows.Forms.Label
    Friend WithEvents Group_HandWriting As System.Windows.Forms.GroupBox
    Friend WithEvents btnOCR As System.Windows.Forms.Button
    Friend WithEvents ViewSelectCntPanel As System.Windows.Forms.Panel
    Friend WithEvents lbSelectEvernoteCnt As System.Windows.Forms.Label
    Friend WithEvents pAudioSetting As System.Windows.Forms.Panel
    Friend WithEvents tbAudioVolume As System.Windows.Forms.TrackBar
    Friend WithEvents lblAudioSetting As System.Windows.Forms.Label
    Friend WithEvents lblAudioVolume As System.Windows.Forms.Label
    Friend WithEvents lblAudioMode As System.Windows.Forms.Label
    Friend WithEvents rbBeepAndAudio As System.Windows.Forms.RadioButton
    Friend WithEvents rbBeep As System.Windows.Forms.RadioButton
    Friend WithEvents OnenotePanel As System.Windows.Forms.Panel
    Friend WithEvents lbOnenoteID As System.Windows.Forms.Label
    Friend WithEvents lbOnenoteName As System.Windows.Forms.Label
    Friend WithEvents picOnenoteLogo As System.Windows.Forms.PictureBox
    Friend WithEvents DropboxListPanel As System.Windows.Forms.Panel
    Friend WithEvents DropboxLogingPanel As System.Windows.Forms.Panel
    Friend WithEvents ViewDropboxSelectCntPanel As System.Windows.Forms.Panel
    Friend WithEvents btSelectDropbox As System.Windows.Forms.Button
    Friend WithEvents lbSelectDropboxCnt As System.Windows.Forms.Label
    Friend WithEvents Panel9 As System.Windows.Forms.Panel
    Friend WithEvents rbDropboxAllnote As System.Windows.Forms.RadioButton
    Friend WithEvents rbDropboxSelectnote As System.Windows.Forms.RadioButton
    Friend WithEvents lbDropboxSync As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents lbDropboxLogin As System.Windows.Forms.Label
    Friend WithEvents lbDropboxEmail As System.Windows.Forms.Label
    Friend WithEvents lbDropboxSignState As System.Windows.Forms.Label
    Friend WithEvents OnenoteListPanel As System.Windows.Forms.Panel
    Friend WithEvents picOnenoteFullLogo As System.Windows.Forms.PictureBox
    Friend WithEvents lbOnenoteLogin As System.Windows.Forms.Label
    Friend WithEvents lbOnenoteEmail As System.Windows.Forms.Label
    Friend WithEvents lbOnenoteSignState As System.Windows.Forms.Label
    Friend WithEvents rdoReceiverBottom As System.Windows.Forms.RadioButton
    Friend WithEvents rdoReceiverTop As System.Windows.Forms.RadioButton
    Friend WithEvents lbImportMessage As System.Windows.Forms.Label
    Friend WithEvents PnlOnenote As System.Windows.Forms.Panel
    Friend WithEvents PnlOnenoteSrcSelect As System.Windows.Forms.Panel
    Friend WithEvents btnOnenoteSrc As System.Windows.Forms.Button
    Friend WithEvents LblOnenoteSrcSelected As System.Windows.Forms.Label
    Friend WithEvents PnlOneNoteSync As System.Windows.Forms.Panel
    Friend WithEvents rdoOneNoteSrcAll As System.Windows.Forms.RadioButton
    Friend WithEvents rdoOneNoteSrcSelect As System.Windows.Forms.RadioButton
    Friend WithEvents cboOnenoteTarget As System.Windows.Forms.ComboBox
    Friend WithEvents lblOneNoteTaregetBook As System.Windows.Forms.Label
    Friend WithEvents lblOnenoteSrcBooks As System.Windows.Forms.Label
    Friend WithEvents lblFwUpdate As System.Windows.Forms.Label
    Friend WithEvents btnFWUpdate As System.Windows.Forms.Button
    Friend WithEvents lblFWLastest As System.Windows.Forms.Label
    Friend WithEvents grpWorkEnv As System.Windows.Forms.GroupBox
    Friend WithEvents chkAllowMouse As System.Windows.Forms.CheckBox
    Friend WithEvents cboAutoSaveTime As System.Windows.Forms.ComboBox
    Friend WithEvents lblAutoSaveTime As System.Windows.Forms.Label
    Friend WithEvents grpReceiverOrientation As System.Windows.Forms.GroupBox
    Friend WithEvents chkShowCursor As System.Windows.Forms.CheckBox
    Friend WithEvents StreamPage As System.Windows.Forms.TabPage
    Friend WithEvents grpProxy As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtProxyPort As System.Windows.Forms.TextBox
    Friend WithEvents lblSMThick As System.Windows.Forms.Label
    Friend WithEvents picCheck As System.Windows.Forms.PictureBox
    Friend WithEvents btnThick3 As System.Windows.Forms.Button
    Friend WithEvents btnThick2 As System.Windows.Forms.Button
    Friend WithEvents btnThick1 As System.Windows.Forms.Button
    Friend WithEvents chkProxy As System.Windows.Forms.CheckBox
    Friend WithEvents txtProxyIP As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtProxyPswd As System.Windows.Forms.TextBox
    Friend WithEvents txtProxyUserName As System.Windows.Forms.TextBox
    Friend WithEvents lblDefaultFolderName As System.Windows.Forms.Label
End Class
