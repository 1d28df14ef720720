Option Strict Off

''' <summary>
''' One received document object: its header and the object bytes after it. Each Get reads the
''' object as the named kind once and keeps it, so changes made through it stay.
''' </summary>
Public Class FigureMDI
    Private m_Header As PNFMSG_DocHeader
    ''' <summary>
    ''' These are the object bytes after the header, copied in the constructor, so later changes to
    ''' the caller's docData do not reach them.
    ''' </summary>
    Private m_Data As Byte()
    ''' <summary>
    ''' This holds a single parsed object, whichever kind was asked for last. Asking for another
    ''' kind replaces it, so GetText, then GetFile, then GetText again builds a fresh
    ''' PNFOBJ_TextSelect from m_Data without the first one's changes.
    ''' </summary>
    Private m_Obj As Object

    Public ReadOnly Property GetHeader() As PNFMSG_DocHeader
        Get
            Return m_Header
        End Get
    End Property

    Private Function GetObject(Of T)(ByVal make As Func(Of T)) As T
        ' A Nothing cache fails the TypeOf test, so the first call always builds. A cached object
        ' of a type derived from T passes and is returned as it is.
        If Not TypeOf m_Obj Is T Then m_Obj = make()
        Return CType(m_Obj, T)
    End Function

    Public ReadOnly Property GetActionBase() As PNFOBJ_ActionBase
        Get
            Return GetObject(Function() New PNFOBJ_ActionBase(m_Data))
        End Get
    End Property
    Public ReadOnly Property GetText() As PNFOBJ_TextSelect
        Get
            Return GetObject(Function() New PNFOBJ_TextSelect(m_Data))
        End Get
    End Property
    Public ReadOnly Property GetSelect() As PNFOBJ_PenSelect
        Get
            Return GetObject(Function() New PNFOBJ_PenSelect(m_Data))
        End Get
    End Property
    Public ReadOnly Property GetFile() As PNFOBJ_File
        Get
            Return GetObject(Function() New PNFOBJ_File(m_Data))
        End Get
    End Property
    Public ReadOnly Property GetAudio() As PNFOBJ_File
        Get
            ' GetAudio shares GetFile's cached PNFOBJ_File, so both return the same instance.
            Return GetFile
        End Get
    End Property
    Public ReadOnly Property GetBase() As PNFOBJ_FigureBase
        Get
            Return GetObject(Function() New PNFOBJ_FigureBase(m_Data))
        End Get
    End Property
    Public ReadOnly Property GetEraserAdd() As PNFOBJ_Eraser_Item_Add
        Get
            Return GetObject(Function() New PNFOBJ_Eraser_Item_Add(m_Data))
        End Get
    End Property
    Public ReadOnly Property GetEraserChange() As PNFOBJ_Eraser_Item_Change
        Get
            Return GetObject(Function() New PNFOBJ_Eraser_Item_Change(m_Data))
        End Get
    End Property
    Public ReadOnly Property GetEraserStroke() As PNFOBJ_Multi
        Get
            Return GetObject(Function() New PNFOBJ_Multi(m_Data))
        End Get
    End Property
    Public ReadOnly Property GetEdit() As PNFOBJ_Edit
        Get
            Return GetObject(Function() New PNFOBJ_Edit(m_Data))
        End Get
    End Property

    ''' <summary>
    ''' The points of a move or end packet; objCmdSub gives their count.
    ''' </summary>
    Private ReadOnly Property GetPoints() As PNFOBJ_PenMov
        Get
            ' The point count is capped by the data length. With objCmdSub 10 and 100 data bytes,
            ' 100 \ 16 = 6 points are read.
            Return GetObject(Function() New PNFOBJ_PenMov(m_Data, Math.Min(CInt(m_Header.objCmdSub), m_Data.Length \ 16)))
        End Get
    End Property
    Public ReadOnly Property GetMovePoint(ByVal nIndex As Integer) As PNFOBJ_Pen
        Get
            ' Move and end points are read the same way, through PNFOBJ_PenMov's indexer on the
            ' cached object.
            Return GetPoints(nIndex)
        End Get
    End Property
    Public ReadOnly Property GetEndPoint(ByVal nIndex As Integer) As PNFOBJ_Pen
        Get
            Return GetPoints(nIndex)
        End Get
    End Property
    Public ReadOnly Property GetEndPress(ByVal nIndex As Integer) As Integer
        Get
            Return GetPoints(nIndex).GetPress
        End Get
    End Property
    ''' <summary>
    ''' As the default property, fig(i) returns the pressure of point i.
    ''' </summary>
    Default Public ReadOnly Property GetPress(ByVal nIndex As Integer) As Integer
        Get
            Return GetPoints(nIndex).GetPress
        End Get
    End Property

    ''' <summary>
    ''' docData holds the 72-byte header and the object that follows it.
    ''' </summary>
    Public Sub New(ByVal docData As Byte())
        m_Header = New PNFMSG_DocHeader(docData)
        ' A 100-byte docData with a 72-byte header leaves 28 object bytes. A docData of exactly
        ' the header length gives an empty m_Data.
        m_Data = New Byte(docData.Length - m_Header.Length - 1) {}
        Buffer.BlockCopy(docData, m_Header.Length, m_Data, 0, m_Data.Length)
    End Sub
End Class
