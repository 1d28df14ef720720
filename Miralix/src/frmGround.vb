' A Windows Forms drawing window that implements the real-time stylus plugin interface and gathers
' the state it works with: ink collectors and overlays, bitmaps with their Graphics surfaces,
' timers, dialogs, menus and pen, colour and mode settings. The class is partial, so most fields
' here only hold state, and many start as Nothing until something assigns them. The only
' executable code is two Win32 scroll-position imports and Dispose, which releases the designer's
' component container before the base form disposes itself.
Option Strict On
Option Explicit On
Option Infer On

Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports Microsoft.StylusInput
Imports Microsoft.Ink

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmGround
    Inherits System.Windows.Forms.Form

    Implements IStylusAsyncPlugin

#Region " Windows フォーム デザイナで生成されたコード "
    ''' <summary>
    ''' Reads the current thumb position of a window's scroll bar. nBar takes SB_HORZ or SB_VERT,
    ''' declared further down, to pick the horizontal or vertical bar.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
    Public Shared Function GetScrollPos(ByVal hWnd As IntPtr, ByVal nBar As Integer) As Integer
    End Function
    ''' <summary>
    ''' Sets a scroll bar's thumb position and returns the previous position. When bRedraw is True,
    ''' the bar is repainted at once; when False, the visible bar can lag until the next repaint.
    ''' </summary>
    Private Declare Function SetScrollPos Lib "user32.dll" (ByVal hWnd As IntPtr, _
       ByVal nBar As Integer, ByVal nPos As Integer, _
       ByVal bRedraw As Boolean) As Integer

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents picMain As System.Windows.Forms.PictureBox
    Friend WithEvents PrintDoc As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDlg As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintPreviewDlg As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents saveFileDlg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents popMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents copyMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cutMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pasteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator_Top As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Windows Forms timers such as this one raise Tick on the UI thread, so their handlers can
    ''' touch controls directly.
    ''' </summary>
    Friend WithEvents tmrRecog As System.Windows.Forms.Timer
    Friend WithEvents ImgList As System.Windows.Forms.ImageList
    Friend WithEvents openFileDlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tmrDelay As System.Windows.Forms.Timer
    Friend WithEvents ImgListSel As System.Windows.Forms.ImageList
    Friend WithEvents ColorDlg As System.Windows.Forms.ColorDialog
    Friend WithEvents SelectAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator_Bottom As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BringToFrontToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BringToBehindToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrDeleteStroke As System.Windows.Forms.Timer
    Friend WithEvents GCursor1 As gCursorLib.gCursor
    Friend WithEvents szTextBox As ZBobb.AlphaBlendTextBox
    Friend WithEvents lblDebug As System.Windows.Forms.Label
    Friend WithEvents picSub As System.Windows.Forms.PictureBox
    Friend WithEvents picShadows As System.Windows.Forms.PictureBox
    Friend WithEvents TransparentRichTextBox1 As TransparentRichTextBox
    Friend WithEvents picPenOverLeft As System.Windows.Forms.PictureBox
    Friend WithEvents picPenOverTop As System.Windows.Forms.PictureBox
    Friend WithEvents picPenOverRight As System.Windows.Forms.PictureBox
    Friend WithEvents picPenOverBottom As System.Windows.Forms.PictureBox
    Friend WithEvents picPenOver As System.Windows.Forms.PictureBox
    Friend WithEvents picEditLayer As System.Windows.Forms.PictureBox
    Friend WithEvents SendBookToEmail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConvertToNext As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConvertToText As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConvertToTitle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConvertToTag As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConvertToEmail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrSaveCache As System.Windows.Forms.Timer
    Friend WithEvents tmrPush As System.Windows.Forms.Timer
    Friend WithEvents tmrSaveFile As System.Windows.Forms.Timer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents btnExitFullScreen As System.Windows.Forms.PictureBox

#End Region

#Region " メンバー変数 "
    Const BRUSH_SAMPLING_CNT As Integer = 3
    Public frmMDI As MDIParent1forWPF
    Dim frmMainMenu As MainMenuStripControl
    ''' <summary>
    ''' Created with the form, so it starts as an empty list rather than Nothing.
    ''' </summary>
    Public convertFile As New List(Of String)
    Public defaultName As String
    Dim myStylus As RealTimeStylus
    Dim myInk As InkOverlay
    Dim myInkSub As InkCollector
    Dim myRecognizers As Recognizers
    ''' <summary>
    ''' These delegate fields hold one Microsoft.Ink handler each, typed with the delegate for that
    ''' ink event. They stay Nothing until something assigns them.
    ''' </summary>
    Dim MouseMovehandler As InkCollectorMouseMoveEventHandler
    Dim DeletingHandler As InkOverlayStrokesDeletingEventHandler
    Dim StrokeHandler As InkCollectorStrokeEventHandler
    Dim EditMovedHandler As InkOverlaySelectionMovedEventHandler
    Dim EditMovingHandler As InkOverlaySelectionMovingEventHandler
    Dim EditResizedHandler As InkOverlaySelectionResizedEventHandler
    Dim EditResizingHandler As InkOverlaySelectionResizingEventHandler
    Dim MouseDownHandler As InkCollectorMouseDownEventHandler
    Dim MouseUpHandler As InkCollectorMouseUpEventHandler
    Dim InkSelectHandler As InkOverlaySelectionChangedEventHandler
    Public bTextMode As Boolean
    Public BoardSave As CRedo
    Public m_nModeOld As Integer
    Public m_nSubModeOld As Integer
    Public m_nMode As Integer
    Public m_nSubMode As Integer
    Public m_PenThick As Integer
    Public m_HPenThick As Integer
    Public m_BPenThick As Integer
    Public m_FigThick As Integer
    Public currentPenColor As System.Drawing.Color
    Public m_FigColor As Color
    Public m_PenColor As Color
    Public m_HPenColor As Color
    Public m_BPenColor As Color
    Public m_TextColor As Color
    Public m_bMenuOpen As Boolean
    Public m_bDrag As Boolean
    Public m_bStreamInvalidateNeed As Boolean
    Dim m_bRealMouseDrag As Boolean
    Dim m_nPressOld As Single
    Dim m_bMouseDown As Boolean
    Dim m_ptMouseDown As PointF
    Dim m_ptMouseUp As PointF
    Dim m_ptMouseMove As PointF
    Dim m_DIMouseMove As PointF
    Dim m_ptGestureMove As PointF
    Dim m_rectMouseMove As Rectangle
    Dim m_szInput As String
    Dim m_bFreeEraseOK As Boolean
    ''' <summary>
    ''' Untyped ArrayList. Because Option Strict is On, every item read from it must be cast
    ''' explicitly to its element type before use, and the same holds for m_SelFig and m_ErsrCutArr.
    ''' </summary>
    Dim FigureL As New ArrayList
    Public m_nEraserThick As Single
    Private m_nEraserCursorWidth As Integer

    ''' <summary>
    ''' m_GroupFig and m_SelFig are built with the form, but m_ClipFig has no New and stays Nothing
    ''' until something assigns it. Code reading the clipboard list must allow for that.
    ''' </summary>
    Dim m_GroupFig As New CGroupFig
    Dim m_SelFig As New ArrayList
    Dim m_ClipFig As ArrayList
    Dim m_ptSelCenter As Drawing.PointF

    Private m_ShapeFig As CFigure
    Private m_ptInkCopy As Point

    ''' <summary>
    ''' These Graphics and Bitmap fields are declared without New, so each is Nothing until created.
    ''' They are Public, so other classes can read and draw on them directly.
    ''' </summary>
    Public m_GrBmp As System.Drawing.Graphics
    Public m_GrMain As System.Drawing.Graphics

    Public m_Bmp As System.Drawing.Bitmap

    Public m_GrLayer As System.Drawing.Graphics
    Public m_BmpLayer As System.Drawing.Bitmap
    Public m_EditLayer As System.Drawing.Graphics
    Public m_EditBmp As System.Drawing.Bitmap
    Public m_EditBackLayer As System.Drawing.Graphics
    Public m_EditBackBmp As System.Drawing.Bitmap

    Public m_picSubLayer As System.Drawing.Graphics
    ''' <summary>
    ''' Unlike imgattrMove below, imgattr is not constructed here. The Single()() fields have the
    ''' jagged shape that the ColorMatrix constructor accepts.
    ''' </summary>
    Dim imgattr As System.Drawing.Imaging.ImageAttributes
    Private values As Single()()
    Dim imgattrMove As New System.Drawing.Imaging.ImageAttributes
    Private valuesMove As Single()()
    ''' <summary>
    ''' A ColorMatrix built with no arguments is the identity matrix, so until its entries are
    ''' changed it leaves colours and alpha unchanged.
    ''' </summary>
    Dim colMatrix2 As New System.Drawing.Imaging.ColorMatrix

    Dim renderIdx As Integer
    Dim renderIdxSave As Integer
    Dim bRending As Boolean
    Private renderIdxDI As Integer

    Public m_frmOffice As OfficeMan.dlgRun
    Dim m_BmpLensAll As Drawing.Bitmap

    Dim m_Image As Image
    Dim m_bInkWorking As Boolean
    Dim m_RatePixelToInk As Double
    Public m_nMaxPage As Integer
    Public m_nMaxUndoBuf As Integer
    Public m_dZoomRate As Double
    Dim m_nZoomInx As Integer
    Dim m_Stroke As CPNFStroke
    Public m_DrawPen As System.Drawing.Pen

    Const PAPER_TOP_MARGIN As Integer = 20
    Const PAPER_L_MARGIN As Integer = 240
    Dim m_ptScroll As Point

    Const INCRE_POINT As Integer = 20
    Const INCRE_SIZE_W As Integer = 400

    Public m_MainOrgSize As Size

    Dim m_bPrintStart As Boolean
    Dim m_dAngleCpsT As Double
    Dim m_dAngleCpsS As Double
    Dim m_FigLast As CFigure
    Dim m_nClearGestureCnt As Integer

    Public m_szOPenFileName As String
    Public m_bModified As Boolean

    Dim m_bTouchRun As Boolean
    Dim RotateCursor As System.Windows.Forms.Cursor

    Public m_nFigModeSave As Integer
    Public m_nEraserModeSave As Integer

    Dim m_BackTopMargin As Integer
    Dim m_BackLeftMargin As Integer
    Dim m_bEditFigRedraw As Boolean

    Private m_bShiftPress As Boolean
    Public m_bEditLasso As Boolean
    Private m_EditPath As GraphicsPath

    Dim m_ErsrCutArr As ArrayList
    Private eraseCutArray As List(Of EraseCutItem)

    Dim m_FigAllRect As RectangleF

    Dim iPenGestureCnt As Integer
    Dim iHoverCur As Integer

    Private m_frmEvernoteLoading As frmEvernoteloading
    Private m_nPrintIndex As Integer
    Public m_nImportIndex As Integer
    Public m_nImportCnt As Integer
    Private m_bRedrawInvalidate As Boolean
    Private Const ONENOTE_PUSH_TIME As Integer = 10000
    Private Const ONENOTE_PUSH_ERR_TIME As Integer = 30000
    Private Const ONENOTE_SEND_SYNC As String = "ONENOTE_SEND_SYNC"
    Private m_IsOneNoteSyncBook As Boolean
    Private m_OnenotePushThread As Thread
    Private m_OnenoteThreadStop As Boolean
    Private streamDrawStatusCnt As Integer
    Private m_SaveLastImageCursor As Microsoft.Ink.Cursor
    Private m_SaveLineEraserCursor As Microsoft.Ink.Cursor
    Dim m_pRec As _pen_rec

    Private m_pRecUsb As SM_Rec
    Private m_nPentipStatus As Integer
    Private m_bDrawing As Boolean

    Private bEscapeLeft As Boolean
    Private bEscapeTop As Boolean
    Private bEscapeRight As Boolean
    Private bEscapeBottom As Boolean
    Private bEscapeDraw As Boolean

    Public m_bInkRec As Boolean
    Private m_bPen As Boolean
    Private m_InkStroke As CPNFStroke
    ''' <summary>
    ''' Declared with no bounds, so the array is Nothing until it is assigned or ReDim'd, and
    ''' indexing it before then throws.
    ''' </summary>
    Dim points() As Point

    Public m_GrSub As System.Drawing.Graphics

    Public RTBRotate As Double
    Public RTBfg As CFigure
    Public bFirstDataReceive As Boolean
    ''' <summary>
    ''' System.Timers.Timer raises Elapsed on a thread-pool thread unless a SynchronizingObject is
    ''' set. Elapsed handlers on this field, MarkerEraseTimer and PenSleepTimer must therefore
    ''' marshal to the UI thread before touching controls.
    ''' </summary>
    Public m_ClickTime As System.Timers.Timer             ' PNFからのクリック関連のタイマー処理
    Public ClickrecvTime As DateTime                      ' PNFからのクリック関連のタイマー処理での最後の受信時刻を記録
    Public nPenClick As Integer                           ' クリックしたペンの動作、未びつけの判断
    Public bPenRunning As Boolean                         ' PEN DAEMONが動いているかのフラグ
    Public bFirstPenStart As Boolean                      ' PEN DAEMONが動いて最初のペン入力を確認するフラグ
    Public frmPenSt As frmPenSleep
    Public bLastRightPage As Boolean
    Public nMakePage As Integer
    Private CallDelegateReadQ As frmGround.DelegateReadQ

    ' ブック同期用キュー
    Private OneNoteSendArr As New ArrayList
    ''' <summary>
    ''' The thread reference sits beside Boolean stop and pause flags of the same prefix;
    ''' m_OnenotePushThread pairs with m_OnenoteThreadStop in the same way.
    ''' </summary>
    Private m_ReadQThread As Thread
    Private m_ReadQThreadStop As Boolean
    Public m_ReadQThreadPause As Boolean
    Private m_ReadQRec As _readq_rec
    ''' <summary>
    ''' Subscribers receive the newly selected Color as the Action's single argument.
    ''' </summary>
    Public Event SelectedDefaultColorChanged As Action(Of Drawing.Color)

