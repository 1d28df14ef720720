Imports BizCom

''' <summary>
''' Streaming members of the main window that the other pieces call.
''' </summary>
Partial Public Class MDIParent1forWPF

    ''' <summary>
    ''' Menu lock level (UserTypeAttribute) of a socket user type: the owner presents, a writing
    ''' member and a read-only guest get their own level.
    ''' </summary>
    Public Function GetUserTypeAttributeFromUsrType(ByVal nUsrType As Byte) As Integer
        Select Case nUsrType
            Case PNFClientType.PNF_TYPE_AUTH
                Return UserTypeAttribute.Host
            Case PNFClientType.PNF_TYPE_MEMBER
                Return UserTypeAttribute.Member
            Case Else
                Return UserTypeAttribute.Guest
        End Select
    End Function

    Public Delegate Sub StartNetwork_Delegate(ByVal sUserId As String, ByVal sGroupPwd As String, ByVal sGroupId As String, ByVal nUserType As Integer, ByVal sUserName As String, ByVal sUserImgPath As String, ByVal sUserLocalImgPath As String)
    Public Delegate Sub OpenBroadCastFileSelect_Delegate(ByVal filePath As String)
    Public Delegate Sub MDIFUNCTION_Delegate(ByVal nValue As Integer)

    ''' <summary>
    ''' A stroke in progress is ended (and so sent) before the canvas is locked or covered.
    ''' </summary>
    Public Sub StreamForceEnd()
        If frmGr IsNot Nothing Then frmGr.MouseFlagDisable()
    End Sub

    ''' <summary>
    ''' Closes the member window and leaves the stream as it is.
    ''' </summary>
    Public Sub CloseClientOnly()
        If m_clientInfoWindow IsNot Nothing Then
            m_clientInfoWindow.Close()
            m_clientInfoWindow = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Closes the member window; bEndStream also drops the writing grants of the session.
    ''' </summary>
    Public Sub CloseClientInfo(ByVal bEndStream As Boolean)
        CloseClientOnly()
        If bEndStream Then m_nPermission = 0
    End Sub

    ''' <summary>
    ''' The owner's request to log a member out of the stream.
    ''' </summary>
    Public Sub SendBootUser(ByVal usrId As String)
        socketClient.SendServer(160, New PNFMSG_BootUsr(usrId))
    End Sub
End Class
