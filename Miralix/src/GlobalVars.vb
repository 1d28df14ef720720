Imports Microsoft.Ink
Imports System.Windows.Controls.Primitives
Imports Microsoft.VisualBasic.CallType
Imports System.Net.Json

''' <summary>
''' Module members are shared program-wide; every form reads and changes one copy.
''' </summary>
Module GlobalVars
  ''' <summary>
  ''' The six thickness levels hold consecutive values 0 to 5.
  ''' </summary>
  Public g_LThick1 As Integer = 0
  Public g_LThick2 As Integer = 1
  Public g_LThick3 As Integer = 2
  Public g_LThick4 As Integer = 3
  Public g_LThick5 As Integer = 4
  Public g_LThick6 As Integer = 5

  Public g_EThickB As Integer = 38   'Big Eraser
  Public g_EThickS As Integer = 6   'Small Eraser
  ''' <summary>
  ''' Integer fields without initializers start at 0, meaning Line shape, default arrow and no
  ''' single-click function.
  ''' </summary>
  Public g_LineShape As Integer     '0 - Line, 1 - Open Curve, 2 - Close Curve, 3 - Rectangle, 4 - Round Rectangle, 5 - Ellipse
  Public g_ArrowType As Integer     '0 - Default, 1 - Left, 2 - Right, 3 - Both
  Public g_FigFillYn As Boolean     'Figure Fill

  Public g_AlphaVal As Integer      'Alpha Value
  Public g_PageViewYn As Boolean    'Page View Option
  Public g_FigTextViewYn As Boolean    'Text Opacity
  ''' <summary>
  ''' Alpha is the first argument, so this is fully opaque white.
  ''' </summary>
  Public mTransColor As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 255, 255, 255)
  Public g_StrokeCorrectionYn As Boolean   'Stroke Correction

  Public g_PageOrientation As Integer   'Page Orientation
  Public g_CompanyName As String     'Company Name

  Public g_RightDoubleClick As Integer   '0--> Charactor't 1-->Starting Circle, 2-->Ending Circle, 3-->Arrows 4-->Color
  Public g_FnDoubleClick As Integer      'Funtions on Pen Double click. 0-->None, 1--> Change width, 2-->Color, 3-->Style
  Public g_FnSingleClick As Integer      'Function on Pen Single Click  0-->None, 1-->Width, 2-->Color, 3--> Style

  Public g_Hovering As Boolean      'Hovering Yes/No
  Public g_NoteMode As Boolean      'Note Mode Yes/No
  Public g_PenTouch As Integer      '0, 1, 2   

  Public g_BrushFactor As Integer 'Brush
  Public g_BrushShape As Integer 'Shape shape of the brush
  '0-->Cir, 1-->Rect, 2-->Cross, 3-->Triangle, 4-->Pentagon, 5-->Image

End Module
