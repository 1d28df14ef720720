Option Strict Off

''' <summary>
''' Codes of the streaming protocol as the program sends and reads them. Object types are the
''' program's drawing modes (pnfBase maps them to the wire type); command codes follow
''' pnfDocCommon.ePNFOBJ_CMD and page actions follow pnfDocCommon.ePNFOBJ_Actions.
''' Client states are the values MDIParent1forWPF.ClientState returns.
''' </summary>
Module pnfSvrCommon

    Public Const IMG_CLIENT_AUTH As Integer = 1199
    Public Const IMG_CLIENT_BUSY As Integer = 2288
    Public Const IMG_CLIENT_BUSY_AUTH As Integer = 3377
    Public Const IMG_CLIENT_WATTING As Integer = 4466

    Public Enum ePNFMessageType As Byte
        PNF_MTYPE_ADDPAGE = ePNFOBJ_Actions.OBJACT_PageAdd
        PNF_MTYPE_DELPAGE = ePNFOBJ_Actions.OBJACT_PageDel
        PNF_MTYPE_NEXTPAGE = ePNFOBJ_Actions.OBJACT_PageNext
        PNF_MTYPE_PREVPAGE = ePNFOBJ_Actions.OBJACT_PagePrev
        PNF_MTYPE_CLEARALL = ePNFOBJ_Actions.OBJACT_ClearAll
        PNF_MTYPE_SELPAGE = ePNFOBJ_Actions.OBJACT_PageGoTo
        PNF_MTYPE_ERASEPAGE = ePNFOBJ_Actions.OBJACT_NewPage
        PNF_MTYPE_STREAMBLOCK = ePNFOBJ_Actions.OBJACT_Lock
        PNF_MTYPE_STREAMUNBLOCK = ePNFOBJ_Actions.OBJACT_UnLock
        PNF_MTYPE_PAUSESTREAM = ePNFOBJ_Actions.OBJACT_Attention
        PNF_MTYPE_RESUMESTREAM = ePNFOBJ_Actions.OBJACT_UnAttention
        PNF_MTYPE_PAGEDUP = ePNFOBJ_Actions.OBJACT_PageCopy
        PNF_MTYPE_INSPAGE = ePNFOBJ_Actions.OBJACT_PageInsert
        PNF_MTYPE_PAGEACK = ePNFOBJ_Actions.OBJACT_PageAck
        PNF_MTYPE_REQBKIMG = ePNFOBJ_CMD.OBJCMD_LOCAL
    End Enum

    Public Enum PNFDEF_ObjectType
        Line = 4
        Ellipse = 5
        Rectangle = 6
        Triangle = 7
        Text = 9
        Eraser = 12
        Image = 18
        Edit = 71
        Pen = 90
        Hilighter = 91
        Brush = 92
        Action = 97
        BackGround = 98
        Capture = 99
        File = 100
        Audio = 101
    End Enum

    Public Enum PNF_PEN_SELECT
        PNF_SELMODE_PEN = PNFDEF_ObjectType.Pen
        PNF_SELMODE_HPEN = PNFDEF_ObjectType.Hilighter
        PNF_SELMODE_BLD_PEN = PNFDEF_ObjectType.Brush
        PNF_SELMODE_FIGURE = 89
    End Enum

    Public Enum PNF_TEXT_TYPE
        PNF_TT_FIXED = PNFDEF_ObjectType.Text
        PNF_TT_FREE = PNFDEF_ObjectType.Image
        PNF_TT_EDIT = PNFDEF_ObjectType.Edit
    End Enum

    Public Enum PNF_BG_TYPE
        PNF_BG_IMAGE = PNFDEF_ObjectType.BackGround
        PNF_BG_CAPTURE = PNFDEF_ObjectType.Capture
        PNF_BG_UPLOAD = PNFDEF_ObjectType.File
    End Enum

    Public Enum PNF_NET_SEL_TYPE1
        PNF_NET_SEL_EVENT = PNFDEF_ObjectType.Action
    End Enum

    Public Enum PNF_NET_SEL_TYPE2 As Byte
        PNF_NET_SEL_OFFSET = ePNFMessageType.PNF_MTYPE_SELPAGE
        PNF_NET_SEL_BGCOLOR = 9
        PNF_NET_SEL_RESET = 10
        PNF_NET_SEL_CANCEL = 11
    End Enum

    Public Enum PNF_NET_SEL_OFFSET As UInteger
        PNF_NET_SEL_BSET_OFFSET = 1
    End Enum

    Public Enum PNF_PEN_STROKE_ACTION As Byte
        PNF_STROKE_START = ePNFOBJ_CMD.OBJCMD_Start
        PNF_STROKE_MOVE = ePNFOBJ_CMD.OBJCMD_Move
        PNF_STROKE_END = ePNFOBJ_CMD.OBJCMD_End
    End Enum

    Public Enum PNFOBJ_ActionType As Byte
        PNF_ACT_ERASER_STROKE = PNFDEF_EraserCommand.Eraser_Stroke
        PNF_ACT_ERASER_STROKE_MULTI = PNFDEF_EraserCommand.Eraser_Delete
        PNF_ACT_PEN_SELECT = ePNFOBJ_CMD.OBJCMD_Select
        PNF_ACT_IMAGE_OBJECT = ePNFOBJ_CMD.OBJCMD_SERVER
        PNF_ACT_IMAGE_LOCAL_OBJECT = ePNFOBJ_CMD.OBJCMD_LOCAL
        PNF_ACT_TEXT_OBJECT = ePNFOBJ_CMD.OBJCMD_ADD
    End Enum

    Public Enum PNFDEF_EraserCommand As Byte
        Eraser_Stroke = 1
        Eraser_End = 3
        Eraser_Delete = ePNFOBJ_CMD.OBJCMD_MULTI
        Eraser_Change = ePNFOBJ_CMD.OBJCMD_CHANGE
        Eraser_Add = ePNFOBJ_CMD.OBJCMD_ADD
    End Enum

    Public Enum PNF_ERASER_ACTION_TYPE As Byte
        PNF_ERASER_CUT_END = PNFDEF_EraserCommand.Eraser_End
    End Enum

    Public Enum PNFDEF_SubMode
        EraserB = 93
    End Enum

    Public Enum PNFDEF_RecvMsgType As Byte
        UseRealScale = 64
    End Enum

    Public Enum PNFDEF_MsgSubType
        SendStrokingPartially = IMG_CLIENT_BUSY_AUTH
    End Enum

    Public Enum PNF_EDIT_ACTIONTYPE
        PNF_EDIT_SHIFT = ePNFEdit_NextStep.OBJEDIT_LineChange
    End Enum

    Public Enum PNF_EDIT_ACTIONSUB As Byte
        PNF_EDITSUB_CHG_TEXT = ePNFEdit_NextStep.OBJEDIT_TextChange
    End Enum

    Public Enum PNFMSG_objCommand
        OBJEDIT_ColorChange = ePNFEdit_NextStep.OBJEDIT_ColorChange
        OBJEDIT_SizeChange = ePNFEdit_NextStep.OBJEDIT_SizeChange
        OBJEDIT_OpacityChange = ePNFEdit_NextStep.OBJEDIT_OpacityChange
        OBJEDIT_ZorderChange = ePNFEdit_NextStep.OBJEDIT_zOrderChange
        OBJEDIT_TextChange = ePNFEdit_NextStep.OBJEDIT_TextChange
        OBJEDIT_Change = ePNFEdit_NextStep.OBJEDIT_LineChange
        OBJEDIT_RectChange = ePNFEdit_NextStep.OBJEDIT_RectChange
        OBJEDIT_AlignChange = 8
    End Enum

    ''' <summary>
    ''' The server's message commands other than the socket header's.
    ''' </summary>
    Public Enum PNFMessageAction As Byte
        PNF_MSG_USRACT_REPLY = 64
    End Enum

    ''' <summary>
    ''' User types in PNFMSG_Login/PNFMSG_UsrType: 0 owner, 17 read-only joiner, 18 writing joiner.
    ''' </summary>
    Public Enum PNFClientType As Byte
        PNF_TYPE_AUTH = 0
        PNF_TYPE_GUEST = 17
        PNF_TYPE_MEMBER = 18
    End Enum

    Public Enum UserStateAttribute As Byte
        LockRequest = PNFClientType.PNF_TYPE_GUEST
        UnLockRequest = PNFClientType.PNF_TYPE_MEMBER
    End Enum

    ''' <summary>
    ''' Menu lock levels of MenuLockWithStreaming.
    ''' </summary>
    Public Enum UserTypeAttribute
        Local = 0
        Member = 1
        Guest = 2
        Host = 3
    End Enum

    Public Enum EN_ROOMUSER_TYPE As Byte
        enRoomCreator = PNFClientType.PNF_TYPE_AUTH
    End Enum

    Public Enum USER_TYPE As Byte
        BROADCAST = PNFClientType.PNF_TYPE_AUTH
    End Enum

    Public Enum PartnerType As Byte
        TEACHER_STUDENT = PNFClientType.PNF_TYPE_AUTH
    End Enum

    Public Enum JoinType
        GOOGLE = 100
        EMAIL = 200
    End Enum

    Public Enum ConnectStatus
        DISCONNECTED = 0
    End Enum

    Public Enum clsConnType
        CT_P2P = 1
        CT_WEBSOCKET_NOTE = IMG_CLIENT_BUSY
    End Enum

    ''' <summary>
    ''' ClientState values that the canvas tells apart: the owner free to send, and a client
    ''' receiving its own objects back.
    ''' </summary>
    Public Enum State
        STREAMING_PEN = IMG_CLIENT_AUTH
        CREATE_FREE = IMG_CLIENT_BUSY_AUTH
    End Enum

    Public Enum CState
        SteamNetwork = State.STREAMING_PEN
    End Enum

    ''' <summary>
    ''' Socket user type of a joiner (GetUserType) as the menus test it.
    ''' </summary>
    Public Class CConfirm
        Public Enum TypeUser As Byte
            User = PNFClientType.PNF_TYPE_GUEST
        End Enum
    End Class

    Public Enum CLIENT_STATUS
        SOCKET_USER = IMG_CLIENT_BUSY
    End Enum

    Public Enum enum_ClientState
        CLIENT_SPAIR = IMG_CLIENT_BUSY
    End Enum

    Public Enum CLIENT_STATE
        NOTIFY_CLIENTS_JOINED = IMG_CLIENT_AUTH
    End Enum

    Public Enum eNetNoteStateCollections
        STATE_ON_ROOM_CONNECTION = IMG_CLIENT_AUTH
    End Enum

    ''' <summary>
    ''' Figure modes (CFigure.m_nMode) that the receive code tells apart.
    ''' </summary>
    Public Enum clsDrawMode
        DRAWMODE_LINE = PNFDEF_ObjectType.Line
        DRAWMODE_CIRCLE = PNFDEF_ObjectType.Ellipse
        DRAWMODE_OVAL = PNFDEF_ObjectType.Ellipse
        DRAWMODE_RECT = PNFDEF_ObjectType.Rectangle
        DRAWMODE_RECTANGLE = PNFDEF_ObjectType.Rectangle
        DRAWMODE_ROUNDRECT = PNFDEF_ObjectType.Rectangle
        DRAWMODE_FILLET = PNFDEF_ObjectType.Rectangle
        DRAWMODE_TRIANGLE = PNFDEF_ObjectType.Triangle
        DRAWMODE_TEXT = PNFDEF_ObjectType.Text
        DRAWMODE_EARSER = PNFDEF_ObjectType.Eraser
        DRAWMODE_GALLERY = PNFDEF_ObjectType.Image
        DRAWMODE_SCRAPBOOK = PNFDEF_ObjectType.Image
        DRAWMODE_DRAGVIEW = 14
        DRAWMODE_SCROLL = 14
        DRAWMODE_ERASTROKE = PNFDEF_ObjectType.Pen
        DRAWMODE_HIGHLIGHT = PNFDEF_ObjectType.Hilighter
        DRAWMODE_FINGERBRUSH = PNFDEF_ObjectType.Brush
    End Enum

    ''' <summary>
    ''' Handle codes of CFigure.MoveFigure: the four corners and the whole figure.
    ''' </summary>
    Public Enum clsSelMode
        RUC_LD = 55
        RDUC_LU = 56
        LDC_RU = 57
        LUC_RD = 58
        SEL_INSIDE = 60
    End Enum
End Module

''' <summary>
''' The roles and the new-page action that the canvas compares and sends: a student is a guest
''' of the session, the moderator is the client in the auth state, and a new page is the page-add
''' action on the default paper (as the page toolbar sends it).
''' </summary>
Module Consts
    Public Const USER_TYPE_STUDENT As Byte = PNFClientType.PNF_TYPE_GUEST
    Public Const ROLE_TYPE_MODERATOR As Integer = IMG_CLIENT_AUTH
    Public Const START_NEW_PAGE As Integer = PNFDEF_ObjectType.Action
    Public Const DEFAULT_PAPER_TYPE As UInteger = 1
End Module
