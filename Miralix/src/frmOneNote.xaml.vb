' A WPF window that signs the user in to OneNote through a hosted browser control. Loaded sends
' the browser to the Live authorize page. LoadCompleted watches each finished page until the
' redirect carries "code=". It then swaps the code for tokens through OnenoteAPI, fetches the
' user, saves everything through SqliteHelper, sets the global login state and closes the window.
' The caller reads bConnectResult after the window closes.
Imports Evernote
Imports Evernote.EDAM
Imports Evernote.EDAM.Type
Imports Evernote.EDAM.NoteStore
Imports Evernote.EDAM.UserStore

Imports System
Imports Thrift.Transport
Imports Thrift.Protocol
Imports System.Linq
Imports BizCom.CBizCom
Imports System.Windows.Controls

Imports System.Net.Json
Imports System.Security.Cryptography
Imports BizCom

Partial Public Class frmOneNote

    Public MainMenuControl As MainMenuStripControl

    ''' <summary>
    ''' Space-separated scopes, inserted as the {1} placeholder of the authorize URL.
    ''' </summary>
    Private Const scope As String = "office.onenote_update wl.offline_access"
    Private Const client_id As String = "YOUR_CLIENT_ID"
    Private Const client_secret As String = "YOUR_CLIENT_SECRET"

    Dim authtoken As String = String.Empty

    ''' <summary>
    ''' Stays False when the user closes the window before any code arrives.
    ''' </summary>
    Public bConnectResult As Boolean = False


    Private Sub frmOneNote_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Try
            Dim url As String = ""

            ' Both the authorize endpoint and the desktop redirect_uri are built on the same
            ' LiveLoginUrl base.
            url = String.Format(OnenoteAPI.LiveLoginUrl & "/oauth20_authorize.srf?client_id={0}&redirect_uri=" & OnenoteAPI.LiveLoginUrl & "/oauth20_desktop.srf&response_type=code&scope={1}", client_id, scope)

            wbLogin.Navigate(New Uri(url))

        Catch ex As Exception
            ' A failure while building or navigating the URL clears both login flags and closes
            ' the window at once.
            ConsoleWriteLine("Onenote connect error - " & ex.Message)
            bConnectResult = False
            bOnenoteLogin = False
            Close()
        End Try

    End Sub

    Private Sub wbLogin_LoadCompleted(sender As Object, e As System.Windows.Navigation.NavigationEventArgs) Handles wbLogin.LoadCompleted

        If e.Uri.AbsoluteUri.Contains("code=") Then
            ' Takes everything after the first "code=" in the URL, including any text that follows
            ' the code.
            Dim Authcode As String = System.Text.RegularExpressions.Regex.Split(e.Uri.AbsoluteUri, "code=")(1)
            Dim accessToken As String = Nothing
            Dim refreshToken As String = Nothing

            ' accessToken and refreshToken start as Nothing and are used afterwards, so GetToken
            ' fills them through its arguments.
            OnenoteAPI.GetToken(Authcode, accessToken, refreshToken)

            Dim userId As String = Nothing
            Dim userName As String = Nothing

            OnenoteAPI.GetUserInfo(accessToken, userName, userId)

            SqliteHelper.InsertOneNoteTable(userName, client_id, client_secret, accessToken, refreshToken, userId)
            g_OneNoteUsrID = userId
            g_OneNoteUsrName = userName
            bOnenoteLogin = True
            bConnectResult = True

            Close()
        End If
    End Sub


    Public Sub New(ByVal view As MainMenuStripControl)
        InitializeComponent()

        ' Set member value
        Me.MainMenuControl = view

    End Sub

End Class
