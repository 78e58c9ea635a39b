''' <summary>
''' DebugInfo reads and writes txtDebugInfo.Text directly, keeping no separate copy of the string.
''' </summary>
Public Class frmDebugInfo
    Property DebugInfo() As String
        Get
            Return txtDebugInfo.Text
        End Get
        Set(ByVal value As String)
            txtDebugInfo.Text = value
        End Set
    End Property
End Class
