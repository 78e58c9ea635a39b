' Shows the idle screen on the customer display, as either a welcome text or a static image.
' Settings.SecondaryScreenMode picks the mode. The Load handler creates the messenger and draws
' the screen. The AppConfigChanged handler draws it again with the new settings.
Imports System.ComponentModel

Public Class frmSecondaryIdle
    Private WithEvents m_amMessenger As ApplicationMessager

    Private Sub frmSecondaryIdle_Load(sender As Object, e As EventArgs) Handles Me.Load
        m_amMessenger = New ApplicationMessager
        InitDisplay()
    End Sub

    Private Sub frmSecondaryIdle_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        m_amMessenger = Nothing
    End Sub

    Private Sub EventHandlerAppConfigChanged() Handles m_amMessenger.AppConfigChanged
        InitDisplay()
    End Sub

    Private Sub InitDisplay()
        Try
            Select Case Settings.SecondaryScreenMode
                Case SecondaryScreenModeEnum.WelcomeText
                    lblText.Text = Config.CustomerScreenIdleText

                    lblText.Visible = True
                    ssidImage.Visible = False

                Case SecondaryScreenModeEnum.StaticImage
                    ' The old image is disposed only after the new one is set, so the picture box
                    ' never shows a disposed image.
                    Dim imgOld As Image = ssidImage.Image
                    ssidImage.Image = LoadImage(Settings.SecondaryScreenImagePath)
                    If imgOld IsNot Nothing Then imgOld.Dispose()
                    ssidImage.SizeMode = Settings.SecondaryScreenImageSizing

                    lblText.Visible = False
                    ssidImage.Visible = True
            End Select

            Me.BackColor = Config.CustomerDisplayBackColor
        Catch ex As Exception
            lblText.Text = "Plant Control System" & vbCrLf & vbCrLf & "Point of Sale"

            lblText.Visible = True
            ssidImage.Visible = False
        End Try
    End Sub

    Private Shared Function LoadImage(strPath As String) As Image
        Try
            ' A missing path or file gives Nothing, which leaves the picture box empty.
            If String.IsNullOrEmpty(strPath) OrElse Not IO.File.Exists(strPath) Then Return Nothing

            ' The file is copied into memory so it is closed when Using ends. The MemoryStream
            ' stays open because an image made from a stream needs that stream for as long as it
            ' exists.
            Using fs As New IO.FileStream(strPath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                Dim ms As New IO.MemoryStream()
                fs.CopyTo(ms)
                ms.Position = 0
                Return Image.FromStream(ms)
            End Using
        Catch
            Return Nothing
        End Try
    End Function

End Class
