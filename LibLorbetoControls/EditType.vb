''' <summary>
''' Four edit kinds; None is zero and so the default value.
''' </summary>
Public Enum EditType
    None = 0
    Inserted = 1
    Deleted = 2
    Backspace = 3
End Enum
