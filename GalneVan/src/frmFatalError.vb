''' <summary>
''' Shows the assigned Exception's type name and message with a warning sound, and offers a modal
''' dialog with a generated report; Exception must be set before the form loads.
''' </summary>
Public Class frmFatalError
    Public Property Exception As Exception
    Private Sub frmFatalError_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lblErrorType.Text = Exception.GetType().Name
        lblErrorMessage.Text = Exception.Message
        Try
            ' Sound playback sits inside Try so that a sound failure cannot stop the error form
            ' from loading.
            My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
        Catch ex As Exception
            ' Ignore.
        End Try

    End Sub

    Private Sub butDebugInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butDebugInfo.Click
        ' Using disposes the debug dialog once ShowDialog returns.
        Using frm As New frmDebugInfo()
            frm.DebugInfo = GenerateExceptionReport(Exception, Nothing)
            frm.ShowDialog(Me)
        End Using
    End Sub
End Class
