' Holds the module-level state and helpers that the rest of the program shares. These cover
' settings kept under a per-user registry key, locale and display-language lookups, export and
' thumbnail sizing, file naming, logging, and the enums, message numbers and native declarations
' used elsewhere. All registry access goes through GetRegistryKey, which either opens the settings
' key read-only or creates it writable. The typed loaders read through GetRegistryValue, which
' writes the default back whenever a value is missing or empty. Locale state lives in mLocale:
' GetLocale or SetLocale fills it and hands it to CBizCom, and GetLanguage, GetCulture and
' GetDisplayDIFile read it. Sizing depends on the public fields sAttachQuality and scaleState, and
' the packed structures fix the byte layouts exchanged with the BTlib library.
Imports System.Runtime.InteropServices
Imports BizCom
Imports TalreLor
Imports System.Windows.Interop
Imports System.Runtime.CompilerServices
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Text
Imports System.Globalization
Imports System.Web.Script.Serialization
Imports System.Reflection

Module Module1
    Public Delegate Sub ShowObvanorMsg_delegate(sMsg As String)
    Public Delegate Function ShowObvanorMessageBoxOkCancel(sMsg As String) As System.Windows.Forms.DialogResult
    ''' <summary>
    ''' ShowObvanorMessageBoxOkCancel2 returns the dialog result and also hands back a second
    ''' Boolean through its ByRef parameter, so a caller reads both after the call.
    ''' </summary>
    Public Delegate Function ShowObvanorMessageBoxOkCancel2(sMsg As String, bAskDntShow As Boolean, ByRef bAskDntShowRtn As Boolean) As System.Windows.Forms.DialogResult
    Public Delegate Sub SetBatteryInfo_Delegate(nPenBattery As Integer, nStationBattery As Integer)
    Public Delegate Sub ShowDeviePosition_delegate(rect As System.Drawing.Rectangle, position As Integer)

    Public Const G_APP_NAME As String = "Miralix"

    '/////////////////////////////////////////////////////////////
    Public Enum StationPosition
        ''' <summary>
        ''' Values run from NONE = 0 to BOTH = 5. DEFAULT is an alias of BOTTOM (4), not a further
        ''' position, so a test against DEFAULT also matches BOTTOM.
        ''' </summary>
        NONE
        TOP
        LEFT
        RIGHT
        BOTTOM
        BOTH
        [DEFAULT] = BOTTOM
    End Enum


    ''' <summary>
    ''' Members start at 1, so a variable left at its default of 0 matches neither of them.
    ''' </summary>
    Public Enum EnumOnenoteSatus
        Loading = 1
        LoadingEnd = 2
    End Enum
    Public Sub MyConsoleWrite(format As String)
    End Sub
    Public Sub MyConsoleWrite(format As String, args() As Object)
    End Sub

    Public Sub ConsoleWriteLine(format As String)
    End Sub

    ''' <summary>
    ''' Prompts with only an OK button are first written to the console and the log file through
    ''' ConsoleWriteLineErr; prompts with other buttons are only shown. The caption comes from
    ''' G_APP_NAME, and the return value is the button the user pressed.
    ''' </summary>
    Public Function MsgBoxx(ByVal Prompt As Object, Optional ByVal Buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal Title As Object = "") As MsgBoxResult
        If Buttons = MsgBoxStyle.OkOnly Then
            ' Prompt is passed as the format string with no arguments. Braces in the text
            ' therefore make String.Format throw; ConsoleWriteLineErr swallows that and writes no
            ' log line, but the box below still appears.
            ConsoleWriteLineErr(Prompt)
        End If
        Return MsgBox(Prompt, Buttons, G_APP_NAME)
    End Function

    ''' <summary>
    ''' Shows ObvanorMsgBox modally and disposes it once the user closes it.
    ''' </summary>
    Public Sub ShowMsgBox(sMsg As String)
        Dim dlg As New ObvanorMsgBox(sMsg, Nothing)
        dlg.ShowDialog()
        dlg.Dispose()
    End Sub

    Public Sub ConsoleWriteLine(format As String, ParamArray arg As Object())
    End Sub

    ''' <summary>
    ''' Writes to the console, then appends a line stamped MM/dd/yy H:mm:ss to a fixed log file. Any
    ''' failure opening or writing the file is swallowed, so logging never stops the caller. The
    ''' console write sits inside the Try as well.
    ''' </summary>
    Public Sub ConsoleWriteLineErr(format As String, ParamArray arg As Object())

        Try
            Console.WriteLine(format, arg)
            ' OpenTextFileWriter is called with True, which opens the file in append mode, so
            ' earlier entries are kept and each call adds one line.
            Dim path As String = "c:\temp\miralix.log"
            Dim wr As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(path, True)
            ' The stamp uses H, a 24-hour hour without a leading zero, and two spaces separate it
            ' from the message, which is formatted again here with the same arguments.
            wr.WriteLine(String.Format("{0:MM/dd/yy H:mm:ss}", Now) + "  " + String.Format(format, arg))
            wr.Close()

        Catch ex As Exception
        End Try
    End Sub

    'FONT STYLE
    Public Function FontStyleByFontName(ByVal szFontName As String) As System.Drawing.FontStyle
        ' Returns the first style the family supports, checked in the order Regular, Bold, Italic,
        ' Strikeout, Underline; a family with no regular face but a bold one yields Bold. An
        ' unknown family name makes the FontFamily constructor throw ArgumentException, which the
        ' Catch turns into Regular.
        Try

            ' Using disposes the family on every Return inside the block, not only when control
            ' falls out of it.
            Using newFontFamily As System.Drawing.FontFamily = New System.Drawing.FontFamily(szFontName)

            If (newFontFamily.IsStyleAvailable(System.Drawing.FontStyle.Regular)) Then
                Return System.Drawing.FontStyle.Regular

            ElseIf (newFontFamily.IsStyleAvailable(System.Drawing.FontStyle.Bold)) Then
                Return System.Drawing.FontStyle.Bold

            ElseIf (newFontFamily.IsStyleAvailable(System.Drawing.FontStyle.Italic)) Then
                Return System.Drawing.FontStyle.Italic

            ElseIf (newFontFamily.IsStyleAvailable(System.Drawing.FontStyle.Strikeout)) Then
                Return System.Drawing.FontStyle.Strikeout

            ElseIf (newFontFamily.IsStyleAvailable(System.Drawing.FontStyle.Underline)) Then
                Return System.Drawing.FontStyle.Underline
            End If
            End Using

            ' Reached only when the family reports none of the five styles.
            Return System.Drawing.FontStyle.Regular

        Catch ex As Exception
            Return System.Drawing.FontStyle.Regular
        End Try
    End Function

    '/////////////////////////////////////////////////////////////
    Public Sub PowerSaveOff()
        ' ES_CONTINUOUS combined with ES_DISPLAY_REQUIRED keeps the display from turning off for
        ' as long as the flag stays set. The setting belongs to the calling thread and lasts until
        ' PowerSaveOn, or another continuous call from that thread, replaces it.
        ConsoleWriteLine("PowerSaveOff")
        SetThreadExecutionState(EXECUTION_STATE.ES_CONTINUOUS Or EXECUTION_STATE.ES_DISPLAY_REQUIRED)

    End Sub
    '/////////////////////////////////////////////////////////////
    Public Sub PowerSaveOn()
        ConsoleWriteLine("PowerSaveOn")
        ' ES_CONTINUOUS on its own clears the display requirement set by PowerSaveOff, so the
        ' normal idle timers apply again; it changes only the state set from this same thread.
        SetThreadExecutionState(EXECUTION_STATE.ES_CONTINUOUS)
    End Sub

    ''' <summary>
    ''' regWord is only read. A missing or empty value is written back through SetRegistryKey, which
    ''' opens its own writable key, so the default is stored on the first read; for example, an
    ''' absent PenThreshold with default 25 stores "25" and returns 25. A stored value goes through
    ''' Integer.Parse, which throws FormatException for non-numeric text and OverflowException
    ''' outside the Int32 range, and the exception reaches the caller.
    ''' </summary>
    Public Function GetRegistryValue(regWord As Microsoft.Win32.RegistryKey, regKey As String, nValue As Integer) As Integer
        Dim sValue = CStr(regWord.GetValue(regKey, ""))
        If (String.IsNullOrEmpty(sValue)) Then
            SetRegistryKey(regKey, nValue)
            Return nValue
        End If
        Return Integer.Parse(sValue)
    End Function

    ''' <summary>
    ''' Applies the same read-or-seed rule to text. An empty stored string counts as missing, so an
    ''' empty value is never kept: the next read replaces it with sValue.
    ''' </summary>
    Public Function GetRegistryValue(regWord As Microsoft.Win32.RegistryKey, regKey As String, sValue As String) As String
        Dim sReturn = CStr(regWord.GetValue(regKey, ""))
        If (String.IsNullOrEmpty(sReturn)) Then
            SetRegistryKey(regKey, sValue)
            Return sValue
        End If
        Return sReturn
    End Function

    ''' <summary>
    ''' With bOpen True, the settings key is opened read-only, and the call returns False when the
    ''' key has not been created yet. With bOpen False, the whole path is created if needed and
    ''' opened for writing. The key reaches the caller through the ByRef argument, and the caller
    ''' must close it.
    ''' </summary>
    Public Function GetRegistryKey(ByRef regWord As Microsoft.Win32.RegistryKey, bOpen As Boolean) As Boolean
        Dim regCu As Microsoft.Win32.RegistryKey = [Microsoft].Win32.Registry.CurrentUser

        If bOpen Then
            ' The path is chosen from Environment.Is64BitOperatingSystem. The bitness of the
            ' operating system, not of the process, decides which of the two paths is read and
            ' written.
            If [Environment].Is64BitOperatingSystem Then
                regWord = regCu.OpenSubKey("Software\Wow6432Node\PNF\Miralix\Settings")
            Else
                regWord = regCu.OpenSubKey("Software\PNF\Miralix\Settings")
            End If
        Else
            If [Environment].Is64BitOperatingSystem Then
                regWord = regCu.CreateSubKey("Software\Wow6432Node\PNF\Miralix\Settings", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
            Else
                regWord = regCu.CreateSubKey("Software\PNF\Miralix\Settings", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
            End If
        End If

        regCu.Dispose()
        If regWord Is Nothing Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Every value is stored as a registry string: a String is written as it is and anything else
    ''' through Convert.ToString, so the integer 25 becomes the text "25" that GetRegistryValue
    ''' later parses back. regValue must not be Nothing, since GetType is called on it. When
    ''' GetRegistryKey returns False, nothing is written.
    ''' </summary>
    Public Sub SetRegistryKey(regKey As String, regValue As Object)
        Dim regWord As Microsoft.Win32.RegistryKey = Nothing

        If GetRegistryKey(regWord, False) Then
            If regValue.GetType().Name.Equals("String") Then
                regWord.SetValue(regKey, regValue)
            Else
                regWord.SetValue(regKey, Convert.ToString(regValue))
            End If

            regWord.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' There are three outcomes. When the key exists and holds it, the stored OCRLang text is
    ''' returned. When the key exists but OCRLang is missing or empty, the text CBizCom.PSMGetString
    ''' gives for 1253 is returned. When the settings key does not exist at all, the current
    ''' language name from GetLanguage is returned. Unlike GetRegistryValue, this never writes a
    ''' default back.
    ''' </summary>
    Public Function GetOCRSelectLanguage() As String
        Dim regWord As Microsoft.Win32.RegistryKey = Nothing
        Dim sReturn As String = String.Empty
        ' The key is closed before the value is tested, so neither return path leaves it open.
        If GetRegistryKey(regWord, True) Then
            sReturn = CStr(regWord.GetValue("OCRLang", String.Empty))
            regWord.Close()
            If (String.IsNullOrEmpty(sReturn)) Then
                Return CBizCom.PSMGetString(1253)
            End If
            Return sReturn
        End If


        Return GetLanguage()
    End Function

    ''' <summary>
    ''' Holds a language name such as "English" or "Chinese1". It starts as "English" so that
    ''' GetLanguage has a value before GetLocale runs, and GetLocale uses it as the default it seeds
    ''' into the registry.
    ''' </summary>
    Private mLocale As String = "English"
    Public Function GetLanguage() As String
        Return mLocale
    End Function
    ''' <summary>
    ''' Updates memory, the LocalLang registry value and CBizCom together, so all three agree after
    ''' the call. Any name is accepted; names missing from the lists in GetCulture and
    ''' GetDisplayLanguage fall to their Else branches.
    ''' </summary>
    Public Sub SetLocale(sLang As String)
        mLocale = sLang
        SetRegistryKey("LocalLang", mLocale)
        CBizCom.SetLocale(mLocale)
    End Sub

    ''' <summary>
    ''' Restores the language. When the settings key exists, LocalLang is read with the current
    ''' mLocale as the default, and an empty value is seeded with it. When the key is missing, the
    ''' OS language reported by CBizCom is used instead and SetRegistryKey creates the key to store
    ''' it, so a later call takes the first branch.
    ''' </summary>
    Public Sub GetLocale()
        Dim useDefault As Boolean = False
        Dim applicationKey As Microsoft.Win32.RegistryKey
        Dim sTemp As String = String.Empty
        applicationKey = Nothing
        If GetRegistryKey(applicationKey, True) Then
            sTemp = GetRegistryValue(applicationKey, "LocalLang", mLocale)
            applicationKey.Close()
        Else
            sTemp = CStr(CBizCom.GetOSLanguage())
            SetRegistryKey("LocalLang", sTemp)
        End If
        mLocale = sTemp
        CBizCom.SetLocale(mLocale)
    End Sub


    ''' <summary>
    ''' Maps the current language name to one of two numeric code sets: the first when bOCR is True,
    ''' the second otherwise. Unknown names give 0 in the first set and 1033 in the second, the same
    ''' codes that English maps to. Arabic appears only in the second list, so with bOCR True it
    ''' also gets 0.
    ''' </summary>
    Public Function GetCulture(bOCR As Boolean) As Integer
        If bOCR Then
            Dim cc = GetLanguage()
            If cc = "Korean" Then
                Return 1
            ElseIf cc = "English" Then
                Return 0
            ElseIf cc = "Japanese" Then
                Return 6
            ElseIf cc = "Chinese1" Then
                Return 9
            ElseIf cc = "Chinese2" Then
                Return 10
            ElseIf cc = "German" Then
                Return 3
            ElseIf cc = "French" Then
                Return 4
            ElseIf cc = "Italian" Then
                Return 5
            ElseIf cc = "Spanish" Then
                Return 2
            ElseIf cc = "Russian" Then
                Return 8
            ElseIf cc = "Portuguese" Then
                Return 7
            Else
                Return 0
            End If

        Else
            Dim cc = GetLanguage()
            If cc = "Korean" Then
                Return 1042
            ElseIf cc = "English" Then
                Return 1033
            ElseIf cc = "Japanese" Then
                Return 1041
            ElseIf cc = "Chinese1" Then
                Return 1028
            ElseIf cc = "Chinese2" Then
                Return 2052
            ElseIf cc = "German" Then
                Return 1031
            ElseIf cc = "French" Then
                Return 1036
            ElseIf cc = "Italian" Then
                Return 1040
            ElseIf cc = "Spanish" Then
                Return 1034
            ElseIf cc = "Russian" Then
                Return 1049
            ElseIf cc = "Portuguese" Then
                Return 1046
            ElseIf cc = "Arabic" Then
                Return 1025
            Else
                Return 1033
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns True when source is exactly one of the untitled labels below, or is empty. Matching
    ''' is exact through String.Equals, so case, surrounding spaces and the trailing space in the
    ''' Russian entry all count. source must not be Nothing, because Equals is called on it before
    ''' the empty check is reached.
    ''' </summary>
    Public Function IsNoTitleText(source As String) As Boolean
        If source.Equals("제목없음") Then 'for korean
            Return True
        ElseIf source.Equals("No title") Then 'for English
            Return True
        ElseIf source.Equals("Sin título") Then 'for Spanish
            Return True
        ElseIf source.Equals("Kein Titel") Then 'for German
            Return True
        ElseIf source.Equals("Non esiste il titolo") Then 'for Italian
            Return True
        ElseIf source.Equals("Aucun titre") Then 'for French
            Return True
        ElseIf source.Equals("題名なし") Then 'for Japanese
            Return True
        ElseIf source.Equals("无标题") Then 'for Chinese1
            Return True
        ElseIf source.Equals("無標題") Then 'for Chinese2
            Return True
        ElseIf source.Equals("Sem título") Then 'for Portuguese
            Return True
        ElseIf source.Equals("Нет заголовка ") Then 'for Russian
            Return True
        ElseIf source.Equals("لا يوجد عنوان") Then 'for Arabic
            Return True

        ElseIf String.IsNullOrEmpty(source) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Turns an internal language name into the text CBizCom.PSMGetString gives for its number. The
    ''' numbers 1079 to 1090 pair one to one with the twelve names, and any other name, including
    ''' Nothing, gets the text for 1267.
    ''' </summary>
    Public Function GetDisplayLanguage(sLang As String) As String
        Dim sReturn = String.Empty

        Select Case sLang
            Case "Korean"
                sReturn = CBizCom.PSMGetString(1079)
            Case "English"
                sReturn = CBizCom.PSMGetString(1080)
            Case "Japanese"
                sReturn = CBizCom.PSMGetString(1083)
            Case "Chinese1"
                sReturn = CBizCom.PSMGetString(1081)
            Case "Chinese2"
                sReturn = CBizCom.PSMGetString(1082)
            Case "German"
                sReturn = CBizCom.PSMGetString(1084)
            Case "French"
                sReturn = CBizCom.PSMGetString(1085)
            Case "Italian"
                sReturn = CBizCom.PSMGetString(1086)
            Case "Spanish"
                sReturn = CBizCom.PSMGetString(1087)
            Case "Russian"
                sReturn = CBizCom.PSMGetString(1088)
            Case "Portuguese"
                sReturn = CBizCom.PSMGetString(1089)
            Case "Arabic"
                sReturn = CBizCom.PSMGetString(1090)
            Case Else
                sReturn = CBizCom.PSMGetString(1267)
        End Select

        Return sReturn
    End Function

    ''' <summary>
    ''' bData chooses between the EVERNOTESELECTDATA and EVERNOTESELECTIMAGE values. When the
    ''' settings key exists, a missing value is seeded as 0 and 0 is returned. When the key itself
    ''' is absent, 0 is returned and nothing is written.
    ''' </summary>
    Public Function EvernoteSyncSelect_RegLoad(bData As Boolean) As Integer
        Dim regWord As Microsoft.Win32.RegistryKey = Nothing
        Dim nReturn As Integer = 0
        If GetRegistryKey(regWord, True) Then
            If bData Then
                nReturn = GetRegistryValue(regWord, EVERNOTESELECTDATA, nReturn)
            Else
                nReturn = GetRegistryValue(regWord, EVERNOTESELECTIMAGE, nReturn)
            End If
            regWord.Close()
        End If
        Return nReturn
    End Function

    ''' <summary>
    ''' Uses the same read-or-seed pattern with default 0, on the DROPBOXSELECT value.
    ''' </summary>
    Public Function DropboxSyncSelect_RegLoad() As Integer
        Dim regWord As Microsoft.Win32.RegistryKey = Nothing
        Dim nReturn As Integer = 0
        If GetRegistryKey(regWord, True) Then
            nReturn = GetRegistryValue(regWord, DROPBOXSELECT, nReturn)
            regWord.Close()
        End If
        Return nReturn
    End Function

    ''' <summary>
    ''' Uses the same read-or-seed pattern with default 0, on the ONENOTESELECT value.
    ''' </summary>
    Public Function OnenoteSyncSelect_RegLoad() As Integer
        Dim regWord As Microsoft.Win32.RegistryKey = Nothing
        Dim nReturn As Integer = 0
        If GetRegistryKey(regWord, True) Then
            nReturn = GetRegistryValue(regWord, ONENOTESELECT, nReturn)
            regWord.Close()
        End If
        Return nReturn
    End Function

    ''' <summary>
    ''' The default is DEFAULTPENTRESHOLD (25). It is returned unchanged when the key is missing,
    ''' and seeded into PENTHRESHOLD when only the value is missing.
    ''' </summary>
    Public Function PenThreshold_RegLoad() As Integer
        Dim regWord As Microsoft.Win32.RegistryKey = Nothing
        Dim nReturn As Integer = DEFAULTPENTRESHOLD
        If GetRegistryKey(regWord, True) Then
            nReturn = GetRegistryValue(regWord, PENTHRESHOLD, nReturn)
            regWord.Close()
        End If
        Return nReturn
    End Function

    ''' <summary>
    ''' These are nCmdShow arguments for ShowWindow: SW_HIDE hides the window, SW_SHOWNORMAL shows
    ''' and activates it, SW_MINIMIZE minimizes it, and SW_RESTORE brings a minimized window back to
    ''' its earlier size and position.
    ''' </summary>
    Public Const SW_HIDE As Single = 0
    Public Const SW_SHOWNORMAL As Single = 1
    Public Const SW_MINIMIZE As Single = 6
    Public Const SW_RESTORE As Integer = 9
    Public Const WM_NCLBUTTONDBLCLK As Integer = &HA3    '   %163
    ''' <summary>
    ''' ShowWindow's result tells whether the window was visible before the call, not whether the
    ''' call succeeded.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Function ShowWindow(ByVal hwnd As IntPtr, ByVal nCmdShow As Integer) As Boolean
    End Function
    ''' <summary>
    ''' PostMessage queues the message and returns at once, without waiting for the target window to
    ''' handle it; False means the message could not be queued.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
   Public Function [PostMessage](ByVal hWnd As System.IntPtr, ByVal Msg As UInt32, ByVal wParam As System.IntPtr, ByVal lParam As System.IntPtr) As Boolean

    End Function
    ''' <summary>
    ''' Declared with EXECUTION_STATE so that the flags below can be combined with Or; the result is
    ''' the previous state, or zero on failure.
    ''' </summary>
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Function SetThreadExecutionState(ByVal esFlags As EXECUTION_STATE) As Long
    End Function

    ' Enumeration of the different events that can be
    ' sent as Execution State Flags
    Public Enum EXECUTION_STATE
        ''' <summary>
        ''' ES_CONTINUOUS makes the other flags persist until the next call, instead of only
        ''' resetting the idle timer once.
        ''' </summary>
        ES_CONTINUOUS = &H80000000
        ES_DISPLAY_REQUIRED = &H2
        ES_SYSTEM_REQUIRED = &H1
        ES_AWAYMODE_REQUIRED = &H40
    End Enum

    ''' <summary>
    ''' Message numbers from WM_USER (0x400) upward are free for private use, so these offsets do
    ''' not collide with system messages; WM_RETURNMESSAGE, for example, is 0x401.
    ''' </summary>
    Public Const WM_USER As Integer = &H400
    Public Const WM_RETURNMESSAGE As Integer = (WM_USER + 1)
    Public Const WM_GESTUREMESSAGE As Integer = (WM_USER + 2)
    Public Const WM_PENCONDITION As Integer = (WM_USER + 3)
    Public Const WM_ERASER_ON As Integer = (WM_USER + 4)
    Public Const WM_SHOWLIST As Integer = (WM_USER + 5)
    Public Const WM_DI_START As Integer = (WM_USER + 6)
    Public Const WM_DI_OK As Integer = (WM_USER + 7)
    Public Const WM_DI_FAIL As Integer = (WM_USER + 8)
    Public Const WM_DI_REMOVEOK As Integer = (WM_USER + 9)
    Public Const WM_DI_ACC As Integer = (WM_USER + 10)
    Public Const WM_DISCONNECTPEN As Integer = (WM_USER + 11)
    Public Const WM_DOWNLOAD_COMPLEATE As Integer = (WM_USER + 12)
    Public Const WM_DI_NEWPAGE As Integer = (WM_USER + 13)
    Public Const WM_DI_PAGE_NUM As Integer = (WM_USER + 14)
    Public Const WM_DI_CHANGE_STATION As Integer = (WM_USER + 15)
    Public Const WM_DISCONNECTUSB As Integer = (WM_USER + 16)
    Public Const WM_DI_DUPLICATE As Integer = (WM_USER + 17)
    Public Const WM_MCU_VERSION As Integer = (WM_USER + 18)
    Public Const WM_TIMERRESET As Integer = (WM_USER + 19)
    ''' <summary>
    ''' WM_LOST_PEN and WM_RESTORE_BOARD share the value WM_USER + 20, and no constant uses WM_USER
    ''' + 38 or + 39.
    ''' </summary>
    Public Const WM_LOST_PEN As Integer = (WM_USER + 20)
    Public Const WM_RESTORE_BOARD As Integer = (WM_USER + 20)
    Public Const WM_CLEARALL_BOARD As Integer = (WM_USER + 21)
    Public Const WM_SAVEFILE_BOARD As Integer = (WM_USER + 22)
    Public Const WM_PRINT_BOARD As Integer = (WM_USER + 23)
    Public Const WM_HIDE_BOARD As Integer = (WM_USER + 24)
    Public Const WM_HIDE_TOOLBAR As Integer = (WM_USER + 25)
    Public Const WM_MAGNIFIER_STOP As Integer = (WM_USER + 26)
    Public Const WM_NOTE_EVENT As Integer = (WM_USER + 27)
    Public Const WM_EXIT_BOARD As Integer = (WM_USER + 28)
    Public Const WM_EXIT_IMAGEPRINT As Integer = (WM_USER + 29)
    Public Const WM_FNBTN_DBCLICK As Integer = (WM_USER + 30)
    Public Const WM_MODE_CHANGE As Integer = (WM_USER + 31)
    Public Const WM_WEBCAM_CAPTURE As Integer = (WM_USER + 32)
    Public Const WM_CHANGE_FWVER As Integer = (WM_USER + 33)
    Public Const WM_CHANGE_FWVER_ACK As Integer = (WM_USER + 34)
    Public Const WM_BOARD_QUIT As Integer = (WM_USER + 35)
    Public Const WM_BOARD_START As Integer = (WM_USER + 36)
    Public Const WM_PENOPTION_SAVE As Integer = (WM_USER + 37)
    Public Const WM_LOAD_TIMER As Integer = (WM_USER + 40)

    ''' <summary>
    ''' The pen-mode and stream-invite messages sit at WM_USER + 102 and above, clear of the block
    ''' that ends at WM_USER + 40.
    ''' </summary>
    Public Const PM_START_PENMODE As Integer = (WM_USER + 102)
    Public Const PM_END_PENMODE As Integer = (WM_USER + 103)

    Public Const WM_STREAM_INVITE As Integer = (WM_USER + 104)
    Public Const WM_STREAM_INVITE2 As Integer = (WM_USER + 105)
    Public Const WM_STREAM_INVITE3 As Integer = (WM_USER + 106)
    Public Const WM_STREAM_INVITE4 As Integer = (WM_USER + 107)
    Public Const WM_STREAM_INVITE5 As Integer = (WM_USER + 108)
    Public Const WM_STREAM_INVITE6 As Integer = (WM_USER + 109)

    ''' <summary>
    ''' The UDP stream messages start at WM_USER + 2048, which is 0xC00.
    ''' </summary>
    Public Const WM_STREAMUDP_CLOSE As Integer = (WM_USER + 2048)
    Public Const WM_STREAMUDP_RETURN As Integer = (WM_USER + 2049)
    Public Const WM_STREAMUDP_ERROR As Integer = (WM_USER + 2050)

    ''' <summary>
    ''' Standard Windows message, window-style and layered-window numbers with their usual values,
    ''' kept beside the private ones.
    ''' </summary>
    Public Const WM_KEYDOWN As Integer = &H100
    Public Const WM_COMMAND As Integer = &H111
    Public Const WM_CHAR As Integer = &H102

    Public Const WM_MOUSEMOVE As Integer = &H200
    Public Const WM_LBUTTONDOWN As Integer = &H201
    Public Const WM_LBUTTONUP As Integer = &H202
    Public Const WM_LBUTTONDBLCLK As Integer = &H203

    ''' <summary>
    ''' WS_EX_NOACTIVATE and WS_EX_LAYERED are extended styles, read and written through GWL_EXSTYLE
    ''' (-20); WS_BORDER is a plain style, found under GWL_STYLE (-16).
    ''' </summary>
    Public Const WS_EX_NOACTIVATE As Integer = &H8
    Public Const GWL_EXSTYLE As Integer = -20
    Public Const GWL_STYLE As Integer = -16

    Public Const WM_SETFOCUS As Integer = &H7
    Public Const WM_KILLFOCUS As Integer = &H8

    Public Const WS_BORDER As Integer = &H800000
    Public Const WS_EX_LAYERED As Integer = &H80000

    Public Const WM_ERASEBKGND As Integer = &H14
    Public Const WM_NCPAINT As Integer = &H85
    Public Const WM_PAINT As Integer = &HF
    Public Const WM_PRINTCLIENT As Integer = &H318

    ''' <summary>
    ''' Layered-window flags: LWA_ALPHA applies one opacity to the whole window, and LWA_COLORKEY
    ''' makes a single colour transparent.
    ''' </summary>
    Public Const LWA_ALPHA As Integer = 2
    Public Const LWA_COLORKEY As Integer = 1
    Public Const WS_EX_LEFT As Integer = &H0
    Public Const WS_EX_RIGHT As Integer = &H1000

    ' *** - Obvanor Ink Recognition - ***
    Public Const TOOL_ROUND_T As Integer = 4 * 2

    Public Const TOOLBAR_BACKCOLOR_BK As Integer = -16777215
    Public Const TOOLBAR_BACKCOLOR_GREEN As Integer = -2561900

    '/////////////////////////////////////////////////////////////
    Dim number As Integer = 0

    ''' <summary>
    ''' Builds an id from the whole seconds since the Unix epoch, measured on the local clock, plus
    ''' a module counter that grows by TEXTSPACE (10) on every call. At 1,000,000.4 s, for example,
    ''' the first call returns round(1,000,010.4) = 1,000,010, and a second call in the same second
    ''' returns 1,000,020, so two calls within one second differ by 10. The counter starts again at
    ''' 0 each time the program starts.
    ''' </summary>
    Public Function RandomID() As Long
        number += TEXTSPACE          '2015.08.04 change
        Dim rdate = [DateTime].Now
        Dim start = New [DateTime](1970, 1, 1)
        Return CLng(Math.Round((rdate - start).TotalSeconds + number))
    End Function

    ''' <summary>
    ''' Scales srcSize to an export size chosen by sAttachQuality. Portrait sources get a3Size1
    ''' (2048, 1024 or 960) as their height and a proportional width; landscape and square sources
    ''' get a3Size2 (1536, defaultWidth 768, or 640) as their width and a proportional height. For
    ''' HIGH, 1000x1500 gives h = 2048 and w = 2048 x 0.667 ≈ 1365, while 1500x1000 gives w = 1536
    ''' and h = 1024. The Double results are rounded when they are stored into the Integer ByRef
    ''' arguments.
    ''' </summary>
    Public Sub GetExportImageSize(ByRef w As Integer, ByRef h As Integer, srcSize As System.Drawing.Size)

        Dim a3Size2 As Integer
        Dim a3Size1 As Integer

        ' A quality other than HIGH, MEDIUM or LOW leaves both sizes at 0, so the result is 0 x 0.
        Select Case (sAttachQuality)
            Case "HIGH"
                a3Size2 = 1536
                a3Size1 = 2048
            Case "MEDIUM"
                a3Size2 = defaultWidth
                a3Size1 = 1024
            Case "LOW"
                a3Size2 = 640
                a3Size1 = 960
        End Select

        Dim workArea = srcSize
        ' A 0 x 0 source reaches the Else branch and divides zero by zero there; the resulting NaN
        ' cannot be converted to Integer, so both source sides must not be zero together.
        If workArea.Width < workArea.Height Then
            h = a3Size1
            w = h * (workArea.Width / workArea.Height)
        Else
            w = a3Size2
            h = a3Size2 * (workArea.Height / workArea.Width)
        End If

        ConsoleWriteLine("Save Export image [w : {0}, h : {1}]", w, h)
    End Sub
    ''' <summary>
    ''' Sizes the export from the work area of calibration targetCali: the current size when
    ''' Module_Canvas reports one, otherwise the size of the stored work-area rectangle.
    ''' </summary>
    Public Sub GetExportImageSize(ByRef w As Integer, ByRef h As Integer, targetCali As Integer)
        Dim workArea = Module_Canvas.GetWorkAreaCurrentSize(targetCali)
        If workArea = System.Drawing.Size.Empty Then
            workArea = Module_Canvas.GetWorkAreaRect(targetCali).[Size]
        End If

        GetExportImageSize(w, h, workArea)
    End Sub

    ''' <summary>
    ''' Decodes a thumbnail whose longer side is 140 px and whose shorter side follows curCaliRect's
    ''' proportions; 1600x900, for example, gives 140 x 79 (140 x 0.5625 = 78.75, rounded). Both
    ''' DecodePixelWidth and DecodePixelHeight are set, so the decoder produces exactly that size,
    ''' and the shape comes from curCaliRect rather than from the image. An empty rectangle falls
    ''' back to WORKAREA_RECT_DEFAULT.
    ''' </summary>
    Public Function MakeBitmapImage(ms As MemoryStream, curCaliRect As System.Drawing.Rectangle) As BitmapImage
        Dim vWidth As Integer = 140
        Dim VHeight As Integer = 140
        If curCaliRect = System.Drawing.Rectangle.Empty Then
            curCaliRect = WORKAREA_RECT_DEFAULT
        End If
        If curCaliRect.Width > curCaliRect.Height Then
            VHeight = 140 * (curCaliRect.Height / curCaliRect.Width)
        Else
            vWidth = 140 * (curCaliRect.Width / curCaliRect.Height)

        End If

        Dim src As New BitmapImage()
        src.BeginInit()
        src.StreamSource = ms
        ' OnLoad decodes the whole image during EndInit, which is what allows the stream to be
        ' disposed a few lines later. Freeze makes the image read-only, so it can be used from
        ' threads other than the one that created it.
        src.CacheOption = BitmapCacheOption.OnLoad
        src.DecodePixelWidth = vWidth
        src.DecodePixelHeight = VHeight
        src.EndInit()
        src.Freeze()
        ' This disposes the caller's MemoryStream, so callers must not use ms after this call.
        src.StreamSource.Dispose()
        Return src
    End Function

    ''' <summary>
    ''' Zoom factor for drawing subSize inside mainSize, chosen by scaleState. NORMAL returns
    ''' RATIOPICMAIN. FITWIDTH leaves an 80 px margin: a main width of 1000 and a page width of 800
    ''' give (1000 - 80) / 800 = 1.15. FITPAGE subtracts WM_ERASEBKGND, whose value is 20, from the
    ''' main size and fits by width or height depending on the two orientations. For example, main
    ''' 1200x900 with page 800x600 gives the smaller of (1200 - 20) / 800 and (900 - 20) / 600, about 1.467. Any other state returns 0. Both
    ''' page dimensions must be non-zero.
    ''' </summary>
    Public Function GetRatioPage(mainSize As System.Drawing.Size, subSize As System.Drawing.Size) As Double
        Select Case scaleState
            Case (ZoomState.NORMAL)
                Return Miralix.Module1.RATIOPICMAIN
            Case (ZoomState.FITWIDTH)
                Return CType(mainSize.Width - 80, Double) / CType(subSize.Width, Double)
            Case (ZoomState.FITPAGE)
                If mainSize.Width > mainSize.Height Then
                    If subSize.Width > subSize.Height Then
                        Return Math.Min(CType((mainSize.Width - WM_ERASEBKGND), Double) / CType(subSize.Width, Double), CType((mainSize.Height - WM_ERASEBKGND), Double) / CType(subSize.Height, Double))
                    Else
                        ' A landscape area with a portrait or square page fits by height only,
                        ' without comparing against the width.
                        Return CType((mainSize.Height - WM_ERASEBKGND), Double) / CType(subSize.Height, Double)
                    End If
                Else
                    ' For a portrait or square area, both inner branches pick the smaller of the
                    ' width ratio and the height ratio, written as a cross-multiplied comparison.
                    ' Main 900x1200 with page 800x600, for example, gives min(880/800, 1180/600) =
                    ' 1.1.
                    If mainSize.Width > subSize.Width Then
                        If (mainSize.Width - WM_ERASEBKGND) < CType(subSize.Width * (mainSize.Height - WM_ERASEBKGND), Double) / subSize.Height Then
                            Return CType((mainSize.Width - WM_ERASEBKGND), Double) / CType(subSize.Width, Double)
                        Else
                            Return CType((mainSize.Height - WM_ERASEBKGND), Double) / subSize.Height
                        End If
                    Else
                        If (mainSize.Height - WM_ERASEBKGND) < CType(subSize.Height * (mainSize.Width - WM_ERASEBKGND), Double) / subSize.Width Then
                            Return CType((mainSize.Height - WM_ERASEBKGND), Double) / subSize.Height
                        Else
                            Return CType((mainSize.Width - WM_ERASEBKGND), Double) / subSize.Width
                        End If
                    End If
                End If
        End Select

    End Function

    ''' <summary>
    ''' Removes a file from whichever of the two sync lists holds it, keeping each in-memory list
    ''' and its database table in step. Removing from SyncList also records a deletion for the
    ''' file's book and worksheet, looked up by the name with a leading backslash. That lookup must
    ''' return at least one row, because row 0 is read directly. Names are matched by ArrayList
    ''' equality, so case matters.
    ''' </summary>
    Public Sub DeleteSyncList(delFileName As String)
        If (SyncList.IndexOf(delFileName) > -1) Then
            SyncList.Remove(delFileName)
            SqliteHelper.DeleteSyncListDataTable(delFileName)

            '//원노트에 올라온 파일이 duplicate 인경우 동기화목록에서 빠질경우에... duplicate명칭이 아니라 원래명칭이랑 적용이 되게 한다.
            Dim sqlTab = SqliteHelper.SelectFileTableToFilePath(String.Format("\{0}", delFileName))

            SqliteHelper.InsertDeleteSyncFile(CStr(sqlTab.Rows.Item(0).Item("BookID")), CStr(sqlTab.Rows.Item(0).Item("WorkSheetID")), True)
        End If
        If (EverSyncList.IndexOf(delFileName) > -1) Then
            EverSyncList.Remove(delFileName)
            SqliteHelper.DeleteEverSyncListDataTable(delFileName)
        End If
    End Sub



    ''' <summary>
    ''' Serializes sender to JSON with JavaScriptSerializer and writes it as UTF-8 without a
    ''' byte-order mark, replacing any existing file. With bMain, the name becomes book.lol: inside
    ''' fileName when fileName is an existing folder, otherwise beside it in the same folder. A
    ''' missing folder is created. Any failure, including an object the serializer rejects, is shown
    ''' in a message box and not rethrown, and the Finally still closes the stream.
    ''' </summary>
    Public Sub SaveObjectToFile(sender As Object, fileName As String, bMain As Boolean)

        Dim json = New JavaScriptSerializer()
        Dim fs As FileStream = Nothing
        Try
            If (bMain) Then
                If (Directory.Exists(fileName)) Then
                    fileName += "\book.lol"
                Else
                    fileName = Path.GetDirectoryName(fileName) + "\book.lol"
                End If
            End If

            If (Not Directory.Exists(Path.GetDirectoryName(fileName))) Then
                Directory.CreateDirectory(Path.GetDirectoryName(fileName))
            End If

            fs = New FileStream(fileName, FileMode.Create, FileAccess.Write)
            Dim strValue As String = json.Serialize(sender)
            Dim bb As Byte() = Encoding.UTF8.GetBytes(strValue)
            fs.Write(bb, 0, bb.Length)

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
            Return
        Finally
            If fs IsNot Nothing Then
                fs.Close()
                fs.Dispose()
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Returns a .lol2 name that does not yet exist in the library folder, which is DEFAULT_PATH or
    ''' its folderPath subfolder and is created if absent. The extension of fileName is dropped
    ''' first. On a clash, (1) is appended; on each further clash, (n-1) is replaced with (n). With
    ''' Note.lol2 and Note(1).lol2 present, for example, Note gives Note(2). bExtention only decides
    ''' whether .lol2 is appended; no path is returned.
    ''' </summary>
    Public Function CheckFileNameToChange(fileName As String, bExtention As Boolean, folderPath As String) As String

        Dim count As Integer = 0
        Dim name As String = IO.Path.GetFileNameWithoutExtension(fileName)
        Dim libPath As String = String.Empty
        If String.IsNullOrEmpty(folderPath) Then
            libPath = CBizCom.DEFAULT_PATH
        Else
            libPath = String.Format("{0}\{1}", CBizCom.DEFAULT_PATH, folderPath)
        End If

        If Not IO.Directory.Exists(libPath) Then
            IO.Directory.CreateDirectory(libPath)
        End If

        ' Points at the same folder as libPath; it is the folder where existing names are probed.
        Dim realName As String = CBizCom.DEFAULT_PATH
        If Not String.IsNullOrEmpty(folderPath) Then
            realName = String.Format("{0}\{1}", CBizCom.DEFAULT_PATH, folderPath)
        End If
        ' Only names ending in .lol2 are probed, so a file with the same name and another
        ' extension does not count as a clash.
        While (IO.File.Exists(String.Format("{0}\{1}.lol2", realName, name)))

            count = (count + 1)
            If (count <> 1) Then
                name = name.Replace(String.Format("({0:d})", (count - 1)), String.Format("({0:d})", count))
            Else
                name = String.Format("{0}({1:d})", name, count)
            End If
        End While

        If bExtention Then
            Return String.Format("{0}.lol2", name)
        End If

        Return name
    End Function

    Public Function GetTodayWithMonthAndDay() As String
        Dim dTodat As DateTime = DateTime.Now

        Return GetDisplayDIFile(dTodat)
    End Function

    Public Function GetDisplayDIFileName(sNotePath As String) As String
        ' sNotePath must begin with eight digits: four for the year, then two for the month and
        ' two for the day. Shorter input makes Substring throw ArgumentOutOfRangeException, and an
        ' impossible date makes DateTime.Parse throw FormatException.
        Dim dTodat As DateTime = DateTime.Parse(String.Format("{0}-{1}-{2}", sNotePath.Substring(0, 4), sNotePath.Substring(4, 2), sNotePath.Substring(6, 2)))
        Return GetDisplayDIFile(dTodat)
    End Function

    ''' <summary>
    ''' For English, returns the full month name, a space and the two-digit day, with no year; both
    ''' branches of the same-year test produce this form. For every other language, returns
    ''' year.month.day with any leading zero removed from the month but kept on the day, so the
    ''' fifth day of the third month prints as yyyy.3.05.
    ''' </summary>
    Public Function GetDisplayDIFile(dToday As DateTime) As String
        Dim sMonth = String.Empty
        Dim sDay As String = dToday.ToString("dd")
        Dim sYear As String = dToday.ToString("yyyy")
        If GetLanguage().Equals("English") Then
            ' The en-US culture is fixed here, so the month name is in English whatever the
            ' thread's culture is.
            Dim en As New CultureInfo("en-US")
            sMonth = en.DateTimeFormat.GetMonthName(dToday.Month)
            If sYear.Contains(DateTime.Now.Year.ToString()) Then '// same year
                Return String.Format("{0} {1}", sMonth, sDay)
            Else
                Return String.Format("{0} {1}", sMonth, sDay)
            End If
        Else
            sMonth = dToday.ToString("MM")
            If (sMonth.IndexOf("0") = 0) Then
                sMonth = sMonth.Substring(1)
            End If
            Return String.Format("{0}.{1}.{2}", sYear, sMonth, sDay)

        End If
    End Function

    ''' <summary>
    ''' A file whose name contains "info" (case-sensitive) is read as key=value lines; any other
    ''' file goes to GetJsonFromFile. The text is split on every style of line break, with blank
    ''' lines dropped. Each line is split on "=" with empty parts removed, so "a==b" gives key a and
    ''' value b, and text after a second "=" is lost. A line without a value, or a repeated key,
    ''' throws; the Catch then returns the entries read so far.
    ''' </summary>
    Public Function MakeDictionaryFromInfo(_filePath As String) As Dictionary(Of String, Object)
        Dim _dic As Dictionary(Of String, Object) = Nothing
        Try

            If Path.GetFileName(_filePath).Contains("info") Then
                Using sr As New StreamReader(_filePath)
                Dim sResult As String = sr.ReadToEnd()
                Dim viewList As String() = sResult.Split(New String() {System.Environment.NewLine, vbLf, vbCr, vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                _dic = New Dictionary(Of String, Object)()
                For Each line As String In viewList
                    ConsoleWriteLine("Line={0}", line)
                    Dim vals As String() = line.Split(New String() {"="}, StringSplitOptions.RemoveEmptyEntries)
                    _dic.Add(vals(0), vals(1))
                    ConsoleWriteLine("parse Key={0} val={1}", vals(0), vals(1))
                Next
                sr.Dispose()
                sr.Close()
                End Using
            Else
                _dic = GetJsonFromFile(_filePath)
            End If
        Catch ex As Exception
        End Try

        Return _dic
    End Function

    ''' <summary>
    ''' Walks up the visual tree from source itself and returns the first element whose runtime type
    ''' is exactly sourceType. Derived types do not match, because the types are compared with
    ''' Equals. When the root is passed without a match, Nothing is returned; an element that is
    ''' already of the wanted type is returned unchanged.
    ''' </summary>
    Public Function SearchContentParent(source As DependencyObject, sourceType As Type) As Object
        While source IsNot Nothing AndAlso Not source.[GetType]().Equals(sourceType)
            source = VisualTreeHelper.GetParent(source)
        End While

        If source IsNot Nothing AndAlso source.[GetType]().Equals(sourceType) Then
            Return source
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Searches the visual tree below source depth-first and returns the first descendant whose
    ''' runtime type is exactly sourceType. Each child is tested and then searched recursively
    ''' before the next sibling is looked at. source itself is never tested, and an element with no
    ''' children, or no match, gives Nothing.
    ''' </summary>
    Public Function SearchContentChild(source As DependencyObject, sourceType As Type) As Object
        Dim i As Integer = 0
        Dim nChildCount = VisualTreeHelper.GetChildrenCount(source)
        Dim childSource As DependencyObject = Nothing
        While (i < nChildCount)
            childSource = VisualTreeHelper.GetChild(source, i)
            If Not childSource Is Nothing AndAlso childSource.[GetType]().Equals(sourceType) Then
                Exit While
            ElseIf Not childSource Is Nothing Then
                Dim _find = SearchContentChild(childSource, sourceType)
                If _find IsNot Nothing AndAlso _find.GetType().Equals(sourceType) Then
                    childSource = _find
                    Exit While

                End If
            End If
            i = i + 1
        End While

        ' After a full loop without a match, childSource still holds the last child examined, so
        ' its type is checked again before it is returned.
        If childSource IsNot Nothing AndAlso childSource.[GetType]().Equals(sourceType) Then

            Return childSource
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Makes the Windows Forms form the Win32 owner of the WPF window through the form's handle, so
    ''' the window stays above the form and goes with it when the form is minimized or destroyed.
    ''' </summary>
    Public Sub SetOwner(ownerForm As System.Windows.Forms.Form, _window As Window)
        Dim wndHelper As New WindowInteropHelper(_window)
        wndHelper.Owner = ownerForm.Handle

    End Sub

    ''' <summary>
    ''' Green is a custom ARGB shade rather than Color.Green. Code 87 and any unlisted code both
    ''' give black.
    ''' </summary>
    Public Function GetMarkerColor(nTiming As Integer) As System.Drawing.Color
        Select Case nTiming

            Case _Timing.TIMING_RED
                Return System.Drawing.Color.Red
            Case _Timing.TIMING_GREEN
                Return System.Drawing.Color.FromArgb(255, 60, 184, 120)
            Case _Timing.TIMING_YELLOW
                Return System.Drawing.Color.Yellow
            Case _Timing.TIMING_BLUE
                Return System.Drawing.Color.Blue
            Case _Timing.TIMING_PURPLE
                Return System.Drawing.Color.Purple
            Case 87
                Return System.Drawing.Color.Black 'UnerBar
            Case Else
                Return System.Drawing.Color.Black
        End Select
    End Function

    ''' <summary>
    ''' Returns the mMode member name for a mode number, or an empty string for a number with no
    ''' case. TEXT_TEXT shares 9 with TEXT_MODE, so 9 gives "TEXT_MODE"; TEXT_HTML (200) has no case
    ''' and gives an empty string.
    ''' </summary>
    Public Function GetModeName(mode As Integer) As String
        Select Case mode

            Case _mMode.PEN_MODE
                Return "PEN_MODE"
            Case _mMode.HPEN_MODE
                Return "HPEN_MODE"
            Case _mMode.BPEN_MODE
                Return "BPEN_MODE"
            Case _mMode.LINE_MODE
                Return "LINE_MODE"
            Case _mMode.CIRCLE_MODE
                Return "CIRCLE_MODE"
            Case _mMode.RECT_MODE
                Return "RECT_MODE"
            Case _mMode.TRI_MODE
                Return "TRI_MODE"
            Case _mMode.NONLINER_MODE
                Return "NONLINER_MODE"
            Case _mMode.TEXT_MODE
                Return "TEXT_MODE"
            Case _mMode.VK_MODE
                Return "VK_MODE"
            Case _mMode.INKRECOG_MODE
                Return "INKRECOG_MODE"
            Case _mMode.ERASER_MODE
                Return "ERASER_MODE"
            Case _mMode.EDITINK_MODE
                Return "EDITINK_MODE"
            Case _mMode.MOVE_MODE
                Return "MOVE_MODE"
            Case _mMode.SAVESEL_MODE
                Return "SAVESEL_MODE"
            Case _mMode.CURTAIN_MODE
                Return "CURTAIN_MODE"
            Case _mMode.LENS_MODE
                Return "LENS_MODE"
            Case _mMode.IMAGE_MODE
                Return "IMAGE_MODE"
            Case _mMode.COMPASS_MODE
                Return "COMPASS_MODE"
            Case _mMode.FLASH_MODE
                Return "FLASH_MODE"
            Case _mMode.SWF_MODE
                Return "SWF_MODE"
            Case _mMode.MOVIE_MODE
                Return "MOVIE_MODE"
            Case _mMode.OFFICE_MODE
                Return "OFFICE_MODE"
            Case _mMode.AUTOPEN_MODE
                Return "AUTOPEN_MODE"
            Case _mMode.MAGNIFY_MODE
                Return "MAGNIFY_MODE"
            Case _mMode.TRI_REGULAR
                Return "TRI_REGULAR"
            Case _mMode.TRI_RIGHT_R
                Return "TRI_RIGHT_R"
            Case _mMode.TRI_RIGHT_L
                Return "TRI_RIGHT_L"
            Case _mMode.TRI_OBVANOR
                Return "TRI_OBVANOR"
            Case _mMode.RECT_REGULAR
                Return "RECT_REGULAR"
            Case _mMode.RECT_RIGHT
                Return "RECT_RIGHT"
            Case _mMode.RECT_RHOMBUS
                Return "RECT_RHOMBUS"
            Case _mMode.LINE_SEG
                Return "LINE_SEG"
            Case _mMode.LINE_ARROW_L
                Return "LINE_ARROW_L"
            Case _mMode.LINE_ARROW_R
                Return "LINE_ARROW_R"
            Case _mMode.LINE_ARROW_B
                Return "LINE_ARROW_B"
            Case _mMode.ELPS_ROUND
                Return "ELPS_ROUND"
            Case _mMode.ELPS_ELPS
                Return "ELPS_ELPS"
            Case _mMode.ELPS_PIE
                Return "ELPS_PIE"
            Case _mMode.ELPS_ARC
                Return "ELPS_ARC"
            Case _mMode.ERSR_STROKE
                Return "ERSR_STROKE"
            Case _mMode.ERSR_FREE_B
                Return "ERSR_FREE_B"
            Case _mMode.ERSR_FREE_M
                Return "ERSR_FREE_M"
            Case _mMode.ERSR_FREE_S
                Return "ERSR_FREE_S"
            Case _mMode.ERSR_REGION
                Return "ERSR_REGION"
            Case _mMode.NONL_CURVE_D
                Return "NONL_CURVE_D"
            Case _mMode.NONL_CURVE_U
                Return "NONL_CURVE_U"
            Case _mMode.NONL_CURVE_L
                Return "NONL_CURVE_L"
            Case _mMode.NONL_CURVE_R
                Return "NONL_CURVE_R"
            Case _mMode.NONL_STAR
                Return "NONL_STAR"
            Case _mMode.EDT_LN_N
                Return "EDT_LN_N"
            Case _mMode.EDT_LN_S
                Return "EDT_LN_S"
            Case _mMode.EDT_LN_E
                Return "EDT_LN_E"
            Case _mMode.EDT_LN_W
                Return "EDT_LN_W"
            Case _mMode.EDT_LN_NE
                Return "EDT_LN_NE"
            Case _mMode.EDT_LN_SE
                Return "EDT_LN_SE"
            Case _mMode.EDT_LN_SW
                Return "EDT_LN_SW"
            Case _mMode.EDT_LN_NW
                Return "EDT_LN_NW"
            Case _mMode.EDT_LN_RT
                Return "EDT_LN_RT"
            Case _mMode.EDT_RT_IN
                Return "EDT_RT_IN"
            Case _mMode.EDT_OVER_FIG
                Return "EDT_OVER_FIG"
            Case _mMode.EDT_OVER_INK
                Return "EDT_OVER_INK"
            Case _mMode.EDT_INK_SINGLE
                Return "EDT_INK_SINGLE"
            Case _mMode.EDT_INK_MULTI
                Return "EDT_INK_MULTI"
            Case _mMode.EDT_CONFIG
                Return "EDT_CONFIG"
            Case _mMode.CURTAIN_WE
                Return "CURTAIN_WE"
            Case _mMode.CURTAIN_NS
                Return "CURTAIN_NS"
            Case _mMode.MAGNIFY_ZERO
                Return "MAGNIFY_ZERO"
            Case _mMode.MAGNIFY_PLUS
                Return "MAGNIFY_PLUS"
            Case _mMode.MAGNIFY_MINUS
                Return "MAGNIFY_MINUS"
            Case _mMode.EDITFIG_MODE
                Return "EDITFIG_MODE"
            Case _mMode.STAMP_MODE
                Return "STAMP_MODE"
            Case _mMode.STMP_ANGRY
                Return "STMP_ANGRY"
            Case _mMode.STMP_BAD
                Return "STMP_BAD"
            Case _mMode.STMP_COOL
                Return "STMP_COOL"
            Case _mMode.STMP_CRYING
                Return "STMP_CRYING"
            Case _mMode.STMP_FRIGHTEN
                Return "STMP_FRIGHTEN"
            Case _mMode.STMP_FROWN
                Return "STMP_FROWN"
            Case _mMode.STMP_HAPPY
                Return "STMP_HAPPY"
            Case _mMode.STMP_HEART
                Return "STMP_HEART"
            Case _mMode.STMP_INDRAWN
                Return "STMP_INDRAWN"
            Case _mMode.STMP_LOVELY
                Return "STMP_LOVELY"
            Case _mMode.STMP_NORMAL
                Return "STMP_NORMAL"
            Case _mMode.STMP_SHAME
                Return "STMP_SHAME"
            Case _mMode.STMP_SLEEP
                Return "STMP_SLEEP"
            Case _mMode.STMP_SMILE
                Return "STMP_SMILE"
            Case _mMode.STMP_TENSION
                Return "STMP_TENSION"
            Case _mMode.STMP_GOLDMEDAL
                Return "STMP_GOLDMEDAL"
            Case _mMode.STMP_SILVERMEDAL
                Return "STMP_SILVERMEDAL"
            Case _mMode.NEWPEN_MODE
                Return "NEWPEN_MODE"
            Case _mMode.NEWHPEN_MODE
                Return "NEWHPEN_MODE"
            Case _mMode.NEWBPEN_MODE
                Return "NEWBPEN_MODE"
            Case _mMode.ERSR_CUT_B
                Return "ERSR_CUT_B"
            Case _mMode.ERSR_CUT_M
                Return "ERSR_CUT_M"
            Case _mMode.ERSR_CUT_S
                Return "ERSR_CUT_S"

            Case _mMode.EDITFIG_LASSO
                Return "EDITFIG_LASSO"

            Case _mMode.ACTION
                Return "ACTION"
            Case _mMode.BACKGROUND
                Return "BACKGROUND"
            Case _mMode.BACKGROUND_ADD
                Return "BACKGROUND_ADD"
            Case _mMode.FILE
                Return "FILE"
            Case _mMode.AUDIO
                Return "AUDIO"

            Case Else
                Return ""
        End Select


    End Function

    ''' <summary>
    ''' Returns the _mAction member name for an action number, or an empty string for anything not
    ''' listed.
    ''' </summary>
    Public Function GetActionName(action As Integer) As String
        Select Case action
            Case _mAction.OBJACT_PageAdd
                Return "OBJACT_PageAdd"
            Case _mAction.OBJACT_PageDel
                Return "OBJACT_PageDel"
            Case _mAction.OBJACT_PageNext
                Return "OBJACT_PageNext"
            Case _mAction.OBJACT_PagePrev
                Return "OBJACT_PagePrev"
            Case _mAction.OBJACT_ClearAll
                Return "OBJACT_ClearAll"
            Case _mAction.OBJACT_EraseStroke
                Return "OBJACT_EraseStroke"
            Case _mAction.OBJACT_PageGoTo
                Return "OBJACT_PageGoTo"
            Case _mAction.OBJACT_NewPage
                Return "OBJACT_NewPage"
            Case _mAction.OBJACT_Scroll
                Return "OBJACT_Scroll"
            Case _mAction.OBJACT_Lock
                Return "OBJACT_Lock"
            Case _mAction.OBJACT_UnLock
                Return "OBJACT_UnLock"
            Case _mAction.OBJACT_Attention
                Return "OBJACT_Attention"
            Case _mAction.OBJACT_UnAttention
                Return "OBJACT_UnAttention"
            Case _mAction.OBJACT_BootOut
                Return "OBJACT_BootOut"
            Case _mAction.OBJACT_PageInsert
                Return "OBJACT_PageInsert"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' sender must be a Windows Forms Control. Each control keeps one ToolTip that appears after
    ''' 500 ms, stays for 2.5 s, and shows even when the form is inactive.
    ''' </summary>
    Public Sub SetTooltip(sender As Object, sTooltip As String)
        Dim ctrl = CType(sender, System.Windows.Forms.Control)
        Dim tooltipSnapshot As System.Windows.Forms.ToolTip = Nothing
        ' The first call for a control creates its ToolTip and hooks Disposed; later calls reuse
        ' that ToolTip and only change its text and delays. The hook removes the dictionary entry
        ' and disposes the ToolTip, so closed controls are not held by tooltipByControl.
        If Not tooltipByControl.TryGetValue(ctrl, tooltipSnapshot) Then
            tooltipSnapshot = New System.Windows.Forms.ToolTip()
            tooltipByControl.Add(ctrl, tooltipSnapshot)
            ' The lambda captures ctrl and the ToolTip created in this call, so the cleanup
            ' removes exactly the pair that was added.
            AddHandler ctrl.Disposed, Sub(s, e)
                                          tooltipByControl.Remove(ctrl)
                                          tooltipSnapshot.Dispose()
                                      End Sub
        End If
        tooltipSnapshot.AutoPopDelay = 2500
        tooltipSnapshot.InitialDelay = 500
        tooltipSnapshot.ReshowDelay = 100
        tooltipSnapshot.ShowAlways = True
        tooltipSnapshot.SetToolTip(CType(sender, System.Windows.Forms.Control), sTooltip)
    End Sub

    ''' <summary>
    ''' Maps each control to its one ToolTip; entries leave only through the Disposed handler
    ''' attached in SetTooltip.
    ''' </summary>
    Private tooltipByControl As New Dictionary(Of System.Windows.Forms.Control, System.Windows.Forms.ToolTip)

    ''' <summary>
    ''' Appends a line stamped in the round-trip "o" format (local time with its offset) to
    ''' OnenoteErr.log under CBizCom.DEFAULT_PATH, creating the file on first use. SyncLock on a
    ''' string literal locks the single interned instance of that string, so all calls to this
    ''' method in the process run one at a time. A failure, such as a missing folder, is caught and
    ''' handed to ConsoleWriteLine instead of reaching the caller.
    ''' </summary>
    Public Sub g_WriteLog(Str As String)
        SyncLock "WriteLog"
            Try
                Dim strFilePath As String = CBizCom.DEFAULT_PATH & "\OnenoteErr.log"

                Dim sw As StreamWriter
                If Not File.Exists(strFilePath) Then
                    sw = File.CreateText(strFilePath)
                Else
                    sw = File.AppendText(strFilePath)

                End If
                Dim logLine As String = [String].Format("{0}:{1}", [DateTime].Now.ToString("o"), Str)
                sw.WriteLine(logLine)
                sw.Flush()
                sw.Close()
                ConsoleWriteLine(Str)
            Catch ex As Exception
                ConsoleWriteLine(ex.Message)
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Maps a zero-based cover index to a zero-based colour group: the index is shifted to 1-based,
    ''' matched against the cases below, and the 1-based group is shifted back. coverIdx 0 gives
    ''' case 1, group 3, result 2; coverIdx 5 gives case 6, group 2, result 1. An index outside 0 to
    ''' 27 keeps the starting value 3 and also returns 2.
    ''' </summary>
    Public Function GalleryColorMatching(coverIdx As Integer) As Integer
        Dim nColor As Integer = 3
        Select Case coverIdx + 1
            Case 2, 3
                nColor = 1
            Case 4, 5, 6, 7
                nColor = 2
            Case 1
                nColor = 3
            Case 8, 9, 10, 11, 12
                nColor = 4
            Case 19, 20
                nColor = 5
            Case 21, 22
                nColor = 6
            Case 23, 24
                nColor = 7
            Case 13, 14, 15, 16
                nColor = 8
            Case 17, 18
                nColor = 9
            Case 25
                nColor = 10
            Case 26, 27
                nColor = 11
            Case 28
                nColor = 12
        End Select
        Return nColor - 1
    End Function

    ''' <summary>
    ''' Swaps each pen mode with its NEW counterpart in both directions (PEN_MODE 1 with NEWPEN_MODE
    ''' 90, HPEN 2 with 91, BPEN 3 with 92). Every other mode comes back unchanged, so applying the
    ''' function twice gives back the original number.
    ''' </summary>
    Public Function SelectMode(nMode As Integer) As Integer
        Dim nReturn As Integer = 0
        Select Case nMode
            Case mMode.PEN_MODE
                nReturn = mMode.NEWPEN_MODE
            Case mMode.HPEN_MODE
                nReturn = mMode.NEWHPEN_MODE
            Case mMode.BPEN_MODE
                nReturn = mMode.NEWBPEN_MODE
            Case mMode.NEWPEN_MODE
                nReturn = mMode.PEN_MODE
            Case mMode.NEWHPEN_MODE
                nReturn = mMode.HPEN_MODE
            Case mMode.NEWBPEN_MODE
                nReturn = mMode.BPEN_MODE
            Case Else
                nReturn = nMode
        End Select
        Return nReturn
    End Function

    ''' <summary>
    ''' Holds the current panel, one of Collection, DI or BroadCast; it starts on Collection.
    ''' </summary>
    Public nCurrentNotePanel As Select_Collection = Select_Collection.Collection

    Public ThumbnailImgList As New Dictionary(Of String, BitmapImage)
    ''' <summary>
    ''' Has no initializer, so it is Nothing until a list is assigned.
    ''' </summary>
    Public openDIFileList As List(Of String)

    ''' <summary>
    ''' Selects the branch GetRatioPage takes; scaleState starts at FITWIDTH.
    ''' </summary>
    Public Enum ZoomState As Integer
        NORMAL = 0
        FITWIDTH = 1
        FITPAGE = 2
    End Enum

    ' global variables define
    Public GLOBAL_DPIX As Integer = CUtil.DPIX()
    ''' <summary>
    ''' Both DPI values are read once, when the module's fields are initialized, and change only if
    ''' reassigned.
    ''' </summary>
    Public GLOBAL_DPIY As Integer = CUtil.DPIY()
    '/////////////////////////////////////////////////////////////
    Public RATIOPICMAIN As Double = 1.0
    ''' <summary>
    ''' RATIOPICMAIN, declared just above, is the scale GetRatioPage returns under ZoomState.NORMAL;
    ''' both ratios start at 1.0.
    ''' </summary>
    Public WorkAreaRatio As Double = 1.0
    Public Htransparency As Double = 0.7
    Public nDefaultBackground As UInteger = 1

    Public CURRENTNAME As String = String.Empty

    Public SoundList As New List(Of String)()

    ''' <summary>
    ''' Untyped lists of file names. DeleteSyncList removes entries from them by value and deletes
    ''' the matching rows in their database tables.
    ''' </summary>
    Public SyncList As New ArrayList
    Public EverSyncList As New ArrayList


    Public bSyncState As Boolean = False
    Public bStartDrop As Boolean = False

    Public scaleState As ZoomState = ZoomState.FITWIDTH

    Public Enum DropboxState
        LogIn = 1
        LogOut = 2
    End Enum

    Public Enum EnumTutType
        WELCOME = 0
        SP1 = 1
        SP2 = 2
        SM = 3
    End Enum

    Public g_OneNoteNotebookId As String = ""
    Public g_OneNoteUsrID As String = ""
    Public g_OneNoteUsrName As String = ""
    Public g_DropboxUsrName As String = ""

    Public bOnenoteLogin As Boolean = False
    Public bDropboxLogin As Boolean = False

    Public Enum DropBoxProcess
        NONE = -1
        DROPEND = 1
        DROPSTOP = 2
    End Enum

    ''' <summary>
    ''' An Integer field holding DropBoxProcess values. It starts at NONE (-1), and 0 matches no
    ''' member.
    ''' </summary>
    Public bDropBoxStop As Integer = DropBoxProcess.NONE
    Public bDropBoxQuit As Boolean = False

    Public bPenConnect As Boolean = False
    Public bUSBPenConnect As Boolean = False

    Public bUsbConnect As Boolean = False
    Public bPenCCalibMode As Boolean = False

    Public bTextRec As Boolean = False

    Public bConnectObvanor As Boolean = False

    Public bLoadedDIList As Boolean = False
    Public delUsedImgFileList As New List(Of String)
    Public Enum Select_Collection
        Collection = 0
        DI = 1
        BroadCast = 2
        ' Canvas modes and sub-modes, the same numbers as mMode.
        Lines_Semi_Mode = mMode.LINE_MODE
        Ellipse_Semi_Mode = mMode.CIRCLE_MODE
        Rectangle_Semi_Mode = mMode.RECT_MODE
        Triangle_Semi_Mode = mMode.TRI_MODE
        HandWriteMode = mMode.INKRECOG_MODE
        Eraser_Figure_Mode = mMode.ERASER_MODE
        PictureMode = mMode.IMAGE_MODE
        EraserL = mMode.ERSR_STROKE
        FreeEraserL = mMode.ERSR_FREE_B
        FreeEraserM = mMode.ERSR_FREE_M
        FreeEraserS = mMode.ERSR_FREE_S
        Eraser_Select_Mode = mMode.ERSR_REGION
        FromInsideTF = mMode.EDT_RT_IN
        Shape_Edit_Mode = mMode.EDITFIG_MODE
        EQFigCreate = mMode.STAMP_MODE
        PenMode = mMode.NEWPEN_MODE
        HpenClass = mMode.NEWHPEN_MODE
        Brush_Mode = mMode.NEWBPEN_MODE
        EraserXXL = mMode.ERSR_CUT_B
        EraserXL = mMode.ERSR_CUT_M
        EraserXS = mMode.ERSR_CUT_S
        EditMode = mMode.EDITFIG_LASSO
        ''' <summary>
        ''' The menu insert commands start at 1001, above every mMode number (the largest is 200),
        ''' so they cannot clash with the canvas modes aliased above.
        ''' </summary>
        MainMenuInsBox = 1001
        MainMenuInsPicture = 1002
        MainMenuInsText = 1003
        MainMenuInsTable = 1004
    End Enum

    ''' <summary>
    ''' Marker colour codes of a pen record's PenTiming (87 is the underbar, drawn black).
    ''' </summary>
    Public Enum _Timing
        TIMING_RED = 81
        TIMING_GREEN = 82
        TIMING_YELLOW = 83
        TIMING_BLUE = 84
        TIMING_PURPLE = 85
    End Enum

    Public Enum EnumSyncType As Integer
        DROPBOX = 1
        EVERNOTE = 2
        ONENOTE = 3
    End Enum

    Public Enum ToggleState
        ''' <summary>
        ''' Members after Pen take consecutive values, so HPen is 2 and Edit is 5.
        ''' </summary>
        Pen = 1
        HPen
        BPen
        Eraser
        Edit
    End Enum


    Public Enum DICOMMAND
        SHOWLIST = 1
        OPENFILE = 2
        OPENFOLDER = 3
        REMOVEFILE = 4
        REMOVEFOLDER = 5
        REMOVEALL = 6
        SETDATETIME = 7
        SHOWDATETIME = 8
        SHOWDISKFREESPACE = 9
        SHOWDEVICEID = 10
        SHOWTEMPFILE = 11
        CHANGEMODETOREAL = 12
        CHANGEMODETOT2 = 13
    End Enum
    Public TEXTRANGE As Single = 0.0
    Public DrawAreaLeft As Single = 0.0
    Public DrawAreaTop As Single = 0.0
    ''' <summary>
    ''' Eight scale steps from 0.25 to 2.0 in steps of 0.25; index 3 is 1.0.
    ''' </summary>
    Public scaleWidth As Single() = {0.25F, 0.5F, 0.75F, 1.0F, 1.25F, 1.5F, 1.75F, 2.0F}

    Public Enum CryptResult
        NOFILE = 0 '// 평문 파일 존재하지 않음
        NOMATCH = 1 '// 평문 파일 존재하지만 일치하지 않음
        USED = 2 '// 평문 파일 존재하지만 이미 사용했음.
        OVER = 3 '// 평문 파일 존재하지만 기록 초과함.
    End Enum
    ''' <summary>
    ''' Starts as NOFILE, the zero member, until it is assigned.
    ''' </summary>
    Public m_bTextConvert As CryptResult

    ''' <summary>
    ''' The step added to RandomID's counter on every call.
    ''' </summary>
    Public Const TEXTSPACE As Integer = 10
    ''' <summary>
    ''' The short side of MEDIUM exports in GetExportImageSize.
    ''' </summary>
    Public Const defaultWidth As Integer = 768
    Public Const DEFAULTPENTRESHOLD As Integer = 25
    ''' <summary>
    ''' Names of values under the settings key, read and seeded by the _RegLoad functions.
    ''' </summary>
    Public Const PENTHRESHOLD As String = "PenThreshold"
    Public Const EVERNOTESELECTIMAGE As String = "EvernoteSyncSelect"
    Public Const EVERNOTESELECTDATA As String = "EvernoteDataSelect"
    Public Const DROPBOXSELECT As String = "DropboxSyncSelect"
    Public Const ONENOTESELECT As String = "OnenoteSyncSelect"

    Public Delegate Sub Connect_Delegate()

    Public Const ONENOTE_REALTIME As Boolean = False

    Public Enum WorkAreaType
        AUTO = 0
        LETTER = 1  '//216mm  279mm
        A4 = 2   '//210mm  297mm
        A5 = 3
        B5 = 4   '//182mm  257mm
        B6 = 5  '//128mm  182mm
        FT_6X4 = 6
        FT_6X5 = 7
        FT_8X4 = 8
        FT_8X5 = 9
        MANUAL = 10

        '//DI
        TFT_3X5 = 11 'Top Foldout Tablet
        TFT_3X6 = 12
        TFT_4X6 = 13
        BFT_3X5 = 14 'Bottom Foldout Pad 
        BFT_3X6 = 15
        BFT_4X6 = 16
        FLIP_7X10 = 17
        MANUAL_FORM = 18

        '// the same sizes under the names of the menus and option lists
        BoardH = AUTO
        FREE = MANUAL
        SIZE_LETTER = LETTER
        SIZE_A4 = A4
        SIZE_A5 = A5
        SIZE_B5 = B5
        SIZE_B6 = B6
        SIZE_6X4 = FT_6X4
        SIZE_6X5 = FT_6X5
        SIZE_8X4 = FT_8X4
        SIZE_8X5 = FT_8X5
        SIZE_7X10 = FLIP_7X10
        SIZE_MANUAL = MANUAL
        FT6X4 = FT_6X4
        FT6X5 = FT_6X5
        FT8X4 = FT_8X4
        FT8X5 = FT_8X5
        FLIP7X10 = FLIP_7X10
        FT3X5 = TFT_3X5
        FT3X6 = TFT_3X6
        FT4X6 = TFT_4X6
        SMARTBOARD_TAIL_3X5 = TFT_3X5
        SMARTBOARD_TAIL_3X6 = TFT_3X6
        SMARTBOARD_TAIL_4X6 = TFT_4X6
        SMARTBOARD_BODY_3X5 = BFT_3X5
        SMARTBOARD_BODY_3X6 = BFT_3X6
        SMARTBOARD_BODY_4X6 = BFT_4X6
    End Enum
    ''' <summary>
    ''' Values 0 to 2, in declaration order.
    ''' </summary>
    Public Enum CaliVersion
        Version_0
        Version_1
        Version_2
    End Enum
    '//DI
    Public DIOpenFileName As String = String.Empty
    Public DIOpenFileFullPath As String = String.Empty
    Public DICurWorkSheetID As String = String.Empty



    ''' <summary>
    ''' Must be exactly HIGH, MEDIUM or LOW for GetExportImageSize to produce a non-zero size.
    ''' </summary>
    Public sAttachQuality As String = "HIGH"

    ''' <summary>
    ''' gDefaultWorkAreaTypeForSP holds an mDef fold value (FOLD_NORMAL is 1), not a WorkAreaType,
    ''' although both are plain Integers; the SM defaults below hold WorkAreaType numbers.
    ''' </summary>
    Public gDefaultWorkAreaTypeForSP As Integer = _mDef.FOLD_NORMAL
    Public gDefaultWorkAreaTypeForSM_H As Integer = WorkAreaType.FT_8X5
    Public gDefaultWorkAreaTypeForSM_V As Integer = WorkAreaType.TFT_4X6

    Public curDIFolderIndex As Integer
    Public curDIFileIndex As Integer


    Public nDIPaperSize As WorkAreaType = WorkAreaType.AUTO
    Public gDefaultWorkAreaTypeForSM_DI_H As Integer = WorkAreaType.FT_8X5
    Public nDIBoardVPaperSize As Integer = WorkAreaType.TFT_4X6
    Public bDIAlert As Boolean = True
    Public bDIStartByBtn As Boolean = False
    Public bDINewPage As Boolean = True
    Public bDIDeleteMemory As Boolean = False
    Public nSPPosition As Integer = 1
    Public nAutoSaveTime As Integer
    Public bShowCursor As Boolean = True
    Public nSMThick As Integer = 1
    Public bImporting As Boolean = False
    Public bAllowMouseDrawWithPen As Boolean


    Public bMakeWorkLeftPageNum As Boolean = False
    Public nWorkLeftPageNum As Integer = 0

    Public bMakeWorkRightPageNum As Boolean = False
    Public bMakeWorkCurrentRight As Boolean = True
    Public nWorkRightPageNum As Integer = 0

    Public bFirstImport As Boolean = True

    Public bDIImportContinue As Boolean = True
    Public DINewCount As String = "0"

    Public ObvanorModelCode As Integer = 0
    Public ObvanorModelCodeLast As Integer = 999

    Public MCU1VERSION As Integer = 2
    Public MCU2VERSION As Integer = 4
    Public MCU2VERSION2 As Integer = 6
    Public MCU2CURRENTVERSION As Integer
    Public MCU2SHOWMSG As Boolean = False
    ''' <summary>
    ''' Holds a StationPosition number in an Integer field; it starts at LEFT (2).
    ''' </summary>
    Public SmartMakerStationPosition As Integer = StationPosition.LEFT

    Public Const IMPORT_FOLDER As String = "Imports"
    Public Const BROADCAST_FOLDER As String = "BroadCasts"

    ''' <summary>
    ''' Has no initializer, so it is Nothing until a dictionary is assigned.
    ''' </summary>
    Public _DI_dataList As Dictionary(Of String, List(Of String))

#Region "Obvanor DIInfoList"

    Public Enum EraseCutAttribute
        EraseCut_Add
        EraseCut_Change
        EraseCut_Del
    End Enum

#End Region
    Public Enum OneNoteSendType
        NORMAL = 1
        WORKSHEET_NAME = 2
        BOOK_NAME = 3
    End Enum

    Public Const PID_OBVANOR_SMARTMARKER As Integer = 5376
    Public Const PID_OBVANOR_SMARTMARKER_DONGLE As Integer = 5397

    '/////////////////////////////////////////////////////////////
#Region "SendMessageFunction Define..."
    ''' <summary>
    ''' Declare statements without a CharSet marshal strings as ANSI. Each entry point is resolved
    ''' from BTlib.dll on its first call, so a missing library shows up as DllNotFoundException at
    ''' that call, not at startup.
    ''' </summary>
    Declare Sub ReadQSendMsg Lib "BTlib.dll" Alias "ReadQSendMsg" ()
    '/////////////////////////////////////////////////////////////
    Declare Function ReadQReturnVal Lib "BTlib.dll" Alias "ReadQReturnVal" () As IntPtr
    '/////////////////////////////////////////////////////////////
    Declare Sub RemoveQ Lib "BTlib.dll" Alias "RemoveQ" ()
    '/////////////////////////////////////////////////////////////
    Declare Sub ClearQ Lib "BTlib.dll" Alias "ClearQ" ()
    '/////////////////////////////////////////////////////////////
    Declare Sub ReleaseQ Lib "BTlib.dll" Alias "ReleaseQ" ()
    '/////////////////////////////////////////////////////////////
    Declare Sub InitQ Lib "BTlib.dll" Alias "InitQ" ()
    '/////////////////////////////////////////////////////////////
    Declare Function GetUSBPID Lib "BTlib.dll" Alias "GetUSBPID" () As Integer
    '////////////////////////////////////////////////////////////
    'control

    Declare Function FindDevice Lib "BTlib.dll" Alias "FindDevice" () As Boolean
    '/////////////////////////////////////////////////////////////
    Declare Function FindPort Lib "BTlib.dll" Alias "FindPort" () As Boolean
    '/////////////////////////////////////////////////////////////
    Declare Function CheckConnect Lib "BTlib.dll" Alias "CheckConnect" () As Boolean
    '/////////////////////////////////////////////////////////////
    Declare Function OnConnect Lib "BTlib.dll" Alias "OnConnect" (ByVal nPortNumber As Integer) As Boolean
    '/////////////////////////////////////////////////////////////
    Declare Sub OnDisconnect Lib "BTlib.dll" Alias "OnDisconnect" (ByVal Terminate As Integer)
    '/////////////////////////////////////////////////////////////

    <DllImport("BTlib.dll", CharSet:=CharSet.Unicode)>
    Public Sub OnCalibration( _
         <Out, MarshalAs(UnmanagedType.LPWStr)>
         ByVal MSG1 As String, _
        ByVal MSG2 As String)
    End Sub


    Declare Function PortSearch Lib "BTlib.dll" Alias "PortSearch" () As Integer
    Declare Sub SetReciveHandle Lib "BTlib.dll" Alias "SetReciveHandle" (hWnd As IntPtr)
    Declare Sub SetDrawRect Lib "BTlib.dll" Alias "SetDrawRect" (Width As Double, Height As Double)
    Declare Sub SetDrawHandle Lib "BTlib.dll" Alias "SetDrawHandle" (hWnd As IntPtr)
    Declare Sub SetCalibMode Lib "BTlib.dll" Alias "SetCalibMode" (bCalibMode As Boolean)
    ''' <summary>
    ''' The StationPosition argument is passed as its Integer value, from 0 for NONE up to 5 for
    ''' BOTH.
    ''' </summary>
    Declare Sub SetSPPosition Lib "BTlib.dll" Alias "SetSPPosition" (position As StationPosition)
    Declare Sub SetPenDownThreshold Lib "BTlib.dll" Alias "SetPenDownThreshold" (iDown As Integer)
    '/////////////////////////////////////////////////////////////
    Declare Sub SetPenPosMagin Lib "BTlib.dll" Alias "SetPenPosMagin" (iPenPosMagin As Integer)
    '/////////////////////////////////////////////////////////////
    Declare Sub SetPenDelayTime Lib "BTlib.dll" Alias "SetPenDelayTime" (iPenDelayTime As Integer)
    '/////////////////////////////////////////////////////////////
    Declare Sub SetCalibration_Top Lib "BTlib.dll" Alias "SetCalibration_Top" (x As Double, y As Double)
    '/////////////////////////////////////////////////////////////
    Declare Sub SetCalibration_Bottom Lib "BTlib.dll" Alias "SetCalibration_Bottom" (x As Double, y As Double)
    '/////////////////////////////////////////////////////////////
    Declare Sub SetCalibration_End Lib "BTlib.dll" Alias "SetCalibration_End" ()
    '/////////////////////////////////////////////////////////////
    Declare Sub SetCalibration_EndWithDest Lib "BTlib.dll" Alias "SetCalibration_EndWithDest" (tx As Integer, ty As Integer, bx As Integer, by As Integer)
    '/////////////////////////////////////////////////////////////
    Declare Sub StartDISetup Lib "BTlib.dll" Alias "StartDISetup" (nState As Integer)
    '/////////////////////////////////////////////////////////////
    Declare Sub SetDI Lib "BTlib.dll" Alias "SetDI" (nState As Integer, nFolder As Integer, nFile As Integer)
    '/////////////////////////////////////////////////////////////
    Declare Sub SetDIByte Lib "BTlib.dll" Alias "SetDIByte" (commandBytes As Byte())
    '/////////////////////////////////////////////////////////////
    Declare Function GetDIList Lib "BTlib.dll" Alias "GetDIList" (ByVal byteArray As IntPtr, ByRef _size As Integer) As Integer
    '/////////////////////////////////////////////////////////////
    Declare Function DIOpenFileStop Lib "BTlib.dll" Alias "DIOpenFileStop" () As Integer
    '/////////////////////////////////////////////////////////////
    Declare Function GetPort Lib "BTlib.dll" Alias "GetPort" () As Integer
    '/////////////////////////////////////////////////////////////
    Declare Sub SetIsLetter Lib "BTlib.dll" Alias "SetIsLetter" (bLetter As Boolean)

    Declare Sub CreatePenControll Lib "BTlib.dll" Alias "CreatePenControll" ()
    '/////////////////////////////////////////////////////////////
    Public Declare Sub SetAudio Lib "BTlib.dll" (_AudioMode As Byte, _AudioVolume As Byte)

    Public Declare Function GetAudioMode Lib "BTlib.dll" () As Byte

    Public Declare Function GetAudioVolume Lib "BTlib.dll" () As Byte

    Declare Function DIFlagInit Lib "BTlib.dll" Alias "DIFlagInit" () As Integer


    Declare Sub ShowTaskBar Lib "BTlib.dll" Alias "ShowTaskBar" ()
    Declare Sub HideTaskBar Lib "BTlib.dll" Alias "HideTaskBar" ()
    Declare Function GetTaskBarStatus Lib "BTlib.dll" Alias "GetTaskBarStatus" () As Integer
    ''' <summary>
    ''' sx and sy are passed by value; dx and dy are ByRef, so the library can write its results
    ''' into the caller's variables.
    ''' </summary>
    Declare Sub GetCaliValue Lib "BTlib.dll" Alias "GetCaliValue" (ByVal sx As Integer, ByVal sy As Integer, ByRef dx As Integer, ByRef dy As Integer)

    Declare Sub PHCResetHID Lib "BTlib.dll" Alias "PHCResetHID" ()

#End Region
#Region "Local Structure Define.."
    ''' <summary>
    ''' Sequential layout with Pack 1 places the fields back to back with no padding, so the Short
    ''' T, at offset 8, puts every later field off 4-byte alignment, and the record is 54 bytes.
    ''' bRight, a Boolean, marshals as a 4-byte Windows BOOL by default. Field order and types
    ''' define this layout, so reordering or retyping any field moves every later offset.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=1)>
    Friend Structure _pen_rec
        Public X As Integer

        Public Y As Integer

        Public T As Short

        Public P As Integer

        Public TX As Single

        Public TY As Single

        Public FUNC As Integer

        Public ModelCode As Integer

        Public PenStatus As Integer

        Public PenTiming As Integer

        Public bRight As Boolean

        Public StationPosition As Integer
        Public drawRectX As Integer
        Public drawRectY As Integer

    End Structure
    '/////////////////////////////////////////////////////////////
    <StructLayout(LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=1)>
    Friend Structure _readq_rec

        ''' <summary>
        ''' msg comes first, so the pen record starts at byte 4 and the whole record is 58 bytes
        ''' under Pack 1.
        ''' </summary>
        Public msg As Integer

        Public rec As _pen_rec
    End Structure
    ''' <summary>
    ''' Six Integers with no padding, 24 bytes in all.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Ansi, Pack:=1)>
    Structure PENConditionData
        Public modelCode As Integer

        Public pen_alive As Integer
        Public battery_station As Integer
        Public battery_pen As Integer

        Public StationPosition As Integer

        Public usbConnect As Integer

    End Structure
#End Region
#Region "Local Enum Define.."
    '////////////////////////////////////////////////////////////////////////////////////////
    Public Enum eBtn
        Pen = 0
        HPen = 1
        BPen = 2
        Figure = 3
        Eraser = 4
        Clear = 5
        Text = 6
        VKeyboard = 7
        InkRecog = 8
        Mpg = 9
        SaveImg = 10
        OpenBgImg = 11
        ClearBg = 12
        SaveFile = 13
        OpenFile = 14
        PrePage = 15
        Preview = 16
        NextPage = 17
        AddPage = 18
        DeletePage = 19
        Move = 20
        Undo = 21
        Redo = 22
        EditGroup = 23
        EditInk = 24
        EditFig = 25
        Tool = 26
        Print = 27
        Setting = 28
        Mouse = 29
        ExitApp = 30
        Line = 31
        Ellipse = 32
        Tri = 33
        Rect = 34
        AutoPen = 35
        LineSeg = 36  '// Line Menu
        LineArrowL = 37  '// Line Menu
        LineArrowR = 38  '// Line Menu
        LineArrowB = 39  '// Line Menu
        ElpsRound = 40  '// Ellipse Menu
        ElpsElps = 41  '// Ellipse Menu
        ElpsPie = 42  '// Ellipse Menu
        TriRegular = 43  '//Tri Menu
        TriRectL = 44  '//Tri Menu
        TriRectR = 45  '//Tri Menu
        TriEqu = 46  '//Tri Menu
        RectRegular = 47  '//Rect Menu
        RectRect = 48  '//Rect Menu
        RectRhom = 49  '//Rect Menu
        EraserStroke = 50  '// Eraser Attribute
        EraserRegion = 51  '// Eraser Attribute
        EraserFreeB = 52  '// Eraser Attribute
        EraserFreeM = 53  '// Eraser Attribute
        EraserFreeS = 54  '// Eraser Attribute
        EraserCutB = 55
        EraserCutM = 56
        EraserCutS = 57
        SaveAll = 58
        SaveRegion = 59
        CaptureAll = 60
        CaptureRegion = 61
        CaptureTwitter = 62
        CurtainWE = 63
        CurtainNS = 64
        Lens = 65
        Compass = 66
        Flash = 67
        Color = 68
        Thick = 69
        Extent = 70
        menuGroup = 71
        textGroup = 72
        viewBig = 73
        viewSmall = 74
        viewOrigin = 75
        Calibration = 76
        Mdi = 77
        Skin = 78
        ViewGroup = 79
        CloseFile = 80
        SaveAsFile = 81
        EnvSetting = 82
        UserDefined = 83
        Color1 = 84
        Color2 = 85
        Color3 = 86
        Color4 = 87
        Color5 = 88
        BG = 89
        BG2 = 90
        BG3 = 91
        BG4 = 92
        BGRotateX = 93
        BGRotateY = 94
        BGRotateX2 = 95
        BGRotateY2 = 96
        CaptureToMail = 97
        CaptureToFaceBook = 98
        Stamp = 99
        StmpAngry = 100
        StmpBad = 101
        StmpCool = 102
        StmpCrying = 103
        StmpFrighten = 104
        StmpFrown = 105
        StmpHappy = 106
        StmpHeart = 107
        StmpIndrawn = 108
        StmpLovely = 109
        StmpNormal = 110
        StmpShame = 111
        StmpSleep = 112
        StmpSmile = 113
        StmpTension = 114
        StmpGoldMedal = 115
        StmpSilverMedal = 116
        StmpBronzeMedal = 117
        WebCam = 118
        Thick1 = 119
        Thick2 = 120
        Thick3 = 121
        Thick4 = 122
        Thick5 = 123
        Thick6 = 124
        MINTMode = 125
        FOLDER_UP = 126
        FOLDER_DOWN = 127
        ''' <summary>
        ''' Fold and DropBox share 128, so the number alone does not tell them apart.
        ''' </summary>
        Fold = 128
        DropBox = 128
        InsertSend = 129
        TextStyle = 130
        DropBoxDown = 131
        DropBoxUp = 132

        Dummy = 999
    End Enum
    '////////////////////////////////////////////////////////////////////////

    '////////////////////////////////////////////////////////////////////////////////////////
    Public Enum mDef
        ''' <summary>
        ''' Several unrelated groups share this one enum, so one number can stand for many things;
        ''' 1, for example, is ERASER_SS_T, FOLD_NORMAL, PORTRAIT, TOP, FRONT and VPRINT_BW. Compare
        ''' a value only against members of its own group.
        ''' </summary>
        OFFSET_PREV = -1
        OFFSET_NEXT = 1
        ERASER_SS_T = 1
        ERASER_SM_T = 2
        ERASER_SB_T = 3
        ERASER_MS_T = 4
        ERASER_MM_T = 5
        ERASER_MB_T = 6
        ERASER_BS_T = 7
        ERASER_BM_T = 8
        ERASER_BB_T = 9
        FOLD_NORMAL = 1
        FOLD_SIMPLE = 2
        FOLD_MINI = 3
        PORTRAIT = 1
        LANDSCAPE = 2
        SMALL_ICON = 0
        LARGE_ICON = 1
        VPRINT_BW = 1
        VPRINT_COLOR = 2
        TOP = 1
        LEFT = 2
        RIGHT = 3
        BOTTOM = 4
        FRONT = 1
        BEHIND = 2
        ALIGN_LEFT = 1
        ALIGN_CENTER = 2
        ALIGN_RIGHT = 3
        ALIGN_TOP = 4
        ALIGN_MIDDLE = 5
        ALIGN_BOTTOM = 6
        LAYOUT_CENTER = 2
        LAYOUT_STRETCH = 3
        LAYOUT_ZOOM = 4
        PENBTN_MOVE_TOOLBAR = 1
        PENBTN_SWITCH_PEN_ERASER = 2
        PENBTN_SWITCH_WIN_BOARD = 3
        PENBTN_PREV_PAGE = 4
        PENBTN_NEXT_PAGE = 5
    End Enum
    '////////////////////////////////////////////////////////////////////////
    Public Enum mCompass
        WHEEL_IN = 1
        HEAD_IN = 2
        LLEG_IN = 3
        RLEG_IN = 4
        LTIP_IN = 5
        RTIP_IN = 6
    End Enum
    '////////////////////////////////////////////////////////////////////////
    Public Enum mPaperInfo
        ''' <summary>
        ''' Several members share numbers, such as A4_LAND and A3_POR at 297, A5_LAND and A4_POR at
        ''' 210, and LETTER_POR and LEGAL_POR at 216, so a value cannot be mapped back to a single
        ''' paper.
        ''' </summary>
        WEB_POR = 100
        WEB_LAND = 105
        A3_POR = 297
        A3_LAND = 420
        A4_POR = 210
        A4_LAND = 297
        A5_POR = 148
        A5_LAND = 210
        B4_POR = 257
        B4_LAND = 364
        B5_POR = 182
        B5_LAND = 257
        LETTER_POR = 216
        LETTER_LAND = 279
        LEGAL_POR = 216
        LEGAL_LAND = 355
    End Enum

    '////////////////////////////////////////////////////////////////////////
    Public Enum PenStatus
        ''' <summary>
        ''' Statuses start at 1, so 0 is not a valid status.
        ''' </summary>
        PEN_DOWN = 1
        PEN_MOVE = 2
        PEN_UP = 3
        PEN_HOVER = 4
        PEN_HOVER_DOWN = 5
        PEN_HOVER_MOVE = 6
    End Enum

    '////////////////////////////////////////////////////////////////////////
    Public Enum ObvanorCheckPen
        ''' <summary>
        ''' The values start at 2, and the Check names are aliases of the first three rather than
        ''' further values.
        ''' </summary>
        OBVANOR1 = 2
        OBVANOR2 = 3
        EQUILMARKER = 4
        CheckPen1 = OBVANOR1
        CheckPen2 = OBVANOR2
        CheckMarker = EQUILMARKER
    End Enum

    '////////////////////////////////////////////////////////////////////////////////////////
    Public Enum mMode
        ''' <summary>
        ''' TEXT_TEXT at the end reuses 9 (TEXT_MODE), and TEXT_HTML jumps to 200; the other members
        ''' run from 1 to 101 without gaps. Select_Collection and eNoteCmd take their numbers from
        ''' here, so renumbering a member changes them too.
        ''' </summary>
        PEN_MODE = 1
        HPEN_MODE = 2
        BPEN_MODE = 3
        LINE_MODE = 4
        CIRCLE_MODE = 5
        RECT_MODE = 6
        TRI_MODE = 7
        NONLINER_MODE = 8
        TEXT_MODE = 9
        VK_MODE = 10
        INKRECOG_MODE = 11
        ERASER_MODE = 12
        EDITINK_MODE = 13
        MOVE_MODE = 14
        SAVESEL_MODE = 15
        CURTAIN_MODE = 16
        LENS_MODE = 17
        IMAGE_MODE = 18
        COMPASS_MODE = 19
        FLASH_MODE = 20
        SWF_MODE = 21
        MOVIE_MODE = 22
        OFFICE_MODE = 23
        AUTOPEN_MODE = 24
        MAGNIFY_MODE = 25
        TRI_REGULAR = 26
        TRI_RIGHT_R = 27
        TRI_RIGHT_L = 28
        TRI_OBVANOR = 29
        RECT_REGULAR = 30
        RECT_RIGHT = 31
        RECT_RHOMBUS = 32
        LINE_SEG = 33
        LINE_ARROW_L = 34
        LINE_ARROW_R = 35
        LINE_ARROW_B = 36
        ELPS_ROUND = 37
        ELPS_ELPS = 38
        ELPS_PIE = 39
        ELPS_ARC = 40
        ERSR_STROKE = 41
        ERSR_FREE_B = 42
        ERSR_FREE_M = 43
        ERSR_FREE_S = 44
        ERSR_REGION = 45
        NONL_CURVE_D = 46
        NONL_CURVE_U = 47
        NONL_CURVE_L = 48
        NONL_CURVE_R = 49
        NONL_STAR = 50
        EDT_LN_N = 51
        EDT_LN_S = 52
        EDT_LN_E = 53
        EDT_LN_W = 54
        EDT_LN_NE = 55
        EDT_LN_SE = 56
        EDT_LN_SW = 57
        EDT_LN_NW = 58
        EDT_LN_RT = 59
        EDT_RT_IN = 60
        EDT_OVER_FIG = 61
        EDT_OVER_INK = 62
        EDT_INK_SINGLE = 63
        EDT_INK_MULTI = 64
        EDT_CONFIG = 65
        CURTAIN_WE = 66
        CURTAIN_NS = 67
        MAGNIFY_ZERO = 68
        MAGNIFY_PLUS = 69
        MAGNIFY_MINUS = 70
        EDITFIG_MODE = 71
        STAMP_MODE = 72
        STMP_ANGRY = 73
        STMP_BAD = 74
        STMP_COOL = 75
        STMP_CRYING = 76
        STMP_FRIGHTEN = 77
        STMP_FROWN = 78
        STMP_HAPPY = 79
        STMP_HEART = 80
        STMP_INDRAWN = 81
        STMP_LOVELY = 82
        STMP_NORMAL = 83
        STMP_SHAME = 84
        STMP_SLEEP = 85
        STMP_SMILE = 86
        STMP_TENSION = 87
        STMP_GOLDMEDAL = 88
        STMP_SILVERMEDAL = 89

        NEWPEN_MODE = 90
        NEWHPEN_MODE = 91
        NEWBPEN_MODE = 92
        ERSR_CUT_B = 93
        ERSR_CUT_M = 94
        ERSR_CUT_S = 95

        EDITFIG_LASSO = 96
        ACTION = 97
        BACKGROUND = 98
        BACKGROUND_ADD = 99
        FILE = 100
        AUDIO = 101
        TEXT_TEXT = 9
        TEXT_HTML = 200
    End Enum
    '////////////////////////////////////////////////////////////////////////////////////////

    ''' <summary>
    ''' Figure-making commands of SetFigureList; a pasted image is an image figure (mode 18).
    ''' </summary>
    Public Enum eNoteCmd
        CMD_PASTE_IMAGE = mMode.IMAGE_MODE
    End Enum

    Public Enum MsgBoxState
        MSG_NEW = 1
        MSG_DEL = 2
        MSG_CANNOT_OCR = 3
    End Enum

    Public Enum GestureProcess
        ''' <summary>
        ''' NONE is 0, and the actions run from 1 to 15.
        ''' </summary>
        NONE = 0
        PAGE_DELETE = 1
        PAGE_ADD = 2
        TEXT_MODE = 3
        PEN_MODE = 4

        ERASER_MODE = 5
        ALLERASER_MODE = 6
        EDIT_MODE = 7
        UNDO = 8
        REDO = 9
        SEARCH_EXE = 10
        TAG_EXE = 11
        SET_BACKGROUND = 12
        PREVIEW_PAGE = 13
        NEXT_PAGE = 14
        OPTION_EXE = 15

    End Enum

    Public Enum GestureMessage
        ''' <summary>
        ''' Gesture codes run from 100 to 120, apart from the GestureProcess numbers.
        ''' </summary>
        GESTURE_RIGHT_LEFT = 100       '// LEFT
        GESTURE_LEFT_RIGHT = 101       '// DELETE
        GESTURE_UP_DOWN = 102       '// ADD
        GESTURE_DOWN_UP = 103
        GESTURE_CIRCLE_CLOCKWISE = 104
        GESTURE_DOUBLECIRCLE_CLOCKWISE = 105
        GESTURE_CIRCLE_COUNTERCLOCKWISE = 106
        GESTURE_CROSS_DOWN = 107
        GESTURE_CROSS_UP = 108
        GESTURE_CROSS_LEFT = 109
        GESTURE_CROSS_RIGHT = 110
        GESTURE_ZIGZAG = 111
        GESTURE_CLICK = 112
        GESTURE_DOUBLECLICK = 113
        GESTURE_TRIPPLECLICK = 114
        GESTURE_LONGCLICK = 115
        GESTURE_DOUBLECROSS_DOWN = 116
        GESTURE_DOUBLECROSS_UP = 117
        GESTURE_DOUBLECROSS_LEFT = 118
        GESTURE_DOUBLECROSS_RIGHT = 119
        GESTURE_DOUBLECIRCLE_COUNTERCLOCKWISE = 120
    End Enum

    Public Delegate Sub RTB_Lost_Delegate(bVisible As Boolean)
#End Region
#Region "Other Module Define.."
    Public Delegate Sub openFile_Delegate()
    Public Delegate Sub OpenFileEvent_Delegate()
    '////////////////////////////////////////////////////////////////////////

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode, Size:=4, Pack:=1)>
    Public Structure UDPData
        ''' <summary>
        ''' ByValTStr embeds each string inline, with room for SizeConst characters including the
        ''' terminating null. port therefore holds at most 4 characters, Name 39 and Ip 19, and
        ''' longer strings are cut when marshalled.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=5)>
        Public port As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=40)>
        Public Name As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=20)>
        Public Ip As String
    End Structure


    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode, Size:=4, Pack:=1)>
    Public Structure UDPData3
        ''' <summary>
        ''' VBFixedArray(8) means bounds 0 to 8, which is nine elements. The attribute affects only
        ''' Visual Basic file I/O, not interop marshalling, and the arrays stay Nothing until
        ''' initialze runs.
        ''' </summary>
        <VBFixedArray(8)>
        Public Port() As Byte
        <VBFixedArray(64)>
        Public Name() As Byte
        <VBFixedArray(20)>
        Public Ip() As Byte


        ''' <summary>
        ''' ReDim with upper bounds 8, 64 and 20 creates arrays of 9, 65 and 21 bytes, matching the
        ''' VBFixedArray bounds, and discards any earlier contents.
        ''' </summary>
        Public Sub initialze()
            ReDim Port(8), Name(64), Ip(20)
        End Sub
    End Structure

#End Region
#Region "SM Structure Define.."
    ''' <summary>
    ''' Eight separate byte fields, B1 first.
    ''' </summary>
    Friend Structure SM_Rec
        Public B1 As Byte
        Public B2 As Byte
        Public B3 As Byte
        Public B4 As Byte
        Public B5 As Byte
        Public B6 As Byte
        Public B7 As Byte
        Public B8 As Byte
    End Structure

#End Region
End Module
