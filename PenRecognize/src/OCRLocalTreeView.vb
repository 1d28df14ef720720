Imports System.IO
Imports System.Windows.Controls
Imports BizCom

''' <summary>
''' One list of the language chooser OCR_Downloader_Main: the OCR languages whose two resource
''' files are on disk, or the others. Choosing one makes it the OCR language and closes the
''' chooser: an installed language is stored at once as the OCRLang setting, any other is
''' downloaded first (InputRecognition.Download_Dialog).
''' </summary>
Public Class OCRLocalTreeView
    Inherits TreeView

    ' The language names, in the order of their two-digit folder numbers, and the UI text of each.
    Private Shared ReadOnly LanguageNames As String() = {"English", "Korean", "Spanish", "German", "French", "Italian", "Japanese", "Portuguese", "Russian", "Chinese1", "Chinese2", "Arabic"}
    Private Shared ReadOnly DisplayIds As Integer() = {1080, 1079, 1087, 1084, 1085, 1086, 1083, 1089, 1088, 1081, 1082, 1090}

    Private m_Chooser As OCR_Downloader_Main
    Private m_bInstalled As Boolean

    Public Sub LoadLanguages(chooser As OCR_Downloader_Main, bInstalled As Boolean)
        m_Chooser = chooser
        m_bInstalled = bInstalled
        Items.Clear()
        Dim sCurrent As String = CFGModule.OCRLanguage
        For i As Integer = 0 To LanguageNames.Length - 1
            CFGModule.SetOCRLanguage(LanguageNames(i))
            If (File.Exists(CFGModule.GetCurResource) AndAlso File.Exists(CFGModule.GetTextResource)) = bInstalled Then
                Dim item As New TreeViewItem With {.Header = CBizCom.PSMGetString(DisplayIds(i)), .Tag = LanguageNames(i)}
                If LanguageNames(i) = m_sLang Then item.FontWeight = System.Windows.FontWeights.Bold
                Items.Add(item)
            End If
        Next
        CFGModule.OCRLanguage = sCurrent
        CFGModule.ReLoadOCRSetting()
    End Sub

    Private Sub OCRLocalTreeView_SelectedItemChanged(sender As Object, e As System.Windows.RoutedPropertyChangedEventArgs(Of Object)) Handles Me.SelectedItemChanged
        Dim item As TreeViewItem = TryCast(SelectedItem, TreeViewItem)
        If item Is Nothing Then Return
        CFGModule.SetOCRLanguage(CStr(item.Tag))
        If m_bInstalled Then
            Dim regWord As Microsoft.Win32.RegistryKey = Nothing
            If GetRegistryKey(regWord, False) Then
                regWord.SetValue("OCRLang", CStr(item.Tag))
                regWord.Close()
            End If
        End If
        m_Chooser.OnClose(m_bInstalled)
    End Sub
End Class
