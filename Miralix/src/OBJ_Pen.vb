Option Strict Off

''' <summary>
''' Each pen point is 12 bytes of coordinates and pressure, plus 4 reserved bytes, for 16 bytes in
''' total.
''' </summary>
Structure OBJ_Pen
    Dim x As Integer '4[Byte] x座標
    Dim y As Integer '4[Byte] y座標
    Dim p As Integer '4[Byte] 筆圧
    Dim reserved1 As Byte          '1[Byte] 9[bit]
    Dim reserved2 As Byte
    Dim reserved3 As Byte
    Dim reserved4 As Byte          '1[Byte] 1[bit]
End Structure
