' Converts fixed-layout binary messages to and from byte arrays. Most classes wrap one MSG_
' structure: a byte-array constructor or SetValue parses incoming bytes into it, and
' StructureToArray (also exposed as GetBytes) builds a new zero-filled buffer of TotalSize bytes
' for sending. Text is stored as UTF-8 in fixed zero-padded byte fields, mostly 40 bytes wide, and
' is trimmed again on reading. PNFMSG_Integration joins an 88-byte PNFMSG_SendUsr header with an
' optional PNFMSGSEND_UsrScreen payload, and the header's dtSize gives the payload length.
' PNFMSG_SendGrup appends a payload object supplied through SetUsrInfo in the same way.
Imports BizCom

''' <summary>
''' Login message of 124 bytes: usrId, grupId and grupPW at 40 bytes each, then the single bytes
''' type, dtSignal, grupState and reserved2. That is 3 × 40 + 4 = 124.
''' </summary>
Public Class PNFMSG_Login
#Region "Field Variable"

    Private m_LogIn As MSG_Login
    ''' <summary>
    ''' The user name and image path live only in memory; StructureToArray never writes them and the
    ''' byte-array constructor never sets them.
    ''' </summary>
    Private m_Username As String
    Private m_UserImg As String

#End Region

#Region "Property"

    ''' <summary>
    ''' Each read calls StructureToArray, so every read returns a new array, and later setter calls
    ''' do not change arrays already returned.
    ''' </summary>
    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return Me.StructureToArray()
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Integer
        Get
            ' Must equal the bytes StructureToArray writes: three 40-byte fields plus four single
            ' bytes.
            Return 124
        End Get
    End Property

    Public ReadOnly Property GetUserID() As String
        Get
            ' The field is zero-padded to 40 bytes, so it goes through CBizCom.TrimByte before it
            ' is returned as a string.
            Return CBizCom.TrimByte(m_LogIn.usrId)
        End Get
    End Property

    Public ReadOnly Property GetGroupID() As String
        Get
            Return CBizCom.TrimByte(m_LogIn.grupId)
        End Get
    End Property
    Public ReadOnly Property GetGroupPW() As String
        Get
            Return CBizCom.TrimByte(m_LogIn.grupPW)
        End Get
    End Property

    Public ReadOnly Property GetUserType() As Byte
        Get
            Return m_LogIn.type
        End Get
    End Property
    Public ReadOnly Property GetName() As String
        Get
            Return m_Username
        End Get
    End Property
    Public ReadOnly Property GetImgPath() As String
        Get
            Return m_UserImg
        End Get
    End Property

    Public ReadOnly Property GetDtSignal() As Byte
        Get
            Return m_LogIn.dtSignal
        End Get
    End Property

    Public ReadOnly Property GetGroupState() As Byte
        Get
            Return m_LogIn.grupState
        End Get
    End Property

    Public WriteOnly Property SetGroupID() As String
        Set(ByVal value As String)
            ' Clearing all 40 bytes first stops a shorter new group id from keeping the tail of
            ' the previous one. A value longer than 40 UTF-8 bytes makes CopyTo throw
            ' ArgumentException.
            Array.Clear(m_LogIn.grupId, 0, 40)
            System.Text.Encoding.UTF8.GetBytes(value).CopyTo(m_LogIn.grupId, 0)
        End Set
    End Property
    Public WriteOnly Property SetGroupPW() As String
        Set(ByVal value As String)
            ' Same clear-then-copy rule as SetGroupID, applied to the 40-byte password field.
            Array.Clear(m_LogIn.grupPW, 0, 40)
            System.Text.Encoding.UTF8.GetBytes(value).CopyTo(m_LogIn.grupPW, 0)
        End Set
    End Property

    Public WriteOnly Property SetUserType() As Byte
        Set(ByVal value As Byte)
            m_LogIn.type = value
        End Set
    End Property

    Public WriteOnly Property SetDtSignal() As Byte
        Set(ByVal value As Byte)
            m_LogIn.dtSignal = value
        End Set
    End Property

    Public WriteOnly Property SetGroupState() As Byte
        Set(ByVal value As Byte)
            m_LogIn.grupState = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Parses a received login buffer. Offsets come from nArr, called with the running idx and each
    ''' field's width, in the same field order StructureToArray uses, so change both together. A
    ''' buffer too short for all fields makes BlockCopy or the indexer throw.
    ''' </summary>
    Public Sub New(ByVal LogInData As Byte())
        Dim idx As Integer = -1
        ' ReDim x(39) makes 40 elements (0 to 39). The arrays must exist before BlockCopy writes
        ' into them.
        ReDim m_LogIn.usrId(39)
        ReDim m_LogIn.grupId(39)
        ReDim m_LogIn.grupPW(39)

        Buffer.BlockCopy(LogInData, nArr(idx, 1), m_LogIn.usrId, 0, 40)
        Buffer.BlockCopy(LogInData, nArr(idx, 40), m_LogIn.grupId, 0, 40)
        Buffer.BlockCopy(LogInData, nArr(idx, 40), m_LogIn.grupPW, 0, 40)

        m_LogIn.type = LogInData(nArr(idx, 40))
        m_LogIn.dtSignal = LogInData(nArr(idx, 1))
        m_LogIn.grupState = LogInData(nArr(idx, 1))
        m_LogIn.reserved2 = LogInData(nArr(idx, 1))
    End Sub
    ' for user type
    Public Sub New(ByVal PNFUsrType As Byte, ByVal sUsrName As String, ByVal sImg As String)
        ' Only the type and display fields are set; the id, group and password arrays stay all
        ' zero, so GetBytes sends them empty.
        ReDim m_LogIn.usrId(39)
        ReDim m_LogIn.grupId(39)
        ReDim m_LogIn.grupPW(39)
        m_LogIn.type = PNFUsrType
        m_Username = sUsrName
        m_UserImg = sImg
    End Sub
    ' for LogIn
    Public Sub New(ByVal sId As String, ByVal sGroup As String, ByVal PNFUsrType As Byte, ByVal PNFDtSignal As Byte, ByVal sName As String)
        ReDim m_LogIn.usrId(39)
        ReDim m_LogIn.grupId(39)
        ReDim m_LogIn.grupPW(39)

        ' The arrays were just allocated, so any bytes after the encoded text stay zero as
        ' padding. grupPW is left all zero. Text over 40 UTF-8 bytes makes CopyTo throw.
        System.Text.Encoding.UTF8.GetBytes(sId).CopyTo(m_LogIn.usrId, 0)
        System.Text.Encoding.UTF8.GetBytes(sGroup).CopyTo(m_LogIn.grupId, 0)
        m_LogIn.type = PNFUsrType
        m_LogIn.dtSignal = PNFDtSignal
        m_Username = sName
    End Sub
    ' for LogIn 2
    Public Sub New(ByVal sId As String, ByVal sGroup As String, ByVal PNFUsrType As Byte, ByVal PNFDtSignal As Byte, ByVal sName As String, ByVal sImg As String)
        ' Same as the previous constructor, plus the image path, which is kept in memory only.
        ReDim m_LogIn.usrId(39)
        ReDim m_LogIn.grupId(39)
        ReDim m_LogIn.grupPW(39)

        System.Text.Encoding.UTF8.GetBytes(sId).CopyTo(m_LogIn.usrId, 0)
        System.Text.Encoding.UTF8.GetBytes(sGroup).CopyTo(m_LogIn.grupId, 0)
        m_LogIn.type = PNFUsrType
        m_LogIn.dtSignal = PNFDtSignal
        m_Username = sName
        m_UserImg = sImg
    End Sub
    ' For sending, structure to array
    Public Function StructureToArray() As Byte()
        ' Dim data(TotalSize - 1) makes exactly TotalSize (124) zeroed bytes.
        Dim data(Me.TotalSize - 1) As Byte
        Dim idx As Integer = -1

        ' Write order and widths mirror the parsing constructor, so a buffer built here parses
        ' back to the same fields.
        Buffer.BlockCopy(m_LogIn.usrId, 0, data, nArr(idx, 1), 40)
        Buffer.BlockCopy(m_LogIn.grupId, 0, data, nArr(idx, 40), 40)
        Buffer.BlockCopy(m_LogIn.grupPW, 0, data, nArr(idx, 40), 40)
        data(nArr(idx, 40)) = m_LogIn.type
        data(nArr(idx, 1)) = m_LogIn.dtSignal
        data(nArr(idx, 1)) = m_LogIn.grupState
        data(nArr(idx, 1)) = m_LogIn.reserved2

        Return data
    End Function

End Class


''' <summary>
''' Eight-byte message holding two UInt32 values, startSeq then dtCount. They are written with
''' BitConverter, so they use the machine's byte order.
''' </summary>
Public Class PNFMSG_Doc
#Region "Field Variable"

    Private m_MSGDoc As MSG_Doc

#End Region

#Region "Property"

    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return Me.StructureToArray()
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Integer
        Get
            Return 8
        End Get
    End Property

    Public Property StartSeq() As UInteger
        Get
            Return m_MSGDoc.startSeq
        End Get
        Set(ByVal value As UInteger)
            m_MSGDoc.startSeq = value
        End Set
    End Property
    Public Property DataCount() As UInteger
        Get
            Return m_MSGDoc.dtCount
        End Get
        Set(ByVal value As UInteger)
            m_MSGDoc.dtCount = value
        End Set
    End Property

    ''' <summary>
    ''' Reads startSeq and then dtCount with offsets from nArr. The input needs at least 8 bytes, or
    ''' BitConverter.ToUInt32 throws ArgumentException.
    ''' </summary>
    Public WriteOnly Property SetValue() As Byte()
        Set(ByVal value As Byte())
            Dim idx As Integer = -1

            m_MSGDoc.startSeq = BitConverter.ToUInt32(value, nArr(idx, 1))
            m_MSGDoc.dtCount = BitConverter.ToUInt32(value, nArr(idx, 4))
        End Set
    End Property
#End Region

    Public Sub New()
    End Sub
    ' For sending, structure to array
    Public Function StructureToArray() As Byte()
        Dim data(Me.TotalSize - 1) As Byte
        Dim idx As Integer = -1

        ' Uses the same nArr widths (1, then 4) as SetValue so the two stay symmetric.
        BitConverter.GetBytes(m_MSGDoc.startSeq).CopyTo(data, nArr(idx, 1))
        BitConverter.GetBytes(m_MSGDoc.dtCount).CopyTo(data, nArr(idx, 4))

        Return data
    End Function
End Class

''' <summary>
''' 84-byte notice: grupId at 0, usrId at 40 and seq at 80, all at fixed literal offsets (40 + 40 +
''' 4 = 84).
''' </summary>
Public Class PNFMSG_NotiNewDoc
#Region "Field Variable"
    Private m_NoticeDoc As MSG_NotiNewDoc
#End Region
#Region "Property"
    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return Me.StructureToArray()
        End Get
    End Property
    Public ReadOnly Property TotalSize() As Integer
        Get
            Return 84
        End Get
    End Property

    Public Property SeqCount() As UInteger
        Get
            Return m_NoticeDoc.seq
        End Get
        Set(ByVal value As UInteger)
            m_NoticeDoc.seq = value
        End Set
    End Property

    Public WriteOnly Property SetValue() As Byte()
        Set(ByVal value As Byte())
            ' The input must hold at least 84 bytes, because seq is read from offset 80 to 83.
            m_NoticeDoc.seq = BitConverter.ToUInt32(value, 80)
            Buffer.BlockCopy(value, 0, m_NoticeDoc.grupId, 0, 40)
            Buffer.BlockCopy(value, 40, m_NoticeDoc.usrId, 0, 40)
        End Set
    End Property
#End Region
#Region "Function"
    Public Sub New()
        ' ReDim(40) makes 41 elements, and SetValue and StructureToArray use only the first 40.
        ReDim m_NoticeDoc.grupId(40)
        ReDim m_NoticeDoc.usrId(40)
    End Sub
    ' for received new document
    Public Sub New(ByVal notiDoc As Byte())
        ReDim m_NoticeDoc.grupId(40)
        ReDim m_NoticeDoc.usrId(40)
        ' Runs after the arrays are allocated, because BlockCopy into a Nothing array throws.
        SetValue = notiDoc
    End Sub
    ' For sending, structure to array
    Public Function StructureToArray() As Byte()
        Dim data(Me.TotalSize - 1) As Byte
        Buffer.BlockCopy(m_NoticeDoc.grupId, 0, data, 0, 40)
        Buffer.BlockCopy(m_NoticeDoc.usrId, 0, data, 40, 40)
        BitConverter.GetBytes(m_NoticeDoc.seq).CopyTo(data, 80)
        Return data
    End Function
#End Region
End Class

''' <summary>
''' 16-byte request: startSeq at 0, dtCount at 4, and docReqType widened to two bytes at 8. Bytes 10
''' to 15 stay zero. No constructor parses bytes.
''' </summary>
Public Class PNFMSG_DocReq
#Region "Field Variable"
    Private m_DocReq As MSG_DocReq
#End Region
#Region "Property"
    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return Me.StructureToArray()
        End Get
    End Property
    Public ReadOnly Property TotalSize() As Integer
        Get
            Return 16
        End Get
    End Property
    Public ReadOnly Property GetSeq() As UInteger
        Get
            Return m_DocReq.startSeq
        End Get
    End Property
    Public ReadOnly Property GetDtCount() As UInteger
        Get
            Return m_DocReq.dtCount
        End Get
    End Property
    Public ReadOnly Property GetDocReqType() As Byte
        Get
            Return m_DocReq.docReqType
        End Get
    End Property

    Public WriteOnly Property SetSeq() As UInteger
        Set(ByVal value As UInteger)
            m_DocReq.startSeq = value
        End Set
    End Property
    Public WriteOnly Property SetDtCount() As UInteger
        Set(ByVal value As UInteger)
            m_DocReq.dtCount = value
        End Set
    End Property
    Public WriteOnly Property SetDocReqType() As Byte
        Set(ByVal value As Byte)
            m_DocReq.docReqType = value
        End Set
    End Property
#End Region
#Region "Function"
    Public Sub New()

    End Sub

    ' for new document
    Public Sub New(ByVal start As UInteger, ByVal nCount As UInteger)
        ' docReqType is left at 0 unless SetDocReqType is called before serializing.
        m_DocReq.startSeq = start
        m_DocReq.dtCount = nCount
    End Sub

    ' For sending, structure to array
    Public Function StructureToArray() As Byte()
        Dim data(Me.TotalSize - 1) As Byte
        Dim idx As Integer = -1

        BitConverter.GetBytes(m_DocReq.startSeq).CopyTo(data, 0)
        BitConverter.GetBytes(m_DocReq.dtCount).CopyTo(data, 4)
        ' CType to Short makes BitConverter emit two bytes (8 and 9) for the one-byte type. For
        ' example, type 3 gives 03 00 on a little-endian machine.
        BitConverter.GetBytes(CType(m_DocReq.docReqType, Short)).CopyTo(data, 8)
        Return data
    End Function
#End Region
End Class

''' <summary>
''' Eight-byte acknowledgement whose first four bytes carry recvSeq; the remaining four are always
''' written as zero.
''' </summary>
Public Class PNFMSG_DocAck
#Region "Field Variable"
    Private m_DocReq As MSG_DocAck
#End Region
#Region "Property"
    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return Me.StructureToArray()
        End Get
    End Property
    Public ReadOnly Property TotalSize() As Integer
        Get
            Return 8
        End Get
    End Property
    Public ReadOnly Property GetRecvSeq() As UInteger
        Get
            Return m_DocReq.recvSeq
        End Get
    End Property

    Public WriteOnly Property SetRecvSeq() As UInteger
        Set(ByVal value As UInteger)
            m_DocReq.recvSeq = value
        End Set
    End Property
#End Region
#Region "Function"
    Public Sub New()

    End Sub

    ' for new document
    Public Sub New(ByVal recvSeq As UInteger)
        m_DocReq.recvSeq = recvSeq
    End Sub
    ' for new document
    Public Sub New(ByVal recvData As Byte())
        ' Reads only the first four bytes. A shorter array makes BitConverter.ToUInt32 throw
        ' ArgumentException.
        m_DocReq.recvSeq = BitConverter.ToUInt32(recvData, 0)
    End Sub
    ' For sending, structure to array
    Public Function StructureToArray() As Byte()
        Dim data(Me.TotalSize - 1) As Byte
        Dim idx As Integer = -1

        BitConverter.GetBytes(m_DocReq.recvSeq).CopyTo(data, 0)

        Return data
    End Function
#End Region
End Class
''' <summary>
''' 84-byte message: senderId (40 bytes), grupId (40 bytes), dtSignal and three reserved bytes, so
''' 40 + 40 + 4 = 84. No constructor sets the reserved fields, so they serialize as 0.
''' </summary>
Public Class PNFMSG_DocResetOrRecv
#Region "Field Variable"

    Private m_DocResetOrRecv As MSG_DocResetOrRecv

#End Region

#Region "Property"
    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return Me.StructureToArray()
        End Get
    End Property
    Public ReadOnly Property TotalSize() As Integer
        Get
            Return 84
        End Get
    End Property
    Public ReadOnly Property GetSenderID() As String
        Get
            Return CBizCom.TrimByte(m_DocResetOrRecv.senderId)
        End Get
    End Property

    Public ReadOnly Property GetGroupID() As String
        Get
            Return CBizCom.TrimByte(m_DocResetOrRecv.grupId)
        End Get
    End Property
    Public ReadOnly Property GetDtSignal() As Byte
        Get
            Return m_DocResetOrRecv.dtSignal
        End Get
    End Property

    Public WriteOnly Property SetSenderID() As String
        Set(ByVal value As String)
            ' Copies without clearing first, so a shorter value keeps any trailing bytes from an
            ' earlier sender id. Text over 40 bytes throws.
            System.Text.Encoding.UTF8.GetBytes(value).CopyTo(m_DocResetOrRecv.senderId, 0)
        End Set
    End Property
    Public WriteOnly Property SetGroupID() As String
        Set(ByVal value As String)
            System.Text.Encoding.UTF8.GetBytes(value).CopyTo(m_DocResetOrRecv.grupId, 0)
        End Set
    End Property

    Public WriteOnly Property SetDtSignal() As Byte
        Set(ByVal value As Byte)
            m_DocResetOrRecv.dtSignal = value
        End Set
    End Property

#End Region
#Region "Function"

    ''' <summary>
    ''' Parses senderId, grupId and dtSignal with nArr offsets; the reserved bytes in the input are
    ''' not read.
    ''' </summary>
    Public Sub New(ByVal LogInData As Byte())
        Dim idx As Integer = -1
        ReDim m_DocResetOrRecv.senderId(39)
        ReDim m_DocResetOrRecv.grupId(39)
        Buffer.BlockCopy(LogInData, nArr(idx, 1), m_DocResetOrRecv.senderId, 0, 40)
        Buffer.BlockCopy(LogInData, nArr(idx, 40), m_DocResetOrRecv.grupId, 0, 40)

        m_DocResetOrRecv.dtSignal = LogInData(nArr(idx, 40))
    End Sub
    Public Sub New(ByVal sId As String, ByVal sGroup As String, ByVal PNFDtSignal As Byte)
        ReDim m_DocResetOrRecv.senderId(39)
        ReDim m_DocResetOrRecv.grupId(39)
        System.Text.Encoding.UTF8.GetBytes(sId).CopyTo(m_DocResetOrRecv.senderId, 0)
        System.Text.Encoding.UTF8.GetBytes(sGroup).CopyTo(m_DocResetOrRecv.grupId, 0)
        m_DocResetOrRecv.dtSignal = PNFDtSignal
    End Sub
    ' For sending, structure to array
    Public Function StructureToArray() As Byte()
        Dim data(Me.TotalSize - 1) As Byte
        Dim idx As Integer = -1

        ' Follows the parse order, then adds the three reserved bytes after dtSignal to fill the
        ' 84-byte frame.
        Buffer.BlockCopy(m_DocResetOrRecv.senderId, 0, data, nArr(idx, 1), 40)
        Buffer.BlockCopy(m_DocResetOrRecv.grupId, 0, data, nArr(idx, 40), 40)

        data(nArr(idx, 40)) = m_DocResetOrRecv.dtSignal
        data(nArr(idx, 1)) = m_DocResetOrRecv.reserved1
        data(nArr(idx, 1)) = m_DocResetOrRecv.reserved2
        data(nArr(idx, 1)) = m_DocResetOrRecv.reserved3

        Return data
    End Function


#End Region


End Class

''' <summary>
''' 48-byte message: a 40-byte trgId followed by eight single bytes: usrType, nextAction and
''' reserved2 to reserved7.
''' </summary>
Public Class PNFMSG_UsrType
#Region "Field Variable"

    Private m_usrType As MSG_UsrType

#End Region

#Region "Property"
    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return Me.StructureToArray()
        End Get
    End Property

    Public ReadOnly Property GetTargetID() As String
        Get
            Dim s As String = System.Text.Encoding.UTF8.GetString(m_usrType.trgId)
            ' UTF-8 decoding keeps the zero padding as NUL characters, so trailing NULs are
            ' trimmed off.
            Return s.TrimEnd(New Char(0) {ChrW(0)})
        End Get
    End Property
    Public ReadOnly Property GetUserType() As Byte
        Get
            Return m_usrType.usrType
        End Get
    End Property

    Public ReadOnly Property GetNextAction() As Byte
        Get
            Return m_usrType.nextAction
        End Get
    End Property

    Public WriteOnly Property SetNextAction() As Byte
        Set(ByVal value As Byte)
            m_usrType.nextAction = value
        End Set
    End Property
    Public ReadOnly Property TotalSize() As Integer
        Get
            ' 40 + 8 = 48, matching the nine writes in StructureToArray.
            Return 48
        End Get
    End Property

    Public WriteOnly Property SetTargetID() As String
        Set(ByVal value As String)
            System.Text.Encoding.UTF8.GetBytes(value).CopyTo(m_usrType.trgId, 0)
        End Set
    End Property

    ''' <summary>
    ''' Reads only trgId, usrType and nextAction. The reserved fields are not parsed, so they keep
    ''' the constructor values.
    ''' </summary>
    Public WriteOnly Property SetValue() As Byte()
        Set(ByVal value As Byte())
            Dim idx As Integer = -1
            Buffer.BlockCopy(value, nArr(idx, 1), m_usrType.trgId, 0, 40)
            m_usrType.usrType = value(nArr(idx, 40))
            m_usrType.nextAction = value(nArr(idx, 1))
        End Set
    End Property

#End Region

#Region "Function"
    Public Sub New()
        ReDim m_usrType.trgId(39)
        ' Each constructor assigns the same reserved values, so the serialized bytes do not depend
        ' on which constructor was used.
        m_usrType.nextAction = 1
        m_usrType.reserved2 = 2
        m_usrType.reserved3 = 3
        m_usrType.reserved4 = 3
        m_usrType.reserved5 = 3
        m_usrType.reserved6 = 3
        m_usrType.reserved7 = 3
    End Sub
    Public Sub New(ByVal _typeData As Byte())
        ReDim m_usrType.trgId(39)
        m_usrType.nextAction = 1
        m_usrType.reserved2 = 2
        m_usrType.reserved3 = 3
        m_usrType.reserved4 = 3
        m_usrType.reserved5 = 3
        m_usrType.reserved6 = 3
        m_usrType.reserved7 = 3
        ' Defaults are set first; SetValue then overwrites nextAction with the received byte.
        SetValue = _typeData
    End Sub
    Public Sub New(ByVal _trgId As String, ByVal _trgtype As Byte, ByVal _nextAct As Byte)
        ReDim m_usrType.trgId(39)
        ' Must follow the ReDim, because SetTargetID copies into the existing 40-byte array.
        SetTargetID = _trgId
        m_usrType.usrType = _trgtype
        m_usrType.nextAction = _nextAct
        m_usrType.reserved2 = 2
        m_usrType.reserved3 = 3
        m_usrType.reserved4 = 3
        m_usrType.reserved5 = 3
        m_usrType.reserved6 = 3
        m_usrType.reserved7 = 3
    End Sub
    ' For sending, structure to array
    Public Function StructureToArray() As Byte()
        Dim data(Me.TotalSize - 1) As Byte
        Dim idx As Integer = -1

        Buffer.BlockCopy(m_usrType.trgId, 0, data, nArr(idx, 1), 40)
        data(nArr(idx, 40)) = m_usrType.usrType
        data(nArr(idx, 1)) = m_usrType.nextAction
        data(nArr(idx, 1)) = m_usrType.reserved2
        data(nArr(idx, 1)) = m_usrType.reserved3
        data(nArr(idx, 1)) = m_usrType.reserved4
        data(nArr(idx, 1)) = m_usrType.reserved5
        data(nArr(idx, 1)) = m_usrType.reserved6
        data(nArr(idx, 1)) = m_usrType.reserved7

        Return data
    End Function

#End Region

End Class

''' <summary>
''' Holds an image path and a target id in memory only; it has no byte form.
''' </summary>
Public Class PNFMSG_SendImage
#Region "Field Variable"
    Private m_ImagePath As String
    Private m_targetID As String
