Imports System.Runtime.InteropServices


''' <summary>
''' Converts an eraser entry to and from bytes. The layout is add index, point count, object ID and
''' mode (4 bytes each, 16 in all), then a PNFOBJ_FigureBase block, then one PNFOBJ_Pen record per
''' point.
''' </summary>
Public Class PNFOBJ_Eraser_Item_Add

    Private m_Eraser_Item_Add As OBJ_Eraser_Item_Add
    ''' <summary>
    ''' Pen records for the entry. pointCnt is a separate field that does not change when points are
    ''' added here, so the caller must keep the two equal.
    ''' </summary>
    Private m_EraserPoints As Generic.List(Of PNFOBJ_Pen)

    Public Sub New()
        m_Eraser_Item_Add.addIndex = 0
        m_Eraser_Item_Add.pointCnt = 0
        m_Eraser_Item_Add.objId = 0
        m_Eraser_Item_Add.mode = 0
        m_Eraser_Item_Add.figurebase = New PNFOBJ_FigureBase
        m_EraserPoints = New Generic.List(Of PNFOBJ_Pen)
    End Sub

    ''' <summary>
    ''' Sets pointCnt from nCount but adds no points, so nCount pens must be added through
    ''' SetEraserPoint before packing.
    ''' </summary>
    Public Sub New(ByVal objId As UInt32, ByVal nMode As Integer, ByVal nOffset As Integer, _
                   ByVal nCount As Integer)
        m_Eraser_Item_Add.addIndex = nOffset
        m_Eraser_Item_Add.pointCnt = nCount
        m_Eraser_Item_Add.objId = objId
        m_Eraser_Item_Add.mode = nMode
        m_Eraser_Item_Add.figurebase = New PNFOBJ_FigureBase
        m_EraserPoints = New Generic.List(Of PNFOBJ_Pen)
    End Sub

    Public Sub New(ByVal base As Byte())
        ' The list has to exist before SetByte runs, since SetByte appends the decoded pens to it.
        m_EraserPoints = New Generic.List(Of PNFOBJ_Pen)
        SetByte() = base
    End Sub

    Public Function StructureToArray() As Byte()
        ' TotalSize counts the pens in the list, while the loop below writes pointCnt pens. Fewer
        ' list entries than pointCnt make the indexing throw, and more entries leave the extra
        ' bytes zero.
        Dim abBuf As Byte() = New Byte(TotalSize() - 1) {}
        Dim nIndex As New Integer : nIndex = -1
        BitConverter.GetBytes(m_Eraser_Item_Add.addIndex).CopyTo(abBuf, nArr(nIndex, 1))
        BitConverter.GetBytes(m_Eraser_Item_Add.pointCnt).CopyTo(abBuf, nArr(nIndex, 4))
        BitConverter.GetBytes(m_Eraser_Item_Add.objId).CopyTo(abBuf, nArr(nIndex, 4))
        BitConverter.GetBytes(m_Eraser_Item_Add.mode).CopyTo(abBuf, nArr(nIndex, 4))              '4바이트  28  PEN 모드 
        ' Follows the mode field, so the step is 4, and the block takes figurebase.TotalSize
        ' bytes.
        m_Eraser_Item_Add.figurebase.GetBytes().CopyTo(abBuf, nArr(nIndex, 4))               '도형 정보 

        Dim itemsize As Integer
        Dim figpen As New PNFOBJ_Pen
        itemsize = figpen.TotalSize()
        For i = 0 To m_Eraser_Item_Add.pointCnt - 1
            If i = 0 Then
                ' The first pen follows the figure base, so its step is the figure base size, and
                ' later pens step by one pen record.
                m_EraserPoints(i).GetBytes.CopyTo(abBuf, nArr(nIndex, m_Eraser_Item_Add.figurebase.TotalSize))
            Else
                m_EraserPoints(i).GetBytes.CopyTo(abBuf, nArr(nIndex, itemsize))
            End If

        Next
        Return abBuf
    End Function

    Public WriteOnly Property SetByte() As Byte()
        Set(ByVal value As Byte())
            Dim buIndex As New Integer
            buIndex = -1
            '--------------------------------
            m_Eraser_Item_Add.addIndex = BitConverter.ToInt32(value, nArr(buIndex, 1))                         '4바이트  18  Undo 정보 +index 
            m_Eraser_Item_Add.pointCnt = BitConverter.ToInt32(value, nArr(buIndex, 4))                         '4바이트  22  도형 개수 
            m_Eraser_Item_Add.objId = BitConverter.ToUInt32(value, nArr(buIndex, 4))                            '4바이트  26  OBJ ID definition
            ' Convert.ToByte throws OverflowException for a mode outside 0 to 255, so such input
            ' stops parsing before the figure base is read.
            m_Eraser_Item_Add.mode = Convert.ToByte(BitConverter.ToInt32(value, nArr(buIndex, 4)))              '4바이트  28  PEN 모드  
            m_Eraser_Item_Add.figurebase = New PNFOBJ_FigureBase
            ' The figure base size comes from a fresh PNFOBJ_FigureBase, which then receives the
            ' copied bytes.
            Dim nIndex As Integer = m_Eraser_Item_Add.figurebase.TotalSize
            Dim bytebuf As Byte()
            bytebuf = New Byte(nIndex - 1) {}
            System.Buffer.BlockCopy(value, nArr(buIndex, 4), bytebuf, 0, nIndex)
            m_Eraser_Item_Add.figurebase.SetByte(bytebuf)

            Dim iItemSize As Integer
            Dim figpen As New PNFOBJ_Pen
            iItemSize = figpen.TotalSize
            bytebuf = New Byte((iItemSize) - 1) {}
            ' Appends pens to whatever the list already holds, and the list starts empty on the
            ' Byte() constructor. A pointCnt of zero or less reads no pens.
            For i = 0 To m_Eraser_Item_Add.pointCnt - 1
                If i = 0 Then
                    System.Buffer.BlockCopy(value,             nArr(buIndex, nIndex),         bytebuf,          0,           iItemSize)
                Else
                    System.Buffer.BlockCopy(value,             nArr(buIndex, iItemSize),         bytebuf,          0,           iItemSize)
                End If
                m_EraserPoints.Add(New PNFOBJ_Pen(bytebuf))
                Array.Clear(bytebuf, 0, iItemSize)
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
            Dim pen As New PNFOBJ_Pen
            ' The size is 16 + F + n * P for a figure base of F bytes and n pens of P bytes, so F
            ' = 40, n = 3 and P = 20 give 116.
            Return 16 + m_Eraser_Item_Add.figurebase.TotalSize() + m_EraserPoints.Count * pen.TotalSize
        End Get
    End Property

    Public WriteOnly Property SetAddIndex() As Integer
        Set(ByVal value As Integer)
            m_Eraser_Item_Add.addIndex = value
        End Set
    End Property

    Public ReadOnly Property GetAddIndex() As Integer
        Get
            Return m_Eraser_Item_Add.addIndex
        End Get
    End Property

    Public WriteOnly Property SetPointCount() As Integer
        Set(ByVal value As Integer)
            m_Eraser_Item_Add.pointCnt = value
        End Set
    End Property

    Public ReadOnly Property GetPointCount() As Integer
        Get
            Return m_Eraser_Item_Add.pointCnt
        End Get
    End Property

    Public WriteOnly Property SetObjectId() As UInt32
        Set(ByVal value As UInt32)
            m_Eraser_Item_Add.objId = value
        End Set
    End Property

    Public ReadOnly Property GetObjectId() As UInt32
        Get
            Return m_Eraser_Item_Add.objId
        End Get
    End Property

    Public WriteOnly Property SetMode() As Integer
        Set(ByVal value As Integer)
            ' Stores what SetModeType returns for the value, and GetMode maps it back through
            ' GetModeType.
            m_Eraser_Item_Add.mode = SetModeType(value)
        End Set
    End Property

    Public ReadOnly Property GetMode() As Integer
        Get
            ' CByte throws OverflowException if the stored mode lies outside 0 to 255.
            Return GetModeType(CByte(m_Eraser_Item_Add.mode))
        End Get
    End Property

    Public WriteOnly Property SetFigureBase() As PNFOBJ_FigureBase
        Set(ByVal value As PNFOBJ_FigureBase)
            m_Eraser_Item_Add.figurebase = value
        End Set
    End Property

    Public ReadOnly Property GetFigureBase() As PNFOBJ_FigureBase
        Get
            Return m_Eraser_Item_Add.figurebase
        End Get
    End Property

    Public WriteOnly Property SetEraserPoint() As PNFOBJ_Pen
        Set(ByVal value As PNFOBJ_Pen)
            ' Adds to the list only and leaves pointCnt unchanged, so SetPointCount must also be
            ' set before packing.
            m_EraserPoints.Add(value)
        End Set
    End Property

    Default Public ReadOnly Property GetFigurePoint(ByVal nIndex As Integer) As PNFOBJ_Pen
        Get
            ' An index out of range throws from the list indexer.
            Return m_EraserPoints(nIndex)
        End Get
    End Property

End Class
