''' <summary>
''' Asks whether the customer earns loyalty-app points for the sale, showing the change or refund
''' above the question as the Eber prompt does.
''' </summary>
Public Class frmPopupAskPerformLoyaltyApp
    Inherits frmPopupAskPerformEber

    Public Sub New()
        MyBase.New()
        Me.lblPrompt.Text = "Do you want to issue loyalty app points?"
        Me.Text = "Loyalty App Points"
    End Sub

End Class
