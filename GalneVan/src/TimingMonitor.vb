''' <summary>
''' Shared timing entry points; each body is empty, so every call does nothing.
''' </summary>
Public Class TimingMonitor
    Public Shared Sub ShowTimingWindow()
    End Sub
    Public Shared Sub StartTiming(ByVal strName As String)
    End Sub
    Public Shared Sub EndTiming(ByVal strName As String)
    End Sub
End Class
