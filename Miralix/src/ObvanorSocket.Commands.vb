Imports System.Net.Sockets
Imports System.Threading
Imports BizCom
Imports Miralix.Module_Network

Partial Public Class ObvanorSocket

    ''' <summary>
    ''' Handler of OnDisconnect. 56 (no keep-alive answer, socket error) starts the silent
    ''' reconnect; any other code ends the session on the main window.
    ''' </summary>
    Public Sub DeleteSocket(cmd As Byte)
        Dim bWasConnected As Boolean = m_bStreamConnect
        DisposeThreadAndSocket(cmd)
        m_bStartNetworking = False
        If frmMDI Is Nothing Then Return

        If cmd = 56 AndAlso bWasConnected Then
            frmMDI.BeginInvoke(New MethodInvoker(AddressOf frmMDI.CloseStreamingWithNetTroubleSlient))
            Return
        End If

        m_bStreamConnect = False
        Dim endAction As MethodInvoker = Sub()
                                             If bWasConnected Then
                                                 frmMDI.CloseStreamingFinal()
                                             Else
                                                 frmMDI.LoadingProcessBarEnd(False)
                                             End If
                                         End Sub
        If frmMDI.InvokeRequired Then
            frmMDI.BeginInvoke(endAction)
        Else
            endAction()
        End If
    End Sub

    ''' <summary>
    ''' After the login ack: the ack carries the login (PNFMSG_Login); its dtSignal 19 asks to
    ''' continue the stored document, anything else starts it again. Either way the document is
    ''' then requested from the server.
    ''' </summary>
    Private Sub CheckResetClass(recvMsg As Byte(), nContinue As Byte)
        If recvMsg.Length >= ClientInfo.TotalSize AndAlso New PNFMSG_Login(recvMsg).GetDtSignal = nContinue Then
            bContinueToDocRecv = nContinue
        Else
            ResetStreaming()
        End If
        m_bStartNetworking = False
        frmMDI.BeginInvoke(New MethodInvoker(Sub() frmMDI.LoadingProcessBarEnd(False)))
        SendDocReady()
    End Sub

    ''' <summary>
    ''' Command 64: the owner changed this member's type (lock or unlock of writing). The menus
    ''' follow the new type; a lock or unlock request is answered with the page ack.
    ''' </summary>
    Private Sub ChangeClientType(msg As Byte())
        Dim usrType As New PNFMSG_UsrType(msg)
        If usrType.GetTargetID <> ClientInfo.GetUserID Then Return

        ClientInfo.SetUserType = usrType.GetUserType
        frmMDI.BeginInvoke(New MethodInvoker(Sub() frmMDI.MenuLockWithStreaming(frmMDI.GetUserTypeAttributeFromUsrType(usrType.GetUserType))))
        If usrType.GetNextAction <> 254 Then
            SendChangeClientTypeAck(ClientInfo.GetUserID, SqliteHelper.SelectStreamingHostMemberId(m_sCode, 200))
        End If
    End Sub

    ''' <summary>
    ''' 30 the owner left, 160 the same ID logged in elsewhere, 162 timed out: the session ends.
    ''' </summary>
    Private Sub LogOutMasterAndSameID(cmd As Byte)
        ConsoleWriteLine("LogOutMasterAndSameID cmd={0}", cmd)
        DisconnectWithThread(cmd)
    End Sub

    ''' <summary>
    ''' Command 32: the server holds documents up to the noticed sequence; newer ones than those
    ''' received are requested.
    ''' </summary>
    Private Sub SendNoticeNewDoc(msg As Byte())
        Dim notice As New PNFMSG_NotiNewDoc(msg)
        m_bNotiNewDoc = True
        If notice.SeqCount > CUInt(GetSequence) Then
            SendDocReady()
        Else
            m_bNotiNewDoc = False
        End If
    End Sub

    ''' <summary>
    ''' Command 48: one document object. While an ack is awaited it is buffered; otherwise the
    ''' main window draws it. When the backlog sent after login is read, the canvas is redrawn
    ''' once.
    ''' </summary>
    Private Sub ReceiveFigure(msg As Byte())
        Dim figList As New List(Of FigureMDI)
        figList.Add(New FigureMDI(msg))

        m_bReceiving = True
        Try
            If m_bStreamAckWait Then
                frmMDI.StreamRecvBuffAdd(figList)
            Else
                frmMDI.Invoke(New DoProcessFromNetwork_Delegate(AddressOf frmMDI.DoProcessFromNetwork), figList)
            End If
        Finally
            m_bReceiving = False
        End Try

        If m_bFirst AndAlso m_RemoteSocket IsNot Nothing AndAlso m_RemoteSocket.Available = 0 AndAlso m_recvDataList.Count = 0 Then
            m_bFirst = False
            frmMDI.BeginInvoke(New MethodInvoker(AddressOf frmMDI.RedrawCanvasAfterFirstRecv))
        End If
    End Sub

    ''' <summary>
    ''' Uploads the book at the end of a stream: the book is repacked without its pictures
    ''' (PrepareUploadFile) and posted to upload.php. True when the server stored it.
    ''' </summary>
    Public Function UploadFinalBook(sFileName As String) As Boolean
        If String.IsNullOrEmpty(sFileName) OrElse Not IO.File.Exists(sFileName) Then Return False
        Dim sUpload As String = PrepareUploadFile(sFileName)
        If String.IsNullOrEmpty(sUpload) Then Return False
        Try
            Dim strQuery As String = String.Format("{3}://{0}:{1}/{2}", WebDomain, WebPort, "mintWeb/files/upload.php", HTTP_HTTPS())
            Dim result As String = UploadFileToWeb(strQuery, sUpload, GetUserId, m_sCode, "book", False, frmMDI, 60000)
            Dim sPath As String = XmlParseToPath(result)
            Return Not String.IsNullOrEmpty(sPath) AndAlso Not sPath.Equals("fail")
        Catch ex As Exception
            ConsoleWriteLine("UploadFinalBook error - {0}", ex.Message)
            Return False
        End Try
    End Function
End Class
