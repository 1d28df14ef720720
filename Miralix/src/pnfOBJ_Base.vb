' Declares a colour record and the base record for document actions.
Option Strict Off

''' <summary>
''' The four channel bytes are followed by four reserved bytes, for eight bytes per colour.
''' </summary>
Structure OBJ_Color
    Dim r As Byte
    Dim g As Byte
    Dim b As Byte
    Dim a As Byte
    ' 仕様上位置合わせが必要（SetでR→G→B→A&ColorGetR→G→B→Aの読み込み順序必要）
    '+Reserved x4
    Dim reserved1 As Byte
    Dim reserved2 As Byte
    Dim reserved3 As Byte
    Dim reserved4 As Byte
End Structure

Structure OBJ_ActionBase
    ''' <summary>
    ''' 背景色(pnfOBJ_Color)
    ''' </summary>
    Dim bgIndex As UInteger
    Dim calibrationIdx As UInteger
    Dim calibrationRectX As UInteger
    Dim calibrationRectY As UInteger
    Dim calibrationRectW As UInteger
    Dim calibrationRectH As UInteger
End Structure
