Option Strict Off

''' <summary>
''' A colour on the wire: R, G, B, A and four reserved bytes (OBJ_Color), 8 bytes.
''' </summary>
Public Class PNFColor
    Private m_Color As OBJ_Color

    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return StructureToArray()
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Integer
        Get
            Return 8
        End Get
    End Property

    Public ReadOnly Property GetColor() As Color
        Get
            ' Color.FromArgb takes alpha first, so the stored a byte becomes the alpha even though
            ' it travels last on the wire.
            Return Color.FromArgb(m_Color.a, m_Color.r, m_Color.g, m_Color.b)
        End Get
    End Property

    ''' <summary>
    ''' Each channel is stored as one byte, so a Color passes through SetValue and GetColor
    ''' unchanged.
    ''' </summary>
    Public WriteOnly Property SetValue() As Color
        Set(ByVal value As Color)
            m_Color.r = value.R
            m_Color.g = value.G
            m_Color.b = value.B
            m_Color.a = value.A
        End Set
    End Property

    Public WriteOnly Property SetValueWithByte() As Byte()
        Set(ByVal value As Byte())
            ' Bytes 0 to 3 are read as r, g, b, a; the four reserved bytes are not read, so a
            ' 4-byte array is enough and longer arrays are accepted.
            Dim idx As Integer = -1
            m_Color.r = value(nArr(idx, 1))
            m_Color.g = value(nArr(idx, 1))
            m_Color.b = value(nArr(idx, 1))
            m_Color.a = value(nArr(idx, 1))
        End Set
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ByVal _color As Color)
        SetValue = _color
    End Sub

    Public Sub New(ByVal base As Byte())
        SetValueWithByte = base
    End Sub

    Public Function StructureToArray() As Byte()
        ' Bytes 0 to 3 get r, g, b, a in that order and bytes 4 to 7 stay zero, giving the fixed 8
        ' bytes of TotalSize.
        Dim data(TotalSize - 1) As Byte
        Dim idx As Integer = -1
        data(nArr(idx, 1)) = m_Color.r
        data(nArr(idx, 1)) = m_Color.g
        data(nArr(idx, 1)) = m_Color.b
        data(nArr(idx, 1)) = m_Color.a
        Return data
    End Function
End Class
