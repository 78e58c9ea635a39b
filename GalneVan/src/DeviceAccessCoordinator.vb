' Serializes work on a named device within this process. The constructor blocks until it owns the
' Mutex kept for that name, and Dispose releases it, so a Using block becomes a critical section.
' Names are uppercased, so "com3" and "COM3" share one mutex, and entries are never removed.
Imports System.Threading

Public Class DeviceAccessCoordinator
    Implements IDisposable

    Private Shared ReadOnly ms_dicDeviceMutexes As Dictionary(Of String, Mutex) = New Dictionary(Of String, Mutex)

    Private m_mDeviceMutex As Mutex
    Private m_blnDisposed As Boolean

    Public Sub New(ByVal strDeviceName As String)
        m_mDeviceMutex = GetDeviceMutex(strDeviceName)
        ' There is no timeout, so this waits for as long as the current owner holds the device.
        m_mDeviceMutex.WaitOne()
    End Sub

    Private Shared Function GetDeviceMutex(ByVal strDeviceName As String) As Mutex
        SyncLock ms_dicDeviceMutexes
            If ms_dicDeviceMutexes.ContainsKey(strDeviceName.ToUpper()) Then
                Return ms_dicDeviceMutexes(strDeviceName.ToUpper())
            Else
                Dim mDeviceMutex = New Mutex
                ms_dicDeviceMutexes.Add(strDeviceName.ToUpper(), mDeviceMutex)
                Return mDeviceMutex
            End If
        End SyncLock
    End Function

    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not m_blnDisposed Then
            If disposing Then
                If m_mDeviceMutex IsNot Nothing Then
                    ' ReleaseMutex must run on the thread that acquired the mutex, so Dispose
                    ' belongs on the thread that constructed this object.
                    m_mDeviceMutex.ReleaseMutex()
                    m_mDeviceMutex = Nothing
                End If
            End If

            m_blnDisposed = True
        End If
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
