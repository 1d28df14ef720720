Imports System.Net
Imports System.IO
Imports System.Text

''' <summary>
''' Connection settings and shared state of a streaming session, and the calls to the
''' streaming server's web API (mintWeb). The fixed hosts and ports are defaults of registry
''' values in the Settings key, so a run can point them at another machine.
''' </summary>
Module Module_Network

#Region "Proxy"
    ''' <summary>
    ''' These hold the values last read by Network_LoadProperty.
    ''' </summary>
    Public ProxyIP As String = ""
    Public ProxyPort As Integer = 0
    Public ProxyUserName As String = ""
    Public ProxyUserPswd As String = ""
    Public ProxyUseOn As Boolean = False
#End Region

#Region "Server"
    ''' <summary>
    ''' Login (web) domain of the chosen server, and the socket server the login reply names.
    ''' </summary>
    Public LoginDomain As String = ""
    Public ServerIP As String = ""
    Public WebDomain As String = ""
    Public SockPort As String = "80"
    Public WebPort As String = "443"
    Public m_bLocalServerMode As Boolean = False

    Public ReadOnly Property MeetingDomain As String
        Get
            Return GetNetworkSetting("MeetingServer", "meeting.notestream.example")
        End Get
    End Property
    Public ReadOnly Property MeetingSockPort As String
        Get
            Return GetNetworkSetting("MeetingSockPort", "80")
        End Get
    End Property
    Public ReadOnly Property MeetingWebPort As String
        Get
            Return GetNetworkSetting("MeetingWebPort", "443")
        End Get
    End Property
    Public ReadOnly Property LiveDomain As String
        Get
            Return GetNetworkSetting("LiveServer", "live.example")
        End Get
    End Property
    Public ReadOnly Property LiveWebPort As String
        Get
            Return GetNetworkSetting("LiveWebPort", "443")
        End Get
    End Property
    Public ReadOnly Property PrivateServerWebPort As String
        Get
            Return GetNetworkSetting("PrivateServerWebPort", "8088")
        End Get
    End Property
    Public ReadOnly Property GlobalServerIP As String
        Get
            Return GetNetworkSetting("GlobalServerIP", "203.0.113.10")
        End Get
    End Property

    Public Function GetNetworkSetting(ByVal sKey As String, ByVal sDefault As String) As String
        Dim regWord As Microsoft.Win32.RegistryKey = Nothing
        If GetRegistryKey(regWord, True) Then
            Dim sValue As String = CStr(regWord.GetValue(sKey, sDefault))
            regWord.Dispose()
            Return sValue
        End If
        Return sDefault
    End Function
#End Region

    Public Enum UserType
        OWNER = 100
        JOINER = 200
    End Enum

    Public Enum LoginFormState
        NewNote
        Collection
        Import
        CurrentPage
    End Enum

    ''' <summary>
    ''' Calibration index carried by page actions: the work area type, or Custom with the
    ''' rectangle itself.
    ''' </summary>
    Public Enum CaliSizeWithStreamming
        Custom = 255
    End Enum

#Region "Session state"
    Public receiveLock As String = "receiveLock"
    Private m_nSequence As Integer = 0

    Public m_bStreamConnect As Boolean = False
    Public m_bStreamOffLine As Boolean = False
    Public m_bStreamSilentDisConnect As Boolean = False
    Public m_bStartNetworking As Boolean = False
    Public m_bStreamRestart As Boolean = False
    Public m_bStreamUnLock As Boolean = False
    Public m_bStreamAckWait As Boolean = False
    Public m_bStreamBookLoad As Boolean = False
    Public m_bNotiNewDoc As Boolean = False
    Public m_bRecv As Boolean = False
    Public m_bFirst As Boolean = True
    Public m_bAllRead As Boolean = True
    Public m_bMarkerFirstDirection As Integer = 0
    Public m_nDtCount As Integer = 1
    Public m_nContinueTotal As Integer = -1
    Public bDownloadBKFile As Boolean = False
    Public bEditOriginalText As Boolean = False
    Public bShowConnectMsg As Boolean = False
    Public m_bUploadFile As Boolean = False
    Public m_sUploadFilePath As String = String.Empty

    Public m_sCode As String = String.Empty
    Public m_sCookie As String = String.Empty
    Public m_sGroupPassWord As String = String.Empty
    Public m_nShareLimit As Integer = 0
    Public m_nPermission As Integer = 0
    Public m_sUserImgPath As String = String.Empty
    Public m_ImgUrl As String = String.Empty

    Public m_bInviteStream As Boolean = False
    Public m_sInviteStreamCode As String = String.Empty
    Public m_sInvitePwd As String = String.Empty
    Public m_sInviteSvrIp As String = String.Empty
    Public m_sInvitePopt As String = String.Empty

    ''' <summary>
    ''' What was received, kept per sender ID.
    ''' </summary>
    Public currentRecvId As String = String.Empty
    Public m_RecvFigList As New Dictionary(Of String, ArrayList)
    Public m_RecvStroke As Dictionary(Of String, CPNFStroke)
    Public m_RecvBmpList As New Dictionary(Of String, Bitmap)
    Public m_RecvHBmpList As New Dictionary(Of String, Bitmap)
    Public m_Net_FirstDown As New Dictionary(Of String, Boolean)
    Public m_Net_PenColor As New Dictionary(Of String, Color)
    Public m_Net_HPenColor As New Dictionary(Of String, Color)
    Public m_Net_BPenColor As New Dictionary(Of String, Color)
    Public m_Net_PenThick As New Dictionary(Of String, Integer)
    Public m_Net_HPenThick As New Dictionary(Of String, Integer)
    Public m_Net_BPenThick As New Dictionary(Of String, Integer)
    Public m_Net_FigThick As New Dictionary(Of String, Integer)
    Public m_rcdMID As New Hashtable
    Public PrivatePlayimgArray As New ArrayList
    Public tmpfigArray As List(Of FigureMDI)
    Public tmpfigArray2 As List(Of FigureMDI)

    ''' <summary>
    ''' The last document sequence received. Setting it adds the value, so SetSequence = 1 counts
    ''' one more object and SetSequence = 0 restarts the count.
    ''' </summary>
    Public ReadOnly Property GetSequence As Integer
        Get
            Return m_nSequence
        End Get
    End Property
    Public WriteOnly Property SetSequence As Integer
        Set(value As Integer)
            If value = 0 Then
                m_nSequence = 0
            Else
                m_nSequence += value
            End If
        End Set
    End Property

    Public ReadOnly Property SAVEIMAGEPATH As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "_PNF_WORKTEMP", "STREAMIMG")
        End Get
    End Property
