''' <summary>
'''     Raised when a Loyalty API error occurs.
''' </summary>
Public Class LoyaltyException
    Inherits System.Exception
    Private _ErrorCode As String
    ''' <summary>
    '''     Gets the error code returned by the loyalty API.
    ''' </summary>
    ''' <returns>
    '''     The error code.
    ''' </returns>
    Public ReadOnly Property ErrorCode As String
        Get
            Return _ErrorCode
        End Get
    End Property

    ''' <summary>
    ''' The string and CallError constructors always store exactly one message; the CallResult
    ''' constructor copies whatever list the API returned.
    ''' </summary>
    Private _Errors As String()
    ''' <summary>
    '''     Gets a list of error messages returned by the loyalty API.
    ''' </summary>
    ''' <returns>
    '''     A string() array containing one or more error messages.
    ''' </returns>
    Public ReadOnly Property Errors As String()
        Get
            Return _Errors
        End Get
    End Property

    ''' <summary>
    ''' The message joins all API errors with "; ", so {"a", "b"} gives "a; b". crResult.errors
    ''' must not be Nothing.
    ''' </summary>
    Friend Sub New(crResult As CallResult)
        MyBase.New(String.Join("; ", crResult.errors.ToArray()))

        Me._ErrorCode = crResult.error_code
        Me._Errors = crResult.errors.ToArray()
    End Sub

    ''' <summary>
    ''' The call's status becomes the error code, and its single error becomes the only message.
    ''' </summary>
    Friend Sub New(ceError As CallError)
        MyBase.New(ceError.error)

        Me._ErrorCode = ceError.status
        Me._Errors = New String() {ceError.error}
    End Sub

    ''' <summary>
    ''' Used when the error is raised locally; Errors then holds just this message.
    ''' </summary>
    Friend Sub New(strCode As String, strMessage As String)
        MyBase.New(strMessage)

        Me._ErrorCode = strCode
        Me._Errors = New String() {strMessage}
    End Sub
End Class
