''' <summary>
''' Stores the application's key, secret, access type and name in module-level fields that any
''' project code can read or replace through read-write properties. Module members are shared, so a
''' value set anywhere is seen by every later reader.
''' </summary>
Module AppInfo
    Private _apiKey As String = "YOUR_APP_KEY"
    Private _secret As String = "YOUR_APP_SECRET"
    Private _appType As String = "app_folder"
    Private _appName As String = "Miralix"
    Property APP_KEY() As String
        Get
            Return _apiKey
        End Get
        Set(ByVal value As String)
            _apiKey = value
        End Set
    End Property
    Property APP_SECRET() As String
        Get
            Return _secret
        End Get
        Set(ByVal value As String)
            _secret = value
        End Set
    End Property
    ''' <summary>
    ''' Starts as app_folder, and the setter stores any string without checking it.
    ''' </summary>
    Property ACCESS_TYPE() As String
        Get
            Return _appType
        End Get
        Set(ByVal value As String)
            _appType = value
        End Set
    End Property
    Property APP_NAME() As String
        Get
            Return _appName
        End Get
        Set(ByVal value As String)
            _appName = value
        End Set
    End Property
End Module
