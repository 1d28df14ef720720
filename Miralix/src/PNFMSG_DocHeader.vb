Option Strict Off

''' <summary>
''' Header of one document object (socket command 48), 72 bytes (MSG_DocHeader), followed by
''' dtSize bytes of the object. The object type travels as the wire type (pnfBase.SetModeType);
''' GetObjType gives the program's drawing mode back.
''' </summary>
Public Class PNFMSG_DocHeader
    Private m_Header As MSG_DocHeader

    Public ReadOnly Property Length() As Integer
        Get
            Return 72
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Integer
        Get
            ' Length of the packet on the wire, header plus object; a header with dtSize 16 gives
            ' 72 + 16 = 88.
            Return Length + CInt(m_Header.dtSize)
        End Get
    End Property

    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return StructureToArray()
        End Get
    End Property

    Public Property Seqment() As UInteger
        Get
            Return m_Header.Seqment
        End Get
        Set(ByVal value As UInteger)
            m_Header.Seqment = value
        End Set
    End Property
    Public Property objSeqment() As UInteger
        Get
            Return m_Header.objSeqment
        End Get
        Set(ByVal value As UInteger)
            m_Header.objSeqment = value
        End Set
    End Property
    Public Property dtSize() As UInteger
        Get
            Return m_Header.dtSize
        End Get
        Set(ByVal value As UInteger)
            m_Header.dtSize = value
        End Set
    End Property
    Public Property pgNum() As Byte
        Get
            Return m_Header.pgNum
        End Get
        Set(ByVal value As Byte)
            m_Header.pgNum = value
        End Set
    End Property
    Public Property objCmd() As Byte
        Get
            Return m_Header.objCmd
        End Get
        Set(ByVal value As Byte)
            m_Header.objCmd = value
        End Set
    End Property
    Public Property objCmdSub() As Byte
        Get
            Return m_Header.objCmdSub
        End Get
        Set(ByVal value As Byte)
            m_Header.objCmdSub = value
        End Set
    End Property
    Public Property ChKey() As Byte
        Get
            Return m_Header.ChKey
        End Get
        Set(ByVal value As Byte)
            m_Header.ChKey = value
        End Set
    End Property
    Public Property RecvType() As Byte
        Get
            Return m_Header.RecvType
        End Get
        Set(ByVal value As Byte)
            m_Header.RecvType = value
        End Set
    End Property
    Public Property reserved2() As Byte
        Get
            Return m_Header.reserved2
        End Get
        Set(ByVal value As Byte)
            m_Header.reserved2 = value
        End Set
    End Property
    Public Property timeTag() As Integer
        Get
            Return m_Header.timeTag
        End Get
        Set(ByVal value As Integer)
            m_Header.timeTag = value
        End Set
    End Property
    Public Property canvasSize() As PNFOBJ_Pos
        Get
            Return m_Header.canvasSize
        End Get
        Set(ByVal value As PNFOBJ_Pos)
            m_Header.canvasSize = value
        End Set
    End Property

    Public WriteOnly Property SetObjType() As Integer
        Set(ByVal value As Integer)
            m_Header.objType = SetModeType(value)
        End Set
    End Property
    Public ReadOnly Property GetObjType() As Integer
        Get
            Return GetModeType(m_Header.objType)
        End Get
    End Property
    Public WriteOnly Property SetObjTypeSub() As Integer
        Set(ByVal value As Integer)
            ' CByte throws OverflowException for values outside 0 to 255, so the sub type must fit
            ' in one byte.
            m_Header.objTypeSub = CByte(value)
        End Set
    End Property
    Public ReadOnly Property GetObjTypeSub() As Integer
        Get
            Return m_Header.objTypeSub
        End Get
    End Property
    Public ReadOnly Property GetPageNumber() As Integer
        Get
            Return m_Header.pgNum
        End Get
    End Property

    Public WriteOnly Property SetUserId() As String
        Set(ByVal value As String)
            ' A fresh 40-byte zero array is allocated first, so a shorter ID is padded with zeros
            ' that GetUserId trims; an ID longer than 40 UTF-8 bytes makes CopyTo throw.
            ReDim m_Header.usrId(39)
            System.Text.Encoding.UTF8.GetBytes(value).CopyTo(m_Header.usrId, 0)
        End Set
    End Property
    Public ReadOnly Property GetUserId() As String
        Get
            ' Strips the zero padding left by SetUserId or carried in the received bytes.
            Return System.Text.Encoding.UTF8.GetString(m_Header.usrId).TrimEnd(ChrW(0))
        End Get
    End Property

    Public Sub New()
        ' usrId is sized here so StructureToArray can copy 40 bytes even when SetUserId is never
        ' called; the ID then goes out as zeros.
        ReDim m_Header.usrId(39)
    End Sub

    ''' <summary>
    ''' Reads the first 72 bytes of a received document packet.
    ''' </summary>
    Public Sub New(ByVal base As Byte())
        Dim idx As Integer = -1
        ' Scratch buffer for the 8-byte canvas size; PNFOBJ_Pos reads its two Int32 values at
        ' construction and keeps nothing of the array.
        Dim buf(7) As Byte
        ReDim m_Header.usrId(39)
        ' Layout, with idx landing on each offset: Seqment 0, objSeqment 4, dtSize 8, pgNum 12,
        ' then one byte each for objType, objTypeSub, objCmd, objCmdSub, ChKey, RecvType and
        ' reserved2 up to 19, timeTag 20, canvasSize 24, usrId 32 to 71. BitConverter uses the
        ' machine's byte order.
        m_Header.Seqment = BitConverter.ToUInt32(base, nArr(idx, 1))
        m_Header.objSeqment = BitConverter.ToUInt32(base, nArr(idx, 4))
        ' Only the 72 header bytes are read; a base shorter than 72 bytes throws.
        m_Header.dtSize = BitConverter.ToUInt32(base, nArr(idx, 4))
        m_Header.pgNum = base(nArr(idx, 4))
        m_Header.objType = base(nArr(idx, 1))
        m_Header.objTypeSub = base(nArr(idx, 1))
        m_Header.objCmd = base(nArr(idx, 1))
        m_Header.objCmdSub = base(nArr(idx, 1))
        m_Header.ChKey = base(nArr(idx, 1))
        m_Header.RecvType = base(nArr(idx, 1))
        m_Header.reserved2 = base(nArr(idx, 1))
        m_Header.timeTag = BitConverter.ToInt32(base, nArr(idx, 1))
        Buffer.BlockCopy(base, nArr(idx, 4), buf, 0, 8)
        m_Header.canvasSize = New PNFOBJ_Pos(buf)
        ' The 40 ID bytes are copied raw; decoding and trimming happen only in GetUserId.
        Buffer.BlockCopy(base, nArr(idx, 8), m_Header.usrId, 0, 40)
    End Sub

    Public Function StructureToArray() As Byte()
        Dim data(Length - 1) As Byte
        Dim idx As Integer = -1
        ' A header built with New() has no canvasSize, so an empty PNFOBJ_Pos is put in before its
        ' bytes are copied; the header keeps that object afterwards.
        If m_Header.canvasSize Is Nothing Then m_Header.canvasSize = New PNFOBJ_Pos
        ' Writes the same offsets the byte constructor reads, so New(StructureToArray()) gives
        ' back a header with the same field values.
        BitConverter.GetBytes(m_Header.Seqment).CopyTo(data, nArr(idx, 1))
        BitConverter.GetBytes(m_Header.objSeqment).CopyTo(data, nArr(idx, 4))
        BitConverter.GetBytes(m_Header.dtSize).CopyTo(data, nArr(idx, 4))
        data(nArr(idx, 4)) = m_Header.pgNum
        data(nArr(idx, 1)) = m_Header.objType
        data(nArr(idx, 1)) = m_Header.objTypeSub
        data(nArr(idx, 1)) = m_Header.objCmd
        data(nArr(idx, 1)) = m_Header.objCmdSub
        data(nArr(idx, 1)) = m_Header.ChKey
        data(nArr(idx, 1)) = m_Header.RecvType
        data(nArr(idx, 1)) = m_Header.reserved2
        ' timeTag goes at offset 20 after reserved2 at 19, then canvasSize at 24 and usrId at 32,
        ' filling all 72 bytes.
        BitConverter.GetBytes(m_Header.timeTag).CopyTo(data, nArr(idx, 1))
        m_Header.canvasSize.GetBytes.CopyTo(data, nArr(idx, 4))
        Buffer.BlockCopy(m_Header.usrId, 0, data, nArr(idx, 8), 40)
        Return data
    End Function

    Public Sub CopyTo(ByRef _header As PNFMSG_DocHeader)
        ' The copy is rebuilt from the 72 serialized bytes, so the target shares no canvasSize or
        ' usrId array with this header; ByRef replaces the caller's variable with the new object.
        _header = New PNFMSG_DocHeader(GetBytes)
    End Sub
End Class
