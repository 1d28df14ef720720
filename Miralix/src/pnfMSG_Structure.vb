Option Strict Off

''' <summary>
''' Raw fields of the PNFMSG_* messages (Definition.Usage.vb, Global.vb). The ID arrays are
''' references: each wrapper class allocates them and packs the bytes itself.
''' </summary>
Structure MSG_Login
    Dim usrId() As Byte      '40[Byte]
    Dim grupId() As Byte     '40[Byte]
    Dim grupPW() As Byte     '40[Byte]
    Dim type As Byte
    Dim dtSignal As Byte
    Dim grupState As Byte
    Dim reserved2 As Byte
End Structure

Structure MSG_Doc
    Dim startSeq As UInteger
    Dim dtCount As UInteger
End Structure

Structure MSG_NotiNewDoc
    Dim grupId() As Byte     '40[Byte]
    Dim usrId() As Byte      '40[Byte]
    Dim seq As UInteger
End Structure

Structure MSG_DocReq
    Dim startSeq As UInteger
    Dim dtCount As UInteger
    Dim docReqType As Byte
End Structure

Structure MSG_DocAck
    Dim recvSeq As UInteger
End Structure

Structure MSG_DocResetOrRecv
    Dim senderId() As Byte   '40[Byte]
    Dim grupId() As Byte     '40[Byte]
    Dim dtSignal As Byte
    Dim reserved1 As Byte
    Dim reserved2 As Byte
    Dim reserved3 As Byte
End Structure

Structure MSG_UsrType
    Dim trgId() As Byte      '40[Byte]
    Dim usrType As Byte
    Dim nextAction As Byte
    Dim reserved2 As Byte
    Dim reserved3 As Byte
    Dim reserved4 As Byte
    Dim reserved5 As Byte
    Dim reserved6 As Byte
    Dim reserved7 As Byte
End Structure

Structure MSG_SendUsr
    Dim trgId() As Byte      '40[Byte]
    Dim fromId() As Byte     '40[Byte]
    Dim Cmd As Byte
    Dim reserved1 As Byte
    Dim reserved2 As Byte
    Dim reserved3 As Byte
    Dim dtSize As UInt32
End Structure

Structure MSG_SendGrup
    Dim trgGrupId() As Byte  '40[Byte]
    Dim senderId() As Byte   '40[Byte]
    Dim Cmd As Byte
    Dim reserved1 As Byte
    Dim reserved2 As Byte
    Dim reserved3 As Byte
    Dim dtSize As UInt32
End Structure

Structure MSGSEND_UsrScreen
    Dim fileName() As Byte   '128[Byte]
End Structure

Structure MSG_ReqUsrSeq
    Dim trgId() As Byte
End Structure

Structure MSG_UsrSeq
    Dim trgId() As Byte
End Structure

Structure MSG_UsrDoc
    Dim trgId() As Byte
End Structure

Structure MSG_BootUsr
    Dim usrId() As Byte
End Structure

Structure MSG_BootAll
    Dim grupId() As Byte
End Structure

Structure MSG_LogOut
    Dim usrId() As Byte      '40[Byte]
End Structure

''' <summary>
''' Header in front of every document object (socket command 48), 72 bytes.
''' </summary>
Structure MSG_DocHeader
    Dim Seqment As UInteger     '4[Byte] 0
    Dim objSeqment As UInteger  '4[Byte] 4  object ID
    Dim dtSize As UInteger      '4[Byte] 8  size of the object after the header
    Dim pgNum As Byte           '1[Byte] 12
    Dim objType As Byte         '1[Byte] 13 ePNFOBJ_Type
    Dim objTypeSub As Byte      '1[Byte] 14
    Dim objCmd As Byte          '1[Byte] 15
    Dim objCmdSub As Byte       '1[Byte] 16
    Dim ChKey As Byte           '1[Byte] 17
    Dim RecvType As Byte        '1[Byte] 18
    Dim reserved2 As Byte       '1[Byte] 19
    Dim timeTag As Integer      '4[Byte] 20
    Dim canvasSize As PNFOBJ_Pos '8[Byte] 24
    Dim usrId() As Byte         '40[Byte] 32
End Structure
