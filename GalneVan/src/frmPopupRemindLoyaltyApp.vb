''' <summary>
''' Reminder popup whose only code keeps it within display bounds.
''' </summary>
Public Class frmPopupRemindLoyaltyApp

    Private Sub frmPopupRemindLoyaltyApp_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
    End Sub

End Class
