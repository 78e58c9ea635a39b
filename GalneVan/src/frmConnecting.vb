' Shows a waiting dialog while a background worker keeps trying to open a SQL Server connection,
' and closes the dialog once an attempt succeeds or the user cancels. Loading the form creates the
' cancellation source and starts the worker, whose loop runs until a test succeeds or the token is
' cancelled. Both buttons record a dialog result and then cancel. The completion handler returns
' that recorded result.
Imports System.Data.SqlClient
Imports System.Threading

Public Class frmConnecting
    Private m_ctsCancelSource As CancellationTokenSource
    ''' <summary>
    ''' Stays OK unless a button changes it before cancelling, so an unchanged value reports that a
    ''' test succeeded.
    ''' </summary>
    Private m_drResult As System.Windows.Forms.DialogResult = DialogResult.OK

    Private WithEvents m_bwConnTest As System.ComponentModel.BackgroundWorker

    Public Property ConnectionString As String

    Private Sub frmConnecting_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        m_ctsCancelSource = New CancellationTokenSource()
        m_bwConnTest = New System.ComponentModel.BackgroundWorker
        m_bwConnTest.RunWorkerAsync()
    End Sub

    Private Sub frmConnecting_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        ' Closing the form (Mono closes it at once on Exit's own DialogResult) stops the retry loop.
        m_ctsCancelSource?.Cancel()
        m_ctsCancelSource?.Dispose()
        m_ctsCancelSource = Nothing

        m_bwConnTest?.Dispose()
        m_bwConnTest = Nothing
    End Sub

    Private Sub m_bwConnTest_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles m_bwConnTest.DoWork
        ' Blocks the worker thread until the loop returns; the returned Boolean is ignored because
        ' m_drResult carries the outcome.
        RepeatedlyTestConnection(m_ctsCancelSource.Token).Wait()
    End Sub

    Private Sub m_bwConnTest_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles m_bwConnTest.RunWorkerCompleted
        ' Runs once the loop has ended, by success or by cancellation, and closes the dialog with
        ' the recorded result.
        Me.DialogResult = m_drResult
    End Sub

    Private Sub butReconfigure_Click(sender As Object, e As EventArgs) Handles butReconfigure.Click
        ' The result is set before cancelling so the completion handler sees Yes rather than the
        ' default OK.
        m_drResult = DialogResult.Yes
        m_ctsCancelSource.Cancel()
    End Sub

    Private Sub butExit_Click(sender As Object, e As EventArgs) Handles butExit.Click
        m_drResult = DialogResult.Cancel
        ' The button's own DialogResult may already have closed the form, whose Closed handler cancels.
        m_ctsCancelSource?.Cancel()
    End Sub

    Private Async Function RepeatedlyTestConnection(ctCancel As CancellationToken) As Task(Of Boolean)
        Do
            ' A failed attempt is retried at once, with no pause between attempts; a cancelled
            ' attempt returns False, and the check below then leaves the loop.
            If Await TestConnectionOnce(Me.ConnectionString, 5, ctCancel) Then
                Return True

            ElseIf ctCancel.IsCancellationRequested Then
                Return False

            End If
        Loop
    End Function

    Private Async Function TestConnectionOnce(strConnectionString As String, intTimeoutSec As Integer, ctCancel As CancellationToken) As Task(Of Boolean)
        Dim csConn As New SqlConnectionStringBuilder
        Try
            ' If the string cannot be parsed, the error is swallowed and the original string is
            ' used without the timeout override.
            Try
                csConn.ConnectionString = strConnectionString
                csConn.ConnectTimeout = intTimeoutSec
                strConnectionString = csConn.ConnectionString
            Catch
            End Try
            Using connTest As New SqlConnection(strConnectionString)
                Await connTest.OpenAsync(ctCancel)
                Using command As New SqlCommand("SELECT 1", connTest)
                    command.CommandTimeout = intTimeoutSec
                    Dim testValue As Object = Await command.ExecuteScalarAsync(ctCancel)
                    ' Any result other than the integer 1 counts as a failed test; the throw is
                    ' caught below and becomes False.
                    If testValue Is Nothing OrElse TypeOf testValue Is DBNull OrElse CInt(testValue) <> 1 Then
                        Throw New ApplicationException()
                    End If
                End Using
                connTest.Close()
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

End Class
