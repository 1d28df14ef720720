' WPF message control whose text and captions are set through write-only properties, each applying
' a locale font from CBizCom before assigning the content. Its two buttons report through one
' event, True for btnImport and False for btnOK, and the host decides what each means.
Imports System.Windows
Imports BizCom

Public Class ObvanorMessage

    Public Event DialogResultValue(ByVal bImport As Boolean)

    Public WriteOnly Property SetMessage() As String
        Set(ByVal value As String)
            MsgText.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
            MsgText.Text = value
        End Set
    End Property

    Public WriteOnly Property SetTitle() As String
        Set(ByVal value As String)
            ' The title uses locale font 3 in bold, while the message and both buttons use font 1.
            MsgNewNotes.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(3))
            MsgNewNotes.FontWeight = FontWeights.Bold
            MsgNewNotes.Content = value
        End Set
    End Property

    Public WriteOnly Property SetOKButton() As String
        Set(ByVal value As String)
            btnOK.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
            btnOK.Content = value
        End Set
    End Property

    Public WriteOnly Property SetImportButton() As String
        Set(ByVal value As String)
            btnImport.FontFamily = New System.Windows.Media.FontFamily(CBizCom.GetLocaleFont(1))
            btnImport.Content = value
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnOK.Click
        RaiseEvent DialogResultValue(False)
    End Sub

    Private Sub btnImport_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnImport.Click
        RaiseEvent DialogResultValue(True)
    End Sub
End Class
