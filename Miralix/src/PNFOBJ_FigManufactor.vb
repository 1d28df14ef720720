Option Strict Off

''' <summary>
''' A document packet already packed by the caller (header plus object), handed to SendServer
''' as it is.
''' </summary>
Public Class PNFOBJ_FigManufactor
    Private m_Data As Byte()

    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return m_Data
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Integer
        Get
            Return m_Data.Length
        End Get
    End Property

    Public Sub New(ByVal data As Byte())
        m_Data = data
    End Sub
End Class
