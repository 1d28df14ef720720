Option Strict Off

''' <summary>
''' The new points of a stroke cut by the eraser: object ID, point count, then the points (16
''' bytes each, PNFOBJ_Pen).
''' </summary>
Public Class PNFOBJ_Eraser_Item_Change
    Private m_Eraser_Item_Change As OBJ_Eraser_Item_Change
    ''' <summary>
    ''' The points are kept apart from the struct; TotalSize and StructureToArray count this list,
    ''' not pointCnt.
    ''' </summary>
    Private m_EraserPoints As New Generic.List(Of PNFOBJ_Pen)

    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return StructureToArray()
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Integer
        Get
            ' 4-byte objId and 4-byte pointCnt, then 16 bytes a point; three points give 8 + 48 =
            ' 56.
            Return 8 + m_EraserPoints.Count * 16
        End Get
    End Property

    Public WriteOnly Property SetObjectId() As UInt32
        Set(ByVal value As UInt32)
            m_Eraser_Item_Change.objId = value
        End Set
    End Property

    Public ReadOnly Property GetObjectId() As UInt32
        Get
            Return m_Eraser_Item_Change.objId
        End Get
    End Property

    Public WriteOnly Property SetPointCount() As Integer
        Set(ByVal value As Integer)
            ' Only the count field changes; the caller must keep it equal to the number of points
            ' added, since StructureToArray writes this value but serializes the points of the
            ' list.
            m_Eraser_Item_Change.pointCnt = value
        End Set
    End Property

    Public ReadOnly Property GetPointCount() As Integer
        Get
            Return m_Eraser_Item_Change.pointCnt
        End Get
    End Property

    Public WriteOnly Property SetEraserPoint() As PNFOBJ_Pen
        Set(ByVal value As PNFOBJ_Pen)
            m_EraserPoints.Add(value)
        End Set
    End Property

    Default Public ReadOnly Property GetFigurePoint(ByVal nIndex As Integer) As PNFOBJ_Pen
        Get
            Return m_EraserPoints(nIndex)
        End Get
    End Property

    Public Sub New()
    End Sub

    Public Sub New(ByVal base As Byte())
        Dim idx As Integer = -1
        Dim buf(15) As Byte
        m_Eraser_Item_Change.objId = BitConverter.ToUInt32(base, nArr(idx, 1))
        m_Eraser_Item_Change.pointCnt = BitConverter.ToInt32(base, nArr(idx, 4))
        ' Steps idx past pointCnt to offset 8, where the points start; point i is at 8 + i * 16,
        ' so the third point starts at 40.
        nArr(idx, 4)
        ' The count from the wire drives the loop: zero gives no points, and base must hold 8 +
        ' pointCnt * 16 bytes or BlockCopy throws.
        For i As Integer = 0 To m_Eraser_Item_Change.pointCnt - 1
            Buffer.BlockCopy(base, idx + i * 16, buf, 0, 16)
            m_EraserPoints.Add(New PNFOBJ_Pen(buf))
        Next
    End Sub

    Public Function StructureToArray() As Byte()
        Dim data(TotalSize - 1) As Byte
        Dim idx As Integer = -1
        BitConverter.GetBytes(m_Eraser_Item_Change.objId).CopyTo(data, nArr(idx, 1))
        BitConverter.GetBytes(m_Eraser_Item_Change.pointCnt).CopyTo(data, nArr(idx, 4))
        ' Same step as in the byte constructor, so the points are written from offset 8 on.
        nArr(idx, 4)
        For i As Integer = 0 To m_EraserPoints.Count - 1
            m_EraserPoints(i).GetBytes.CopyTo(data, idx + i * 16)
        Next
        Return data
    End Function
End Class
