Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports Xunit

' Print preview and print of a book through the canvas's print document (under Mono a CUPS printer
' must exist, even for the preview).
<Collection("UI")>
Public Class PrintTests
    ' The strokes that a printed page shows: the ink lines that a column a third across crosses.
    Private Shared Function Strokes(ByVal page As PreviewPageInfo) As Integer
        Dim bmp As New Bitmap(page.Image)
        Dim ink = Enumerable.Range(0, bmp.Height).Select(Function(y) bmp.GetPixel(bmp.Width \ 3, y)).Select(Function(c) c.A > 0 AndAlso c.GetBrightness() < 0.5).ToArray()
        Return Enumerable.Range(1, ink.Length - 1).Count(Function(y) ink(y) AndAlso Not ink(y - 1))
    End Function

    ' A book of three pages, page n with n strokes. The preview shows every page; the print takes
    ' the pages chosen in its dialog (2 to 3), kept here by a controller that collects the pages
    ' in place of the printer.
    <Fact>
    Public Sub PreviewShowsTheBookAndPrintRendersTheChosenPages()
        Dim gr = CanvasTests.NewPage()
        For n As Integer = 1 To 3
            If n > 1 Then gr.AddCurScreen()
            For y As Integer = 100 To n * 100 Step 100
                gr.m_nMode = 90
                CanvasTests.Drag(gr, New PointF(50, y), New PointF(400, y + 10), New PointF(750, y))
            Next
        Next
        Dim printed As New PreviewPrintController()
        gr.PrintDoc.PrintController = printed
        Dim previewed As Integer = 0
        Dim dialogs As New Timer With {.Interval = 100}
        AddHandler dialogs.Tick, Sub()
                                     For Each frm As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                                         If Not frm.Modal Then Continue For
                                         If TypeOf frm Is PrintPreviewDialog Then
                                             ' The preview's StartPage stops at its last page, once it has drawn them.
                                             Dim view = CType(frm, PrintPreviewDialog).PrintPreviewControl
                                             view.StartPage = 99
                                             previewed = view.StartPage + 1
                                             If previewed = 100 Then Continue For
                                         Else
                                             gr.PrintDoc.PrinterSettings.PrintRange = PrintRange.SomePages
                                             gr.PrintDoc.PrinterSettings.FromPage = 2
                                             gr.PrintDoc.PrinterSettings.ToPage = 3
                                         End If
                                         frm.DialogResult = DialogResult.OK
                                     Next
                                 End Sub
        dialogs.Start()
        gr.PrintPreview()
        dialogs.Stop()
        Assert.Equal(3, previewed)
        Assert.Equal({2, 3}, printed.GetPreviewPageInfo().Select(AddressOf Strokes))
    End Sub
End Class
