Imports System.IO
Imports System.Xml.Linq

''' <summary>
''' Keeps the Twitter sign-in (access token, its secret and the screen name) in DEFAULT_PATH\Twitter.xml.
''' </summary>
Public Class XMLStuff
    Public Token As String = String.Empty
    Public TokenSecret As String = String.Empty
    Public ScreenName As String = String.Empty

    Private ReadOnly Property FileName As String
        Get
            Return CBizCom.DEFAULT_PATH & "\Twitter.xml"
        End Get
    End Property

    ''' <summary>Reads the stored sign-in; False when there is none.</summary>
    Public Function Load() As Boolean
        If Not File.Exists(FileName) Then Return False
        Dim doc As XElement = XElement.Load(FileName)
        Token = CStr(doc.Element("Token"))
        TokenSecret = CStr(doc.Element("TokenSecret"))
        ScreenName = CStr(doc.Element("ScreenName"))
        Return Not String.IsNullOrEmpty(Token)
    End Function

    Public Sub Save(ByVal sToken As String, ByVal sTokenSecret As String, ByVal sScreenName As String)
        Token = sToken
        TokenSecret = sTokenSecret
        ScreenName = sScreenName
        Dim doc As New XElement("Twitter", New XElement("Token", Token), New XElement("TokenSecret", TokenSecret), New XElement("ScreenName", ScreenName))
        doc.Save(FileName)
    End Sub

    ''' <summary>Forgets the stored sign-in.</summary>
    Public Sub Logout()
        If File.Exists(FileName) Then File.Delete(FileName)
        Token = String.Empty
        TokenSecret = String.Empty
        ScreenName = String.Empty
    End Sub
End Class
