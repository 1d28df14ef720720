Option Strict Off

''' <summary>
''' The 19-byte header in front of every socket packet (SockHeader): STX, an 8-byte auth code,
''' the check key, the command, dtSize as UInt32 and four reserved bytes. dtSize is the length of
''' the data that follows.
''' </summary>
Public Class PNFSockHeader
    Public Const SOCK_STX As Byte = &H2

    Private m_Header As SockHeader

    Public ReadOnly Property Length() As Integer
        Get
            Return 19
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Integer
        Get
            Return Length + CInt(m_Header.m_dtSize)
        End Get
    End Property

    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return StructureToArray()
        End Get
    End Property

    Public Property Cmd() As Byte
        Get
            Return m_Header.m_Cmd
        End Get
        Set(ByVal value As Byte)
            m_Header.m_Cmd = value
        End Set
    End Property

    Public Property dtSize() As UInteger
        Get
            Return m_Header.m_dtSize
        End Get
        Set(ByVal value As UInteger)
            m_Header.m_dtSize = value
        End Set
    End Property

    ''' <summary>
    ''' Needs at least the 19 header bytes, read in the order StructureToArray writes them.
    ''' </summary>
    Public WriteOnly Property SetValue() As Byte()
        Set(ByVal value As Byte())
            Dim idx As Integer = -1
            m_Header.STX = value(nArr(idx, 1))
            Buffer.BlockCopy(value, nArr(idx, 1), m_Header.CK, 0, 8)
            m_Header.ChKey = value(nArr(idx, 8))
            m_Header.m_Cmd = value(nArr(idx, 1))
            m_Header.m_dtSize = BitConverter.ToUInt32(value, nArr(idx, 1))
            m_Header.reserv1 = value(nArr(idx, 4))
            m_Header.reserv2 = value(nArr(idx, 1))
            m_Header.reserv3 = value(nArr(idx, 1))
            m_Header.reserv4 = value(nArr(idx, 1))
        End Set
    End Property

    Public Sub New()
        m_Header.STX = SOCK_STX
        ReDim m_Header.CK(7)
    End Sub

    Public Sub New(ByVal sockCommand As Byte, ByVal size As UInteger)
        Me.New()
        m_Header.m_Cmd = sockCommand
        m_Header.m_dtSize = size
    End Sub

    Public Function StructureToArray() As Byte()
        Dim data(Length - 1) As Byte
        Dim idx As Integer = -1
        data(nArr(idx, 1)) = m_Header.STX
        Buffer.BlockCopy(m_Header.CK, 0, data, nArr(idx, 1), 8)
        data(nArr(idx, 8)) = m_Header.ChKey
        data(nArr(idx, 1)) = m_Header.m_Cmd
        BitConverter.GetBytes(m_Header.m_dtSize).CopyTo(data, nArr(idx, 1))
        data(nArr(idx, 4)) = m_Header.reserv1
        data(nArr(idx, 1)) = m_Header.reserv2
        data(nArr(idx, 1)) = m_Header.reserv3
        data(nArr(idx, 1)) = m_Header.reserv4
        Return data
    End Function
End Class
