''' <summary>
''' Splash window that My.MyApplication shows while the main window loads: the product name and
''' its version on the background picture.
''' </summary>
Public NotInheritable Class MiralixSplash
    Inherits System.Windows.Forms.Form

    Private lblTitle As New Label
    Private lblVersion As New Label

    Public Sub New()
        Me.Name = "MiralixSplash"
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        ' With no border, this client size is the whole splash window.
        Me.ClientSize = New Size(480, 270)
        ' This opaque colour shows wherever the stretched background image is transparent.
        Me.BackColor = Color.FromArgb(255, 76, 83, 96)
        Me.BackgroundImage = My.Resources.bg
        Me.BackgroundImageLayout = ImageLayout.Stretch
        lblTitle.Text = My.Application.Info.Title
        ' The title font uses the form's default family at 28 points, bold.
        lblTitle.Font = New Font(Me.Font.FontFamily, 28, FontStyle.Bold)
        lblTitle.ForeColor = Color.White
        ' Transparent labels let the form's background picture show behind their text.
        lblTitle.BackColor = Color.Transparent
        lblTitle.AutoSize = True
        lblTitle.Location = New Point(30, 90)
        ' The version label is placed below the title, with the same white-on-picture styling.
        lblVersion.Text = "Version " & CBizCom.GetAppVersionString()
        lblVersion.ForeColor = Color.White
        lblVersion.BackColor = Color.Transparent
        lblVersion.AutoSize = True
        lblVersion.Location = New Point(34, 150)
        Me.Controls.Add(lblTitle)
        Me.Controls.Add(lblVersion)
    End Sub

End Class
