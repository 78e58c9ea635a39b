''' <summary>
''' Pairs an authentication token with the pin code to be verified.
''' </summary>
Friend Class UserProfileVerifyPinCodeRequest

    Public Property authentication_token As String
    Public Property pin_code As String

End Class
