Option Strict Off

''' <summary>
''' Members that return Byte() give the serialized form of a position; TotalSize reports that
''' length.
''' </summary>
Public Interface PNFOBJPOS
    '-----------
    'accessor
    '------------
    ReadOnly Property GetBytes() As Byte()
    ReadOnly Property TotalSize() As Integer
    ReadOnly Property GetPos() As Drawing.Point
    WriteOnly Property SetValue() As Drawing.Point
    '-----------
    'method
    '------------
    Function StructureToArray() As Byte()
End Interface

''' <summary>
''' VB structures are sequential by default, so field order is byte order. By their own comments,
''' l_color through reserved1 take 16 bytes (4+4+4+1+1+1+1).
''' </summary>
Structure OBJ_FigureBase
    '4[Byte]  再描画開始位置
    '4[Byte]  再描画終了位置
    Dim posSt As PNFOBJ_Pos
    Dim posEd As PNFOBJ_Pos
    '---------------- 38[Byte] ---------------------
    Dim l_color As PNFColor   ' 4[Byte] 
    Dim f_color As PNFColor   ' 4[Byte] 
    Dim f_alpha As UInteger   ' 4[Byte] =4*8+2*8=46[bit]
    Dim l_thick As Byte           ' 1[Byte] REAL/INT
    Dim l_Type As Byte            ' 1[Byte] 造作なし/→/←/↔
    Dim f_Fill As Byte            ' 1[Byte] 充填/非充填　楕円/扇形
    Dim reserved1 As Byte         ' 1[Byte] ＦＩＬＬ有無
End Structure
