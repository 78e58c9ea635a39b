''' <summary>
''' Extends the staff session request with a pin code verification field.
''' </summary>
Friend Class MerchantSessionsStaffPinRequest
    Inherits MerchantSessionsStaffRequest

    Public Property pin_code_verification As String

End Class
