''' <summary>
''' Staff session request carrying device OS, token and uid, plus login credentials.
''' </summary>
Friend Class MerchantSessionsStaffRequest

    Public Property device_os As String
    Public Property device_token As String
    Public Property device_uid As String
    Public Property email As String
    Public Property password As String

End Class
