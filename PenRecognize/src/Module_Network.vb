' Reads proxy settings from a per-user registry key and applies them to a web request.
' GetRegistryKey picks the key path by OS bitness and either opens the key read-only or creates it
' writable. SetProxy uses the read-only path and copies the values into the module's public fields
' before building the proxy.
Imports System.Net

Public Module Module_Network

#Region ""
    ''' <summary>
    ''' Last proxy settings read by SetProxy; they keep their previous values when the key is
    ''' missing.
    ''' </summary>
    Public ProxyIP As String = ""
    Public ProxyPort As Integer = 0
    Public ProxyUserName As String = ""
    Public ProxyUserPswd As String = ""
    Public ProxyUseOn As Boolean = False
#End Region


    ''' <summary>
    ''' With bOpen True the key is opened for reading and regWord is Nothing when the key is absent;
    ''' with False the key is created if needed with write access. Returns whether a key came back
    ''' in regWord.
    ''' </summary>
    Public Function GetRegistryKey(ByRef regWord As Microsoft.Win32.RegistryKey, bOpen As Boolean) As Boolean
        Dim regCBase As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser
        If bOpen Then
            If System.Environment.Is64BitOperatingSystem Then
                regWord = regCBase.OpenSubKey("Software\Wow6432Node\PNF\Miralix\Settings")
            Else
                regWord = regCBase.OpenSubKey("Software\PNF\Miralix\Settings")
            End If
        Else
            If System.Environment.Is64BitOperatingSystem Then
                regWord = regCBase.CreateSubKey("Software\Wow6432Node\PNF\Miralix\Settings", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
            Else
                regWord = regCBase.CreateSubKey("Software\PNF\Miralix\Settings", Microsoft.Win32.RegistryKeyPermissionCheck.ReadWriteSubTree)
            End If
        End If

        regCBase.Dispose()

        If regWord Is Nothing Then
            Return False
        End If

        Return True
    End Function

    Public Sub SetProxy(ByRef req As HttpWebRequest)
        Dim regWord As Microsoft.Win32.RegistryKey = Nothing

        If GetRegistryKey(regWord, True) Then
            Using regWord
            ProxyUseOn = CBool(regWord.GetValue("ProxyUseOn", False))
            ProxyIP = CStr(regWord.GetValue("ProxyIP", ""))
            ProxyPort = CInt(regWord.GetValue("ProxyPort", 0))
            ProxyUserName = CStr(regWord.GetValue("ProxyUserName", ""))
            ProxyUserPswd = CStr(regWord.GetValue("ProxyUserPswd", ""))

            ' The request's proxy is set only when the setting is enabled, and credentials are
            ' attached only for a non-empty user name.
            If ProxyUseOn Then
                Dim myProxy As New WebProxy(ProxyIP, ProxyPort)
                If String.IsNullOrEmpty(ProxyUserName) Then
                Else
                    myProxy.Credentials = New NetworkCredential(ProxyUserName, ProxyUserPswd)
                End If

                req.Proxy = myProxy
            End If
            End Using
        End If

    End Sub


End Module