#End Region
#Region "Property"
    Public ReadOnly Property GetImgPath() As String
        Get
            Return m_ImagePath
        End Get
    End Property
    Public ReadOnly Property GetTargetId() As String
        Get
            Return m_targetID
        End Get
    End Property
#End Region

    Public Sub New(ByVal imgPath As String, ByVal trgid As String)
        m_ImagePath = imgPath
        m_targetID = trgid
    End Sub
End Class

''' <summary>
''' Combines a PNFMSG_SendUsr header with a PNFMSGSEND_UsrScreen payload. On the wire the 88-byte
''' header is followed by dtSize payload bytes.
''' </summary>
Public Class PNFMSG_Integration
#Region "Field Variable"

    Private m_Header As PNFMSG_SendUsr
    Private m_Tail As PNFMSGSEND_UsrScreen
#End Region

#Region "Property"
    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return CType(Me.StructureToArray, Byte())
        End Get
    End Property
    Public ReadOnly Property TotalSize() As Integer
        Get
            ' The header's TotalSize is its 88 bytes plus dtSize, so it already covers the
            ' payload.
            Return m_Header.TotalSize
        End Get
    End Property
    Public ReadOnly Property GetHeader() As PNFMSG_SendUsr
        Get
            Return m_Header
        End Get
    End Property
    Public ReadOnly Property GetTail() As PNFMSGSEND_UsrScreen
        Get
            ' Cmd is a Byte, so this returns Nothing only when Cmd is 0.
            If m_Header.Cmd <= 0 Then Return Nothing
            Return m_Tail
        End Get
    End Property

    Public WriteOnly Property SetValue() As Byte()
        Set(ByVal value As Byte())
            ' Passes only the first 88 bytes to the header. A message shorter than 88 bytes makes
            ' BlockCopy throw ArgumentException.
            Dim tempData(m_Header.Length - 1) As Byte
            Buffer.BlockCopy(value, 0, tempData, 0, m_Header.Length)
            m_Header.SetValue = tempData

            If m_Header.dtSize > 0 Then
                ' Example: a 100-byte message with dtSize 12 passes, because 12 ≤ 128 and 12 ≤ 100
                ' − 88. With dtSize 50 it throws, because only 12 bytes follow the header.
                If m_Header.dtSize > CUInt(m_Tail.TotalSize) OrElse m_Header.dtSize > CUInt(value.Length - m_Header.Length) Then
                    Throw New ArgumentOutOfRangeException("value", "Message data size is out of range.")
                End If
                ' Copies exactly dtSize bytes after the header into the tail, which writes them to
                ' the front of its 128-byte name field.
                ReDim tempData(m_Header.dtSize - 1)
                Buffer.BlockCopy(value, m_Header.Length, tempData, 0, CInt(m_Header.dtSize))
                m_Tail.SetValue = tempData
            End If
        End Set
    End Property

    Public Property Cmd() As Byte
        Get
            Return m_Header.Cmd
        End Get
        Set(ByVal value As Byte)
            m_Header.Cmd = value
        End Set
    End Property

