''' <summary>
''' Builds the file paths of two language-specific OCR resource files (a "cur" and a "text" .res
''' file) under the user's roaming application-data folder, and holds them in module-level state.
''' Callers first assign SetApplication, which fixes the resources directory, then call
''' SetOCRLanguage with a language name. That call maps the name to a numbered header such as
''' "01_ko_KR", stores it and rebuilds both paths, which GetCurResource and GetTextResource then
''' return. The paths stay Nothing until ReLoadOCRSetting runs, and they only reflect settings
''' assigned before that call.
''' </summary>
Module CFGModule

    Private ReadOnly MSB_DIR As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
    Private RESOURCE_DIR As String
    Private APPLICATIONNAME As String
    Private AK_CUR_RES As String
    Private LK_TEXT_RES As String
    ''' <summary>
    ''' Holds a bare "en_US" until a language is set, rather than the "00_en_US" form that
    ''' GetOCRLanguageHeader returns; ReLoadOCRSetting would then derive "US" as the file prefix.
    ''' </summary>
    Private LANG As String = "en_US"

    Public Const OCR_DE_CUR_LENGTH As Long = 988111
    Public Const OCR_DE_TEXT_LENGTH As Long = 38451416

    Public Const OCR_US_CUR_LENGTH As Long = 974895
    Public Const OCR_US_TEXT_LENGTH As Long = 18586030

    Public Const OCR_ES_CUR_LENGTH As Long = 1013403
    Public Const OCR_ES_TEXT_LENGTH As Long = 29581844

    Public Const OCR_FR_CUR_LENGTH As Long = 1049091
    Public Const OCR_FR_TEXT_LENGTH As Long = 26351316

    Public Const OCR_IT_CUR_LENGTH As Long = 1008351
    Public Const OCR_IT_TEXT_LENGTH As Long = 34361116

    Public Const OCR_JP_CUR_LENGTH As Long = 11099620
    Public Const OCR_JP_TEXT_LENGTH As Long = 34207816

    Public Const OCR_KR_CUR_LENGTH As Long = 12278212
    Public Const OCR_KR_TEXT_LENGTH As Long = 35402532

    Public Const OCR_PT_CUR_LENGTH As Long = 1038715
    Public Const OCR_PT_TEXT_LENGTH As Long = 26943492

    Public Const OCR_RU_CUR_LENGTH As Long = 1140435
    Public Const OCR_RU_TEXT_LENGTH As Long = 36546068

    Public Const OCR_CN_CUR_LENGTH As Long = 20139395
    Public Const OCR_CN_TEXT_LENGTH As Long = 34761832

    Public Const OCR_TW_CUR_LENGTH As Long = 20139395
    Public Const OCR_TW_TEXT_LENGTH As Long = 34320524

    Public Const OCR_AR_CUR_LENGTH As Long = 1937560
    Public Const OCR_AR_TEXT_LENGTH As Long = 52017992

    Public ReadOnly Property GetCurResource() As String
        Get
            Return (AK_CUR_RES)
        End Get
    End Property

    Public ReadOnly Property GetTextResource() As String
        Get
            Return (LK_TEXT_RES)
        End Get
    End Property

    Public Property SetApplication() As String
        Get
            Return (RESOURCE_DIR)
        End Get
        Set(ByVal value As String)
            APPLICATIONNAME = value
            ' Setting "Pen" gives "<AppData>\Pen\resources". Already built resource paths are not
            ' refreshed, so ReLoadOCRSetting must run afterwards.
            RESOURCE_DIR = String.Format("{0}\{1}\resources", MSB_DIR, APPLICATIONNAME)
        End Set
    End Property

    Public Property OCRLanguage() As String
        Get
            Return (LANG)
        End Get
        Set(ByVal value As String)
            ' Only stores the value; the resource paths keep their old values until
            ' ReLoadOCRSetting runs.
            LANG = value
        End Set
    End Property

    Public Sub ReLoadOCRSetting()
        ' The text after the first three characters becomes the file prefix, so "03_de_DE" yields
        ' "<resources>\03_de_DE\de_DE-ak-cur.res". Substring throws if LANG is shorter than three
        ' characters.
        AK_CUR_RES = String.Format("{0}\{1}\{2}-ak-cur.res", RESOURCE_DIR, LANG, LANG.Substring(3, LANG.Length - 3))
        LK_TEXT_RES = String.Format("{0}\{1}\{2}-lk-text.res", RESOURCE_DIR, LANG, LANG.Substring(3, LANG.Length - 3))
    End Sub

    Public Sub SetOCRLanguage(ByVal sOSLanguage As String)
        ' Storing the header before reloading matters, because ReLoadOCRSetting reads LANG.
        OCRLanguage = GetOCRLanguageHeader(sOSLanguage)
        ReLoadOCRSetting()
    End Sub

    Public Function GetOCRLanguageHeader(ByVal sOSLanguage As String) As String
        ' Unknown names, including Nothing, keep this English default; the empty Case Else adds
        ' nothing to it.
        Dim sRet = "00_en_US"
        Select Case sOSLanguage
            Case "English"
                sRet = "00_en_US"
            Case "Korean"
                sRet = "01_ko_KR"
            Case "Spanish"
                sRet = "02_es_ES"
            Case "German"
                sRet = "03_de_DE"
            Case "French"
                sRet = "04_fr_FR"
            Case "Italian"
                sRet = "05_it_IT"
            Case "Japanese"
                sRet = "06_ja_JP"
            Case "Portuguese"
                sRet = "07_pt_PT"
            Case "Russian"
                sRet = "08_ru_RU"
            Case "Chinese1"
                sRet = "09_zh_CN"
            Case "Chinese2"
                sRet = "10_zh_TW"
            Case "Arabic"
                sRet = "11_ar_AR"
            Case Else
        End Select
        Return sRet
    End Function
End Module
