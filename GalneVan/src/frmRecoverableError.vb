' Displays a caught exception's type and message with an asterisk sound, and on request opens a
' debug dialog with a report built from that exception.
Imports System.Media

Public Class frmRecoverableError

    Private _Exception As Exception
    Public Property Exception() As Exception
        Get
            Return _Exception
        End Get
        Set(ByVal value As Exception)
            _Exception = value
        End Set
    End Property

    Private Sub frmRecoverableError_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The Exception property must be set before the form loads.
        lblErrorType.Text = Exception.GetType.Name
        lblErrorMessage.Text = Exception.Message

        ' Sound failures are swallowed so the error still shows.
        Try
            My.Computer.Audio.PlaySystemSound(SystemSounds.Asterisk)
        Catch ex As Exception
            ' Ignore
        End Try
    End Sub

    Private Sub butDebugInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDebugInfo.Click
        Using f As New frmDebugInfo
            f.DebugInfo = GenerateExceptionReport(Exception, Nothing)
            f.ShowDialog(Me)
        End Using
    End Sub

End Class
