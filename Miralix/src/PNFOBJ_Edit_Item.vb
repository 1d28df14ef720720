''' <summary>
''' Holds one selected figure's object ID, a move position X and Y, and a reserved value, and
''' converts them to and from a fixed 16-byte record of four 4-byte fields in that order.
''' PNFOBJ_Edit reads TotalSize from a default instance to size its figure slots, and it builds
''' items from byte slices through the Byte() constructor.
''' </summary>
Public Class PNFOBJ_Edit_Item
    Private m_OBJEdit_Item As OBJ_Edit_Item

    Public ReadOnly Property GetObjectID() As UInteger
        Get
            Return m_OBJEdit_Item.objId
        End Get
    End Property

    Public WriteOnly Property SetObjectID() As UInteger
        Set(ByVal value As UInteger)
            m_OBJEdit_Item.objId = value
        End Set
    End Property

    Public ReadOnly Property GetPointX() As Integer
        Get
            Return m_OBJEdit_Item.moveX
        End Get
    End Property

    Public WriteOnly Property SetPointX() As Integer
        Set(ByVal value As Integer)
            m_OBJEdit_Item.moveX = value
        End Set
    End Property

    Public ReadOnly Property GetPointY() As Integer
        Get
            Return m_OBJEdit_Item.moveY
        End Get
    End Property

    Public WriteOnly Property SetPointY() As Integer
        Set(ByVal value As Integer)
            m_OBJEdit_Item.moveY = value
        End Set
    End Property

    ''' <summary>
    ''' All fields start at zero, and PNFOBJ_Edit builds an item this way just to read TotalSize.
    ''' </summary>
    Public Sub New()
        m_OBJEdit_Item.objId = 0
        m_OBJEdit_Item.moveX = 0
        m_OBJEdit_Item.moveY = 0
        m_OBJEdit_Item.reserved = 0
    End Sub

    Public Sub New(ByVal _data As Byte())
        SetValue() = _data
    End Sub

    ''' <summary>
    ''' Items built from values get a reserved field of 0.
    ''' </summary>
    Public Sub New(ByVal nId As UInteger, ByVal ptX As Integer, ByVal ptY As Integer)
        m_OBJEdit_Item.objId = nId
        m_OBJEdit_Item.moveX = ptX : m_OBJEdit_Item.moveY = ptY
        m_OBJEdit_Item.reserved = 0
    End Sub
    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return StructureToArray()
        End Get
    End Property
    Public Function StructureToArray() As Byte()
        ' TotalSize is constant, so every record is exactly 16 bytes whatever the field values
        ' are.
        Dim gbuf As Byte() = New Byte(TotalSize() - 1) {}
        Dim buIndex As New Integer
        buIndex = -1
        '--------------------------------
        BitConverter.GetBytes(m_OBJEdit_Item.objId).CopyTo(gbuf, nArr(buIndex, 1))                              '4바이트  : 선택된 도형의 ID
        BitConverter.GetBytes(m_OBJEdit_Item.moveX).CopyTo(gbuf, nArr(buIndex, 4))                              '4바이트  : 이동 좌표 X
        BitConverter.GetBytes(m_OBJEdit_Item.moveY).CopyTo(gbuf, nArr(buIndex, 4))                              '4바이트  : 이동 좌표 Y
        BitConverter.GetBytes(m_OBJEdit_Item.reserved).CopyTo(gbuf, nArr(buIndex, 4))                           '4바이트  : 예약 정보
        Return gbuf
    End Function

    Public WriteOnly Property SetValue() As Byte()
        Set(ByVal value As Byte())
            Dim buIndex As New Integer
            buIndex = -1
            '--------------------------------
            m_OBJEdit_Item.objId = BitConverter.ToUInt32(value, nArr(buIndex, 1))                                      '4바이트  : 선택된 도형의 ID
            m_OBJEdit_Item.moveX = BitConverter.ToInt32(value, nArr(buIndex, 4))                                       '4바이트  : 이동 좌표 X
            m_OBJEdit_Item.moveY = BitConverter.ToInt32(value, nArr(buIndex, 4))                                       '4바이트  : 이동 좌표 Y
            m_OBJEdit_Item.reserved = BitConverter.ToInt32(value, nArr(buIndex, 4))                                    '4바이트  : 예약 정보
        End Set
    End Property

    ''' <summary>
    ''' Must match the four 4-byte fields above, and PNFOBJ_Edit multiplies it by figureCnt.
    ''' </summary>
    Public ReadOnly Property TotalSize() As Integer
        Get
            Return 16
        End Get
    End Property
End Class
