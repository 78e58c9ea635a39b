' Locks the sale display until a valid password is entered. On load it enrols the username and
' password boxes with atmManager, makes the username box active with g_intOperatorCode filled in,
' and signals OnScreenLock. Reaching the end of the Enter chain clicks the login button, which
' signals OnScreenUnlock and asks g_objDisplayManager to unlock.
Imports System.Data.SqlClient


Public Class frmSaleLockScreen


    Private Sub frmSaleLockScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Using New TraceObject

            atmManager.EnrolledTextboxes.AddRange({txtUsername, txtPassword})
            atmManager.ActiveTextbox = txtUsername
            txtUsername.Text = g_intOperatorCode


            ApplicationMessager.OnScreenLock()

        End Using
    End Sub

    Private Sub txtPassword_TextChanged(sender As Object, e As EventArgs) Handles txtPassword.TextChanged
        Using New TraceObject

            ' Clears any earlier failure message as soon as the password is edited.
            lblStatus.Text = ""

        End Using
    End Sub

    Private Sub atmManager_EnterChainEndReached(sender As Object, e As EventArgs) Handles atmManager.EnterChainEndReached
        Using New TraceObject
            butLogin.PerformClick()
        End Using
    End Sub

    Private Sub butLogin_Click(sender As Object, e As EventArgs) Handles butLogin.Click
        Using Trace As New TraceObject

            Try
                ' OrElse checks the supervisor password first and tries the operator login only if
                ' that check fails, so a supervisor can unlock regardless of the username.
                If BusinessLogic.ValidateSupervisorPassword(txtPassword.Text) OrElse BusinessLogic.OperatorLogin(txtUsername.Text, txtPassword.Text) Then
                    ApplicationMessager.OnScreenUnlock()
                    g_objDisplayManager.UnlockScreen()
                Else
                    lblStatus.Text = "Unlock failed: Invalid password"
                End If
            Catch ex As Exception
                Trace.Exception(ex)
                ' Only the exception type is shown to the user; the full exception goes to the
                ' trace.
                lblStatus.Text = "Unlock failed: " & ex.GetType.ToString
            End Try

        End Using

    End Sub

End Class
