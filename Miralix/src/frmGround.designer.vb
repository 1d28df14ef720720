Imports System.Drawing.Drawing2D
Imports Microsoft.Ink
Imports Microsoft.StylusInput
Imports Microsoft.StylusInput.PluginData
Imports TalreLor
Imports Twitterizer
Imports Spring.Social.OAuth1
Imports System.Net.Mail
Imports Spring.IO
Imports Spring.Rest.Client
Imports Spring.Http.Converters.Json
Imports System.Web.Script.Serialization

Partial Class frmGround
    Inherits System.Windows.Forms.Form
    Implements IStylusAsyncPlugin

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGround))
        Dim TextShadower1 As gCursorLib.TextShadower = New gCursorLib.TextShadower()
        Me.PrintDoc = New System.Drawing.Printing.PrintDocument()
        Me.PrintDlg = New System.Windows.Forms.PrintDialog()
        Me.PrintPreviewDlg = New System.Windows.Forms.PrintPreviewDialog()
        Me.saveFileDlg = New System.Windows.Forms.SaveFileDialog()
        Me.popMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.copyMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cutMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pasteMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator_Top = New System.Windows.Forms.ToolStripSeparator()
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SendBookToEmail = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConvertToNext = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator_Bottom = New System.Windows.Forms.ToolStripSeparator()
        Me.BringToFrontToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BringToBehindToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmrRecog = New System.Windows.Forms.Timer(Me.components)
        Me.ImgList = New System.Windows.Forms.ImageList(Me.components)
        Me.openFileDlg = New System.Windows.Forms.OpenFileDialog()
        Me.tmrDelay = New System.Windows.Forms.Timer(Me.components)
        Me.ImgListSel = New System.Windows.Forms.ImageList(Me.components)
        Me.ColorDlg = New System.Windows.Forms.ColorDialog()
        Me.tmrDeleteStroke = New System.Windows.Forms.Timer(Me.components)
        Me.picMain = New System.Windows.Forms.PictureBox()
        Me.picSub = New System.Windows.Forms.PictureBox()
        Me.picPenOver = New System.Windows.Forms.PictureBox()
        Me.picPenOverLeft = New System.Windows.Forms.PictureBox()
        Me.picPenOverRight = New System.Windows.Forms.PictureBox()
        Me.picPenOverTop = New System.Windows.Forms.PictureBox()
        Me.picPenOverBottom = New System.Windows.Forms.PictureBox()
        Me.GCursor1 = New gCursorLib.gCursor(Me.components)
        Me.szTextBox = New ZBobb.AlphaBlendTextBox()
        Me.lblDebug = New System.Windows.Forms.Label()
        Me.picShadows = New System.Windows.Forms.PictureBox()
        Me.TransparentRichTextBox1 = New Miralix.TransparentRichTextBox()
        Me.picEditLayer = New System.Windows.Forms.PictureBox()
        Me.ConvertToText = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConvertToTitle = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConvertToTag = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConvertToEmail = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmrSaveCache = New System.Windows.Forms.Timer(Me.components)
        Me.tmrPush = New System.Windows.Forms.Timer(Me.components)
        Me.tmrSaveFile = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnExitFullScreen = New System.Windows.Forms.PictureBox()
        Me.popMenu.SuspendLayout()
        CType(Me.picMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.picMain.SuspendLayout()
        CType(Me.picSub, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPenOver, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPenOverLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPenOverRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPenOverTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPenOverBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picShadows, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.picShadows.SuspendLayout()
        CType(Me.picEditLayer, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnExitFullScreen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PrintDlg
        '
        Me.PrintDlg.AllowSelection = True
        Me.PrintDlg.AllowSomePages = True
        Me.PrintDlg.UseEXDialog = True
        '
        'PrintPreviewDlg
        '
        Me.PrintPreviewDlg.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDlg.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDlg.ClientSize = New System.Drawing.Size(INCRE_SIZE_W, 300)
        Me.PrintPreviewDlg.Enabled = True
        Me.PrintPreviewDlg.Icon = CType(resources.GetObject("PrintPreviewDlg.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDlg.Name = "PrintPreviewDlg"
        Me.PrintPreviewDlg.ShowIcon = False
        Me.PrintPreviewDlg.Visible = False
        '
        'popMenu
        '
        Me.popMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.popMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.copyMenuItem, Me.cutMenuItem, Me.pasteMenuItem, Me.DeleteToolStripMenuItem, Me.ToolStripSeparator_Top, Me.SelectAllToolStripMenuItem, Me.SendBookToEmail, Me.ConvertToNext, Me.ToolStripSeparator_Bottom, Me.BringToFrontToolStripMenuItem, Me.BringToBehindToolStripMenuItem})
        Me.popMenu.Name = "ContextMenuStrip1"
        Me.popMenu.Size = New System.Drawing.Size(186, 250)
        '
        'copyMenuItem
        '
        Me.copyMenuItem.Name = "copyMenuItem"
        Me.copyMenuItem.Size = New System.Drawing.Size(185, 26)
        Me.copyMenuItem.Text = "Copy"
        '
        'cutMenuItem
        '
        Me.cutMenuItem.Name = "cutMenuItem"
        Me.cutMenuItem.Size = New System.Drawing.Size(185, 26)
        Me.cutMenuItem.Text = "Cut"
        '
        'pasteMenuItem
        '
        Me.pasteMenuItem.Name = "pasteMenuItem"
        Me.pasteMenuItem.Size = New System.Drawing.Size(185, 26)
        Me.pasteMenuItem.Text = "Paste"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(185, 26)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'ToolStripSeparator_Top
        '
        Me.ToolStripSeparator_Top.Name = "ToolStripSeparator_Top"
        Me.ToolStripSeparator_Top.Size = New System.Drawing.Size(182, 6)
        '
        'SelectAllToolStripMenuItem
        '
        Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        Me.SelectAllToolStripMenuItem.Size = New System.Drawing.Size(185, 26)
        Me.SelectAllToolStripMenuItem.Text = "Select All"
        '
        'SendBookToEmail
        '
        Me.SendBookToEmail.Name = "SendBookToEmail"
        Me.SendBookToEmail.Size = New System.Drawing.Size(185, 26)
        Me.SendBookToEmail.Text = "Email"
        '
        'ConvertToNext
        '
        Me.ConvertToNext.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConvertToText, Me.ConvertToTitle, Me.ConvertToTag, Me.ConvertToEmail})
        Me.ConvertToNext.Name = "ConvertToNext"
        Me.ConvertToNext.Size = New System.Drawing.Size(185, 26)
        Me.ConvertToNext.Text = "Convert To"
        '
        'ToolStripSeparator_Bottom
        '
        Me.ToolStripSeparator_Bottom.Name = "ToolStripSeparator_Bottom"
        Me.ToolStripSeparator_Bottom.Size = New System.Drawing.Size(182, 6)
        '
        'BringToFrontToolStripMenuItem
        '
        Me.BringToFrontToolStripMenuItem.Name = "BringToFrontToolStripMenuItem"
        Me.BringToFrontToolStripMenuItem.Size = New System.Drawing.Size(185, 26)
        Me.BringToFrontToolStripMenuItem.Text = "BringToFront"
        '
        'BringToBehindToolStripMenuItem
        '
        Me.BringToBehindToolStripMenuItem.Name = "BringToBehindToolStripMenuItem"
        Me.BringToBehindToolStripMenuItem.Size = New System.Drawing.Size(185, 26)
        Me.BringToBehindToolStripMenuItem.Text = "BringToBehind"
        '
        'ImgList
        '
        Me.ImgList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImgList.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImgList.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImgListSel
        '
        Me.ImgListSel.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImgListSel.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImgListSel.TransparentColor = System.Drawing.Color.Transparent
        '
        'tmrDeleteStroke
        '
        Me.tmrDeleteStroke.Interval = 50
        '
        'picMain
        '
        Me.picMain.BackColor = System.Drawing.Color.White
        Me.picMain.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.picMain.Controls.Add(Me.picSub)
        Me.picMain.Location = New System.Drawing.Point(171, 42)
        Me.picMain.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.picMain.Name = "picMain"
        Me.picMain.Size = New System.Drawing.Size(292, 252)
        Me.picMain.TabIndex = 0
        Me.picMain.TabStop = False
        '
        'picSub
        '
        Me.picSub.BackColor = System.Drawing.Color.Transparent
        Me.picSub.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.picSub.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picSub.Location = New System.Drawing.Point(0, 0)
        Me.picSub.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.picSub.Name = "picSub"
        Me.picSub.Size = New System.Drawing.Size(292, 252)
        Me.picSub.TabIndex = 19
        Me.picSub.TabStop = False
        Me.picSub.Visible = False
        '
        'picPenOver
        '
        Me.picPenOver.BackColor = System.Drawing.Color.Transparent
        Me.picPenOver.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picPenOver.Location = New System.Drawing.Point(0, 0)
        Me.picPenOver.Margin = New System.Windows.Forms.Padding(0)
        Me.picPenOver.Name = "picPenOver"
        Me.picPenOver.Size = New System.Drawing.Size(515, 610)
        Me.picPenOver.TabIndex = 21
        Me.picPenOver.TabStop = False
        Me.picPenOver.Visible = False
        '
        'picPenOverLeft
        '
        Me.picPenOverLeft.BackColor = System.Drawing.Color.Transparent
        Me.picPenOverLeft.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picPenOverLeft.Image = My.Resources.Resources._02_right
        Me.picPenOverLeft.Location = New System.Drawing.Point(0, 0)
        Me.picPenOverLeft.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.picPenOverLeft.Name = "picPenOverLeft"
        Me.picPenOverLeft.Size = New System.Drawing.Size(31, 252)
        Me.picPenOverLeft.TabIndex = 21
        Me.picPenOverLeft.TabStop = False
        Me.picPenOverLeft.Visible = False
        '
        'picPenOverRight
        '
        Me.picPenOverRight.BackColor = System.Drawing.Color.Transparent
        Me.picPenOverRight.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picPenOverRight.Image = My.Resources.Resources._01_left
        Me.picPenOverRight.Location = New System.Drawing.Point(484, 0)
        Me.picPenOverRight.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.picPenOverRight.Name = "picPenOverRight"
        Me.picPenOverRight.Size = New System.Drawing.Size(31, 610)
        Me.picPenOverRight.TabIndex = 23
        Me.picPenOverRight.TabStop = False
        Me.picPenOverRight.Visible = False
        '
        'picPenOverTop
        '
        Me.picPenOverTop.BackColor = System.Drawing.Color.Transparent
        Me.picPenOverTop.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picPenOverTop.Image = My.Resources.Resources._04_down
        Me.picPenOverTop.Location = New System.Drawing.Point(0, 0)
        Me.picPenOverTop.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.picPenOverTop.Name = "picPenOverTop"
        Me.picPenOverTop.Size = New System.Drawing.Size(515, 31)
        Me.picPenOverTop.TabIndex = 22
        Me.picPenOverTop.TabStop = False
        Me.picPenOverTop.Visible = False
        '
        'picPenOverBottom
        '
        Me.picPenOverBottom.BackColor = System.Drawing.Color.Transparent
        Me.picPenOverBottom.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picPenOverBottom.Image = My.Resources.Resources._03_up
        Me.picPenOverBottom.Location = New System.Drawing.Point(0, 579)
        Me.picPenOverBottom.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.picPenOverBottom.Name = "picPenOverBottom"
        Me.picPenOverBottom.Size = New System.Drawing.Size(515, 31)
        Me.picPenOverBottom.TabIndex = 24
        Me.picPenOverBottom.TabStop = False
        Me.picPenOverBottom.Visible = False
        '
        'GCursor1
        '
        Me.GCursor1.gBlackBitBack = False
        Me.GCursor1.gBoxShadow = True
        Me.GCursor1.gCursorImage = CType(resources.GetObject("GCursor1.gCursorImage"), System.Drawing.Bitmap)
        Me.GCursor1.gEffect = gCursorLib.gCursor.eEffect.Circle
        Me.GCursor1.gFont = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        Me.GCursor1.gHotSpot = System.Drawing.ContentAlignment.MiddleCenter
        Me.GCursor1.gIBTransp = 80
        Me.GCursor1.gImage = Nothing
        Me.GCursor1.gImageBorderColor = System.Drawing.Color.Black
        Me.GCursor1.gImageBox = New System.Drawing.Size(75, 56)
        Me.GCursor1.gImageBoxColor = System.Drawing.Color.White
        Me.GCursor1.gITransp = 0
        Me.GCursor1.gScrolling = gCursorLib.gCursor.eScrolling.Free
        Me.GCursor1.gShowImageBox = False
        Me.GCursor1.gShowTextBox = False
        Me.GCursor1.gTBTransp = 80
        Me.GCursor1.gText = ""
        Me.GCursor1.gTextAlignment = System.Drawing.ContentAlignment.TopCenter
        Me.GCursor1.gTextAutoFit = gCursorLib.gCursor.eTextAutoFit.None
        Me.GCursor1.gTextBorderColor = System.Drawing.Color.Red
        Me.GCursor1.gTextBox = New System.Drawing.Size(100, 30)
        Me.GCursor1.gTextBoxColor = System.Drawing.Color.Blue
        Me.GCursor1.gTextColor = System.Drawing.Color.Blue
        Me.GCursor1.gTextFade = gCursorLib.gCursor.eTextFade.None
        Me.GCursor1.gTextMultiline = False
        Me.GCursor1.gTextShadow = False
        Me.GCursor1.gTextShadowColor = System.Drawing.Color.Black
        TextShadower1.Alignment = System.Drawing.ContentAlignment.MiddleCenter
        TextShadower1.Blur = 2!
        TextShadower1.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold)
        TextShadower1.Offset = CType(resources.GetObject("TextShadower1.Offset"), System.Drawing.PointF)
        TextShadower1.Padding = New System.Windows.Forms.Padding(0)
        TextShadower1.ShadowColor = System.Drawing.Color.Black
        TextShadower1.ShadowTransp = 128
        TextShadower1.Text = "Drop Shadow"
        TextShadower1.TextColor = System.Drawing.Color.Blue
        Me.GCursor1.gTextShadower = TextShadower1
        Me.GCursor1.gTTransp = 0
        Me.GCursor1.gType = gCursorLib.gCursor.eType.Image
        '
        'szTextBox
        '
        Me.szTextBox.BackAlpha = 0
        Me.szTextBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.szTextBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.szTextBox.Font = New System.Drawing.Font("Arial", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.szTextBox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.szTextBox.HideSelection = False
        Me.szTextBox.Location = New System.Drawing.Point(5, 44)
        Me.szTextBox.Margin = New System.Windows.Forms.Padding(0)
        Me.szTextBox.Multiline = True
        Me.szTextBox.Name = "szTextBox"
        Me.szTextBox.Size = New System.Drawing.Size(100, 100)
        Me.szTextBox.TabIndex = 20
        Me.szTextBox.TabStop = False
        '
        'lblDebug
        '
        Me.lblDebug.AutoSize = True
        Me.lblDebug.Location = New System.Drawing.Point(12, 16)
        Me.lblDebug.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDebug.Name = "lblDebug"
        Me.lblDebug.Size = New System.Drawing.Size(51, 18)
        Me.lblDebug.TabIndex = 18
        Me.lblDebug.Text = "Label1"
        Me.lblDebug.Visible = False
        '
        'picShadows
        '
        Me.picShadows.BackColor = System.Drawing.Color.Transparent
        Me.picShadows.BackgroundImage = My.Resources.Resources._1536shadow
        Me.picShadows.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picShadows.Controls.Add(Me.TransparentRichTextBox1)
        Me.picShadows.Location = New System.Drawing.Point(111, 179)
        Me.picShadows.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.picShadows.Name = "picShadows"
        Me.picShadows.Size = New System.Drawing.Size(292, 252)
        Me.picShadows.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picShadows.TabIndex = 20
        Me.picShadows.TabStop = False
        Me.picShadows.Visible = False
        '
        'TransparentRichTextBox1
        '
        Me.TransparentRichTextBox1.AcceptsTab = True
        Me.TransparentRichTextBox1.AutoWordSelection = True
        Me.TransparentRichTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TransparentRichTextBox1.EnableAutoDragDrop = True
        Me.TransparentRichTextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TransparentRichTextBox1.Location = New System.Drawing.Point(0, 0)
        Me.TransparentRichTextBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.TransparentRichTextBox1.Name = "TransparentRichTextBox1"
        Me.TransparentRichTextBox1.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.TransparentRichTextBox1.Size = New System.Drawing.Size(125, 120)
        Me.TransparentRichTextBox1.TabIndex = 0
        Me.TransparentRichTextBox1.Text = ""
        Me.TransparentRichTextBox1.Visible = False
        '
        'picEditLayer
        '
        Me.picEditLayer.BackColor = System.Drawing.Color.Transparent
        Me.picEditLayer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.picEditLayer.Location = New System.Drawing.Point(208, 341)
        Me.picEditLayer.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.picEditLayer.Name = "picEditLayer"
        Me.picEditLayer.Size = New System.Drawing.Size(292, 252)
        Me.picEditLayer.TabIndex = 25
        Me.picEditLayer.TabStop = False
        Me.picEditLayer.Visible = False
        '
        'ConvertToText
        '
        Me.ConvertToText.Name = "ConvertToText"
        Me.ConvertToText.Size = New System.Drawing.Size(103, 22)
        Me.ConvertToText.Text = "Text"
        '
        'ConvertToTitle
        '
        Me.ConvertToTitle.Name = "ConvertToTitle"
        Me.ConvertToTitle.Size = New System.Drawing.Size(103, 22)
        Me.ConvertToTitle.Text = "Title"
        '
        'ConvertToTag
        '
        Me.ConvertToTag.Name = "ConvertToTag"
        Me.ConvertToTag.Size = New System.Drawing.Size(103, 22)
        Me.ConvertToTag.Text = "Tag"
        '
        'ConvertToEmail
        '
        Me.ConvertToEmail.Name = "ConvertToEmail"
        Me.ConvertToEmail.Size = New System.Drawing.Size(103, 22)
        Me.ConvertToEmail.Text = "Email"
        '
        'tmrSaveCache
        '
        Me.tmrSaveCache.Interval = INCRE_SIZE_H
        '
        'tmrPush
        '
        Me.tmrPush.Interval = 1000
        '
        'tmrSaveFile
        '
        Me.tmrSaveFile.Interval = ONENOTE_PUSH_TIME
        '
        'btnExitFullScreen
        '
        Me.btnExitFullScreen.BackColor = System.Drawing.Color.Transparent
        Me.btnExitFullScreen.BackgroundImage = CType(resources.GetObject("btnExitFullScreen.BackgroundImage"), System.Drawing.Image)
        Me.btnExitFullScreen.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnExitFullScreen.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnExitFullScreen.Location = New System.Drawing.Point(470, 0)
        Me.btnExitFullScreen.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.btnExitFullScreen.Name = "btnExitFullScreen"
        Me.btnExitFullScreen.Size = New System.Drawing.Size(45, 45)
        Me.btnExitFullScreen.TabIndex = 27
        Me.btnExitFullScreen.TabStop = False
        Me.btnExitFullScreen.Visible = False
        '
        'frmGround
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImage = My.Resources.Resources.bg
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(515, 610)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnExitFullScreen)
        Me.Controls.Add(Me.picEditLayer)
        Me.Controls.Add(Me.lblDebug)
        Me.Controls.Add(Me.picMain)
        Me.Controls.Add(Me.picShadows)
        Me.Controls.Add(Me.picPenOver)
        Me.Controls.Add(Me.picPenOverLeft)
        Me.Controls.Add(Me.picPenOverRight)
        Me.Controls.Add(Me.picPenOverTop)
        Me.Controls.Add(Me.picPenOverBottom)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "frmGround"
        Me.Opacity = 0.0R
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "__OBVANOR_FRMGROUND__"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.popMenu.ResumeLayout(False)
        CType(Me.picMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.picMain.ResumeLayout(False)
        CType(Me.picSub, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPenOver, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPenOverLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPenOverRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPenOverTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPenOverBottom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picShadows, System.ComponentModel.ISupportInitialize).EndInit()
        Me.picShadows.ResumeLayout(False)
        CType(Me.picEditLayer, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnExitFullScreen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
