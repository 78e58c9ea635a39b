''' <summary>
''' Three outcome states, visible only inside this assembly because it is Friend.
''' </summary>
Friend Enum StatusType
    Normal
    Success
    Fail
End Enum
