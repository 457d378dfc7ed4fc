''' <summary>
''' Three outcomes of an update search: none found, one found, or a failure. Error is bracketed
''' because it is a Visual Basic keyword.
''' </summary>
Public Enum UpdateSearchResult
    No
    Yes
    [Error]
End Enum
