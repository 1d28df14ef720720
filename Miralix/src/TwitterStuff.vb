Imports Twitterizer

''' <summary>
''' Posts to Twitter with the sign-in that XMLStuff keeps.
''' </summary>
Public Class TwitterStuff
    Friend Const ConsumerKey As String = "YOUR_TWITTER_CONSUMER_KEY"
    Friend Const ConsumerSecret As String = "YOUR_TWITTER_CONSUMER_SECRET"

    ''' <summary>Posts the message with the image; False when not signed in or the post fails.</summary>
    Public Function tweetIt(ByVal msg As String, ByVal imgPath As String) As Boolean
        Dim xml As New XMLStuff
        If Not xml.Load() Then Return False
        Dim tokens As New OAuthTokens()
        tokens.ConsumerKey = ConsumerKey
        tokens.ConsumerSecret = ConsumerSecret
        tokens.AccessToken = xml.Token
        tokens.AccessTokenSecret = xml.TokenSecret
        Dim response As TwitterResponse(Of TwitterStatus) = TwitterStatus.UpdateWithMedia(tokens, msg, imgPath)
        If response.Result <> RequestResult.Success Then ConsoleWriteLineErr("tweetIt : {0}", response.ErrorMessage)
        Return response.Result = RequestResult.Success
    End Function
End Class
