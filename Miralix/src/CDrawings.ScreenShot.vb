Imports Microsoft.Ink

Partial Public Class CDrawings
    ''' <summary>
    ''' Renders the step at cWidth x cHeight: with bBackground on its paper (white, then the
    ''' background image), else on a transparent bitmap; then the ink, the own figures and the
    ''' received figures, each figure scaled from its stored work area. gr gives the screen DPI of
    ''' the ink. The caller owns the bitmap.
    ''' </summary>
    Public Function MakeScreenShot(ByVal cWidth As Integer, ByVal cHeight As Integer, ByVal gr As System.Drawing.Graphics, ByVal bBackground As Boolean) As System.Drawing.Bitmap
        Dim bmp As New Bitmap(Math.Max(1, cWidth), Math.Max(1, cHeight))
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(If(bBackground, Color.White, Color.Transparent))
            If bBackground Then
                Dim bk As Image = GetBKImage()
                If bk IsNot Nothing Then
                    g.DrawImage(bk, New Rectangle(0, 0, bmp.Width, bmp.Height))
                    bk.Dispose()
                End If
            End If
            If InkBuf IsNot Nothing Then
                Dim ink As New Ink
                ink.Load(InkBuf)
                Dim renderer As New Renderer
                Using inkPen As New Pen(Color.Black, 2)
                    For Each stk As Stroke In ink.Strokes
                        Dim pts() As Point = stk.GetPoints()
                        For i As Integer = 0 To pts.Length - 1
                            renderer.InkSpaceToPixel(If(gr, g), pts(i))
                        Next
                        If pts.Length > 1 Then g.DrawLines(inkPen, pts)
                    Next
                End Using
            End If
            Dim figs As New ArrayList(FigBuf)
            For Each sUsrId As String In FigRecv.Keys
                figs.AddRange(FigRecv(sUsrId))
            Next
            For Each fig As CFigure In figs
                Dim curSize As Size = fig.m_WorkAreaCur
                fig.m_WorkAreaCur = New Size(bmp.Width, bmp.Height)
                If fig.m_WorkAreaOrg.IsEmpty Then fig.m_WorkAreaOrg = fig.m_WorkAreaCur
                g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                fig.DrawFigure(g, True, Nothing, Nothing)
                g.ResetTransform()
                fig.m_WorkAreaCur = curSize
            Next
        End Using
        Return bmp
    End Function
End Class
