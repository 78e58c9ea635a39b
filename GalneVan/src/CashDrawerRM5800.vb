' Pops a cash drawer through an RM5800Printer on a given COM port. It opens a fresh printer
' connection for each operation instead of keeping one, which is why Open and Close do nothing.
' Initialize and Pop each take the port's DeviceAccessCoordinator lock, create the printer, make
' one call and dispose both. They do this inside ProcessOnThread, which runs the work on its own
' thread and throws if the work overruns the timeout.
Imports System.Threading
Imports Valtatia.Logging

Public Class CashDrawerRM5800
    Inherits CashDrawer

    Private Const LOG_TAG As String = "CashDrawerRM5800"

    Private ReadOnly m_strComPort As String
    Private ReadOnly m_intPinIndex As Integer
    Private ReadOnly m_intOnTime As Integer
    Private ReadOnly m_intOffTime As Integer

    Public Sub New(ByVal strComPort As String, ByVal intPinIndex As Integer, ByVal intOnTime As Integer, ByVal intOffTime As Integer)
        m_strComPort = strComPort
        m_intPinIndex = intPinIndex
        m_intOnTime = intOnTime
        m_intOffTime = intOffTime
    End Sub

    Public Overrides Function Initialize() As Boolean
        Try
            ProcessOnThread(
                Sub()
                    ' Using disposes in reverse order, so the printer is released before the port
                    ' lock is.
                    Using _
                        dac = New DeviceAccessCoordinator(m_strComPort),
                        rm5800 = New RM5800Printer(m_strComPort, True, False, 0)

                        rm5800.Initialize()
                    End Using
                End Sub, 2000)

            Return True
        Catch ex As Exception
            ' Any failure, including a TimeoutException from ProcessOnThread, is logged and
            ' reported as False instead of being thrown.
            Log.LogWarning(LOG_TAG, String.Format("Error initializing device. {0}: {1}", ex.GetType().Name, ex.Message))
            Return False
        End Try
    End Function

    Public Overrides Sub Open()
    End Sub

    Public Overrides Sub Close()
    End Sub

    Public Overrides Function Pop() As Boolean
        ProcessOnThread(
            Sub()
                Using _
                    dac = New DeviceAccessCoordinator(m_strComPort),
                    rm5800 = New RM5800Printer(m_strComPort, True, False, 0)

                    ' Times are halved and truncated to fit a byte, so 100 and 101 both become 50.
                    ' Any time above 511 makes CByte overflow, and that exception surfaces from
                    ' Pop.
                    rm5800.KickDrawer(CByte(m_intPinIndex), CByte(Int(m_intOnTime / 2)), CByte(Int(m_intOffTime / 2)))
                End Using
            End Sub, 1000 + m_intOnTime + m_intOffTime)
        ' Pop returns True whenever it returns at all. Errors reach the caller as exceptions,
        ' unlike Initialize.
        Return True
    End Function

    ''' <summary>
    ''' Runs the action on a new foreground thread and waits for it. On timeout the thread is
    ''' aborted and a TimeoutException is thrown. Otherwise any exception the action raised is
    ''' rethrown on the caller's thread.
    ''' </summary>
    Private Shared Sub ProcessOnThread(ByVal aAction As Action, ByVal intTimeoutMs As Integer)
        ' Received Data Exception?
        Dim caught As Exception = Nothing

        Dim printThread As Thread = New Thread(
        Sub()
            Try
                ' Do Work on Dedicated Thread.
                aAction.Invoke()

            Catch ex As Exception
                caught = ex
            End Try
        End Sub)

        printThread.IsBackground = False
        printThread.Name = "Receipt print thread"
        printThread.Start()

        If Not printThread.Join(intTimeoutMs) Then
            printThread.Abort()
            Throw New TimeoutException("Timed out communicating with receipt printer")
        End If

        If caught IsNot Nothing Then
            Throw caught
        End If
    End Sub

End Class
