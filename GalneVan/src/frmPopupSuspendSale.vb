''' <summary>
''' Asks for the comment a sale is suspended with (the sale notes popup, whose templates offer the
''' usual comments). OK suspends; Cancel leaves the sale as it is.
''' </summary>
Public Class frmPopupSuspendSale
    Inherits frmPopupSaleNotes

    Public Sub New()
        Text = "Suspend Sale"
    End Sub

    Public Property Comment As String
        Get
            Return Notes
        End Get
        Set(value As String)
            Notes = value
        End Set
    End Property
End Class
