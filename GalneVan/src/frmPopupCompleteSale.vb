''' <summary>
''' When the form loads, it passes itself to g_objDisplayManager.CheckFormBounds.
''' </summary>
Public Class frmPopupCompleteSale

    Private Sub frmPopupCompleteSale_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        g_objDisplayManager.CheckFormBounds(Me)
    End Sub

End Class
