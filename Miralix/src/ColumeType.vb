''' <summary>
''' The three result columns of the search dialog (SearchResultPanel.SetOwnerHandle).
''' </summary>
Public Enum ColumeType
    SEARCH_NOTEBOOK = 1
    SEARCH_NOTE = 2
    SEARCH_TAG = 3
End Enum
