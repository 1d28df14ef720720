<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class version
    Inherits System.Windows.Forms.Form

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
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

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(version))
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.CurrentVersion = New System.Windows.Forms.Label
        Me.ServerVersion = New System.Windows.Forms.Label
        Me.btnAccept = New System.Windows.Forms.Button
        Me.btnExit = New System.Windows.Forms.Button
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.lblReleaseNote = New System.Windows.Forms.Label
        Me.ServerVersionTitle = New System.Windows.Forms.Label
        Me.CurrentVersionTitle = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel2 = New System.Windows.Forms.Panel
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.BackColor = System.Drawing.Color.Transparent
        Me.CheckBox1.CheckAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.CheckBox1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.CheckBox1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.CheckBox1.ForeColor = System.Drawing.Color.DimGray
        Me.CheckBox1.Location = New System.Drawing.Point(20, 214)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(155, 19)
        Me.CheckBox1.TabIndex = 1
        Me.CheckBox1.Text = "다음부터 창 보이지 않기"
        Me.CheckBox1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox1.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.CheckBox1.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.Label1.ForeColor = System.Drawing.Color.DimGray
        Me.Label1.Location = New System.Drawing.Point(103, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(136, 15)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "최신 버전이 존재합니다."
        '
        'CurrentVersion
        '
        Me.CurrentVersion.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CurrentVersion.AutoSize = True
        Me.CurrentVersion.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CurrentVersion.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.CurrentVersion.ForeColor = System.Drawing.Color.DimGray
        Me.CurrentVersion.Location = New System.Drawing.Point(205, 143)
        Me.CurrentVersion.Name = "CurrentVersion"
        Me.CurrentVersion.Size = New System.Drawing.Size(34, 15)
        Me.CurrentVersion.TabIndex = 5
        Me.CurrentVersion.Text = "1.0.0"
        Me.CurrentVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ServerVersion
        '
        Me.ServerVersion.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ServerVersion.AutoSize = True
        Me.ServerVersion.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ServerVersion.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.ServerVersion.ForeColor = System.Drawing.Color.DimGray
        Me.ServerVersion.Location = New System.Drawing.Point(205, 165)
        Me.ServerVersion.Margin = New System.Windows.Forms.Padding(0)
        Me.ServerVersion.Name = "ServerVersion"
        Me.ServerVersion.Size = New System.Drawing.Size(34, 15)
        Me.ServerVersion.TabIndex = 6
        Me.ServerVersion.Text = "1.0.1"
        Me.ServerVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnAccept
        '
        Me.btnAccept.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.btnAccept.Location = New System.Drawing.Point(332, 209)
        Me.btnAccept.Name = "btnAccept"
        Me.btnAccept.Size = New System.Drawing.Size(107, 27)
        Me.btnAccept.TabIndex = 8
        Me.btnAccept.Text = "Button1"
        Me.btnAccept.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.btnExit.Location = New System.Drawing.Point(445, 208)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(102, 28)
        Me.btnExit.TabIndex = 9
        Me.btnExit.Text = "Button1"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'picLogo
        '
        Me.picLogo.BackgroundImage = My.Resources.Resources.note_icon
        Me.picLogo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.picLogo.Location = New System.Drawing.Point(20, 31)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(60, 60)
        Me.picLogo.TabIndex = 10
        Me.picLogo.TabStop = False
        '
        'lblReleaseNote
        '
        Me.lblReleaseNote.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblReleaseNote.AutoSize = True
        Me.lblReleaseNote.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblReleaseNote.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.lblReleaseNote.ForeColor = System.Drawing.Color.DimGray
        Me.lblReleaseNote.Location = New System.Drawing.Point(103, 76)
        Me.lblReleaseNote.Name = "lblReleaseNote"
        Me.lblReleaseNote.Size = New System.Drawing.Size(136, 15)
        Me.lblReleaseNote.TabIndex = 11
        Me.lblReleaseNote.Text = "최신 버전이 존재합니다."
        '
        'ServerVersionTitle
        '
        Me.ServerVersionTitle.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.ServerVersionTitle.AutoSize = True
        Me.ServerVersionTitle.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ServerVersionTitle.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.ServerVersionTitle.ForeColor = System.Drawing.Color.DimGray
        Me.ServerVersionTitle.Location = New System.Drawing.Point(104, 165)
        Me.ServerVersionTitle.Margin = New System.Windows.Forms.Padding(0)
        Me.ServerVersionTitle.Name = "ServerVersionTitle"
        Me.ServerVersionTitle.Size = New System.Drawing.Size(64, 15)
        Me.ServerVersionTitle.TabIndex = 13
        Me.ServerVersionTitle.Text = "최신 버전 :"
        Me.ServerVersionTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CurrentVersionTitle
        '
        Me.CurrentVersionTitle.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.CurrentVersionTitle.AutoSize = True
        Me.CurrentVersionTitle.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CurrentVersionTitle.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.CurrentVersionTitle.ForeColor = System.Drawing.Color.DimGray
        Me.CurrentVersionTitle.Location = New System.Drawing.Point(104, 143)
        Me.CurrentVersionTitle.Name = "CurrentVersionTitle"
        Me.CurrentVersionTitle.Size = New System.Drawing.Size(64, 15)
        Me.CurrentVersionTitle.TabIndex = 12
        Me.CurrentVersionTitle.Text = "현재 버전 :"
        Me.CurrentVersionTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.ServerVersionTitle)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.CurrentVersionTitle)
        Me.Panel1.Controls.Add(Me.CurrentVersion)
        Me.Panel1.Controls.Add(Me.ServerVersion)
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(560, 198)
        Me.Panel1.TabIndex = 14
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.Control
        Me.Panel2.Location = New System.Drawing.Point(106, 137)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(400, 2)
        Me.Panel2.TabIndex = 7
        '
        'version
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(560, 244)
        Me.Controls.Add(Me.lblReleaseNote)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnAccept)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Panel1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "version"
        Me.Padding = New System.Windows.Forms.Padding(10, 11, 10, 11)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Miralix"
        Me.TopMost = True
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CurrentVersion As System.Windows.Forms.Label
    Friend WithEvents ServerVersion As System.Windows.Forms.Label
    Friend WithEvents btnAccept As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents lblReleaseNote As System.Windows.Forms.Label
    Friend WithEvents ServerVersionTitle As System.Windows.Forms.Label
    Friend WithEvents CurrentVersionTitle As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
End Class
