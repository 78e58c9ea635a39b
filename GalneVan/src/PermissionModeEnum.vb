''' <summary>
''' Three access modes, numbered 0 to 2: NotAccessible, Granted and RequireManager.
''' </summary>
Public Enum PermissionModeEnum
    NotAccessible
    Granted
    RequireManager
End Enum
