Option Strict Off
Imports System.Runtime.InteropServices

''' <summary>
''' Pack:=1 removes padding between fields. Without it, m_dtSize would be aligned to a 4-byte
''' boundary and the fields after the first bytes would shift.
''' </summary>
<StructLayout(LayoutKind.Sequential, Pack:=1)> _
Public Structure SockHeader
    Dim STX As Byte '1[Byte] 開始ヘッダ
    Dim CK() As Byte  '8[Byte]   authcode
    Dim ChKey As Byte  '1[Byte]   チェックキー
    Dim m_Cmd As Byte  '1[Byte]   コマンドタイプ
    Dim m_dtSize As UInteger  '4[Byte]   データサイズ
    Dim reserv1 As Byte  '1[Byte] 
    Dim reserv2 As Byte  '1[Byte] 
    Dim reserv3 As Byte  '1[Byte] 
    Dim reserv4 As Byte  '1[Byte] 
End Structure
