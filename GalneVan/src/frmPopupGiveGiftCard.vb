''' <summary>
''' Popup form that, on loading, hands itself to the display manager's bounds check.
''' </summary>
Public Class frmPopupGiveGiftCard

    Private Sub frmPopupGiveGiftCard_Load(sender As Object, e As EventArgs) Handles Me.Load
        g_objDisplayManager.CheckFormBounds(Me)
    End Sub

End Class
