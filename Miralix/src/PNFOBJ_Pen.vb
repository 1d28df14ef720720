Option Strict Off

''' <summary>
''' One pen point on the wire (OBJ_Pen): x, y and pressure as Int32, then 4 reserved bytes, 16
''' bytes. Coordinates travel multiplied by 1000.
''' </summary>
Public Class PNFOBJ_Pen
    Private m_Pen As OBJ_Pen

    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return StructureToArray()
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Integer
        Get
            Return 16
        End Get
    End Property

    Public ReadOnly Property GetPos() As Point
        Get
            Return New Point(m_Pen.x, m_Pen.y)
        End Get
    End Property

    Public ReadOnly Property GetPress() As Integer
        Get
            Return m_Pen.p
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ByVal pt As Point, ByVal press As Integer)
        m_Pen.x = pt.X
        m_Pen.y = pt.Y
        m_Pen.p = press
    End Sub

    ''' <summary>
    ''' The fields are copied out at once, so the caller may reuse the buffer.
    ''' </summary>
    Public Sub New(ByVal base As Byte())
        Dim idx As Integer = -1
        m_Pen.x = BitConverter.ToInt32(base, nArr(idx, 1))
        m_Pen.y = BitConverter.ToInt32(base, nArr(idx, 4))
        m_Pen.p = BitConverter.ToInt32(base, nArr(idx, 4))
        m_Pen.reserved1 = base(nArr(idx, 4))
        m_Pen.reserved2 = base(nArr(idx, 1))
        m_Pen.reserved3 = base(nArr(idx, 1))
        m_Pen.reserved4 = base(nArr(idx, 1))
    End Sub

    Public Function StructureToArray() As Byte()
        Dim data(TotalSize - 1) As Byte
        Dim idx As Integer = -1
        BitConverter.GetBytes(m_Pen.x).CopyTo(data, nArr(idx, 1))
        BitConverter.GetBytes(m_Pen.y).CopyTo(data, nArr(idx, 4))
        BitConverter.GetBytes(m_Pen.p).CopyTo(data, nArr(idx, 4))
        data(nArr(idx, 4)) = m_Pen.reserved1
        data(nArr(idx, 1)) = m_Pen.reserved2
        data(nArr(idx, 1)) = m_Pen.reserved3
        data(nArr(idx, 1)) = m_Pen.reserved4
        Return data
    End Function
End Class
