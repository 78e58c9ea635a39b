Namespace Logging
    ''' <summary>Severity of a log entry; stored as an integer, so the values run from Debug = 0 upwards.</summary>
    Public Enum LogLevel
        Debug = 0
        Info = 1
        Warning = 2
        [Error] = 3
        Fatal = 4
    End Enum
End Namespace
