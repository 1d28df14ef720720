' A dialog that shows install guidance and a download link chosen by m_nChanel, and opens that
' link in an external browser. m_nChanel must be set before the form loads, because the Load
' handler reads it once. Values 0 and 1 differ only in the first label, while any other value
' selects other texts, the second link and a different install caption. Close returns Cancel, and
' both Install and a click on the link start the browser process.
Imports System.Windows
Imports BizCom
Public Class frmInkRecogInstall
    Public m_nChanel As Integer

    Private Sub frmInkRecogInstall_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If m_nChanel = 0 Then
            Me.lblInfo.Text = CBizCom.PSMGetString(1043)
            Me.lblInfo2.Text = CBizCom.PSMGetString(1044)
            Me.lblLink.Text = "http://www.microsoft.com/downloads/details.aspx?displaylang=en&FamilyID=080184dd-5e92-4464-b907-10762e9f918b"
            Me.btnClose.Text = CBizCom.PSMGetString(1030)
            Me.btnInstall.Text = CBizCom.PSMGetString(1045)

        ElseIf m_nChanel = 1 Then
            Me.lblInfo.Text = CBizCom.PSMGetString(1042)
            Me.lblInfo2.Text = CBizCom.PSMGetString(1044)
            Me.lblLink.Text = "http://www.microsoft.com/downloads/details.aspx?displaylang=en&FamilyID=080184dd-5e92-4464-b907-10762e9f918b"
            Me.btnClose.Text = CBizCom.PSMGetString(1030)
            Me.btnInstall.Text = CBizCom.PSMGetString(1045)
        Else
            Me.lblInfo.Text = CBizCom.PSMGetString(1055)
            Me.lblInfo2.Text = CBizCom.PSMGetString(1056)
            Me.lblLink.Text = "http://windows.microsoft.com/en-US/windows7/Download-a-language-pack-to-get-handwriting-recognition-for-another-language"
            Me.btnClose.Text = CBizCom.PSMGetString(1030)
            Me.btnInstall.Text = CBizCom.PSMGetString(1046)
        End If
    End Sub

    Private Sub lblInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblInfo.Click
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Passes the label's current text as the browser argument. Disposing the Process object after
    ''' Start releases its handle without closing the browser.
    ''' </summary>
    Private Sub btnInstall_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnInstall.Click, lblLink.Click
        Dim wb As WebBrowser = New WebBrowser()
        Dim p As System.Diagnostics.Process
        wb.Url = New System.Uri(lblLink.Text)
        p = New System.Diagnostics.Process()
        p.StartInfo.FileName = "iexplore.exe"
        p.StartInfo.Arguments = lblLink.Text
        p.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal
        p.Start()
        p.Dispose()
        wb.Dispose()
    End Sub
End Class
