' Shows a message dialog with localized button captions whose result tells the caller what to do
' next. Retry closes with OK, Cancel closes with Cancel, and ReScan closes with Retry. The Pairing
' button leaves the dialog open and opens the system's Bluetooth or printer settings. Callers read
' DialogResult after ShowDialog returns.
Imports System.Windows.Forms
Imports BizCom

Public Class ObvanorMsgBox3Button

    Private Sub ObvanorMsgBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Each font is rebuilt in the family from GetLocaleFont(1), keeping the designer size but
        ' measuring it in pixels.
        btnCancel.Font = New Font(CBizCom.GetLocaleFont(1), btnCancel.Font.Size, FontStyle.Regular, GraphicsUnit.Pixel)
        btnRetry.Font = New Font(CBizCom.GetLocaleFont(1), btnRetry.Font.Size, FontStyle.Regular, GraphicsUnit.Pixel)

        btnCancel.Text = CBizCom.PSMGetString(1577)
        btnRetry.Text = CBizCom.PSMGetString(1417)
        ' btnReScan's caption is not set here, so it keeps its designer text.
        btnPairing.Text = CBizCom.PSMGetString(1599)

    End Sub

    Public Sub New(ByVal sMsg As String, ByVal parentForm As Form)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        If parentForm IsNot Nothing Then
            Me.Owner = parentForm
        End If

        Message = sMsg

    End Sub

    Private WriteOnly Property Message() As String
        Set(ByVal value As String)
            ' VB string literals have no escapes, so "\n" is the two characters backslash and n,
            ' and each pair becomes a CRLF.
            txtMsg.Text = value.Replace("\n", vbCrLf)
        End Set
    End Property

    Private Sub btnRetry_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRetry.Click
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub btnReScan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReScan.Click
        DialogResult = Windows.Forms.DialogResult.Retry
        Close()
    End Sub

    Private Sub btnPairing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPairing.Click
        Try
            ' Version 6 with minor 2 or higher, and version 10, open the ms-settings Bluetooth
            ' page. Every other version opens the Control Panel printers folder.
            If System.Environment.OSVersion.Version.Major = 6 And System.Environment.OSVersion.Version.Minor >= 2 Then
                System.Diagnostics.Process.Start("ms-settings:bluetooth")
            Else
                If System.Environment.OSVersion.Version.Major = 10 Then
                    System.Diagnostics.Process.Start("ms-settings:bluetooth")
                Else
                    System.Diagnostics.Process.Start("control", "printers")
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
