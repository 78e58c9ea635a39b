Namespace Logging
    ''' <summary>
    ''' The program's log. Each entry goes to every listener whose MinLogLevel it reaches, or whose
    ''' level for the entry's tag it reaches.
    ''' </summary>
    Public Class Log
        ''' <summary>
        ''' Shared by every caller and locked on itself, both for each change and for the copy that
        ''' Write takes.
        ''' </summary>
        Private Shared ReadOnly ms_lstListeners As New List(Of ILogListener)

        ''' <summary>
        ''' All members are shared, so no instance is needed to log.
        ''' </summary>
        Protected Sub New()
        End Sub

        ''' <summary>
        ''' Adding the same listener twice changes nothing, so an entry never reaches one listener
        ''' twice.
        ''' </summary>
        Public Shared Sub AddListener(listener As ILogListener)
            SyncLock ms_lstListeners
                If Not ms_lstListeners.Contains(listener) Then ms_lstListeners.Add(listener)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Removing a listener that was never added does nothing.
        ''' </summary>
        Public Shared Sub RemoveListener(listener As ILogListener)
            SyncLock ms_lstListeners
                ms_lstListeners.Remove(listener)
            End SyncLock
        End Sub

        Public Shared Sub LogDebug(text As String)
            Write(New LogEntry(LogLevel.Debug, text, Nothing))
        End Sub

        Public Shared Sub LogDebug(tag As String, text As String)
            Write(New LogEntry(LogLevel.Debug, text, tag))
        End Sub

        Public Shared Sub LogInfo(text As String)
            Write(New LogEntry(LogLevel.Info, text, Nothing))
        End Sub

        Public Shared Sub LogInfo(tag As String, text As String)
            Write(New LogEntry(LogLevel.Info, text, tag))
        End Sub

        Public Shared Sub LogWarning(text As String)
            Write(New LogEntry(LogLevel.Warning, text, Nothing))
        End Sub

        Public Shared Sub LogWarning(tag As String, text As String)
            Write(New LogEntry(LogLevel.Warning, text, tag))
        End Sub

        Public Shared Sub LogError(text As String, ex As Exception)
            Write(New LogEntry(LogLevel.Error, text, ex, Nothing))
        End Sub

        Public Shared Sub LogError(tag As String, text As String, ex As Exception)
            Write(New LogEntry(LogLevel.Error, text, ex, tag))
        End Sub

        Public Shared Sub LogFatal(text As String, ex As Exception)
            Write(New LogEntry(LogLevel.Fatal, text, ex, Nothing))
        End Sub

        ''' <summary>
        ''' The list is copied under the lock and the listeners are called outside it, so listeners
        ''' can be added or removed while an entry is being written, and a slow listener does not
        ''' hold the lock.
        ''' </summary>
        Private Shared Sub Write(entry As LogEntry)
            Dim arrListeners As ILogListener()
            SyncLock ms_lstListeners
                arrListeners = ms_lstListeners.ToArray()
            End SyncLock
            For Each listener As ILogListener In arrListeners
                Try
                    ' An entry passes if it reaches the listener's overall level or, when it has a
                    ' tag, that tag's level. For example, with MinLogLevel Warning and tag "db"
                    ' set to Debug, a Debug entry tagged "db" is written but an untagged one is
                    ' not. A tag level can therefore only add entries, never hold back ones that
                    ' MinLogLevel lets through.
                    If entry.Level >= listener.MinLogLevel OrElse
                        (entry.Tag IsNot Nothing AndAlso entry.Level >= listener.LogLevelForTag(entry.Tag)) Then
                        listener.WriteLog(entry)
                    End If
                Catch
                    ' A listener that fails must not fail the code that logs.
                End Try
            Next
        End Sub
    End Class
End Namespace