#End Region

    Sub New()
        m_Header = New PNFMSG_SendUsr
        m_Tail = New PNFMSGSEND_UsrScreen
    End Sub

    Sub New(ByVal _msg As Byte())
        m_Header = New PNFMSG_SendUsr
        m_Tail = New PNFMSGSEND_UsrScreen
        SetValue = _msg
    End Sub


    ''' <summary>
    ''' Stores the given objects themselves, not copies, so later changes to them show up in
    ''' GetBytes.
    ''' </summary>
    Sub New(ByVal _header As PNFMSG_SendUsr, ByVal _tail As PNFMSGSEND_UsrScreen)
        m_Header = _header
        m_Tail = _tail
    End Sub

    Private Function StructureToArray() As Object
        Dim data As Byte()
        Dim idx As Integer = -1

        ReDim data(Me.TotalSize - 1)

        ' Writes the 88 header bytes first. GetBytes on the header includes no payload; the
        ' payload is appended below.
        Buffer.BlockCopy(m_Header.GetBytes, 0, data, nArr(idx, 1), m_Header.Length)

        If m_Header.dtSize > 0 Then
            ' Takes the first dtSize bytes of the tail's 128-byte buffer. A dtSize above 128 makes
            ' BlockCopy throw.
            Buffer.BlockCopy(m_Tail.GetBytes, 0, data, nArr(idx, m_Header.Length), CInt(m_Header.dtSize))
        End If
        Return data
    End Function
