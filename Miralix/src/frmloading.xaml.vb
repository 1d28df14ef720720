Imports System.Net

''' <summary>
''' Downloads the new version's installer into DEFAULT_PATH\Update. ShowDialog returns True with
''' fileFullPath set when the download is complete.
''' </summary>
Partial Public Class frmloading
    ''' <summary>
    ''' Set before the download starts, so it names the target file even when the download later
    ''' fails or is cancelled.
    ''' </summary>
    Public fileFullPath As String = String.Empty

    Private WithEvents MiralixClientDownload As New WebClient()

    Private Sub frmloading_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        StatusTitle1.Text = CBizCom.PSMGetString(1190)
        Dim sUrl As String = GetNetworkSetting("UpdateSetupUrl", "http://www.pen-vendor.example/notes/win/MiralixSetup.exe")
        Dim sDir As String = CBizCom.DEFAULT_PATH & "\Update"
        ' CreateDirectory does nothing when the folder already exists, so later updates reuse it.
        IO.Directory.CreateDirectory(sDir)
        ' The file takes the URL's last path segment as its name; a URL ending in /win/Setup.exe
        ' saves to DEFAULT_PATH\Update\Setup.exe.
        fileFullPath = sDir & "\" & IO.Path.GetFileName(New Uri(sUrl).LocalPath)
        MiralixClientDownload.DownloadFileAsync(New Uri(sUrl), fileFullPath)
    End Sub

    Private Sub MiralixClientDownload_DownloadProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs) Handles MiralixClientDownload.DownloadProgressChanged
        Progress1.Value = e.ProgressPercentage
    End Sub

    Private Sub MiralixClientDownload_DownloadFileCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles MiralixClientDownload.DownloadFileCompleted
        If e.Error IsNot Nothing Then
            CBizCom.PNFMsgBox(e.Error.Message)
        End If
        ' Setting DialogResult closes the window; a failed or cancelled download gives False.
        Me.DialogResult = (e.Error Is Nothing AndAlso Not e.Cancelled)
    End Sub

    Private Sub frmloading_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Runs on every close, including the one caused by setting DialogResult, so closing the
        ' window early stops an unfinished download.
        MiralixClientDownload.CancelAsync()
    End Sub

End Class
