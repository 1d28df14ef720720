''' <summary>
''' The sync phases that CompareRS handles: 1 converts books of the old format, 2 downloads new books, 3 compares
''' changed books.
''' </summary>
Public Class DownControl
    Public Enum DownLoad
        Convert = 1
        NewFile = 2
        Modify = 3
    End Enum
End Class
