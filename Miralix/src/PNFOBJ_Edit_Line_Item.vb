''' <summary>
''' Carries a line's start and end positions as two PNFOBJ_Pos blocks and packs them into a 16-byte
''' record, start first. Bytes arrive through SetValue or the Byte() constructor, and both go
''' through SetByte, while the point setters write into the existing position objects.
''' </summary>
Public Class PNFOBJ_Edit_Line_Item
    Private m_objEdit As OBJ_Edit_Line_Item

    Public ReadOnly Property GetStartPoint() As Drawing.Point
        Get
            Return m_objEdit.posSt.GetPos
        End Get
    End Property
    Public ReadOnly Property GetEndPoint() As Drawing.Point
        Get
            Return m_objEdit.posEd.GetPos
        End Get
    End Property
    Public WriteOnly Property SetStartPoint() As Drawing.Point
        Set(ByVal value As Drawing.Point)
            m_objEdit.posSt.SetValue = value
        End Set
    End Property
    Public WriteOnly Property SetEndPoint() As Drawing.Point
        Set(ByVal value As Drawing.Point)
            m_objEdit.posEd.SetValue = value
        End Set
    End Property

    Public WriteOnly Property SetValue() As Byte()
        Set(ByVal value As Byte())
            SetByte(value)
        End Set
    End Property

    ''' <summary>
    ''' Assigns no positions. PNFOBJ_Edit creates one this way, reads TotalSize, then fills it
    ''' through SetValue.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal ptStart As System.Drawing.PointF, ByVal ptEnd As System.Drawing.PointF)
        ' Single coordinates convert to Integer by rounding to the nearest value, with halves
        ' going to even, so 2.5 becomes 2 and 3.5 becomes 4.
        m_objEdit.posSt = New PNFOBJ_Pos(New System.Drawing.Point(ptStart.X, ptStart.Y))
        m_objEdit.posEd = New PNFOBJ_Pos(New System.Drawing.Point(ptEnd.X, ptEnd.Y))
    End Sub

    Public Sub New(ByVal _base As Byte())
        SetByte(_base)
    End Sub

    Public Function StructureToArray() As Byte()
        Dim abBuf As Byte() = New Byte(TotalSize() - 1) {}
        Dim nIndex As New Integer : nIndex = -1
        '--------------------------------
        m_objEdit.posSt.GetBytes().CopyTo(abBuf, nArr(nIndex, 1))
        ' The second position starts 8 bytes after the first, which is the width of one PNFOBJ_Pos
        ' block.
        m_objEdit.posEd.GetBytes().CopyTo(abBuf, nArr(nIndex, 8))
        Return abBuf
    End Function

    Private Sub SetByte(ByVal _base As Byte())
        Dim vBuf As Byte() = New Byte((8) - 1) {}
        Dim nIndex As New Integer : nIndex = -1
        System.Buffer.BlockCopy(_base, nArr(nIndex, 1), vBuf, 0, 8)
        m_objEdit.posSt = New PNFOBJ_Pos(vBuf)


        ' A new buffer for the end point means the start point's PNFOBJ_Pos never sees its input
        ' array overwritten.
        vBuf = New Byte((8) - 1) {}
        System.Buffer.BlockCopy(_base, nArr(nIndex, 8), vBuf, 0, 8)
        m_objEdit.posEd = New PNFOBJ_Pos(vBuf)
    End Sub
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
End Class
