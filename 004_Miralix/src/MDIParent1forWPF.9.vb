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
End Class
