''' <summary>
''' Holds a shared language name as a public field, starting as English.
''' </summary>
Module Module1
    Public m_sLang As String = "English"
End Module
