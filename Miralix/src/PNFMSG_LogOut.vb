Option Strict Off

''' <summary>
''' Logout notice of one member (socket command 31): the 40-byte user ID.
''' </summary>
Public Class PNFMSG_LogOut
    Private m_LogOut As MSG_LogOut

    Public ReadOnly Property GetBytes() As Byte()
        Get
            ' Returns the internal array itself, so changes made by the caller alter this message.
            Return m_LogOut.usrId
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Integer
        Get
            Return 40
        End Get
    End Property

    Public ReadOnly Property USERID() As String
        Get
            Return System.Text.Encoding.UTF8.GetString(m_LogOut.usrId).TrimEnd(ChrW(0))
        End Get
    End Property

    Public Sub New(ByVal logoutData As Byte())
        ReDim m_LogOut.usrId(39)
        ' Math.Min keeps the copy within 40 bytes: a longer input is cut, and a shorter one, say
        ' 10 bytes, leaves 30 zeros that USERID trims.
        Buffer.BlockCopy(logoutData, 0, m_LogOut.usrId, 0, Math.Min(40, logoutData.Length))
    End Sub
End Class
