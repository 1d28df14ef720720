Option Strict Off

''' <summary>
''' Only lastSeq lives here; the header fields listed above belong to SockHeader.
''' </summary>
Structure PNFMSG_Alive
    '-----
    'Data
    '1[byte] stx
    '8[byte] AuthCode
    '1[byte] chkKey
    '1[byte] cmdType
    '4[byte] dataSize
    '4[byte] 保留
    '-----
    Dim lastSeq As UInteger  '4[Byte] 
End Structure

''' <summary>
''' version is a reference array, so its 8 bytes are not inline.
''' </summary>
Structure PNFMSG_Syn
    Dim version() As Byte  '8[Byte] 
End Structure
