' Draws one localized message in bold 32-pixel white text, centred in the client area, creating
' and disposing the font on every paint.
Imports BizCom.CBizCom

Public Class frmAttention

    Private Sub frmAttention_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim str As String = PSMGetString(1617)
        Dim fnt As New Font(GetLocaleFont(1), 32, FontStyle.Bold, GraphicsUnit.Pixel)
        Dim sf As SizeF = e.Graphics.MeasureString(str, fnt)
        Dim p As Point
        ' Half the spare space goes on each side: a 400-pixel width and 200-pixel text give X =
        ' 100.
        p.X = (Me.ClientRectangle.Width - sf.Width) / 2
        p.Y = (Me.ClientRectangle.Height - sf.Height) / 2
        e.Graphics.DrawString(str, fnt, Brushes.White, p)
        fnt.Dispose()
    End Sub
End Class
