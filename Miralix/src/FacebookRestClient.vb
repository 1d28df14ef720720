Imports System.Text
Imports System.Security.Cryptography
Imports System.Collections.Specialized

Partial Public Class FacebookRestClient

    Private Const ServerURL As String = "api.facebook.com/restserver.php"

    Private m_APIKey As String
    ''' <summary>
    ''' Signing secret that GenerateSignature appends to every request before hashing.
    ''' authGetSession replaces it when the session reply carries a non-empty secret, and every
    ''' later signature then uses that new value instead.
    ''' </summary>
    Private m_Secret As String
    ''' <summary>
    ''' Gate read at the top of the API methods. authGetSession and the CurrentSession setter set it
    ''' to True; until one of them has run, those methods return their default values without
    ''' sending anything.
    ''' </summary>
    Private m_LoggedIn As Boolean
    ''' <summary>
    ''' Sent as session_key with every request, including the auth calls, where it is still empty
    ''' because no session exists yet.
    ''' </summary>
    Private m_SessionKey As String
    ''' <summary>
    ''' Token from authCreateToken, or the one last passed to authGetSession. UserLogonURL embeds it
    ''' in the login address and SessionInformation carries it when a session is saved.
    ''' </summary>
    Private m_AuthToken As String
    Private m_UID As String
    ''' <summary>
    ''' Session expiry as local time. The epoch value itself stands for a session with no expiry,
    ''' which is what InfiniteSession tests for.
    ''' </summary>
    Private m_SessionExpires As Date
    ''' <summary>
    ''' Last call_id sent. Each request raises it by a random step of 1 to 11, so every call_id from
    ''' this instance is larger than the one before. It is saved in SessionInformation, so a
    ''' restored client keeps counting up from the saved value.
    ''' </summary>
    Private m_RequestNumber As Integer
    ''' <summary>
    ''' These four fields are filled by ParseFacebookError and reset by ClearLastError at the start
    ''' of each API method, so they only ever describe the most recent call.
    ''' </summary>
    Private m_LastErrorNumber As Integer
    Private m_LastErrorFunction As String
    Private m_LastErrorMessage As String
    Private m_FunctionLastError As Boolean
    ''' <summary>
    ''' When True, an error reply raises an Exception right after the error fields are filled. When
    ''' False, the method returns its failure value and the caller must check ErrorReturned.
    ''' </summary>
    Private m_UseExceptionBasedErrors As Boolean

    ''' <summary>
    ''' Randomize seeds Rnd, which sets the size of each call_id step in callRemoteMethod and
    ''' photosUpload. Exceptions on error replies are switched on by default.
    ''' </summary>
    Public Sub New(ByVal APIKey As String, ByVal Secret As String)

        Randomize()
        m_Secret = Secret
        m_APIKey = APIKey
        m_UseExceptionBasedErrors = True

    End Sub

    ''' <summary>
    ''' Restores a saved session. The exception flag is set before CurrentSession because the setter
    ''' sends a request to look up the user and reads that flag when handling the reply; with the
    ''' flag on, an error reply there throws out of this constructor.
    ''' </summary>
    Public Sub New(ByVal APIKey As String, ByVal Secret As String, ByRef Session As SessionInformation)

        Randomize()
        m_Secret = Secret
        m_APIKey = APIKey
        m_UseExceptionBasedErrors = True
        Me.CurrentSession = Session

    End Sub


    ''' <summary>
    ''' Builds the address the user opens in a browser to log in. The plain form embeds the token
    ''' from authCreateToken, so that call has to come first. InfiniteSession swaps in the
    ''' code-generation page, which carries no token. The popup and skipcookie flags are added to
    ''' whichever base was chosen, so both set give a URL ending in
    ''' &amp;v=1.0&amp;popup&amp;skipcookie.
    ''' </summary>
    Public ReadOnly Property UserLogonURL(Optional ByVal PopupWindow As Boolean = False, Optional ByVal SkipCookie As Boolean = False, Optional ByVal InfiniteSession As Boolean = False) As String

        Get

            ' ServerAddress gets the scheme and host; the login path and query string are appended
            ' to what it returns.
            UserLogonURL = ServerAddress("http://api.facebook.com") & "/login.php?api_key=" & m_APIKey & "&auth_token=" & m_AuthToken & "&v=1.0"

            If InfiniteSession = True Then

                ' Replaces the whole URL built above rather than adding to it, so the auth token
                ' is not part of this form.
                UserLogonURL = "http://www.facebook.com/code_gen.php?api_key=" & m_APIKey & "&v=1.0"

            End If

            If PopupWindow = True Then

                UserLogonURL = UserLogonURL & "&popup"

            End If

            If SkipCookie = True Then

                UserLogonURL = UserLogonURL & "&skipcookie"

            End If

        End Get

    End Property

    ''' <summary>
    ''' Maps one permission to its authorize page, naming it in ext_perm. The enum values are 1, 2
    ''' and 4, but only single values match a Case; a combined value such as 3 falls to Case Else
    ''' and yields an empty string.
    ''' </summary>
    Public ReadOnly Property ExtendedPermissionURL(ByVal Permission As ApplicationPermission) As String

        Get

            Select Case Permission

                Case ApplicationPermission.PermissionToCreateListings

                    ExtendedPermissionURL = "http://www.facebook.com/authorize.php?api_key=" & m_APIKey & "&v=1.0&ext_perm=create_listing"

                Case ApplicationPermission.PermissionToUpdateStatus

                    ExtendedPermissionURL = "http://www.facebook.com/authorize.php?api_key=" & m_APIKey & "&v=1.0&ext_perm=status_update"

                Case ApplicationPermission.PermissionToUploadPhotos

                    ExtendedPermissionURL = "http://www.facebook.com/authorize.php?api_key=" & m_APIKey & "&v=1.0&ext_perm=photo_upload"

                Case Else

                    ExtendedPermissionURL = ""

            End Select

        End Get

    End Property

    ''' <summary>
    ''' Returns the stored user ID only while the client is logged in; before that the result is the
    ''' empty string.
    ''' </summary>
    Public ReadOnly Property CurrentUserID() As String

        Get

            If Me.LoggedIn = True Then

                CurrentUserID = m_UID

            Else

                CurrentUserID = ""

            End If

        End Get

    End Property

    Public ReadOnly Property SessionKey() As String

        Get

            SessionKey = m_SessionKey

        End Get

    End Property

    ''' <summary>
    ''' True only when the stored expiry equals the epoch value. DecodeFacebookTimestamp returns
    ''' that value when the expires field is empty or cannot be parsed. Any other date leaves the
    ''' Boolean default, False.
    ''' </summary>
    Public ReadOnly Property InfiniteSession() As Boolean

        Get

            If m_SessionExpires = New Date(1970, 1, 1) Then InfiniteSession = True

        End Get

    End Property

    Public ReadOnly Property LoggedIn() As Boolean

        Get

            LoggedIn = m_LoggedIn

        End Get

    End Property

    ''' <summary>
    ''' Reports whether a nonzero error code is stored, not the code itself; the number reaches
    ''' callers only through the exception message.
    ''' </summary>
    Public ReadOnly Property LastErrorNumber() As Boolean

        Get

            If m_LastErrorNumber <> 0 Then LastErrorNumber = True

        End Get

    End Property

    ''' <summary>
    ''' Name of the failing API method, taken from the arg entry whose key is method in the last
    ''' error reply. It stays empty when the reply carried no such entry.
    ''' </summary>
    Public ReadOnly Property LastErrorFunction() As String

        Get

            LastErrorFunction = m_LastErrorFunction

        End Get

    End Property

    ''' <summary>
    ''' True once ParseFacebookError has handled an error reply during the most recent call. This is
    ''' how callers detect failure when UseStructuredExceptions is False.
    ''' </summary>
    Public ReadOnly Property ErrorReturned() As Boolean

        Get

            ErrorReturned = m_FunctionLastError

        End Get

    End Property

    ''' <summary>
    ''' Read by each API method right after an error reply has been parsed, to choose between
    ''' throwing and returning a failure value.
    ''' </summary>
    Public Property UseStructuredExceptions() As Boolean

        Get

            UseStructuredExceptions = m_UseExceptionBasedErrors

        End Get

        Set(ByVal Value As Boolean)

            m_UseExceptionBasedErrors = Value

        End Set

    End Property

    ''' <summary>
    ''' Hands session state in and out as a value snapshot. The getter builds a new structure on
    ''' every read, so changing the returned copy does not touch the client.
    ''' </summary>
    Public Property CurrentSession() As SessionInformation

        Get

            CurrentSession = New SessionInformation

            With CurrentSession

                .AuthToken = m_AuthToken
                .RequestNumber = m_RequestNumber
                .SessionKey = m_SessionKey
                .SessionExpires = m_SessionExpires

            End With

        End Get

        Set(ByVal value As SessionInformation)

            ' The restored values are not checked with the server before the client is marked
            ' logged in.
            m_AuthToken = value.AuthToken
            m_RequestNumber = value.RequestNumber
            m_SessionKey = value.SessionKey
            m_SessionExpires = value.SessionExpires
            ' Must be True before the next line runs, because usersGetLoggedInUser exits at once
            ' when the client is not logged in.
            m_LoggedIn = True
            ' The user ID is not stored in SessionInformation, so it is fetched again on every
            ' restore. With exceptions on, an error reply here throws out of the setter.
            m_UID = usersGetLoggedInUser()

        End Set

    End Property

    ''' <summary>
    ''' Runs before login, so there is no LoggedIn check and the request carries an empty
    ''' session_key.
    ''' </summary>
    Public Function authCreateToken() As String

        'Creates and returns an authentication token to be used on the page where the user logs
        'on.

        Dim lcl_ResponseData As String


        'Clear any existing error information so as to start
        'off fresh.
        ClearLastError()

        'Make the call
        lcl_ResponseData = callRemoteMethod("facebook.auth.createToken")

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                ' The message combines the method name, code and server text that
                ' ParseFacebookError stored just above.
                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            ' Reached only when exceptions are off; the caller gets an empty token and
            ' ErrorReturned is True.
            authCreateToken = ""

        Else

            ' The token is the whole inner text of the response element. It is kept for
            ' UserLogonURL and for a later authGetSession called without an argument.
            m_AuthToken = GetXMLData(lcl_ResponseData, "auth_createToken_response")
            authCreateToken = m_AuthToken

        End If

    End Function

    ''' <summary>
    ''' Turns a token the user has approved in the browser into a session. An empty argument means
    ''' the token from the last authCreateToken is used; a non-empty one also replaces the stored
    ''' token.
    ''' </summary>
    Public Function authGetSession(Optional ByVal AuthToken As String = "") As Boolean

        'Creates, validates, and opens an existing session.

        Dim lcl_ResponseData As String
        Dim lcl_Secret As String
        Dim lcl_Parameters As NameValueCollection


        'Clear any existing error information so as to start
        'off fresh.
        ClearLastError()

        'If the caller did not provide an auth token, use the one created by the last
        'call to createToken().  Otherwise, save the new one for future use.
        If AuthToken = "" Then

            AuthToken = m_AuthToken

        Else

            m_AuthToken = AuthToken

        End If

        ' A fresh collection each call, because callRemoteMethod adds its standard fields to
        ' whatever collection it is given.
        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("auth_token", AuthToken)

        'Make the call
        lcl_ResponseData = callRemoteMethod("facebook.auth.getSession", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            ' With exceptions off, the session fields are left as they were and m_LoggedIn keeps
            ' its previous value.
            authGetSession = False

        Else

            ' Session key, user ID and expiry all come from the same reply. An empty expires field
            ' becomes the epoch value, which InfiniteSession reads as a session with no expiry.
            m_SessionKey = GetXMLData(lcl_ResponseData, "session_key")
            m_UID = GetXMLData(lcl_ResponseData, "uid")
            m_SessionExpires = DecodeFacebookTimestamp(GetXMLData(lcl_ResponseData, "expires"))

            ' A non-empty secret in the reply replaces the application secret for every later
            ' signature; an empty one keeps the current secret.
            lcl_Secret = GetXMLData(lcl_ResponseData, "secret")

            'If an alternate secret was returned, use it...
            If lcl_Secret <> "" Then

                m_Secret = lcl_Secret

            End If

            ' Opens the LoggedIn gate that the other API methods check before sending anything.
            m_LoggedIn = True
            authGetSession = True

        End If

    End Function

    ''' <summary>
    ''' Asks the server to refresh its cached copy of an image URL. Returns True only when the reply
    ''' element holds 1; a client that is not logged in gets False without a request.
    ''' </summary>
    Public Function fbmlRefreshImgSrc(ByVal URL As String) As Boolean

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("url", URL)

        lcl_ResponseData = callRemoteMethod("facebook.fbml.refreshImgSrc", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

        End If

        ' Also reached after an error reply when exceptions are off. That reply has no success
        ' element, so the result stays False.
        fbmlRefreshImgSrc = False

        If GetXMLData(lcl_ResponseData, "fbml_refreshImgSrc_response") = "1" Then

            fbmlRefreshImgSrc = True

        End If

    End Function

    ''' <summary>
    ''' Same flow as fbmlRefreshImgSrc, but for a cached reference URL.
    ''' </summary>
    Public Function fbmlRefreshRefUrl(ByVal URL As String) As Boolean

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("url", URL)

        lcl_ResponseData = callRemoteMethod("facebook.fbml.refreshRefUrl", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

        End If

        fbmlRefreshRefUrl = False

        If GetXMLData(lcl_ResponseData, "fbml_refreshRefUrl_response") = "1" Then

            fbmlRefreshRefUrl = True

        End If

    End Function

    ''' <summary>
    ''' Sets the FBML for a reference handle. FBML is passed ByRef but is only read, never changed.
    ''' </summary>
    Public Function fbmlSetRefHandle(ByVal Handle As String, ByRef FBML As String) As Boolean

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("handle", Handle)
        lcl_Parameters.Add("fbml", FBML)

        lcl_ResponseData = callRemoteMethod("facebook.fbml.setRefHandle", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

        End If

        fbmlSetRefHandle = False

        ' True only when the reply element holds 1; an error reply with exceptions off lacks that
        ' element and leaves False.
        If GetXMLData(lcl_ResponseData, "fbml_setRefHandle_response") = "1" Then

            fbmlSetRefHandle = True

        End If

    End Function

    ''' <summary>
    ''' Publishes a story. The title is always sent, the body only when non-empty, and up to four
    ''' feed images through ProcessImages. Returns True only when the reply element holds 1.
    ''' </summary>
    Public Function feedPublishStoryToUser(ByVal Title As String, ByVal Body As String, ByRef FeedItems() As FeedItem) As Boolean

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("title", Title)
        If Body <> "" Then lcl_Parameters.Add("body", Body)
        ' A Nothing array sends no image fields at all.
        If FeedItems IsNot Nothing Then ProcessImages(lcl_Parameters, FeedItems)

        lcl_ResponseData = callRemoteMethod("facebook.feed.publishStoryToUser", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

        End If

        ' An error reply with exceptions off has no such element, so this branch sets False.
        If GetXMLData(lcl_ResponseData, "feed_publishStoryToUser_response") = "1" Then

            feedPublishStoryToUser = True

        Else

            feedPublishStoryToUser = False

        End If

    End Function

    ''' <summary>
    ''' Shortcut with no body; the main overload leaves the empty body out of the request.
    ''' </summary>
    Public Function feedPublishStoryToUser(ByVal Title As String, ByRef FeedItems() As FeedItem) As Boolean

        feedPublishStoryToUser = feedPublishStoryToUser(Title, "", FeedItems)

    End Function

    ''' <summary>
    ''' Same shape as feedPublishStoryToUser, calling publishActionOfUser instead.
    ''' </summary>
    Public Function feedPublishActionOfUser(ByVal Title As String, ByVal Body As String, ByRef FeedItems() As FeedItem) As Boolean

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("title", Title)
        If Body <> "" Then lcl_Parameters.Add("body", Body)
        If FeedItems IsNot Nothing Then ProcessImages(lcl_Parameters, FeedItems)

        lcl_ResponseData = callRemoteMethod("facebook.feed.publishActionOfUser", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

        End If

        If GetXMLData(lcl_ResponseData, "feed_publishActionOfUser_response") = "1" Then

            feedPublishActionOfUser = True

        Else

            feedPublishActionOfUser = False

        End If

    End Function

    ''' <summary>
    ''' Shortcut with no body, delegating to the overload above.
    ''' </summary>
    Public Function feedPublishActionOfUser(ByVal Title As String, ByRef FeedItems() As FeedItem) As Boolean

        feedPublishActionOfUser = feedPublishActionOfUser(Title, "", FeedItems)

    End Function

    ''' <summary>
    ''' Publishes a templatized story. Only title_template is always sent; actor, body template,
    ''' general body, images and target IDs are each sent only when given.
    ''' </summary>
    Public Function feedPublishTemplatizedAction(ByVal PageActorID As String, ByVal TitleTemplate As String, ByVal BodyTemplate As String, ByVal BodyGeneral As String, ByRef FeedItems() As FeedItem, ByRef TargetIDs() As String) As Boolean

        Dim lcl_ResponseData As String
        Dim lcl_TargetIDs As String = ""
        Dim lcl_Parameters As NameValueCollection
        Dim lcl_Counter As Integer


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("title_template", TitleTemplate)
        If PageActorID <> "" Then lcl_Parameters.Add("page_actor_id", PageActorID)
        If BodyTemplate <> "" Then lcl_Parameters.Add("body_template", BodyTemplate)
        If BodyGeneral <> "" Then lcl_Parameters.Add("body_general", BodyGeneral)


        'Process the image data, if any...
        If FeedItems IsNot Nothing Then ProcessImages(lcl_Parameters, FeedItems)

        ' Target IDs become one comma list. Blank entries are skipped, and an array holding only
        ' blanks sends no target_ids field.
        If TargetIDs IsNot Nothing Then

            'Create a CSV string out of the provided IDs, if any...
            For lcl_Counter = 0 To TargetIDs.Length - 1

                If TargetIDs(lcl_Counter) <> "" Then

                    ' Each kept ID is followed by a comma, so {"12", "", "34"} builds "12,34,".
                    lcl_TargetIDs = lcl_TargetIDs & TargetIDs(lcl_Counter) & ","

                End If

            Next

            'If any data was created in the previous loop, remove the trailing comma.
            If Len(lcl_TargetIDs) > 1 Then

                ' Drops the final comma: "12,34," becomes "12,34". The shortest possible list is a
                ' one-character ID plus its comma, two characters, which the test > 1 still
                ' catches.
                lcl_TargetIDs = Mid(lcl_TargetIDs, 1, Len(lcl_TargetIDs) - 1)

            End If

            If lcl_TargetIDs <> "" Then lcl_Parameters.Add("target_ids", lcl_TargetIDs)


        End If

        ' With no target IDs and no images, only title_template and the standard fields are sent.
        lcl_ResponseData = callRemoteMethod("facebook.feed.publishTemplatizedAction", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

        End If

        If GetXMLData(lcl_ResponseData, "feed_publishTemplatizedAction_response") = "1" Then

            feedPublishTemplatizedAction = True

        Else

            feedPublishTemplatizedAction = False

        End If

    End Function

    ''' <summary>
    ''' The overloads below fill blanks for the general body, the images or the target IDs. Their
    ''' first String argument is passed on as the page actor ID.
    ''' </summary>
    Public Function feedPublishTemplatizedAction(ByVal Actor As String, ByVal TitleTemplate As String, ByVal BodyTemplate As String, ByRef FeedItems() As FeedItem, ByRef TargetIDs() As String) As Boolean

        feedPublishTemplatizedAction = feedPublishTemplatizedAction(Actor, TitleTemplate, BodyTemplate, "", FeedItems, TargetIDs)

    End Function
    Public Function feedPublishTemplatizedAction(ByVal Actor As String, ByVal TitleTemplate As String, ByVal BodyTemplate As String, ByRef FeedItems() As FeedItem) As Boolean

        ' Nothing for the target IDs skips the comma list entirely.
        feedPublishTemplatizedAction = feedPublishTemplatizedAction(Actor, TitleTemplate, BodyTemplate, "", FeedItems, Nothing)

    End Function

    Public Function feedPublishTemplatizedAction(ByVal Actor As String, ByVal TitleTemplate As String, ByVal BodyTemplate As String, ByRef TargetIDs() As String) As Boolean

        ' Nothing for the feed items means no image fields are sent.
        feedPublishTemplatizedAction = feedPublishTemplatizedAction(Actor, TitleTemplate, BodyTemplate, "", Nothing, TargetIDs)

    End Function

    Public Function feedPublishTemplatizedAction(ByVal TitleTemplate As String, ByVal BodyTemplate As String, ByRef FeedItems() As FeedItem, ByRef TargetIDs() As String) As Boolean

        ' An empty actor keeps page_actor_id out of the request.
        feedPublishTemplatizedAction = feedPublishTemplatizedAction("", TitleTemplate, BodyTemplate, "", FeedItems, TargetIDs)

    End Function

    Public Function feedPublishTemplatizedAction(ByVal TitleTemplate As String, ByVal BodyTemplate As String, ByRef FeedItems() As FeedItem) As Boolean

        feedPublishTemplatizedAction = feedPublishTemplatizedAction("", TitleTemplate, BodyTemplate, "", FeedItems, Nothing)

    End Function

    ''' <summary>
    ''' Resolves to the four-argument overload that takes an actor, so the actor is empty and
    ''' page_actor_id is not sent.
    ''' </summary>
    Public Function feedPublishTemplatizedAction(ByVal TitleTemplate As String, ByVal BodyTemplate As String, ByRef TargetIDs() As String) As Boolean

        feedPublishTemplatizedAction = feedPublishTemplatizedAction("", TitleTemplate, BodyTemplate, TargetIDs)

    End Function

    ''' <summary>
    ''' Returns the raw reply text without parsing, so the caller reads the result rows itself. With
    ''' exceptions off, an error reply is returned just as it arrived.
    ''' </summary>
    Public Function fqlQuery(ByVal QueryString As String) As String

        'Executes an FQL query.  This is an undocumented feature of the Facebook API.

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then fqlQuery = False : Exit Function

        lcl_Parameters = New NameValueCollection
        ' The query text is sent as one field, exactly as the caller wrote it.
        lcl_Parameters.Add("query", QueryString)

        lcl_ResponseData = callRemoteMethod("facebook.fql.query", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

        End If

        fqlQuery = lcl_ResponseData

    End Function

    ''' <summary>
    ''' Lists the current user's events, sending the stored user ID. The count comes from
    ''' ProcessEvents; an exception while parsing yields 0.
    ''' </summary>
    Public Function eventsGet(ByRef Events() As FacebookEvent) As Integer

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        ' Uses the ID stored at login or restore, not one supplied by the caller.
        lcl_Parameters.Add("uid", m_UID)

        lcl_ResponseData = callRemoteMethod("facebook.events.get", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            ' Error reply with exceptions off: returns 0 before any parsing.
            eventsGet = 0

            Exit Function

        End If

        Try

            eventsGet = ProcessEvents(lcl_ResponseData, Events)

        Catch lcl_Exception As Exception

            eventsGet = 0

        End Try

    End Function

    ''' <summary>
    ''' Fetches one event by ID. Returns True only when exactly one event is parsed; zero or several
    ''' leave FBEvent unchanged and return False.
    ''' </summary>
    Public Function eventsGet(ByVal EID As String, ByRef FBEvent As FacebookEvent) As Boolean

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As NameValueCollection
        Dim lcl_Events() As FacebookEvent
        Dim lcl_Count As Integer


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("eids", EID)

        lcl_ResponseData = callRemoteMethod("facebook.events.get", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            eventsGet = False
            Exit Function

        End If

        ' Starting size only; ProcessEvents re-dimensions the array to the number of events it
        ' finds.
        ReDim lcl_Events(0)

        Try

            lcl_Count = ProcessEvents(lcl_ResponseData, lcl_Events)

        Catch lcl_Exception As Exception

            eventsGet = False
            Exit Function

        End Try

        ' A reply with several events, or none, counts as failure for this single-event overload.
        If lcl_Count = 1 Then

            FBEvent = lcl_Events(0)

        Else

            eventsGet = False
            Exit Function

        End If

        eventsGet = True

    End Function

    ''' <summary>
    ''' Fetches several events by ID. An empty ID array returns 0 without sending a request.
    ''' </summary>
    Public Function eventsGet(ByRef EventIDs() As String, ByRef Events() As FacebookEvent) As Integer

        Dim lcl_ResponseData As String
        Dim lcl_EIDs As String = ""
        Dim lcl_Parameters As NameValueCollection
        Dim lcl_Counter As Integer
        Dim lcl_Count As Integer


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        If EventIDs.Length = 0 Then Exit Function

        ' Joins the IDs with commas and no trailing comma, so {"1","2","3"} gives "1,2,3". Blank
        ' entries are kept as empty slots between commas.
        For lcl_Counter = 0 To EventIDs.Length - 1

            If lcl_Counter > 0 Then lcl_EIDs = lcl_EIDs & ","
            lcl_EIDs = lcl_EIDs & EventIDs(lcl_Counter)

        Next

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("eids", lcl_EIDs)

        lcl_ResponseData = callRemoteMethod("facebook.events.get", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            eventsGet = 0
            Exit Function

        End If

        Try

            lcl_Count = ProcessEvents(lcl_ResponseData, Events)

        Catch lcl_Exception As Exception

            eventsGet = 0
            Exit Function

        End Try

        eventsGet = lcl_Count

    End Function

    ''' <summary>
    ''' Events in a time range. Both bounds go out as UTC seconds since the epoch through
    ''' EncodeFacebookTimestamp.
    ''' </summary>
    Public Function eventsGet(ByVal StartBound As DateTime, ByVal EndBound As DateTime, ByRef Events() As FacebookEvent) As Integer

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("start_date", EncodeFacebookTimestamp(StartBound))
        lcl_Parameters.Add("end_date", EncodeFacebookTimestamp(EndBound))

        lcl_ResponseData = callRemoteMethod("facebook.events.get", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            eventsGet = 0
            Exit Function

        End If

        Try

            eventsGet = ProcessEvents(lcl_ResponseData, Events)

        Catch lcl_Exception As Exception

            eventsGet = 0

        End Try

    End Function

    ''' <summary>
    ''' Events filtered by the user's reply status. NotSpecified maps to an empty rsvp_status value,
    ''' which is still sent. ProcessEvents copies the requested status into each event it returns.
    ''' </summary>
    Public Function eventsGet(ByVal RSVPStatus As RSVPStatus, ByRef Events() As FacebookEvent) As Integer

        Dim lcl_ResponseData As String
        Dim lcl_RSVPStatus As String = ""
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        Select Case RSVPStatus

            Case FacebookRestClient.RSVPStatus.Attending

                lcl_RSVPStatus = "attending"

            Case FacebookRestClient.RSVPStatus.Declined

                lcl_RSVPStatus = "declined"

            Case FacebookRestClient.RSVPStatus.NotReplied

                lcl_RSVPStatus = "not_replied"

            Case FacebookRestClient.RSVPStatus.Unsure

                lcl_RSVPStatus = "unsure"

        End Select

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("rsvp_status", lcl_RSVPStatus)

        lcl_ResponseData = callRemoteMethod("facebook.events.get", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            eventsGet = 0
            Exit Function

        End If

        Try

            ' The status argument is passed through so each parsed event records the filter it was
            ' fetched with.
            eventsGet = ProcessEvents(lcl_ResponseData, Events, RSVPStatus)

        Catch lcl_Exception As Exception

            eventsGet = 0

        End Try

    End Function

    ''' <summary>
    ''' Lists an event's members in four passes, one per reply section, in the order attending,
    ''' unsure, declined and not replied. The result array is rebuilt from scratch and its length is
    ''' returned.
    ''' </summary>
    Public Function eventsGetMembers(ByVal EventID As String, ByRef EventMembers() As EventMembership) As Integer

        Dim lcl_ResponseData As String
        Dim lcl_Attending As String
        Dim lcl_Unsure As String
        Dim lcl_Declined As String
        Dim lcl_NotReplied As String
        Dim lcl_Parameters As New NameValueCollection
        Dim lcl_Counter As Integer
        Dim lcl_UID As String
        Dim lcl_Attendee As EventMembership
        Dim lcl_Unsurely As EventMembership
        Dim lcl_Hater As EventMembership
        Dim lcl_NonResponder As EventMembership


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters.Add("eid", EventID)

        lcl_ResponseData = callRemoteMethod("facebook.events.getMembers", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            eventsGetMembers = 0
            Exit Function

        End If

        ' Each section's inner text is cut out first, so the uid lookups below only see IDs from
        ' that one section.
        lcl_Attending = GetXMLData(lcl_ResponseData, "attending")
        lcl_Unsure = GetXMLData(lcl_ResponseData, "unsure")
        lcl_Declined = GetXMLData(lcl_ResponseData, "declined")
        lcl_NotReplied = GetXMLData(lcl_ResponseData, "not_replied")

        ' An empty array with upper bound -1, so a reply with no members returns a zero-length
        ' array rather than Nothing.
        ReDim EventMembers(-1)

        lcl_Counter = 0

        ' Reads the first uid. Inside the loop the next uid is fetched before the current one is
        ' stored.
        lcl_UID = GetXMLData(lcl_Attending, "uid")

        Do Until lcl_UID = ""

            lcl_Attendee = New EventMembership
            lcl_Attendee.UserID = lcl_UID
            lcl_Attendee.RSVPStatus = FacebookRestClient.RSVPStatus.Attending
            lcl_Counter += 1
            ' The counter equals the number of uids already read, so it skips exactly those; after
            ' the first uid it is 1 and fetches the second.
            lcl_UID = GetXMLData(lcl_Attending, "uid", lcl_Counter)
            ' Grows the array by one and keeps earlier entries; EventMembers.Length - 1 + 1 is the
            ' new upper bound.
            ReDim Preserve EventMembers(EventMembers.Length - 1 + 1)
            EventMembers(EventMembers.Length - 1) = lcl_Attendee

        Loop

        ' The counter restarts at 0 because skip counts are relative to this section's text, not
        ' to the whole reply.
        lcl_Counter = 0

        lcl_UID = GetXMLData(lcl_Unsure, "uid")

        Do Until lcl_UID = ""

            lcl_Unsurely = New EventMembership
            lcl_Unsurely.UserID = lcl_UID
            lcl_Unsurely.RSVPStatus = FacebookRestClient.RSVPStatus.Unsure
            lcl_Counter += 1
            lcl_UID = GetXMLData(lcl_Unsure, "uid", lcl_Counter)
            ReDim Preserve EventMembers(EventMembers.Length - 1 + 1)
            EventMembers(EventMembers.Length - 1) = lcl_Unsurely

        Loop

        ' Same pass again for declined members, with its own counter from 0.
        lcl_Counter = 0

        lcl_UID = GetXMLData(lcl_Declined, "uid")

        Do Until lcl_UID = ""

            lcl_Hater = New EventMembership
            lcl_Hater.UserID = lcl_UID
            lcl_Hater.RSVPStatus = FacebookRestClient.RSVPStatus.Declined
            lcl_Counter += 1
            lcl_UID = GetXMLData(lcl_Declined, "uid", lcl_Counter)
            ReDim Preserve EventMembers(EventMembers.Length - 1 + 1)
            EventMembers(EventMembers.Length - 1) = lcl_Hater

        Loop

        ' Last pass, for members who have not replied.
        lcl_Counter = 0

        lcl_UID = GetXMLData(lcl_NotReplied, "uid")

        Do Until lcl_UID = ""

            lcl_NonResponder = New EventMembership
            lcl_NonResponder.UserID = lcl_UID
            lcl_NonResponder.RSVPStatus = FacebookRestClient.RSVPStatus.NotReplied
            lcl_Counter += 1
            lcl_UID = GetXMLData(lcl_NotReplied, "uid", lcl_Counter)
            ReDim Preserve EventMembers(EventMembers.Length - 1 + 1)
            EventMembers(EventMembers.Length - 1) = lcl_NonResponder

        Loop

        ' Sum of all four passes; a user listed in two sections would be counted twice.
        eventsGetMembers = EventMembers.Length

    End Function

    ''' <summary>
    ''' Lists the current user's friend IDs and returns how many were found.
    ''' </summary>
    Public Function friendsGet(ByRef FriendsList() As String) As Integer

        Dim lcl_ResponseData As String
        Dim lcl_Counter As Integer
        Dim lcl_OneFriend As String


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_ResponseData = callRemoteMethod("facebook.friends.get")

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            friendsGet = 0
            Exit Function

        End If

        ' With no friends the array still holds one Nothing entry while the result is 0, so
        ' callers should use the return value as the count.
        ReDim FriendsList(0)
        lcl_OneFriend = GetXMLData(lcl_ResponseData, "uid", 0)

        Do Until lcl_OneFriend = ""

            ' The upper bound equals the index being written, so the array always holds exactly
            ' the IDs read so far. Example: uids 10 and 20 give {"10","20"} and a result of 2.
            ReDim Preserve FriendsList(lcl_Counter)
            FriendsList(lcl_Counter) = lcl_OneFriend
            lcl_Counter = lcl_Counter + 1
            ' The counter doubles as the skip count; the loop ends when a lookup past the last uid
            ' comes back empty.
            lcl_OneFriend = GetXMLData(lcl_ResponseData, "uid", lcl_Counter)

        Loop

        friendsGet = lcl_Counter

    End Function

    ''' <summary>
    ''' Same parsing as friendsGet, for the getAppUsers call.
    ''' </summary>
    Public Function friendsGetAppUsers(ByRef FriendsList() As String) As Integer

        'Documentation for this function is missing from the official developer website.

        Dim lcl_ResponseData As String
        Dim lcl_Counter As Integer
        Dim lcl_OneFriend As String


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_ResponseData = callRemoteMethod("facebook.friends.getAppUsers")

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            friendsGetAppUsers = 0
            Exit Function

        End If

        ' One Nothing slot when the reply lists no users; the return value is the real count.
        ReDim FriendsList(0)
        lcl_OneFriend = GetXMLData(lcl_ResponseData, "uid", 0)

        Do Until lcl_OneFriend = ""

            ReDim Preserve FriendsList(lcl_Counter)
            FriendsList(lcl_Counter) = lcl_OneFriend
            lcl_Counter = lcl_Counter + 1
            lcl_OneFriend = GetXMLData(lcl_ResponseData, "uid", lcl_Counter)

        Loop

        friendsGetAppUsers = lcl_Counter

    End Function

    ''' <summary>
    ''' Checks one pair by wrapping each ID in a one-element array and calling the list overload.
    ''' Returns False unless the first returned relation says the two are friends.
    ''' </summary>
    Public Function friendsAreFriends(ByVal UserID1 As String, ByVal UserID2 As String) As Boolean

        Dim lcl_FriendRelations() As FriendRelation
        Dim lcl_RequestList1(0) As String
        Dim lcl_RequestList2(0) As String


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_RequestList1(0) = UserID1
        lcl_RequestList2(0) = UserID2

        ' Sized so index 0 can be read; the list overload re-dimensions it anyway.
        ReDim lcl_FriendRelations(0)

        If friendsAreFriends(lcl_RequestList1, lcl_RequestList2, lcl_FriendRelations) > 0 Then

            If lcl_FriendRelations(0).AreFriends = True Then

                friendsAreFriends = True
                Exit Function

            End If

        End If

        friendsAreFriends = False

    End Function

    ''' <summary>
    ''' Checks pairs: element i of UserList1 is compared with element i of UserList2. Lists of
    ''' different lengths return 0 without a request.
    ''' </summary>
    Public Function friendsAreFriends(ByRef UserList1() As String, ByRef UserList2() As String, ByRef UserRelations() As FriendRelation) As Integer

        Dim lcl_ResponseData As String
        Dim lcl_UID1 As String = ""
        Dim lcl_UID2 As String = ""
        Dim lcl_OneRelation As String
        Dim lcl_Counter As Integer
        Dim lcl_RelationCount As Integer
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        If UserList1.Length <> UserList2.Length Then
            friendsAreFriends = 0
            Exit Function
        End If

        ' Both lists become comma strings in the same order, so {"1","2"} and {"3","4"} check the
        ' pairs 1-3 and 2-4.
        For lcl_Counter = 0 To UserList1.Length - 1

            If lcl_Counter > 0 Then lcl_UID1 = lcl_UID1 & ","
            lcl_UID1 = lcl_UID1 & UserList1(lcl_Counter)

        Next

        For lcl_Counter = 0 To UserList2.Length - 1

            If lcl_Counter > 0 Then lcl_UID2 = lcl_UID2 & ","
            lcl_UID2 = lcl_UID2 & UserList2(lcl_Counter)

        Next

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("uids1", lcl_UID1)
        lcl_Parameters.Add("uids2", lcl_UID2)

        lcl_ResponseData = callRemoteMethod("facebook.friends.areFriends", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            friendsAreFriends = 0
            Exit Function

        End If

        ' Same one-slot start as friendsGet; callers should rely on the returned count.
        ReDim UserRelations(0)
        lcl_OneRelation = GetXMLData(lcl_ResponseData, "friend_info", 0)

        Do Until lcl_OneRelation = ""

            ReDim Preserve UserRelations(lcl_RelationCount)
            ' Both IDs are read back from the reply rather than copied from the input lists.
            UserRelations(lcl_RelationCount).UserID1 = GetXMLData(lcl_OneRelation, "uid1", 0)
            UserRelations(lcl_RelationCount).UserID2 = GetXMLData(lcl_OneRelation, "uid2", 0)

            ' Only the text 1 means friends; anything else leaves the Boolean default False in the
            ' new array slot.
            If GetXMLData(lcl_OneRelation, "are_friends", 0) = "1" Then

                UserRelations(lcl_RelationCount).AreFriends = True

            End If

            lcl_RelationCount = lcl_RelationCount + 1
            lcl_OneRelation = GetXMLData(lcl_ResponseData, "friend_info", lcl_RelationCount)

        Loop

        friendsAreFriends = lcl_RelationCount

    End Function

    ''' <summary>
    ''' The overloads below fill in empty strings. Empty fields are left out of the request, so each
    ''' overload sends only the parts it was given.
    ''' </summary>
    Public Function profileSetFBML(ByVal FBML As String) As Boolean

        profileSetFBML = profileSetFBML("", FBML, "", "")

    End Function

    Public Function profileSetFBML(ByVal FBML As String, ByVal ProfileActionsFBML As String) As Boolean

        profileSetFBML = profileSetFBML("", FBML, ProfileActionsFBML, "")

    End Function

    Public Function profileSetMobileFBML(ByVal MobileFBML As String) As Boolean

        profileSetMobileFBML = profileSetFBML("", "", "", MobileFBML)

    End Function

    Public Function profileSetMobileFBML(ByVal UserID As String, ByVal MobileFBML As String) As Boolean

        profileSetMobileFBML = profileSetFBML(UserID, "", "", MobileFBML)

    End Function

    ''' <summary>
    ''' Sets one or more FBML areas of a profile; an empty user ID leaves uid out. Returns True only
    ''' when the reply element holds 1.
    ''' </summary>
    Public Function profileSetFBML(ByVal UserID As String, ByVal ProfileFBML As String, ByVal ProfileActionsFBML As String, ByVal MobileFBML As String) As Boolean

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        If UserID <> "" Then lcl_Parameters.Add("uid", UserID)
        If ProfileFBML <> "" Then lcl_Parameters.Add("profile", ProfileFBML)
        If ProfileActionsFBML <> "" Then lcl_Parameters.Add("profile_action", ProfileActionsFBML)
        If MobileFBML <> "" Then lcl_Parameters.Add("mobile_fbml", MobileFBML)

        lcl_ResponseData = callRemoteMethod("facebook.profile.setFBML", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            ' Exceptions are off here; the caller sees False with ErrorReturned True.
            profileSetFBML = False

        Else

            If GetXMLData(lcl_ResponseData, "profile_setFBML_response") = "1" Then

                profileSetFBML = True

            Else

                profileSetFBML = False

            End If

        End If

    End Function

    Public Function profileGetFBML() As String

        'Returns the FBML contained in the current user's profile box.  An optional UserID
        'parameter can be passed in if data for a different user is required.

        profileGetFBML = profileGetFBML("")

    End Function

    ''' <summary>
    ''' Returns the inner text of the response element exactly as sent. An element that is empty or
    ''' self-closing gives an empty string.
    ''' </summary>
    Public Function profileGetFBML(ByVal UserID As String) As String

        'Returns the FBML contained in a profile box.  An optional UserID parameter can be passed in if data for
        'a different user is required.

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then profileGetFBML = 0 : Exit Function

        lcl_Parameters = New NameValueCollection
        ' Without a user ID, uid is left out of the request.
        If UserID <> "" Then lcl_Parameters.Add("uid", UserID)

        lcl_ResponseData = callRemoteMethod("facebook.profile.getFBML", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            profileGetFBML = ""
            Exit Function

        End If

        Try

            profileGetFBML = GetXMLData(lcl_ResponseData, "profile_getFBML_response")

        Catch lcl_Exception As Exception

            profileGetFBML = "" 'this usually returns null, so the FBML must not exist!

        End Try

    End Function

    ''' <summary>
    ''' Groups of the current user, sending the stored user ID.
    ''' </summary>
    Public Function groupsGet(ByRef Groups() As FacebookGroup) As Integer

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("uid", m_UID)

        lcl_ResponseData = callRemoteMethod("facebook.groups.get", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            groupsGet = 0
            Exit Function

        End If

        Try

            ' The count comes from ProcessGroups; an exception while parsing yields 0.
            groupsGet = ProcessGroups(lcl_ResponseData, Groups)

        Catch lcl_Exception As Exception

            groupsGet = 0

        End Try

    End Function

    ''' <summary>
    ''' Groups of the given user, with the same parsing as the overload above.
    ''' </summary>
    Public Function groupsGet(ByVal UserID As String, ByRef Groups() As FacebookGroup) As Integer

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("uid", UserID)

        lcl_ResponseData = callRemoteMethod("facebook.groups.get", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            groupsGet = 0
            Exit Function

        End If

        Try

            groupsGet = ProcessGroups(lcl_ResponseData, Groups)

        Catch lcl_Exception As Exception

            groupsGet = 0

        End Try

    End Function

    ''' <summary>
    ''' One group by ID. Returns True only when exactly one group is parsed; otherwise Group is left
    ''' unchanged.
    ''' </summary>
    Public Function groupsGet(ByVal GroupID As String, ByRef Group As FacebookGroup) As Boolean

        Dim lcl_ResponseData As String
        Dim lcl_Groups() As FacebookGroup
        Dim lcl_Parameters As NameValueCollection
        Dim lcl_Count As Integer


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("gids", GroupID)

        lcl_ResponseData = callRemoteMethod("facebook.groups.get", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            groupsGet = False
            Exit Function

        End If

        ' Starting size only; ProcessGroups re-dimensions it to the parsed count.
        ReDim lcl_Groups(0)

        Try

            lcl_Count = ProcessGroups(lcl_ResponseData, lcl_Groups)

        Catch lcl_Exception As Exception

            groupsGet = False
            Exit Function

        End Try

        If lcl_Count = 1 Then

            Group = lcl_Groups(0)

        Else

            groupsGet = False
            Exit Function

        End If

        groupsGet = True

    End Function

    ''' <summary>
    ''' Several groups by ID. Unlike eventsGet, an empty array is not checked first, so it sends an
    ''' empty gids value.
    ''' </summary>
    Public Function groupsGet(ByVal GroupIDs() As String, ByRef Groups() As FacebookGroup) As Integer

        Dim lcl_ResponseData As String
        Dim lcl_GroupIDs As String = ""
        Dim lcl_Parameters As NameValueCollection
        Dim lcl_Counter As Integer
        Dim lcl_Count As Integer


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        ' Comma join without a trailing comma, as in eventsGet.
        For lcl_Counter = 0 To GroupIDs.Length - 1

            If lcl_Counter > 0 Then lcl_GroupIDs = lcl_GroupIDs & ","
            lcl_GroupIDs = lcl_GroupIDs & GroupIDs(lcl_Counter)

        Next

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("gids", lcl_GroupIDs)

        lcl_ResponseData = callRemoteMethod("facebook.groups.get", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            groupsGet = 0
            Exit Function

        End If

        Try

            lcl_Count = ProcessGroups(lcl_ResponseData, Groups)

        Catch lcl_Exception As Exception

            groupsGet = 0
            Exit Function

        End Try

        groupsGet = lcl_Count

    End Function

    ''' <summary>
    ''' Group roles come from four sections read in the order members, officers, admins and not
    ''' replied. A user listed in more than one section appears once for each of them.
    ''' </summary>
    Public Function groupGetMembers(ByVal GroupID As String, ByRef GroupMembers() As GroupMembership) As Integer

        Dim lcl_ResponseData As String
        Dim lcl_Members As String
        Dim lcl_Admins As String
        Dim lcl_Officers As String
        Dim lcl_NotReplied As String
        Dim lcl_Parameters As New NameValueCollection
        Dim lcl_Counter As Integer
        Dim lcl_UID As String
        Dim lcl_Member As GroupMembership
        Dim lcl_Officer As GroupMembership
        Dim lcl_Admin As GroupMembership
        Dim lcl_NonResponder As GroupMembership


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters.Add("gid", GroupID)

        lcl_ResponseData = callRemoteMethod("facebook.group.getMembers", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            groupGetMembers = 0
            Exit Function

        End If

        ' Each section's inner text is taken out first so the uid lookups stay inside one role.
        lcl_Members = GetXMLData(lcl_ResponseData, "members")
        lcl_Admins = GetXMLData(lcl_ResponseData, "admins")
        lcl_Officers = GetXMLData(lcl_ResponseData, "officers")
        lcl_NotReplied = GetXMLData(lcl_ResponseData, "not_replied")

        ' Zero-length start, so the returned length is exactly the number of entries added.
        ReDim GroupMembers(-1)

        'Get all the group's members...
        lcl_Counter = 0

        ' First member uid; the loop fetches the next one before storing the current one, as in
        ' eventsGetMembers.
        lcl_UID = GetXMLData(lcl_Members, "uid")

        Do Until lcl_UID = ""

            lcl_Member = New GroupMembership
            lcl_Member.UserID = lcl_UID
            lcl_Member.MembershipType = MembershipType.Member
            lcl_Counter += 1
            lcl_UID = GetXMLData(lcl_Members, "uid", lcl_Counter)
            ReDim Preserve GroupMembers(GroupMembers.Length - 1 + 1)
            GroupMembers(GroupMembers.Length - 1) = lcl_Member

        Loop

        'Get all the group's officers...
        lcl_Counter = 0

        ' Officers are appended after members, with skip counts relative to the officers section.
        lcl_UID = GetXMLData(lcl_Officers, "uid")

        Do Until lcl_UID = ""

            lcl_Officer = New GroupMembership
            lcl_Officer.UserID = lcl_UID
            lcl_Officer.MembershipType = MembershipType.Officer
            lcl_Counter += 1
            lcl_UID = GetXMLData(lcl_Officers, "uid", lcl_Counter)
            ReDim Preserve GroupMembers(GroupMembers.Length - 1 + 1)
            GroupMembers(GroupMembers.Length - 1) = lcl_Officer

        Loop

        'Get all the group's admins...
        lcl_Counter = 0

        ' Admins follow the officers in the same array.
        lcl_UID = GetXMLData(lcl_Admins, "uid")

        Do Until lcl_UID = ""

            lcl_Admin = New GroupMembership
            lcl_Admin.UserID = lcl_UID
            lcl_Admin.MembershipType = MembershipType.Admin
            lcl_Counter += 1
            lcl_UID = GetXMLData(lcl_Admins, "uid", lcl_Counter)
            ReDim Preserve GroupMembers(GroupMembers.Length - 1 + 1)
            GroupMembers(GroupMembers.Length - 1) = lcl_Admin

        Loop

        'Get all the group's non-responders...
        lcl_Counter = 0

        ' Members who have not replied come last.
        lcl_UID = GetXMLData(lcl_NotReplied, "uid")

        Do Until lcl_UID = ""

            lcl_NonResponder = New GroupMembership
            lcl_NonResponder.UserID = lcl_UID
            lcl_NonResponder.MembershipType = MembershipType.NotReplied
            lcl_Counter += 1
            lcl_UID = GetXMLData(lcl_NotReplied, "uid", lcl_Counter)
            ReDim Preserve GroupMembers(GroupMembers.Length - 1 + 1)
            GroupMembers(GroupMembers.Length - 1) = lcl_NonResponder

        Loop

        ' Total over all four sections.
        groupGetMembers = GroupMembers.Length

    End Function

    ''' <summary>
    ''' Fills notification counts and invite lists. The caller's structure is replaced with a new
    ''' one before the request, so its earlier contents are lost whatever the outcome.
    ''' </summary>
    Public Function notificationsGet(ByRef Statistics As Statistics) As Boolean

        Dim lcl_ResponseData As String
        Dim lcl_Counter As Integer
        Dim lcl_Counter2 As Integer
        Dim lcl_Counter3 As Integer
        Dim lcl_Messages As String
        Dim lcl_Pokes As String
        Dim lcl_FriendRequests As String
        Dim lcl_GroupInvites As String
        Dim lcl_EventInvites As String
        Dim lcl_FriendRequest As String
        Dim lcl_GroupInvite As String
        Dim lcl_EventInvite As String


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        Statistics = New Statistics

        lcl_ResponseData = callRemoteMethod("facebook.notifications.get")

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            notificationsGet = False
            Exit Function

        End If

        ' Counts and times are read only when their section is present; a missing section leaves
        ' zero and the default date.
        lcl_Messages = GetXMLData(lcl_ResponseData, "messages")

        If lcl_Messages <> "" Then

            Statistics.UnreadMessages = CInt(GetXMLData(lcl_Messages, "unread"))
            ' most_recent is seconds since the epoch, turned into local time by
            ' DecodeFacebookTimestamp.
            Statistics.LastMessageTime = DecodeFacebookTimestamp(GetXMLData(lcl_Messages, "most_recent"))

        End If

        lcl_Pokes = GetXMLData(lcl_ResponseData, "pokes")

        If lcl_Pokes <> "" Then

            Statistics.UnreadPokes = CInt(GetXMLData(lcl_Pokes, "unread"))
            Statistics.LastPokeTime = DecodeFacebookTimestamp(GetXMLData(lcl_Pokes, "most_recent"))

        End If

        lcl_FriendRequests = GetXMLData(lcl_ResponseData, "friend_requests")
        ' Pre-sized to one slot, so with no requests the array holds a single Nothing entry. None
        ' and one request both give length 1 and are told apart by that entry.
        ReDim Statistics.FriendRequests(0)
        ' IDs are read from the whole reply by skip count, using the same loop shape as
        ' friendsGet.
        lcl_FriendRequest = GetXMLData(lcl_ResponseData, "uid", 0)

        Do Until lcl_FriendRequest = ""

            ReDim Preserve Statistics.FriendRequests(lcl_Counter2)
            Statistics.FriendRequests(lcl_Counter2) = lcl_FriendRequest
            lcl_Counter2 = lcl_Counter2 + 1
            lcl_FriendRequest = GetXMLData(lcl_ResponseData, "uid", lcl_Counter2)

        Loop

        lcl_GroupInvites = GetXMLData(lcl_ResponseData, "group_invites")
        ' Same one-slot start and skip-count loop, for group invitation IDs.
        ReDim Statistics.GroupInvites(0)
        lcl_GroupInvite = GetXMLData(lcl_ResponseData, "gid", 0)

        Do Until lcl_GroupInvite = ""

            ReDim Preserve Statistics.GroupInvites(lcl_Counter3)
            Statistics.GroupInvites(lcl_Counter3) = lcl_GroupInvite
            lcl_Counter3 = lcl_Counter3 + 1
            lcl_GroupInvite = GetXMLData(lcl_ResponseData, "gid", lcl_Counter3)

        Loop

        lcl_EventInvites = GetXMLData(lcl_ResponseData, "event_invites")
        ' Same again for event invitation IDs, with its own counter.
        ReDim Statistics.EventInvites(0)
        lcl_EventInvite = GetXMLData(lcl_ResponseData, "eid", 0)

        Do Until lcl_EventInvite = ""

            ReDim Preserve Statistics.EventInvites(lcl_Counter)
            Statistics.EventInvites(lcl_Counter) = lcl_EventInvite
            lcl_Counter = lcl_Counter + 1
            lcl_EventInvite = GetXMLData(lcl_ResponseData, "eid", lcl_Counter)

        Loop

        notificationsGet = True

    End Function

    ''' <summary>
    ''' Sends a notification to a list of user IDs. Returns how many IDs the server reports as sent
    ''' and puts them in ReceivedIDs.
    ''' </summary>
    Public Function notificationsSend(ByVal RecipientIDs() As String, ByVal Notification As String, ByRef ReceivedIDs() As String) As Integer

        Dim lcl_ResponseData As String
        Dim lcl_Counter As Integer
        Dim lcl_TempCounter As Integer
        Dim lcl_TempString As String
        Dim lcl_TempID As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_TempString = ""

        ' Blank IDs are dropped. to_ids is sent even when it ends up empty.
        If RecipientIDs IsNot Nothing Then

            'Create a CSV string out of the provided IDs, if any...
            For lcl_Counter = 0 To RecipientIDs.Length - 1

                ' Each non-blank ID gets a trailing comma; the last one is trimmed off after the
                ' loop.
                If RecipientIDs(lcl_Counter) <> "" Then lcl_TempString = lcl_TempString & RecipientIDs(lcl_Counter) & ","

            Next

            'If any data was created in the previous loop, remove the trailing comma.
            If Len(lcl_TempString) > 1 Then lcl_TempString = Mid(lcl_TempString, 1, Len(lcl_TempString) - 1)

        End If

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("to_ids", lcl_TempString)
        lcl_Parameters.Add("notification", Notification)

        lcl_ResponseData = callRemoteMethod("facebook.notifications.send", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

        End If

        ' The reply is one comma list. A comma is appended so that every ID, the last included,
        ' ends with one.
        lcl_TempString = GetXMLData(lcl_ResponseData, "notifications_send_response")
        If lcl_TempString <> "" Then lcl_TempString = lcl_TempString & ","

        ReDim ReceivedIDs(1)

        ' Splits at each comma: "11,22," yields "11", then "22", and stops when the text is empty,
        ' returning 2.
        Do Until InStr(lcl_TempString, ",") = 0 Or lcl_TempString = ""

            lcl_TempID = Mid(lcl_TempString, 1, InStr(lcl_TempString, ",") - 1)
            lcl_TempString = Mid(lcl_TempString, InStr(lcl_TempString, ",") + 1)
            ' The array grows to the index being written, so after the loop it holds exactly the
            ' IDs returned.
            ReDim Preserve ReceivedIDs(lcl_TempCounter)
            ReceivedIDs(lcl_TempCounter) = lcl_TempID
            lcl_TempCounter = lcl_TempCounter + 1

        Loop

        notificationsSend = lcl_TempCounter

    End Function

    ''' <summary>
    ''' E-mail variant of notificationsSend. More than 100 entries, counted before blanks are
    ''' removed, or both bodies empty return 0 without a request.
    ''' </summary>
    Public Function notificationsSendEMail(ByVal RecipientIDs() As String, ByVal Subject As String, ByVal BodyText As String, ByVal BodyFBML As String, ByRef ReceivedIDs() As String) As Integer

        Dim lcl_ResponseData As String
        Dim lcl_Counter As Integer
        Dim lcl_TempCounter As Integer
        Dim lcl_TempString As String
        Dim lcl_TempID As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        If RecipientIDs IsNot Nothing AndAlso RecipientIDs.Length > 100 Then

            notificationsSendEMail = 0
            Exit Function

        End If

        ' At least one of the two bodies must be non-empty before anything is sent.
        If BodyText = "" And BodyFBML = "" Then

            notificationsSendEMail = 0
            Exit Function

        End If

        lcl_TempString = ""

        If RecipientIDs IsNot Nothing Then

            'Create a CSV string out of the provided IDs, if any...
            For lcl_Counter = 0 To RecipientIDs.Length - 1

                ' Same comma list as notificationsSend: blanks skipped, trailing comma removed
                ' afterwards.
                If RecipientIDs(lcl_Counter) <> "" Then lcl_TempString = lcl_TempString & RecipientIDs(lcl_Counter) & ","

            Next

            'If any data was created in the previous loop, remove the trailing comma.
            If Len(lcl_TempString) > 1 Then lcl_TempString = Mid(lcl_TempString, 1, Len(lcl_TempString) - 1)

        End If

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("recipients", lcl_TempString)
        lcl_Parameters.Add("subject", Subject)
        ' Each body is sent only when non-empty; the check above guarantees at least one is sent.
        If BodyText <> "" Then lcl_Parameters.Add("body", BodyText)
        If BodyFBML <> "" Then lcl_Parameters.Add("fbml", BodyFBML)

        lcl_ResponseData = callRemoteMethod("facebook.notifications.sendEmail", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

        End If

        ' Same comma-splitting of the reply as in notificationsSend.
        lcl_TempString = GetXMLData(lcl_ResponseData, "notifications_sendEmail_response")
        If lcl_TempString <> "" Then lcl_TempString = lcl_TempString & ","

        ReDim ReceivedIDs(1)

        Do Until InStr(lcl_TempString, ",") = 0 Or lcl_TempString = ""

            lcl_TempID = Mid(lcl_TempString, 1, InStr(lcl_TempString, ",") - 1)
            lcl_TempString = Mid(lcl_TempString, InStr(lcl_TempString, ",") + 1)
            ReDim Preserve ReceivedIDs(lcl_TempCounter)
            ReceivedIDs(lcl_TempCounter) = lcl_TempID
            lcl_TempCounter = lcl_TempCounter + 1

        Loop

        notificationsSendEMail = lcl_TempCounter

    End Function

    ''' <summary>
    ''' Lists a user's albums, one PhotoAlbum per album element in the reply.
    ''' </summary>
    Public Function photosGetAlbums(ByVal UserID As String, ByRef Albums() As PhotoAlbum) As Integer

        Dim lcl_ResponseData As String
        Dim lcl_OneAlbum As String
        Dim lcl_Counter As Integer
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("uid", UserID)

        lcl_ResponseData = callRemoteMethod("facebook.photos.getAlbums", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            photosGetAlbums = 0
            Exit Function

        End If

        ' One Nothing slot when no album is found; the return value is the real count.
        ReDim Albums(0)
        lcl_OneAlbum = GetXMLData(lcl_ResponseData, "album", 0)

        Do Until lcl_OneAlbum = ""

            ReDim Preserve Albums(lcl_Counter)
            Albums(lcl_Counter) = New PhotoAlbum
            ' Each field is looked up inside this album's own text, so values from other albums
            ' cannot leak in.
            Albums(lcl_Counter).AlbumID = GetXMLData(lcl_OneAlbum, "aid", 0)
            Albums(lcl_Counter).CoverPhotoID = GetXMLData(lcl_OneAlbum, "cover_pid", 0)
            Albums(lcl_Counter).Name = GetXMLData(lcl_OneAlbum, "name", 0)
            ' Times arrive as epoch seconds and become local times; a missing value becomes the
            ' epoch value.
            Albums(lcl_Counter).Modified = DecodeFacebookTimestamp(GetXMLData(lcl_OneAlbum, "modified", 0))
            Albums(lcl_Counter).Location = GetXMLData(lcl_OneAlbum, "location", 0)
            Albums(lcl_Counter).Description = GetXMLData(lcl_OneAlbum, "description", 0)
            Albums(lcl_Counter).Created = DecodeFacebookTimestamp(GetXMLData(lcl_OneAlbum, "created", 0))
            ' Size is an Integer field filled from the text of the size element.
            Albums(lcl_Counter).Size = GetXMLData(lcl_OneAlbum, "size", 0)
            lcl_Counter = lcl_Counter + 1

            ' The counter doubles as the skip count for the next album element.
            lcl_OneAlbum = GetXMLData(lcl_ResponseData, "album", lcl_Counter)

        Loop

        photosGetAlbums = lcl_Counter

    End Function

    ''' <summary>
    ''' The overloads below fill blanks for location and description, and the main overload leaves
    ''' blanks out of the request.
    ''' </summary>
    Public Function photosCreateAlbum(ByVal Name As String, ByRef Album As PhotoAlbum) As Boolean

        photosCreateAlbum = photosCreateAlbum(Name, "", "", Album)

    End Function

    Public Function photosCreateAlbum(ByVal Name As String, ByVal Location As String, ByRef Album As PhotoAlbum) As Boolean

        photosCreateAlbum = photosCreateAlbum(Name, Location, "", Album)

    End Function

    ''' <summary>
    ''' Creates an album, leaving empty name, location or description out of the request. Returns
    ''' True when the reply holds an album element, whose fields are then copied into Album.
    ''' </summary>
    Public Function photosCreateAlbum(ByVal Name As String, ByVal Location As String, ByVal Description As String, ByRef Album As PhotoAlbum) As Boolean

        Dim lcl_ResponseData As String
        Dim lcl_OneAlbum As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        If Name <> "" Then lcl_Parameters.Add("name", Name)
        If Location <> "" Then lcl_Parameters.Add("location", Location)
        If Description <> "" Then lcl_Parameters.Add("description", Description)

        lcl_ResponseData = callRemoteMethod("facebook.photos.createAlbum", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            photosCreateAlbum = False
            Exit Function

        End If

        ' The response element wraps the new album's fields.
        lcl_OneAlbum = GetXMLData(lcl_ResponseData, "photos_createAlbum_response", 0)

        If lcl_OneAlbum <> "" Then

            Album = New PhotoAlbum
            Album.AlbumID = GetXMLData(lcl_OneAlbum, "aid", 0)
            Album.CoverPhotoID = GetXMLData(lcl_OneAlbum, "cover_pid", 0)
            Album.Name = GetXMLData(lcl_OneAlbum, "name", 0)
            Album.Modified = DecodeFacebookTimestamp(GetXMLData(lcl_OneAlbum, "modified", 0))
            Album.Location = GetXMLData(lcl_OneAlbum, "location", 0)
            Album.Description = GetXMLData(lcl_OneAlbum, "description", 0)
            Album.Created = DecodeFacebookTimestamp(GetXMLData(lcl_OneAlbum, "created", 0))
            Album.Size = GetXMLData(lcl_OneAlbum, "size", 0)
            photosCreateAlbum = True

        Else

            ' A reply without that element leaves Album unchanged and returns False.
            photosCreateAlbum = False

        End If

    End Function

    Public Function photosGet(ByVal UserID As String, ByRef Photos() As Photo) As Integer

        'Retrieves photos that the indicated user's network is tagged in.

        Dim lcl_ResponseData As String
        Dim lcl_OnePhoto As String
        Dim lcl_Counter As Integer
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        ' The user is sent as subj_id, the subject whose tagged photos are requested.
        lcl_Parameters.Add("subj_id", UserID)

        lcl_ResponseData = callRemoteMethod("facebook.photos.get", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            photosGet = 0
            Exit Function

        End If

        ' One Nothing slot when no photo is found; the return value is the real count.
        ReDim Photos(0)
        lcl_OnePhoto = GetXMLData(lcl_ResponseData, "photo", 0)

        Do Until lcl_OnePhoto = ""

            ReDim Preserve Photos(lcl_Counter)
            Photos(lcl_Counter) = New Photo
            Photos(lcl_Counter).PhotoID = GetXMLData(lcl_OnePhoto, "pid", 0)
            Photos(lcl_Counter).AlbumID = GetXMLData(lcl_OnePhoto, "aid", 0)
            Photos(lcl_Counter).Owner = GetXMLData(lcl_OnePhoto, "owner", 0)
            ' Links come back with &amp; in place of &, which GetXMLData does not decode.
            Photos(lcl_Counter).Link = Replace(GetXMLData(lcl_OnePhoto, "link", 0), "&amp;", "&")
            ' Created arrives as epoch seconds and becomes local time.
            Photos(lcl_Counter).Created = DecodeFacebookTimestamp(GetXMLData(lcl_OnePhoto, "created", 0))
            Photos(lcl_Counter).Caption = GetXMLData(lcl_OnePhoto, "caption", 0)
            ' The three image addresses get the same &amp; decoding as Link.
            Photos(lcl_Counter).SmallSource = Replace(GetXMLData(lcl_OnePhoto, "src_small", 0), "&amp;", "&")
            Photos(lcl_Counter).MediumSource = Replace(GetXMLData(lcl_OnePhoto, "src", 0), "&amp;", "&")
            Photos(lcl_Counter).LargeSource = Replace(GetXMLData(lcl_OnePhoto, "src_big", 0), "&amp;", "&")
            lcl_Counter = lcl_Counter + 1

            ' The counter doubles as the skip count for the next photo element.
            lcl_OnePhoto = GetXMLData(lcl_ResponseData, "photo", lcl_Counter)

        Loop

        photosGet = lcl_Counter

    End Function

    ''' <summary>
    ''' Photos from an album, optionally limited to the listed photo IDs. Nothing sends no pids
    ''' field; an empty array sends an empty pids value.
    ''' </summary>
    Public Function photosGet(ByVal AlbumID As String, ByVal PhotoIDs() As String, ByRef Photos() As Photo) As Integer

        'Retrieves the requested photos from the requested album.

        Dim lcl_ResponseData As String
        Dim lcl_OnePhoto As String
        Dim lcl_Counter As Integer
        Dim lcl_IDCounter As Integer
        Dim lcl_CSVPIDs As String = ""
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("aid", AlbumID)

        If PhotoIDs IsNot Nothing Then

            'Optionally create a CSV string out of the provided photo IDs...
            For lcl_IDCounter = 0 To PhotoIDs.Length - 1

                ' Comma join without a trailing comma, e.g. {"7","9"} gives "7,9".
                If lcl_IDCounter > 0 Then lcl_CSVPIDs = lcl_CSVPIDs & ","
                lcl_CSVPIDs = lcl_CSVPIDs & PhotoIDs(lcl_IDCounter)

            Next

            lcl_Parameters.Add("pids", lcl_CSVPIDs)

        End If

        lcl_ResponseData = callRemoteMethod("facebook.photos.get", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            photosGet = 0
            Exit Function

        End If

        ' Parsing matches the other photosGet overload element for element.
        ReDim Photos(0)
        lcl_OnePhoto = GetXMLData(lcl_ResponseData, "photo", 0)

        Do Until lcl_OnePhoto = ""

            ReDim Preserve Photos(lcl_Counter)
            Photos(lcl_Counter) = New Photo
            Photos(lcl_Counter).PhotoID = GetXMLData(lcl_OnePhoto, "pid", 0)
            Photos(lcl_Counter).AlbumID = GetXMLData(lcl_OnePhoto, "aid", 0)
            Photos(lcl_Counter).Owner = GetXMLData(lcl_OnePhoto, "owner", 0)
            Photos(lcl_Counter).Link = Replace(GetXMLData(lcl_OnePhoto, "link", 0), "&amp;", "&")
            Photos(lcl_Counter).Created = DecodeFacebookTimestamp(GetXMLData(lcl_OnePhoto, "created", 0))
            Photos(lcl_Counter).Caption = GetXMLData(lcl_OnePhoto, "caption", 0)
            Photos(lcl_Counter).SmallSource = Replace(GetXMLData(lcl_OnePhoto, "src_small", 0), "&amp;", "&")
            Photos(lcl_Counter).MediumSource = Replace(GetXMLData(lcl_OnePhoto, "src", 0), "&amp;", "&")
            Photos(lcl_Counter).LargeSource = Replace(GetXMLData(lcl_OnePhoto, "src_big", 0), "&amp;", "&")
            lcl_Counter = lcl_Counter + 1

            lcl_OnePhoto = GetXMLData(lcl_ResponseData, "photo", lcl_Counter)

        Loop

        photosGet = lcl_Counter

    End Function

    ''' <summary>
    ''' Wraps one photo ID in a one-element array and returns whatever the array overload of
    ''' photosGetTags returns.
    ''' </summary>
    Public Function photosGetTags(ByVal PhotoID As String, ByRef Tags() As PhotoTag) As Integer

        Dim lcl_PhotoIDs(0) As String


        lcl_PhotoIDs(0) = PhotoID
        photosGetTags = photosGetTags(lcl_PhotoIDs, Tags)

    End Function

    ''' <summary>
    ''' Adds a tag to a photo. PhotoID and User are both required; if either is empty the method
    ''' returns False without a request.
    ''' </summary>
    Public Function photosAddTag(ByRef Tag As PhotoTag) As Boolean

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection

        If Tag.PhotoID = "" Or Tag.User = "" Then

            photosAddTag = False
            Exit Function

        End If

        lcl_Parameters.Add("pid", Tag.PhotoID)

        Try

            ' A numeric User becomes tag_uid after a round trip through Long, so "00123" is sent
            ' as "123". Text CLng cannot convert, such as a plain name, lands in the Catch and is
            ' sent as tag_text instead.
            lcl_Parameters.Add("tag_uid", CStr(CLng(Tag.User)))

        Catch lcl_Exception As Exception

            lcl_Parameters.Add("tag_text", Tag.User)

        End Try

        ' The Point coordinates are added as strings through implicit conversion.
        lcl_Parameters.Add("x", Tag.Position.X)
        lcl_Parameters.Add("y", Tag.Position.Y)

        lcl_ResponseData = callRemoteMethod("facebook.photos.addTag", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            photosAddTag = False
            Exit Function

        End If

        ' True only when the reply element holds 1.
        If GetXMLData(lcl_ResponseData, "photos_addTag_response") = "1" Then

            photosAddTag = True

        Else

            photosAddTag = False

        End If

    End Function

    ''' <summary>
    ''' The overloads below default to no album, no caption and an HTTPS upload.
    ''' </summary>
    Public Function photosUpload(ByRef OriginalPhoto As Bitmap, ByRef PhotoInformation As Photo) As Boolean

        photosUpload = photosUpload("", "", OriginalPhoto, True, PhotoInformation)

    End Function

    Public Function photosUpload(ByVal Caption As String, ByRef OriginalPhoto As Bitmap, ByRef PhotoInformation As Photo) As Boolean

        photosUpload = photosUpload("", Caption, OriginalPhoto, True, PhotoInformation)

    End Function

    Public Function photosUpload(ByVal AlbumID As String, ByVal Caption As String, ByRef OriginalPhoto As Bitmap, ByRef PhotoInformation As Photo) As Boolean

        photosUpload = photosUpload(AlbumID, Caption, OriginalPhoto, True, PhotoInformation)

    End Function

    ''' <summary>
    ''' Uploads a bitmap as a hand-built multipart POST, because callRemoteMethod only sends a text
    ''' body. It therefore repeats that method's standard fields, call_id step and signing itself
    ''' before adding the image bytes.
    ''' </summary>
    Public Function photosUpload(ByVal AlbumID As String, ByVal Caption As String, ByRef OriginalPhoto As Bitmap, ByVal UseSSL As Boolean, ByRef PhotoInformation As Photo) As Boolean

        Dim lcl_Size As Single
        Dim lcl_ResponseData As String
        Dim lcl_ResponseString As String
        Dim lcl_SendString As String
        Dim lcl_SendData() As Byte
        Dim lcl_Uploader As Module_Network.WebClient
        Dim lcl_POSTData() As Byte
        Dim lcl_StartingBoundary As String
        Dim lcl_BinaryReader As IO.BinaryReader
        Dim lcl_ImageStream As New IO.MemoryStream
        Dim lcl_NewImage As Bitmap
        Dim lcl_ImageGraphics As Graphics
        Dim lcl_Parameters As NameValueCollection
        Dim lcl_Dimension As Integer
        Dim lcl_Counter As Integer


        ' Images larger than 604 pixels on either side are scaled so the longer side becomes 604,
        ' keeping the aspect ratio. Example: 1208 by 906 gives a factor of 604/1208 = 0.5 and a
        ' 604 by 453 result.
        If OriginalPhoto.Height > 604 Or OriginalPhoto.Width > 604 Then

            If OriginalPhoto.Height > OriginalPhoto.Width Then

                lcl_Size = 604 / OriginalPhoto.Height

            Else

                lcl_Size = 604 / OriginalPhoto.Width

            End If

            ' CInt rounds the scaled sizes to whole pixels.
            lcl_NewImage = New Bitmap(CInt(lcl_Size * OriginalPhoto.Width), CInt(lcl_Size * OriginalPhoto.Height))

            lcl_ImageGraphics = Graphics.FromImage(lcl_NewImage)
            ' Drawing the original into the smaller bitmap does the scaling; the caller's bitmap
            ' itself is not changed.
            lcl_ImageGraphics.DrawImage(OriginalPhoto, New Rectangle(0, 0, lcl_NewImage.Width, lcl_NewImage.Height))
            lcl_NewImage.Save(lcl_ImageStream, Imaging.ImageFormat.Jpeg)
            ' The Graphics object and the scaled bitmap are disposed once the JPEG bytes are in
            ' the stream.
            lcl_ImageGraphics.Dispose()
            lcl_NewImage.Dispose()

        Else

            ' Images within the limit are re-encoded as JPEG without scaling.
            OriginalPhoto.Save(lcl_ImageStream, Imaging.ImageFormat.Jpeg)

        End If

        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        'Add required parameters to the form dataset...
        lcl_Parameters = New NameValueCollection

        If AlbumID <> "" Then

            lcl_Parameters.Add("aid", AlbumID)

        Else

            ' With no album ID, aid is sent as 0.
            lcl_Parameters.Add("aid", 0)

        End If

        If Caption <> "" Then

            lcl_Parameters.Add("caption", Caption)

        End If

        'Generate a new request ID...
        m_RequestNumber = m_RequestNumber + 1 + CInt(Rnd() * 10)

        ' These five fields and the optional ones above form the signed set. The call_id step just
        ' above matches callRemoteMethod, so uploads and other calls share one rising sequence.
        lcl_Parameters.Add("api_key", m_APIKey)
        lcl_Parameters.Add("method", "facebook.photos.upload")
        lcl_Parameters.Add("session_key", m_SessionKey)
        lcl_Parameters.Add("call_id", m_RequestNumber)
        lcl_Parameters.Add("v", "1.0")

        'Attempt to generate a signature...
        Try

            ' lcl_ResponseData holds the signature here and is reused later for the reply element.
            lcl_ResponseData = GenerateSignature(lcl_Parameters)

        Catch lcl_Exception As Exception

            photosUpload = False
            Exit Function

        End Try

        'Append the generated signature to the form dataset...
        lcl_Parameters.Add("sig", lcl_ResponseData)

        'Begin formatting the POST data...
        lcl_StartingBoundary = ""
        lcl_Uploader = New Module_Network.WebClient

        'Append each field in the form dataset...
        For lcl_Counter = 0 To lcl_Parameters.Count - 1

            ' Each form field becomes one part: boundary line, Content-disposition with the field
            ' name, a blank line, then the value and a line break.
            lcl_StartingBoundary = lcl_StartingBoundary & "--PhotoUploadDataBoundary" & vbCrLf
            lcl_StartingBoundary = lcl_StartingBoundary & "Content-disposition: form-data; name=""" & lcl_Parameters.Keys(lcl_Counter) & """" & vbCrLf & vbCrLf
            lcl_StartingBoundary = lcl_StartingBoundary & lcl_Parameters(lcl_Counter) & vbCrLf

        Next


        'Append the image data to the form dataset...
        lcl_StartingBoundary = lcl_StartingBoundary & "--PhotoUploadDataBoundary" & vbCrLf
        ' The file name varies with the current second and millisecond, so second 5 and
        ' millisecond 42 give photodata542.jpg.
        lcl_StartingBoundary = lcl_StartingBoundary & "Content-disposition: form-data; filename=""photodata" & Now.Second & Now.Millisecond & ".jpg""" & vbCrLf
        lcl_StartingBoundary = lcl_StartingBoundary & "Content-type: image/jpg" & vbCrLf & vbCrLf

        'Properly format the request's Content-Type header...
        lcl_Uploader.Headers.Add("Content-Type", "multipart/form-data; boundary=PhotoUploadDataBoundary")
        ' The Content-Type header added just above names the same boundary text used in every
        ' part.
        lcl_Uploader.Headers.Add("MIME-Version", "1.0")

        'Write the beginning of the dataset into the byte array...
        lcl_SendData = Encoding.ASCII.GetBytes(lcl_StartingBoundary)
        lcl_SendString = lcl_StartingBoundary
        ' Offset where the image bytes start, right after the ASCII header text.
        lcl_Dimension = lcl_SendData.Length

        'Append the image data to the byte array...
        ReDim Preserve lcl_SendData(lcl_SendData.Length + lcl_ImageStream.Length + Len(vbCrLf & "--PhotoUploadDataBoundary--" & vbCrLf) + 1)

        ' Copies the whole JPEG stream into the send buffer at that offset.
        lcl_BinaryReader = New IO.BinaryReader(lcl_ImageStream)
        ' Saving the image left the stream at its end, so the position is reset before reading.
        lcl_BinaryReader.BaseStream.Position = 0
        lcl_BinaryReader.Read(lcl_SendData, lcl_Dimension, lcl_ImageStream.Length)
        lcl_BinaryReader.BaseStream.Position = 0
        ' Moves the offset past the image so the closing boundary is written straight after it.
        lcl_Dimension = lcl_Dimension + lcl_ImageStream.Length
        lcl_ImageStream.Dispose()


        'Append the dataset's trailer to the byte array...
        Encoding.ASCII.GetBytes(vbCrLf & "--PhotoUploadDataBoundary--" & vbCrLf, 0, Len(vbCrLf & "--PhotoUploadDataBoundary--" & vbCrLf), lcl_SendData, lcl_Dimension)

        'Attempt to upload the photo...
        Try

            ' UseSSL picks the scheme handed to ServerAddress; the overloads above always pass
            ' True.
            If UseSSL = False Then
                lcl_POSTData = lcl_Uploader.UploadData(ServerAddress("http://api.facebook.com") & "/restserver.php", "POST", lcl_SendData)
            Else
                lcl_POSTData = lcl_Uploader.UploadData(ServerAddress("https://api.facebook.com") & "/restserver.php", "POST", lcl_SendData)
            End If


        Catch lcl_Exception As Exception

            'Unable to send data...
            photosUpload = False
            Exit Function

        End Try

        'Return the response...
        lcl_ResponseString = Encoding.ASCII.GetString(lcl_POSTData)

        ' The upload reply goes through the same error check and parsing as replies from
        ' callRemoteMethod.
        If IsFacebookError(lcl_ResponseString) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseString)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            photosUpload = False

        Else

            ' A new Photo is assigned on every non-error reply, so the caller's old value is
            ' dropped even when the reply element is missing.
            PhotoInformation = New Photo
            lcl_ResponseData = GetXMLData(lcl_ResponseString, "photos_upload_response", 0)

            If lcl_ResponseData <> "" Then

                ' Fields are read from the upload reply element and decoded the same way as in
                ' photosGet.
                PhotoInformation.PhotoID = GetXMLData(lcl_ResponseData, "pid", 0)
                PhotoInformation.AlbumID = GetXMLData(lcl_ResponseData, "aid", 0)
                PhotoInformation.Owner = GetXMLData(lcl_ResponseData, "owner", 0)
                PhotoInformation.Link = Replace(GetXMLData(lcl_ResponseData, "link", 0), "&amp;", "&")
                PhotoInformation.Created = DecodeFacebookTimestamp(GetXMLData(lcl_ResponseData, "created", 0))
                PhotoInformation.Caption = GetXMLData(lcl_ResponseData, "caption", 0)
                PhotoInformation.SmallSource = Replace(GetXMLData(lcl_ResponseData, "src_small", 0), "&amp;", "&")
                PhotoInformation.MediumSource = Replace(GetXMLData(lcl_ResponseData, "src", 0), "&amp;", "&")
                PhotoInformation.LargeSource = Replace(GetXMLData(lcl_ResponseData, "src_big", 0), "&amp;", "&")

            End If

            ' Any non-error reply counts as success, even when no photos_upload_response element
            ' was found.
            photosUpload = True

        End If

    End Function

    ''' <summary>
    ''' Maps old IDs to new ones. The old IDs go out as one comma list and each id_map element in
    ''' the reply becomes one mapping.
    ''' </summary>
    Public Function updateDecodeIDs(ByRef OldIDList() As String, ByRef IDMappings() As UpdateIDMapping) As Integer

        Dim lcl_ResponseData As String
        Dim lcl_Counter As Integer
        Dim lcl_MapCount As Integer
        Dim lcl_CSVIDList As String = ""
        Dim lcl_Parameters As NameValueCollection
        Dim lcl_OneMapping As String


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        For lcl_Counter = 0 To OldIDList.Length - 1

            If lcl_Counter > 0 Then lcl_CSVIDList = lcl_CSVIDList & ","
            lcl_CSVIDList = lcl_CSVIDList & OldIDList(lcl_Counter)

        Next

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("ids", lcl_CSVIDList)

        lcl_ResponseData = callRemoteMethod("facebook.update.decodeIDs", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            updateDecodeIDs = 0
            Exit Function

        End If

        ' One default slot when no mapping is found; the return value is the real count.
        ReDim IDMappings(0)
        lcl_OneMapping = GetXMLData(lcl_ResponseData, "id_map", 0)

        Do Until lcl_OneMapping = ""

            ReDim Preserve IDMappings(lcl_MapCount)
            ' Old and new ID are both read inside this id_map element only.
            IDMappings(lcl_MapCount).OldID = GetXMLData(lcl_OneMapping, "old_id", 0)
            IDMappings(lcl_MapCount).NewID = GetXMLData(lcl_OneMapping, "new_id", 0)
            lcl_MapCount = lcl_MapCount + 1
            lcl_OneMapping = GetXMLData(lcl_ResponseData, "id_map", lcl_MapCount)

        Loop

        updateDecodeIDs = lcl_MapCount

    End Function

    ''' <summary>
    ''' Single-user wrapper: Profile is set and True returned only when the list overload parses at
    ''' least one profile.
    ''' </summary>
    Public Function usersGetInfo(ByVal UserID As String, ByRef Profile As FacebookProfile) As Boolean

        Dim lcl_UserList(0) As String
        Dim lcl_Profiles() As FacebookProfile


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_UserList(0) = UserID
        ReDim lcl_Profiles(0)

        If usersGetInfo(lcl_UserList, lcl_Profiles) > 0 Then

            Profile = lcl_Profiles(0)
            usersGetInfo = True
            Exit Function

        End If

        usersGetInfo = False

    End Function

    ''' <summary>
    ''' Fetches a fixed set of profile fields for a comma list of user IDs and parses them with
    ''' ProcessProfiles; any exception during parsing yields 0.
    ''' </summary>
    Public Function usersGetInfo(ByRef UserIDs() As String, ByRef Profiles() As FacebookProfile) As Integer

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As New NameValueCollection
        Dim lcl_CSVList As String
        Dim lcl_TempCounter As Integer


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_CSVList = ""

        For lcl_TempCounter = 0 To UserIDs.Length - 1

            If lcl_TempCounter > 0 Then lcl_CSVList = lcl_CSVList & ","
            lcl_CSVList = lcl_CSVList & UserIDs(lcl_TempCounter)

        Next

        lcl_Parameters.Add("uids", lcl_CSVList)
        ' ProcessProfiles reads these field names from the reply; a field dropped from this list
        ' leaves its profile member at its default.
        lcl_Parameters.Add("fields", "uid,about_me,activities,affiliations,birthday,books,current_location,education_history,first_name,hometown_location,hs_info,interests,is_app_user,last_name,meeting_for,meeting_sex,movies,music,pic,pic_small,pic_square,pic_big,political,profile_update_time,relationship_status,quotes,religion,sex,significant_other_id,tv,work_history,status,notes_count,wall_count,has_added_app")

        lcl_ResponseData = callRemoteMethod("facebook.users.getInfo", lcl_Parameters) 'this could be excessive...'

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            usersGetInfo = 0
            Exit Function

        End If

        Try

            ' The count returned by ProcessProfiles is the number of user elements found in the
            ' reply.
            usersGetInfo = ProcessProfiles(lcl_ResponseData, Profiles)

        Catch lcl_Exception As Exception

            usersGetInfo = 0

        End Try

    End Function

    ''' <summary>
    ''' Returns the ID of the session's user, read from the response element. The CurrentSession
    ''' setter relies on this to fill m_UID.
    ''' </summary>
    Public Function usersGetLoggedInUser() As String

        Dim lcl_ResponseData As String


        ClearLastError()
        If Not m_LoggedIn Then usersGetLoggedInUser = 0 : Exit Function

        lcl_ResponseData = callRemoteMethod("facebook.users.getLoggedInUser")

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            usersGetLoggedInUser = 0
            Exit Function

        End If

        Try

            ' The user ID is the whole inner text of the response element.
            usersGetLoggedInUser = GetXMLData(lcl_ResponseData, "users_getLoggedInUser_response", 0)

        Catch lcl_Exception As Exception

            usersGetLoggedInUser = ""

        End Try

    End Function

    ''' <summary>
    ''' Checks one extended permission. Only the status and photo permissions are queried; any other
    ''' value, combined flags included, returns False without a request.
    ''' </summary>
    Public Function usersHasAppPermission(ByVal PermissionToCheck As ApplicationPermission) As Boolean

        Dim lcl_PermissionName As String
        Dim lcl_Parameters As NameValueCollection
        Dim lcl_ResponseData As String


        ClearLastError()
        If m_LoggedIn = False Then Exit Function

        If Not (PermissionToCheck = ApplicationPermission.PermissionToUpdateStatus Or PermissionToCheck = ApplicationPermission.PermissionToUploadPhotos) Then Exit Function

        Select Case PermissionToCheck

            Case FacebookRestClient.ApplicationPermission.PermissionToUpdateStatus

                lcl_PermissionName = "status_update"

            Case FacebookRestClient.ApplicationPermission.PermissionToUploadPhotos

                lcl_PermissionName = "photo_upload"

            Case FacebookRestClient.ApplicationPermission.PermissionToCreateListings

                lcl_PermissionName = "create_listing"

            Case Else

                Exit Function

        End Select

        lcl_Parameters = New NameValueCollection
        ' The enum value has been turned into the server's permission name by the Select above.
        lcl_Parameters.Add("ext_perm", lcl_PermissionName)

        lcl_ResponseData = callRemoteMethod("facebook.users.hasAppPermission", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            usersHasAppPermission = False
            Exit Function

        End If

        ' Anything other than 1, including an error reply with exceptions off, falls through and
        ' returns False.
        If GetXMLData(lcl_ResponseData, "users_hasAppPermission_response", 0) = "1" Then

            usersHasAppPermission = True
            Exit Function

        End If

    End Function

    ''' <summary>
    ''' Asks whether the session's user has added the application. True only when the reply element
    ''' holds 1.
    ''' </summary>
    Public Function usersIsAppAdded() As Boolean

        Dim lcl_ResponseData As String


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_ResponseData = callRemoteMethod("facebook.users.isAppAdded")

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            usersIsAppAdded = False
            Exit Function

        End If

        If GetXMLData(lcl_ResponseData, "users_isAppAdded_response", 0) = "1" Then

            usersIsAppAdded = True
            Exit Function

        End If

    End Function

    ''' <summary>
    ''' Sets the status text, optionally checking the status permission first with an extra request.
    ''' Empty text is passed to the Boolean overload with True, which sends clear=1.
    ''' </summary>
    Public Function usersSetStatus(ByVal StatusText As String, Optional ByVal CheckForPermission As Boolean = False) As Boolean

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        If StatusText = "" Then

            ' Example: usersSetStatus("") becomes usersSetStatus(True, False), which clears the
            ' status.
            usersSetStatus = usersSetStatus(True, CheckForPermission)
            Exit Function

        End If

        'If the calling function explicitly requested a status update permission check,
        'determine whether or not the application has permission to set the status.
        If CheckForPermission = True Then

            ' Without the permission the method returns False before sending anything; with
            ' exceptions on, an error reply during the check throws.
            If usersHasAppPermission(FacebookRestClient.ApplicationPermission.PermissionToUpdateStatus) = False Then Exit Function

        End If

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("status", StatusText)

        lcl_ResponseData = callRemoteMethod("facebook.users.setStatus", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            usersSetStatus = False
            Exit Function

        End If

        ' True only when the reply element holds 1.
        If GetXMLData(lcl_ResponseData, "users_setStatus_response", 0) = "1" Then

            usersSetStatus = True
            Exit Function

        End If

    End Function

    ''' <summary>
    ''' Sends only the clear flag, with no status text: True sends 1, False sends 0.
    ''' </summary>
    Public Function usersSetStatus(ByVal Clear As Boolean, Optional ByVal CheckForPermission As Boolean = False) As Boolean

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        'If the calling function explicitly requested a status update permission check,
        'determine whether or not the application has permission to set the status.
        If CheckForPermission = True Then

            ' Same optional permission check as the text overload.
            If usersHasAppPermission(FacebookRestClient.ApplicationPermission.PermissionToUpdateStatus) = False Then Exit Function

        End If

        lcl_Parameters = New NameValueCollection

        If Clear = True Then

            lcl_Parameters.Add("clear", "1")

        Else

            lcl_Parameters.Add("clear", "0")

        End If

        lcl_ResponseData = callRemoteMethod("facebook.users.setStatus", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            usersSetStatus = False
            Exit Function

        End If

        If GetXMLData(lcl_ResponseData, "users_setStatus_response", 0) = "1" Then

            usersSetStatus = True
            Exit Function

        End If

    End Function

    ''' <summary>
    ''' Single-page wrapper: Page is set and True returned only when the list overload returns at
    ''' least one page.
    ''' </summary>
    Public Function pagesGetInfo(ByVal PageID As String, ByRef Page As FacebookPage) As Boolean

        Dim lcl_Pages() As FacebookPage
        Dim lcl_PageID(0) As String


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_PageID(0) = PageID
        ReDim lcl_Pages(0)

        If pagesGetInfo(lcl_PageID, "", lcl_Pages) > 0 Then

            Page = lcl_Pages(0)
            pagesGetInfo = True
            Exit Function

        End If

        pagesGetInfo = False

    End Function

    ''' <summary>
    ''' Nothing for the IDs makes the main overload query by user, here with an empty uid.
    ''' </summary>
    Public Function pagesGetInfo(ByRef Pages() As FacebookPage) As Integer

        pagesGetInfo = pagesGetInfo(Nothing, "", Pages)

    End Function

    ''' <summary>
    ''' Pages of the given user, by the same route.
    ''' </summary>
    Public Function pagesGetInfo(ByVal UserID As String, ByRef Pages() As FacebookPage) As Integer

        pagesGetInfo = pagesGetInfo(Nothing, UserID, Pages)

    End Function

    Public Function pagesGetInfo(ByRef PageIDs() As String, ByRef Pages() As FacebookPage) As Integer

        pagesGetInfo = pagesGetInfo(PageIDs, "", Pages)

    End Function

    ''' <summary>
    ''' Queries pages either by a comma list of IDs or, when the IDs are Nothing, by user; the two
    ''' are never sent together.
    ''' </summary>
    Public Function pagesGetInfo(ByRef PageIDs() As String, ByVal UserID As String, ByRef Pages() As FacebookPage) As Integer

        Dim lcl_ResponseData As String
        Dim lcl_Counter As Integer
        Dim lcl_Parameters As New NameValueCollection
        Dim lcl_CSVList As String


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_CSVList = ""

        If PageIDs IsNot Nothing Then

            For lcl_Counter = 0 To PageIDs.Length - 1

                If lcl_Counter > 0 Then lcl_CSVList = lcl_CSVList & ","
                lcl_CSVList = lcl_CSVList & PageIDs(lcl_Counter)

            Next

            ' An empty array, unlike Nothing, still takes this branch and sends an empty page_ids
            ' value.
            lcl_Parameters.Add("page_ids", lcl_CSVList)

        Else

            lcl_Parameters.Add("uid", UserID)

        End If

        ' Fixed field list. The reply is parsed by ProcessPages, and any exception there yields 0.
        lcl_Parameters.Add("fields", "page_id,name,pic_small,pic_square,pic_big,pic,pic_large,type,website,has_added_app,founded,company_overview,mission,products,location,parking,public_transit,hours,attire,payment_options,culinary_team,general_manager,price_range,restaurant_services,restaurant_specialties,release_date,genre,starring,screenplay_by,directed_by,produced_by,studio,awards,plot_outline,network,season,schedule,written_by,band_members,hometown,current_location,record_label,booking_agent,artists_we_like,influences,band_interests,bio,affiliation,birthday,personal_info,personal_interests,members,built,features,mpg,general_info")

        lcl_ResponseData = callRemoteMethod("facebook.pages.getInfo", lcl_Parameters) 'this could be excessive...'

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            pagesGetInfo = 0
            Exit Function

        End If

        Try

            pagesGetInfo = ProcessPages(lcl_ResponseData, Pages)

        Catch lcl_Exception As Exception

            pagesGetInfo = 0

        End Try

    End Function

    ''' <summary>
    ''' True only when the reply element holds 1; an error reply with exceptions off falls through
    ''' to False.
    ''' </summary>
    Public Function pagesIsAppAdded(ByVal PageID As String) As Boolean

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("page_id", PageID)

        lcl_ResponseData = callRemoteMethod("facebook.pages.isAppAdded", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            pagesIsAppAdded = False
            Exit Function

        End If

        If GetXMLData(lcl_ResponseData, "pages_isAppAdded_response", 0) = "1" Then

            pagesIsAppAdded = True
            Exit Function

        End If

    End Function

    ''' <summary>
    ''' Admin check; an empty page ID leaves page_id out of the request.
    ''' </summary>
    Public Function pagesIsAdmin(ByVal PageID As String) As Boolean

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        If PageID <> "" Then lcl_Parameters.Add("page_id", PageID)

        lcl_ResponseData = callRemoteMethod("facebook.pages.isAdmin", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            pagesIsAdmin = False
            Exit Function

        End If

        If GetXMLData(lcl_ResponseData, "pages_isAdmin_response", 0) = "1" Then

            pagesIsAdmin = True
            Exit Function

        End If

    End Function

    ''' <summary>
    ''' Fan check; an empty user ID leaves uid out of the request.
    ''' </summary>
    Public Function pagesIsFan(ByVal PageID As String, ByVal UserID As String) As Boolean

        Dim lcl_ResponseData As String
        Dim lcl_Parameters As NameValueCollection


        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        lcl_Parameters.Add("page_id", PageID)
        If UserID <> "" Then lcl_Parameters.Add("uid", UserID)

        lcl_ResponseData = callRemoteMethod("facebook.pages.isFan", lcl_Parameters)

        'Check to see if an error was returned
        If IsFacebookError(lcl_ResponseData) Then

            'Set the last error...
            ParseFacebookError(lcl_ResponseData)

            'Throw the appropriate exception (if necessary)
            If m_UseExceptionBasedErrors = True Then

                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)

            End If

            pagesIsFan = False
            Exit Function

        End If

        If GetXMLData(lcl_ResponseData, "pages_isFan_response", 0) = "1" Then

            pagesIsFan = True
            Exit Function

        End If

    End Function

    ''' <summary>
    ''' Shortcut that leaves uid out of the request.
    ''' </summary>
    Public Function pagesIsFan(ByVal PageID As String) As Boolean

        pagesIsFan = pagesIsFan(PageID, "")

    End Function

    ''' <summary>
    ''' Turns seconds since the Unix epoch, given as text, into a local DateTime. Empty text returns
    ''' the epoch value itself; text that is not a number, or lands outside the DateTime range, is
    ''' caught and also returns the epoch value.
    ''' </summary>
    Private Function DecodeFacebookTimestamp(ByVal Timestamp As String) As DateTime

        Dim lcl_DecodedValue As DateTime
        Dim lcl_DecodedTimestamp As DateTime


        ' The epoch base, also used as the fallback result.
        lcl_DecodedTimestamp = New Date(1970, 1, 1)

        'Check to see whether or not the Timestamp string even has a value
        'before continuing.  Exit with the default (unassigned) value if necessary.
        If Timestamp = "" Then DecodeFacebookTimestamp = lcl_DecodedTimestamp : Exit Function

        ' AddSeconds receives the string through implicit conversion to Double, and ToLocalTime
        ' treats the result as UTC. Example: "3600" is one hour after the epoch in UTC, then shown
        ' in the machine's local zone.
        Try

            'Convert the value provided by Facebook to a date value
            lcl_DecodedValue = lcl_DecodedTimestamp.AddSeconds(Timestamp).ToLocalTime

        Catch lcl_Exception As Exception

            'An exception was thrown; date may be represented beyond the upper
            'boundary of date values.  Exit the function with a default value.
            lcl_DecodedValue = lcl_DecodedTimestamp

        End Try

        ' Either the converted local time or the epoch fallback from the Catch.
        DecodeFacebookTimestamp = lcl_DecodedValue

    End Function

    ''' <summary>
    ''' Reverse of DecodeFacebookTimestamp: converts to UTC and returns seconds since the epoch as
    ''' text. Example: a time 90 seconds after the epoch in UTC returns "90"; fractions of a second
    ''' appear as decimals, such as "90.5".
    ''' </summary>
    Private Function EncodeFacebookTimestamp(ByVal Timestamp As DateTime) As String

        'Facebook uses UTC dates.  While not working with strictly UTC dates, mine are
        'converted to UTC for the Facebook API (automatically converted back to local
        'time by DecodeFacebookTimestamp() as well).

        Dim lcl_UTCDate As DateTime
        Dim lcl_BaseDate As DateTime
        Dim lcl_DifferenceTimeSpan As TimeSpan


        'Base data upon UTC time.
        lcl_UTCDate = Timestamp.ToUniversalTime

        'Facebook uses 1/1/1970 as a date datum.
        lcl_BaseDate = New Date(1970, 1, 1)
        ' Both dates are treated as UTC here, so the difference is the exact number of seconds
        ' since the epoch.
        lcl_DifferenceTimeSpan = lcl_UTCDate - lcl_BaseDate

        ' TotalSeconds is a Double, turned into text through implicit conversion.
        EncodeFacebookTimestamp = lcl_DifferenceTimeSpan.TotalSeconds

    End Function


    ''' <summary>
    ''' Returns the raw inner text, child tags included, which lets callers pull out a section first
    ''' and then search within it. ResponseData is passed ByRef but only read.
    ''' </summary>
    Public Function GetXMLData(ByRef ResponseData As String, ByVal XMLElement As String, Optional ByVal SkipCount As Integer = 0) As String

        'Notes:
        '  Taking into account that a client is only retreiving one piece of data with every instance of a XMLElement, the parameter 
        '  SkipCount can optionally be used to specify the number of other instances of XMLElement to skip over prior to returning a result.  
        '  For example, if the XMLElement requested is <uid>, a mutlitude of <uid> elements may possibly exist in the data returned by one of 
        '  the API calls.  Normally, GetXMLData will simply returns just the first <uid> element that it finds, if any.  However, with SkipCount,
        '  you may pass in the number of element instances to overlook before returning a result.  When associated with a loop counter, one can
        '  easily obtain all of the data stored between <uid> elements in the ResponseData stream.
        '  Parameters:
        '    ResponseData - as provided by the API call
        '    XMLElement - name of desired element
        '    SkipCount - number of other desired elements to overlook
        '  Returns
        '     Data located within a data element.  If ResponseData = "<test/>" or "<test></test>" then GetXMLData returns "". If the data 
        '     contained within the element cannot be located, then "" is returned. 

        Dim lcl_Location As Integer
        Dim lcl_TempResponse As String
        Dim lcl_SearchPhrase As String
        Dim lcl_Counter As Integer


        'Search phrase to be used later
        lcl_SearchPhrase = "</" & XMLElement & ">"

        'If data specified does not exist
        If InStr(ResponseData, "<" & XMLElement & "/>") <> 0 Then GetXMLData = "" : Exit Function
        ' An opening tag, an opening tag with attributes, or a closing tag must appear somewhere,
        ' or the element counts as absent. The self-closing test just above runs first, so a
        ' single self-closing X anywhere makes every lookup of X return empty, whatever the skip
        ' count.
        If InStr(ResponseData, "<" & XMLElement & ">") = 0 And InStr(ResponseData, "<" & XMLElement & " ") = 0 And InStr(ResponseData, "</" & XMLElement & ">") = 0 Then GetXMLData = "" : Exit Function

        ' The opening-tag form is chosen once for the whole text: if any instance has attributes,
        ' that form is searched for every instance. Matching on a trailing space or > keeps a name
        ' from matching a longer one, so pic never matches pic_small.
        If InStr(ResponseData, "<" & XMLElement & " ") <> 0 Then

            XMLElement = "<" & XMLElement & " "

        ElseIf InStr(ResponseData, "<" & XMLElement & ">") <> 0 Then

            XMLElement = "<" & XMLElement & ">"

        End If

        'GetXMLData can optionally be told to ignore the first instance or occurance of an element.  Jump to that
        'occurance/instance.  This is done by setting the temp XML data
        'to a Mid() of the original, starting right after the next occurance.
        lcl_TempResponse = ResponseData
        ' Skipping steps over closing tags: each pass moves past the next closing tag, so with
        ' SkipCount n the search resumes after the n-th one. Example: in <uid>5</uid><uid>7</uid>
        ' the first closing tag ends at character 12, so SkipCount 1 resumes at 13 and returns 7.
        lcl_Location = 1

        Try

            For lcl_Counter = 0 To SkipCount - 1

                lcl_Location = InStr(lcl_Location, lcl_TempResponse, lcl_SearchPhrase) + Len(lcl_SearchPhrase)

                If lcl_Location = 0 Then

                    GetXMLData = "" : Exit Function

                End If

            Next

            ' Text before the resume point is dropped. When a rising counter reaches the number of
            ' elements, the text left holds no further closing tag, so the cut at the end throws
            ' and the result is empty; that is what ends the callers' loops.
            lcl_TempResponse = Mid(lcl_TempResponse, lcl_Location)

        Catch lcl_Exception As Exception

            'An exception is only thrown if the specified amount is larger than the total number of items contained.
            GetXMLData = "" : Exit Function

        End Try

        'If data specified does not exist
        If InStr(ResponseData, XMLElement) = 0 And InStr(ResponseData, lcl_SearchPhrase) = 0 Then GetXMLData = "" : Exit Function

        Try

            ' Plain form: the value starts right after the opening tag. Attribute form: the search
            ' skips the tag name and its attributes up to the first > after them.
            If Right$(XMLElement, 1) = ">" Then

                'Mid()d in effort to search for the ending tag
                lcl_TempResponse = Mid(lcl_TempResponse, InStr(lcl_TempResponse, XMLElement) + Len(XMLElement))

            Else

                'Mid()d in effort to search for the ending tag
                lcl_TempResponse = Mid(lcl_TempResponse, InStr(lcl_TempResponse, XMLElement) + Len(XMLElement))
                lcl_TempResponse = Mid(lcl_TempResponse, InStr(lcl_TempResponse, ">") + 1)

            End If

            ' Cuts at the first closing tag after the start, so an inner element with the same
            ' name ends the value early; ProcessProfiles removes such blocks before its lookups.
            ' With no closing tag, Mid is given length -1 and throws, and the Catch returns empty.
            lcl_TempResponse = Mid(lcl_TempResponse, 1, (InStr(lcl_TempResponse, lcl_SearchPhrase)) - 1)

        Catch lcl_Exception As Exception

            lcl_TempResponse = ""

        End Try

        GetXMLData = lcl_TempResponse

    End Function

    ''' <summary>
    ''' Splits the reply into one text block per user element, then fills one FacebookProfile per
    ''' block with GetXMLData lookups on that block alone. Some nested blocks are cut out of a
    ''' user's text partway through, because later lookups would otherwise hit child elements that
    ''' share a name.
    ''' </summary>
    Private Function ProcessProfiles(ByRef Response As String, ByRef Profiles() As FacebookProfile) As Integer

        Dim lcl_Count As Integer
        Dim lcl_Counter As Integer
        Dim lcl_UserArray(0) As String
        Dim lcl_TempResponse As String
        Dim lcl_UserInfo As String


        'Sort through response and create an array containing the info for each user.
        lcl_TempResponse = Response

        ' Each block runs from one character before the user tag to just before its closing tag;
        ' the search then continues after the closing tag, whose length is 7.
        Do Until InStr(lcl_TempResponse, "<user>") = 0

            lcl_UserInfo = Mid(lcl_TempResponse, InStr(lcl_TempResponse, "<user>") - 1)
            lcl_UserInfo = Mid(lcl_UserInfo, 1, InStr(lcl_UserInfo, "</user>") - 1)
            ReDim Preserve lcl_UserArray(lcl_Count)
            lcl_UserArray(lcl_Count) = lcl_UserInfo
            lcl_TempResponse = Mid(lcl_TempResponse, InStr(lcl_TempResponse, "</user>") + 7)

            lcl_Count = lcl_Count + 1

        Loop

        ' With no users, 0 To -1 gives an empty array and the loop below does nothing.
        ReDim Profiles(0 To lcl_Count - 1)

        Dim lcl_TempInfo As String
        Dim lcl_AffiliationInfo() As AffiliationInfo
        Dim lcl_AffiliationType As String
        Dim lcl_TempAffInfo As AffiliationInfo
        Dim lcl_OneInfo As String
        Dim lcl_Status As String
        Dim lcl_Comments As String
        Dim lcl_HSInfo As String
        Dim lcl_MeetingFor As String
        Dim lcl_SchoolInfo() As SchoolInfo
        Dim lcl_WorkInfo() As WorkInfo
        Dim lcl_OneSchool As SchoolInfo
        Dim lcl_OneWork As WorkInfo
        Dim lcl_Concentrations As String
        Dim lcl_OneConcentration As String
        Dim lcl_MeetingSex As String
        Dim lcl_WorkLocation As String
        Dim lcl_Data As String
        Dim lcl_Counter2 As Integer
        Dim lcl_Counter3 As Integer
        Dim lcl_ConcentrationCounter As Integer

        'Iterate over list.  Process each user's entry and assign the returned data
        'to it's appropriate variables.
        For lcl_Counter = 0 To lcl_Count - 1

            'Begin by gathering the elements that require easy manipulation later
            'in the loop.

            Profiles(lcl_Counter) = New FacebookProfile

            With Profiles(lcl_Counter)

                ' The web links below are all built from this ID rather than read from the reply.
                .UserID = GetXMLData(lcl_UserArray(lcl_Counter), "uid")

                .WebProfileLink = "http://www.facebook.com/profile.php?id=" & .UserID
                .WebPokeLink = "http://www.facebook.com/poke.php?id=" & .UserID
                .WebAddFriendLink = "http://www.facebook.com/addfriend.php?id=" & .UserID
                .WebSendMessageLink = "http://www.facebook.com/message.php?id=" & .UserID
                .WebPicturesOfUserLink = "http://www.facebook.com/photos.php?id=" & .UserID
                .WebPicturesByUserLink = "http://www.facebook.com/photo_search.php?id=" & .UserID
                .WebNotesByUserLink = "http://www.facebook.com/notes.php?id=" & .UserID

                ' Simple text fields are copied as sent, with no decoding.
                .Firstname = GetXMLData(lcl_UserArray(lcl_Counter), "first_name")
                .Lastname = GetXMLData(lcl_UserArray(lcl_Counter), "last_name")
                .Birthday = GetXMLData(lcl_UserArray(lcl_Counter), "birthday")
                .FavoriteMovies = GetXMLData(lcl_UserArray(lcl_Counter), "movies")
                .FavoriteMusic = GetXMLData(lcl_UserArray(lcl_Counter), "music")
                .FavoriteBooks = GetXMLData(lcl_UserArray(lcl_Counter), "books")
                .Interests = GetXMLData(lcl_UserArray(lcl_Counter), "interests")
                .PoliticalViews = GetXMLData(lcl_UserArray(lcl_Counter), "political")
                .FavoriteQuotes = GetXMLData(lcl_UserArray(lcl_Counter), "quotes")
                .FavoriteTVShows = GetXMLData(lcl_UserArray(lcl_Counter), "tv")
                .AboutMe = GetXMLData(lcl_UserArray(lcl_Counter), "about_me")
                .Activities = GetXMLData(lcl_UserArray(lcl_Counter), "activities")
                .Religion = GetXMLData(lcl_UserArray(lcl_Counter), "religion")

                ' Each flag is True only for the text 1; anything else leaves the default False.
                If GetXMLData(lcl_UserArray(lcl_Counter), "is_app_user") = "1" Then .IsApplicationUser = True
                If GetXMLData(lcl_UserArray(lcl_Counter), "has_added_app") = "1" Then .HasAddedApplication = True

                ' Epoch seconds become local time; a missing value becomes the epoch value.
                .ProfileUpdateTime = DecodeFacebookTimestamp(GetXMLData(lcl_UserArray(lcl_Counter), "profile_update_time"))

                ' Empty counts become 0 here so CInt never receives an empty string.
                lcl_Status = GetXMLData(lcl_UserArray(lcl_Counter), "wall_count")

                If lcl_Status = "" Then

                    .WallCount = 0

                Else

                    .WallCount = CInt(lcl_Status)

                End If

                lcl_Comments = GetXMLData(lcl_UserArray(lcl_Counter), "notes_count")

                If lcl_Comments = "" Then

                    .NotesCount = 0

                Else

                    .NotesCount = CInt(lcl_Comments)

                End If

                ' Case-sensitive match on the exact text; a value not listed leaves the field at
                ' its default, Unspecified.
                Select Case GetXMLData(lcl_UserArray(lcl_Counter), "relationship_status")

                    Case ""

                        .RelationshipStatus = RelationshipStatus.Unspecified

                    Case "Single"

                        .RelationshipStatus = RelationshipStatus.IsSingle

                    Case "In a Relationship"

                        .RelationshipStatus = RelationshipStatus.InARelationship

                    Case "In an Open Relationship"

                        .RelationshipStatus = RelationshipStatus.InAnOpenRelationship

                    Case "Engaged"

                        .RelationshipStatus = RelationshipStatus.Engaged

                    Case "Married"

                        .RelationshipStatus = RelationshipStatus.Married

                    Case "It's Complicated"

                        .RelationshipStatus = RelationshipStatus.ItsComplicated

                End Select

                .SignificantOtherID = GetXMLData(lcl_UserArray(lcl_Counter), "significant_other_id")
                ' The four picture addresses get their &amp; entities turned back into &.
                .PictureSmallURL = Replace(GetXMLData(lcl_UserArray(lcl_Counter), "pic_small"), "&amp;", "&")
                .PictureURL = Replace(GetXMLData(lcl_UserArray(lcl_Counter), "pic"), "&amp;", "&")
                .PictureBigURL = Replace(GetXMLData(lcl_UserArray(lcl_Counter), "pic_big"), "&amp;", "&")
                .PictureSquareURL = Replace(GetXMLData(lcl_UserArray(lcl_Counter), "pic_square"), "&amp;", "&")

                ' Genders sought are combined with Or into a flags value, so Male Or Female gives
                ' 3.
                lcl_MeetingSex = GetXMLData(lcl_UserArray(lcl_Counter), "meeting_sex")

                If lcl_MeetingSex <> "" Then

                    lcl_Data = GetXMLData(lcl_MeetingSex, "sex")
                    lcl_Counter3 = 0

                    Do Until lcl_Data = ""

                        Select Case lcl_Data

                            Case "Male"

                                .LookingForGenders = .LookingForGenders Or Gender.Male

                            Case "Female"

                                .LookingForGenders = .LookingForGenders Or Gender.Female

                        End Select

                        ' The read uses the counter before it is raised, so element 0 is visited
                        ' twice and Or makes the repeat harmless. Example: Male, Female is
                        ' processed as Male, Male, Female and gives 3.
                        lcl_Data = GetXMLData(lcl_MeetingSex, "sex", lcl_Counter3)
                        lcl_Counter3 = lcl_Counter3 + 1

                    Loop

                End If

                ' The meeting_sex block holds its own <sex> elements, so it is cut out before
                ' the user's own sex is read. Without this, the lookup below would return a
                ' sought gender instead. A user with no meeting_sex block is left as it is.
                If InStr(lcl_UserArray(lcl_Counter), "</meeting_sex>") > 0 Then
                    ' Keeps the text before the meeting_sex opening tag and the text after its
                    ' closing tag, which is 14 characters long.
                    lcl_UserArray(lcl_Counter) = Mid(lcl_UserArray(lcl_Counter), 1, InStr(lcl_UserArray(lcl_Counter), "<meeting_sex") - 1) & Mid(lcl_UserArray(lcl_Counter), InStr(lcl_UserArray(lcl_Counter), "</meeting_sex>") + 14)
                End If

                ' Compared against lowercase text here, unlike the capitalised values inside
                ' meeting_sex; any other value leaves the default.
                Select Case GetXMLData(lcl_UserArray(lcl_Counter), "sex")

                    Case "male"

                        .Gender = Gender.Male

                    Case "female"

                        .Gender = Gender.Female

                    Case ""

                        .Gender = Gender.Unspecified

                End Select

                ' Location fields stay Nothing when the element is missing.
                .HometownLocation = New LocationInfo

                lcl_TempInfo = GetXMLData(lcl_UserArray(lcl_Counter), "hometown_location")

                If lcl_TempInfo <> "" Then

                    .HometownLocation.City = GetXMLData(lcl_TempInfo, "city")
                    .HometownLocation.State = GetXMLData(lcl_TempInfo, "state")
                    .HometownLocation.Country = GetXMLData(lcl_TempInfo, "country")
                    .HometownLocation.ZipCode = GetXMLData(lcl_TempInfo, "zip")

                End If

                .CurrentLocation = New LocationInfo

                lcl_TempInfo = GetXMLData(lcl_UserArray(lcl_Counter), "current_location")

                If lcl_TempInfo <> "" Then

                    .CurrentLocation.City = GetXMLData(lcl_TempInfo, "city")
                    .CurrentLocation.State = GetXMLData(lcl_TempInfo, "state")
                    .CurrentLocation.Country = GetXMLData(lcl_TempInfo, "country")
                    .CurrentLocation.ZipCode = GetXMLData(lcl_TempInfo, "zip")

                End If

                ' The affiliations themselves are stored in the profile's own array below.
                ReDim lcl_AffiliationInfo(0)
                lcl_TempInfo = GetXMLData(lcl_UserArray(lcl_Counter), "affiliations")

                ' The count field doubles as the skip count: after the first affiliation is stored
                ' it is 1, so the next lookup returns the second, and the loop ends when a lookup
                ' comes back empty.
                If lcl_TempInfo <> "" Then

                    lcl_OneInfo = GetXMLData(lcl_TempInfo, "affiliation")

                    Do Until lcl_OneInfo = ""

                        lcl_TempAffInfo = New AffiliationInfo
                        lcl_TempAffInfo.NID = GetXMLData(lcl_OneInfo, "nid")
                        lcl_AffiliationType = GetXMLData(lcl_OneInfo, "type")

                        ' A type not listed leaves AffiliationType at 0, which is not a named
                        ' member.
                        Select Case lcl_AffiliationType

                            Case "college"

                                lcl_TempAffInfo.AffiliationType = AffiliationType.College

                            Case "high school"

                                lcl_TempAffInfo.AffiliationType = AffiliationType.HighSchool

                            Case "work"

                                lcl_TempAffInfo.AffiliationType = AffiliationType.Work

                            Case "region"

                                lcl_TempAffInfo.AffiliationType = AffiliationType.Geography

                        End Select

                        lcl_TempAffInfo.Name = GetXMLData(lcl_OneInfo, "name")
                        lcl_TempAffInfo.Year = GetXMLData(lcl_OneInfo, "year")
                        lcl_TempAffInfo.Status = GetXMLData(lcl_OneInfo, "status")
                        ' Grows the profile's array to AffiliationCount + 1 elements, so after the
                        ' increment below the count and the array length match.
                        ReDim Preserve Profiles(lcl_Counter).Affiliations(Profiles(lcl_Counter).AffiliationCount)
                        .Affiliations(Profiles(lcl_Counter).AffiliationCount) = lcl_TempAffInfo
                        Profiles(lcl_Counter).AffiliationCount += 1
                        lcl_OneInfo = GetXMLData(lcl_TempInfo, "affiliation", Profiles(lcl_Counter).AffiliationCount)

                    Loop

                End If

                ' Cuts the affiliations block out of the user's text before the status lookup
                ' below, because affiliations hold status elements of their own and GetXMLData
                ' returns the first match.
                lcl_UserArray(lcl_Counter) = Mid(lcl_UserArray(lcl_Counter), 1, InStr(lcl_UserArray(lcl_Counter), "<affiliations")) & Mid(lcl_UserArray(lcl_Counter), InStr(lcl_UserArray(lcl_Counter), "</affiliations>") + 15)

                .CurrentStatus = New UserStatus

                ' Read from the trimmed text, so this is the user's own status block with its
                ' message and time.
                lcl_Status = GetXMLData(lcl_UserArray(lcl_Counter), "status")

                If lcl_Status <> "" Then

                    .CurrentStatus.Status = GetXMLData(lcl_Status, "message")
                    .CurrentStatus.UpdateTime = DecodeFacebookTimestamp(GetXMLData(lcl_Status, "time"))

                End If

                .HighSchool1 = New SchoolInfo
                .HighSchool2 = New SchoolInfo

                lcl_HSInfo = GetXMLData(lcl_UserArray(lcl_Counter), "hs_info")

                If lcl_HSInfo <> "" Then

                    ' Both schools share the one grad_year value; the second school gets it only
                    ' when it has a name.
                    .HighSchool1.Name = GetXMLData(lcl_HSInfo, "hs1_name")
                    .HighSchool1.ID = GetXMLData(lcl_HSInfo, "hs1_id")
                    .HighSchool1.GraduationYear = GetXMLData(lcl_HSInfo, "grad_year")
                    .HighSchool2.Name = GetXMLData(lcl_HSInfo, "hs2_name")
                    .HighSchool2.ID = GetXMLData(lcl_HSInfo, "hs2_id")

                    If .HighSchool2.Name <> "" Then

                        .HighSchool2.GraduationYear = GetXMLData(lcl_HSInfo, "grad_year")

                    End If

                End If

                lcl_MeetingFor = GetXMLData(lcl_UserArray(lcl_Counter), "meeting_for")

                If lcl_MeetingFor <> "" Then

                    ' Same pattern as meeting_sex: values are Or-ed into flags, and the first one
                    ' is visited twice without effect.
                    lcl_Data = GetXMLData(lcl_MeetingFor, "seeking")
                    lcl_Counter2 = 0

                    Do Until lcl_Data = ""

                        Select Case lcl_Data

                            Case "Friendship"

                                .LookingFor = .LookingFor Or LookingFor.Friendship

                            Case "Dating"

                                .LookingFor = .LookingFor Or LookingFor.Dating

                            Case "A Relationship"

                                .LookingFor = .LookingFor Or LookingFor.Relationship

                            Case "Random Play"

                                .LookingFor = .LookingFor Or LookingFor.RandomPlay

                            Case "Whatever I can get"

                                .LookingFor = .LookingFor Or LookingFor.WhateverICanGet

                        End Select

                        lcl_Data = GetXMLData(lcl_MeetingFor, "seeking", lcl_Counter2)
                        lcl_Counter2 = lcl_Counter2 + 1

                    Loop

                End If

                ReDim lcl_SchoolInfo(0)
                lcl_TempInfo = GetXMLData(lcl_UserArray(lcl_Counter), "education_history")

                If lcl_TempInfo <> "" Then

                    lcl_OneInfo = GetXMLData(lcl_TempInfo, "education_info")

                    Do Until lcl_OneInfo = ""

                        lcl_OneSchool = New SchoolInfo
                        lcl_OneSchool.Name = GetXMLData(lcl_OneInfo, "name")
                        lcl_OneSchool.GraduationYear = GetXMLData(lcl_OneInfo, "year")
                        ' Concentrations are looked up inside this one education entry only.
                        lcl_Concentrations = GetXMLData(lcl_OneInfo, "concentrations")
                        lcl_OneConcentration = GetXMLData(lcl_Concentrations, "concentration")

                        lcl_ConcentrationCounter = 0

                        Do Until lcl_OneConcentration = ""

                            ' Joined with a comma and a space, so Math and Physics give "Math,
                            ' Physics, " before trimming.
                            lcl_OneSchool.Concentrations = lcl_OneSchool.Concentrations & lcl_OneConcentration & ", "
                            lcl_ConcentrationCounter = lcl_ConcentrationCounter + 1
                            lcl_OneConcentration = GetXMLData(lcl_Concentrations, "concentration", lcl_ConcentrationCounter)

                        Loop

                        If lcl_OneSchool.Concentrations <> "" Then

                            ' Removes the trailing ", ", two characters, left by the loop.
                            lcl_OneSchool.Concentrations = Left(lcl_OneSchool.Concentrations, Len(lcl_OneSchool.Concentrations) - 2)

                        End If

                        ' Same growth rule as the affiliations: the array length tracks
                        ' EducationCount.
                        ReDim Preserve Profiles(lcl_Counter).EducationInfo(Profiles(lcl_Counter).EducationCount)
                        .EducationInfo(Profiles(lcl_Counter).EducationCount) = lcl_OneSchool
                        Profiles(lcl_Counter).EducationCount += 1
                        lcl_OneInfo = GetXMLData(lcl_TempInfo, "education_info", Profiles(lcl_Counter).EducationCount)

                    Loop

                End If

                ReDim lcl_WorkInfo(0)
                lcl_TempInfo = GetXMLData(lcl_UserArray(lcl_Counter), "work_history")

                If lcl_TempInfo <> "" Then

                    lcl_OneInfo = GetXMLData(lcl_TempInfo, "work_info")

                    Do Until lcl_OneInfo = ""

                        lcl_OneWork = New WorkInfo
                        lcl_OneWork.CompanyName = GetXMLData(lcl_OneInfo, "company_name")
                        lcl_OneWork.Position = GetXMLData(lcl_OneInfo, "position")
                        lcl_OneWork.Description = GetXMLData(lcl_OneInfo, "description")
                        lcl_OneWork.Location = New LocationInfo
                        ' The work location is read inside this work_info element only.
                        lcl_WorkLocation = GetXMLData(lcl_OneInfo, "location")

                        If lcl_WorkLocation <> "" Then

                            lcl_OneWork.Location.City = GetXMLData(lcl_WorkLocation, "city")
                            lcl_OneWork.Location.State = GetXMLData(lcl_WorkLocation, "state")
                            lcl_OneWork.Location.Country = GetXMLData(lcl_WorkLocation, "country")
                            lcl_OneWork.Location.ZipCode = GetXMLData(lcl_WorkLocation, "zip")

                        End If

                        ' Start and end dates are kept as the raw text.
                        lcl_OneWork.StartDate = GetXMLData(lcl_OneInfo, "start_date")
                        lcl_OneWork.EndDate = GetXMLData(lcl_OneInfo, "end_date")
                        ' The array length tracks WorkHistoryCount, as with the other lists.
                        ReDim Preserve Profiles(lcl_Counter).WorkHistory(Profiles(lcl_Counter).WorkHistoryCount)
                        .WorkHistory(Profiles(lcl_Counter).WorkHistoryCount) = lcl_OneWork
                        Profiles(lcl_Counter).WorkHistoryCount += 1
                        lcl_OneInfo = GetXMLData(lcl_TempInfo, "work_info", Profiles(lcl_Counter).WorkHistoryCount)

                    Loop

                End If

            End With

        Next

        ' Number of user blocks found, which is also the length of Profiles.
        ProcessProfiles = lcl_Count

    End Function

    ''' <summary>
    ''' Same block splitting as ProcessProfiles, using the event tags, whose closing tag is 8
    ''' characters long. Every parsed event gets the RSVPStatus passed in, NotSpecified by default.
    ''' </summary>
    Private Function ProcessEvents(ByRef Response As String, ByRef Events() As FacebookEvent, Optional ByVal RSVPStatus As RSVPStatus = FacebookRestClient.RSVPStatus.NotSpecified) As Integer

        Dim lcl_Count As Integer
        Dim lcl_Counter As Integer
        Dim lcl_EventArray(0) As String
        Dim lcl_TempResponse As String
        Dim lcl_EventInfo As String
        Dim lcl_Venue As String


        'Sort through response and create an array containing the info for each event.
        lcl_TempResponse = Response

        Do Until InStr(lcl_TempResponse, "<event>") = 0

            lcl_EventInfo = Mid(lcl_TempResponse, InStr(lcl_TempResponse, "<event>") - 1)
            lcl_EventInfo = Mid(lcl_EventInfo, 1, InStr(lcl_EventInfo, "</event>") - 1)
            ReDim Preserve lcl_EventArray(lcl_Count)
            lcl_EventArray(lcl_Count) = lcl_EventInfo
            lcl_TempResponse = Mid(lcl_TempResponse, InStr(lcl_TempResponse, "</event>") + 8)

            lcl_Count = lcl_Count + 1

        Loop

        ' An empty array when no event block was found.
        ReDim Events(0 To lcl_Count - 1)

        For lcl_Counter = 0 To lcl_Count - 1

            Events(lcl_Counter) = New FacebookEvent
            Events(lcl_Counter).EventID = GetXMLData(lcl_EventArray(lcl_Counter), "eid")
            Events(lcl_Counter).Name = GetXMLData(lcl_EventArray(lcl_Counter), "name")
            Events(lcl_Counter).TagLine = GetXMLData(lcl_EventArray(lcl_Counter), "tagline")
            Events(lcl_Counter).NetworkID = GetXMLData(lcl_EventArray(lcl_Counter), "nid")
            Events(lcl_Counter).Host = GetXMLData(lcl_EventArray(lcl_Counter), "host")
            Events(lcl_Counter).Description = GetXMLData(lcl_EventArray(lcl_Counter), "description")
            Events(lcl_Counter).EventType = GetXMLData(lcl_EventArray(lcl_Counter), "event_type")
            Events(lcl_Counter).EventSubtype = GetXMLData(lcl_EventArray(lcl_Counter), "event_subtype")
            Events(lcl_Counter).Location = GetXMLData(lcl_EventArray(lcl_Counter), "location")
            Events(lcl_Counter).SmallPicture = GetXMLData(lcl_EventArray(lcl_Counter), "pic_small")
            Events(lcl_Counter).MediumPicture = GetXMLData(lcl_EventArray(lcl_Counter), "pic")
            Events(lcl_Counter).LargePicture = GetXMLData(lcl_EventArray(lcl_Counter), "pic_large")
            ' Times go through DecodeFacebookTimestamp, so missing values become the epoch value.
            Events(lcl_Counter).StartTime = DecodeFacebookTimestamp(GetXMLData(lcl_EventArray(lcl_Counter), "start_time"))
            Events(lcl_Counter).EndTime = DecodeFacebookTimestamp(GetXMLData(lcl_EventArray(lcl_Counter), "end_time"))
            Events(lcl_Counter).UpdatedTime = DecodeFacebookTimestamp(GetXMLData(lcl_EventArray(lcl_Counter), "update_time"))
            Events(lcl_Counter).RSVP = RSVPStatus

            lcl_Venue = GetXMLData(lcl_EventArray(lcl_Counter), "venue")
            Events(lcl_Counter).Venue = New LocationInfo

            ' City, state and country are filled only when a non-empty venue element exists; they
            ' are looked up in the event's block.
            If lcl_Venue <> "" Then

                Events(lcl_Counter).Venue.City = GetXMLData(lcl_EventArray(lcl_Counter), "city")
                Events(lcl_Counter).Venue.State = GetXMLData(lcl_EventArray(lcl_Counter), "state")
                Events(lcl_Counter).Venue.Country = GetXMLData(lcl_EventArray(lcl_Counter), "country")

            End If

            Events(lcl_Counter).Creator = GetXMLData(lcl_EventArray(lcl_Counter), "creator")

        Next

        ' Number of event blocks found, which is also the length of Events.
        ProcessEvents = lcl_Count

    End Function

    ''' <summary>
    ''' Same block splitting as ProcessEvents, using the group tags, whose closing tag is also 8
    ''' characters long.
    ''' </summary>
    Private Function ProcessGroups(ByRef Response As String, ByRef Groups() As FacebookGroup) As Integer

        Dim lcl_Count As Integer
        Dim lcl_Counter As Integer
        Dim lcl_GroupArray(0) As String
        Dim lcl_TempResponse As String
        Dim lcl_GroupInfo As String
        Dim lcl_Venue As String


        'Sort through response and create an array containing the info for each group.
        lcl_TempResponse = Response

        Do Until InStr(lcl_TempResponse, "<group>") = 0

            lcl_GroupInfo = Mid(lcl_TempResponse, InStr(lcl_TempResponse, "<group>") - 1)
            lcl_GroupInfo = Mid(lcl_GroupInfo, 1, InStr(lcl_GroupInfo, "</group>") - 1)
            ReDim Preserve lcl_GroupArray(lcl_Count)
            lcl_GroupArray(lcl_Count) = lcl_GroupInfo
            lcl_TempResponse = Mid(lcl_TempResponse, InStr(lcl_TempResponse, "</group>") + 8)

            lcl_Count = lcl_Count + 1

        Loop

        ' An empty array when no group block was found.
        ReDim Groups(0 To lcl_Count - 1)

        For lcl_Counter = 0 To lcl_Count - 1

            Groups(lcl_Counter) = New FacebookGroup
            Groups(lcl_Counter).GroupID = GetXMLData(lcl_GroupArray(lcl_Counter), "gid")
            Groups(lcl_Counter).Name = GetXMLData(lcl_GroupArray(lcl_Counter), "name")
            Groups(lcl_Counter).NetworkID = GetXMLData(lcl_GroupArray(lcl_Counter), "nid")
            Groups(lcl_Counter).Description = GetXMLData(lcl_GroupArray(lcl_Counter), "description")
            Groups(lcl_Counter).GroupType = GetXMLData(lcl_GroupArray(lcl_Counter), "group_type")
            Groups(lcl_Counter).GroupSubType = GetXMLData(lcl_GroupArray(lcl_Counter), "group_subtype")
            Groups(lcl_Counter).RecentNews = GetXMLData(lcl_GroupArray(lcl_Counter), "recent_news")
            Groups(lcl_Counter).UpdatedTime = DecodeFacebookTimestamp(GetXMLData(lcl_GroupArray(lcl_Counter), "update_time"))
            Groups(lcl_Counter).Office = GetXMLData(lcl_GroupArray(lcl_Counter), "office")
            Groups(lcl_Counter).Website = GetXMLData(lcl_GroupArray(lcl_Counter), "website")
            Groups(lcl_Counter).SmallPicture = GetXMLData(lcl_GroupArray(lcl_Counter), "pic_small")
            Groups(lcl_Counter).MediumPicture = GetXMLData(lcl_GroupArray(lcl_Counter), "pic")
            Groups(lcl_Counter).LargePicture = GetXMLData(lcl_GroupArray(lcl_Counter), "pic_large")

            lcl_Venue = GetXMLData(lcl_GroupArray(lcl_Counter), "venue")
            Groups(lcl_Counter).Venue = New LocationInfo

            ' Group venues also fill Street, which event venues do not.
            If lcl_Venue <> "" Then

                Groups(lcl_Counter).Venue.Street = GetXMLData(lcl_GroupArray(lcl_Counter), "street")
                Groups(lcl_Counter).Venue.City = GetXMLData(lcl_GroupArray(lcl_Counter), "city")
                Groups(lcl_Counter).Venue.State = GetXMLData(lcl_GroupArray(lcl_Counter), "state")
                Groups(lcl_Counter).Venue.Country = GetXMLData(lcl_GroupArray(lcl_Counter), "country")

            End If

            Groups(lcl_Counter).Creator = GetXMLData(lcl_GroupArray(lcl_Counter), "creator")

        Next

        ' Number of group blocks found, which is also the length of Groups.
        ProcessGroups = lcl_Count

    End Function

    ''' <summary>
    ''' Adds feed image fields for at most the first four items, numbered from 1. Items with an
    ''' empty ImageLocation are skipped but keep their slot, so items A, empty, C send image_1 and
    ''' image_3.
    ''' </summary>
    Private Sub ProcessImages(ByRef Parameters As NameValueCollection, ByRef FeedItems() As FeedItem)

        Dim lcl_Counter As Integer


        'Process all passed FeedItems.
        'Add the elements into the data stream if the FeedItem will be used.
        For lcl_Counter = 0 To FeedItems.Length - 1

            ' Stops at the fifth item, index 4, since the numbering only runs from image_1 to
            ' image_4.
            If (lcl_Counter + 1) > 4 Then Exit For

            If FeedItems(lcl_Counter).ImageLocation <> "" Then

                Parameters.Add("image_" & (lcl_Counter + 1), FeedItems(lcl_Counter).ImageLocation)
                ' Each image's link is sent under the same number, even when it is empty.
                Parameters.Add("image_" & (lcl_Counter + 1) & "_link", FeedItems(lcl_Counter).ImageLink)

            End If

        Next

    End Sub

    ''' <summary>
    ''' Sends one API call: adds the standard fields to the given collection, signs them, posts them
    ''' form-encoded and returns the reply as text. A signing failure or any transport exception
    ''' returns an empty string, which holds no error element, so callers read empty values rather
    ''' than an error.
    ''' </summary>
    Private Function callRemoteMethod(ByVal MethodName As String, Optional ByVal Parameters As NameValueCollection = Nothing, Optional ByVal UseSSL As Boolean = True) As String

        Dim lcl_Counter As Integer
        Dim lcl_Data() As Byte
        Dim lcl_Signature As String

        Dim lcl_ReturnData() As Byte
        Dim lcl_ReturnString As String
        Dim lcl_Response As Module_Network.WebClient


        If Parameters Is Nothing Then

            ' The caller's collection is changed by the lines below, which is why each call site
            ' builds a new one.
            Parameters = New NameValueCollection

        End If

        'Generate a new request ID...
        m_RequestNumber = m_RequestNumber + 1 + CInt(Rnd() * 10)

        ' api_key, method, session_key, call_id and v belong to the signed set, so they must be
        ' added before GenerateSignature runs.
        Parameters.Add("api_key", m_APIKey)
        Parameters.Add("method", MethodName)
        Parameters.Add("session_key", m_SessionKey)
        Parameters.Add("call_id", m_RequestNumber)
        Parameters.Add("v", "1.0")

        'Attempt to generate a signature...
        Try

            lcl_Signature = GenerateSignature(Parameters)

        Catch lcl_Exception As Exception

            callRemoteMethod = ""
            Exit Function

        End Try

        ' Added after signing, so sig is not hashed into itself.
        Parameters.Add("sig", lcl_Signature)


        lcl_ReturnString = ""
        lcl_Response = New Module_Network.WebClient


        ' Fields are joined as key=value pairs separated by &, in the order they were added.
        For lcl_Counter = 0 To Parameters.Count - 1

            If lcl_ReturnString <> "" Then lcl_ReturnString = lcl_ReturnString & "&"
            lcl_ReturnString = lcl_ReturnString & Parameters.Keys(lcl_Counter) & "=" & Parameters(lcl_Counter)

        Next

        lcl_Response.Headers.Add("Content-Type", "application/x-www-form-urlencoded")

        lcl_Data = Encoding.ASCII.GetBytes(lcl_ReturnString)

        Try

            ' Every call in this file uses the default, so requests go over https.
            If UseSSL = False Then

                lcl_ReturnData = lcl_Response.UploadData(ServerAddress("http://api.facebook.com") & "/restserver.php", "POST", lcl_Data)

            Else

                lcl_ReturnData = lcl_Response.UploadData(ServerAddress("https://api.facebook.com") & "/restserver.php", "POST", lcl_Data)

            End If

        Catch lcl_Exception As Exception

            'Unable to send data...
            callRemoteMethod = ""
            Exit Function

        End Try

        'Return the response...
        callRemoteMethod = Encoding.ASCII.GetString(lcl_ReturnData)

    End Function

    ''' <summary>
    ''' Builds the MD5 request signature: keys sorted, each key=value pair joined with no separator,
    ''' the secret appended, then hashed and written as 32 lowercase hex digits. Example: keys v,
    ''' method and api_key sort to api_key, method, v, giving api_key=…method=…v=1.0 followed by the
    ''' secret.
    ''' </summary>
    Private Function GenerateSignature(ByRef Parameters As NameValueCollection) As String

        Dim lcl_TextToHash As String
        Dim lcl_Counter As Integer
        Dim lcl_ItemArray As Byte()
        Dim lcl_MD5 As MD5CryptoServiceProvider
        Dim lcl_MD5String As String
        Dim lcl_MD5Value As String
        ' Dim a(n) gives n+1 slots, so one slot stays Nothing; it sorts first and the empty test
        ' below skips it.
        Dim lcl_KeyArray(Parameters.Count) As String


        For lcl_Counter = 0 To Parameters.Count - 1

            lcl_KeyArray(lcl_Counter) = Parameters.Keys(lcl_Counter)

        Next

        'Sort the array of parameters being used...
        Array.Sort(lcl_KeyArray)

        lcl_TextToHash = ""

        'Generate the secret to be hashed...
        For lcl_Counter = 0 To lcl_KeyArray.Length - 1

            If lcl_KeyArray(lcl_Counter) <> "" Then

                ' Item returns the value stored for the key; a key added twice would come back as
                ' both values joined by a comma.
                lcl_TextToHash = lcl_TextToHash & lcl_KeyArray(lcl_Counter) & "=" & Parameters.Item(lcl_KeyArray(lcl_Counter))

            End If

        Next

        ' Trim removes spaces at either end of the joined text before hashing.
        lcl_TextToHash = Trim(lcl_TextToHash & m_Secret)

        'Hash the signature...
        lcl_MD5 = New MD5CryptoServiceProvider
        ' The text is turned into ASCII bytes before hashing.
        lcl_ItemArray = lcl_MD5.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(lcl_TextToHash))

        'Format the signature...
        lcl_MD5Value = ""

        For lcl_Counter = 0 To lcl_ItemArray.Length - 1

            ' Hex drops leading zeros, so each byte is padded to two digits: 10 gives A, then 0A,
            ' lowercased later to 0a.
            lcl_MD5String = Hex(lcl_ItemArray(lcl_Counter))
            If Len(lcl_MD5String) < 2 Then lcl_MD5String = "0" & lcl_MD5String
            lcl_MD5Value = lcl_MD5Value & lcl_MD5String

        Next

        'Return the result...
        GenerateSignature = lcl_MD5Value.ToLower

    End Function

    ''' <summary>
    ''' An error reply is recognised by an error_response opening tag followed by a space; InStr's
    ''' position counts as True when non-zero.
    ''' </summary>
    Private Function IsFacebookError(ByRef Response As String) As Boolean

        If InStr(Response, "<error_response ") Then IsFacebookError = True

    End Function

    ''' <summary>
    ''' Called at the start of each API method, so the error fields only ever describe the current
    ''' call.
    ''' </summary>
    Private Sub ClearLastError()

        'Clears any existing error data.

        m_LastErrorNumber = 0
        m_LastErrorFunction = ""
        m_LastErrorMessage = ""
        m_FunctionLastError = False

    End Sub

    ''' <summary>
    ''' Fills the error fields from an error reply: code and message directly, and the failing
    ''' method's name from the arg entry whose key is method. The error flag is set last, after
    ''' every lookup.
    ''' </summary>
    Private Sub ParseFacebookError(ByRef Response As String)

        Dim lcl_Counter As Integer
        Dim lcl_Argument As String


        'Validate Response string...
        If Not IsFacebookError(Response) Then Exit Sub

        'Retrieve standard information from Response...
        m_LastErrorNumber = GetXMLData(Response, "error_code")
        ' The error code above is converted from text into the Integer field implicitly.
        m_LastErrorMessage = GetXMLData(Response, "error_msg")

        'Attempt to retireve extra information...
        lcl_Argument = GetXMLData(Response, "arg")

        ' Walks the arg elements by skip count until one has the key method. Example: if the
        ' second arg has it, index 0 is checked, the counter becomes 1, and the second arg's value
        ' is taken.
        Do Until lcl_Argument = ""

            If GetXMLData(lcl_Argument, "key") = "method" Then

                m_LastErrorFunction = GetXMLData(lcl_Argument, "value")
                Exit Do

            Else

                lcl_Counter = lcl_Counter + 1
                lcl_Argument = GetXMLData(Response, "arg", lcl_Counter)

            End If

        Loop

        ' Set even when no method argument was found, so ErrorReturned reflects any parsed error
        ' reply.
        m_FunctionLastError = True

    End Sub

    'Members for holding returned data...

    Public Structure SessionInformation

        ''' <summary>
        ''' Everything CurrentSession saves. The user ID and the logged-in flag are not stored and
        ''' are rebuilt on restore.
        ''' </summary>
        Public SessionKey As String
        Public AuthToken As String
        ''' <summary>
        ''' Saved so a restored client keeps raising call_id from this value.
        ''' </summary>
        Public RequestNumber As Integer
        ''' <summary>
        ''' Local time; the epoch value means the session does not expire, as InfiniteSession
        ''' reports.
        ''' </summary>
        Public SessionExpires As DateTime

    End Structure

    Public Enum ApplicationPermission

        ''' <summary>
        ''' The values are 1, 2 and 4, but ExtendedPermissionURL and usersHasAppPermission match
        ''' single values only.
        ''' </summary>
        PermissionToUpdateStatus = 1
        PermissionToUploadPhotos = 2
        PermissionToCreateListings = 4

    End Enum

    Public Enum RelationshipStatus

        ''' <summary>
        ''' ProcessProfiles assigns exactly one of these; Unspecified also covers text it does not
        ''' recognise.
        ''' </summary>
        Unspecified = 0
        IsSingle = 1
        InARelationship = 2
        InAnOpenRelationship = 4
        Engaged = 8
        Married = 16
        ItsComplicated = 32

    End Enum

    Public Enum LookingFor

        ''' <summary>
        ''' Flags: ProcessProfiles Or-s several values together, so Friendship Or Dating gives 5.
        ''' </summary>
        Unspecified = 0
        Friendship = 1
        Relationship = 2
        Dating = 4
        RandomPlay = 8
        WhateverICanGet = 16

    End Enum

    Public Enum Gender

        ''' <summary>
        ''' Used singly for a profile's own gender and as Or-ed flags in LookingForGenders, where
        ''' both together give 3.
        ''' </summary>
        Unspecified = 0
        Male = 1
        Female = 2

    End Enum

    Public Structure LocationInfo

        ''' <summary>
        ''' Street is filled only for group venues; profile and work locations fill ZipCode, and
        ''' event venues fill neither.
        ''' </summary>
        Public Street As String
        Public City As String
        Public State As String
        Public Country As String
        Public ZipCode As String

    End Structure

    Public Enum AffiliationType

        ''' <summary>
        ''' A type text ProcessProfiles does not recognise leaves the field at 0.
        ''' </summary>
        College = 1
        HighSchool = 2
        Work = 3
        Geography = 4

    End Enum

    Public Structure AffiliationInfo

        Public AffiliationType As AffiliationType
        Public Name As String
        Public Status As String
        Public Year As String
        ''' <summary>
        ''' Network ID of the affiliation, copied from the nid element as text.
        ''' </summary>
        Public NID As String

    End Structure

    Public Structure SchoolInfo

        ''' <summary>
        ''' ID is filled only for the two high-school entries. Concentrations is a comma-and-space
        ''' list built by ProcessProfiles.
        ''' </summary>
        Public ID As String
        Public Name As String
        Public GraduationYear As String
        Public Concentrations As String

    End Structure

    Public Structure WorkInfo

        Public CompanyName As String
        Public Position As String
        Public Description As String
        Public Location As LocationInfo
        ''' <summary>
        ''' Kept as the text the server sent, not parsed into dates.
        ''' </summary>
        Public StartDate As String
        Public EndDate As String

    End Structure

    Public Structure UserStatus

        Public Status As String
        ''' <summary>
        ''' Local time, converted from epoch seconds.
        ''' </summary>
        Public UpdateTime As DateTime

    End Structure

    Public Structure FacebookProfile

        Public UserID As String

        Public Firstname As String
        Public Lastname As String

        Public Gender As Gender

        Public LookingFor As LookingFor
        ''' <summary>
        ''' Flags value built with Or from the Gender members.
        ''' </summary>
        Public LookingForGenders As Gender

        ''' <summary>
        ''' AffiliationCount, EducationCount and WorkHistoryCount give the used length of their
        ''' arrays, which stay Nothing while the count is 0.
        ''' </summary>
        Public AffiliationCount As Integer
        Public Affiliations() As AffiliationInfo
        Public SignificantOtherID As String

        ''' <summary>
        ''' Kept as the server's text, not parsed into a date.
        ''' </summary>
        Public Birthday As String

        Public PictureSmallURL As String
        Public PictureURL As String
        Public PictureBigURL As String
        Public PictureSquareURL As String

        Public RelationshipStatus As RelationshipStatus

        ''' <summary>
        ''' Local time converted from epoch seconds; the epoch value when missing.
        ''' </summary>
        Public ProfileUpdateTime As DateTime

        'Most recent status from the User
        Public CurrentStatus As UserStatus

        'Profile Flags
        Public IsApplicationUser As Boolean
        Public HasAddedApplication As Boolean

        'Web/Mobile information
        Public WebProfileLink As String
        ''' <summary>
        ''' These links are built from UserID by ProcessProfiles rather than taken from the reply.
        ''' </summary>
        Public WebPokeLink As String
        Public WebAddFriendLink As String
        Public WebSendMessageLink As String
        Public WebPicturesOfUserLink As String
        Public WebPicturesByUserLink As String
        Public WebPostOnUserWallLink As String
        Public WebNotesByUserLink As String

        'Locations
        Public CurrentLocation As LocationInfo
        Public HometownLocation As LocationInfo

        'Education history
        Public HighSchool1 As SchoolInfo
        ''' <summary>
        ''' Both high-school entries share the one grad_year value from hs_info.
        ''' </summary>
        Public HighSchool2 As SchoolInfo
        Public EducationCount As Integer
        Public EducationInfo() As SchoolInfo

        'Work history
        Public WorkHistoryCount As Integer
        Public WorkHistory() As WorkInfo

        'Info about the user
        Public Religion As String
        Public PoliticalViews As String

        Public Interests As String
        Public Activities As String

        Public FavoriteBooks As String
        Public FavoriteMovies As String
        Public FavoriteMusic As String
        Public FavoriteTVShows As String
        Public FavoriteQuotes As String

        Public AboutMe As String

        ''' <summary>
        ''' 0 when the reply has no value for the count.
        ''' </summary>
        Public NotesCount As Integer
        Public WallCount As Integer

    End Structure

    Public Enum RSVPStatus

        ''' <summary>
        ''' Only one value is set per event; NotSpecified means the events were fetched without a
        ''' status filter.
        ''' </summary>
        NotSpecified = 0
        Attending = 1
        Unsure = 2
        Declined = 4
        NotReplied = 8

    End Enum

    Public Structure FacebookEvent

        Public EventID As String
        Public Name As String
        Public TagLine As String
        Public NetworkID As String
        Public SmallPicture As String
        Public MediumPicture As String
        Public LargePicture As String
        Public Host As String
        Public Description As String
        Public EventType As String
        Public EventSubtype As String
        Public Creator As String

        Public UpdatedTime As DateTime

        Public Location As String
        Public StartTime As DateTime
        Public EndTime As DateTime
        Public Venue As LocationInfo
        ''' <summary>
        ''' Copied from the filter eventsGet used, not read from the reply.
        ''' </summary>
        Public RSVP As RSVPStatus

    End Structure

    Public Enum MembershipType

        ''' <summary>
        ''' The zero value, so a GroupMembership left at its default reads as NotReplied.
        ''' </summary>
        NotReplied = 0
        Member = 1
        Officer = 2
        Admin = 4

    End Enum

    Public Structure FacebookGroup

        Public GroupID As String
        Public Name As String
        Public NetworkID As String
        Public Description As String
        Public GroupType As String
        Public GroupSubType As String
        Public RecentNews As String

        Public SmallPicture As String
        Public MediumPicture As String
        Public LargePicture As String

        Public Creator As String

        Public UpdatedTime As DateTime

        Public Office As String
        Public Website As String
        Public Venue As LocationInfo

    End Structure

    Public Structure GroupMembership

        Public UserID As String
        ''' <summary>
        ''' One role per entry; a user in several sections gets several entries.
        ''' </summary>
        Public MembershipType As MembershipType

    End Structure

    Public Structure EventMembership

        Public UserID As String
        ''' <summary>
        ''' Set from the reply section the user was listed in.
        ''' </summary>
        Public RSVPStatus As RSVPStatus

    End Structure

    Public Structure FeedItem

        ''' <summary>
        ''' Only the first four FeedItems in an array are sent, and only when ImageLocation is
        ''' non-empty.
        ''' </summary>
        Public ImageLocation As String
        Public ImageLink As String

    End Structure

    Public Structure PhotoAlbum

        Public Name As String
        Public AlbumID As String
        Public CoverPhotoID As String
        Public Created As DateTime
        Public Modified As DateTime
        Public Description As String
        Public Location As String
        ''' <summary>
        ''' Filled from the size element's text by implicit conversion.
        ''' </summary>
        Public Size As Integer

    End Structure

    Public Structure Photo

        Public PhotoID As String
        Public AlbumID As String
        ''' <summary>
        ''' Link and the three source addresses have their &amp;amp; entities already turned back
        ''' into &amp;.
        ''' </summary>
        Public Link As String
        Public SmallSource As String
        Public MediumSource As String
        Public LargeSource As String
        Public Caption As String
        ''' <summary>
        ''' Local time converted from epoch seconds.
        ''' </summary>
        Public Created As DateTime
        Public Owner As String

    End Structure

    Public Structure PhotoTag

        Public PhotoID As String
        ''' <summary>
        ''' Digits are sent as a user ID; any other text is sent as tag text, as photosAddTag
        ''' decides.
        ''' </summary>
        Public User As String
        ''' <summary>
        ''' Sent as the x and y fields.
        ''' </summary>
        Public Position As Point

    End Structure

    Public Structure FriendRelation

        Public UserID1 As String
        Public UserID2 As String
        ''' <summary>
        ''' True only when the reply's are_friends text is 1.
        ''' </summary>
        Public AreFriends As Boolean

    End Structure

    Public Structure UpdateIDMapping

        Public OldID As String
        Public NewID As String

    End Structure

    Public Structure Statistics

        Public UnreadMessages As Integer
        ''' <summary>
        ''' Local time from epoch seconds; left at its default when the messages section is missing.
        ''' </summary>
        Public LastMessageTime As DateTime

        Public UnreadPokes As Integer
        Public LastPokeTime As DateTime

        Public UnreadShares As Integer
        Public LastShareTime As DateTime

        ''' <summary>
        ''' Each array holds one Nothing entry when notificationsGet finds no IDs of that kind.
        ''' </summary>
        Public FriendRequests() As String
        Public GroupInvites() As String
        Public EventInvites() As String

    End Structure

    Public Enum ParkingInfo

        ''' <summary>
        ''' Street, Lot and Valet are 1, 2 and 4, so several can be combined with Or; None is 0.
        ''' </summary>
        Valet = 4
        Lot = 2
        Street = 1
        None = 0

    End Enum

    Public Structure OperatingHours

        Public Day As DayOfWeek
        Public OpenTime1 As Date
        Public CloseTime1 As Date
        Public OpenTime2 As Date
        Public CloseTime2 As Date

    End Structure

    Public Enum Attire

        Unspecified = 0
        Casual = 1
        Dressy = 2

    End Enum

    Public Enum PaymentOption

        None = 0
        ''' <summary>
        ''' CashOnly through Discover are powers of two from 1 to 16, so several can be combined
        ''' with Or; None is 0.
        ''' </summary>
        CashOnly = 1
        Visa = 2
        MasterCard = 4
        AmericanExpress = 8
        Discover = 16

    End Enum

    Public Enum PriceRange

        Unspecified = 0
        ''' <summary>
        ''' Powers of two from 1 to 8, so values can be combined with Or.
        ''' </summary>
        Cheap = 1
        Medium = 2
        High = 4
        Expensive = 8

    End Enum

    Public Enum RestaurantSpecialties

        Unspecified = 0
        ''' <summary>
        ''' Powers of two from 1 to 8, so several meals can be combined with Or.
        ''' </summary>
        Breakfast = 1
        Lunch = 2
        Dinner = 4
        Drinks = 8

    End Enum

    Public Enum RestaurantServices

        Unspecified = 0
        ''' <summary>
        ''' Powers of two from 1 to 256, so several services can be combined with Or.
        ''' </summary>
        Reserve = 1
        Walkins = 2
        Groups = 4
        Kids = 8
        Takeout = 16
        Delivery = 32
        Catering = 64
        Waiter = 128
        Outdoor = 256

    End Enum

    Public Structure FacebookPage

        ''' <summary>
        ''' Member names mirror the field list pagesGetInfo requests, for example company_overview
        ''' and CompanyOverview.
        ''' </summary>
        Public PageID As String
        Public Name As String
        Public PictureSmallURL As String
        Public PictureURL As String
        Public PictureSquareURL As String
        Public PictureBigURL As String
        Public PictureLargeURL As String

        Public Type As String
        Public Website As String

        'Profile Flags
        Public HasAddedApp As Boolean

        'Business information
        Public Founded As String
        Public CompanyOverview As String
        Public Mission As String
        Public Products As String
        Public Location As LocationInfo
        Public Parking As ParkingInfo
        Public PublicTransit As String
        Public OperatingHours() As OperatingHours
        Public Attire As Attire
        Public PaymentOptions As PaymentOption
        Public CulinaryTeam As String
        Public GeneralManager As String
        Public PriceRange As PriceRange
        Public RestaurantServices As RestaurantServices
        Public RestaurantSpecialties As RestaurantSpecialties

        'Movie information
        Public ReleaseDate As String
        Public Starring As String
        Public Genre As String
        Public ScreenplayBy As String
        Public DirectedBy As String
        Public ProducedBy As String
        Public Awards As String
        Public Studio As String
        Public PlotOutline As String
        Public Network As String
        Public Season As String
        Public Schedule As String
        Public WrittenBy As String

        'Band information
        Public BandMembers As String
        Public Hometown As String
        Public CurrentLocation As String
        Public RecordLabel As String
        Public BookingAgent As String
        Public ArtistsWeLike As String
        Public Influences As String
        Public BandInterests As String
        Public Biography As String

        'Bio fields
        Public Affiliation As String
        Public Birthday As String
        Public PersonalInfo As String
        Public PersonalInterests As String
        Public Members As String

        'Car specific
        Public Built As String 'doesn't appear to be documented by the API
        Public Features As String 'doesn't appear to be documented by the API
        Public MilesPerGallon As String 'doesn't appear to be documented by the API

        Public GeneralInfo As String

    End Structure

End Class
