Public Class SimulatorManager

    ' to simulate we need a new thread with a new form
    ' but to make it simple for subsequent objects to initiate simulation we need to make it a singleton
    ' this class provides the management services

#Region "Fields"

    Private Shared ReadOnly ms_objSyncRoot As New Object()
    Private Shared ms_objSimulator As frmSimulator
    Private Shared m_tSimulatorThread As Threading.Thread
    Private Shared m_mreSimulatorReady As New Threading.ManualResetEvent(False)

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' The first access starts a thread with its own message loop for the form; the caller blocks
    ''' until the form is created.
    ''' </summary>
    Public Shared ReadOnly Property Simulator() As frmSimulator
        Get
            SyncLock ms_objSyncRoot
                If ms_objSimulator Is Nothing AndAlso Type.GetType("Mono.Runtime") IsNot Nothing Then
                    ' Mono's X11 driver shares one display connection among all message loops: a
                    ' second loop takes the events that another thread waits for, and a scrolled
                    ' TextBox then hangs the till. Under Mono the form runs on the caller's loop.
                    ms_objSimulator = New frmSimulator
                    ms_objSimulator.Show()
                ElseIf ms_objSimulator Is Nothing Then
                    m_tSimulatorThread = New Threading.Thread(AddressOf SimulatorThread)
                    ' Background so the simulator thread does not keep the process alive.
                    m_tSimulatorThread.IsBackground = True
                    m_tSimulatorThread.Name = "Simulator Thread"
                    m_mreSimulatorReady.Reset()
                    m_tSimulatorThread.Start()
                    ' Waiting inside the lock keeps concurrent callers from starting a second
                    ' thread.
                    m_mreSimulatorReady.WaitOne()
                End If
            End SyncLock

            Return ms_objSimulator

        End Get
    End Property

#End Region

#Region "Private Methods"

    Private Shared Sub SimulatorThread()

        Try
            ms_objSimulator = New frmSimulator
            ' Signalled before Application.Run, so callers may get the form before it is shown.
            m_mreSimulatorReady.Set()
            Try
                System.Windows.Forms.Application.Run(ms_objSimulator)
            Catch ex As Exception
                System.Diagnostics.Debug.WriteLine(ex.ToString())
                SyncLock ms_objSyncRoot
                    ms_objSimulator = Nothing
                End SyncLock
            End Try
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine(ex.ToString())
            ms_objSimulator = Nothing
            m_mreSimulatorReady.Set()
        End Try

    End Sub

#End Region

End Class
