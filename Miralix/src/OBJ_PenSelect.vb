Option Strict Off

''' <summary>
''' l_thick plus seven reserve bytes fill 8 bytes after the 4-byte colour.
''' </summary>
Structure OBJ_PenSelect
    Dim l_color As PNFColor ' 4[Byte] 
    ' 4[Byte] RGB Composite value
    Dim l_thick As Byte           ' 1[Byte] REAL()/INT(0)
    Dim reserve1 As Byte ' 1[Byte]
    Dim reserve2 As Byte ' 1[Byte]
    Dim reserve3 As Byte ' 1[Byte]
    Dim reserve4 As Byte ' 1[Byte]
    Dim reserve5 As Byte ' 1[Byte]
    Dim reserve6 As Byte ' 1[Byte]
    Dim reserve7 As Byte ' 1[Byte]
End Structure
