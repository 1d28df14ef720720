' Declares eraser, file and text object records. Their coordinates use PNFOBJ_Pos, and their
' variable-length data is held in byte arrays.
Option Strict Off

Structure OBJ_Eraser_Item_Add
    Dim addIndex As Integer
    Dim pointCnt As Integer
    Dim objId As UInteger
    Dim mode As Integer
    Dim figurebase As PNFOBJ_FigureBase
End Structure

Structure OBJ_Eraser_Item_Change
    Dim objId As UInteger
    Dim pointCnt As Integer
End Structure

Structure OBJ_File
    Dim posSt As PNFOBJ_Pos
    Dim posEd As PNFOBJ_Pos
    Dim lastAngle As Integer
    ''' <summary>
    ''' url stays Nothing until an array is assigned. Copying this structure copies only the array
    ''' reference, so both copies share the same bytes.
    ''' </summary>
    Dim url() As Byte
End Structure

Structure OBJ_Text
    Dim text_Size As Short
    ''' <summary>
    ''' txt is a dynamic array like url, so it is Nothing by default, and a structure copy shares
    ''' its contents.
    ''' </summary>
    Dim txt() As Byte
End Structure

Structure OBJ_TextSelect
    Dim posSt As PNFOBJ_Pos
    Dim posEd As PNFOBJ_Pos
    Dim fontSize As Double
    Dim style As Byte
    Dim align As Byte
    Dim reserved2 As Byte
    Dim reserved3 As Byte
    Dim reserved4 As Byte
    Dim reserved5 As Byte
    Dim reserved6 As Byte
    Dim reserved7 As Byte
    Dim fontColor As PNFColor
    Dim fontName() As Byte
End Structure