End Class

''' <summary>
''' 88-byte header: trgId and fromId (40 bytes each), Cmd, three reserved bytes and a UInt32 dtSize
''' giving the payload length that follows.
''' </summary>
Public Class PNFMSG_SendUsr
#Region "Field Variable"
    Private m_SendUsr As MSG_SendUsr
    Private m_Response As Byte()
#End Region

#Region "Property"
    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return Me.StructureToArray()
        End Get
    End Property

    Public ReadOnly Property GetTargetID() As String
        Get
            Dim s As String = System.Text.Encoding.UTF8.GetString(m_SendUsr.trgId)
            ' Decodes all 40 bytes and trims the NUL padding.
            Return s.TrimEnd(New Char(0) {ChrW(0)})
        End Get
    End Property

    Public ReadOnly Property GetFromID() As String
        Get
            Dim s As String = System.Text.Encoding.UTF8.GetString(m_SendUsr.fromId)
            Return s.TrimEnd(New Char(0) {ChrW(0)})
        End Get
    End Property

    Public ReadOnly Property Length() As Integer
        Get
            ' 40 + 40 + 1 + 3 + 4 = 88.
            Return 88
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Integer
        Get
            ' Header plus payload. For example, dtSize 20 gives 108.
            Return Length + m_SendUsr.dtSize
        End Get
    End Property

    Public WriteOnly Property SetTargetID() As String
        Set(ByVal value As String)
            ' Copies without clearing, so a shorter id can leave earlier bytes behind; CopyTo
            ' calls Clear first for this reason.
            System.Text.Encoding.UTF8.GetBytes(value).CopyTo(m_SendUsr.trgId, 0)
        End Set
    End Property
    Public WriteOnly Property SetFromID() As String
        Set(ByVal value As String)
            System.Text.Encoding.UTF8.GetBytes(value).CopyTo(m_SendUsr.fromId, 0)
        End Set
    End Property
    Public Property Cmd() As Byte
        Get
            Return m_SendUsr.Cmd
        End Get
        Set(ByVal value As Byte)
            m_SendUsr.Cmd = value
        End Set
    End Property
    Public Property dtSize() As UInt32
        Get
            Return m_SendUsr.dtSize
        End Get
        Set(ByVal value As UInt32)
            m_SendUsr.dtSize = value
        End Set
    End Property
    ''' <summary>
    ''' Parses the fields in the same order and widths StructureToArray writes, ending with the
    ''' four-byte dtSize.
    ''' </summary>
    Public WriteOnly Property SetValue() As Byte()
        Set(ByVal value As Byte())
            Dim idx As Integer = -1
            Buffer.BlockCopy(value, nArr(idx, 1), m_SendUsr.trgId, 0, 40)
            Buffer.BlockCopy(value, nArr(idx, 40), m_SendUsr.fromId, 0, 40)

            m_SendUsr.Cmd = value(nArr(idx, 40))
            m_SendUsr.reserved1 = value(nArr(idx, 1))
            m_SendUsr.reserved2 = value(nArr(idx, 1))
            m_SendUsr.reserved3 = value(nArr(idx, 1))

            m_SendUsr.dtSize = (BitConverter.ToUInt32(value, nArr(idx, 1)))
        End Set
    End Property
