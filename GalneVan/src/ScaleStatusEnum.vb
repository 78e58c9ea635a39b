''' <summary>
''' Scale states numbered 0 to 3, with Offline first and Valid last.
''' </summary>
Public Enum ScaleStatusEnum
    Offline
    Underflow
    Overflow
    Valid
End Enum
