Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Text
Imports System.Drawing
Imports BizCom
Imports Miralix.Module_Network
Imports System.Timers

Partial Public Class ObvanorSocket
    Public Const MAXDATA As UInteger = 100
    Dim frmMDI As MDIParent1forWPF


    Dim m_RemoteSocket As Socket
    Dim m_RecvThread As Thread
    Dim m_ReadThread As Thread
    Dim m_bConnectSuccess As Boolean = False
    Dim m_bDocReady As Boolean = False
    ''' <summary>
    ''' Holds the socket and receive buffer for the pending BeginReceive. Start_Network and
    ''' RestartNetworkSlient replace it after each connect, and Receive passes it as the async state
    ''' so ReceiveCallback can copy the bytes from the same buffer.
    ''' </summary>
    Dim m_state As StateObject = New StateObject()
    ''' <summary>
    ''' Raw received chunks waiting to be reassembled into whole packets by GetPacket. A chunk may
    ''' hold part of a packet or several packets. It is guarded by Module_Network.receiveLock and
    ''' set to Nothing by ResetStreaming. ReceiveCallback creates it again before it appends.
    ''' </summary>
    Dim m_recvDataList As List(Of Byte())
    Public m_bReceiving As Boolean = False
    Dim ClientInfo As PNFMSG_Login = Nothing
    ''' <summary>
    ''' Document-continuation mode. It stays 0 until SendDocReady or ResetOrContinue sets it to 19
    ''' or 17. SendRequestJoin copies 0 or 19 into the DtSignal of the join reply it sends back.
    ''' </summary>
    Private bContinueToDocRecv As Byte = 0
    Dim receiveListLock As String = "receiveListLock"
    Dim SendMsgServer As String = "SendMessageToServer"

    ''' <summary>
    ''' Turns the asynchronous BeginConnect into a blocking call. Each Connect* method waits on it,
    ''' and its callback sets it. The method then resets it so the next connect waits again.
    ''' </summary>
    Dim connectDone As New ManualResetEvent(False)
    ''' <summary>
    ''' Keep-alive miss counter. AliveTimer_Tick increments it, and a command-1 packet in
    ''' ReceiveData clears it. When it reaches 10, the connection is dropped.
    ''' </summary>
    Dim recvTimeSequence As Integer
    Private WithEvents m_aliveTimer As Timers.Timer

    Private WithEvents m_deferTimer As Timers.Timer

    ''' <summary>
    ''' Auto-reset handshake between ReceiveCallback and the ReceiveData thread it starts. The
    ''' callback blocks on it until ReceiveData signals, so only one batch of packets is processed
    ''' at a time, and the next BeginReceive is issued only after that.
    ''' </summary>
    Private _WaitHandle_FirstThreadDone As AutoResetEvent = New AutoResetEvent(False)

    ''' <summary>
    ''' Outgoing document (command 48) packets stored as SendBufCls, keyed by m_SendSeq. Entries are
    ''' removed when the server acknowledges their sequence, and replayed by ReSendSendQ after a
    ''' silent reconnect.
    ''' </summary>
    Dim m_SendQ As ArrayList = New ArrayList()
    Dim m_SendCallBack As AsyncCallback = New AsyncCallback(AddressOf SendCallback)
    Dim m_ReceiveCallBack As AsyncCallback = New AsyncCallback(AddressOf ReceiveCallback)

    Dim m_ConnectProxyCallback As AsyncCallback = New AsyncCallback(AddressOf ConnectProxyCallback)
    Dim m_ConnectSlientProxyCallback As AsyncCallback = New AsyncCallback(AddressOf ConnectSlientProxyCallback)


    Dim m_ConnectCallback As AsyncCallback = New AsyncCallback(AddressOf ConnectCallback)
    Dim m_ConnectSlientCallback As AsyncCallback = New AsyncCallback(AddressOf ConnectSlientCallback)

    Public m_bPause As Boolean

    Dim m_ProxyStart As Boolean = False
    ''' <summary>
    ''' Next sequence number for document packets. The Send* document methods write it into the
    ''' document header before SendServer queues the packet under the same value and then increments
    ''' it.
    ''' </summary>
    Dim m_SendSeq As Integer = 0
    ''' <summary>
    ''' True when the current connection came from RestartNetworkSlient. In that case the owner-ack
    ''' handlers in ReceiveData replay the send queue and call SendDocReady instead of calling
    ''' CheckResetClass.
    ''' </summary>
    Dim m_bSlientConnect As Boolean = False
    ''' <summary>
    ''' Raised with a reason code by DisConnect_Network, and by SendMessageToServer on a send
    ''' failure. Both the logging handler below and the DeleteSocket handler added in New run when
    ''' it fires.
    ''' </summary>
    Public Event OnDisconnect As Action(Of Byte)
    Private Sub ObvanorSocket_OnDisconnect(obj As Byte) Handles Me.OnDisconnect
        ConsoleWriteLine("Socket Disconnected!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")

    End Sub
    Private socketTimer As System.Threading.Timer

    ''' <summary>
    ''' Interlocked race flag between ReceiveCallback and OnTimer. 0 means undecided, 1 means data
    ''' arrived first, and 2 means the timeout fired first. Receive sets it back to 0 before each
    ''' BeginReceive.
    ''' </summary>
    Dim timeoutflag As Integer = 0

    ''' <summary>
    ''' Reads from ClientInfo, so SetClientInfo must have run first.
    ''' </summary>
    Public ReadOnly Property GetUserId As String
        Get
            Return ClientInfo.GetUserID
        End Get
    End Property

    Public ReadOnly Property GetUserType As Byte
        Get
            Return ClientInfo.GetUserType
        End Get
    End Property

    Public Function IsReceiving() As Boolean
        Return m_bReceiving
    End Function

    ''' <summary>
    ''' Wires OnDisconnect to DeleteSocket at construction, so every raised disconnect tears down
    ''' the socket in addition to the logging handler.
    ''' </summary>
    Sub New()
        AddHandler OnDisconnect, AddressOf DeleteSocket


    End Sub

    Public Sub SetOwnerHandler(_mdi As MDIParent1forWPF)
        frmMDI = _mdi
    End Sub

    ''' <summary>
    ''' Builds the login message that SendLogInData sends when the server issues command 0. A user
    ''' type of 100 passes 0 as the login's type argument, and any other value passes 17. The group
    ''' password is set afterward on the same object.
    ''' </summary>
    Public Sub SetClientInfo(sUserId As String, sGroupPwd As String, sGroupId As String, nUserType As Integer, sUserName As String, sUserImgPath As String)
        If nUserType = 100 Then
            ClientInfo = New PNFMSG_Login(sUserId, sGroupId, 0, 0, sUserName, sUserImgPath)
        Else
            ClientInfo = New PNFMSG_Login(sUserId, sGroupId, 17, 0, sUserName, sUserImgPath)
        End If
        ClientInfo.SetGroupPW() = sGroupPwd

    End Sub

    ''' <summary>
    ''' Clears every piece of reassembly and stream state so a new or restarted stream starts from
    ''' sequence 0 with no partial packets. m_recvDataList is dropped, not just emptied, so
    ''' ReceiveCallback creates a fresh list on its next chunk.
    ''' </summary>
    Public Sub ResetStreaming()

        Network_LoadProperty()
        If m_RecvStroke IsNot Nothing Then
            m_RecvStroke.Clear()
        End If

        m_bStreamUnLock = False
        m_bFirst = True
        m_nDtCount = 1

        SetSequence() = 0

        m_nContinueTotal = -1
        If Me.m_recvDataList IsNot Nothing Then
            Me.m_recvDataList.Clear()
            Me.m_recvDataList = Nothing
        End If
    End Sub

    Dim bDisconnecting As Boolean = False
    Dim bChoiceNeedToSelect As Boolean = False

    ''' <summary>
    ''' Fresh connect. It resets the stream flags, empties the send queue and restarts m_SendSeq at
    ''' 0. Accept or AcceptProxy then builds the socket and resolves the endpoint into iPEP by
    ''' reference, and the matching Connect method blocks until the connect callback signals. If a
    ''' socket exists afterward, the first receive is posted, and ReceiveData handles all further
    ''' protocol steps.
    ''' </summary>
    Public Sub Start_Network()
        m_bAllRead = True
        m_bMarkerFirstDirection = 0

        bDisconnecting = False
        bDownloadBKFile = False
        m_bDocReady = False
        Dim iPEP As IPEndPoint = Nothing

        ' 수신버퍼정리
        ResetStreaming()
        If m_SendQ IsNot Nothing Then
            Me.m_SendQ.Clear()
            m_SendSeq = 0
        End If
        ' With a proxy, m_ProxyStart is set before connecting, so the first chunk received is read
        ' as the proxy's reply to the CONNECT request that ConnectProxyCallback sends.
        If IsProxy() Then
            m_ProxyStart = True
            AcceptProxy(iPEP)
            ConnectServerProxy(iPEP)
        Else
            m_ProxyStart = False
            Me.Accept(iPEP)
            Me.ConnectServer(iPEP)
        End If

        If m_RemoteSocket IsNot Nothing Then
            m_bSlientConnect = False
            ' Create BeginReceive
            m_state = New StateObject()
            ' The receive buffer is sized from the socket's ReceiveBufferSize (20000, set in
            ' Accept) rather than from StateObject.BufferSize.
            m_state.workSocket = m_RemoteSocket
            m_state.Buffer = New [Byte](m_RemoteSocket.ReceiveBufferSize - 1) {}

            Receive(m_state)
        End If

    End Sub

    ''' <summary>
    ''' Reconnect that shows no dialogs. It returns True only when the silent connect callback
    ''' reported success. Unlike Start_Network, it leaves m_SendQ and m_SendSeq untouched, so
    ''' unacknowledged document packets survive and are replayed when the owner ack arrives. On any
    ''' failure the new socket is disposed and False is returned.
    ''' </summary>
    Public Function RestartNetworkSlient()
        Dim iPEP As IPEndPoint = Nothing
        Try
            m_bAllRead = True
            m_bMarkerFirstDirection = 0

            bDisconnecting = False
            bDownloadBKFile = False
            m_bDocReady = False
            If IsProxy() Then
                If IsIPAddress(ProxyIP) Then
                    iPEP = New IPEndPoint(IPAddress.Parse(ProxyIP), ProxyPort)
                Else
                    iPEP = New IPEndPoint(GetIPAddressFromDomain(ProxyIP), ProxyPort)
                End If

            Else
                If IsIPAddress(ServerIP) Then
                    iPEP = New IPEndPoint(IPAddress.Parse(ServerIP), CInt(SockPort))
                Else
                    iPEP = New IPEndPoint(GetIPAddressFromDomain(ServerIP), CInt(SockPort))
                End If

            End If

            ' Marks the stream as silently disconnected. A command 20 ack clears this flag, and so
            ' does a command 43 packet received while it is still set and m_sCode starts with "0".
            m_bStreamSilentDisConnect = True
            m_RemoteSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            m_RemoteSocket.ReceiveBufferSize = 20000
            ConsoleWriteLine("Accept IP : {0}, Port : {1}", ServerIP, SockPort)
        Catch ex As Exception
            If (m_RemoteSocket IsNot Nothing) Then
                m_RemoteSocket.Dispose()
            End If
            ConsoleWriteLineErr("Accept Failed!")
            m_bStreamSilentDisConnect = False
            Return False
        End Try

        ' The silent Connect methods wait on connectDone and return the m_bConnectSuccess value
        ' that their callback wrote.
        Dim bConnecting As Boolean
        If IsProxy() Then
            bConnecting = ConnectServerSlientProxy(iPEP)
        Else
            bConnecting = ConnectServerSlient(iPEP)
        End If

        ' m_ProxyStart is set here, before Receive is posted, so the proxy's reply is still the
        ' first chunk the callback sees.
        If bConnecting Then
            m_bSlientConnect = True
            ' Create BeginReceive
            m_state = New StateObject()
            m_state.workSocket = m_RemoteSocket
            m_state.Buffer = New [Byte](m_RemoteSocket.ReceiveBufferSize - 1) {}
            If IsProxy() Then
                m_ProxyStart = True
            Else
                m_ProxyStart = False
            End If
            Receive(m_state)
        Else
            If (m_RemoteSocket IsNot Nothing) Then
                m_RemoteSocket.Dispose()
            End If
        End If

        Return bConnecting
    End Function

    ''' <summary>
    ''' Pairs a document packet's bytes with the m_SendSeq value it was sent under, so RecvDocAck
    ''' can drop every entry up to the acknowledged sequence.
    ''' </summary>
    Public Class SendBufCls
        Public Sub New(sq As Integer, dt As Byte())
            seq = sq
            data = dt

        End Sub
        Public seq As Integer
        Public data As Byte()
    End Class

    Public Delegate Sub DoProcessFromNetwork_Delegate(figFactor As List(Of FigureMDI))

    ''' <summary>
    ''' A value type passed boxed as the BeginReceive state. ReceiveCallback unboxes a copy, but the
    ''' Buffer array inside is shared, so the copy reads the bytes just received.
    ''' </summary>
    Public Structure StateObject
        Public workSocket As Socket
        Public Const BufferSize As Integer = 4096
        Public Buffer As Byte()
    End Structure


    ''' <summary>
    ''' Both this method and InsertSendQ lock on the same string literal, which serializes queue
    ''' changes between the receive thread (acks) and senders.
    ''' </summary>
    Public Sub DeleteSendQ(idx As Integer)
        SyncLock "ThreadStreamSendQ"

            ConsoleWriteLine(" Send Q Delete ====================={0}", idx)

            m_SendQ.RemoveAt(idx)

        End SyncLock

    End Sub

    ''' <summary>
    ''' Called by SendServer for every command-48 packet, whether or not it was actually written to
    ''' the socket.
    ''' </summary>
    Public Sub InsertSendQ(ky As Integer, sendB As Byte())
        SyncLock "ThreadStreamSendQ"
            Dim bs As SendBufCls = New SendBufCls(ky, sendB)
            m_SendQ.Add(bs)

            ConsoleWriteLine("SenQ Insert ======={0}", ky)

        End SyncLock
    End Sub

    ''' <summary>
    ''' Sends queued packets from the head, removing each one after it is handed to
    ''' SendMessageToServer. This goes straight to the socket, so the m_bDocReady gate in SendServer
    ''' does not apply. The count is taken once per pass, and the method then calls itself again to
    ''' drain entries added meanwhile. It returns only when a pass finds the queue empty.
    ''' </summary>
    Public Sub ReSendSendQ()
        Dim cnt As Integer = m_SendQ.Count
        If cnt = 0 Then
            Exit Sub
        End If
        For ct As Integer = 0 To cnt - 1
            Dim bs As SendBufCls = CType(m_SendQ.Item(0), SendBufCls)

            ConsoleWriteLine("ReSendSendQ  ======={0}", ct)

            SendMessageToServer(bs.data)


            DeleteSendQ(0)
        Next
        ' Repeats until m_SendQ.Count is 0. For example, 3 queued packets are sent in one pass,
        ' and a second call finds 0 and exits.
        ReSendSendQ()
    End Sub

    Public Function GetSendQCnt() As Integer
        Return m_SendQ.Count
    End Function

    ' Accept the SocketClient connection.
    Private Sub Accept(ByRef iPEP As IPEndPoint)

        ' Resolves ServerIP, which may be a literal address or a domain name, and SockPort into
        ' the caller's iPEP. It then creates a fresh IPv4 TCP socket with a 20000-byte receive
        ' buffer. On failure it resets streaming and leaves iPEP as resolved so far. No network
        ' I/O happens until ConnectServer.
        Try

            If IsIPAddress(ServerIP) Then
                iPEP = New IPEndPoint(IPAddress.Parse(ServerIP), CInt(SockPort))
            Else
                iPEP = New IPEndPoint(GetIPAddressFromDomain(ServerIP), CInt(SockPort))
            End If


            m_RemoteSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            m_RemoteSocket.ReceiveBufferSize = 20000
            ConsoleWriteLine("Accept IP : {0}, Port : {1}", ServerIP, SockPort)

        Catch ex As Exception
            ConsoleWriteLine("Accept Failed!")
            ResetStreaming()
            Exit Sub
        End Try
        ConsoleWriteLine("Socket Accpet OK")

    End Sub
    ''' <summary>
    ''' Same as Accept, but the endpoint is the proxy's address. The target server is named later in
    ''' the CONNECT request built by makeProxyConnectString.
    ''' </summary>
    Private Sub AcceptProxy(ByRef iPEP As IPEndPoint)
        Try
            If IsIPAddress(ProxyIP) Then
                iPEP = New IPEndPoint(IPAddress.Parse(ProxyIP), ProxyPort)
            Else
                iPEP = New IPEndPoint(GetIPAddressFromDomain(ProxyIP), ProxyPort)
            End If


            If (iPEP Is Nothing) Then
                ConsoleWriteLine("Accept Failed! ")
                ResetStreaming()
                Exit Sub
            End If
            m_RemoteSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
            m_RemoteSocket.ReceiveBufferSize = 20000
            ConsoleWriteLine("Accept IP : {0}, Port : {1}", ServerIP, SockPort)

        Catch ex As Exception
            ConsoleWriteLine("Accept Failed!")
            ResetStreaming()
            Exit Sub
        End Try
        ConsoleWriteLine("Socket Proxy Accept OK")

    End Sub

    ''' <summary>
    ''' Builds an HTTP CONNECT request asking the proxy to tunnel to ServerIP:SockPort. Basic
    ''' credentials are the Base64 of "user:password" in UTF-8, and the request ends with a blank
    ''' line (CRLF CRLF) as HTTP requires.
    ''' </summary>
    Private Function makeProxyConnectString() As String
        Dim proxyAuthorization As String
        Dim plainTextBytes As Byte() = System.Text.Encoding.UTF8.GetBytes(ProxyUserName & ":" & ProxyUserPswd)
        proxyAuthorization = System.Convert.ToBase64String(plainTextBytes)


        makeProxyConnectString = "CONNECT " & ServerIP & ":" & SockPort & " HTTP/1.1" & vbCrLf & _
            "Proxy-Connection: keep-alive" & vbCrLf & _
        "Host: " & ServerIP & vbCrLf & _
        "User-Agent: Mozilla/5.0" & vbCrLf & _
        "Proxy-Authorization: Basic " & proxyAuthorization & vbCrLf & vbCrLf
    End Function

    ''' <summary>
    ''' Blocks the calling thread until ConnectProxyCallback has finished, including sending the
    ''' CONNECT request. Connect failures inside the callback are reported there, so this returns
    ''' True whenever the wait completes.
    ''' </summary>
    Private Function ConnectServerProxy(ByVal iPEP As IPEndPoint) As Boolean

        Try
            ' Connect to the remote endpoint.
            m_RemoteSocket.BeginConnect(iPEP, m_ConnectProxyCallback, m_RemoteSocket)
            ' WaitOne pairs with the Set at the end of ConnectProxyCallback. Reset re-arms the
            ' event for the next connect.
            connectDone.WaitOne()
            connectDone.Reset()
        Catch ex As ObjectDisposedException
            ConsoleWriteLineErr("ObjectDisposedException Proxy - objName : {0}, m : ", ex.ObjectName, ex.Message)
            Return False
        Catch ex As Exception
            connectDone.Set()
            ConsoleWriteLineErr("Fail to connect to the Proxy server.", MsgBoxStyle.SystemModal)
            ResetStreaming()
            Return False
        End Try
        ConsoleWriteLine("Socket Proxy Connect OK")


        Return True

    End Function


    ''' <summary>
    ''' Runs on a thread-pool thread. It completes the TCP connect and immediately sends the CONNECT
    ''' request. On failure it shows a message and disconnects on a separate thread. connectDone is
    ''' set in both cases so the waiting caller is released.
    ''' </summary>
    Private Sub ConnectProxyCallback(ByVal ar As IAsyncResult)
        ' Retrieve the socket from the state obcheck.
        Dim client As Socket = CType(ar.AsyncState, Socket)
        Try
            ' Complete the connection.
            client.EndConnect(ar)

            Dim proxyaddr As String = makeProxyConnectString()
            SendMessageToServer(System.Text.Encoding.UTF8.GetBytes(proxyaddr))

        Catch ex As Exception
            CBizCom.PNFMsgBox(CBizCom.PSMGetString(1219), MsgBoxStyle.SystemModal)

            DisconnectWithThread(0)
        End Try

        ' Signal that the connection has been made.
        connectDone.Set()

    End Sub


    ''' <summary>
    ''' Silent proxy variant. The outcome is carried in m_bConnectSuccess, which is cleared before
    ''' BeginConnect and written by ConnectSlientProxyCallback before it sets connectDone.
    ''' </summary>
    Private Function ConnectServerSlientProxy(ByVal iPEP As IPEndPoint) As Boolean

        Try
            ' Connect to the remote endpoint.
            Me.m_bConnectSuccess = False
            m_bDocReady = False
            ConsoleWriteLine("ConnectServerSlient Proxy - ")
            m_RemoteSocket.BeginConnect(iPEP, m_ConnectSlientProxyCallback, m_RemoteSocket)
            connectDone.WaitOne()
            connectDone.Reset()
        Catch ex As ObjectDisposedException
            ConsoleWriteLineErr("ObjectDisposedException Proxy - objName : {0}, m : ", ex.ObjectName, ex.Message)
            Return False
        Catch ex As Exception
            connectDone.Set()
            ConsoleWriteLineErr("Fail to connect to the Proxy server.")
            ResetStreaming()
            Return False
        End Try


        ' Valid only because WaitOne above guarantees the callback has already written the flag.
        If m_bConnectSuccess Then
            ConsoleWriteLine("Socket Slient Connect Proxy OK")

        Else
            ConsoleWriteLineErr("Socket Slient Connect Proxy Fail")

        End If

        Return m_bConnectSuccess
    End Function

    ''' <summary>
    ''' Sets success optimistically and reverts it if EndConnect or sending the CONNECT request
    ''' throws. No dialog is shown, so a failed silent reconnect only logs.
    ''' </summary>
    Private Sub ConnectSlientProxyCallback(ar As IAsyncResult)
        ' Retrieve the socket from the state obcheck.
        Dim client As Socket = CType(ar.AsyncState, Socket)
        Try
            Me.m_bConnectSuccess = True
            m_bDocReady = False
            ' Complete the connection.
            client.EndConnect(ar)

            Dim proxyaddr As String = makeProxyConnectString()
            SendMessageToServer(System.Text.Encoding.UTF8.GetBytes(proxyaddr))

        Catch ex As Exception
            ConsoleWriteLineErr("ConnectSlientProxyCallback = {0}", ex.Message)
            Me.m_bConnectSuccess = False
        End Try

        ' Signal that the connection has been made.
        connectDone.Set()
    End Sub
    ''' <summary>
    ''' Plain connect. Failures are handled inside ConnectCallback with a message and a disconnect,
    ''' so a completed wait returns True.
    ''' </summary>
    Private Function ConnectServer(ByVal iPEP As IPEndPoint) As Boolean

        Try
            ' Connect to the remote endpoint.
            m_RemoteSocket.BeginConnect(iPEP, m_ConnectCallback, m_RemoteSocket)
            connectDone.WaitOne()
            connectDone.Reset()
        Catch ex As ObjectDisposedException
            ConsoleWriteLineErr("ObjectDisposedException - objName : {0}, m : ", ex.ObjectName, ex.Message)
            Return False
        Catch ex As Exception
            connectDone.Set()
            ConsoleWriteLineErr("Fail to connect to the server.")
            ResetStreaming()
            Return False
        End Try
        ConsoleWriteLine("Socket Connect OK")


        Return True
    End Function

    ''' <summary>
    ''' The message box is shown, and the disconnect is started on a new thread from
    ''' DisconnectWithThread, before connectDone is set. The blocked caller resumes only after both.
    ''' </summary>
    Private Sub ConnectCallback(ByVal ar As IAsyncResult)
        ' Retrieve the socket from the state obcheck.
        Dim client As Socket = CType(ar.AsyncState, Socket)
        Try
            ' Complete the connection.
            client.EndConnect(ar)
        Catch ex As Exception
            CBizCom.PNFMsgBox(CBizCom.PSMGetString(1219), MsgBoxStyle.SystemModal)

            DisconnectWithThread(0)
        End Try

        ' Signal that the connection has been made.
        connectDone.Set()

    End Sub
    ''' <summary>
    ''' Silent direct connect. The result is m_bConnectSuccess as left by ConnectSlientCallback.
    ''' </summary>
    Private Function ConnectServerSlient(ByVal iPEP As IPEndPoint) As Boolean

        Try
            ' Connect to the remote endpoint.
            Me.m_bConnectSuccess = False
            ConsoleWriteLine("ConnectServerSlient - ")
            m_RemoteSocket.BeginConnect(iPEP, m_ConnectSlientCallback, m_RemoteSocket)
            connectDone.WaitOne()
            connectDone.Reset()
        Catch ex As ObjectDisposedException
            ConsoleWriteLineErr("ObjectDisposedException - objName : {0}, m : ", ex.ObjectName, ex.Message)
            Return False
        Catch ex As Exception
            connectDone.Set()
            ConsoleWriteLineErr("Fail to connect to the server.")
            ResetStreaming()
            Return False
        End Try

        If m_bConnectSuccess Then
            ConsoleWriteLine("Socket Slient Connect OK")

        Else
            ConsoleWriteLineErr("Socket Slient Connect Fail")

        End If


        Return m_bConnectSuccess
    End Function

    ''' <summary>
    ''' The flag is set before EndConnect so that only an exception from EndConnect can turn the
    ''' result into False.
    ''' </summary>
    Private Sub ConnectSlientCallback(ar As IAsyncResult)
        ' Retrieve the socket from the state obcheck.
        Dim client As Socket = CType(ar.AsyncState, Socket)
        Try
            Me.m_bConnectSuccess = True
            ' Complete the connection.
            client.EndConnect(ar)
        Catch ex As Exception
            ConsoleWriteLine("ConnectSlientCallback = {0}", ex.Message)
            Me.m_bConnectSuccess = False
        End Try

        ' Signal that the connection has been made.
        connectDone.Set()
    End Sub

    ''' <summary>
    ''' Receive-timeout handler. It wins only if it changes timeoutflag from 0 to 2 before
    ''' ReceiveCallback changes it to 1. Once it wins, it disposes the timer and deletes the socket
    ''' with code 50.
    ''' </summary>
    Public Sub OnTimer(obj As Object)

        'check status 
        If System.Threading.Interlocked.CompareExchange(Me.timeoutflag, 2, 0) <> 0 Then
            Return
        End If


        ' Clears the flag after winning so a later Receive call starts a new race.
        timeoutflag = 0
        socketTimer.Dispose()

        ConsoleWriteLine("BeginReceive timeout")

        DeleteSocket(50)

    End Sub

    Private Sub Receive(state As StateObject)
        Try
            ' Resets the race flag before every BeginReceive so the next callback or timeout can
            ' claim it.
            timeoutflag = 0
            m_RemoteSocket.BeginReceive(state.Buffer, 0, state.Buffer.Length, SocketFlags.None, m_ReceiveCallBack, state)

        Catch ex As ObjectDisposedException
            ConsoleWriteLine("ObjectDisposedException - objName : {0}, m : ", ex.ObjectName, ex.Message)

        Catch ex As Exception
            ConsoleWriteLine("BeginReceive error : " & ex.Message)

        End Try


    End Sub
    ''' <summary>
    ''' Completion handler for BeginReceive. It claims timeoutflag against OnTimer, copies the
    ''' received bytes and routes them. The first chunk after a proxy connect is the proxy's reply;
    ''' otherwise the chunk is appended to m_recvDataList and a ReceiveData thread is started. The
    ''' callback waits for that thread to finish before re-posting Receive, so chunks are
    ''' reassembled and dispatched strictly in arrival order.
    ''' </summary>
    Public Sub ReceiveCallback(ByVal ar As IAsyncResult)


        If Me.m_RemoteSocket Is Nothing Then
            Exit Sub
        End If
        ' If OnTimer already set the flag to 2, the timeout owns this cycle and the data is
        ' ignored.
        If System.Threading.Interlocked.CompareExchange(Me.timeoutflag, 1, 0) <> 0 Then
            Return
        End If
        timeoutflag = 0
        If socketTimer IsNot Nothing Then
            socketTimer.Dispose()
            socketTimer = Nothing
        End If
        ' Unboxes the StateObject that Receive passed in, giving access to the shared buffer.
        Dim state As StateObject = CType(ar.AsyncState, StateObject)
        Try
            If Me.m_RemoteSocket Is Nothing Then
                Exit Sub
            End If
            ' EndReceive returns 0 when the peer has closed the stream. That is turned into a
            ' SocketException so the catch below runs the normal disconnect path with code 56.
            Dim size As Integer = Me.m_RemoteSocket.EndReceive(ar)
            ' A read of 0 bytes: the server closed the connection.
            If size = 0 Then Throw New SocketException(CInt(SocketError.ConnectionReset))

            ' Only the first size bytes of the shared buffer are valid. They are copied out
            ' because the same buffer is reused by the next BeginReceive.
            Dim recvMsg As [Byte]()
            recvMsg = New [Byte](size - 1) {}

            Buffer.BlockCopy(state.Buffer, 0, recvMsg, 0, size)

            ' A proxy reply is consumed once, and m_ProxyStart is cleared so later chunks go to
            ' the packet path. Anything other than "200 Connection established" is shown to the
            ' user.
            If m_ProxyStart Then
                m_ProxyStart = False
                Dim retStr As String = System.Text.Encoding.UTF8.GetString(recvMsg)
                ConsoleWriteLine("retStr = [{0}]", retStr)
                If retStr.Contains("200 Connection established") Then
                Else
                    MsgBoxx("Proxy ERROR=[" & retStr & "]")
                End If

            Else
                ' Recreated here because ResetStreaming sets the list to Nothing.
                If Me.m_recvDataList Is Nothing Then
                    Me.m_recvDataList = New List(Of Byte())
                End If

                ' Appends the chunk under receiveLock. GetPacket later stitches chunks into
                ' complete packets.
                GetPacket_Buffer_Cut(False, 1, recvMsg)
                m_RecvThread = New Thread(AddressOf ReceiveData)
                m_RecvThread.Start()

                ' Blocks this I/O callback until ReceiveData calls Set. Without the wait, a second
                ' ReceiveData thread could start while the first still holds the list.
                _WaitHandle_FirstThreadDone.WaitOne()
            End If

            ' Re-arms the receive only after the batch has been handled.
            Receive(state)

        Catch ex As ObjectDisposedException
            ConsoleWriteLine("ReceiveCallback ObjectDisposedException - objName : {0}, m : ", ex.ObjectName, ex.Message)
        Catch ex As SocketException
            ConsoleWriteLine("ReceiveCallback Socket Exception = " & ex.Message, MsgBoxStyle.SystemModal)
            ' Socket errors, including the zero-byte read above, end the session through
            ' DisConnect_Network with code 56.
            DisConnect_Network(56)
        Catch ex As Exception
            ConsoleWriteLine("ReceiveCallback err - " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on its own thread for each received chunk. It drains every complete packet GetPacket
    ''' can assemble from m_recvDataList and validates each one's header against its length. It
    ''' extracts the dtSize payload after the header and dispatches on the header's Cmd. It ends by
    ''' setting _WaitHandle_FirstThreadDone so ReceiveCallback can post the next receive.
    ''' </summary>
    Private Sub ReceiveData()
        Try
            Dim Msg As Byte()
            Msg = Nothing

            SyncLock Module_Network.receiveLock

                ' GetPacket returns False once the list holds only an incomplete packet or nothing
                ' at all. Leftover bytes stay in the list for the next chunk.
                While GetPacket(Msg)

                    If Msg Is Nothing Then
                        Continue While
                    End If

                    Dim socketHeader As PNFSockHeader = New PNFSockHeader()
                    Dim byteSockHeader As Byte() = New Byte(socketHeader.Length - 1) {}

                    ' Packets too short to contain a header are skipped rather than thrown.
                    If Msg.Length < socketHeader.Length Then
                        ConsoleWriteLineErr("ReceiveData packet shorter than header : {0}", Msg.Length)
                        Continue While
                    End If

                    Buffer.BlockCopy(Msg, 0, byteSockHeader, 0, socketHeader.Length)
                    socketHeader.SetValue = byteSockHeader

                    ' Rejects payload sizes larger than the bytes that follow the header. For
                    ' example, a header claiming dtSize 100 in a packet with only 40 bytes after
                    ' the header is logged and skipped.
                    If socketHeader.dtSize > Msg.Length - socketHeader.Length Then
                        ConsoleWriteLineErr("ReceiveData data size {0} exceeds packet length {1}", socketHeader.dtSize, Msg.Length)
                        Continue While
                    End If

                    ' The payload is exactly dtSize bytes starting right after the header. Any
                    ' further bytes in Msg are not passed on.
                    Dim recvMsg As Byte() = New Byte(socketHeader.dtSize - 1) {}

                    Buffer.BlockCopy(Msg, socketHeader.Length, recvMsg, 0, socketHeader.dtSize)

                    Dim EndReq As Object = False

                    Select Case socketHeader.Cmd

                        ' Command 1 is the keep-alive reply. Clearing the counter keeps
                        ' AliveTimer_Tick from reaching its disconnect threshold of 10.
                        Case 1
                            recvTimeSequence = 0

                        ' Command 0 prompts the login: the ClientInfo built by SetClientInfo is
                        ' sent as command 21.
                        Case 0

                            ConsoleWriteLine("Read Thread SOCKCMD_Syn ================================Start")

                            SendLogInData()

                            ConsoleWriteLine("Read Thread SOCKCMD_Syn ================================End")

                        ' Each of these three commands hands its own code to
                        ' LogOutMasterAndSameID.
                        Case 160, 30, 162

                            ConsoleWriteLine("Read Thread SOCKCMD_BootDupLogin/SOCKCMD_LogoutOwner/SOCKCMD_BootTimeOut ================================Start")


                            LogOutMasterAndSameID(socketHeader.Cmd)
                            ConsoleWriteLine("Read Thread SOCKCMD_BootDupLogin/SOCKCMD_LogoutOwner/SOCKCMD_BootTimeOut ================================End")


                        ' Owner-login ack. It marks the stream connected and online and starts the
                        ' keep-alive timer. On a fresh connect, documents are enabled and
                        ' CheckResetClass gets the payload. On a silent reconnect, queued document
                        ' packets are replayed first, then the document-ready ack is sent.
                        Case 19

                            ConsoleWriteLine("Read Thread SOCKCMD_LoginOwnerAck ================================Start")

                            m_bStreamConnect = True
                            m_bStreamOffLine = False
                            KeepAliveTimerStart()

                            If Not m_bSlientConnect Then
                                m_bDocReady = True
                                CheckResetClass(recvMsg, 19)

                            Else
                                ' ReSendSendQ writes straight to the socket, so the queue can be
                                ' replayed before m_bDocReady is set again.
                                ReSendSendQ()
                                m_bDocReady = True
                                SendDocReady()
                            End If


                            ConsoleWriteLine("Read Thread SOCKCMD_LoginOwnerAck ================================End")

                        ' Same sequence as command 19, but the stream is marked offline and the
                        ' silent-disconnect flag is cleared.
                        Case 20

                            ConsoleWriteLine("Read Thread SOCKCMD_LoginOwnerNack ================================Start")

                            m_bStreamConnect = True
                            m_bStreamOffLine = True
                            m_bStreamSilentDisConnect = False
                            KeepAliveTimerStart()

                            If Not m_bSlientConnect Then
                                m_bDocReady = True
                                CheckResetClass(recvMsg, 19)
                            Else
                                ReSendSendQ()

                                m_bDocReady = True
                                SendDocReady()

                            End If

                            ConsoleWriteLine("Read Thread SOCKCMD_LoginOwnerNack ================================End")

                        ' Login error. The loading bar is closed on the UI thread, then the user
                        ' is told and the session is disconnected with code 52.
                        Case 17
                            ConsoleWriteLine("Read Thread SOCKCMD_LoginErr ================================Start")

                            ' Marshals the UI call onto frmMDI's thread when this reader thread is
                            ' not that thread.
                            If frmMDI.InvokeRequired Then
                                frmMDI.BeginInvoke(New MethodInvoker(
                                      Sub()
                                          frmMDI.LoadingProcessBarEnd(False)
                                      End Sub))
                            Else
                                frmMDI.LoadingProcessBarEnd(False)
                            End If

                            CBizCom.PNFMsgBox("Login error", MsgBoxStyle.SystemModal)
                            ' The disconnect runs on a new thread so this reader thread can finish
                            ' and signal ReceiveCallback.
                            DisconnectWithThread(52)
                            ConsoleWriteLine("Read Thread SOCKCMD_LoginErr ================================End")

                        ' Another user's login arrived. SendRequestJoin replies, assigns that
                        ' user's type and notifies the group.
                        Case 18
                            ConsoleWriteLine("Read Thread SOCKCMD_LoginUsr ================================Start")

                            SendRequestJoin(socketHeader, recvMsg)

                            ConsoleWriteLine("Read Thread SOCKCMD_LoginUsr ================================End")
                        Case 31
                            ConsoleWriteLine("Read Thread SOCKCMD_LogoutUsr ================================Start")
                            ReceiveLogout(recvMsg)

                            ConsoleWriteLine("Read Thread SOCKCMD_LogoutUsr ================================End")
                        ' The server asks whether to reset or continue the document.
                        ' ResetOrContinue chooses based on the payload's DtSignal.
                        Case 63
                            ConsoleWriteLine("Read Thread SOCKCMD_DocResetOrRecv ================================Start")

                            Me.ResetOrContinue(recvMsg)

                            ConsoleWriteLine("Read Thread SOCKCMD_DocResetOrRecv ================================End")

                        Case 64
                            ConsoleWriteLine("Read Thread SOCKCMD_ChangeUsrType ================================Start")

                            ChangeClientType(recvMsg)

                            ConsoleWriteLine("Read Thread SOCKCMD_ChangeUsrType ================================End")

                        ' New-document notice. It forces m_bStreamConnect on and forwards the
                        ' notice only if m_bNotiNewDoc is not already set. SendDocReady clears
                        ' that flag, allowing the next notice through.
                        Case 32

                            ConsoleWriteLine("Read Thread SOCKCMD_NotiNewDoc ================================Start")

                            If Not m_bStreamConnect Then
                                m_bStreamConnect = True
                            End If


                            ' A repeated notice while one is still pending is only logged.
                            If Not m_bNotiNewDoc Then
                                SendNoticeNewDoc(recvMsg)
                            Else
                                Console.Write("중복 호출!!!!!!!!!")
                            End If

                            ConsoleWriteLine("Read Thread SOCKCMD_NotiNewDoc ================================End")

                        ' Document data is handed to ReceiveFigure.
                        Case 48
                            ConsoleWriteLine("Read Thread SOCKCMD_Doc ================================Start")

                            ReceiveFigure(recvMsg)

                            ConsoleWriteLine("Read Thread SOCKCMD_Doc ================================End")
                        ' Direct user-to-user messages are decoded by RecvSendCommand.
                        Case 42
                            ConsoleWriteLine("Read Thread SOCKCMD_SEND ================================ START")

                            RecvSendCommand(recvMsg)

                            ConsoleWriteLine("Read Thread SOCKCMD_SEND ================================ END")

                        ' Group messages. While a silent reconnect is still pending and m_sCode
                        ' starts with "0", a group message is taken as proof of reconnection. The
                        ' same steps as command 20 run before the message is processed.
                        Case 43
                            ConsoleWriteLine("Read Thread SOCKCMD_SendGrup ================================Start")

                            If m_bStreamSilentDisConnect And m_sCode.IndexOf("0") = 0 Then
                                ConsoleWriteLine("Read Thread SOCKCMD_SendGrup CAUTION WITHOUT OWNERACK")
                                m_bStreamConnect = True
                                m_bStreamOffLine = True
                                m_bStreamSilentDisConnect = False
                                KeepAliveTimerStart()

                                If Not m_bSlientConnect Then
                                    m_bDocReady = True
                                    CheckResetClass(recvMsg, 19)
                                Else
                                    ReSendSendQ()

                                    m_bDocReady = True
                                    SendDocReady()
                                End If

                            End If
                            RecvGrupCommand(recvMsg)

                            ConsoleWriteLine("Read Thread SOCKCMD_SendGrup ================================End")
                        ' Document ack. RecvDocAck drops every queued packet up to the
                        ' acknowledged sequence.
                        Case 58

                            EndReq = False
                            RecvDocAck(recvMsg)
                            ConsoleWriteLine("Read Thread SOCKCMD_DocAck ================================End")

                        Case 59
                            ConsoleWriteLine("Read Thread SOCKCMD_DocNack ================================End")
                            EndReq = False


                    End Select

                End While
            End SyncLock

        Catch ex As ObjectDisposedException
            ConsoleWriteLineErr("ObjectDisposedException - objName : {0}, m : ", ex.ObjectName, ex.Message)
        Catch ex As ThreadAbortException
            ConsoleWriteLineErr("ThreadAbortException : {0}", ex.ExceptionState)
        Catch ex As Exception
            ConsoleWriteLineErr("ReceiveData Error : {0}", ex.Message)
        End Try
        ' Releases ReceiveCallback's WaitOne. It comes after the Try block so that it also runs
        ' after the logged exceptions.
        _WaitHandle_FirstThreadDone.Set()
    End Sub

    ''' <summary>
    ''' Sends the stored ClientInfo login under command 21. Errors are only logged, so a missing
    ''' login leaves the session waiting.
    ''' </summary>
    Public Sub SendLogInData()


        Try
            SendServer(21, ClientInfo)
        Catch ex As System.Exception
            ConsoleWriteLine(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Replies to another user's login by reusing the received header with Cmd changed to 19.
    ''' DtSignal is 0 before continuation mode is set and 19 afterwards. The joining user then gets
    ''' a command-64 type message: their own type while m_nPermission is below m_nShareLimit,
    ''' otherwise type 17. The group gets notice 208, and the UI is told whether the user can write.
    ''' </summary>
    Protected Sub SendRequestJoin(_sockHeader As PNFSockHeader, recvMsg As Byte())


        _sockHeader.Cmd = 19
        Dim usrLogin As New PNFMSG_Login(recvMsg)

        ' Any non-zero continuation mode, 17 or 19, is sent as 19.
        If bContinueToDocRecv = 0 Then
            usrLogin.SetDtSignal = 0
        Else


            usrLogin.SetDtSignal = 19
        End If

        usrLogin.SetGroupState = 0

        SendServer(_sockHeader, usrLogin)
        Dim uniMsg As PNFMSG_UsrType

        ' For example, with m_nShareLimit 3 and m_nPermission 2, the joiner keeps their type. With
        ' m_nPermission 3, the joiner is sent as type 17.
        If m_nPermission < m_nShareLimit Then
            uniMsg = New PNFMSG_UsrType(usrLogin.GetUserID, usrLogin.GetUserType, 254)
        Else
            uniMsg = New PNFMSG_UsrType(usrLogin.GetUserID, 17, 254)
        End If

        SendServer(64, uniMsg)
        SendGrupMessage(208, usrLogin)
        ' bWrite is True only when the type sent to the joiner is 18.
        DeferTimerStart(usrLogin.GetUserID, uniMsg.GetUserType = 18)
    End Sub

    ''' <summary>
    ''' Sends a direct message under socket command 42. Sub-command 2 sends only the header.
    ''' Sub-commands 1 and 3 attach a PNFMSGSEND_UsrScreen, setting dtSize to its TotalSize so the
    ''' receiver can split header and tail. Any other sub-command sends nothing.
    ''' </summary>
    Public Sub SendUsrMessage(ByVal cmd As Byte, ByVal targetId As String, objVal As Object)
        Dim uniMsg As New PNFMSG_SendUsr()
        uniMsg.SetFromID() = Me.GetUserId()
        uniMsg.SetTargetID() = targetId
        uniMsg.Cmd = cmd
        Select Case cmd
            Case 2
                SendServer(42, uniMsg)
            Case 1, 3
                Dim screenShot = CType(objVal, PNFMSGSEND_UsrScreen)
                uniMsg.dtSize = screenShot.TotalSize
                Dim tail As New PNFMSG_Integration(uniMsg, screenShot)
                SendServer(42, tail)
        End Select

    End Sub

    ''' <summary>
    ''' Wraps a notice for this user's own group under socket command 43. The optional object, for
    ''' example a login or logout record, is embedded as user info.
    ''' </summary>
    Public Sub SendGrupMessage(ByVal cmd As Byte, ByVal usrLogin As Object)
        Dim uniMsg As New PNFMSG_SendGrup()
        uniMsg.SetSenderID = ClientInfo.GetUserID
        uniMsg.SetTargetGroup = ClientInfo.GetGroupID
        uniMsg.Cmd = cmd

        If (usrLogin IsNot Nothing) Then
            uniMsg.SetUsrInfo = usrLogin
        End If

        SendServer(43, uniMsg)
    End Sub


    ''' <summary>
    ''' Tells the server this client is ready for document data by sending a DocAck with the current
    ''' sequence as command 50. It also clears the pending new-document notice so the next command
    ''' 32 is forwarded.
    ''' </summary>
    Public Sub SendDocReady()


        ConsoleWriteLine("Ack ready : seq - {0}", GetSequence)

        m_bNotiNewDoc = False

        ' Set RecvContinue Value - Only one time activation
        If ClientInfo.GetUserType = 17 And bContinueToDocRecv = 0 Then
            bContinueToDocRecv = 19
        End If

        ' The flag is cleared so a background-file download is not treated as pending after the
        ' ready ack.
        If bDownloadBKFile Then
            bDownloadBKFile = False
        End If

        Try
            'Send request for server doc
            Dim ackCmd As New PNFMSG_DocAck(GetSequence)
            ' Command 50 is not 48, so this ack bypasses the document queue and the m_bDocReady
            ' gate.
            SendServer(50, ackCmd)
        Catch ex As Exception
            ConsoleWriteLine("Send Doc Ready error : {0}", ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Concatenates the document header and the object's bytes into one buffer of the header's
    ''' TotalSize. The payload length comes from _header.dtSize, so the header must already describe
    ''' _Base's size. The sequence is stamped before SendServer increments m_SendSeq.
    ''' </summary>
    Public Sub SendDocData(_header As PNFMSG_DocHeader, _Base As Object)
        Dim totalData As Byte()

        ' Stamping m_SendSeq here makes the header carry the same number that SendServer uses as
        ' the queue key, so a server ack of that number removes this packet.
        _header.Seqment = m_SendSeq

        totalData = New Byte(_header.TotalSize - 1) {}
        Buffer.BlockCopy(_header.GetBytes, 0, totalData, 0, _header.Length)
        Buffer.BlockCopy(_Base.GetBytes, 0, totalData, _header.Length, _header.dtSize)

        SendDocData(48, New PNFOBJ_FigManufactor(totalData))
    End Sub

    ''' <summary>
    ''' Any command other than 48 sent through here skips the document queue.
    ''' </summary>
    Public Sub SendDocData(sockCommand As Byte, sendData As PNFOBJ_FigManufactor)
        SendServer(sockCommand, sendData)
    End Sub
    ''' <summary>
    ''' Header-only document action. The header bytes are the entire payload.
    ''' </summary>
    Public Sub SendDocAction(_docHeader As PNFMSG_DocHeader)
        _docHeader.Seqment = m_SendSeq

        ConsoleWriteLine("m_SendSeq = {0} SendDocAction", m_SendSeq)
        SendServer(48, New PNFOBJ_FigManufactor(_docHeader.GetBytes))
    End Sub
    ''' <summary>
    ''' _figcnt is late-bound: it must expose GetBytes and TotalSize, and _docHeader.TotalSize must
    ''' cover header length plus that size.
    ''' </summary>
    Public Sub SendDocAction(_docHeader As PNFMSG_DocHeader, _figcnt As Object)
        Dim totalData As Byte()

        _docHeader.Seqment = m_SendSeq

        totalData = New Byte(_docHeader.TotalSize - 1) {}
        Buffer.BlockCopy(_docHeader.GetBytes, 0, totalData, 0, _docHeader.Length)
        Buffer.BlockCopy(_figcnt.GetBytes, 0, totalData, _docHeader.Length, _figcnt.TotalSize)

        ConsoleWriteLine("m_SendSeq = {0} SendDocAction", m_SendSeq)
        SendServer(48, New PNFOBJ_FigManufactor(totalData))
    End Sub

    ''' <summary>
    ''' Same layout as SendDocAction: the header followed by the selection's bytes, with the
    ''' sequence stamped before queuing.
    ''' </summary>
    Public Sub SendDrawSelect(_header As PNFMSG_DocHeader, _selectBase As PNFOBJ_PenSelect)
        Dim totalData As Byte()
        _header.Seqment = m_SendSeq
        totalData = New Byte(_header.TotalSize - 1) {}
        Buffer.BlockCopy(_header.GetBytes, 0, totalData, 0, _header.Length)
        Buffer.BlockCopy(_selectBase.GetBytes, 0, totalData, _header.Length, _selectBase.TotalSize)

        ConsoleWriteLine("m_SendSeq = {0} SendDrawSelect", m_SendSeq)
        SendServer(48, New PNFOBJ_FigManufactor(totalData))

    End Sub
    ''' <summary>
    ''' Frames the payload and sends it. Command-48 packets are written only once m_bDocReady is
    ''' set, but they are always queued under m_SendSeq, which is then incremented. For example,
    ''' three document packets sent before login are queued as 0, 1 and 2 and go out later through
    ''' ReSendSendQ.
    ''' </summary>
    Public Sub SendServer(sockCommand As Byte, PacketData As Object)
        Dim resultPacket As Byte()
        resultPacket = SetPacket(sockCommand, PacketData)

        If (sockCommand = 48) Then
            If (m_bDocReady) Then
                SendMessageToServer(resultPacket)
            Else
                ConsoleWriteLine("doc packet should be sent only when log sucess")
            End If
            ' Queuing happens even when the send was skipped, so packets held back before the
            ' document is ready are kept for replay.
            InsertSendQ(m_SendSeq, resultPacket)
            m_SendSeq = m_SendSeq + 1
        Else

            SendMessageToServer(resultPacket)
        End If

    End Sub

    ''' <summary>
    ''' Variant used when a received header is echoed back, as in SendRequestJoin. The caller's
    ''' header, including its Cmd, is used as-is instead of building a new one.
    ''' </summary>
    Private Sub SendServer(_sockHeader As PNFSockHeader, PacketData As Object)
        Dim resultPacket As Byte()

        ' Passing the header makes SetPacket use its sizes instead of computing them from
        ' PacketData.
        resultPacket = SetPacket(_sockHeader.Cmd, PacketData, _sockHeader)

        If (_sockHeader.Cmd = 48) Then
            If (m_bDocReady) Then
                SendMessageToServer(resultPacket)
            Else
                ConsoleWriteLine("doc packet should be sent only when log sucess")
            End If
            InsertSendQ(m_SendSeq, resultPacket)
            m_SendSeq = m_SendSeq + 1
        Else

            SendMessageToServer(resultPacket)
        End If

    End Sub
    ''' <summary>
    ''' Serializes all writes on one lock so frames from different threads are not interleaved at
    ''' BeginSend. Writes are skipped with a log line when the socket is missing or not connected.
    ''' </summary>
    Private Sub SendMessageToServer(SendData As Byte())
        SyncLock SendMsgServer
            Try

                If Not m_RemoteSocket Is Nothing AndAlso m_RemoteSocket.Connected Then


                    ConsoleWriteLine("m_SendSeq={2} SendMessageToServer / {0} Timeout = {1}", SendData.Length, m_RemoteSocket.SendTimeout, m_SendSeq)

                    ' Asynchronous write. SendCallback completes it, and this method returns
                    ' before the bytes are sent.
                    m_RemoteSocket.BeginSend(SendData, 0, SendData.Length, SocketFlags.None, m_SendCallBack, m_RemoteSocket)

                Else
                    ConsoleWriteLine("SendMessageToServer socket is not connected. m_SendSeq={0}", m_SendSeq)

                End If

            Catch ex As SocketException
                ConsoleWriteLine("SendMessageToServer Error SocketException {0}", ex.Message)
                ' A send error on a socket that is no longer bound raises OnDisconnect with code
                ' 50. Other socket errors are only logged.
                If m_RemoteSocket IsNot Nothing AndAlso m_RemoteSocket.IsBound = False Then
                    RaiseEvent OnDisconnect(50)
                End If
            Catch ex As ObjectDisposedException
                ConsoleWriteLine("SendMessageToServer ObjectDisposedException - objName : {0}, m : {1}", ex.ObjectName, ex.Message)
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Returns False when the socket reports not connected, or when Poll says readable but no bytes
    ''' are available, which means the peer closed the connection. Poll waits up to 1000
    ''' microseconds.
    ''' </summary>
    Function CheckClientConnection()
        Dim status As Boolean

        If (Me.m_RemoteSocket.Connected) Then
            ' A readable socket with 0 bytes available means the peer closed the connection. A
            ' readable socket with data is still alive.
            If m_RemoteSocket.Available = 0 And (Me.m_RemoteSocket.Poll(1000, Sockets.SelectMode.SelectRead)) Then ' The connection has been closed
                status = False
            Else
                status = True
            End If
        Else
            status = False
        End If
        ConsoleWriteLine("CheckClientConnection = Status = {0}", status)
        Return status
    End Function

    ''' <summary>
    ''' Completes the write started in SendMessageToServer. The byte count is not checked, and
    ''' errors are only logged.
    ''' </summary>
    Public Sub SendCallback(ar As IAsyncResult)
        Try
            ' extract the base socket from the asynchronous state object
            Dim GUISock As Socket = CType(ar.AsyncState, Socket)

            ' end the send
            Dim BytesSent As Int32 = GUISock.EndSend(ar)
        Catch ex As Exception
            ConsoleWriteLine("sendcallback error / " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Produces a wire frame: the socket header bytes followed by the payload bytes, in a buffer of
    ''' the header's TotalSize. PacketData is late-bound and must provide TotalSize and GetBytes.
    ''' </summary>
    Public Function SetPacket(sockCommand As Byte, PacketData As Object, Optional header As PNFSockHeader = Nothing) As Byte()
        Dim socketHeader As PNFSockHeader
        ' Without a supplied header, one is built from the command and the payload's TotalSize.
        If header Is Nothing Then
            socketHeader = New PNFSockHeader(sockCommand, CType(PacketData.TotalSize, UInteger))
        Else
            socketHeader = header
        End If

        Dim totalData As Byte()

        ' The buffer length comes from the header, while the payload copy uses
        ' PacketData.TotalSize, so both must agree with the header's length.
        totalData = New Byte(socketHeader.TotalSize - 1) {}
        Buffer.BlockCopy(socketHeader.GetBytes, 0, totalData, 0, socketHeader.Length)
        Buffer.BlockCopy(PacketData.GetBytes, 0, totalData, socketHeader.Length, PacketData.TotalSize)

        Return totalData
    End Function


    ''' <summary>
    ''' Runs DisConnect_Network on a new STA thread so callers on network threads, such as the
    ''' connect callbacks or ReceiveData, can return at once.
    ''' </summary>
    Public Sub DisconnectWithThread(cmd As Byte)
        Dim t As New Thread(AddressOf DisConnect_Network)
        ' STA apartment is set before Start, which the platform requires.
        t.SetApartmentState(ApartmentState.STA)
        t.Start(cmd)

    End Sub


    ''' <summary>
    ''' Checks the receive and read threads a few times without sleeping, then raises OnDisconnect
    ''' with the reason code. If DisposeThreadAndSocket has already set bDisconnecting, nothing is
    ''' raised, so a teardown in progress is not started twice.
    ''' </summary>
    Public Sub DisConnect_Network(cmd As Byte)
        Dim nCnt As Integer = 0
        While True
            If m_RecvThread Is Nothing Then
                Exit While
            End If
            ' Each loop ends after five checks at most (nCnt 0 to 4), or as soon as the thread is
            ' not in the Running state.
            If m_RecvThread.ThreadState <> ThreadState.Running OrElse nCnt > 3 Then
                Exit While
            End If
            nCnt += 1

        End While
        nCnt = 0
        While True
            If m_ReadThread Is Nothing Then
                Exit While
            End If
            If m_ReadThread.ThreadState <> ThreadState.Running OrElse nCnt > 3 Then
                Exit While
            End If
            nCnt += 1

        End While
        ' Set by DisposeThreadAndSocket, and cleared by Start_Network and RestartNetworkSlient.
        If bDisconnecting Then
            Return
        End If
        RaiseEvent OnDisconnect(cmd)

    End Sub


    ''' <summary>
    ''' Teardown order: block further OnDisconnect raises, stop and dispose both timers, abort and
    ''' join the worker threads, then shut down and close the socket. The Finally block clears
    ''' m_RecvThread and m_RemoteSocket. ReceiveCallback checks the socket for Nothing, so a late
    ''' receive completion simply exits.
    ''' </summary>
    Public Sub DisposeThreadAndSocket(cmd As Byte)

        Try

            ' Set first so a DisConnect_Network running on another thread sees it and does not
            ' raise OnDisconnect again.
            bDisconnecting = True

            ConsoleWriteLine("DisposeThreadAndSocket m_RecvThread Terminate ================================")
            Try
                If m_aliveTimer IsNot Nothing Then
                    m_aliveTimer.Stop()
                    m_aliveTimer.Dispose()
                    m_aliveTimer = Nothing

                End If

                If m_deferTimer IsNot Nothing Then
                    m_deferTimer.Stop()
                    m_deferTimer.Dispose()
                    m_deferTimer = Nothing
                End If
            Catch ex As Exception
            End Try

            ' Join waits for the aborted thread to finish before the socket is closed underneath
            ' it.
            If m_RecvThread IsNot Nothing Then


                m_RecvThread.Abort()
                m_RecvThread.Join()
            End If
            If m_ReadThread IsNot Nothing Then


                m_ReadThread.Abort()
                m_ReadThread.Join()
            End If

            ConsoleWriteLine("DisposeThreadAndSocket m_RemoteSocket Terminate ================================")


            ' Shutdown errors are logged and Close still runs.
            If m_RemoteSocket IsNot Nothing Then
                Try
                    m_RemoteSocket.Shutdown(SocketShutdown.Both)
                Catch ex As SocketException
                    ConsoleWriteLineErr("Del socket shutdown err - " & ex.Message)
                End Try
                m_RemoteSocket.Close()
            End If


        Catch ex As ThreadAbortException
            If m_RemoteSocket IsNot Nothing Then
                m_RemoteSocket.Shutdown(SocketShutdown.Both)
                m_RemoteSocket.Close()
            End If
        Catch ex As SocketException
            ConsoleWriteLineErr("Del socket dispose err - " & ex.Message)
        Catch ex As ObjectDisposedException
            ConsoleWriteLineErr("ObjectDisposedException - objName : {0}, m : ", ex.ObjectName, ex.Message)
        Catch ex As Exception
            ConsoleWriteLineErr("DisposeThreadAndSocket error - {0}", ex.Message)

        Finally
            Try

                ' m_RemoteSocket is set to Nothing last, which makes ReceiveCallback and
                ' SendMessageToServer treat the connection as gone.
                m_RecvThread = Nothing

                m_RemoteSocket = Nothing

            Catch ex As Exception

            End Try

        End Try
    End Sub

#Region "UI Receive Data"

    ''' <summary>
    ''' Timer start 
    ''' </summary>
    Private Sub KeepAliveTimerStart()
        ' Creates the 5000 ms keep-alive timer only once per connection, so repeated acks just
        ' reset the miss counter. Because the field is WithEvents, AliveTimer_Tick is attached
        ' when it is assigned. Elapsed fires on a thread-pool thread.
        recvTimeSequence = 0
        If m_aliveTimer Is Nothing Then

            m_aliveTimer = New Timers.Timer(5000)
            m_aliveTimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' AliveMessage
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub AliveTimer_Tick(sender As Object, e As System.Timers.ElapsedEventArgs) Handles m_aliveTimer.Elapsed
        ' Every 5 s, sends a bare command-1 header as a keep-alive and counts the tick as a miss
        ' unless processing is paused or still busy. A command-1 reply clears the count. After a
        ' reset, ten counted ticks bring it to 10, and the eleventh tick disconnects with code 56,
        ' about 55 s without a reply.
        Static nPassWaitingTime As Integer = 0

        If bChoiceNeedToSelect Then
            recvTimeSequence = 0
        End If
        ' Checked before sending, so the disconnecting tick sends no keep-alive.
        If recvTimeSequence = 10 Then
            recvTimeSequence = 0
            m_aliveTimer.Stop()
            ConsoleWriteLineErr("Alive Timer Disconnect")
            DisConnect_Network(56)
            Return

        End If
        ' A header with command 1 and data size 0, sent with no payload.
        Dim pnfAlive As New PNFSockHeader(1, 0)
        SendMessageToServer(pnfAlive.GetBytes)
        If recvTimeSequence > 0 Then
            ConsoleWriteLineErr("Alive Timer Send - {0}th", recvTimeSequence)
        End If

        ' During a long UI task the keep-alive is still sent, but the tick is not counted.
        If m_bPause Then
            ConsoleWriteLineErr("AliveTimer_Tick HOLDING BY LONG TASK PROCESSBAR LOADING............")
            Exit Sub
        End If

        ' While received data is still being processed, the tick is not counted either.
        If m_bRecv Then
            ConsoleWriteLineErr("Not yet finished processing data ............")
        Else
            nPassWaitingTime = 0
            recvTimeSequence += 1
        End If

    End Sub

    ''' <summary>
    ''' Starts no timer. It forwards a membership change to the UI: notice 208 passes 1 and any
    ''' other notice passes 0, with the user id and write permission.
    ''' </summary>
    Private Sub DeferTimerStart(loginUsrId As String, bWrite As Boolean, Optional nNotice As Byte = 208)

        frmMDI.SetJoinMemberInfo(If(nNotice = 208, 1, 0), loginUsrId, bWrite)

    End Sub

    Private Sub DeferTimer_Tick(sender As Object, e As System.Timers.ElapsedEventArgs) Handles m_deferTimer.Elapsed

    End Sub
#End Region

#Region "Receive Methods"

    ''' <summary>
    ''' The only place that adds or removes chunks. bRemove drops the first nCount chunks, and
    ''' otherwise tmp is appended at the end. The receive lock is re-entrant on the same thread, so
    ''' GetPacket can call this while already holding it.
    ''' </summary>
    Private Sub GetPacket_Buffer_Cut(bRemove As Boolean, nCount As Integer, Optional tmp As Byte() = Nothing)

        SyncLock Module_Network.receiveLock
            If (bRemove) Then
                Me.m_recvDataList.RemoveRange(0, nCount)
            Else
                Me.m_recvDataList.Add(tmp)
            End If
        End SyncLock
    End Sub

    ' SyncLock 안에서 실행되어야 한다.
    Private Function GetPacket(ByRef Msg As Byte()) As [Boolean]
        ' Takes one complete packet from the front of m_recvDataList into Msg. The header in the
        ' first chunk gives the packet's TotalSize, and that size decides whether the packet is
        ' exactly the first chunk, spans several chunks or is followed by more bytes. Returns
        ' False when the list is empty or the packet is not yet complete, leaving the bytes in
        ' place.
        SyncLock Module_Network.receiveLock
            If Me.m_recvDataList Is Nothing Then
                Return False
            End If

            If (Me.m_recvDataList.Count <= 0) Then
                Return False
            End If

            Dim nLenOfData As Integer = 0
            Try

                nLenOfData = Me.m_recvDataList(0).Length
            Catch ex As Exception
                ConsoleWriteLine("Thread Data check error - ignore error")
                Return False
            End Try

            Dim socketHeader As PNFSockHeader = New PNFSockHeader()
            Dim byteSockHeader As Byte() = New Byte(socketHeader.Length - 1) {}

            ' A first chunk too short to hold a header is merged with the second, and the method
            ' runs again. For example, chunks of 3 and 100 bytes become one 103-byte chunk at
            ' index 0. With only one short chunk, it waits for more data.
            If nLenOfData < socketHeader.Length Then
                If Me.m_recvDataList.Count < 2 Then
                    Return False
                End If
                Dim merged As Byte() = New Byte(nLenOfData + Me.m_recvDataList(1).Length - 1) {}
                Buffer.BlockCopy(Me.m_recvDataList(0), 0, merged, 0, nLenOfData)
                Buffer.BlockCopy(Me.m_recvDataList(1), 0, merged, nLenOfData, Me.m_recvDataList(1).Length)
                Me.m_recvDataList.RemoveRange(0, 2)
                Me.m_recvDataList.Insert(0, merged)
                Return GetPacket(Msg)
            End If

            Buffer.BlockCopy(Me.m_recvDataList(0), 0, byteSockHeader, 0, socketHeader.Length)

            ' socketHeader construct header
            socketHeader.SetValue = byteSockHeader

            ' Exact fit: the first chunk is one whole packet and is removed.
            If (socketHeader.TotalSize = nLenOfData) Then ' 전체패킷 도착
                Msg = New Byte(nLenOfData - 1) {}
                Buffer.BlockCopy(Me.m_recvDataList(0), 0, Msg, 0, nLenOfData)
                Me.GetPacket_Buffer_Cut(True, 1)
                Return True
            Else
                ' The packet continues beyond the first chunk, so the lengths of all chunks are
                ' added up.
                If (socketHeader.TotalSize > nLenOfData) Then
                    ' count get
                    Dim nPerList As Integer = Me.m_recvDataList.Count ' 리스트 총개수
                    Dim nTotalLen As Integer = 0 ' 리스트 총 Byte 수

                    For i As Integer = 0 To nPerList - 1
                        nTotalLen += Me.m_recvDataList(i).Length
                    Next

                    ' All chunks together are exactly one packet. For example, with TotalSize 250
                    ' and chunks of 100, 100 and 50, they are concatenated and all three are
                    ' removed.
                    If socketHeader.TotalSize = nTotalLen Then
                        Dim accCnt As Integer = 0
                        Msg = New Byte(nTotalLen - 1) {}
                        For i As Integer = 0 To nPerList - 1
                            Buffer.BlockCopy(Me.m_recvDataList(i), 0, Msg, accCnt, Me.m_recvDataList(i).Length)
                            accCnt += Me.m_recvDataList(i).Length
                        Next
                        Me.GetPacket_Buffer_Cut(True, nPerList)
                        Return True
                    Else
                        ' Not enough bytes yet; the method waits for the next chunk.
                        If socketHeader.TotalSize > nTotalLen Then
                            Return False
                        Else
                            ' The chunks hold more than one packet. Whole chunks are copied until
                            ' one would overflow TotalSize, and that chunk is split. For example,
                            ' with TotalSize 250 and chunks of 100 and 200, Msg takes 100 plus 150
                            ' bytes and 50 bytes are left over. Every chunk counted is then
                            ' removed, and the leftover tail is appended as a new chunk.
                            Dim listCnt As Integer = 0
                            Dim accCnt As Integer = 0
                            Dim extraData As Byte() = Nothing
                            Msg = New Byte(socketHeader.TotalSize - 1) {}
                            For listCnt = 0 To nPerList - 1
                                ' cutHeaderLen is the number of bytes still needed to complete the
                                ' packet. The rest of this chunk becomes extraData.
                                If accCnt + Me.m_recvDataList(listCnt).Length > socketHeader.TotalSize Then
                                    Dim cutHeaderLen As Integer = socketHeader.TotalSize - accCnt
                                    Buffer.BlockCopy(Me.m_recvDataList(listCnt), 0, Msg, accCnt, cutHeaderLen)

                                    extraData = New Byte(Me.m_recvDataList(listCnt).Length - cutHeaderLen - 1) {}
                                    Buffer.BlockCopy(Me.m_recvDataList(listCnt), cutHeaderLen, extraData, 0, extraData.Length)

                                    Exit For
                                Else
                                    Buffer.BlockCopy(Me.m_recvDataList(listCnt), 0, Msg, accCnt, Me.m_recvDataList(listCnt).Length)
                                    accCnt += Me.m_recvDataList(listCnt).Length
                                End If
                            Next

                            ' remove
                            Me.GetPacket_Buffer_Cut(True, nPerList)

                            ' extract extraPacket
                            If extraData IsNot Nothing Then
                                Me.GetPacket_Buffer_Cut(False, 1, extraData)
                            End If

                            Return True
                        End If
                    End If
                Else 'short
                    ' send Msg
                    Msg = New Byte(socketHeader.TotalSize - 1) {}
                    ' set extraPacket
                    Dim extraData As Byte() = New Byte(nLenOfData - socketHeader.TotalSize - 1) {}

                    ' The first chunk holds a whole packet plus more bytes. For example, with
                    ' TotalSize 30 in a 50-byte chunk, Msg gets 30 bytes and the remaining 20 are
                    ' appended to the end of the list.
                    Buffer.BlockCopy(Me.m_recvDataList(0), 0, Msg, 0, socketHeader.TotalSize)
                    Buffer.BlockCopy(Me.m_recvDataList(0), socketHeader.TotalSize, extraData, 0, nLenOfData - socketHeader.TotalSize)

                    ' remove
                    Me.GetPacket_Buffer_Cut(True, 1)

                    ' extract extraPacket
                    Me.GetPacket_Buffer_Cut(False, 1, extraData)

                    Return True
                End If
            End If

        End SyncLock
    End Function

#End Region


    ''' <summary>
    ''' Asks the server for a document reset by sending DtSignal 17 with the current cookie and code
    ''' as command 63.
    ''' </summary>
    Public Sub SendDocReset()


        Try
            Dim dtSign As New PNFMSG_DocResetOrRecv(m_sCookie, m_sCode, 17)
            SendServer(63, dtSign)
        Catch ex As Exception
            ConsoleWriteLine("Send Doc Ready error : {0}", ex.Message)
        End Try


    End Sub

    ''' <summary>
    ''' Handles the server's reset-or-continue signal. 18 resets local streaming state, switches to
    ''' continuation mode 19 and sends the ready ack. 19 does the same without a reset, but only the
    ''' first time (mode still 0). 17 sets mode 17 and acks. Other values are ignored.
    ''' </summary>
    Private Sub ResetOrContinue(msg As Byte())

        Dim dtSign As New PNFMSG_DocResetOrRecv(msg)
        If 18 = dtSign.GetDtSignal Then
            ResetStreaming()

            bContinueToDocRecv = 19

            SendDocReady()
        ElseIf 19 = dtSign.GetDtSignal Then
            If bContinueToDocRecv = 0 Then

                bContinueToDocRecv = 19
                SendDocReady()
            End If
        ElseIf 17 = dtSign.GetDtSignal Then
            bContinueToDocRecv = 17
            SendDocReady()
        End If

    End Sub

    ''' <summary>
    ''' Extracts the archive into a "temp" folder beside it, then re-packs the extracted files into
    ''' a new archive. Returns the new archive's path, an empty string if extraction failed, or
    ''' whatever CompressionZip left in the path after an error.
    ''' </summary>
    Public Function PrepareUploadFile(sFullPath As String) As String
        Dim _path As String = String.Empty


        'Extract before pic files
        Dim bRet As Boolean = ExtractZip(sFullPath, _path, True)

        If Not bRet Then
            Return String.Empty
        End If

        'Compress zip with scratch pics to upload
        CompressionZip(sFullPath, _path)
        Return _path
    End Function

    ''' <summary>
    ''' Extracts every entry of fileName into "&lt;folder of fileName&gt;\temp" and returns that
    ''' folder through _Path. Archiver errors close the archive, stop the loading bar, show a
    ''' message and return False. Other exceptions propagate to the caller.
    ''' </summary>
    Public Function ExtractZip(fileName As String, ByRef _Path As String, bBook As Boolean) As Boolean

        Dim zip As New ComponentAce.Compression.ZipForge.ZipForge
        ' For example, "C:\docs\a.zip" extracts into "C:\docs\temp".
        Dim targetFolder As String = String.Format("{0}\temp", IO.Path.GetDirectoryName(fileName))
        Try
            With zip
                .FileName = fileName
                .UnicodeFilenames = True
                .Zip64Mode = CType(0, ComponentAce.Compression.Archiver.Zip64Mode)
                .OpenArchive(IO.FileMode.Open)
                .BaseDir = targetFolder
                .ExtractFiles("*.*")
                .CloseArchive()

                _Path = targetFolder
            End With
        Catch exp As ComponentAce.Compression.Archiver.ArchiverException

            zip.CloseArchive()
            frmMDI.LoadingProcessBarEnd(False)

            If Not IO.File.Exists(fileName) Then
                CBizCom.PNFMsgBox(CBizCom.PSMGetString(1047))
            Else
                CBizCom.PNFMsgBox(exp.ToString)
            End If
            Return False
        End Try


        Return True
    End Function
    ''' <summary>
    ''' Creates an archive named after fileName inside the extracted folder and adds its files. On
    ''' return, targetPath holds the new archive's full path, or an empty string on failure.
    ''' </summary>
    Public Sub CompressionZip(fileName As String, ByRef targetPath As String)

        Dim zip As New ComponentAce.Compression.ZipForge.ZipForge
        Dim tmp As String = String.Empty

        ConsoleWriteLine("CompressionZip file={0}", fileName)
        Try

            ' Moves into a subfolder. When there are several, the last one GetDirectories lists is
            ' used, and with none, targetPath stays as given.
            For Each it As String In System.IO.Directory.GetDirectories(targetPath)
                targetPath = it
            Next

            zip.CompressionLevel = CType(3, ComponentAce.Compression.Archiver.CompressionLevel)
            zip.BaseDir = targetPath
            zip.FileName = String.Format("{0}\{1}", targetPath, IO.Path.GetFileName(fileName))
            zip.EncryptionAlgorithm = CType(1, ComponentAce.Compression.Archiver.EncryptionAlgorithm)
            zip.OpenArchive(IO.FileMode.Create)

            ' Files whose extension contains "lol2" are not added. Only files at the top level of
            ' targetPath are scanned.
            For Each it As String In System.IO.Directory.GetFiles(targetPath)
                If Not IO.Path.GetExtension(it).Contains("lol2") Then
                    zip.AddFiles(it)
                End If
            Next
            ' Read before CloseArchive, while the archive object still holds the name.
            targetPath = zip.FileName
            zip.CloseArchive()
        Catch exp As ComponentAce.Compression.Archiver.ArchiverException
            frmMDI.LoadingProcessBarEnd(False)
            zip.CloseArchive()

            If Not IO.File.Exists(fileName) Then
                CBizCom.PNFMsgBox(CBizCom.PSMGetString(1047))
            Else
                CBizCom.PNFMsgBox(exp.ToString)
            End If
            targetPath = String.Empty

        Catch ex As Exception
            ConsoleWriteLine(ex.Message)
            targetPath = String.Empty
        End Try

    End Sub

    ''' <summary>
    ''' Handles another user's logout. The group gets notice 209 carrying the logout record, the
    ''' user is removed from the UI's waiting writers, and the UI is notified with notice 209.
    ''' </summary>
    Public Sub ReceiveLogout(msg As Byte())
        Dim member As New PNFMSG_LogOut(msg)

        SendGrupMessage(209, member)
        frmMDI.StreamWritingMemberWaitDelete(member.USERID)
        DeferTimerStart(member.USERID, False, 209)
    End Sub

    ''' <summary>
    ''' Prunes the send queue after a server ack: every queued packet whose seq is at most the
    ''' acknowledged sequence is deleted. For example, with seqs 0 to 4 queued and ack 2, only 3 and
    ''' 4 remain for a later replay. Acks are ignored until m_bDocReady is set.
    ''' </summary>
    Private Sub RecvDocAck(Msg As Byte())


        If m_bDocReady Then
            Dim uniMsg As New PNFMSG_DocAck(Msg)
            ConsoleWriteLine("m_SendSeq docAck return {0} ============= sendBuf {1}", uniMsg.GetRecvSeq, Me.m_SendQ.Count)

            Dim cnt As Integer = m_SendQ.Count
            ' Walks backward so RemoveAt does not shift the indices still to be visited.
            For i As Integer = cnt - 1 To 0 Step -1
                Dim bs As SendBufCls = CType(Me.m_SendQ.Item(i), SendBufCls)
                If bs.seq <= uniMsg.GetRecvSeq Then
                    DeleteSendQ(i)
                End If
            Next
        Else
            ConsoleWriteLine("RecvDocAck SHOULD BE m_bDocReady ")
        End If

    End Sub

    ''' <summary>
    ''' Decodes a command-42 direct message. Sub-command 2 asks the UI to answer a screen request
    ''' from the sender. Sub-commands 1 and 3 pass the attached URL to the UI with False and True
    ''' respectively.
    ''' </summary>
    Private Sub RecvSendCommand(Msg As Byte())

        Dim uniMsg As New PNFMSG_Integration(Msg)
        ConsoleWriteLine("RecvSendCommand {0} GetFromId={1} GetTargetId={2}", uniMsg.GetHeader.Cmd, uniMsg.GetHeader.GetFromID, uniMsg.GetHeader.GetTargetID)
        Select Case uniMsg.GetHeader.Cmd
            Case 2
                frmMDI.SendUserScreenReply(uniMsg.GetHeader.GetFromID, True)
            Case 1

                ConsoleWriteLine("SOCKSendCmd_UsrScreen_Reply uniMsg.GetTail.GetUrl={0}", uniMsg.GetTail.GetUrl)
                frmMDI.RecvSendUserScreenReply(uniMsg.GetHeader.GetFromID, uniMsg.GetTail.GetUrl, False)
            Case 3
                ConsoleWriteLine("SOCKSendCmd_UsrScreen_Reply2 uniMsg.GetTail.GetUrl={0}", uniMsg.GetTail.GetUrl)
                frmMDI.RecvSendUserScreenReply(uniMsg.GetHeader.GetFromID, uniMsg.GetTail.GetUrl, True)
        End Select
    End Sub

    ''' <summary>
    ''' Decodes a command-43 group message. Sub-command 0 triggers a screen reply, and 208 or 209
    ''' update the member list through DeferTimerStart. 161 and 162 are accepted and do nothing.
    ''' </summary>
    Private Sub RecvGrupCommand(Msg As Byte())
        Dim uniMsg As New PNFMSG_SendGrup(Msg)
        ConsoleWriteLine("RecvGrupCommand {0} GetSenderID={1} GetTargetGroup={2}", uniMsg.Cmd, uniMsg.GetSenderID, uniMsg.GetTargetGroup)
        Select Case uniMsg.Cmd
            Case 0

                frmMDI.SendUserScreenReply(uniMsg.GetSenderID, False)
            Case 208, 209
                DeferTimerStart(uniMsg.GetSenderID, False, uniMsg.Cmd)
            Case 161

            Case 162
        End Select
    End Sub


    ''' <summary>
    ''' Sends UI action 97 with 208 through frmMDI. The two ids passed in do not change what is
    ''' sent.
    ''' </summary>
    Private Sub SendChangeClientTypeAck(ByVal fromID As String, ByVal targetId As String)

        ConsoleWriteLine("SendChangeClientTypeAck >>>>>>>>  ")
        frmMDI.SendAction(97, 208, 1UI, -1)

    End Sub


    ''' <summary>
    ''' Sends the type-change acknowledgement, then switches this client's own login record to user
    ''' type 17.
    ''' </summary>
    Public Sub SendChangeClietTypeAckSetType()
        SendChangeClientTypeAck(ClientInfo.GetUserID, SqliteHelper.SelectStreamingHostMemberId(m_sCode, 200))
        ClientInfo.SetUserType = 17
    End Sub

    ''' <summary>
    ''' Two uppercase hex digits per byte with no separators. For example, bytes 10 and 255 give
    ''' "0AFF".
    ''' </summary>
    Public Function ByteToHex(ByVal bytes_Input() As Byte) As String

        Dim sBuilder As New StringBuilder(bytes_Input.Length * 2)
        Dim b As Byte
        For Each b In bytes_Input
            sBuilder.Append(b.ToString("X02"))
        Next
        Return sBuilder.ToString()

    End Function


End Class
