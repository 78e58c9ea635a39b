''' <summary>
''' The tender screen that the sale screens, invoice payment and Shopify pick open: the payment form
''' (frmPopupPayment, with its payment grid, EFTPOS, gift card and loyalty tenders and surcharges)
''' under the name its callers use.
''' </summary>
Public Class frmPopupTender
    Inherits frmPopupPayment

    Public Sub New(decTotal As Decimal, lngSaleID As Long)
        MyBase.New(decTotal, lngSaleID)
    End Sub

End Class
