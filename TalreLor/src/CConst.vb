''' <summary>
''' Canvas mode numbers under the names the drawing code uses (the program's mMode numbers:
''' 90 pen, 91 highlighter, 92 brush, 9 text, 13 ink edit, 71 figure edit, 96 lasso group,
''' 59 rotate and 60 move sub-modes).
''' </summary>
Public Module CConst
    Public Const PEN_FREE As Integer = 90
    Public Const HIGHLIGHTER As Integer = 91
    Public Const DRAWPEN As Integer = 90
    Public Const DRAWTEMP As Integer = 24
    Public Const PAGE As Integer = 90
    Public Const PAGEVIA As Integer = 91
    Public Const URL As Integer = 92
    Public Const TEXTEDIT As Integer = 9
    Public Const FIGTEXT As Integer = 9
    Public Const INKEDIT As Integer = 13
    Public Const FIGEDIT As Integer = 71
    Public Const FIGGROUP As Integer = 96
    Public Const FIGROTATE As Integer = 59
    Public Const FIGSIZE As Integer = 60
    Public Const PICTURE As Integer = 18
    Public Const FORM_FLASH As Integer = 20
    Public Const WEBCAM As Integer = 118
    Public Const VOICE As Integer = 101
    Public Const HTML As Integer = 200
End Module
