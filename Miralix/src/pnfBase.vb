Option Strict Off

''' <summary>
''' Helpers shared by every PNFOBJ_*/PNFMSG_* class: the running byte offset used to pack and
''' unpack the fields, and the mapping between the program's drawing modes and the one-byte object
''' type carried on the wire (pnfDocCommon.ePNFOBJ_Type).
''' </summary>
Module pnfBase

    ''' <summary>
    ''' Object types on the wire that the receiving code compares through GetModeType.
    ''' </summary>
    Public Enum ePenMode As Byte
        PNFMODE_ERASER = ePNFOBJ_Type.OBJTYPE_Eraser
        PNFMODE_PAGE = ePNFOBJ_Type.OBJTYPE_Action
    End Enum

    ''' <summary>
    ''' Advances idx by the width of the field just written or read and returns the new offset.
    ''' Callers start from -1 and pass 1 first, so the first field lands at 0.
    ''' </summary>
    Public Function nArr(ByRef idx As Integer, ByVal prevWidth As Integer) As Integer
        idx += prevWidth
        Return idx
    End Function

    ''' <summary>
    ''' Program drawing mode to wire object type. A mode without a wire type is sent as it is.
    ''' </summary>
    Public Function SetModeType(ByVal nMode As Integer) As Byte
        Select Case nMode
            Case PNFDEF_ObjectType.Eraser : Return ePNFOBJ_Type.OBJTYPE_Eraser
            Case PNFDEF_ObjectType.Line : Return ePNFOBJ_Type.OBJTYPE_Line
            Case PNFDEF_ObjectType.Triangle : Return ePNFOBJ_Type.OBJTYPE_Triangle
            Case PNFDEF_ObjectType.Rectangle : Return ePNFOBJ_Type.OBJTYPE_Rectangle
            Case PNFDEF_ObjectType.Ellipse : Return ePNFOBJ_Type.OBJTYPE_Ellipse
            Case PNFDEF_ObjectType.Pen : Return ePNFOBJ_Type.OBJTYPE_Pen
            Case PNFDEF_ObjectType.Hilighter : Return ePNFOBJ_Type.OBJTYPE_HPen
            Case PNFDEF_ObjectType.Brush : Return ePNFOBJ_Type.OBJTYPE_BPen
            Case PNFDEF_ObjectType.Text : Return ePNFOBJ_Type.OBJTYPE_TEXT
            Case PNFDEF_ObjectType.File : Return ePNFOBJ_Type.OBJTYPE_File
            Case PNFDEF_ObjectType.Image : Return ePNFOBJ_Type.OBJTYPE_Img
            Case PNFDEF_ObjectType.BackGround : Return ePNFOBJ_Type.OBJTYPE_BackGround
            Case PNFDEF_ObjectType.Capture : Return ePNFOBJ_Type.OBJTYPE_BackGround_ADD
            Case PNFDEF_ObjectType.Edit : Return ePNFOBJ_Type.OBJTYPE_Edit
            Case PNFDEF_ObjectType.Action : Return ePNFOBJ_Type.OBJTYPE_Action
            Case PNFDEF_ObjectType.Audio : Return ePNFOBJ_Type.OBJTYPE_Audio
        End Select
        Return CByte(nMode)
    End Function

    ''' <summary>
    ''' Wire object type back to the program drawing mode; the inverse of SetModeType.
    ''' </summary>
    Public Function GetModeType(ByVal nType As Byte) As Integer
        Select Case nType
            Case ePNFOBJ_Type.OBJTYPE_Eraser : Return PNFDEF_ObjectType.Eraser
            Case ePNFOBJ_Type.OBJTYPE_Line : Return PNFDEF_ObjectType.Line
            Case ePNFOBJ_Type.OBJTYPE_Triangle : Return PNFDEF_ObjectType.Triangle
            Case ePNFOBJ_Type.OBJTYPE_Rectangle : Return PNFDEF_ObjectType.Rectangle
            Case ePNFOBJ_Type.OBJTYPE_Ellipse : Return PNFDEF_ObjectType.Ellipse
            Case ePNFOBJ_Type.OBJTYPE_Pen : Return PNFDEF_ObjectType.Pen
            Case ePNFOBJ_Type.OBJTYPE_HPen : Return PNFDEF_ObjectType.Hilighter
            Case ePNFOBJ_Type.OBJTYPE_BPen : Return PNFDEF_ObjectType.Brush
            Case ePNFOBJ_Type.OBJTYPE_TEXT : Return PNFDEF_ObjectType.Text
            Case ePNFOBJ_Type.OBJTYPE_File : Return PNFDEF_ObjectType.File
            Case ePNFOBJ_Type.OBJTYPE_Img : Return PNFDEF_ObjectType.Image
            Case ePNFOBJ_Type.OBJTYPE_BackGround : Return PNFDEF_ObjectType.BackGround
            Case ePNFOBJ_Type.OBJTYPE_BackGround_ADD : Return PNFDEF_ObjectType.Capture
            Case ePNFOBJ_Type.OBJTYPE_Edit : Return PNFDEF_ObjectType.Edit
            Case ePNFOBJ_Type.OBJTYPE_Action : Return PNFDEF_ObjectType.Action
            Case ePNFOBJ_Type.OBJTYPE_Audio : Return PNFDEF_ObjectType.Audio
        End Select
        Return nType
    End Function
End Module
