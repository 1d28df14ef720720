Imports System.Collections.Specialized

Partial Public Class FacebookRestClient

    ''' <summary>
    ''' Retrieves the tags of the given photos; returns their number.
    ''' </summary>
    Public Function photosGetTags(ByVal PhotoIDs() As String, ByRef Tags() As PhotoTag) As Integer
        Dim lcl_ResponseData As String
        Dim lcl_OneTag As String
        Dim lcl_Counter As Integer
        Dim lcl_Parameters As NameValueCollection

        ' The last error is cleared first. When not logged in, the function returns 0 and leaves
        ' Tags as the caller passed it.
        ClearLastError()
        If Not m_LoggedIn Then Exit Function

        lcl_Parameters = New NameValueCollection
        ' The IDs go to the server as one comma-separated value, so {"10","11"} becomes "10,11".
        lcl_Parameters.Add("pids", Join(PhotoIDs, ","))
        lcl_ResponseData = callRemoteMethod("facebook.photos.getTags", lcl_Parameters)

        ' On a server error, ParseFacebookError fills m_LastErrorFunction, m_LastErrorNumber and
        ' m_LastErrorMessage, which the exception text reads. Without exception mode, the result
        ' is 0 and Tags is not touched.
        If IsFacebookError(lcl_ResponseData) Then
            ParseFacebookError(lcl_ResponseData)
            If m_UseExceptionBasedErrors = True Then
                Throw New Exception("A Facebook Error occured in the " & m_LastErrorFunction & " function. The error code returned was " & m_LastErrorNumber & "." & vbCrLf & vbCrLf & "From Facebook: " & m_LastErrorMessage)
            End If
            photosGetTags = 0
            Exit Function
        End If

        ' Tags is reset to one empty slot before parsing. With no tags, Tags still has length 1
        ' (holding Nothing) while the result is 0, so callers should count by the return value.
        ReDim Tags(0)
        lcl_OneTag = GetXMLData(lcl_ResponseData, "photo_tag", 0)
        ' Each pass asks for the photo_tag at index lcl_Counter. The loop ends at the first empty
        ' string, and the array grows by one element per tag.
        Do Until lcl_OneTag = ""
            ReDim Preserve Tags(lcl_Counter)
            Tags(lcl_Counter) = New PhotoTag
            Tags(lcl_Counter).PhotoID = GetXMLData(lcl_OneTag, "pid", 0)
            Tags(lcl_Counter).User = GetXMLData(lcl_OneTag, "subject", 0)
            ' Val gives 0 for a missing or non-numeric coordinate, so an absent xcoord lands at x
            ' = 0. CInt then rounds, e.g. "12.5" becomes 12.
            Tags(lcl_Counter).Position = New Point(CInt(Val(GetXMLData(lcl_OneTag, "xcoord", 0))), CInt(Val(GetXMLData(lcl_OneTag, "ycoord", 0))))
            lcl_Counter = lcl_Counter + 1
            lcl_OneTag = GetXMLData(lcl_ResponseData, "photo_tag", lcl_Counter)
        Loop

        photosGetTags = lcl_Counter
    End Function

    ''' <summary>
    ''' This uses the same grow-by-one parse as photosGetTags. An empty response gives 0 and a Pages
    ''' array of one Nothing slot.
    ''' </summary>
    Private Function ProcessPages(ByRef Response As String, ByRef Pages() As FacebookPage) As Integer
        Dim lcl_Count As Integer
        Dim lcl_OnePage As String

        ReDim Pages(0)
        lcl_OnePage = GetXMLData(Response, "page", 0)
        Do Until lcl_OnePage = ""
            ReDim Preserve Pages(lcl_Count)
            Pages(lcl_Count) = New FacebookPage
            Pages(lcl_Count).PageID = GetXMLData(lcl_OnePage, "page_id", 0)
            Pages(lcl_Count).Name = GetXMLData(lcl_OnePage, "name", 0)
            ' Entity-escaped ampersands in picture URLs are turned back into plain ones, e.g.
            ' "p?a=1&amp;b=2" becomes "p?a=1&b=2".
            Pages(lcl_Count).PictureSmallURL = Replace(GetXMLData(lcl_OnePage, "pic_small", 0), "&amp;", "&")
            Pages(lcl_Count).PictureURL = Replace(GetXMLData(lcl_OnePage, "pic", 0), "&amp;", "&")
            Pages(lcl_Count).PictureSquareURL = Replace(GetXMLData(lcl_OnePage, "pic_square", 0), "&amp;", "&")
            Pages(lcl_Count).PictureBigURL = Replace(GetXMLData(lcl_OnePage, "pic_big", 0), "&amp;", "&")
            Pages(lcl_Count).PictureLargeURL = Replace(GetXMLData(lcl_OnePage, "pic_large", 0), "&amp;", "&")
            Pages(lcl_Count).Type = GetXMLData(lcl_OnePage, "type", 0)
            Pages(lcl_Count).Website = GetXMLData(lcl_OnePage, "website", 0)
            ' Only the exact text "1" counts as added; "true" or an empty value gives False.
            Pages(lcl_Count).HasAddedApp = (GetXMLData(lcl_OnePage, "has_added_app", 0) = "1")
            lcl_Count = lcl_Count + 1
            lcl_OnePage = GetXMLData(Response, "page", lcl_Count)
        Loop

        ProcessPages = lcl_Count
    End Function

    ''' <summary>
    ''' The address (scheme://host[:port]) of the REST and login server: the FacebookServer
    ''' setting, which a run points at this machine, else the address the code names.
    ''' </summary>
    Private Function ServerAddress(ByVal DefaultAddress As String) As String
        Return GetNetworkSetting("FacebookServer", DefaultAddress)
    End Function

End Class
