Namespace Logging
    ''' <summary>A destination for log entries.</summary>
    Public Interface ILogListener
        Property MinLogLevel As LogLevel
        ''' <summary>The level from which entries with this tag are written.</summary>
        Property LogLevelForTag(tag As String) As LogLevel
        Sub WriteLog(entry As LogEntry)
    End Interface
End Namespace
