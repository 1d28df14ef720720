' Holds process-wide Evernote state. The static constructor registers the consumer key with the
' shared session and creates EverSyncList. bEvernoteStop is the flag EverNoteAPI checks for 2 to
' stop and sets to 1 when done; the login name is empty unless authenticated.
Imports EvernoteSDK
Imports Twitterizer
Public Class EvernoteNewApi
	Public Shared bEvernoteStop As Integer = -1

	Public Shared ReadOnly Property g_EverNoteUsrName() As String
		Get
			If bEvernoteLogin Then
				Return ENSession.SharedSession.UserDisplayName
			End If
			Return ""
		End Get
	End Property

	Public Shared ReadOnly Property bEvernoteLogin() As Boolean
		Get
			Return ENSession.SharedSession.IsAuthenticated
		End Get
	End Property
	Private Const ConsumerKey As String = "YOUR_CONSUMER_KEY"
	Private Const ConsumerSecret As String = "YOUR_CONSUMER_SECRET"
	Shared Sub New()
		Advanced.ENSessionAdvanced.SetSharedSessionConsumerKey(ConsumerKey, ConsumerSecret, Nothing)
		EverSyncList = New ArrayList()
	End Sub

	Public Shared Function ListNotebooks() As List(Of ENNotebook)
		Return ENSession.SharedSession.ListNotebooks
	End Function

End Class
