Imports Twitterizer

''' <summary>
''' The Twitter PIN sign-in: the user authorizes the request token and types the PIN; the access token then goes to
''' myXML. OK when signed in.
''' </summary>
Public Class frmTwitterPin
    Inherits System.Windows.Forms.Form

    Public myXML As XMLStuff
    Public tWitterID As String = String.Empty

    Private requestToken As String
    Friend WithEvents lblPin As New Label
    Friend WithEvents txtPin As New TextBox
    Friend WithEvents btnOk As New Button

    Sub New()
        Me.Text = CBizCom.APP_NAME
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ClientSize = New Size(300, 100)
        lblPin.SetBounds(12, 12, 276, 20)
        lblPin.Text = "PIN"
        txtPin.SetBounds(12, 36, 276, 24)
        btnOk.SetBounds(208, 66, 80, 28)
        btnOk.Text = "OK"
        Me.Controls.AddRange(New Control() {lblPin, txtPin, btnOk})
        Me.AcceptButton = btnOk
    End Sub

    ''' <summary>True when a sign-in is stored; tWitterID then holds its screen name.</summary>
    Public ReadOnly Property AlreadyLoggedIn As Boolean
        Get
            If Not myXML.Load() Then Return False
            tWitterID = myXML.ScreenName
            Return True
        End Get
    End Property

    Private Sub frmTwitterPin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        requestToken = OAuthUtility.GetRequestToken(TwitterStuff.ConsumerKey, TwitterStuff.ConsumerSecret, "oob").Token
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        If String.IsNullOrEmpty(txtPin.Text.Trim()) Then Exit Sub
        Dim access As OAuthTokenResponse = OAuthUtility.GetAccessToken(TwitterStuff.ConsumerKey, TwitterStuff.ConsumerSecret, requestToken, txtPin.Text.Trim())
        myXML.Save(access.Token, access.TokenSecret, access.ScreenName)
        tWitterID = access.ScreenName
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
