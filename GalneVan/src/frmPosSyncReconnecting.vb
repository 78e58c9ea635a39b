Imports System.ComponentModel

Public Class frmPosSyncReconnecting

    Private WithEvents m_bwReconnect As BackgroundWorker

    Private Sub frmPosSyncReconnecting_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'Center the form positon
        Dim offset As Point = Screen.PrimaryScreen.Bounds.Size - Me.Size
        Me.Location = New Point(CInt(offset.X / 2), CInt(offset.Y / 2))

        ' start reconnect process; the worker reports back on this dialog's own thread
        Threading.SynchronizationContext.SetSynchronizationContext(New DialogContext(Me))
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

    ''' <summary>
    ''' Posts to the dialog's thread. Mono's Windows Forms context posts every callback to the first
    ''' UI thread, which waits in PosSync.Reconnect until this dialog closes.
    ''' </summary>
    Private Class DialogContext
        Inherits Threading.SynchronizationContext
        Private ReadOnly m_frmDialog As Form
        Public Sub New(frmDialog As Form)
            m_frmDialog = frmDialog
        End Sub
        Public Overrides Sub Post(d As Threading.SendOrPostCallback, state As Object)
            m_frmDialog.BeginInvoke(d, state)
        End Sub
    End Class

End Class
