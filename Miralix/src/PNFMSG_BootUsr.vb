''' <summary>
''' The owner's request to log a member out: the member's id in 40 bytes.
''' </summary>
Partial Public Class PNFMSG_BootUsr
    Public Sub New(ByVal usrId As String)
        Me.New()
        System.Text.Encoding.UTF8.GetBytes(usrId).CopyTo(m_reqUsrSeq.usrId, 0)
    End Sub

    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return m_reqUsrSeq.usrId
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Integer
        Get
            Return 40
        End Get
    End Property
End Class
