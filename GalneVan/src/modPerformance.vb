' Times method calls for a performance log. A caller creates a TraceObject when a method starts,
' which logs an ENTER line with the caller's full signature. Disposing the object logs an EXIT
' line with the elapsed milliseconds. Logging happens only while the TraceSwitch boolean switch is
' enabled. Every TraceObject writes through one shared file listener, which is created lazily.
' Exceptions can be reported through the same object, so they appear between that call's entry and
' exit lines.
Imports System.Reflection
Imports Valtatia.Logging

Friend Module modPerformance
    Private ms_fllPerfLog As FileLogListener
    Private ReadOnly m_objSyncObject As Object = New Object()
    Private ReadOnly m_bsTrace As New BooleanSwitch("TraceSwitch", "Turn performance monitoring and on.")

    Private ReadOnly Property PerfLog As FileLogListener
        Get
            ' The lock ensures only one shared listener is created when several threads start
            ' tracing at once.
            SyncLock m_objSyncObject
                If ms_fllPerfLog Is Nothing Then
                    ms_fllPerfLog = New FileLogListener(LogLevel.Debug, clsSettings.LogPath, "Performance")
                End If
                Return ms_fllPerfLog
            End SyncLock
        End Get
    End Property

    Public Class TraceObject
        Implements IDisposable

        Private m_blnDisposed As Boolean
        Private ReadOnly m_strMethodDeclaration As String
        Private ReadOnly m_dStartTime As DateTime

        Public Sub New()
            Try
                If m_bsTrace.Enabled Then
                    ' Frame 0 is this constructor, so frame 1 is the method that created the
                    ' object. The signature is kept so the exit and exception lines match the
                    ' entry line.
                    m_strMethodDeclaration = GetLogMethodDeclaration(New StackTrace().GetFrame(1).GetMethod())
                    PerfLog.WriteLog(New LogEntry(LogLevel.Debug, m_strMethodDeclaration & " ENTER", Nothing))
                End If
            Catch ex As System.Exception
            End Try
            ' The start time is taken after the entry line is written, so the elapsed time leaves
            ' out the cost of logging the entry.
            m_dStartTime = DateTime.UtcNow
        End Sub

        Private Sub Destructor()
            Try
                If m_bsTrace.Enabled Then
                    ' A method that runs for a quarter of a second logs "EXIT 250". If the switch
                    ' was off at construction, the declaration is Nothing, and VB concatenation
                    ' treats it as empty.
                    Dim tsElapsed As TimeSpan = DateTime.UtcNow - m_dStartTime
                    PerfLog.WriteLog(New LogEntry(LogLevel.Debug, m_strMethodDeclaration & " EXIT " & CStr(tsElapsed.TotalMilliseconds), Nothing))
                End If
            Catch ex As System.Exception
            End Try
        End Sub

        Public Sub Exception(ByVal ex As System.Exception)
            ' This overload writes to the general error log even when tracing is off. The overload
            ' with a note writes only to the performance log.
            Log.LogError("Exception caught by performance monitor", ex)
            If m_bsTrace.Enabled Then
                PerfLog.WriteLog(New LogEntry(LogLevel.Error, m_strMethodDeclaration & " EXCEPTION", ex, Nothing))
            End If
        End Sub

        Public Sub Exception(ByVal ex As System.Exception, ByVal strNote As String)
            If m_bsTrace.Enabled Then
                PerfLog.WriteLog(New LogEntry(LogLevel.Error, m_strMethodDeclaration & " EXCEPTION " & strNote, ex, Nothing))
            End If
        End Sub

        Private Function GetLogMethodDeclaration(ByVal mbCallingMethod As MethodBase) As String
            Dim arrParameters As ParameterInfo() = mbCallingMethod.GetParameters()
            Dim strMethodName As String = mbCallingMethod.ReflectedType.FullName & "." & mbCallingMethod.Name
            ' Each parameter is shown as its short type name, then its name. For example, Save(id
            ' As Long, name As String) on class App.Repo becomes "App.Repo.Save(Int64 id, String
            ' name)".
            Dim strParameters As String = String.Join(", ", arrParameters.Select(Function(piParam As ParameterInfo) piParam.ParameterType.Name & " " & piParam.Name).ToArray())
            Return strMethodName & "(" & strParameters & ")"
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The flag means repeated Dispose calls write only one EXIT line.
            If Not m_blnDisposed Then
                Destructor()
                m_blnDisposed = True
            End If
            GC.SuppressFinalize(Me)
        End Sub
    End Class
End Module
