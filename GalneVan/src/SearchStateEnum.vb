''' <summary>
''' Search states numbered 0 to 3: NotStarted, Searching, Complete and Errored.
''' </summary>
Public Enum SearchStateEnum
    NotStarted
    Searching
    Complete
    Errored
End Enum
