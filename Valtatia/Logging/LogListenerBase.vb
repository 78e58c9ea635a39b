Imports System.Collections.Concurrent

Namespace Logging
    ''' <summary>The levels that every listener of this library keeps: one overall, and one per tag.</summary>
    Public MustInherit Class LogListenerBase
        Implements ILogListener

        ''' <summary>
        ''' A concurrent dictionary, because Log reads it from any thread that logs while levels may
        ''' be set elsewhere.
        ''' </summary>
        Private ReadOnly m_dicTagLevels As New ConcurrentDictionary(Of String, LogLevel)

        Protected Sub New(minLevel As LogLevel)
            MinLogLevel = minLevel
        End Sub

        Public Property MinLogLevel As LogLevel Implements ILogListener.MinLogLevel

        Public Property LogLevelForTag(tag As String) As LogLevel Implements ILogListener.LogLevelForTag
            Get
                Dim llLevel As LogLevel
                ' A tag with no level of its own falls back to MinLogLevel, so it changes nothing
                ' in Log's check.
                If m_dicTagLevels.TryGetValue(tag, llLevel) Then Return llLevel
                Return MinLogLevel
            End Get
            Set(value As LogLevel)
                ' Setting a tag again replaces its level; nothing here removes one.
                m_dicTagLevels(tag) = value
            End Set
        End Property

        Public MustOverride Sub WriteLog(entry As LogEntry) Implements ILogListener.WriteLog
    End Class
End Namespace
