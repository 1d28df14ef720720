''' <summary>
''' Packs a set of selected figure IDs as an 8-byte header (figure count, reserved) followed by one
''' 4-byte ID each. figureCnt and the ID list are kept separately: SetFigureAdd raises both,
''' SetFigureCnt changes only the count, and GetFigureIDs exposes the list itself. StructureToArray
''' writes figureCnt IDs into a buffer sized by the list count, so the two must agree before
''' packing.
''' </summary>
Public Class PNFOBJ_Multi
    Private m_OBJMulti As OBJ_Multi

    Private m_figIdArray As Generic.List(Of UInt32)

    Public Sub New()
        m_OBJMulti.figureCnt = 0
        m_OBJMulti.reserved = 0

        m_figIdArray = New Generic.List(Of UInt32)
    End Sub

    Public Sub New(ByVal nFigId As UInt32)
        m_OBJMulti.figureCnt = 0
        m_OBJMulti.reserved = 0

        m_figIdArray = New Generic.List(Of UInt32)

        SetFigureAdd() = nFigId
    End Sub

    Public Sub New(ByVal byteArray As Byte())
        m_OBJMulti.figureCnt = 0
        m_OBJMulti.reserved = 0

        m_figIdArray = New Generic.List(Of UInt32)
        SetValue() = byteArray
    End Sub

    Public Sub New(ByVal nfigArr As Generic.List(Of UInt32))
        ' Keeps the caller's list itself rather than a copy, so later changes to it show up here
        ' while figureCnt stays as it was.
        m_figIdArray = nfigArr
        m_OBJMulti.figureCnt = nfigArr.Count
        m_OBJMulti.reserved = 0
    End Sub

    Public Function StructureToArray() As Byte()
        ' Three IDs give 8 + 3 * 4 = 20 bytes.
        Dim gbuf As Byte() = New Byte(TotalSize() - 1) {}
        Dim buIndex As New Integer
        buIndex = -1
        '--------------------------------
        BitConverter.GetBytes(m_OBJMulti.figureCnt).CopyTo(gbuf, nArr(buIndex, 1))
        BitConverter.GetBytes(m_OBJMulti.reserved).CopyTo(gbuf, nArr(buIndex, 4))
        ' Writes figureCnt IDs, so the list needs at least that many entries or the indexer
        ' throws.
        For i = 0 To m_OBJMulti.figureCnt - 1
            BitConverter.GetBytes(m_figIdArray(i)).CopyTo(gbuf, nArr(buIndex, 4))
        Next
        Return gbuf
    End Function

    Public WriteOnly Property SetValue() As Byte()
        Set(ByVal value As Byte())
            Dim buIndex As New Integer
            buIndex = -1
            '--------------------------------
            m_OBJMulti.figureCnt = BitConverter.ToInt32(value, nArr(buIndex, 1))                                            '4바이트  : 선택된 도형의 개수
            m_OBJMulti.reserved = BitConverter.ToInt32(value, nArr(buIndex, 4))                                             '4바이트  : Reserved
            Dim basedata() As Byte = New Byte(3) {}
            ' Appends to the existing list, and a figureCnt of zero or less reads no IDs.
            For i = 0 To m_OBJMulti.figureCnt - 1
                Me.m_figIdArray.Add(BitConverter.ToUInt32(value, nArr(buIndex, 4)))                                   '4바이트  : 선택된 도형의 ID
            Next
        End Set
    End Property

    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return StructureToArray()
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Integer
        Get
            Return Length() + 4 * m_figIdArray.Count
        End Get
    End Property

    Public ReadOnly Property Length() As Integer
        Get
            Return 8
        End Get
    End Property
    Public ReadOnly Property GetFigureCnt() As Integer
        Get
            Return m_OBJMulti.figureCnt
        End Get
    End Property

    Default Public ReadOnly Property GetFigureID(ByVal nIndex As Integer) As UInt32
        Get
            Return m_figIdArray(nIndex)
        End Get
    End Property

    Public ReadOnly Property GetFigureIDs() As Generic.List(Of UInt32)
        Get
            ' Returns the live list, and adding to it does not change figureCnt.
            Return m_figIdArray
        End Get
    End Property

    Public WriteOnly Property SetFigureAdd() As UInt32
        Set(ByVal value As UInt32)
            m_figIdArray.Add(value)
            m_OBJMulti.figureCnt += 1
        End Set
    End Property

    Public WriteOnly Property SetFigureCnt() As Integer
        Set(ByVal value As Integer)
            ' Changes only the count, which StructureToArray then uses as the number of IDs to
            ' write.
            m_OBJMulti.figureCnt = value
        End Set
    End Property
End Class
