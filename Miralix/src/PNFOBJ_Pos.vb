Option Strict Off

''' <summary>
''' A position (or size) on the wire: x then y, each an Int32, 8 bytes.
''' </summary>
Public Class PNFOBJ_Pos
    Implements PNFOBJPOS

    Private m_Pos As OBJ_Pos

    Public ReadOnly Property GetBytes() As Byte() Implements PNFOBJPOS.GetBytes
        Get
            Return StructureToArray()
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Integer Implements PNFOBJPOS.TotalSize
        Get
            Return 8
        End Get
    End Property

    Public ReadOnly Property GetPos() As Drawing.Point Implements PNFOBJPOS.GetPos
        Get
            ' Returns a new Point each time; changing it does not change this position.
            Return New Drawing.Point(m_Pos.x, m_Pos.y)
        End Get
    End Property

    Public WriteOnly Property SetValue() As Drawing.Point Implements PNFOBJPOS.SetValue
        Set(ByVal value As Drawing.Point)
            m_Pos.x = value.X
            m_Pos.y = value.Y
        End Set
    End Property

    Public WriteOnly Property SetValueWithByte() As Byte()
        Set(ByVal value As Byte())
            ' Reads x from bytes 0 to 3 and y from 4 to 7 in the machine's byte order; the array
            ' needs at least 8 bytes, and any more are ignored.
            m_Pos.x = BitConverter.ToInt32(value, 0)
            m_Pos.y = BitConverter.ToInt32(value, 4)
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ByVal _point As Drawing.Point)
        SetValue = _point
    End Sub

    Public Sub New(ByVal _size As Drawing.Size)
        ' A size is stored as a point, Width as x and Height as y, so the same 8-byte form also
        ' holds a size, as for the canvas size of PNFMSG_DocHeader.
        SetValue = New Drawing.Point(_size.Width, _size.Height)
    End Sub

    Public Sub New(ByVal base As Byte())
        SetValueWithByte = base
    End Sub

    Public Function StructureToArray() As Byte() Implements PNFOBJPOS.StructureToArray
        Dim data(TotalSize - 1) As Byte
        Dim idx As Integer = -1
        ' x is written at offset 0 and y at 4, the order SetValueWithByte reads, so New(GetBytes)
        ' gives the same point.
        BitConverter.GetBytes(m_Pos.x).CopyTo(data, nArr(idx, 1))
        BitConverter.GetBytes(m_Pos.y).CopyTo(data, nArr(idx, 4))
        Return data
    End Function
End Class
