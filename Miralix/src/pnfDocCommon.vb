' Collects the byte-sized protocol codes used to tag document messages: app and OS kinds, object
' commands, actions, object types with their sub-types, edit steps and line, fill and alignment
' attributes. Each enum is backed by Byte, so a value converts straight to one byte of message
' data, and every literal must stay within 0 to 255.
Option Strict Off

Module pnfDocCommon
    ''' <summary>
    ''' アプリ種別
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ePNFAppType As Byte
        ''' <summary>
        ''' MiraLix
        ''' </summary>
        ''' <remarks></remarks>
        APP_TYPE_MIRALIX = &H0

        ''' <summary>
        ''' Scrapbook
        ''' </summary>
        ''' <remarks></remarks>
        APP_TYPE_SCRAPBOOK = &H40
    End Enum

    ''' <summary>
    ''' 相手のOS種別
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ePNFOSType As Byte
        OS_TYPE_NONE = 0
        OS_TYPE_WINDOW = 1
        OS_TYPE_IOS = 2
        OS_TYPE_MAC = 3
        OS_TYPE_ANDROID = 4
        OS_TYPE_LINUX = 5
    End Enum

    ''' <summary>
    ''' The command codes run consecutively from 0 to 10 with no gaps.
    ''' </summary>
    Public Enum ePNFOBJ_CMD As Byte
        OBJCMD_None = 0
        OBJCMD_Start = 1
        OBJCMD_Move = 2
        OBJCMD_End = 3
        OBJCMD_Select = 4
        OBJCMD_SERVER = 5
        OBJCMD_LOCAL = 6
        OBJCMD_EDIT = 7
        OBJCMD_MULTI = 8
        OBJCMD_CHANGE = 9
        OBJCMD_ADD = 10
    End Enum

    ''' <summary>
    ''' オブジェクトコマンド
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ePNFOBJ_Actions As Byte
        ''' <summary>
        ''' The page and scroll actions run 0 to 8. Lock and attention come as paired codes,
        ''' &amp;HA0/&amp;HA1 and &amp;HA2/&amp;HA3. OBJACT_NONE takes &amp;HFF, the largest value a
        ''' Byte can hold.
        ''' </summary>
        OBJACT_PageAdd = 0
        OBJACT_PageDel = 1
        OBJACT_PageNext = 2
        OBJACT_PagePrev = 3
        OBJACT_ClearAll = 4
        OBJACT_EraseStroke = 5
        OBJACT_PageGoTo = 6
        OBJACT_NewPage = 7
        OBJACT_Scroll = 8
        OBJACT_Lock = &HA0
        OBJACT_UnLock = &HA1
        OBJACT_Attention = &HA2
        OBJACT_UnAttention = &HA3
        OBJACT_BootOut = &HB0
        OBJACT_PageCopy = &HB1
        OBJACT_PageInsert = &HC1
        OBJACT_PageAck = &HD0
        OBJACT_AUTH = &HFE
        OBJACT_NONE = &HFF
    End Enum

    ''' <summary>
    ''' オブジェクトタイプ
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ePNFOBJ_Type As Byte
        ''' <summary>
        ''' Most types step by &amp;H10 in the high nibble. Related variants reuse that nibble with
        ''' a nonzero low nibble: background add and delete are &amp;HC1 and &amp;HC2 next to
        ''' &amp;HC0, and EditMove is &amp;HD1 next to Edit &amp;HD0. Audio is &amp;HF1, which
        ''' shares its high nibble with Action at &amp;HF0.
        ''' </summary>
        OBJTYPE_Eraser = &H0
        OBJTYPE_Line = &H10
        OBJTYPE_Triangle = &H20
        OBJTYPE_Rectangle = &H30
        OBJTYPE_Ellipse = &H40
        OBJTYPE_Pen = &H50
        OBJTYPE_HPen = &H60
        OBJTYPE_BPen = &H72 'HPenとコンフリクトしてるので暫定
        OBJTYPE_TEXT = &H80
        OBJTYPE_File = &HA0
        OBJTYPE_Img = &HB0
        OBJTYPE_BackGround = &HC0
        OBJTYPE_BackGround_ADD = &HC1
        OBJTYPE_BackGround_Del = &HC2
        OBJTYPE_Edit = &HD0
        OBJTYPE_EditMove = &HD1
        OBJTYPE_Action = &HF0
        OBJTYPE_Audio = &HF1
    End Enum

    Public Enum ePNFOBJ_TypeSub_Erase As Byte
        OBJERASE_Stroke = 0
        OBJERASE_FreeB = 1
        OBJERASE_FreeM = 2
        OBJERASE_FreeS = 3
        OBJERASE_Region = 4
        OBJERASE_CutB = 5
        OBJERASE_CutM = 6
        OBJERASE_CutS = 7
    End Enum
    Public Enum ePNFOBJ_TypeSub_Line As Byte
        OBJLINE_Seg = 0
        OBJLINE_Arrow_L = 1
        OBJLINE_Arrow_R = 2
        OBJLINE_Arrow_B = 3
    End Enum

    Public Enum ePNFOBJ_TypeSub_Rect As Byte
        OBJRECTANGLE_Regular = 0
        OBJRECTANGLE_Right = 1
        OBJRECTANGLE_Rhombus = 2
    End Enum

    Public Enum ePNFOBJ_TypeSub_Triangle As Byte
        OBJTRIANGLE_Regular = 0
        OBJTRIANGLE_Right_R = 1
        OBJTRIANGLE_Right_L = 2
        OBJTRIANGLE_ISO = 3
    End Enum

    Public Enum ePNFOBJ_TypeSub_Ellipse As Byte
        OBJELLIPSE_Round = 0
        OBJELLIPSE_Ellipse = 1
        OBJELLIPSE_FanShape = 2
    End Enum

    Public Enum ePNFOBJ_TypeSub_Text As Byte
        OBJTEXT_TEXT = 0
        OBJTEXT_HTML = 1
    End Enum

    ''' <summary>
    ''' Move takes the high bit &amp;H80, apart from the 1 to 7 range used by the other edit steps.
    ''' </summary>
    Public Enum ePNFEdit_NextStep As Byte
        OBJEDIT_Move = &H80
        OBJEDIT_ColorChange = &H1
        OBJEDIT_SizeChange = &H2
        OBJEDIT_OpacityChange = &H3
        OBJEDIT_zOrderChange = &H4
        OBJEDIT_TextChange = &H5
        OBJEDIT_LineChange = &H6
        OBJEDIT_RectChange = &H7
    End Enum

    ''' <summary>
    ''' Real takes &amp;H10 and Index takes 0, so the two modes differ only in bit 4.
    ''' </summary>
    Public Enum ePNFATTR_LineThick As Byte
        ATTRLineThick_Real = &H10
        ATTRLineThick_Index = &H0
    End Enum

    Public Enum ePNFATTR_Line As Byte
        ATTRLine_Solid = 0
        ATTRLine_Dash = 1
        ATTRLine_Dot = 2
        ATTRLine_DashDot = 3
        ATTRLine_DashDotDot = 4
    End Enum

    Public Enum ePNFATTR_Fill As Byte
        ATTRFill_Filled = 1
        ATTRFill_UnFilled = 0
    End Enum
    Public Enum ePNFATTR_ALIGN As Byte
        ATTRAlign_Left = &H0
        ATTRAlign_Right = &H1
        ATTRAlign_Center = &H2
    End Enum
End Module