#End Region

    Public Sub New()
        ReDim m_SendUsr.trgId(39)
        ReDim m_SendUsr.fromId(39)
    End Sub
    Public Sub New(ByVal _SendUsr As Byte(), Optional ByVal _size As UInt32 = 0)
        ReDim m_SendUsr.trgId(39)
        ReDim m_SendUsr.fromId(39)
        SetValue = _SendUsr
        ' A nonzero _size overrides the dtSize read from the bytes; 0 keeps the parsed value.
        If _size <> 0 Then dtSize = _size
    End Sub

    ' For sending, structure to array
    Public Function StructureToArray() As Byte()
        ' Sized by Length, not TotalSize, so only the 88 header bytes are produced and callers
        ' append any payload.
        Dim data(Me.Length - 1) As Byte
        Dim idx As Integer = -1
        Buffer.BlockCopy(m_SendUsr.trgId, 0, data, nArr(idx, 1), 40)
        Buffer.BlockCopy(m_SendUsr.fromId, 0, data, nArr(idx, 40), 40)
        data(nArr(idx, 40)) = m_SendUsr.Cmd
        data(nArr(idx, 1)) = m_SendUsr.reserved1
        data(nArr(idx, 1)) = m_SendUsr.reserved2
        data(nArr(idx, 1)) = m_SendUsr.reserved3
        BitConverter.GetBytes(m_SendUsr.dtSize).CopyTo(data, nArr(idx, 1))

        Return data
    End Function
    ''' <summary>
    ''' New zero arrays replace the ids. The reserved bytes are not reset.
    ''' </summary>
    Public Sub Clear()
        ReDim m_SendUsr.trgId(39)
        ReDim m_SendUsr.fromId(39)
        m_SendUsr.Cmd = 0
        m_SendUsr.dtSize = 0
    End Sub

    Public Sub CopyTo(ByRef _header As PNFMSG_SendUsr)
        ' Clear runs first so the shorter-id leftovers described above cannot occur. The ids are
        ' copied by decoding and re-encoding them.
        _header.Clear()
        _header.SetTargetID = GetTargetID
        _header.SetFromID = GetFromID
        _header.Cmd = Cmd
        _header.dtSize = dtSize
    End Sub
    ''' <summary>
    ''' Swaps target and sender ids. temp keeps the old trgId array while trgId is reallocated and
    ''' filled from fromId, then fromId is reallocated and filled from temp.
    ''' </summary>
    Public Sub ReverseUsr()
        Dim temp As Byte()
        temp = m_SendUsr.trgId
        ReDim m_SendUsr.trgId(39)
        m_SendUsr.fromId.CopyTo(m_SendUsr.trgId, 0)
        ReDim m_SendUsr.fromId(39)
        temp.CopyTo(m_SendUsr.fromId, 0)
    End Sub
End Class

''' <summary>
''' Group header with the same 88-byte layout as PNFMSG_SendUsr, but StructureToArray appends the
''' payload object's bytes itself.
''' </summary>
Public Class PNFMSG_SendGrup
#Region "Field Variable"
    Private m_SendUsr As MSG_SendGrup
    Private m_UsrInfo As Object
#End Region

#Region "Property"
    Public ReadOnly Property GetBytes() As Byte()
        Get
            Return Me.StructureToArray()
        End Get
    End Property

    Public ReadOnly Property GetTargetGroup() As String
        Get
            Dim s As String = System.Text.Encoding.UTF8.GetString(m_SendUsr.trgGrupId)
            Return s.TrimEnd(New Char(0) {ChrW(0)})
        End Get
    End Property

    Public ReadOnly Property GetSenderID() As String
        Get
            Dim s As String = System.Text.Encoding.UTF8.GetString(m_SendUsr.senderId)
            Return s.TrimEnd(New Char(0) {ChrW(0)})
        End Get
    End Property
    Public ReadOnly Property GetCmd() As Byte
        Get
            Return m_SendUsr.Cmd
        End Get
    End Property

    Public ReadOnly Property Length() As Integer
        Get
            Return 88
        End Get
    End Property

    Public ReadOnly Property TotalSize() As Integer
        Get
            Return Length + m_SendUsr.dtSize
        End Get
    End Property

    ''' <summary>
    ''' Late-bound: the object must expose TotalSize and GetBytes members, or a
    ''' MissingMemberException is thrown at run time. dtSize is taken from its TotalSize.
    ''' </summary>
    Public WriteOnly Property SetUsrInfo() As Object
        Set(ByVal value As Object)
            m_UsrInfo = value
            dtSize = CType(m_UsrInfo.TotalSize, UInteger)
        End Set
    End Property
    Public WriteOnly Property SetTargetGroup() As String
        Set(ByVal value As String)
            System.Text.Encoding.UTF8.GetBytes(value).CopyTo(m_SendUsr.trgGrupId, 0)
        End Set
    End Property

    Public WriteOnly Property SetSenderID() As String
        Set(ByVal value As String)
            System.Text.Encoding.UTF8.GetBytes(value).CopyTo(m_SendUsr.senderId, 0)
        End Set
    End Property

    Public Property Cmd() As Byte
        Get
            Return m_SendUsr.Cmd
        End Get
        Set(ByVal value As Byte)
            m_SendUsr.Cmd = value
        End Set
    End Property

    Public Property dtSize() As UInt32
        Get
            Return m_SendUsr.dtSize
        End Get
        Set(ByVal value As UInt32)
            m_SendUsr.dtSize = value
        End Set
    End Property

    Public WriteOnly Property SetValue() As Byte()
        Set(ByVal value As Byte())
            Dim idx As Integer = -1
            Buffer.BlockCopy(value, nArr(idx, 1), m_SendUsr.trgGrupId, 0, 40)
            Buffer.BlockCopy(value, nArr(idx, 40), m_SendUsr.senderId, 0, 40)

            m_SendUsr.Cmd = value(nArr(idx, 40))
            m_SendUsr.reserved1 = value(nArr(idx, 1))
            m_SendUsr.reserved2 = value(nArr(idx, 1))
            m_SendUsr.reserved3 = value(nArr(idx, 1))

            m_SendUsr.dtSize = (BitConverter.ToUInt32(value, nArr(idx, 1)))
        End Set
    End Property
#End Region

    Public Sub New()
        ReDim m_SendUsr.trgGrupId(39)
        ReDim m_SendUsr.senderId(39)
        dtSize = 0
    End Sub
    Public Sub New(ByVal _SendUsr As Byte())
        ReDim m_SendUsr.trgGrupId(39)
        ReDim m_SendUsr.senderId(39)
        SetValue = _SendUsr
        ' dtSize is reset to 0 after parsing, so a header built from bytes serializes with no
        ' payload until SetUsrInfo is called.
        dtSize = 0
    End Sub

    ' For sending, structure to array
    Public Function StructureToArray() As Byte()
        ' TotalSize includes dtSize, so this buffer holds both the header and the payload.
        Dim data(Me.TotalSize - 1) As Byte
        Dim idx As Integer = -1
        Buffer.BlockCopy(m_SendUsr.trgGrupId, 0, data, nArr(idx, 1), 40)
        Buffer.BlockCopy(m_SendUsr.senderId, 0, data, nArr(idx, 40), 40)
        data(nArr(idx, 40)) = m_SendUsr.Cmd
        data(nArr(idx, 1)) = m_SendUsr.reserved1
        data(nArr(idx, 1)) = m_SendUsr.reserved2
        data(nArr(idx, 1)) = m_SendUsr.reserved3
        BitConverter.GetBytes(m_SendUsr.dtSize).CopyTo(data, nArr(idx, 1))

        If m_SendUsr.dtSize > 0 Then
            ' Copies dtSize bytes of the payload object's GetBytes after the four dtSize bytes;
            ' the payload must supply at least that many.
            Buffer.BlockCopy(m_UsrInfo.GetBytes, 0, data, nArr(idx, 4), CInt(dtSize))
        End If

        Return data
    End Function

    Public Sub Clear()
        ReDim m_SendUsr.trgGrupId(39)
        ReDim m_SendUsr.senderId(39)
        m_SendUsr.Cmd = 0
        m_SendUsr.dtSize = 0
    End Sub

    Public Sub CopyTo(ByRef _header As PNFMSG_SendGrup)
        _header.Clear()
        _header.SetTargetGroup = GetTargetGroup
        _header.SetSenderID = GetSenderID
        _header.Cmd = Cmd
        _header.dtSize = dtSize
    End Sub
End Class

''' <summary>
''' Payload holding a URL as UTF-8 in a 128-byte zero-padded field.
''' </summary>
Public Class PNFMSGSEND_UsrScreen
#Region "Field Variable"
    Private m_SendScreen As MSGSEND_UsrScreen

