''' <summary>
''' The start-up splash: the brand's splash image and text, the current loading step and its
''' progress. Main shows it first and makes it the owner of the start-up dialogs.
''' </summary>
Public Class frmSplash
    Inherits Form

    Private ReadOnly m_pbImage As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom}
    Private ReadOnly m_lblTitle As New Label With {.Dock = DockStyle.Top, .Height = 40, .TextAlign = ContentAlignment.MiddleCenter, .Font = New Font(FontFamily.GenericSansSerif, 16, FontStyle.Bold)}
    Private ReadOnly m_lblState As New Label With {.Dock = DockStyle.Bottom, .Height = 24, .TextAlign = ContentAlignment.MiddleLeft}
    Private ReadOnly m_pbProgress As New ProgressBar With {.Dock = DockStyle.Bottom, .Height = 16, .Minimum = 0, .Maximum = 100}

    Public Sub New()
        Text = Style.SplashText
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen
        ShowInTaskbar = True
        ClientSize = New Size(480, 320)
        BackColor = Color.White

        m_lblTitle.Text = Style.SplashText
        m_pbImage.Image = Style.SplashImage

        Controls.Add(m_pbImage)
        Controls.Add(m_lblTitle)
        Controls.Add(m_lblState)
        Controls.Add(m_pbProgress)
    End Sub

    ''' <summary>
    ''' Shows the step being loaded and the progress in percent (clamped to 0 to 100), and paints
    ''' at once: start-up runs on this thread, so no message loop would paint it.
    ''' </summary>
    Public Sub SetLoadingState(strState As String, intPercent As Integer)
        m_lblState.Text = strState
        m_pbProgress.Value = Math.Max(0, Math.Min(100, intPercent))
        Refresh()
    End Sub
End Class
