''' <summary>
''' Shows a dialog whose embedded browser opens szUrl, shrinks itself to fit the working monitor
''' area, and takes its captions from localized strings. Navigation events turn the upload button on
''' or off by page path. The two buttons end the dialog with OK or Cancel. szUrl must be set before
''' the form loads.
''' </summary>
Public Class frmFacebook

    ''' <summary>
    ''' Load turns this into a Uri, so a Nothing or malformed value makes that step throw.
    ''' </summary>
    Public szUrl As String

    Private Sub frmFacebook_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles Me.Load

        Dim rect As Rectangle = BizCom.CBizCom.GetWorkingMonitorRect()
        ' For example, on a 1024-wide working area a 1200-wide form becomes 1004 wide.
        If rect.Width < Me.Width Then
            Me.Width = rect.Width - 20
        End If
        If rect.Height < Me.Height Then
            Me.Height = rect.Height - 20
        End If

        Me.Text = BizCom.CBizCom.PSMGetString(1025)
        lblwarning1.Text = BizCom.CBizCom.PSMGetString(1069)
        lblwarning3.Text = BizCom.CBizCom.PSMGetString(1071)
        btnUpload.Text = BizCom.CBizCom.PSMGetString(1060)
        btnCancel.Text = BizCom.CBizCom.PSMGetString(1030)

        browser.Url = New System.Uri(szUrl)

    End Sub

    Private Sub btnUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnUpload.Click

        ' Setting DialogResult closes a dialog shown modally and gives OK back to ShowDialog's
        ' caller.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnCancel.Click

        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

    Private Sub WB_Navigated(ByVal sender As Object, ByVal e As WebBrowserNavigatedEventArgs) _
        Handles browser.Navigated

        ' Paths other than these two leave the button's state unchanged.
        If e.Url.AbsolutePath = "/login.php" Then
            btnUpload.Enabled = False
        End If

        If e.Url.AbsolutePath = "/desktopapp.php" Then
            btnUpload.Enabled = True
        End If

    End Sub

    Private Sub browser_DocumentCompleted(ByVal sender As System.Object, _
            ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) _
            Handles browser.DocumentCompleted

    End Sub

End Class
