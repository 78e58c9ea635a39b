Public Class frmPopupOperatorPassword

    Public Property OperatorCode As String
    Public Property OperatorName As String

    Private Sub frmPopupOperatorPassword_Load(sender As Object, e As EventArgs) Handles Me.Load
        g_objDisplayManager.CheckFormBounds(Me)

        'Setup the instructions with the operator code/name
        lblInstructions.Text = String.Format(lblInstructions.Text, OperatorCode, OperatorName)

        atmManager.EnrolledTextboxes.Add(txtPassword)
        atmManager.ActiveTextbox = txtPassword
    End Sub

    Private Sub atmManager_EnterChainEndReached(ByVal sender As Object, ByVal e As System.EventArgs) Handles atmManager.EnterChainEndReached
        ' Enter at the end of the enrolled textbox chain submits the same way as tapping Accept.
        butAccept.PerformClick()
    End Sub

    Private Sub Textbox_TextChanged(sender As Object, e As EventArgs) Handles txtPassword.TextChanged
        'Reset the status text when a user types something
        lblStatus.Text = ""
    End Sub

    Private Sub butAccept_Click(sender As Object, e As EventArgs) Handles butAccept.Click

        Try
            'Try logging on -- this will return false if the user/pass combination is wrong
            'or the user is already logged in
            If BusinessLogic.OperatorLogin(OperatorCode, txtPassword.Text) Then
                ' Setting DialogResult closes the dialog when shown modally; on failure it stays
                ' open so the operator can retry.
                DialogResult = DialogResult.OK
            Else
                lblStatus.Text = "Login failed: Invalid username/password," & vbCrLf & " or login already in use."
            End If

        Catch ex As Exception
            ' Only the exception type is shown, and typing again clears it.
            lblStatus.Text = "Unlock failed: " & ex.GetType.ToString()
        End Try
    End Sub
End Class
