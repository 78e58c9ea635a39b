Namespace Logging
    ''' <summary>One line of the log, handed to each listener.</summary>
    Public Class LogEntry
        Public ReadOnly Property Level As LogLevel
        Public ReadOnly Property Text As String
        Public ReadOnly Property Tag As String
        Public ReadOnly Property Exception As Exception
        Public ReadOnly Property Timestamp As DateTime

        Public Sub New(level As LogLevel, text As String, tag As String)
            Me.New(level, text, Nothing, tag)
        End Sub

        Public Sub New(level As LogLevel, text As String, ex As Exception, tag As String)
            Me.Level = level
            Me.Text = text
            Me.Exception = ex
            Me.Tag = tag
            ' Taken at construction in local time, so the line shows when the entry was made, not
            ' when a listener wrote it.
            Timestamp = DateTime.Now
        End Sub

        ''' <summary>The entry as one line of text, the exception appended where there is one.</summary>
        Public Overrides Function ToString() As String
            ' For example, Warning with tag "db" and text "slow" gives the timestamp followed by
            ' "WARNING [db] slow"; without a tag the brackets are left out.
            Dim strLine As String = Timestamp.ToString("yyyy-MM-dd HH:mm:ss.fff") & " " & Level.ToString().ToUpperInvariant() &
                If(Tag Is Nothing, "", " [" & Tag & "]") & " " & Text
            ' The exception's own text, with its stack trace, follows on new lines, so the result
            ' may span several lines.
            If Exception IsNot Nothing Then strLine &= Environment.NewLine & Exception.ToString()
            Return strLine
        End Function
    End Class
End Namespace
