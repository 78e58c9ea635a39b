''' <summary>
''' Result of a pin check: a success flag and an error text.
''' </summary>
Friend Class UserProfileVerifyPinCodeResponse

    Public Property success As Boolean
    Public Property [error] As String

End Class
