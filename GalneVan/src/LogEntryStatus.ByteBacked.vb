''' <summary>
''' Byte-backed entry statuses, so Normal, Deleted and Modified are 0, 1 and 2.
''' </summary>
Public Enum LogEntryStatus As Byte
    Normal
    Deleted
    Modified
End Enum
