Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

' Live streaming: two main windows sign in to the streaming server stand-in (stubs/StreamServer,
' started on loopback ports the test picks) and talk through their ObvanorSocket, as the login box
' and MDIParent1forWPF.Start_Network join them.
<Collection("UI")>
Public Class StreamingTests
    Implements IDisposable

    Private ReadOnly server As Process
    Private ReadOnly uploads As String = Path.Combine(Path.GetTempPath(), "streamup" & Guid.NewGuid().ToString("N"))
    Private ReadOnly windows As New List(Of MDIParent1forWPF)

    Public Sub New()
        Dim webPort = FreePort(), sockPort = FreePort(), udpPort = FreePort()
        Dim exe = Path.GetFullPath(Path.Combine(ThisFile(), "../../../stubs/StreamServer/bin/Debug/StreamServer.exe"))
        SetRegistryKey("MeetingServer", "127.0.0.1")
        SetRegistryKey("MeetingWebPort", webPort.ToString())
        SetRegistryKey("MeetingSockPort", sockPort.ToString())
        SetRegistryKey("UdpPort", udpPort.ToString())
        SetRegistryKey("UdpBroadcast", "127.0.0.1")
        server = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" {1} {2} ""{3}"" {4}", exe, webPort, sockPort, uploads, udpPort)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        server.StandardOutput.ReadLine() ' it has started listening
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not server.HasExited Then server.Kill()
        server.WaitForExit(5000)
        ' The clients let their sockets go on the server's end (on their socket threads; the windows'
        ' own handling is not pumped) before the runner unloads them.
        WaitFor(Function() windows.All(Function(w) Field(w, "socketClient") Is Nothing OrElse Field(Field(w, "socketClient"), "m_RemoteSocket") Is Nothing), 10, False)
        m_bStreamConnect = False
    End Sub

    ' The stand-in is built in the same checkout as the tests.
    Private Shared Function ThisFile(<Runtime.CompilerServices.CallerFilePath> Optional ByVal f As String = "") As String
        Return f
    End Function

    Private Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim port = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return port
    End Function

    Friend Shared Function WaitFor(ByVal done As Func(Of Boolean), Optional ByVal nSeconds As Integer = 10, Optional ByVal bEvents As Boolean = True) As Boolean
        Dim until = DateTime.Now.AddSeconds(nSeconds)
        Do Until done() OrElse DateTime.Now > until
            If bEvents Then Application.DoEvents()
            Thread.Sleep(20)
        Loop
        Return done()
    End Function

    ' A main window started as from its icon (its own Load, locale, settings, library and database),
    ' its first book named. Both windows are made before either connects: the stream state is global,
    ' as in the program (one window a process).
    Private Function Window() As MDIParent1forWPF
        Dim mdi = CanvasTests.NewPage().frmMDI
        windows.Add(mdi)
        Return mdi
    End Function

    Private Shared Function Field(ByVal obj As Object, ByVal sName As String) As Object
        Return obj.GetType().GetField(sName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(obj)
    End Function

    ' The login box as its user fills it in and starts it, on the first server of its list (the shells
    ' raise no Loaded and show nothing: its handlers are called as WPF calls them), then what
    ' StartStreamingLogin does with the box's answers: the socket. False when the box stays open.
    Private Function SignIn(ByVal mdi As MDIParent1forWPF, ByVal name As String, ByVal nUserType As Integer, ByVal sCode As String, ByVal sPwd As String) As Boolean
        Dim box As New ObvanorLogInBox(nUserType, mdi) ' with its markup's page range, which the shells do not read
        box.NoteFromIndexBox.Text = "1"
        box.NoteToIndexBox.Text = "1"
        Dim handle = Sub(ByVal sHandler As String) DialogTests.Raise(box, sHandler, box, Nothing)
        handle("ObvanorLogInBox_Loaded")
        box.UsernameBox.Text = name
        box.GroupTitleBox.Text = "Lesson"
        box.GroupCodeBox.Text = sCode
        box.btnLockPassword.IsChecked = True
        box.PasswordBox.Text = sPwd
        handle("btnStartLogin_Click")
        If Not box.DialogResult.GetValueOrDefault() Then Return False
        mdi.SavePrepareNetWork(box.GetUserID, box.GetUserName, box.GetGroupPwd, nUserType, box.GetState, box.GetNotePath, box.IsPaper,
                               box.GetTargetPath, box.GetUserLocalImgPath, box.GetSelectedIndex, box.GetNotePath)
        mdi.Start_Network(box.GetUserID, box.GetGroupPwd, m_sCode, nUserType, box.GetUserName, box.GetUserImgPath, box.GetUserLocalImgPath)
        mdi.PrePareStartNetwork()
        Return True
    End Function

    ' Two windows: the host signed in with a stream password, then the joiner who gives it, with the
    ' session's document ready.
    Private Function HostAndJoiner() As MDIParent1forWPF()
        Dim host = Window(), joiner = Window()
        Assert.True(SignIn(host, "Host", UserType.OWNER, "", "1234"))
        Assert.True(WaitFor(Function() m_bStreamConnect))
        Assert.True(SignIn(joiner, "Guest", UserType.JOINER, m_sCode, "1234"))
        Assert.True(WaitFor(Function() CBool(Field(Field(joiner, "socketClient"), "m_bDocReady"))))
        Return {host, joiner}
    End Function

    <Fact>
    Public Sub HostAndJoinerSignInAndAStrokeOfTheHostArrivesOnTheJoinersPage()
        Dim pair = HostAndJoiner(), host = pair(0), joiner = pair(1)
        ' The session's book starts with the one page it is drawn on.
        Assert.Equal({1, 0}, {host.frmGr.BoardSave.Cnt(), host.frmGr.BoardSave.OffSet})

        host.frmGr.m_nMode = 90
        CanvasTests.Drag(host.frmGr, New PointF(100, 100), New PointF(150, 120), New PointF(200, 150))
        Assert.Equal(1, CanvasTests.Figures(host.frmGr).Count)
        ' A received stroke joins the sender's list of the page until the stream ends.
        Dim hostId = MakeMD5Hash("FNPHost1MNTI")
        ' Press, two moves and the lift went on the wire, each in a message of its own.
        Assert.True(WaitFor(Function() m_RecvFigList.ContainsKey(hostId) AndAlso m_RecvFigList(hostId).Count = 1 AndAlso CType(m_RecvFigList(hostId)(0), CFigure).m_Stroke.Count = 4))
    End Sub

    ' A joiner who gives another password than the owner set is told so and stays out.
    <Fact>
    Public Sub AWrongStreamPasswordGetsTheWrongPasswordMessage()
        Dim host = Window(), joiner = Window()
        Assert.True(SignIn(host, "Host", UserType.OWNER, "", "1234"))
        Dim shown As String = Nothing
        Using SharingTests.Answering(Sub(frm)
                                         shown = CType(frm, ObvanorMsgBox).lblMsg.Text
                                         frm.Close()
                                     End Sub)
            Assert.False(SignIn(joiner, "Guest", UserType.JOINER, m_sCode, "4321"))
        End Using
        Assert.Equal("The password is wrong.", shown)
    End Sub

    ' The owner ends the session: the book is saved and, answered Yes, uploaded to the server.
    <Fact>
    Public Sub TheOwnerEndsTheSessionAndTheBookIsUploaded()
        Dim pair = HostAndJoiner(), host = pair(0), joiner = pair(1)
        host.frmGr.m_nMode = 90
        CanvasTests.Drag(host.frmGr, New PointF(100, 100), New PointF(200, 150))
        host.frmGr.m_szOPenFileName = CBizCom.DEFAULT_PATH & "\Lesson.lol2"
        Dim yes As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler yes.Tick, Sub()
                                 For Each frm As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToArray()
                                     frm.DialogResult = DialogResult.Yes
                                 Next
                             End Sub
        yes.Start()
        host.DisconnectStream(50)
        Assert.True(WaitFor(Function() Directory.GetFiles(uploads).Length = 1))
        yes.Stop()
        Assert.False(m_bStreamConnect)
    End Sub

    ' The owner's member window follows the server's member list as a joiner comes and goes.
    <Fact>
    Public Sub TheHostSeesTheJoinerJoinAndLeave()
        Dim host = Window(), joiner = Window()
        Assert.True(SignIn(host, "Host", UserType.OWNER, "", ""))
        Assert.True(WaitFor(Function() m_bStreamConnect))
        Dim members = Function() CType(Field(host, "m_clientInfoWindow"), ObvanorClientInfo).MemberIDs
        Dim guestId = MakeMD5Hash("FNPGuest1MNTI")
        Assert.True(SignIn(joiner, "Guest", UserType.JOINER, m_sCode, ""))
        Assert.True(WaitFor(Function() members().Contains(guestId)))
        ' The joiner's connection ends; the server tells the owner (31).
        CType(Field(joiner, "socketClient"), ObvanorSocket).DisposeThreadAndSocket(0)
        Assert.True(WaitFor(Function() Not members().Contains(guestId)))
    End Sub

    ' The window's connection drops (as on a server restart or a network drop): its socket ends.
    Private Shared Function Drop(ByVal mdi As MDIParent1forWPF) As Socket
        Dim sock = CType(Field(Field(mdi, "socketClient"), "m_RemoteSocket"), Socket)
        sock.Shutdown(SocketShutdown.Both)
        Return sock
    End Function

    ' The window has connected again, on another socket, and may send its documents.
    Private Shared Function Reconnected(ByVal mdi As MDIParent1forWPF, ByVal dropped As Socket) As Boolean
        Dim client = Field(mdi, "socketClient")
        Dim sock = CType(Field(client, "m_RemoteSocket"), Socket)
        Return sock IsNot Nothing AndAlso sock IsNot dropped AndAlso sock.Connected AndAlso CBool(Field(client, "m_bDocReady"))
    End Function

    ' The joiner's connection drops, then every connection: each connects again (frmNetworkLooking
    ' retries on its own the first time, later on its Retry button), the host's strokes go on
    ' arriving, both are unlocked, and neither is given a figure that it has already.
    <Fact>
    Public Sub AfterTheConnectionDropsTheJoinerReconnectsAndGoesOn()
        Dim pair = HostAndJoiner(), host = pair(0), joiner = pair(1)
        Dim hostId = MakeMD5Hash("FNPHost1MNTI")
        Dim received = Function() If(m_RecvFigList.ContainsKey(hostId), m_RecvFigList(hostId).Count, 0)
        host.frmGr.m_nMode = 90
        Dim joinerSock = Drop(joiner)
        Assert.True(WaitFor(Function() Reconnected(joiner, joinerSock)))
        CanvasTests.Drag(host.frmGr, New PointF(100, 100), New PointF(200, 150))
        Assert.True(WaitFor(Function() received() = 1))

        ' The joiner's connection drops, and while its window waits on Retry, the host's: the host
        ' connects again on its own, and then the joiner's user presses Retry. Each asks for the
        ' documents after the count that it received, which the two windows share here (the program
        ' keeps it in a module, one window a process): the host's own count is none.
        joinerSock = Drop(joiner)
        Dim hostSock As Socket = Nothing, nJoinerCount = GetSequence
        Dim retry As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler retry.Tick, Sub()
                                   Dim looking = CType(Field(joiner, "m_NeworkLooking"), frmNetworkLooking)
                                   If looking Is Nothing OrElse Not looking.Visible OrElse Not looking.btnRetry.Visible Then Return
                                   If hostSock Is Nothing Then
                                       SetSequence = 0
                                       hostSock = Drop(host)
                                   End If
                                   If Not Reconnected(host, hostSock) Then Return
                                   SetSequence = 0
                                   SetSequence = nJoinerCount
                                   looking.btnRetry.PerformClick()
                               End Sub
        retry.Start()
        Assert.True(WaitFor(Function() hostSock IsNot Nothing AndAlso Reconnected(host, hostSock) AndAlso Reconnected(joiner, joinerSock)))
        retry.Stop()
        CanvasTests.Drag(host.frmGr, New PointF(100, 200), New PointF(200, 250))
        Assert.True(WaitFor(Function() received() >= 2))
        Application.DoEvents()
        Assert.Equal(2, received())
        Assert.Equal(2, CanvasTests.Figures(host.frmGr).Count)
        Assert.False(m_bStreamUnLock)
    End Sub

    ' The owner's viewer asks the members for their screens: the joiner's program captures its page
    ' and sends it, and the viewer shows it in the joiner's tile.
    <Fact>
    Public Sub TheHostsViewerShowsTheJoinersScreen()
        Dim pair = HostAndJoiner(), host = pair(0), joiner = pair(1)
        Dim hostId = MakeMD5Hash("FNPHost1MNTI")
        host.frmGr.m_nMode = 90
        For Each y As Integer In {100, 120, 140}
            CanvasTests.Drag(host.frmGr, New PointF(100, y), New PointF(300, y))
        Next
        Assert.True(WaitFor(Function() m_RecvFigList.ContainsKey(hostId) AndAlso m_RecvFigList(hostId).Count = 3))
        host.ShowGetViewer()
        Dim viewer = CType(Field(host, "m_GetViewer"), frmGetViewer)
        viewer.btmGet.PerformClick()
        Dim tile = Function() viewer.GetMemberInfo(MakeMD5Hash("FNPGuest1MNTI"))
        Assert.True(WaitFor(Function() tile() IsNot Nothing AndAlso tile().pic.Image IsNot Nothing AndAlso tile().pic.Image IsNot tile().pic.InitialImage))
        Dim shot = CType(tile().pic.Image, Bitmap)
        ' The joiner's page at 280 on its short side, with the host's (black) middle stroke on it.
        Dim scale = 280 / Math.Min(joiner.frmGr.picMain.Width, joiner.frmGr.picMain.Height)
        Assert.Equal(280, Math.Min(shot.Width, shot.Height))
        Assert.Contains(Enumerable.Range(CInt(116 * scale), 8).Select(Function(y) shot.GetPixel(CInt(200 * scale), y)), Function(px) px.R < 128 AndAlso px.G < 128 AndAlso px.B < 128)
        Assert.Equal(Color.White.ToArgb(), shot.GetPixel(CInt(200 * scale), CInt(110 * scale)).ToArgb())
    End Sub

    ' The server search lists the server that answers the broadcast (on loopback here).
    <Fact>
    Public Sub TheServerSearchListsTheServerThatAnswers()
        Dim search As New frmUdpList With {.m_UserType = UserType.JOINER}
        search.Show()
        Assert.True(WaitFor(Function() search.lwUdp.Items.Count = 1))
        Assert.Equal("127.0.0.1", search.lwUdp.Items(0).Text)
        Assert.Equal(MeetingWebPort, search.lwUdp.Items(0).SubItems(2).Text)
        search.Close()
    End Sub

    ' While connected, an image, a text and a new page of the host reach the joiner's book.
    <Fact>
    Public Sub AnImageATextAndANewPageOfTheHostArriveOnTheJoinersBook()
        Dim pair = HostAndJoiner(), host = pair(0), joiner = pair(1)
        Dim hostId = MakeMD5Hash("FNPHost1MNTI")
        Dim received = Function() If(m_RecvFigList.ContainsKey(hostId), m_RecvFigList(hostId).Cast(Of CFigure)(), {}).Concat(CanvasTests.Figures(joiner.frmGr).Cast(Of CFigure)()).ToList()
        Dim png = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".png")
        Using bmp As New Bitmap(40, 30)
            bmp.SetPixel(5, 5, Color.Red)
            bmp.Save(png, Imaging.ImageFormat.Png)
        End Using
        Assert.True(host.SendImage(png, New PointF(100000, 100000), New PointF(140000, 130000), 7, 0))
        Assert.True(WaitFor(Function() received().Any(Function(f) f.m_Img IsNot Nothing AndAlso f.m_Img.Width = 40 AndAlso CType(f.m_Img, Bitmap).GetPixel(5, 5).ToArgb() = Color.Red.ToArgb())))

        host.frmGr.SetModeChange(9, 9)
        CanvasTests.Drag(host.frmGr, New PointF(50, 60), New PointF(50, 60))
        host.frmGr.RTB.Text = "Hello"
        host.frmGr.SetPen()
        Assert.True(WaitFor(Function() received().Any(Function(f) f.m_text = "Hello")))

        Dim nPages = joiner.frmGr.BoardSave.Cnt()
        host.SendAction(START_NEW_PAGE, pnfSvrCommon.ePNFMessageType.PNF_MTYPE_ADDPAGE, DEFAULT_PAPER_TYPE, -1)
        Assert.True(WaitFor(Function() joiner.frmGr.BoardSave.Cnt() = nPages + 1))
    End Sub
End Class
