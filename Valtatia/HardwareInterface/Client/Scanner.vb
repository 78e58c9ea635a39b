Namespace HardwareInterface.Client
    ''' <summary>A barcode scanner of the hardware service; this class only switches it on and off.</summary>
    Public Class Scanner
        Implements IDisposable

        Private ReadOnly m_strName As String
        Private m_blnDisposed As Boolean

        ''' <summary>
        ''' Interface.Connect reads this to send ENABLE again after reconnecting.
        ''' </summary>
        Friend Property Enabled As Boolean

        Friend Sub New(strName As String)
            m_strName = strName
        End Sub

        Public Sub Enable()
            ' The flag is set before sending, so a reconnect still restores the wanted state if
            ' Send throws.
            Enabled = True
            [Interface].Send("ENABLE", m_strName)
        End Sub

        Public Sub Disable()
            Enabled = False
            [Interface].Send("DISABLE", m_strName)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If m_blnDisposed Then Return
            m_blnDisposed = True
            ' When the connection is closed, no CLOSE is sent and the name stays registered, so a
            ' later Connect opens it again.
            If [Interface].IsOpen Then [Interface].Release(m_strName)
        End Sub
    End Class
End Namespace
