Namespace Logging
    ''' <summary>Writes entries to the console.</summary>
    Public Class ConsoleLogListener
        Inherits LogListenerBase

        ''' <summary>
        ''' The base class keeps this level, and Log compares each entry with it before calling
        ''' WriteLog.
        ''' </summary>
        Public Sub New(minLevel As LogLevel)
            MyBase.New(minLevel)
        End Sub

        ''' <summary>
        ''' Log calls this only for entries that pass its level checks.
        ''' </summary>
        Public Overrides Sub WriteLog(entry As LogEntry)
            Console.WriteLine(entry.ToString())
        End Sub
    End Class
End Namespace
