''' <summary>
''' The amount prompt for a cash tender: the money amount prompt, opened with the owing amount
''' already rounded to five cents by the payment form.
''' </summary>
Public Class frmPopupMoneyCashAmount
    Inherits frmPopupMoneyAmount

    Public Sub New(ByVal strPrompt As String, ByVal decAmount As Decimal)
        MyBase.New(strPrompt, decAmount)
    End Sub

End Class
