' Serial communication methods, each member carrying a Description attribute text that can be read
' by reflection.
Imports System.ComponentModel

Public Enum SerialCommsMethod
    <Description("Normal (.NET built-in)")>
    Normal
    <Description("Synchronous (Win32 native)")>
    Sync
    <Description("Asynchronous (Win32 native)")>
    AsyncNative
End Enum
