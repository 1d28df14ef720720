<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOrientationPrint
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOrientationPrint))
        Me.btnLandscape = New System.Windows.Forms.Button
        Me.btnPortrait = New System.Windows.Forms.Button
        Me.lblSetOrientation = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnLandscape
        '
        Me.btnLandscape.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLandscape.Location = New System.Drawing.Point(42, 43)
        Me.btnLandscape.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnLandscape.Name = "btnLandscape"
        Me.btnLandscape.Size = New System.Drawing.Size(104, 38)
        Me.btnLandscape.TabIndex = 0
        Me.btnLandscape.Text = "btnLandscape"
        Me.btnLandscape.UseVisualStyleBackColor = True
        '
        'btnPortrait
        '
        Me.btnPortrait.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPortrait.Location = New System.Drawing.Point(150, 43)
        Me.btnPortrait.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.btnPortrait.Name = "btnPortrait"
        Me.btnPortrait.Size = New System.Drawing.Size(104, 38)
        Me.btnPortrait.TabIndex = 1
        Me.btnPortrait.Text = "portrait"
        Me.btnPortrait.UseVisualStyleBackColor = True
        '
        'lblSetOrientation
        '
        Me.lblSetOrientation.AutoSize = True
        Me.lblSetOrientation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSetOrientation.Location = New System.Drawing.Point(12, 13)
        Me.lblSetOrientation.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSetOrientation.Name = "lblSetOrientation"
        Me.lblSetOrientation.Size = New System.Drawing.Size(145, 15)
        Me.lblSetOrientation.TabIndex = 2
        Me.lblSetOrientation.Text = "용지방향을 선택하십시오."
        '
        'frmOrientationPrint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(295, 99)
        Me.Controls.Add(Me.lblSetOrientation)
        Me.Controls.Add(Me.btnPortrait)
        Me.Controls.Add(Me.btnLandscape)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOrientationPrint"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnLandscape As System.Windows.Forms.Button
    Friend WithEvents btnPortrait As System.Windows.Forms.Button
    Friend WithEvents lblSetOrientation As System.Windows.Forms.Label
End Class
