Imports System
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports Microsoft.VisualBasic

Namespace Global.BizCom

    ''' <summary>
    ''' Kinds of text that GetLocaleFont chooses a face for.
    ''' </summary>
    Public Enum TypeLocaleFont
        eFtFile = 4
        eFtAlphabetOrNoString = 5
    End Enum

    Public Enum LineType
        LINE_EN_UN_LATTIN = 6
    End Enum

    ''' <summary>
    ''' String ids of the canvas context menu and the full-screen button. Ids that name the same
    ''' command elsewhere in the program share its text.
    ''' </summary>
    Public Module PSMConst
        Public Const PSM_CUT_MENU As Integer = 1031
        Public Const PSM_COPY_MENU As Integer = 1032
        Public Const PSM_PASTE_MENU As Integer = 1033
        Public Const PSM_DELETE_MENU As Integer = 1034
        Public Const PSM_FRONT As Integer = 1051
        Public Const PSM_BEHIND As Integer = 1052
        Public Const PSM_SELECTALL_MENU As Integer = 1053
        Public Const PSM_ATTACH_MAIL_PAGE As Integer = 2101
        Public Const PSM_CONVERT_NEXT As Integer = 2102
        Public Const TOOLTIP_FULLSCREEN As Integer = 2103
    End Module

    Public Class PSM_Def
        Public Const DI_SMART_IMPORT As Integer = 2104
    End Class

    Public Class Resource_String_ko_KR
        Public Const uploading_evernote As Integer = 2105
    End Class

    ''' <summary>
    ''' Shared services of the program: the UI texts of the current locale, fonts, work folders,
    ''' message boxes and small conversions.
    ''' </summary>
    Public Class CBizCom

        Public Const APP_NAME As String = "Miralix"
        Public Const KOREA As Integer = 0

        Public Const OBVANOR_MODEL_ESKETCH As Integer = 1
        Public Const OBVANOR_MODEL_SMARTPEN As Integer = 2
        Public Const OBVANOR_MODEL_SMARTPEN2 As Integer = 3
        Public Const OBVANOR_MODEL_SMARTMAKER As Integer = 4
        Public Const OBVANOR_NOTE3 As Integer = 5

        Public Enum FontType
            ftUIFont = 7
        End Enum

        ''' <summary>
        ''' Texts of the login and streaming box. Each value is the id of its text.
        ''' </summary>
        Public Enum FUNC
            ADD = 2001
            ALL
            CONTENTS
            CUR_PAGE
            DELETE
            IMPORT
            LINKTO_COLLECTION
            LOGIN_CODE
            LOGIN_GROUP
            LOGIN_JOIN
            LOGIN_MINE
            LOGIN_NAME
            LOGIN_OWNER
            LOGIN_START_JOIN
            LOGIN_START_OWNER
            METHOD_PAPER
            MSG_FULLUSER
            MSG_NETERR
            MSG_NOTSTART
            MSG_STREAMEND
            MSG_WRONG_CODE
            NEW_NOTE
            NOTE
            NOTES
            NOTE_FROM
            NOTE_TO
            PASSWORD
            SEARCH
            STREAM_REQ
            STREAM_SERVER1
            STREAM_SERVER4
            STREAM_SERVERLIST
            STREAM_SERVER_ADDCOM
            STREAM_SERVER_ADDSVR
            TOOL_NEW
            WRITING_SURFACE
            XBELL_OALREDY
        End Enum

        ''' <summary>Root folder of the books; the main window fills it at start.</summary>
        Public Shared DEFAULT_PATH As String = String.Empty

        Private Shared ReadOnly LocaleIds As New Dictionary(Of String, Integer) From {
            {"Korean", 1042}, {"English", 1033}, {"Japanese", 1041}, {"Chinese1", 1028}, {"Chinese2", 2052}, {"German", 1031},
            {"French", 1036}, {"Italian", 1040}, {"Spanish", 1034}, {"Russian", 1049}, {"Portuguese", 1046}, {"Arabic", 1025}}

        ' Windows faces per locale; a face that is not installed gives way to the generic sans serif.
        Private Shared ReadOnly LocaleFaces As New Dictionary(Of String, String) From {
            {"Korean", "Malgun Gothic"}, {"Japanese", "Meiryo UI"}, {"Chinese1", "Microsoft JhengHei"},
            {"Chinese2", "Microsoft YaHei"}, {"Arabic", "Tahoma"}}
        Private Const LatinFace As String = "Segoe UI"

        Private Shared m_sLocale As String = "English"
        Private Shared m_English As Dictionary(Of Integer, String)
        Private Shared m_Texts As Dictionary(Of Integer, String)
        Private Shared ReadOnly m_Installed As New Dictionary(Of String, String)

        Public Shared Sub SetLocale(ByVal sLocale As String)
            m_sLocale = sLocale
            m_Texts = Nothing
        End Sub

        Public Shared Function GetLocale() As String
            Return m_sLocale
        End Function

        ''' <summary>Windows LCID of the current locale; unknown names count as English.</summary>
        Public Shared Function GetLocaleId() As Integer
            Dim nId As Integer
            If LocaleIds.TryGetValue(m_sLocale, nId) Then Return nId
            Return 1033
        End Function

        ''' <summary>The OS UI language as one of the locale names that SetLocale takes.</summary>
        Public Shared Function GetOSLanguage() As String
            Dim ci As CultureInfo = CultureInfo.CurrentUICulture
            Select Case ci.TwoLetterISOLanguageName
                Case "ko" : Return "Korean"
                Case "ja" : Return "Japanese"
                Case "zh"
                    If ci.Name.Contains("Hant") Or ci.Name.EndsWith("TW") Or ci.Name.EndsWith("HK") Or ci.Name.EndsWith("MO") Then Return "Chinese1"
                    Return "Chinese2"
                Case "de" : Return "German"
                Case "fr" : Return "French"
                Case "it" : Return "Italian"
                Case "es" : Return "Spanish"
                Case "ru" : Return "Russian"
                Case "pt" : Return "Portuguese"
                Case "ar" : Return "Arabic"
            End Select
            Return "English"
        End Function

        ''' <summary>
        ''' The UI text of an id in the current locale. A locale without its own table, or an id its
        ''' table lacks, gets the English text; an unknown id gets an empty string.
        ''' </summary>
        Public Shared Function PSMGetString(ByVal nId As Integer) As String
            If m_English Is Nothing Then m_English = LoadTexts("English")
            If m_Texts Is Nothing Then m_Texts = If(LoadTexts(m_sLocale), m_English)
            Dim sText As String = Nothing
            If m_Texts.TryGetValue(nId, sText) OrElse m_English.TryGetValue(nId, sText) Then Return sText
            Return String.Empty
        End Function

        ' Reads the embedded table PSMString.<locale>.txt: one "id<TAB>text" a line, "\n" for a line break.
        Private Shared Function LoadTexts(ByVal sLocale As String) As Dictionary(Of Integer, String)
            Dim stream As Stream = GetType(CBizCom).Assembly.GetManifestResourceStream("TalreLor.PSMString." & sLocale & ".txt")
            If stream Is Nothing Then Return Nothing
            Dim texts As New Dictionary(Of Integer, String)
            Using reader As New StreamReader(stream, Encoding.UTF8)
                Dim sLine As String = reader.ReadLine()
                While sLine IsNot Nothing
                    Dim nTab As Integer = sLine.IndexOf(ControlChars.Tab)
                    Dim nId As Integer
                    If nTab > 0 AndAlso Integer.TryParse(sLine.Substring(0, nTab), nId) Then
                        texts(nId) = sLine.Substring(nTab + 1).Replace("\n", vbCrLf)
                    End If
                    sLine = reader.ReadLine()
                End While
            End Using
            Return texts
        End Function

        ''' <summary>
        ''' A font family for a kind of text: the Latin face for eFtAlphabetOrNoString, the Korean face
        ''' for KOREA, and the current locale's face for every other kind.
        ''' </summary>
        Public Shared Function GetLocaleFont(ByVal nKind As Integer) As String
            Dim sFace As String = LatinFace
            If nKind = KOREA Then
                sFace = LocaleFaces("Korean")
            ElseIf nKind <> TypeLocaleFont.eFtAlphabetOrNoString AndAlso LocaleFaces.ContainsKey(m_sLocale) Then
                sFace = LocaleFaces(m_sLocale)
            End If
            SyncLock m_Installed
                If Not m_Installed.ContainsKey(sFace) Then
                    Dim sFound As String = FontFamily.GenericSansSerif.Name
                    Using fonts As New Drawing.Text.InstalledFontCollection()
                        For Each family As FontFamily In fonts.Families
                            If String.Equals(family.Name, sFace, StringComparison.OrdinalIgnoreCase) Then sFound = family.Name
                        Next
                    End Using
                    m_Installed(sFace) = sFound
                End If
                Return m_Installed(sFace)
            End SyncLock
        End Function

        ''' <summary>A message box with the program's title.</summary>
        Public Shared Function PNFMsgBox(ByVal Prompt As Object, Optional ByVal Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly) As MsgBoxResult
            Return CType(MessageBox.Show(CStr(Prompt), APP_NAME, CType(Buttons And 7, MessageBoxButtons),
                                         CType(Buttons And &H70, MessageBoxIcon), CType(Buttons And &H300, MessageBoxDefaultButton)), MsgBoxResult)
        End Function

        Public Shared Function ZENDERIOMsgBox(ByVal Prompt As Object, Optional ByVal Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly) As MsgBoxResult
            Return PNFMsgBox(Prompt, Buttons)
        End Function

        ''' <summary>Working area of the monitor that holds the window, or of the primary monitor.</summary>
        Public Shared Function GetWorkingMonitorRect(Optional ByVal hWnd As IntPtr = Nothing) As Rectangle
            If hWnd = IntPtr.Zero Then Return Screen.PrimaryScreen.WorkingArea
            Return Screen.FromHandle(hWnd).WorkingArea
        End Function

        ' Pen widths of the thickness indexes 0..5 on a canvas whose longer side is ThickBaseSide pixels.
        Private Shared ReadOnly ThickTable() As Single = {1.0F, 2.0F, 3.5F, 5.0F, 8.0F, 12.0F}
        Private Const ThickBaseSide As Single = 1000.0F

        ''' <summary>
        ''' Pen width in pixels of a thickness index, scaled with the canvas so that a stroke keeps
        ''' its look on every canvas size. An empty canvas gives the unscaled width.
        ''' </summary>
        Public Shared Function GetRealThick(ByVal nThickIdx As Integer, ByVal canvas As SizeF) As Single
            Dim fWidth As Single = ThickTable(Math.Max(0, Math.Min(ThickTable.Length - 1, nThickIdx)))
            Dim fSide As Single = Math.Max(canvas.Width, canvas.Height)
            If fSide <= 0 Then Return fWidth
            Return fWidth * fSide / ThickBaseSide
        End Function

        ''' <summary>UTF-8 text of a zero-padded field, without the padding.</summary>
        Public Shared Function TrimByte(ByVal bytes As Byte()) As String
            Return Encoding.UTF8.GetString(bytes).TrimEnd(ChrW(0))
        End Function

        ''' <summary>UTF-8 text of a field up to its first zero byte.</summary>
        Public Shared Function TrimCutString(ByVal bytes As Byte()) As String
            Dim nEnd As Integer = Array.IndexOf(bytes, CByte(0))
            Return Encoding.UTF8.GetString(bytes, 0, If(nEnd < 0, bytes.Length, nEnd))
        End Function

        ''' <summary>Cuts a value to two decimals.</summary>
        Public Shared Function Truncate(ByVal dValue As Double) As Double
            Return Math.Truncate(dValue * 100) / 100
        End Function

        ''' <summary>
        ''' An image larger than the working area of the primary monitor is scaled down to fit it,
        ''' keeping its proportions; a smaller image is returned as it is.
        ''' </summary>
        Public Shared Function LimitSizeImage(ByVal img As Image) As Image
            Dim rcLimit As Rectangle = GetWorkingMonitorRect()
            Dim dRate As Double = Math.Min(rcLimit.Width / img.Width, rcLimit.Height / img.Height)
            If dRate >= 1 Then Return img
            Dim bmp As New Bitmap(img, Math.Max(1, CInt(img.Width * dRate)), Math.Max(1, CInt(img.Height * dRate)))
            img.Dispose()
            Return bmp
        End Function

        ''' <summary>Value of a key in a section of DEFAULT_PATH\Miralix.ini, or an empty string.</summary>
        Public Shared Function FileIniLoad(ByVal sSection As String, ByVal sKey As String) As String
            Dim sFile As String = DEFAULT_PATH & "\Miralix.ini"
            If Not File.Exists(sFile) Then Return String.Empty
            Dim bInSection As Boolean = False
            For Each sRaw As String In File.ReadAllLines(sFile)
                Dim sLine As String = sRaw.Trim()
                If sLine.StartsWith("[") AndAlso sLine.EndsWith("]") Then
                    bInSection = String.Equals(sLine.Substring(1, sLine.Length - 2).Trim(), sSection, StringComparison.OrdinalIgnoreCase)
                ElseIf bInSection AndAlso sLine.Contains("=") Then
                    Dim nEq As Integer = sLine.IndexOf("="c)
                    If String.Equals(sLine.Substring(0, nEq).Trim(), sKey, StringComparison.OrdinalIgnoreCase) Then Return sLine.Substring(nEq + 1).Trim()
                End If
            Next
            Return String.Empty
        End Function

        Public Shared Function GetAppVersionString() As String
            Return Application.ProductVersion
        End Function

        ' Work folders under DEFAULT_PATH, made when they are missing.
        Private Shared Function GetWorkDir(ByVal sName As String) As String
            Dim sDir As String = DEFAULT_PATH & "\" & sName
            Directory.CreateDirectory(sDir)
            Return sDir
        End Function

        Public Shared Function GetCacheDir() As String
            Return GetWorkDir("Cache")
        End Function

        Public Shared Function GetPushDir() As String
            Return GetWorkDir("Push")
        End Function

        Public Shared Function GetAutoSaveDir() As String
            Return GetWorkDir("AutoSave")
        End Function

        Public Shared Function GetWebCashDir() As String
            Return GetWorkDir("WebCache")
        End Function

    End Class

End Namespace
