''' <summary>
''' Results of the sync settings: Success (0) is the stored value for "all books", which makes a sync take every book.
''' </summary>
Public Class CDropBox
    Public Enum DeviceResult
        Success = 0
    End Enum
End Class
