Option Strict Off

''' <summary>
''' Pen selection on the wire (OBJ_PenSelect): the 8-byte colour, the thickness and seven reserved
''' bytes, 16 bytes.
''' </summary>
Public Class PNFOBJ_PenSelect
    Private m_PenSelect As OBJ_PenSelect

    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return StructureToArray()
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Integer
        Get
            ' The colour's 8 bytes plus the thickness and seven reserved bytes make 16; this needs
            ' l_color set, which both constructors do.
            Return m_PenSelect.l_color.TotalSize + 8
        End Get
    End Property

    Public ReadOnly Property GetLIneColor() As Color
        Get
            Return m_PenSelect.l_color.GetColor
        End Get
    End Property

    Public ReadOnly Property GetThick() As Byte
        Get
            Return m_PenSelect.l_thick
        End Get
    End Property

    Public WriteOnly Property SetLineColor() As Color
        Set(ByVal value As Color)
            ' Writes into the existing PNFColor, replacing all four channels including alpha.
            m_PenSelect.l_color.SetValue = value
        End Set
    End Property

    ''' <summary>
    ''' Replaces the alpha of the colour set before.
    ''' </summary>
    Public WriteOnly Property SetAlpha() As Integer
        Set(ByVal value As Integer)
            ' Call after SetLineColor, since that setter replaces alpha again; Color.FromArgb
            ' throws for an alpha outside 0 to 255.
            Dim c As Color = m_PenSelect.l_color.GetColor
            m_PenSelect.l_color.SetValue = Color.FromArgb(value, c.R, c.G, c.B)
        End Set
    End Property

    Public WriteOnly Property SetThick() As Byte
        Set(ByVal value As Byte)
            m_PenSelect.l_thick = value
        End Set
    End Property

    Public Sub New()
        ' Creates the colour so the setters and StructureToArray never meet Nothing.
        m_PenSelect.l_color = New PNFColor
    End Sub

    Public Sub New(ByVal base As Byte())
        Dim idx As Integer = -1
        Dim colorBuf(7) As Byte
        Buffer.BlockCopy(base, nArr(idx, 1), colorBuf, 0, 8)
        m_PenSelect.l_color = New PNFColor(colorBuf)
        ' The thickness is byte 8, right after the colour; bytes 9 to 15 are not read.
        m_PenSelect.l_thick = base(nArr(idx, 8))
    End Sub

    Public Function StructureToArray() As Byte()
        Dim data(TotalSize - 1) As Byte
        Dim idx As Integer = -1
        m_PenSelect.l_color.GetBytes.CopyTo(data, nArr(idx, 1))
        ' The step equals the colour's size, so the thickness lands at offset 8 and the reserved
        ' bytes stay zero.
        data(nArr(idx, m_PenSelect.l_color.TotalSize)) = m_PenSelect.l_thick
        Return data
    End Function
End Class
