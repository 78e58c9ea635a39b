Imports System.ComponentModel

Public Class frmPosSyncReconnecting

    Private WithEvents m_bwReconnect As BackgroundWorker

    Private Sub frmPosSyncReconnecting_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Center the form positon
        Dim offset As Point = Screen.PrimaryScreen.Bounds.Size - Me.Size
        Me.Location = New Point(CInt(offset.X / 2), CInt(offset.Y / 2))

        ' start reconnect process
        m_bwReconnect = New BackgroundWorker()
        m_bwReconnect.RunWorkerAsync()

    End Sub

    Private Sub m_bwReconnect_DoWork(sender As Object, e As DoWorkEventArgs) Handles m_bwReconnect.DoWork
        ' Defaults to False so a reconnect that fails or throws still counts as a failure and is
        ' retried.
        e.Result = False
        Try
            e.Result = PosSync.InternalReconnect()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub m_bwReconnect_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles m_bwReconnect.RunWorkerCompleted
        If e.Result = False Then
            ' The worker is no longer busy here, so it can restart at once; retries repeat without
            ' delay until reconnect returns True.
            m_bwReconnect.RunWorkerAsync()
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

End Class
