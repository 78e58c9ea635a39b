''' <summary>
''' Idle screen whose activate button opens the login form.
''' </summary>
Public Class frmSaleTerminalIdle


    Private Sub butActivate_Click(sender As Object, e As EventArgs) Handles butActivate.Click
        g_objDisplayManager.ShowPrimaryForm(New frmSaleLogin())
    End Sub
End Class