#End Region

#Region "Function & Sub"
    Public ReadOnly Property TotalSize() As Integer
        Get
            Return 128
        End Get
    End Property
    Public ReadOnly Property GetBytes() As Byte()
        Get
            ' Returns the internal array itself, so a caller that writes to it changes this
            ' instance.
            Return m_SendScreen.fileName
        End Get
    End Property
    Public ReadOnly Property GetUrl() As String
        Get
            Dim s As String = System.Text.Encoding.UTF8.GetString(m_SendScreen.fileName)
            Return s.TrimEnd(New Char(0) {ChrW(0)})
        End Get
    End Property
    Public WriteOnly Property SetUrl() As String
        Set(ByVal value As String)
            ' No clear before copying; text over 128 bytes throws.
            System.Text.Encoding.UTF8.GetBytes(value).CopyTo(m_SendScreen.fileName, 0)
        End Set
    End Property
    Public WriteOnly Property SetValue() As Byte()
        Set(ByVal value As Byte())
            ' Copies the whole input into the front of the field. More than 128 bytes makes
            ' BlockCopy throw.
            Buffer.BlockCopy(value, 0, m_SendScreen.fileName, 0, value.Length)
        End Set
    End Property
    Public Sub New()
        ReDim m_SendScreen.fileName(127)
    End Sub
    Public Sub New(ByVal _url As String)
        ReDim m_SendScreen.fileName(127)
        SetUrl = _url
    End Sub
    Public Sub New(ByVal sFile As Byte())
        ReDim m_SendScreen.fileName(127)
        SetValue = sFile
    End Sub
#End Region
End Class

''' <summary>
''' Only allocates the 40-byte trgId; no members read or write it.
''' </summary>
Public Class PNFMSG_ReqUsrSeq
    Private m_reqUsrSeq As MSG_ReqUsrSeq
    Sub New()
        ReDim m_reqUsrSeq.trgId(39)
    End Sub
End Class

''' <summary>
''' Same as PNFMSG_ReqUsrSeq, but for the MSG_UsrSeq structure.
''' </summary>
Public Class PNFMSG_UsrSeq
    Private m_reqUsrSeq As MSG_UsrSeq
    Sub New()
        ReDim m_reqUsrSeq.trgId(39)
    End Sub
End Class
