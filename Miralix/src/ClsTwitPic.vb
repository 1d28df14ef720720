' Uploads an image file, with account credentials and an optional message, to the TwitPic
' uploadAndPost endpoint as a multipart/form-data POST. SendPicToTwitPic reads the file and passes
' its bytes to a private overload. That overload streams header text, the raw image bytes and a
' footer, then returns the raw response text. TwitPicUpload instead builds the whole body as one
' string and returns only the media URL parsed from the XML reply. Both routes pass the request to
' Module_Network.SetProxy before writing it.
Imports System.Net
Imports System.IO
Imports System.Xml
Imports System.Text


Public Class ClsTwitPic
  Public Function SendPicToTwitPic(ByVal userName As String, ByVal password As String, ByVal Message As String, ByVal ImgPath As String) As String

    Using fs As New System.IO.FileStream(ImgPath, System.IO.FileMode.Open, IO.FileAccess.Read)
      ' The VB array bound is the upper index, so a 5-byte file gives bound 4 and an array of 5
      ' elements, matching the file length.
      Dim arParameters(CInt(fs.Length - 1)) As Byte

      fs.Read(arParameters, 0, arParameters.Length)

      ' Delegates to the private overload with the endpoint given explicitly. The image bytes are
      ' passed positionally before the message.
      Return SendPicToTwitPic(userName, password, arParameters, Message, "https://twitpic.com/api/uploadAndPost")
    End Using

  End Function

  ''' <summary>
  ''' Returns the response body as text. It returns an empty string when either credential is empty
  ''' or any step throws.
  ''' </summary>
  Private Function SendPicToTwitPic(ByVal UserName As String, ByVal PassWord As String, ByVal Image As Byte(), Optional ByVal Message As String = "", Optional ByVal Uri As String = "https://twitpic.com/api/uploadAndPost") As String

    Dim xmlResponse As String = String.Empty
    Dim request As HttpWebRequest = DirectCast(WebRequest.Create(Uri), HttpWebRequest)
		Module_Network.SetProxy(request)
    request.Method = "POST"
    ' The timeout is in milliseconds, so 30000 gives 30 seconds for the response.
    request.Timeout = 30000

    Try
      ' If either credential is empty, no body is written and no request is sent, so the caller
      ' gets an empty string.
      If (Not String.IsNullOrEmpty(UserName)) AndAlso (Not String.IsNullOrEmpty(PassWord)) Then
        ' A new GUID per call is used as the part boundary, so it is unlikely to occur inside the
        ' field values or image data.
        Dim srtBoundary As String = System.Guid.NewGuid.ToString
        request.Credentials = New NetworkCredential(UserName, PassWord)
        request.PreAuthenticate = True
        request.ContentType = String.Format("multipart/form-data;boundary={0}", srtBoundary)

        Dim startBoundary As String = String.Format("--{0}", srtBoundary)
        ' Parts start with "--" plus the boundary, and the closing delimiter appends a further
        ' "--".
        Dim endBoundary As String = startBoundary + "--"

        Dim sbHeader As New System.Text.StringBuilder

        sbHeader.AppendLine(startBoundary)
        sbHeader.AppendLine(String.Format("Content-Disposition: form-data; name=" + """" + "{0}" + """", "username"))
        sbHeader.AppendLine()
        sbHeader.AppendLine(UserName)
        sbHeader.AppendLine(startBoundary)
        sbHeader.AppendLine(String.Format("Content-Disposition: form-data; name=" + """" + "{0}" + """", "password"))
        sbHeader.AppendLine()
        sbHeader.AppendLine(PassWord)

        ' The message part is left out entirely when the message is empty.
        If Not String.IsNullOrEmpty(Message) Then
          sbHeader.Append(startBoundary)
          sbHeader.Append(vbNewLine)
          sbHeader.Append("Content-Disposition:form-data;name=""message""" + vbNewLine)
          sbHeader.Append(vbNewLine)
          sbHeader.Append(Message)
          sbHeader.Append(vbNewLine)
        End If

        ' The media part comes last, so the raw image bytes follow its blank line directly.
        sbHeader.Append(startBoundary)
        sbHeader.Append(vbNewLine)
        sbHeader.Append("Content-Disposition:form-data;name=""media"";filename=""image.jpg""" + vbNewLine)
        sbHeader.Append("Content-Type: image/jpeg" + vbNewLine)
        sbHeader.Append(vbNewLine)

        ' The leading newline ends the image data before the closing delimiter.
        Dim sbFooter As String = vbNewLine + endBoundary + vbNewLine

        ' Only the text parts are UTF-8 encoded; the image bytes are written unchanged between
        ' them.
        Dim bufHeader As Byte() = System.Text.Encoding.UTF8.GetBytes(sbHeader.ToString)
        Dim buffFooter As Byte() = System.Text.Encoding.UTF8.GetBytes(sbFooter)

        ' ContentLength must equal the exact byte total and be set before GetRequestStream. For
        ' example, a 300-byte header, a 5000-byte image and a 42-byte footer give 5342.
        request.ContentLength = bufHeader.Length + Image.Length + buffFooter.Length
        Using RequestStream As System.IO.Stream = request.GetRequestStream
          RequestStream.Write(bufHeader, 0, bufHeader.Length)
          RequestStream.Write(Image, 0, Image.Length)
          RequestStream.Write(buffFooter, 0, buffFooter.Length)
          RequestStream.Flush()
          RequestStream.Close()

          Using response As WebResponse = request.GetResponse
            Using streamJSON As StreamReader = New StreamReader(response.GetResponseStream)
              xmlResponse = streamJSON.ReadToEnd()
            End Using
          End Using
        End Using
      End If
    Catch ex As Exception
      ' Failures are shown in a message box, and whatever xmlResponse holds at that point is
      ' returned.
      MsgBox(ex.Message)
    End Try

    Return xmlResponse
  End Function
    ''' <summary>
    ''' Returns the mediaurl text only when the reply's rsp element has stat "ok". Otherwise,
    ''' including on any exception, it returns an empty string.
    ''' </summary>
    Public Function TwitPicUpload(ByVal Filename As String, ByVal Message As String, ByVal Username As String, ByVal Password As String) As String

        Dim r As String = String.Empty

        Try

            Dim F() As Byte = IO.File.ReadAllBytes(Filename)
            Dim srtBoundary As String = Guid.NewGuid.ToString
            Dim start As String = String.Format("--{0}", srtBoundary)
            Dim Finish As String = String.Format("--{0}--", srtBoundary)
            Dim request As HttpWebRequest
            request = CType(HttpWebRequest.Create("https://twitpic.com/api/uploadAndPost"), HttpWebRequest)
						Module_Network.SetProxy(request)

						With request
                .Credentials = New NetworkCredential(Username, Password)
                .PreAuthenticate = True
                .AllowWriteStreamBuffering = True
                .ContentType = String.Format("multipart/form-data; boundary={0}", srtBoundary)
                .Method = "POST"
            End With


            Dim t As String = String.Empty

            ' The extension check ignores case via ToUpper, so "photo.Jpeg" gives image/jpeg. Any
            ' other extension returns an empty string before anything is sent.
            If Filename.ToUpper.EndsWith(".GIF") Then
                t = "image/gif"
            ElseIf Filename.ToUpper.EndsWith(".JPG") Then
                t = "image/jpeg"
            ElseIf Filename.ToUpper.EndsWith(".JPEG") Then
                t = "image/jpeg"
            ElseIf Filename.ToUpper.EndsWith(".PNG") Then
                t = "image/png"
            Else
                Return String.Empty
            End If

            Dim s As String
            ' The filename is sent exactly as passed, including any directory path.
            s = String.Format("Content-Disposition: file; name=""{0}""; filename=""{1}""", "media", Filename)

            ' ISO-8859-1 maps each byte 0 to 255 to one character, so re-encoding the built string
            ' in the same charset restores the image bytes unchanged.
            Dim sFile As String = System.Text.Encoding.GetEncoding("iso-8859-1").GetString(F)

            Dim str As New System.Text.StringBuilder

            With str
                .AppendLine(start)
                .AppendLine(s)
                .AppendLine(String.Format("Content-Type: {0}", t))
                .AppendLine()
                .AppendLine(sFile)

                .AppendLine(start)
                .AppendLine(String.Format("Content-Disposition: form-data; name=""{0}""", "username"))
                .AppendLine()
                .AppendLine(Username)

                .AppendLine(start)
                .AppendLine(String.Format("Content-Disposition: form-data; name=""{0}""", "password"))
                .AppendLine()
                .AppendLine(Password)

                If Not String.IsNullOrEmpty(Message) Then
                    .AppendLine(start)
                    .AppendLine(String.Format("Content-Disposition: form-data; name=""{0}""", "message"))
                    .AppendLine()
                    .AppendLine(Message)
                End If

                .AppendLine(Finish)
            End With

            Dim buf As Byte() = System.Text.Encoding.GetEncoding("iso-8859-1").GetBytes(str.ToString)
            ' The length is taken from the encoded buffer, not the string, since that buffer is
            ' exactly what is written.
            request.ContentLength = buf.Length


            Using RequestStream As System.IO.Stream = request.GetRequestStream
                RequestStream.Write(buf, 0, buf.Length)

                Using response As HttpWebResponse = CType(request.GetResponse, HttpWebResponse)
                    Using stream As New System.IO.StreamReader(response.GetResponseStream)
                        Dim tr As String = stream.ReadToEnd
                        Dim xmlResponse As New XmlDocument()

                        xmlResponse.LoadXml(tr)

                        Dim node As XmlNode = xmlResponse.SelectSingleNode("//rsp")

                        ' Only a stat value of "ok" sets the result; any other value leaves it
                        ' empty.
                        If node.Attributes("stat").Value = "ok" Then
                            'success
                            r = xmlResponse.SelectSingleNode("//mediaurl").InnerText
                        End If
                    End Using
                End Using
            End Using
        Catch ex As Exception
        End Try

        Return r
    End Function
End Class
