Imports System.Threading

''' <summary>
''' A named signal between programs on this machine: each program listens under its own name, and
''' any of them can trigger another by that name (e.g. to bring its window to the front).
''' </summary>
Public Class FocusTrigger
    Implements IDisposable

    Private ReadOnly m_ewhSignal As EventWaitHandle
    Private ReadOnly m_ewhStop As New ManualResetEvent(False)
    Private ReadOnly m_thListener As Thread

    ''' <summary>Raised on a background thread each time another program triggers this name.</summary>
    Public Event Triggered(sender As Object, e As EventArgs)

    Public Sub New(strName As String)
        m_ewhSignal = New EventWaitHandle(False, EventResetMode.AutoReset, HandleName(strName))
        m_thListener = New Thread(AddressOf Listen) With {.IsBackground = True, .Name = "FocusTrigger " & strName}
        m_thListener.Start()
    End Sub

    ''' <summary>Signals the program listening under strName; nothing happens when none is.</summary>
    Public Sub Trigger(strName As String)
        Dim ewhTarget As EventWaitHandle = Nothing
        If EventWaitHandle.TryOpenExisting(HandleName(strName), ewhTarget) Then
            Using ewhTarget
                ewhTarget.Set()
            End Using
        End If
    End Sub

    Private Shared Function HandleName(strName As String) As String
        Return "Valtatia.FocusTrigger." & strName
    End Function

    Private Sub Listen()
        Dim awhHandles As WaitHandle() = {m_ewhSignal, m_ewhStop}
        Do While WaitHandle.WaitAny(awhHandles) = 0
            RaiseEvent Triggered(Me, EventArgs.Empty)
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_ewhStop.Set()
        m_thListener.Join()
        m_ewhSignal.Dispose()
        m_ewhStop.Dispose()
    End Sub
End Class