#Region "イベントをComponentModelのイベントに戻して変更"
    Private m_GestureStorke As CPNFStroke
    ''' <summary>
    ''' Initialised to a literal, so the field is never Nothing before use; the same holds for
    ''' PushBoardSync and FileDownLock.
    ''' </summary>
    Private extractSync As String = "extractSync"
    Private OldOpenImagePath As String
    Private MarkerEraseTime As DateTime
    Private MarkerEraseDefaultTime As TimeSpan
    Friend WithEvents MarkerEraseTimer As System.Timers.Timer
    Private penSleepLeftTime As Integer
    Friend WithEvents PenSleepTimer As System.Timers.Timer
    Private nDIErsrCursorWidth As Integer
    Private bDIErsrStep As Boolean
    Private Pen_Cnt As Integer

    '弾き表示デバック用変数
    Private m_DIStroke As CPNFStroke

    '弾き表示デバック用
    Private setDIStrokeSync As String

    Public bAccUseWk As String
    ''' <summary>
    ''' Raised through the ShowDIList event handler type; ScaleChanged below is a plain Action, so
    ''' its handlers take no arguments.
    ''' </summary>
    Public Event ShowDIList As ShowDIListEventHandler
    Private PushBoardSync As String = "PUSH_BOARD_SYNC"

    ' スクロールバー関連
    Private Const SB_HORZ As Integer = &H0
    ''' <summary>
    ''' SB_HORZ (0) and SB_VERT (1) are the standard Win32 identifiers that GetScrollPos and
    ''' SetScrollPos take as nBar.
    ''' </summary>
    Private Const SB_VERT As Integer = &H1
#End Region
    Public Event ScaleChanged As Action
    Dim eventCount As Integer
    Dim Loadingbar As List(Of Bitmap)
    Public bLoadTimer As Boolean
    Private BeforeRTBwidth As Integer
    Private BeforeRTBheight As Integer
    Private bMakeRTB As Boolean
    Private oldText As String
    Private InputoldText As String
    Private bTranparentRichTextBoxKeyEnter As Boolean
    Private recvEraserThick As Double
    Private FileDownLock As String = "FileDownLock"
    ''' <summary>
    ''' A ManualResetEvent, once set, stays signalled and releases every waiter until Reset is
    ''' called. This field has no New, so it is Nothing until constructed.
    ''' </summary>
    Private resetDone As Threading.ManualResetEvent
#End Region

    ''' <summary>
    ''' The debugger steps over this method and does not stop inside it.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only on an explicit Dispose call, when other managed objects may still
        ' be touched. On the finalizer path it is False, so only the base cleanup runs.
        If disposing Then
            ' components stays Nothing when the designer created no container, so the check avoids
            ' a null reference.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Runs on both paths, so the base form always gets to release its window handle and
        ' controls, even when disposing is False.
        MyBase.Dispose(disposing)

    End Sub

End Class
