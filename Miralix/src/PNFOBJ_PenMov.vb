Option Strict Off

''' <summary>
''' The pen points of one move or end packet, 16 bytes each (PNFOBJ_Pen). The header's objCmdSub
''' carries their count.
''' </summary>
Public Class PNFOBJ_PenMov
    Private m_Points As New Generic.List(Of PNFOBJ_Pen)

    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return StructureToArray()
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Integer
        Get
            ' 16 bytes a point; five points give 80.
            Return 16 * m_Points.Count
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return m_Points.Count
        End Get
    End Property

    Public WriteOnly Property SetPos() As PNFOBJ_Pen
        Set(ByVal value As PNFOBJ_Pen)
            ' Each assignment appends a point; the list only grows until Clear.
            m_Points.Add(value)
        End Set
    End Property

    Default Public ReadOnly Property GetPos(ByVal nIndex As Integer) As PNFOBJ_Pen
        Get
            Return m_Points(nIndex)
        End Get
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reads nCount points from the start of base.
    ''' </summary>
    Public Sub New(ByVal base As Byte(), ByVal nCount As Integer)
        Dim buf(15) As Byte
        ' Point i is read from offset i * 16, so base needs nCount * 16 bytes from its start or
        ' BlockCopy throws; nCount 0 gives an empty list.
        For i As Integer = 0 To nCount - 1
            Buffer.BlockCopy(base, i * 16, buf, 0, 16)
            m_Points.Add(New PNFOBJ_Pen(buf))
        Next
    End Sub

    Public Sub Clear()
        ' Empties the list so the object can carry the next batch; TotalSize and the byte form
        ' shrink to nothing.
        m_Points.Clear()
    End Sub

    Public Function StructureToArray() As Byte()
        Dim data(TotalSize - 1) As Byte
        For i As Integer = 0 To m_Points.Count - 1
            ' Points are packed back to back in list order, the layout the byte constructor reads.
            m_Points(i).GetBytes.CopyTo(data, i * 16)
        Next
        Return data
    End Function
End Class
