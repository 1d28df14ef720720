Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets

' Facebook sharing from the canvas, against the REST server stand-in (stubs/FacebookServer,
' started on a loopback port the test picks and named by the FacebookServer setting).
<Collection("UI")>
Public Class FacebookTests

    Private Shared Function ThisFile(<Runtime.CompilerServices.CallerFilePath> Optional ByVal f As String = "") As String
        Return f
    End Function

    <Fact>
    Public Sub SendToFacebookUploadsThePageAsAPhoto()
        Dim photos = Path.Combine(Path.GetTempPath(), "miralix-facebook-" & Guid.NewGuid().ToString("N"))
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Dim exe = Path.GetFullPath(Path.Combine(ThisFile(), "../../../stubs/FacebookServer/bin/Debug/FacebookServer.exe"))
        Dim gr As frmGround
        ' The application's key and secret as frmGround names them, registered with the stand-in.
        Using server = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}"" YOUR_FACEBOOK_APP_ID YOUR_FACEBOOK_APP_SECRET", exe, port, photos)) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardInput = True})
            server.StandardOutput.ReadLine() ' it has started listening
            SetRegistryKey("FacebookServer", "http://127.0.0.1:" & port)
            gr = CanvasTests.NewPage()
            gr.SetPen()
            CanvasTests.Drag(gr, Enumerable.Range(0, 30).Select(Function(i) New PointF(20 + i * 10, 60)).ToArray())
            ' The browser sign-in, then the notice of the upload: their user presses the button.
            Dim dialogs As New Timer With {.Interval = 100}
            AddHandler dialogs.Tick, Sub()
                                         For Each frm As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToArray()
                                             If TypeOf frm Is frmFacebook Then CType(frm, frmFacebook).btnUpload.PerformClick() Else frm.Close()
                                         Next
                                     End Sub
            dialogs.Start()
            gr.SendToFaceBook()
            dialogs.Dispose()
            server.StandardInput.Close()
        End Using
        Assert.Equal("", File.ReadAllText(Directory.GetFiles(photos, "*.txt").Single()))
        ' The page, scaled so that its longer side is 604 pixels, as a JPEG.
        Using img As New Bitmap(Directory.GetFiles(photos, "*.jpg").Single())
            Dim scale = 604 / Math.Max(gr.picMain.Width, gr.picMain.Height)
            Assert.Equal(CInt(scale * gr.picMain.Width), img.Width)
            Dim line = Enumerable.Range(-2, 5).Min(Function(d) img.GetPixel(CInt(150 * scale), CInt(60 * scale) + d).GetBrightness())
            Assert.True(line < 0.7, "the stroke is on the photo")
            Assert.True(img.GetPixel(CInt(150 * scale), CInt(200 * scale)).GetBrightness() > 0.5, "the paper is blank below it")
        End Using
    End Sub

End Class
