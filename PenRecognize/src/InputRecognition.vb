' Wraps a handwriting recognizer. Callers feed pen points with SetPoint, close each stroke with
' MakeObject, and call Start to turn the collected strokes into text, which they read through
' GetText. InitRecognition must succeed first, because it creates the engine, the recognizer and
' the input object that MakeObject and Start use. Before that, Download_Resource checks the
' per-language resource folders under the application directory and compares the two resource
' files with expected byte sizes. When the files are absent or their sizes differ, it falls back
' to the download dialogs. The chosen language is kept in CFGModule and in a per-user registry
' value.
Imports com.gardetix.engine
Imports com.gardetix.text

Public NotInheritable Class InputRecognition
#Region "Member for GardeTix"

    ''' <summary>
    ''' Parent form passed to both download dialogs.
    ''' </summary>
    Dim m_Owner As System.Windows.Forms.Form
    Dim m_txtEngine As Engine
    Dim m_Recognizer As StructuredInputRecognizer
    Dim m_input As FloatStructuredInput
    ''' <summary>
    ''' OS language given to the constructor; it seeds the OCR language and the language chooser
    ''' dialog.
    ''' </summary>
    Dim m_Local As String

    ''' <summary>
    ''' X and Y coordinates of the stroke being drawn; SetPoint appends to both lists, so entry i of
    ''' each list forms one point.
    ''' </summary>
    Dim m_pointX As List(Of Single)
    Dim m_pointY As List(Of Single)

    ''' <summary>
    ''' Label of the last recognized candidate; Start leaves it unchanged when nothing is
    ''' recognized, so GetText can return text from an earlier run, or Nothing before the first run.
    ''' </summary>
    Dim m_sResult As String

    Public ReadOnly Property GetText As String
        Get
            Return m_sResult
        End Get
    End Property

    ''' <summary>
    ''' These three properties read straight from CFGModule, so they reflect whatever language was
    ''' last set there, including a language set by Download_Resource.
    ''' </summary>
    Public ReadOnly Property GetOCRLang() As String
        Get
            Return CFGModule.OCRLanguage
        End Get
    End Property

    Public ReadOnly Property GetTextResourcePath() As String
        Get
            Return CFGModule.GetTextResource
        End Get
    End Property

    Public ReadOnly Property GetCurResourcePath() As String
        Get
            Return CFGModule.GetCurResource
        End Get
    End Property

#End Region


    ''' <summary>
    ''' Stores the application name and language through CFGModule, where CheckFirst,
    ''' CheckFileLength and InitRecognition later read the folder and resource paths.
    ''' </summary>
    Public Sub New(ownerForm As System.Windows.Forms.Form, sOSLanguage As String, _appName As String)
        m_Owner = ownerForm
        m_pointX = New List(Of Single)
        m_pointY = New List(Of Single)
        CFGModule.SetApplication = _appName
        m_Local = sOSLanguage
        CFGModule.SetOCRLanguage(m_Local)
    End Sub


    ''' <summary>
    ''' Releases the engine objects created by InitRecognition; each one is checked for Nothing
    ''' first, so this also runs when initialization never happened or stopped early.
    ''' </summary>
    Sub Dispose()
        If Not m_txtEngine Is Nothing Then m_txtEngine.Dispose()
        If Not m_Recognizer Is Nothing Then m_Recognizer.Dispose()
        If Not m_input Is Nothing Then m_input.Dispose()
        Me.Clear()

    End Sub

    Sub Clear()
        m_pointX.Clear()
        m_pointY.Clear()
    End Sub


    ''' <summary>
    ''' Appends one point to the current stroke; MakeObject closes the stroke.
    ''' </summary>
    Sub SetPoint(ptX As Single, ptY As Single)
        m_pointX.Add(ptX)
        m_pointY.Add(ptY)
    End Sub

    ''' <summary>
    ''' Copies the buffered points into parallel arrays, hands them to the input as one stroke and
    ''' empties the buffers for the next stroke. It needs InitRecognition to have created m_input.
    ''' With no buffered points nCount is 0, so both arrays get upper bound -1 and are empty.
    ''' </summary>
    Sub MakeObject()
        Dim nCount As Integer = m_pointX.Count

        Dim NewX(nCount - 1) As Single
        Dim NewY(nCount - 1) As Single
        For i As Integer = 0 To nCount - 1
            NewX(i) = m_pointX(i)
            NewY(i) = m_pointY(i)
        Next


        m_input.AddStroke(NewX, NewY)

        Me.Clear()
    End Sub

    ''' <summary>
    ''' Builds the recognition chain in order: engine, recognizer, the cur and text resources
    ''' attached to it, then the float input set as its source. Returns False if either resource
    ''' load throws; objects created before that point are kept and are released later by Dispose.
    ''' </summary>
    Function InitRecognition() As Boolean

        '// create the engine instance by passing a certificate intended 
        '// for your application. 
        Console.WriteLine("Creating a new Engine initialized with your certificate")
        m_txtEngine = Engine.Create(certificates.GetCertificate)

        '// create the recognizer 
        Console.WriteLine("Creating a new StructuredInputRecognizer")
        m_Recognizer = StructuredInputRecognizer.Create(m_txtEngine)

        Console.WriteLine("Loading and attaching resources to the recognizer")
        Dim curResource As Resource = Nothing
        Try
            curResource = TryCast(EngineObject.Load(m_txtEngine, CFGModule.GetCurResource), Resource)
        Catch ex As Exception
            Console.WriteLine("Download cur file wrong, reset")
            Return False
        End Try
        m_Recognizer.Attach(curResource)
        curResource.Dispose()


        '// you can use an INK or LK text resource to change the type of recognition 
        '// this LK (language keyboard) could even be removed and added at any time 
        '// on the same recognizer instance 

        Dim textResource As Resource = Nothing
        Try
            textResource = TryCast(EngineObject.Load(m_txtEngine, CFGModule.GetTextResource), Resource)
        Catch ex As Exception
            Console.WriteLine("Download text file wrong, reset")
            Return False
        End Try
        m_Recognizer.Attach(textResource)
        textResource.Dispose()


        Console.WriteLine("Creating a new FloatStructuredInput object")
        m_input = FloatStructuredInput.Create(m_txtEngine)

        Console.WriteLine("Setting the input as the source of the recognizer")
        ' Strokes added to m_input by MakeObject reach the recognizer only through this Source
        ' link.
        m_Recognizer.Source = m_input

        Return True
    End Function

    ''' <summary>
    ''' Runs recognition on all strokes added since the last clear and keeps only the first
    ''' candidate's label. Both the recognizer and the input are cleared afterwards, so each call
    ''' works on a fresh set of strokes.
    ''' </summary>
    Sub Start()
        Dim result As RecognitionResult

        m_Recognizer.Run()

        result = m_Recognizer.GetResult()
        Dim CandidateList As [CandidateIterator] = result.Candidates
        ' AtEnd right at the start means the candidate list is empty.
        If Not CandidateList.AtEnd Then
            m_sResult = CandidateList.GetLabel()
        Else
            Console.WriteLine("sorry, unable to recognize the input")
        End If

        CandidateList.Dispose()
        result.Dispose()
        ' The recognizer runs only once until it is cleared, and the next text starts from new ink.
        m_Recognizer.Clear(False)
        m_input.Clear(False)

    End Sub

    ''' <summary>
    ''' Outcome of CheckFirst; Download_Resource also handles None, but CheckFirst returns only
    ''' First or Exist.
    ''' </summary>
    Enum CheckResources
        None = 0
        First = 1
        Exist = 2
    End Enum

    ''' <summary>
    ''' Full paths of the language folders, filled by CheckFirst when it returns Exist and read by
    ''' Download_Resource right after that call.
    ''' </summary>
    Private sCurLanguage() As String = Nothing
    ''' <summary>
    ''' True only when both resource files for the language exist and their byte lengths equal the
    ''' sizes given by GetOCRLangLength.
    ''' </summary>
    Private Function CheckFileLength(sOSLanguage As String) As Boolean
        Dim result As Boolean = True
        Dim fileCheck As System.IO.FileInfo = Nothing
        Dim sFilePath As String
        Dim sLangHeader As String = CFGModule.GetOCRLanguageHeader(sOSLanguage)
        ' The file stem is the header folder plus the header without its first three characters.
        ' For a header "abcdef" under application path P this gives P\abcdef\def, to which
        ' "-ak-cur.res" or "-lk-text.res" is appended. A header shorter than three characters
        ' makes Substring throw.
        sFilePath = String.Format("{0}\{1}\{2}", CFGModule.SetApplication, sLangHeader, sLangHeader.Substring(3, sLangHeader.Length - 3))

        Dim nCurSize As Long = 0
        Dim nTextSize As Long = 0

        ' Unknown language names leave both sizes at 0.
        GetOCRLangLength(sOSLanguage, nCurSize, nTextSize)

        fileCheck = New System.IO.FileInfo(String.Format("{0}-ak-cur.res", sFilePath))
        If fileCheck.Exists Then
            If fileCheck.Length <> nCurSize Then
                result = False
            End If
        Else
            result = False
        End If

        fileCheck = New System.IO.FileInfo(String.Format("{0}-lk-text.res", sFilePath))
        If fileCheck.Exists Then
            If fileCheck.Length <> nTextSize Then
                result = False
            End If
        Else
            result = False
        End If

        Return result
    End Function

    ''' <summary>
    ''' Returns First when the application directory is missing or has no subfolders; otherwise it
    ''' stores the subfolders in sCurLanguage and returns Exist.
    ''' </summary>
    Private Function CheckFirst() As CheckResources
        If (System.IO.Directory.Exists(CFGModule.SetApplication)) Then
            If System.IO.Directory.GetDirectories(CFGModule.SetApplication).Count = 0 Then
                Return CheckResources.First
            Else
                sCurLanguage = System.IO.Directory.GetDirectories(CFGModule.SetApplication)
                Return CheckResources.Exist
            End If
        End If
        Return CheckResources.First
    End Function

    ''' <summary>
    ''' Returns True without any dialog only when the stored language has a matching folder and its
    ''' files pass the size check; in every other reachable case the result comes from
    ''' Download_Dialog.
    ''' </summary>
    Function Download_Resource() As Boolean
        Select Case CheckFirst()
            Case CheckResources.None
                Return False
            Case CheckResources.First
                Console.WriteLine("Download OCR Resource first")
            Case CheckResources.Exist
                Dim regKeyCB As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
                Dim regSetting As Microsoft.Win32.RegistryKey = Nothing
                ' This key path must stay the same in SetRegistry, GetRegistryKey and Miralix's own
                ' GetRegistryKey, or saved settings would not be read back.
                If System.Environment.Is64BitOperatingSystem Then
                    regSetting = regKeyCB.OpenSubKey("Software\Wow6432Node\PNF\Miralix\Settings")
                Else
                    regSetting = regKeyCB.OpenSubKey("Software\PNF\Miralix\Settings")
                End If

                Dim sValue As String = GetOCRLang
                ' The registry value wins over the CFGModule language; when the key is missing,
                ' the current CFGModule language is used.
                If regSetting IsNot Nothing Then sValue = CStr(regSetting.GetValue("OCRLang", GetOCRLang))
                If regSetting IsNot Nothing Then regSetting.Close()

                Dim bExist As Boolean = False
                ' Folder names are matched by their first two characters mapped through
                ' GetLanguageName, so a folder whose name starts with "03" counts as German, and
                ' codes outside the table map to English.
                For Each item As String In sCurLanguage
                    Dim sPath As String = System.IO.Path.GetFileName(item)
                    Dim sLanguageName As String = GetLanguageName(sPath.Substring(0, 2))
                    If sLanguageName.Equals(sValue) Then
                        bExist = True
                        Exit For
                    End If
                Next

                If bExist Then
                    If CheckFileLength(sValue) Then
                        CFGModule.SetOCRLanguage(sValue)
                        Return True
                    End If
                End If
        End Select

        Return Download_Dialog()
    End Function

    ''' <summary>
    ''' Shows the language chooser, then the downloader if the chooser asks for a download. Returns
    ''' True when the chooser is accepted without a download or when the download dialog returns OK.
    ''' Returns False when either dialog is not accepted. The chooser is disposed on every path.
    ''' </summary>
    Function Download_Dialog() As Boolean
        Dim _ocrLang As New OCR_Downloader_WPF(m_Owner, m_Local)
        If _ocrLang.ShowDialog = Windows.Forms.DialogResult.OK Then
            If _ocrLang.bDownload Then
                Dim _download As New OCR_Downloader(m_Owner, CFGModule.GetTextResource, CFGModule.GetCurResource)
                If _download.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Dim sLanguage As String = CFGModule.OCRLanguage
                    ' Only the first two characters of the language reach SetRegistry, which maps
                    ' them to a language name before storing.
                    SetRegistry(sLanguage.Substring(0, 2))
                    _download.Dispose()
                    _ocrLang.Dispose()
                    Return True
                Else
                    _download.Dispose()
                    _ocrLang.Dispose()
                    Return False
                End If
            Else
                _ocrLang.Dispose()
            End If
            Return True
        End If
        _ocrLang.Dispose()
        Return False
    End Function

    ''' <summary>
    ''' Stores the language name for a two-character code under OCRLang, creating the settings key
    ''' if needed, so Download_Resource can later compare it with folder names.
    ''' </summary>
    Private Sub SetRegistry(regValue As String)
        Dim regBase As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        Dim regSubKey As Microsoft.Win32.RegistryKey = Nothing
        If System.Environment.Is64BitOperatingSystem Then
            regSubKey = regBase.OpenSubKey("Software\Wow6432Node\PNF\Miralix\Settings")
        Else
            regSubKey = regBase.OpenSubKey("Software\PNF\Miralix\Settings")
        End If

        ' The opened key is only closed here; CreateSubKey below opens a writable key and makes it
        ' if it is absent.
        If regSubKey IsNot Nothing Then regSubKey.Close()
        If System.Environment.Is64BitOperatingSystem Then
            regSubKey = regBase.CreateSubKey("Software\Wow6432Node\PNF\Miralix\Settings", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
        Else
            regSubKey = regBase.CreateSubKey("Software\PNF\Miralix\Settings", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
        End If
        ' Substring(0, 2) needs at least two characters; for "04" the stored value is "French".
        regValue = GetLanguageName(regValue.Substring(0, 2))
        regSubKey.SetValue("OCRLang", regValue)
        regSubKey.Close()
    End Sub

#Region "Language"
    ''' <summary>
    ''' Maps a two-digit code to the language names used in the registry and in GetOCRLangLength;
    ''' any other code yields English.
    ''' </summary>
    Private Function GetLanguageName(sLangNumber As String) As String
        Dim _sResult As String = "English"
        Select Case sLangNumber
            Case "00" : _sResult = "English"
            Case "01" : _sResult = "Korean"
            Case "02" : _sResult = "Spanish"
            Case "03" : _sResult = "German"
            Case "04" : _sResult = "French"
            Case "05" : _sResult = "Italian"
            Case "06" : _sResult = "Japanese"
            Case "07" : _sResult = "Portuguese"
            Case "08" : _sResult = "Russian"
            Case "09" : _sResult = "Chinese1"
            Case "10" : _sResult = "Chinese2"
            Case "11" : _sResult = "Arabic"
        End Select
        Return _sResult
    End Function

    ''' <summary>
    ''' Sets the expected byte sizes of the cur and text resource files for a language name. Names
    ''' outside the list leave both arguments as passed in, and CheckFileLength passes them in as 0.
    ''' </summary>
    Private Sub GetOCRLangLength(sOSLanguage As String, ByRef nCurLength As Long, ByRef nTextLength As Long)
        Select Case sOSLanguage
            Case "English"
                nCurLength = 974895
                nTextLength = 18586030
            Case "Korean"
                nCurLength = 12278212
                nTextLength = 35402532
            Case "Spanish"
                nCurLength = 1013403
                nTextLength = 29581844
            Case "German"
                nCurLength = 988111
                nTextLength = 38451416
            Case "French"
                nCurLength = 1049091
                nTextLength = 26351316
            Case "Italian"
                nCurLength = 1008351
                nTextLength = 34361116
            Case "Japanese"
                nCurLength = 11099620
                nTextLength = 34207816
            Case "Portuguese"
                nCurLength = 1038715
                nTextLength = 26943492
            Case "Russian"
                nCurLength = 1140435
                nTextLength = 36546068
            Case "Chinese1"
                nCurLength = 20139395
                nTextLength = 34761832
            Case "Chinese2"
                nCurLength = 20139395
                nTextLength = 34320524
            Case "Arabic"
                nCurLength = 1937560
                nTextLength = 52017992
        End Select
    End Sub
#End Region

End Class
