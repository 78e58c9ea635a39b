''' <summary>
''' Response shape whose only member is the returned session resource object.
''' </summary>
Friend Class MerchantSessionsResponse
    Public Property resource As MerchantSessionsResourceResponse
End Class
