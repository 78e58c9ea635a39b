Imports Valtatia.POS.MyPos.Shared
Public Class frmAbout
    Private Sub frmAbout_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        pbLogo.Image = Style.SplashImage
        lblTitle.Text = Style.SplashText
        ' The label's own text serves as the format pattern, so its placeholders receive Major,
        ' Minor, Build and Revision in that order.
        lblVersion.Text = String.Format(lblVersion.Text, POSVersion.Major, POSVersion.Minor, POSVersion.Build, POSVersion.Revision)
        ' The NMI label follows the same pattern, filled from NMIVersion.
        lblNmiVersion.Text = String.Format(lblNmiVersion.Text, NMIVersion.Major, NMIVersion.Minor, NMIVersion.Build, NMIVersion.Revision)
        lblCopyright.Text = My.Application.Info.Copyright
    End Sub

    Private Sub llTicket_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llTicket.LinkClicked
        ' Any click on the label opens a support ticket; which link was clicked is ignored.
        ValtatiaSupport.GoSupportTicket()
    End Sub
End Class
