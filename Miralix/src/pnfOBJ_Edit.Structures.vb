Option Strict Off

Structure OBJ_Edit
    '4[Byte] LastScale.w.x/100
    Dim figureSize As Integer
    Dim nextStep As Integer
    '4[Byte] LastScale.w.y/100
    Dim lastScaleW As Integer
    '4[Byte] LastScale.h.y/100
    Dim lastScaleH As Integer
    '4[Byte] 画像の回転量 sum of iType
    Dim lastAngle As Integer
    '4[Byte] RGB Composite value
    Dim color As PNFColor
    Dim opacity As Integer
    Dim zOrder As Integer
    '--- Text時奇遇----
    Dim textSize As PNFOBJ_Pos
    ''---- Edit Move-----
    Dim figureCnt As Integer
    ''---- Text Length --
    Dim textLength As Integer
End Structure

Structure OBJ_Edit_Item
    '4[Byte] 対象オブジェクトID
    '4[Byte] 移動量X方向(0.1%単位)
    '4[Byte] 移動量Y方向(0.1%単位)
    '4[Byte] reserved(21/04/18)
    Dim objId As UInteger
    ''' <summary>
    ''' Units are 0.1%, so a value of 250 moves the object 25.0% and -50 moves it back 5.0%.
    ''' </summary>
    Dim moveX As Integer
    Dim moveY As Integer
    Dim reserved As Integer
End Structure

''' <summary>
''' Holds only the new start and end points of a line being edited.
''' </summary>
Structure OBJ_Edit_Line_Item
    '4[Byte] 直線開始座標
    '4[Byte] 直線終了座標
    Dim posSt As PNFOBJ_Pos
    Dim posEd As PNFOBJ_Pos
End Structure