#End Region

    Private ReadOnly m_Random As New Random()

    ''' <summary>
    ''' A random positive object ID for a new figure.
    ''' </summary>
    Public Function GetRandomFigureID() As UInteger
        SyncLock m_Random
            Return CUInt(m_Random.Next(1, Integer.MaxValue))
        End SyncLock
    End Function

    Public Function GetCaliSizeFromWorkToStream(ByVal rect As Rectangle) As CaliSizeWithStreamming
        Dim nType As Integer = Module_Canvas.GetWorkAreaType(rect)
        If nType = WorkAreaType.MANUAL Then Return CaliSizeWithStreamming.Custom
        Return CType(nType, CaliSizeWithStreamming)
    End Function

    Public Function GetCaliSizeFromStreamToWork(ByVal nCali As CaliSizeWithStreamming) As Integer
        If nCali = CaliSizeWithStreamming.Custom Then Return WorkAreaType.MANUAL
        Return CInt(nCali)
    End Function

    ''' <summary>
    ''' Reads the proxy settings again, as SetProxy keeps them.
    ''' </summary>
    Public Sub Network_LoadProperty()
        Dim regWord As Microsoft.Win32.RegistryKey = Nothing
        If GetRegistryKey(regWord, True) Then
            ProxyUseOn = CBool(regWord.GetValue("ProxyUseOn", False))
            ProxyIP = CStr(regWord.GetValue("ProxyIP", ""))
            ProxyPort = CInt(regWord.GetValue("ProxyPort", 0))
            ProxyUserName = CStr(regWord.GetValue("ProxyUserName", ""))
            ProxyUserPswd = CStr(regWord.GetValue("ProxyUserPswd", ""))
            regWord.Dispose()
        End If
        If String.IsNullOrEmpty(ServerIP) Then ServerIP = LoginDomain
        If String.IsNullOrEmpty(WebDomain) Then WebDomain = ServerIP
    End Sub

    Public Function IsProxy() As Boolean
        Return ProxyUseOn AndAlso Not String.IsNullOrEmpty(ProxyIP)
    End Function

    Public Function IsIPAddress(ByVal sAddr As String) As Boolean
        Dim ip As IPAddress = Nothing
        Return IPAddress.TryParse(sAddr, ip)
    End Function

    Public Function GetIPAddressFromDomain(ByVal sDomain As String) As IPAddress
        For Each ip As IPAddress In Dns.GetHostAddresses(sDomain)
            If ip.AddressFamily = Sockets.AddressFamily.InterNetwork Then Return ip
        Next
        Return Nothing
    End Function

    Public Function IsLocalServer() As Boolean
        Return m_bLocalServerMode
    End Function

    ''' <summary>
    ''' The owner logs in to the chosen server; a joiner to the invite's server when there is one.
    ''' </summary>
    Public Function GetLoginDomain(ByVal nUserType As Integer) As String
        If nUserType <> UserType.OWNER AndAlso m_bInviteStream AndAlso Not String.IsNullOrEmpty(m_sInviteSvrIp) Then
            Return m_sInviteSvrIp
        End If
        If String.IsNullOrEmpty(LoginDomain) Then Return MeetingDomain
        Return LoginDomain
    End Function

    Public Function HTTP_HTTPS() As String
        Return If(WebPort = "443", "https", "http")
    End Function

    ''' <summary>
    ''' The socket server of the session as the login reply gives it (ip, port). Without the
    ''' table the login domain serves both.
    ''' </summary>
    Public Sub SetLocalServerInfo(ByVal dt As DataTable)
        If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
            If dt.Columns.Contains("ip") Then ServerIP = dt.Rows(0)("ip").ToString
            If dt.Columns.Contains("port") Then SockPort = dt.Rows(0)("port").ToString
        Else
            ServerIP = LoginDomain
        End If
        WebDomain = ServerIP
    End Sub

    Public Function MakeMD5Hash(ByVal sInput As String) As String
        Using md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            Dim hash As Byte() = md5.ComputeHash(Encoding.UTF8.GetBytes(sInput))
            Dim sb As New StringBuilder()
            For Each b As Byte In hash
                sb.Append(b.ToString("x2"))
            Next
            Return sb.ToString()
        End Using
    End Function

#Region "Web API"
    ''' <summary>
    ''' The login.php URL with the login values as query parameters; XmlParse reads the reply.
    ''' sOffline is the login box's "N", or "Y" when the owner is asked to let the user in.
    ''' </summary>
    Public Function ReadyToWeb(ByVal sId As String, ByVal sName As String, ByVal sImg As String, ByVal sStreamName As String,
                               ByVal sCode As String, ByVal sPwd As String, ByVal sCookie As String, ByVal nDevice As Integer,
                               ByVal nLocale As Integer, ByVal sOffline As String, ByVal nUserType As Integer) As String
        Return String.Format("{0}://{1}:{2}/mintWeb/api/login.php?{3}&img={4}&type={5}", HTTP_HTTPS(), GetLoginDomain(nUserType), WebPort,
                             LoginQuery(sId, Uri.EscapeDataString(sName), Uri.EscapeDataString(sStreamName), sCode, sPwd, sCookie, nDevice, nLocale, sOffline),
                             Uri.EscapeDataString(sImg), nUserType)
    End Function

    ''' <summary>
    ''' The login values that both logins send; sName and sStreamName come escaped.
    ''' </summary>
    Private Function LoginQuery(ByVal sId As String, ByVal sName As String, ByVal sStreamName As String, ByVal sCode As String, ByVal sPwd As String,
                                ByVal sCookie As String, ByVal nDevice As Integer, ByVal nLocale As Integer, ByVal sOffline As String) As String
        Dim ts As Long = DateTime.UtcNow.Ticks
        Return String.Format("usrid={0}&usrname={1}&grupname={2}&mc={3}&pw={4}&cookie={5}&dv={6}&lc={7}&off={8}&ts={9}&ck={10}",
                             Uri.EscapeDataString(sId), sName, sStreamName, Uri.EscapeDataString(sCode), Uri.EscapeDataString(sPwd),
                             Uri.EscapeDataString(sCookie), nDevice, nLocale, Uri.EscapeDataString(sOffline), ts, MakeMD5Hash(sId & ts.ToString))
    End Function

    ''' <summary>
    ''' Reads the XML that a URL returns (or an XML text) into a DataSet; Nothing when the server
    ''' cannot be reached or the reply is not XML.
    ''' </summary>
    Public Function XmlParse(ByVal sUrl As String) As DataSet
        Try
            Dim ds As New DataSet()
            If sUrl.TrimStart().StartsWith("<") Then
                ds.ReadXml(New StringReader(sUrl))
            Else
                Using client As New WebClient()
                    ds.ReadXml(New StringReader(client.DownloadString(sUrl)))
                End Using
            End If
            Return ds
        Catch ex As Exception
            ConsoleWriteLine("XmlParse error - {0}", ex.Message)
            Return Nothing
        End Try
    End Function

    Public Function XmlParseToLogin(ByVal sXml As String) As DataTableCollection
        Dim ds As DataSet = XmlParse(sXml)
        If ds Is Nothing Then Return Nothing
        Return ds.Tables
    End Function

    ''' <summary>
    ''' The stored file's path from upload.php's reply, or "fail".
    ''' </summary>
    Public Function XmlParseToPath(ByVal sXml As String) As String
        Dim tables As DataTableCollection = XmlParseToLogin(sXml)
        If tables Is Nothing OrElse tables("mint") Is Nothing OrElse tables("mint").Rows.Count = 0 Then Return "fail"
        Dim dt As DataTable = tables("mint")
        If Not dt.Columns.Contains("path") OrElse CStr(dt.Rows(0)("rtn")) <> "ok" Then Return "fail"
        Return dt.Rows(0)("path").ToString
    End Function

    ''' <summary>
    ''' The login with the user's photo: the login values on sUrl's query as ReadyToWeb sends them
    ''' (its callers pass the name and the stream name escaped), the image file in a multipart
    ''' POST. Returns the reply text.
    ''' </summary>
    Public Function SendLoginInfoWithImg(ByVal sUrl As String, ByVal sImgPath As String, ByVal sId As String, ByVal sName As String,
                                         ByVal sStreamName As String, ByVal sCode As String, ByVal sPwd As String, ByVal sCookie As String,
                                         ByVal nDevice As Integer, ByVal nLocale As Integer, ByVal sOffline As String, ByVal frmMDI As Object) As String
        Return PostMultipart(sUrl & "?" & LoginQuery(sId, sName, sStreamName, sCode, sPwd, sCookie, nDevice, nLocale, sOffline),
                             New Dictionary(Of String, String), "img", sImgPath, 30000)
    End Function

    ''' <summary>
    ''' Uploads a file to upload.php (multipart POST) and returns the reply text.
    ''' </summary>
    Public Function UploadFileToWeb(ByVal sUrl As String, ByVal sFilePath As String, ByVal sUserId As String, ByVal sCode As String,
                                    ByVal sKind As String, ByVal bImg As Boolean, ByVal frmMDI As Object, ByVal nTimeout As Integer) As String
        Dim fields As New Dictionary(Of String, String) From {
            {"usrid", sUserId}, {"mc", sCode}, {"kind", sKind}, {"img", If(bImg, "1", "0")}}
        Return PostMultipart(sUrl, fields, "file", sFilePath, nTimeout)
    End Function

    Private Function PostMultipart(ByVal sUrl As String, ByVal fields As Dictionary(Of String, String), ByVal sFileField As String,
                                   ByVal sFilePath As String, ByVal nTimeout As Integer) As String
        Dim boundary As String = "----MiralixBoundary" & DateTime.Now.Ticks.ToString("x")
        Dim req As HttpWebRequest = CType(WebRequest.Create(sUrl), HttpWebRequest)
        SetProxy(req)
        req.Method = "POST"
        req.Timeout = nTimeout
        req.ContentType = "multipart/form-data; boundary=" & boundary
        Using body As New MemoryStream()
            Dim w As Action(Of String) = Sub(s) body.Write(Encoding.UTF8.GetBytes(s), 0, Encoding.UTF8.GetByteCount(s))
            For Each kv In fields
                w(String.Format("--{0}" & vbCrLf & "Content-Disposition: form-data; name=""{1}""" & vbCrLf & vbCrLf & "{2}" & vbCrLf, boundary, kv.Key, kv.Value))
            Next
            w(String.Format("--{0}" & vbCrLf & "Content-Disposition: form-data; name=""{1}""; filename=""{2}""" & vbCrLf &
                            "Content-Type: application/octet-stream" & vbCrLf & vbCrLf, boundary, sFileField, Path.GetFileName(sFilePath)))
            Dim data As Byte() = File.ReadAllBytes(sFilePath)
            body.Write(data, 0, data.Length)
            w(vbCrLf & "--" & boundary & "--" & vbCrLf)
            req.ContentLength = body.Length
            Using rs As Stream = req.GetRequestStream()
                body.WriteTo(rs)
            End Using
        End Using
        Using resp As WebResponse = req.GetResponse()
            Using sr As New StreamReader(resp.GetResponseStream())
                Return sr.ReadToEnd()
            End Using
        End Using
    End Function

    Public Sub SetProxy(ByRef req As HttpWebRequest)
        PenRecognize.Module_Network.SetProxy(req)
    End Sub

    ''' <summary>
    ''' A System.Net.WebClient whose requests go through the proxy settings.
    ''' </summary>
    Public Class WebClient
        Inherits System.Net.WebClient

        Protected Overrides Function GetWebRequest(address As Uri) As WebRequest
            Dim req As WebRequest = MyBase.GetWebRequest(address)
            Dim httpReq As HttpWebRequest = TryCast(req, HttpWebRequest)
            If httpReq IsNot Nothing Then SetProxy(httpReq)
            Return req
        End Function
    End Class
