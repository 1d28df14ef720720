' A form that posts a message with the image in szImgFile through TwitterStuff, or logs out
' through XMLStuff. All captions come from CBizCom.PSMGetString. The caller sets szImgFile and
' tWitterID before the form loads.
Imports BizCom

Public Class frmTwitter
  Public szImgFile As String
  Public tWitterID As String

  Dim ts As TwitterStuff = New TwitterStuff

  Private Sub BtnUpLoad_Click_1(sender As Object, e As EventArgs) Handles btnUpLoad.Click
    ' An empty message is replaced with a default text, so a blank post is never sent.
    If String.IsNullOrEmpty(txtMessage.Text) Then txtMessage.Text = "MiraLix" + CBizCom.PSMGetString(1060)
    ' On failure an error is shown, but the form still clears and closes either way.
    If Not ts.tweetIt(txtMessage.Text, szImgFile) Then MessageBox.Show(CBizCom.PSMGetString(1145))
    txtMessage.Clear()
    Me.Close()
  End Sub

  Private Sub frmTwitter_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    LoadToolTip()
    ' This runs after LoadToolTip, so it overwrites the title that LoadToolTip set.
    Me.Text = CBizCom.PSMGetString(1120) & " : " & tWitterID
  End Sub

  Public Sub LoadToolTip()
    Me.Text = CBizCom.PSMGetString(1148)
    lblMessage.Text = CBizCom.PSMGetString(1059)
    btnUpLoad.Text = CBizCom.PSMGetString(1143)
    btnLogOut.Text = CBizCom.PSMGetString(1121)
    Label1.Text = CBizCom.PSMGetString(1071)
  End Sub

  Private Sub btnLogOut_Click(sender As Object, e As EventArgs) Handles btnLogOut.Click
    Dim xml As XMLStuff = New XMLStuff
    xml.Logout()
    Me.Close()
  End Sub
End Class
