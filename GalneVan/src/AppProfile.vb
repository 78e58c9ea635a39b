''' <summary>
''' Lists three application profiles, numbered 0 to 2 in declaration order.
''' </summary>
Public Enum AppProfile
    Live
    Train
    Staging
End Enum
