' Shows a modal dialog that edits SMTP settings and a message, exchanging them with the caller
' through public fields. The caller fills the fields before showing the form; Load copies them
' into the controls, and Send validates, copies the controls back and returns OK, so the fields
' should be read only after an OK result.
Imports BizCom.CBizCom
Public Class frmSendEmail
    Public szPortNo As String
    Public szServerName As String
    Public szDisplayName As String
    Public szFrom As String
    Public szTo As String
    Public szCC As String
    Public szUserName As String
    Public szPassword As String
    Public szSMTPSSL As String
    Public szTitle As String
    Public szBody As String
    Public bSavePasswd As Boolean


    ''' <summary>
    ''' To, From, server, user name and password are checked in that order; the first empty one
    ''' shows its message, takes focus and stops, leaving the dialog open.
    ''' </summary>
    Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click
        If txtTo.Text = "" Then
            PNFMsgBox(PSMGetString(1061))
            txtTo.Focus()
            Exit Sub
        End If
        If txtFrom.Text = "" Then
            PNFMsgBox(PSMGetString(1062))
            txtFrom.Focus()
            Exit Sub
        End If

        If txtServerName.Text = "" Then
            PNFMsgBox(PSMGetString(1063))
            txtServerName.Focus()
            Exit Sub
        End If

        If txtUserName.Text = "" Then
            PNFMsgBox(PSMGetString(1057))
            txtUserName.Focus()
            Exit Sub
        End If

        If txtPassword.Text = "" Then
            PNFMsgBox(PSMGetString(1058))
            txtPassword.Focus()
            Exit Sub
        End If
        ' An empty port falls back to 25 in the textbox itself, so szPortNo is never empty after
        ' sending.
        If txtPortNo.Text = "" Then
            txtPortNo.Text = "25"
        End If

        bSavePasswd = chkPasswdSave.Checked
        szPortNo = txtPortNo.Text
        szServerName = txtServerName.Text
        szDisplayName = txtDisplayName.Text
        szFrom = txtFrom.Text
        szTo = txtTo.Text
        szCC = txtCC.Text
        szUserName = txtUserName.Text
        szPassword = txtPassword.Text
        szTitle = txtTitle.Text
        szBody = txtBody.Text
        ' SSL is stored as the text "1" or "0", the form Load reads.
        If chkSMTPSSL.Checked = True Then
            szSMTPSSL = "1"
        Else
            szSMTPSSL = "0"
        End If
        ' Setting DialogResult closes a modally shown form with OK.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel

    End Sub

    Private Sub frmSendEmail_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' A form larger than the working monitor area is shrunk to that area minus 20 pixels in
        ' each dimension.
        Dim workingDesktop As Rectangle = BizCom.CBizCom.GetWorkingMonitorRect()
        If workingDesktop.Width < Me.Width Then Me.Width = (workingDesktop.Width - 20)
        If workingDesktop.Height < Me.Height Then Me.Height = (workingDesktop.Height - 20)

        Me.Text = PSMGetString(1024)
        lblBody.Text = PSMGetString(1065)
        lblTitle.Text = PSMGetString(1064)
        lblDisplay.Text = PSMGetString(1066)
        lblFromAddr.Text = PSMGetString(1067)
        lblServerName.Text = PSMGetString(1067)
        chkPasswdSave.Text = PSMGetString(1073)

        ' Only sender and server fields are prefilled; recipients, CC, subject and body start as
        ' designed.
        txtDisplayName.Text = szDisplayName
        txtUserName.Text = szUserName
        txtFrom.Text = szFrom
        txtServerName.Text = szServerName
        ' The stored password appears only when saving it was enabled.
        If bSavePasswd = True Then
            txtPassword.Text = szPassword
        End If

        ' Only "0" or empty leaves SSL off; any other value turns it on.
        If szSMTPSSL = "0" Or szSMTPSSL = "" Then
            chkSMTPSSL.Checked = False
        Else
            chkSMTPSSL.Checked = True
        End If

        chkPasswdSave.Checked = bSavePasswd
        ' This default also rewrites szPortNo, even if the dialog is later cancelled.
        If szPortNo = "" Then
            szPortNo = "25"
        End If
        txtPortNo.Text = szPortNo

    End Sub
End Class
