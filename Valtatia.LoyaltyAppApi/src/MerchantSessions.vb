''' <summary>
''' Request and reply bodies of merchant/sessions and merchant/me; property names are the JSON keys.
''' </summary>
Friend Class MerchantSessionsRequest
    Public Property staff As MerchantSessionsStaffRequest
End Class

Friend Class MerchantSessionsResourceResponse
    Public Property authentication_token As String
    Public Property store_multiplier As Decimal
    Public Property store_balance As Decimal
End Class

Friend Class MerchantDeleteSessionsRequest
    Public Property authentication_token As String
End Class

Friend Class MerchantMeResponse
    Public Property staff As MerchantMeStaffResponse
End Class

Friend Class MerchantMeStaffResponse
    Public Property store_balance As Decimal
End Class
