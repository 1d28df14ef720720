''' <summary>
''' Loads the image at url, which must be set before loading, with the picture box growing to the
''' image's full size.
''' </summary>
Public Class frmGetFullViewer

    Public url As String

    Private Sub frmGetFullViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PictureBox1.SizeMode = PictureBoxSizeMode.AutoSize
        PictureBox1.ImageLocation = url
    End Sub

End Class
