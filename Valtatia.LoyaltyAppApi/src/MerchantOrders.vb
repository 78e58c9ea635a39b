''' <summary>
''' Request and reply bodies of merchant/orders; property names are the JSON keys.
''' </summary>
Friend Class MerchantOrdersRequest
    Public Property authentication_token As String
    Public Property order As MerchantOrdersOrderRequest
End Class

Friend Class MerchantOrdersOrderRequest
    Public Property amount As Decimal
    Public Property order_type As String
    ''' <summary>
    ''' Set only for a refund; null otherwise.
    ''' </summary>
    Public Property refund_id As Integer?
End Class

Friend Class MerchantOrdersResponse
    Public Property order As MerchantGetOrdersOrdersResponse
End Class

Friend Class MerchantDeleteOrdersRequest
    Public Property authentication_token As String
End Class

Friend Class MerchantGetOrdersResponse
    Public Property orders As List(Of MerchantGetOrdersOrdersResponse)
    Public Property metadata As MerchantGetOrdersMetadataResponse
End Class

''' <summary>
''' One order, as both merchant/orders replies carry it.
''' </summary>
Friend Class MerchantGetOrdersOrdersResponse
    Public Property id As Integer
    Public Property order_type As String
    Public Property state As String
    Public Property amount As Decimal
    Public Property points_earned As Decimal
    Public Property points_spent As Decimal
    Public Property token As String
    Public Property created_at As Date
End Class

Friend Class MerchantGetOrdersMetadataResponse
    Public Property pagination As MerchantGetOrdersPaginationResponse
End Class

Friend Class MerchantGetOrdersPaginationResponse
    Public Property total_pages As Integer
    Public Property total_count As Integer
End Class
