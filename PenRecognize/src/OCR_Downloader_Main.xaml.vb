Imports BizCom

Public Class OCR_Downloader_Main

    Public Sub New()

        InitializeComponent()

        ' Insert code required on object creation below this point.

        Me.Focus()

    End Sub

    Public Event DialogResultValue(ByVal bOK As Boolean)
    Public bDownload As Boolean = False

    Private Sub btnClose_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles btnClose.Click

        RaiseEvent DialogResultValue(False)

    End Sub

    ''' <summary>
    ''' bDownload becomes True when called with False. Unlike the close button, this always raises
    ''' the event with True.
    ''' </summary>
    Public Sub OnClose(ByVal bClose As Boolean)

        bDownload = Not bClose
        RaiseEvent DialogResultValue(True)

    End Sub

    Public Sub AddItem(sender As Object)

    End Sub

    ''' <summary>
    ''' Fills both headings from the string table and loads the two tree views, the first with True
    ''' and the second with False.
    ''' </summary>
    Private Sub OCR_Downloader_Main_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        txtInstalled.Text = CBizCom.PSMGetString(1262)
        txtMore.Text = CBizCom.PSMGetString(1091)
        DownloadedlangTreeView.LoadLanguages(Me, True)
        DownloadLangTreeView.LoadLanguages(Me, False)

    End Sub

End Class
