' Wraps the OneNote and Live REST services so the program can push worksheet images into a OneNote
' notebook. The token methods send GET requests to the login host, exchanging an authorization
' code or a refresh token for an access token. Later calls send that token as a Bearer header. An
' upload first looks up a section id in the SQLite cache; if none is cached it creates the section
' on the server, or finds it by name after a 409 conflict. It then posts a multipart page holding
' HTML and a PNG, while a replace patches the image and title of an existing page. Ids returned by
' the server are written back through SqliteHelper and the global notebook id, and a 404 reply
' removes the cached id so a later call creates it again.
Imports Microsoft.Ink
Imports System.Web.Script.Serialization
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Collections.Specialized
Friend NotInheritable Class OnenoteAPI

    ''' <summary>
    ''' The permissions asked for in every token request; wl.offline_access is the scope under which
    ''' the login service also returns a refresh token.
    ''' </summary>
    Const scope As String = "office.onenote_update wl.offline_access"

    ''' <summary>
    ''' Sent in plain text in the query string of GetToken and GetRefreshToken, together with
    ''' client_secret.
    ''' </summary>
    Const client_id As String = "YOUR_CLIENT_ID"
    Const client_secret As String = "YOUR_CLIENT_SECRET"
    ''' <summary>
    ''' The sign-in, user and notebook service hosts: registry settings read as the program's network settings
    ''' are, so a run can point them at another machine.
    ''' </summary>
    Public Shared ReadOnly Property LiveLoginUrl As String
        Get
            Return GetNetworkSetting("OneNoteLoginUrl", "https://login.live.com")
        End Get
    End Property
    Public Shared ReadOnly Property LiveApiUrl As String
        Get
            Return GetNetworkSetting("OneNoteUserUrl", "https://apis.live.net")
        End Get
    End Property
    Public Shared ReadOnly Property OneNoteApiUrl As String
        Get
            Return GetNetworkSetting("OneNoteApiUrl", "https://www.onenote.com")
        End Get
    End Property
    ''' <summary>
    ''' Gives other code the constant client id, for example to build the sign-in request that
    ''' yields the authorization code.
    ''' </summary>
    Public Shared Function GetClientId() As String
        Return client_id
    End Function
    Public Shared Function GetClientSecret() As String
        Return client_secret
    End Function
    ''' <summary>
    ''' Fetches the signed-in user's profile with a GET request that carries the token in the query
    ''' string. On success it fills usrName and usrId from the JSON "name" and "id" fields and
    ''' returns True. On a WebException it logs the failure and returns False, leaving both ByRef
    ''' values unchanged. A reply without "name" or "id" raises KeyNotFoundException, which is not
    ''' caught here.
    ''' </summary>
    Public Shared Function GetUserInfo(access_token As String, ByRef usrName As String, ByRef usrId As String) As Boolean
        Dim target As String
        ' The token is appended to the query string, so this request needs no Authorization
        ' header.
        target = LiveApiUrl & "/v5.0/"

        target += "me"
        target += "?access_token=" + access_token

        Try
            ' Create the request.

            Dim RequestMe As WebRequest = WebRequest.Create(target)

            ' Use windows credentials.
            RequestMe.Credentials = CredentialCache.DefaultCredentials

            ' Get the response.
            Dim response As WebResponse = RequestMe.GetResponse()
            ' Display the status.
            ConsoleWriteLine((DirectCast(response, HttpWebResponse)).StatusDescription)

            ' Get the response stream.
            Dim ResponseStream As Stream = response.GetResponseStream()

            ' Open the stream using a StreamReader for easy access.
            Dim reader As New StreamReader(ResponseStream)
            ' Read the content.
            Dim Get_response__1 As String
            Get_response__1 = reader.ReadToEnd()

            ' Display the content.
            ConsoleWriteLine(Get_response__1)
            ' A JSON object becomes a Dictionary(Of String, Object), so each value is an Object
            ' that the following lines convert to String on assignment.
            Dim rc As Dictionary(Of String, Object) = deserializeJson(Get_response__1)
            For Each k As String In rc.Keys
                Dim v As String = rc(k)
                ConsoleWriteLine(k + " : " + v)
            Next

            usrName = rc("name")
            usrId = rc("id")
            ' Clean up the streams.
            reader.Close()
            response.Close()
        Catch e As WebException
            Dim sbResp As HttpWebResponse = e.Response
            ' Only the part before "?" is logged, so the access token in the query string stays
            ' out of the log.
            g_WriteLog(target.Split("?"c)(0))
            If Not sbResp Is Nothing Then
                g_WriteLog(sbResp.StatusDescription)
            End If
            g_WriteLog(e.Message)
            ' Returning here skips the Close calls, and the out parameters keep whatever the
            ' caller passed in.
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Trades a stored refresh token for a new access token and refresh token using the
    ''' refresh_token grant. It returns True on success, even when the reply lacks one of the
    ''' tokens. On a WebException it returns False after logging the URL without its query string.
    ''' </summary>
    Public Shared Function GetRefreshToken(refresh_token As String, ByRef access_token As String, ByRef refresh_token2 As String) As Boolean
        Dim target As String
        ' The placeholders are filled out of order: {0} client_id, {1} client_secret, {3} scope,
        ' and {2} the refresh token at the end. The redirect_uri is the desktop redirect page on
        ' the same login host as the token endpoint.
        target = String.Format(LiveLoginUrl & "/oauth20_token.srf?client_id={0}&client_secret={1}&scope={3}&redirect_uri=" & LiveLoginUrl & "/oauth20_desktop.srf&grant_type=refresh_token&refresh_token={2}",
                    client_id, client_secret, refresh_token, scope)

        Try
            ' Create the request.

            Dim RequestMe As WebRequest = WebRequest.Create(target)

            ' Use windows credentials.
            RequestMe.Credentials = CredentialCache.DefaultCredentials

            ' Get the response.
            Dim response As WebResponse = RequestMe.GetResponse()
            ' Display the status.
            ConsoleWriteLine((DirectCast(response, HttpWebResponse)).StatusDescription)

            ' Get the response stream.
            Dim ResponseStream As Stream = response.GetResponseStream()

            ' Open the stream using a StreamReader for easy access.
            Dim reader As New StreamReader(ResponseStream)
            ' Read the content.
            Dim Get_response__1 As String
            Get_response__1 = reader.ReadToEnd()

            ' Display the content.
            ConsoleWriteLine(Get_response__1)
            Dim rc As Dictionary(Of String, Object) = deserializeJson(Get_response__1)
            For Each k As String In rc.Keys
                Dim v As String = rc(k)
                ConsoleWriteLine(k + " : " + v)
            Next

            ' Each token is copied only when the key is present, so a reply that omits
            ' refresh_token leaves the caller's refresh_token2 as it was.
            If rc.ContainsKey("access_token") = True Then
                access_token = rc("access_token")
            End If
            If rc.ContainsKey("refresh_token") = True Then
                refresh_token2 = rc("refresh_token")
            End If
            ' Clean up the streams.
            reader.Close()
            response.Close()
        Catch e As WebException
            Dim sbResp As HttpWebResponse = e.Response
            ' Splitting at "?" keeps the client secret and refresh token out of the log.
            g_WriteLog(target.Split("?"c)(0))
            If Not sbResp Is Nothing Then
                g_WriteLog(sbResp.StatusDescription)
            End If
            g_WriteLog(e.Message)
            Return False
        End Try

        Return True

    End Function
    ''' <summary>
    ''' Exchanges the authorization code from the sign-in step for the first access token and
    ''' refresh token, using the authorization_code grant. Its request, parsing and error handling
    ''' match GetRefreshToken. The redirect_uri must be the same desktop redirect used when the code
    ''' was issued, or the service rejects the exchange.
    ''' </summary>
    Public Shared Function GetToken(auth_code As String, ByRef access_token As String, ByRef refresh_token As String) As Boolean

        Dim target As String
        ' Same placeholder order as in GetRefreshToken: {2} is the authorization code and {3} is
        ' the scope.
        target = String.Format(LiveLoginUrl & "/oauth20_token.srf?client_id={0}&client_secret={1}&scope={3}&redirect_uri=" & LiveLoginUrl & "/oauth20_desktop.srf&grant_type=authorization_code&code={2}",
                               client_id, client_secret, auth_code, scope)

        Try
            ' Create the request.

            Dim RequestMe As WebRequest = WebRequest.Create(target)

            ' Use windows credentials.
            RequestMe.Credentials = CredentialCache.DefaultCredentials

            ' Get the response.
            Dim response As WebResponse = RequestMe.GetResponse()

            ConsoleWriteLine((DirectCast(response, HttpWebResponse)).StatusDescription)


            ' Get the response stream.
            Dim ResponseStream As Stream = response.GetResponseStream()

            ' Open the stream using a StreamReader for easy access.
            Dim reader As New StreamReader(ResponseStream)
            ' Read the content.
            Dim Get_response__1 As String
            Get_response__1 = reader.ReadToEnd()

            ' Display the content.
            ConsoleWriteLine(Get_response__1)
            Dim rc As Dictionary(Of String, Object) = deserializeJson(Get_response__1)
            For Each k As String In rc.Keys
                Dim v As String = rc(k)
                ConsoleWriteLine(k + " : " + v)
            Next

            ' Like GetRefreshToken, each ByRef token is set only if it appears in the reply.
            If rc.ContainsKey("access_token") = True Then
                access_token = rc("access_token")
            End If
            If rc.ContainsKey("refresh_token") = True Then
                refresh_token = rc("refresh_token")
            End If
            ' Clean up the streams.
            reader.Close()
            response.Close()
        Catch e As WebException
            Dim sbResp As HttpWebResponse = e.Response
            g_WriteLog(target.Split("?"c)(0))
            If Not sbResp Is Nothing Then
                g_WriteLog(sbResp.StatusDescription)
            End If
            g_WriteLog(e.Message)
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Finds or creates the OneNote section for the book and then uploads one page into it. The
    ''' section id is cached in SQLite, keyed by gB.bookId, the global notebook id and the global
    ''' user id. When no id is cached, CreateSection is called and the id it stores is read back.
    ''' The return value is a nonzero CreateSection code, or else the status from the page upload
    ''' overload.
    ''' </summary>
    Public Shared Function UploadFIle(pageIdx As Integer, gB As CRedo, ws As CWorkSheet, srcFile As String, sectionName As String, srcPageId As String, targetFile As String) As Integer
        ' The access token for the upload comes from the SQLite store, not from a parameter, so a
        ' token must have been saved before this is called.
        Dim at = SqliteHelper.SelectOneNoteTableByauthtoken()
        Dim id As String = SqliteHelper.SelectOneNoteTargetSectionId(gB.bookId, g_OneNoteNotebookId, g_OneNoteUsrID)
        If id = String.Empty Then
            ConsoleWriteLine("Section Not Found Create =========== sectionName={0} notebookid={1}", sectionName, g_OneNoteNotebookId)
            ' A missing or empty name falls back to a localized string from the program's
            ' resources.
            If sectionName Is Nothing OrElse sectionName.Equals("") Then
                sectionName = BizCom.CBizCom.PSMGetString(1135)

            End If
            Dim rc As Integer
            rc = OnenoteAPI.CreateSection(at, g_OneNoteNotebookId, sectionName, gB, ws)
            ' CreateSection returns 0 only after writing the new id into SQLite, so the id is read
            ' back from the same table instead of being returned.
            If rc = 0 Then
                id = SqliteHelper.SelectOneNoteTargetSectionId(gB.bookId, g_OneNoteNotebookId, g_OneNoteUsrID)
            Else
                Return rc
            End If
        End If
        ConsoleWriteLine("UPloading =========== sectionid={0} notebookid={1}", id, g_OneNoteNotebookId)
        Dim cnt As Integer
        ' Calls the overload whose third argument is a token string.
        cnt = UploadFIle(pageIdx, ws, at, srcFile, id, srcPageId, targetFile)
        Return cnt
    End Function
    ''' <summary>
    ''' Posts a new OneNote page into section_id with the image in srcFile. The page is HTML whose
    ''' img tag points at the multipart part named image1, which HttpUploadFile fills with the PNG.
    ''' It returns 0 after storing the new page id for the worksheet. Otherwise it returns an HTTP
    ''' status code, a WebExceptionStatus value or -1. The source file is deleted afterwards
    ''' whatever the outcome, except on the early -1 return when the reply cannot be parsed.
    ''' </summary>
    Public Shared Function UploadFIle(pageIdx As Integer, ws As CWorkSheet, access_token As String, srcFile As String, section_id As String, srcPageId As String, targetFile As String) As Integer
        Dim target As String
        target = String.Format(OneNoteApiUrl & "/api/v1.0/sections/{0}/pages", section_id)
        Dim cnt As Integer = 0
        ConsoleWriteLine("Update URL = {0}", target)

        Dim image_Id As String = "image1"
        ' Day-month-year; used only in the visible page title.
        Dim yyyy_mm_dd As String = Date.Now.ToString("dd-MM-yyyy")
        ' The "o" format gives an ISO 8601 round-trip timestamp with the time zone offset, used
        ' for the page's created metadata.
        Dim created As String = Date.Now.ToString("o")
        Dim presentation As String = "<html>"
        presentation += "<head>"
        ' The title reads as the worksheet title, a two-digit page number and today's date. For
        ' example, title "Plan" with pageIdx 3 gives "Plan-03 (dd-MM-yyyy)".
        presentation += "<title data-id='titleID'>" + ws.title + "-" + pageIdx.ToString("00") + " (" + yyyy_mm_dd + ")</title>"
        presentation += "<meta name=""created"" content=""" + created + """/>"
        presentation += "</head>"
        presentation += "<body>"
        ' "name:image1" refers to the multipart part whose name is image_Id; HttpUploadFile is
        ' called below with that same name for the file part.
        presentation += "<img data-id='" + image_Id + "' src=""name:" + image_Id + """ alt=""A beautiful logo""  />"
        presentation += "</body>"
        presentation += "</html>"
        ConsoleWriteLine(presentation)

        '現状は HTML を埋め込む形

        Dim nvc As NameValueCollection = New NameValueCollection()
        Dim status As Integer = 0
        ' The page HTML goes in a form part named "Presentation"; its Content-type is the
        ' text/html passed to HttpUploadFile.
        nvc.Add("Presentation", presentation)

        Try

            Dim Response As String = ""
            ' Response receives the body of either the success reply or the error reply; status is
            ' 0 only on success.
            status = HttpUploadFile("POST", target, srcFile, image_Id, "image/png", access_token, nvc, "text/html", Response)

            Select Case status
                Case HttpStatusCode.NotFound
                    ' A 404 means the cached section no longer exists, so its cached id is
                    ' removed; the next UploadFIle then creates the section again.
                    SqliteHelper.DeleteOnenoteTargetSectionId(section_id, g_OneNoteUsrID)
                ' Conflict, MethodNotAllowed, ProxyAuthenticationRequired and RequestTimeout have
                ' empty arms, so these codes reach the caller with no change to the cache.
                Case HttpStatusCode.Conflict
                Case HttpStatusCode.MethodNotAllowed, HttpStatusCode.ProxyAuthenticationRequired, HttpStatusCode.RequestTimeout
                Case Else
                    ' Any other nonzero value, such as another HTTP code or a WebExceptionStatus,
                    ' also falls through with no cache update.
                    If status = 0 Then
                        Dim rc As Dictionary(Of String, Object) = deserializeJson(Response)
                        If rc IsNot Nothing Then
                            ' The new page's id is stored against the worksheet so later changes
                            ' can use ReplaceFIle on that page instead of creating another.
                            Dim pageId As String = rc("id")
                            SqliteHelper.UpdateOnenoteTargetPageId(pageId, ws.workSheetId, g_OneNoteNotebookId, g_OneNoteUsrID)
                        Else
                            Return -1
                        End If
                    End If
            End Select

        Catch ex As Exception
            ' Exceptions other than those handled in HttpUploadFile, such as a missing srcFile or
            ' a reply without "id", end up here as -1.
            status = -1
        End Try
        Try
            ' The pushed image is a temporary file; deleting it cannot change the returned status,
            ' and a failure to delete is only written to the console.
            IO.File.Delete(srcFile)
        Catch ex As Exception
            ConsoleWriteLine("Fail Delete push file {0}", srcFile)
            ConsoleWriteLine(ex.Message)
        End Try
        Return status

    End Function
    ''' <summary>
    ''' Sends a multipart/form-data request with methodName to uri. Each entry of otherParameters
    ''' becomes one text part with paramContentType, followed by one file part named
    ''' fileParameterName that holds the bytes of filePath. It returns 0 on success with the reply
    ''' body in retStr. If the server answered with an error it returns that HTTP status code and
    ''' puts the error body in retStr. If no response was received it returns the WebExceptionStatus
    ''' value. Exceptions other than WebException, such as a missing file, go to the caller.
    ''' </summary>
    Public Shared Function HttpUploadFile(methodName As String, uri As String, filePath As String, fileParameterName As String, fileContentType As String, access_token As String, otherParameters As NameValueCollection, paramContentType As String, ByRef retStr As String) As Integer
        Dim status As Integer = 0
        ' The boundary is built from the current tick count in hex, for example
        ' "---------------------------8d9f3c2a1b4e7f0", so it is unlikely to appear inside the
        ' HTML or the PNG bytes.
        Dim boundary As String = "---------------------------" + DateTime.Now.Ticks.ToString("x")

        Dim newLine As String = System.Environment.NewLine

        ' Each delimiter starts with a newline, so writing it also ends the body of the part
        ' before it; the newline before the first delimiter is a preamble that the multipart
        ' format allows.
        Dim boundaryBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(newLine + "--" + boundary + newLine)
        'ファイルデータを送信する
        Dim request As HttpWebRequest = DirectCast(WebRequest.Create(uri), HttpWebRequest)

        SetProxy(request)

        ' The token goes in an Authorization header here, unlike the Live calls that put it in the
        ' query string.
        request.Headers.Add("Authorization", "Bearer " & access_token)
        request.ContentType = "multipart/form-data; boundary=" + boundary
        request.Method = methodName
        ' Keep-alive lets the connection be reused for the next upload or patch.
        request.KeepAlive = True
        request.Credentials = System.Net.CredentialCache.DefaultCredentials
        ' リクエストのストリームをとる   
        Try
            Using requestStream As Stream = request.GetRequestStream()
                ' Placeholders are {0} part name, {1} newline, {2} value and {3} content type. For
                ' key "Presentation" with text/html this writes: Content-Disposition: form-data;
                ' name="Presentation", a newline, Content-type:text/html, a blank line, then the
                ' HTML.
                Dim formDataTemplate As String = "Content-Disposition: form-data; name=""{0}""" + newLine + "Content-type:{3}{1}{1}{2}"
                For Each key As String In otherParameters.Keys
                    requestStream.Write(boundaryBytes, 0, boundaryBytes.Length)
                    Dim formItem As String = String.Format(formDataTemplate,
                        key, newLine, otherParameters(key), paramContentType)
                    Dim formItemBytes As Byte() = Encoding.UTF8.GetBytes(formItem)
                    requestStream.Write(formItemBytes, 0, formItemBytes.Length)
                Next key


                requestStream.Write(boundaryBytes, 0, boundaryBytes.Length)

                'ヘッダ要素をリクエストのストリームに書き込む   
                Dim TEXT_HEADER As String = "Content-Disposition: form-data; name=""{0}""; filename=""{1}""{2}Content-Type: {3}{2}{2}"
                ' The filename field carries the full local path of filePath; the part name
                ' (image1) is what the page markup refers to.
                Dim header As String = String.Format(TEXT_HEADER, fileParameterName, filePath, newLine, fileContentType)
                Dim headerbytes As Byte() = Encoding.UTF8.GetBytes(header)
                requestStream.Write(headerbytes, 0, headerbytes.Length)
                ' ファイルのストリームをとる   
                Using fileStream As New FileStream(filePath, FileMode.Open, FileAccess.Read)
                    ' A VB array declared with upper bound 4096 has 4097 elements, and Read uses
                    ' buffer.Length, so each chunk is up to 4097 bytes.
                    Dim buffer(4096) As Byte
                    Dim bytesRead As Integer = fileStream.Read(buffer, 0, buffer.Length)
                    ' Read returns 0 only at the end of the file, so the loop copies the whole
                    ' file; only bytesRead bytes are written, so a short final chunk adds no stale
                    ' bytes.
                    While bytesRead > 0
                        requestStream.Write(buffer, 0, bytesRead)
                        bytesRead = fileStream.Read(buffer, 0, buffer.Length)
                    End While
                End Using
                ' The closing delimiter adds "--" after the boundary; without it the server would
                ' see the file part as never ending.
                Dim trailer As Byte() = Encoding.ASCII.GetBytes(newLine + "--" + boundary + "--" + newLine)
                requestStream.Write(trailer, 0, trailer.Length)
            End Using
        Catch e As WebException
            g_WriteLog(e.Message)
            ' Failures while opening or writing the request stream return the WebExceptionStatus
            ' value as an integer, not an HTTP code.
            Return e.Status
        End Try

        Dim responce As HttpWebResponse = Nothing
        Try
            ' GetResponse throws a WebException for 4xx and 5xx replies, so reaching the next
            ' lines means success, and status stays 0.
            responce = CType(request.GetResponse(), HttpWebResponse)
            ' reading response stream for producing server response string.
            Using ReadStream As Stream = responce.GetResponseStream()
                Using reader As New StreamReader(ReadStream)
                    Dim read As Object = reader.ReadToEnd()
                    Console.Write(read)
                    retStr = read.ToString
                End Using
            End Using
        Catch e As WebException
            ' A protocol error still has a response; its body normally holds the service's error
            ' details, which are logged and returned in retStr.
            responce = CType(e.Response, HttpWebResponse)

            If responce IsNot Nothing Then

                Using Reader As New StreamReader(responce.GetResponseStream())

                    Dim read As Object = Reader.ReadToEnd()

                    retStr = read.ToString()

                    g_WriteLog(read)

                End Using


                g_WriteLog(e.Message)

                responce.Close()

                ' The HTTP code is what callers compare against HttpStatusCode values; for
                ' example, a missing section gives 404, which matches HttpStatusCode.NotFound.
                status = responce.StatusCode

            Else

                ' With no response (DNS failure, timeout, refused connection) the
                ' WebExceptionStatus is returned instead.
                status = e.Status

            End If


        Finally

            request = Nothing

        End Try
        Return status


    End Function

    ''' <summary>
    ''' Looks up the stored access token in SQLite and forwards to the overload that takes the token
    ''' string.
    ''' </summary>
    Public Shared Function ReplaceFIle(pageIdx As Integer, ws As CWorkSheet, srcFile As String, targetSection As String, srcPageId As String, onePageId As String, targetFile As String) As Integer
        Dim at = SqliteHelper.SelectOneNoteTableByauthtoken()
        Dim cnt As Integer
        cnt = ReplaceFIle(pageIdx, ws, at, srcFile, targetSection, srcPageId, onePageId, targetFile)
        Return cnt
    End Function
    ''' <summary>
    ''' Overwrites the image and title of the existing page onePageId with a PATCH. The JSON
    ''' commands go in a "Commands" part and the new PNG goes in the image1 part. It returns
    ''' HttpUploadFile's status, or -1 on an exception not handled there. Unlike UploadFIle, this
    ''' leaves srcFile on disk.
    ''' </summary>
    Public Shared Function ReplaceFIle(pageIdx As Integer, ws As CWorkSheet, access_token As String, srcFile As String, targetSection As String, srcPageId As String, onePageId As String, targetFile As String) As Integer

        Dim target As String
        ' Page content updates go to the beta path, while page creation in UploadFIle uses v1.0.
        target = String.Format(OneNoteApiUrl & "/api/beta/pages/{0}/content", onePageId)
        ConsoleWriteLine(target)
        Dim image_Id As String = "image1"
        Dim yyyy_mm_dd As String = Date.Now.ToString("dd-MM-yyyy")
        Dim presentation As String
        ' Two commands in one array: replace the element with data-id image1 (target "#image1")
        ' with a new img that points at the uploaded part image1, then replace the page title in
        ' the same pageIdx and date format UploadFIle uses.
        presentation = "[{" + vbCrLf
        presentation += """target""" + ": " + """#" + image_Id + """," + vbCrLf
        presentation += """action"": " + """replace""," + vbCrLf
        presentation += """content"": ""<img data-id='" + image_Id + "' src='name:" + image_Id + "'/>""" + vbCrLf
        presentation += "}," + vbCrLf
        presentation += "{" + vbCrLf
        presentation += """target"": ""title""," + vbCrLf
        presentation += """action"": ""replace""," + vbCrLf
        presentation += """content"": """ + ws.title + "-" + pageIdx.ToString("00") + " (" + yyyy_mm_dd + ")""" + vbCrLf
        presentation += "}]"
        ConsoleWriteLine(presentation)

        '現状は HTML を埋め込む形

        Dim pageId As String = ""

        Dim nvc As NameValueCollection = New NameValueCollection()

        Dim status As Integer = 0
        ' The parts carry application/json this time; the multipart layout is otherwise the same
        ' as an upload.
        nvc.Add("Commands", presentation)

        Try

            Dim Response As String = ""
            status = HttpUploadFile("PATCH", target, srcFile, image_Id, "image/png", access_token, nvc, "application/json", Response)

            Select Case status
                Case HttpStatusCode.NotFound
                    ' A 404 means the page was deleted on the server, so the cached page id for
                    ' this worksheet is removed and the next push creates a new page.
                    SqliteHelper.DeleteOnenoteTargetPageId(ws.workSheetId, g_OneNoteNotebookId, g_OneNoteUsrID)
                Case HttpStatusCode.Conflict
                Case HttpStatusCode.MethodNotAllowed, HttpStatusCode.ProxyAuthenticationRequired, HttpStatusCode.RequestTimeout
            End Select

        Catch ex As Exception
            status = -1
        End Try
        Return status
    End Function
    ''' <summary>
    ''' Patches only the page title, sending raw JSON in the body instead of multipart. It returns 0
    ''' on success, the HTTP status code when the server replied with an error, the
    ''' WebExceptionStatus when there was no reply, and -1 for any other exception.
    ''' </summary>
    Public Shared Function ReplaceTitle(pageIdx As Integer, ws As CWorkSheet, access_token As String, onePageId As String) As Integer

        Dim target As String
        target = String.Format(OneNoteApiUrl & "/api/beta/pages/{0}/content", onePageId)
        Dim httpRequest As System.Net.WebRequest = WebRequest.Create(target)
        ConsoleWriteLine(target)
        Dim yyyy_mm_dd As String = Date.Now.ToString("dd-MM-yyyy")
        Dim created As String = Date.Now.ToString("o")
        Dim presentation As String
        presentation = "[{"
        presentation += """target"": ""title"","
        presentation += """action"": ""replace"","
        ' The title is built the same way as in UploadFIle and ReplaceFIle, so a renamed worksheet
        ' or a new date is shown after this call.
        presentation += """content"": """ + ws.title + "-" + pageIdx.ToString("00") + " (" + yyyy_mm_dd + ")"""
        presentation += "}]"
        ConsoleWriteLine(presentation)

        Try


            httpRequest.Headers.Add("Authorization", "Bearer " & access_token)
            httpRequest.Credentials = System.Net.CredentialCache.DefaultCredentials
            httpRequest.ContentType = "Application/json"
            httpRequest.Method = "PATCH"
            Dim streamWriter As StreamWriter
            ' Closing the writer flushes and closes the request stream, and this must happen
            ' before GetResponse sends the request; the default StreamWriter encoding is UTF-8.
            streamWriter = New StreamWriter(httpRequest.GetRequestStream())
            streamWriter.Write(presentation)
            streamWriter.Flush()
            streamWriter.Close()
            Dim response As WebResponse = httpRequest.GetResponse()
            Dim streamReader As StreamReader = New StreamReader(response.GetResponseStream())
            Dim piston = streamReader.ReadToEnd()
            ConsoleWriteLine(piston)
        Catch e As WebException
            Dim resp As HttpWebResponse = e.Response
            ' On failure the URL and the command body are both logged; this URL has no token in
            ' it.
            g_WriteLog(target + vbCrLf + presentation)
            If resp Is Nothing Then
                g_WriteLog(e.Message)
                Return e.Status
            End If
            g_WriteLog(resp.StatusDescription)
            g_WriteLog(e.Message)
            Return resp.StatusCode
        Catch ex As Exception
            Return -1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Creates a section named sectionName in notebookId and caches its id in SQLite against
    ''' gB.bookId. It returns 0 on success and -1 if the reply cannot be parsed. On a 409 conflict
    ''' it looks up the existing section by name and caches that id instead. For other errors it
    ''' returns the HTTP status code or the WebExceptionStatus. The cache key uses the global
    ''' notebook id, not the notebookId parameter; UploadFIle passes that same global.
    ''' </summary>
    Public Shared Function CreateSection(access_token As String, notebookId As String, sectionName As String, gB As CRedo, wk As CWorkSheet) As Integer
        Dim target As String
        target = String.Format(OneNoteApiUrl & "/api/v1.0/notebooks/{0}/sections", notebookId)
        Dim httpRequest As System.Net.WebRequest = WebRequest.Create(target)
        Dim image_Id As String = "image1"
        Dim created As String = Date.Now.ToString("o")
        Dim Command As String
        Command = "{"
        ' The body is a one-field JSON object, for example {"name": "Plan"}.
        Command += """name"": """ + sectionName + """"
        Command += "}"
        ConsoleWriteLine(Command)

        Try


            httpRequest.Headers.Add("Authorization", "Bearer " & access_token)
            httpRequest.Credentials = System.Net.CredentialCache.DefaultCredentials
            httpRequest.ContentType = "Application/json"
            httpRequest.Method = "Post"
            Dim streamWriter As StreamWriter
            streamWriter = New StreamWriter(httpRequest.GetRequestStream())
            streamWriter.Write(Command)
            streamWriter.Flush()
            streamWriter.Close()
            Dim response As WebResponse = httpRequest.GetResponse()
            Dim streamReader As StreamReader = New StreamReader(response.GetResponseStream())
            Dim data = streamReader.ReadToEnd()
            ConsoleWriteLine(data)
            Dim rc As Dictionary(Of String, Object) = deserializeJson(data)
            If rc IsNot Nothing Then
                Dim SecId As String = rc("id")
                ConsoleWriteLine("Create id = {0}", SecId)
                ' Writes to the same cache row that UploadFIle reads back after a 0 return.
                SqliteHelper.UpdateOnenoteTargetSectionId(SecId, gB.bookId, g_OneNoteNotebookId, g_OneNoteUsrID)

                Return 0
            Else
                Return -1
            End If
        Catch e As WebException
            Dim resp As HttpWebResponse = e.Response
            If resp Is Nothing Then
                g_WriteLog(e.Message)
                Return e.Status
            End If
            Select Case resp.StatusCode
                ' 409 means a section with this name already exists, so its id is found with a
                ' filtered lookup instead of creating a duplicate.
                Case HttpStatusCode.Conflict
                    Dim id As Object
                    ConsoleWriteLine("Confict {0}", e.Message)
                    Dim secid As String = String.Empty
                    id = GetSectionId(access_token, notebookId, sectionName, secid)
                    ' GetSectionId returns a nonzero WebExceptionStatus when the lookup fails, and
                    ' that value is passed up as is.
                    If id <> 0 Then
                        Return id
                    Else
                        ConsoleWriteLine("Section Get from Server =========== sectionName={0} sectionId={1}", sectionName, secid)
                        ' secid starts as String.Empty; GetSectionId leaves it unchanged if no
                        ' returned name matches exactly.
                        SqliteHelper.UpdateOnenoteTargetSectionId(secid, gB.bookId, g_OneNoteNotebookId, g_OneNoteUsrID)
                    End If
                Case Else
                    g_WriteLog(target + vbCrLf + Command)
                    g_WriteLog(resp.StatusDescription)
                    g_WriteLog(e.Message.ToString())
                    Return resp.StatusCode
            End Select

            ' Reached after the Conflict arm has stored the found id, so the caller gets the
            ' exception's WebExceptionStatus value, not 0.
            Return e.Status
        End Try



    End Function
    ''' <summary>
    ''' Creates a notebook named notebookName. On success it stores the new id in SQLite for the
    ''' user and in the global g_OneNoteNotebookId, then returns 0. On a 409 it looks up the
    ''' existing notebook by name, stores that id the same way and returns 409. Other replies with a
    ''' response return their HTTP code. The outer Try turns any exception that escapes the inner
    ''' handlers into -1.
    ''' </summary>
    Public Shared Function CreateNoteBook(access_token As String, notebookName As String) As Integer
        Try
            Dim target As String
            target = String.Format(OneNoteApiUrl & "/api/v1.0/notebooks")

            Dim httpRequest As System.Net.WebRequest = WebRequest.Create(target)
            Dim image_Id As String = "image1"
            Dim created As String = Date.Now.ToString("o")
            Dim Command As String
            Command = "{"
            Command += """name"": """ + notebookName + """"
            Command += "}"
            ConsoleWriteLine(Command)

            Try
                httpRequest.Headers.Add("Authorization", "Bearer " & access_token)
                httpRequest.Credentials = System.Net.CredentialCache.DefaultCredentials
                httpRequest.ContentType = "Application/json"
                httpRequest.Method = "Post"
                Dim streamWriter As StreamWriter
                streamWriter = New StreamWriter(httpRequest.GetRequestStream())
                streamWriter.Write(Command)
                streamWriter.Flush()
                streamWriter.Close()
                Dim response As WebResponse = httpRequest.GetResponse()
                Dim streamReader As StreamReader = New StreamReader(response.GetResponseStream())
                Dim data = streamReader.ReadToEnd()
                ConsoleWriteLine(data)
                Dim rc As Dictionary(Of String, Object) = deserializeJson(data)
                If rc IsNot Nothing Then
                    Dim SecId As String = rc("id")
                    ConsoleWriteLine("Create id = {0}", SecId)
                    SqliteHelper.UpdateOnenoteTargetNoteBookId(SecId, g_OneNoteUsrID)
                    ' Later section and page calls read the global, so setting it here makes them
                    ' target this notebook at once.
                    g_OneNoteNotebookId = SecId
                    Return 0
                Else
                    Return -1
                End If
            Catch ew As WebException
                Dim resp As HttpWebResponse = ew.Response
                ' Only replies that carry an HTTP response enter this block, and every path
                ' through it returns.
                If resp Is Nothing = False Then
                    Select Case resp.StatusCode
                        ' A notebook with the same name already exists; its id is found with a
                        ' filtered query and adopted as the target.
                        Case HttpStatusCode.Conflict
                            Dim id As String
                            ConsoleWriteLine("Confict {0}", ew.Message)
                            id = GetNotebookIDByName(access_token, notebookName)
                            ConsoleWriteLine("Find BookID={0} by name={1}", id, notebookName)
                            SqliteHelper.UpdateOnenoteTargetNoteBookId(id, g_OneNoteUsrID)
                            g_OneNoteNotebookId = id
                        Case Else
                            ConsoleWriteLine("Other {0}", ew.Message)
                    End Select
                    ' The Conflict arm also returns 409 after storing the found id, so callers see
                    ' 409 rather than 0 for a notebook that already existed.
                    Return resp.StatusCode
                End If
                g_WriteLog(target)
                g_WriteLog(Command)
                g_WriteLog(resp.StatusDescription)
                g_WriteLog(ew.Message)
                Return resp.StatusCode
            Catch e As Exception
                g_WriteLog(e.Message.ToString())
                Return -1
            End Try
        Catch e As Exception
            ConsoleWriteLine("Onenote Create note book " + e.Message)
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' Returns the id of the first notebook the server lists for the filter name eq 'notebookName'.
    ''' It returns "" when the list is empty or when a WebException occurs. A reply without a
    ''' "value" array raises an exception that is not caught here.
    ''' </summary>
    Public Shared Function GetNotebookIDByName(access_token As String, notebookName As String) As String
        Dim target As String
        ' The name is put inside single quotes in the OData filter; the request URI is built from
        ' this string by WebRequest.Create.
        target = String.Format(OneNoteApiUrl & "/api/v1.0/notebooks?filter=name eq '{0}'", notebookName)
        Try
            ' Create the request.
            ConsoleWriteLine(target)
            Dim Request As WebRequest = WebRequest.Create(target)
            Request.Headers.Add("Authorization", "Bearer " & access_token)
            Request.Credentials = System.Net.CredentialCache.DefaultCredentials

            ' Get the response.
            Dim response As WebResponse = Request.GetResponse()
            ' Display the status.
            ConsoleWriteLine((DirectCast(response, HttpWebResponse)).StatusDescription)

            ' Get the response stream.
            Dim ResponseStream As Stream = response.GetResponseStream()

            ' Open the stream using a StreamReader for easy access.
            Dim reader As New StreamReader(ResponseStream)
            ' Read the content.
            Dim Get_response__1 As String
            Get_response__1 = reader.ReadToEnd()

            ' Display the content.
            ConsoleWriteLine(Get_response__1)

            ConsoleWriteLine("Start Notebook parsing Json")
            Dim data As String


            data = Get_response__1
            Dim bookId As String = ""

            Dim rc As Dictionary(Of String, Object) = deserializeJson(data)
            ' The "value" JSON array is deserialized as an ArrayList whose items are Dictionary(Of
            ' String, Object) objects.
            Dim Vals As ArrayList = rc("value")
            For Each o As Dictionary(Of String, Object) In Vals
                bookId = o("id")
                ' Only the first match is used; if several notebooks share the name, the server's
                ' order decides which id is returned.
                Exit For
            Next
            ' Clean up the streams.
            reader.Close()
            response.Close()
            Return bookId

        Catch e As WebException

            Dim sbResp As HttpWebResponse = e.Response
            g_WriteLog(target)
            If Not sbResp Is Nothing Then
                g_WriteLog(sbResp.StatusDescription)
            End If
            g_WriteLog(e.Message)
        End Try
        Return ""

    End Function
    ''' <summary>
    ''' Appends one Dictionary with "id" and "name" for each notebook the user can see to bnArr. It
    ''' does not clear bnArr first, so repeated calls add duplicates. There is no declared return
    ''' type, so the True or False result comes back boxed as Object; False means a WebException
    ''' occurred.
    ''' </summary>
    Public Shared Function GetNotebooks(access_token As String, bnArr As ArrayList)
        Dim target As String
        target = String.Format(OneNoteApiUrl & "/api/v1.0/notebooks")
        Try
            ' Create the request.
            ConsoleWriteLine(target)
            Dim Request As WebRequest = WebRequest.Create(target)
            Request.Headers.Add("Authorization", "Bearer " & access_token)
            Request.Credentials = System.Net.CredentialCache.DefaultCredentials

            ' Get the response.
            Dim response As WebResponse = Request.GetResponse()
            ' Display the status.
            ConsoleWriteLine((DirectCast(response, HttpWebResponse)).StatusDescription)

            ' Get the response stream.
            Dim ResponseStream As Stream = response.GetResponseStream()

            ' Open the stream using a StreamReader for easy access.
            Dim reader As New StreamReader(ResponseStream)
            ' Read the content.
            Dim Get_response__1 As String
            Get_response__1 = reader.ReadToEnd()

            ' Display the content.
            ConsoleWriteLine(Get_response__1)

            ConsoleWriteLine("Start Notebook parsing Json")
            Dim data As String


            data = Get_response__1

            Dim rc As Dictionary(Of String, Object) = deserializeJson(data)
            Dim Vals As ArrayList = rc("value")
            For Each o As Dictionary(Of String, Object) In Vals
                Dim id As Dictionary(Of String, String)
                id = New Dictionary(Of String, String)
                id.Add("id", o("id"))
                id.Add("name", o("name"))
                bnArr.Add(id)
            Next
            ' Clean up the streams.
            reader.Close()
            response.Close()

        Catch e As WebException

            Dim sbResp As HttpWebResponse = e.Response
            g_WriteLog(target)
            If Not sbResp Is Nothing Then
                g_WriteLog(sbResp.StatusDescription)
            End If
            g_WriteLog(e.Message)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Looks up a section in notebookId by name and writes its id to sectionId. An empty name
    ''' returns -1 without sending a request. A WebException returns its WebExceptionStatus.
    ''' Otherwise it returns 0, and if no listed name equals sectionName exactly (case-sensitive),
    ''' sectionId keeps the caller's value.
    ''' </summary>
    Public Shared Function GetSectionId(access_token As String, notebookId As String, sectionName As String, ByRef sectionId As String) As Integer
        Dim target As String
        target = String.Format(OneNoteApiUrl & "/api/v1.0/notebooks/{0}/sections", notebookId)
        If sectionName <> "" Then
            ' The server-side filter narrows the list, and the Equals test below still requires an
            ' exact match before an id is taken.
            target += String.Format("?filter=name eq '{0}'", sectionName)
        Else
            Return -1
        End If

        Try
            ' Create the request.
            ConsoleWriteLine(target)
            Dim Request As WebRequest = WebRequest.Create(target)
            Request.Headers.Add("Authorization", "Bearer " & access_token)
            Request.Credentials = System.Net.CredentialCache.DefaultCredentials

            ' Get the response.
            Dim response As WebResponse = Request.GetResponse()
            ' Display the status.
            ConsoleWriteLine((DirectCast(response, HttpWebResponse)).StatusDescription)

            ' Get the response stream.
            Dim ResponseStream As Stream = response.GetResponseStream()

            ' Open the stream using a StreamReader for easy access.
            Dim reader As New StreamReader(ResponseStream)
            ' Read the content.
            Dim Get_response__1 As String
            Get_response__1 = reader.ReadToEnd()

            ' Display the content.
            ConsoleWriteLine(Get_response__1)

            ConsoleWriteLine("Start Sections parsing Json")
            Dim data As String


            data = Get_response__1
            Dim jsonStr As String
            jsonStr = data

            ConsoleWriteLine("Json Str  = {0}", jsonStr)
            ' Use the System.Web.Script.Serialization.JavaScriptSerializer class
            ' to deserialise the json
            Dim recipeCollection As Dictionary(Of String, Object) = deserializeJson(jsonStr)

            Dim Vals As ArrayList = recipeCollection("value")
            Dim id As String
            ConsoleWriteLine("Parsed data ===============================================================")

            For Each o As Dictionary(Of String, Object) In Vals
                Dim name As String = o("name")
                id = o("id")
                ConsoleWriteLine("name = {0} id = {1}", name, id)
                If name.Equals(sectionName) Then

                    sectionId = id
                    ' The first exact match wins; any later sections with the same name are
                    ' ignored.
                    Exit For
                End If
            Next
            ' Clean up the streams.
            reader.Close()
            response.Close()

        Catch e As WebException
            Dim sbResp As HttpWebResponse = e.Response
            g_WriteLog(target)
            If Not sbResp Is Nothing Then
                g_WriteLog(sbResp.StatusDescription)
            End If
            g_WriteLog(e.Message)
            Return e.Status
        End Try

        Return 0
    End Function
    ''' <summary>
    ''' Appends one Dictionary with "id" and "name" for each section in notebookId to sectionInfo.
    ''' It returns -1 before any request if sectionInfo is Nothing, 0 on success, or the
    ''' WebExceptionStatus on a web failure. Existing items in the list are kept.
    ''' </summary>
    Public Shared Function GetSections(access_token As String, notebookId As String, ByRef sectionInfo As ArrayList) As Integer
        Dim target As String
        target = String.Format(OneNoteApiUrl & "/api/v1.0/notebooks/{0}/sections", notebookId)
        If sectionInfo Is Nothing Then
            Return -1
        End If

        Try
            ' Create the request.
            ConsoleWriteLine(target)
            Dim Request As WebRequest = WebRequest.Create(target)
            Request.Headers.Add("Authorization", "Bearer " & access_token)
            Request.Credentials = System.Net.CredentialCache.DefaultCredentials

            ' Get the response.
            Dim response As WebResponse = Request.GetResponse()
            ' Display the status.
            ConsoleWriteLine((DirectCast(response, HttpWebResponse)).StatusDescription)

            ' Get the response stream.
            Dim ResponseStream As Stream = response.GetResponseStream()

            ' Open the stream using a StreamReader for easy access.
            Dim reader As New StreamReader(ResponseStream)
            ' Read the content.
            Dim Get_response__1 As String
            Get_response__1 = reader.ReadToEnd()

            ' Display the content.
            ConsoleWriteLine(Get_response__1)

            ConsoleWriteLine("Start Sections parsing Json")
            Dim data As String


            data = Get_response__1
            Dim jsonStr As String
            jsonStr = data

            ConsoleWriteLine("Json Str  = {0}", jsonStr)
            ' Use the System.Web.Script.Serialization.JavaScriptSerializer class
            ' to deserialise the json
            Dim recipeCollection As Dictionary(Of String, Object) = deserializeJson(jsonStr)

            Dim Vals As ArrayList = recipeCollection("value")
            Dim id As String
            ConsoleWriteLine("Parsed data ===============================================================")

            For Each o As Dictionary(Of String, Object) In Vals
                Dim name As String = o("name")
                id = o("id")
                ConsoleWriteLine("name = {0} id = {1}", name, id)
                Dim rc As Dictionary(Of String, String) = New Dictionary(Of String, String)
                rc.Add("id", id)
                rc.Add("name", name)
                sectionInfo.Add(rc)
            Next
            ' Clean up the streams.
            reader.Close()
            response.Close()

        Catch e As WebException
            Dim sbResp As HttpWebResponse = e.Response
            g_WriteLog(target)
            If Not sbResp Is Nothing Then
                g_WriteLog(sbResp.StatusDescription)
            End If
            g_WriteLog(e.Message)
            Return e.Status
        End Try

        Return 0
    End Function
    ''' <summary>
    ''' Downloads the content of page pId and writes it only to the console; the content is not
    ''' returned. It returns True on success and False on a WebException, boxed as Object because no
    ''' return type is declared.
    ''' </summary>
    Public Shared Function GetPages(access_token As String, pId As String)
        Dim target As String
        target = String.Format(OneNoteApiUrl & "/api/v1.0/pages/{0}/content", pId)

        Try
            ConsoleWriteLine(target)
            ' Create the request.

            Dim Request As WebRequest = WebRequest.Create(target)
            Request.Headers.Add("Authorization", "Bearer " & access_token)

            ' Use windows credentials.
            Request.Credentials = CredentialCache.DefaultCredentials

            ' Get the response.
            Dim response As WebResponse = Request.GetResponse()
            ' Display the status.
            ConsoleWriteLine((DirectCast(response, HttpWebResponse)).StatusDescription)

            ' Get the response stream.
            Dim ResponseStream As Stream = response.GetResponseStream()

            ' Open the stream using a StreamReader for easy access.
            Dim reader As New StreamReader(ResponseStream)
            ' Read the content.
            Dim Get_response__1 As String
            Get_response__1 = reader.ReadToEnd()

            ' Display the content.
            ConsoleWriteLine(Get_response__1)


            ' Clean up the streams.
            reader.Close()
            response.Close()
        Catch e As WebException
            Dim sbResp As HttpWebResponse = e.Response
            g_WriteLog(target)
            If Not sbResp Is Nothing Then
                g_WriteLog(sbResp.StatusDescription)
            End If
            g_WriteLog(e.Message)
            Return False
        End Try

        Return True
    End Function
    ''' <summary>
    ''' Parses a JSON object with JavaScriptSerializer. Nested objects become Dictionary(Of String,
    ''' Object) and arrays become ArrayList, which is why callers cast "value" to ArrayList. A JSON
    ''' null gives Nothing, the case that callers check for with IsNot Nothing.
    ''' </summary>
    Public Shared Function deserializeJson(json As String) As Dictionary(Of String, Object)
        Dim jss As New JavaScriptSerializer()
        Dim recipeCollection As Dictionary(Of String, Object) = jss.Deserialize(Of Dictionary(Of String, Object))(json)
        Return recipeCollection
    End Function
End Class
