Public Class OCR_Downloader_WPF

    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            ' Get base form CreateParams
            Dim objCP As System.Windows.Forms.CreateParams = MyBase.CreateParams

            objCP.ClassStyle = objCP.ClassStyle Or &H20

            ' Create the form with the added parameters
            Return objCP
        End Get
    End Property

    Public Sub New(ByVal _parent As System.Windows.Forms.Form, ByVal sLocalLang As String)

        m_sLang = sLocalLang

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Owner = _parent

        AddHandler DownloaderWPF.DialogResultValue, AddressOf DialogReultCallback

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public bDownload As Boolean = False

    Protected Sub DialogReultCallback(ByVal bOK As Boolean)

        If bOK Then

            bDownload = DownloaderWPF.bDownload

            Me.DialogResult = Windows.Forms.DialogResult.OK

        Else

            Me.DialogResult = Windows.Forms.DialogResult.Cancel

        End If

        Me.Close()

    End Sub

End Class
