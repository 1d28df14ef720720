<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EquilmessageBox
    Inherits System.Windows.Forms.Form

    'Form는 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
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
    '디자이너를 사용하여 수정할 수 있습니다.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ElementHost1 = New System.Windows.Forms.Integration.ElementHost()
        Me.ObvanorMsg = New Miralix.ObvanorMessage()
        Me.chkNewAlret = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'ElementHost1
        '
        Me.ElementHost1.BackColor = System.Drawing.SystemColors.HighlightText
        Me.ElementHost1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ElementHost1.Location = New System.Drawing.Point(0, 0)
        Me.ElementHost1.Name = "ElementHost1"
        Me.ElementHost1.Size = New System.Drawing.Size(665, 141)
        Me.ElementHost1.TabIndex = 0
        Me.ElementHost1.Text = "ElementHost1"
        Me.ElementHost1.Child = Me.ObvanorMsg
        '
        'chkNewAlret
        '
        Me.chkNewAlret.AutoSize = True
        Me.chkNewAlret.BackColor = System.Drawing.SystemColors.HighlightText
        Me.chkNewAlret.Location = New System.Drawing.Point(12, 112)
        Me.chkNewAlret.Name = "chkNewAlret"
        Me.chkNewAlret.Size = New System.Drawing.Size(88, 19)
        Me.chkNewAlret.TabIndex = 1
        Me.chkNewAlret.Text = "CheckBox1"
        Me.chkNewAlret.UseVisualStyleBackColor = False
        '
        'EquilmessageBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(665, 141)
        Me.Controls.Add(Me.chkNewAlret)
        Me.Controls.Add(Me.ElementHost1)
        Me.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EquilmessageBox"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ElementHost1 As System.Windows.Forms.Integration.ElementHost
    Friend WithEvents ObvanorMsg As Miralix.ObvanorMessage
    Friend WithEvents chkNewAlret As System.Windows.Forms.CheckBox
End Class