#End Region

#Region "Private server and discovery"
    Private m_PrivateServer As Process
    Private m_UdpListener As Sockets.UdpClient

    ''' <summary>
    ''' Starts the private streaming server program named by the PrivateServerPath setting on
    ''' this PC with the owner's name and socket port. False when it cannot be started.
    ''' </summary>
    Public Function StartPrivateServer(ByVal sName As String, ByVal sPort As String) As Boolean
        Dim sPath As String = GetNetworkSetting("PrivateServerPath", "")
        If String.IsNullOrEmpty(sPath) OrElse Not File.Exists(sPath) Then
            CBizCom.PNFMsgBox(CBizCom.PSMGetString(1219))
            Return False
        End If
        Try
            Dim info As New ProcessStartInfo(sPath, String.Format("--port {0} --webport {1} --name ""{2}""", sPort, PrivateServerWebPort, sName))
            info.UseShellExecute = False
            If sPath.EndsWith(".exe", StringComparison.OrdinalIgnoreCase) AndAlso Type.GetType("Mono.Runtime") IsNot Nothing Then
                info = New ProcessStartInfo("mono", String.Format("""{0}"" {1}", sPath, info.Arguments)) With {.UseShellExecute = False}
            End If
            m_PrivateServer = Process.Start(info)
            SockPort = sPort
            WebPort = PrivateServerWebPort
            LoginDomain = "127.0.0.1"
            Threading.Thread.Sleep(500)
            Return Not m_PrivateServer.HasExited
        Catch ex As Exception
            ConsoleWriteLine("StartPrivateServer error - {0}", ex.Message)
            Return False
        End Try
    End Function

    Public Sub KillPrivateServer()
        If m_PrivateServer IsNot Nothing Then
            Try
                If Not m_PrivateServer.HasExited Then m_PrivateServer.Kill()
            Catch ex As Exception
                ConsoleWriteLine("KillPrivateServer error - {0}", ex.Message)
            End Try
            m_PrivateServer = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Server search: broadcasts a query (StreamUDP) and hands every reply (port 8, name 64, IP 20
    ''' bytes, then the server type) to the window as message 3073, as the native search did.
    ''' </summary>
    Public Sub StartUDPCall(ByVal hWnd As IntPtr)
        EndUDPCall()
        Dim listener As Sockets.UdpClient
        Try
            listener = New Sockets.UdpClient(New IPEndPoint(IPAddress.Any, 0))
            listener.EnableBroadcast = True
            m_UdpListener = listener
            StreamUDP.Broadcast(listener)
        Catch ex As Exception
            ConsoleWriteLine("StartUDPCall error - {0}", ex.Message)
            UdpPost(hWnd, 3074, IntPtr.Zero, IntPtr.Zero)
            Return
        End Try
        Dim t As New Threading.Thread(
            Sub()
                Dim remote As New IPEndPoint(IPAddress.Any, 0)
                Try
                    While m_UdpListener Is listener
                        Dim reply As Byte() = listener.Receive(remote)
                        If reply.Length < 93 Then Continue While
                        Dim rec As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(92)
                        Runtime.InteropServices.Marshal.Copy(reply, 0, rec, 92)
                        UdpPost(hWnd, 3073, rec, New IntPtr(reply(92)))
                    End While
                Catch ex As Exception
                    ConsoleWriteLine("UDP search end - {0}", ex.Message)
                End Try
            End Sub)
        t.IsBackground = True
        t.Start()
    End Sub

    Public Sub EndUDPCall()
        If m_UdpListener IsNot Nothing Then
            Dim l As Sockets.UdpClient = m_UdpListener
            m_UdpListener = Nothing
            l.Close()
        End If
    End Sub

    ''' <summary>
    ''' Delivers a search message to the window's WndProc on its own thread.
    ''' </summary>
    Private Sub UdpPost(ByVal hWnd As IntPtr, ByVal nMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr)
        Dim ctl As Control = Control.FromHandle(hWnd)
        If ctl Is Nothing OrElse ctl.IsDisposed Then Return
        ctl.BeginInvoke(New Action(
            Sub()
                Dim m As Message = Message.Create(hWnd, nMsg, wParam, lParam)
                GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(ctl, New Object() {m})
                If wParam <> IntPtr.Zero Then Runtime.InteropServices.Marshal.FreeHGlobal(wParam)
            End Sub))
    End Sub
#End Region

#Region "Scrapbook text"
    ''' <summary>
    ''' Text of a scrapbook figure (HTML) as plain text; the alignment (HorizontalAlignment),
    ''' colour, font face and size (points; left as given when the HTML has none) come from its
    ''' first text-align, color, font-family/face and font-size.
    ''' </summary>
    Public Function ParseScrapbookHtml(ByVal html As String, ByRef align As Integer, ByRef fontColor As System.Drawing.Color,
                                       ByRef fontName As String, ByRef fontSize As Single) As String
        If String.IsNullOrEmpty(html) Then Return ""
        Dim opt = RegularExpressions.RegexOptions.IgnoreCase
        Dim m = RegularExpressions.Regex.Match(html, "(?:text-align\s*:\s*|align\s*=\s*[""']?)(left|center|right)", opt)
        If m.Success Then
            Select Case m.Groups(1).Value.ToLower
                Case "left" : align = HorizontalAlignment.Left
                Case "center" : align = HorizontalAlignment.Center
                Case "right" : align = HorizontalAlignment.Right
            End Select
        End If
        m = RegularExpressions.Regex.Match(html, "(?:[^-]color\s*:\s*|color\s*=\s*[""']?)(#[0-9a-f]{6}|[a-z]+)", opt)
        If m.Success Then
            Try
                fontColor = System.Drawing.ColorTranslator.FromHtml(m.Groups(1).Value)
            Catch ex As Exception
            End Try
        End If
        m = RegularExpressions.Regex.Match(html, "(?:font-family\s*:\s*|face\s*=\s*)[""']?([^;""'>,]+)", opt)
        If m.Success Then fontName = m.Groups(1).Value.Trim
        m = RegularExpressions.Regex.Match(html, "font-size\s*:\s*([0-9.]+)\s*(pt|px)?", opt)
        If m.Success Then
            fontSize = Single.Parse(m.Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
            If m.Groups(2).Value.ToLower = "px" Then fontSize = fontSize * 72 / 96
        End If
        Dim text As String = RegularExpressions.Regex.Replace(html, "<br\s*/?>|</p>|</div>", vbCrLf, opt)
        text = RegularExpressions.Regex.Replace(text, "<[^>]*>", "")
        Return WebUtility.HtmlDecode(text).Trim(ControlChars.Cr, ControlChars.Lf)
    End Function
#End Region

#Region "User photo"
    ''' <summary>
    ''' File name (under SAVEIMAGEPATH) of the photo chosen at the last login, "" when none.
    ''' </summary>
    Public Function GetUsedImgPath() As String
        Dim regWord As Microsoft.Win32.RegistryKey = Nothing
        If Not GetRegistryKey(regWord, True) Then Return ""
        Try
            Return CStr(regWord.GetValue("UserImagePath", ""))
        Finally
            regWord.Close()
        End Try
    End Function
#End Region

End Module
