Imports Newtonsoft.Json

''' <summary>
''' Abstract base class for all implementations of the loyalty app API.
''' </summary>
Public MustInherit Class LoyaltyApiBase
    Implements ILoyaltyApi

    ''' <summary>
    ''' Nothing means no session is open; this field alone decides IsSessionOpen and is guarded by
    ''' every operation that needs a session.
    ''' </summary>
    Private m_strAuthenticationToken As String = Nothing
    ''' <summary>
    ''' The multiplier is set only when a session opens; the balance below is also refreshed by
    ''' UpdateStoreBalance.
    ''' </summary>
    Private m_decStoreMultiplier As Decimal
    Private m_decStoreBalance As Decimal
    ''' <summary>
    ''' These settings are shared and passed on each deserialization of the pin-code response.
    ''' </summary>
    Private m_jssSettings As JsonSerializerSettings

    Public Sub New()
        Me.m_jssSettings = New JsonSerializerSettings()
        Me.m_jssSettings.Formatting = Formatting.None
    End Sub

    ''' <summary>
    ''' The base URI to be used for API requests.
    ''' </summary>
    Protected MustOverride ReadOnly Property BaseUri As String

    ''' <summary>
    ''' Override the default time-out for web requests in milliseconds.
    ''' </summary>
    Public Property [TimeoutMS] As Integer?

    ''' <summary>
    ''' Indicates whether a merchant session is open.
    ''' </summary>
    Public ReadOnly Property [IsSessionOpen] As Boolean Implements ILoyaltyApi.IsSessionOpen
        Get
            ' True from a successful OpenSession until a successful CloseSession.
            Return (Me.m_strAuthenticationToken IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Open a new merchant session.
    ''' </summary>
    ''' <param name="strEmail">The registered email for the merchant account.</param>
    ''' <param name="strPassword">The password for the merchant account.</param>
    ''' <param name="[strPinCode]">If a pin code is specified then it will be verified during the opening of the
    ''' session. This saves a separate API call to verify the pin code after opening the session.</param>
    Public Sub [OpenSession](strEmail As String, strPassword As String, Optional [strPinCode] As String = Nothing) Implements ILoyaltyApi.OpenSession
        ' An empty string is treated like Nothing and also raises ArgumentNullException.
        If (String.IsNullOrEmpty(strEmail)) Then
            Throw New ArgumentNullException(NameOf(strEmail))
        ElseIf (String.IsNullOrEmpty(strPassword)) Then
            Throw New ArgumentNullException(NameOf(strPassword))
        ElseIf (Me.m_strAuthenticationToken IsNot Nothing) Then
            ' A session must be closed before another is opened; the existing token is never
            ' replaced silently.
            Throw New InvalidOperationException("Merchant session is already open.")
        End If

        ' Create request object.
        Dim objRequest As MerchantSessionsRequest
        objRequest = New MerchantSessionsRequest
        ' Only Nothing selects the plain staff request; an empty string still takes the
        ' pin-verification variant and is sent as an empty pin.
        If ([strPinCode] IsNot Nothing) Then
            objRequest.staff = New MerchantSessionsStaffPinRequest
            CType(objRequest.staff, MerchantSessionsStaffPinRequest).pin_code_verification = [strPinCode]
        Else
            objRequest.staff = New MerchantSessionsStaffRequest
        End If
        ' Sent as the platform name, a space, then the OS version string, e.g. Win32NT followed by
        ' the Windows version text.
        objRequest.staff.device_os = Environment.OSVersion.Platform.ToString + " " + Environment.OSVersion.VersionString
        ' The device token is always sent as an empty string.
        objRequest.staff.device_token = ""
        ' Guid.ToString gives the hyphenated 36-character form; braces are stripped so that only
        ' that form is sent.
        objRequest.staff.device_uid = Me.DeviceUid.ToString.Replace("{", "").Replace("}", "")
        objRequest.staff.email = strEmail
        objRequest.staff.password = strPassword

        ' Execute request.
        Dim objResponse As MerchantSessionsResponse
        ' The token and store figures are stored only after the request returns; if it throws, the
        ' session stays closed and OpenSession can be retried.
        objResponse = WebRequestor.ProcessPost(Of MerchantSessionsResponse)(Me.BaseUri, "merchant/sessions", objRequest, Nothing, Me.TimeoutMS).Result

        ' Return session variables.
        Me.m_strAuthenticationToken = objResponse.resource.authentication_token
        Me.m_decStoreMultiplier = objResponse.resource.store_multiplier
        Me.m_decStoreBalance = objResponse.resource.store_balance
    End Sub

    ''' <summary>
    ''' Close a merchant session.
    ''' </summary>
    Public Sub [CloseSession]() Implements ILoyaltyApi.CloseSession
        If (Me.m_strAuthenticationToken Is Nothing) Then
            Throw New InvalidOperationException("No merchant session to close.")
        End If

        ' Create request object.
        Dim objRequest As MerchantDeleteSessionsRequest
        objRequest = New MerchantDeleteSessionsRequest
        ' If the delete request throws, the token below is never cleared, so the session still
        ' counts as open and CloseSession can be called again.
        objRequest.authentication_token = Me.m_strAuthenticationToken

        ' Execute request.
        WebRequestor.ProcessDelete(Me.BaseUri, "merchant/sessions", objRequest, Nothing, Me.TimeoutMS)

        ' Clear session variables.
        Me.m_strAuthenticationToken = Nothing
        ' After closing, StoreMultiplier and StoreBalance read 0 until the next session is opened.
        Me.m_decStoreMultiplier = 0
        Me.m_decStoreBalance = 0
    End Sub

    ''' <summary>
    ''' Verify a pin code for the currently open session.
    ''' </summary>
    ''' <param name="strPinCode">The pin code to verify.</param>
    Public Function [VerifyPinCode](strPinCode As String) As Boolean Implements ILoyaltyApi.VerifyPinCode
        ' Only Nothing is rejected here; an empty pin code is sent to the server as is.
        If (strPinCode Is Nothing) Then
            Throw New ArgumentNullException(NameOf(strPinCode))
        ElseIf (Me.m_strAuthenticationToken Is Nothing) Then
            Throw New InvalidOperationException("Merchant session is not open.")
        End If

        ' Create request object.
        Dim objRequest As UserProfileVerifyPinCodeRequest
        objRequest = New UserProfileVerifyPinCodeRequest
        objRequest.authentication_token = Me.m_strAuthenticationToken
        objRequest.pin_code = strPinCode

        ' Execute request.
        Dim objResult As WebRequestor.WebServiceResult
        ' The status code is checked below, so a rejected pin with a 401 or 422 body becomes False
        ' instead of an exception.
        objResult = WebRequestor.ProcessPostNoCheck(Me.BaseUri, "user/profile/verify_pin_code", objRequest, Nothing, Me.TimeoutMS)

        ' Read response.
        Select Case (objResult.StatusCode)
            ' A 401 or 422 reply is read as an answer rather than an error; only its success flag
            ' decides the result.
            Case 200, 201, 401, 422

                ' Deserialize response.
                Dim objResponse As UserProfileVerifyPinCodeResponse
                objResponse = JsonConvert.DeserializeObject(Of UserProfileVerifyPinCodeResponse)(objResult.Result, Me.m_jssSettings)

                ' Check response.
                If (objResponse.success) Then
                    Return True
                Else

                    ' Sleep for one second to throttle requests.
                    Threading.Thread.Sleep(1000)

                    ' Each rejected pin costs at least one second before False is returned, which
                    ' caps how fast repeated guesses can run.
                    Return False
                End If

            Case Else
                ' Any other status throws here, for example with the message "Web service returned
                ' error: HTTP/500".
                Throw New Exception("Web service returned error: HTTP/" & objResult.StatusCode)
        End Select
    End Function

    ''' <summary>
    ''' Update the store balance for the currently open session.
    ''' </summary>
    Public Sub [UpdateStoreBalance]() Implements ILoyaltyApi.UpdateStoreBalance
        ' Only the balance is refreshed here; the multiplier keeps the value received when the
        ' session opened.
        Dim colParameters As Dictionary(Of String, String)
        colParameters = New Dictionary(Of String, String)

        If (Me.m_strAuthenticationToken Is Nothing) Then
            Throw New InvalidOperationException("Merchant session is not open.")
        End If
        colParameters.Add("authentication_token", Me.m_strAuthenticationToken)

        ' Execute request.
        Dim objResponse As MerchantMeResponse
        objResponse = WebRequestor.ProcessGet(Of MerchantMeResponse)(Me.BaseUri, "merchant/me", colParameters, Me.TimeoutMS).Result
        ' The balance is overwritten only once the request returns, so a failed call leaves the
        ' previous value in place.
        Me.m_decStoreBalance = objResponse.staff.store_balance
    End Sub

    ''' <summary>
    ''' Begin a cash payment transaction. 
    ''' </summary>
    ''' <param name="[decAmount]">The transaction amount.</param>
    Public Function [BeginPayWithCash](decAmount As Decimal) As Transaction Implements ILoyaltyApi.BeginPayWithCash
        ' Zero and negative amounts are rejected; negative amounts are reserved for BeginRefund.
        If (decAmount <= 0) Then
            Throw New ArgumentException("Amount must be greater than zero.", NameOf(decAmount))
        ElseIf (Me.m_strAuthenticationToken Is Nothing) Then
            Throw New InvalidOperationException("Merchant session is not open.")
        End If

        ' Create request object.
        Dim objRequest As MerchantOrdersRequest
        objRequest = New MerchantOrdersRequest
        objRequest.authentication_token = Me.m_strAuthenticationToken
        objRequest.order = New MerchantOrdersOrderRequest()
        objRequest.order.amount = [decAmount]
        ' The order types counter, loyalty and refund are the same strings used for the order_type
        ' filter when listing transactions.
        objRequest.order.order_type = "counter"

        ' Submit request to server.
        Dim objResponse As MerchantOrdersResponse
        objResponse = WebRequestor.ProcessPost(Of MerchantOrdersResponse)(Me.BaseUri, "merchant/orders", objRequest, Nothing, Me.TimeoutMS).Result

        Return New Transaction(objResponse.order)
    End Function

    ''' <summary>
    ''' Begin a loyalty payment transaction. 
    ''' </summary>
    ''' <param name="[decAmount]">The transaction amount.</param>
    Public Function [BeginPayWithPoints](decAmount As Decimal) As Transaction Implements ILoyaltyApi.BeginPayWithPoints
        If (decAmount <= 0) Then
            Throw New ArgumentException("Amount must be greater than zero.", NameOf(decAmount))
        ElseIf (Me.m_strAuthenticationToken Is Nothing) Then
            Throw New InvalidOperationException("Merchant session is not open.")
        End If

        ' Create request object.
        Dim objRequest As MerchantOrdersRequest
        objRequest = New MerchantOrdersRequest
        objRequest.authentication_token = Me.m_strAuthenticationToken
        objRequest.order = New MerchantOrdersOrderRequest()
        objRequest.order.amount = [decAmount]
        objRequest.order.order_type = "loyalty"

        ' Submit request to server.
        Dim objResponse As MerchantOrdersResponse
        objResponse = WebRequestor.ProcessPost(Of MerchantOrdersResponse)(Me.BaseUri, "merchant/orders", objRequest, Nothing, Me.TimeoutMS).Result

        Return New Transaction(objResponse.order)
    End Function

    ''' <summary>
    ''' Begin a refund payment transaction.
    ''' </summary>
    ''' <param name="[decAmount]">The transaction amount.</param>
    ''' <param name="[intTransactionID]">The transaction ID to be refunded.</param>
    Public Function [BeginRefund](decAmount As Decimal, intTransactionID As Integer) As Transaction Implements ILoyaltyApi.BeginRefund
        ' Refunds are sent as negative amounts, so refunding 5.00 means passing -5.00; zero is
        ' rejected as well.
        If (decAmount >= 0) Then
            Throw New ArgumentException("Amount must be less than zero.", NameOf(decAmount))
        ElseIf (intTransactionID <= 0) Then
            Throw New ArgumentException("TransactionID must be greater than zero.", NameOf(intTransactionID))
        ElseIf (Me.m_strAuthenticationToken Is Nothing) Then
            Throw New InvalidOperationException("Merchant session is not open.")
        End If

        ' Create request object.
        Dim objRequest As MerchantOrdersRequest
        objRequest = New MerchantOrdersRequest
        objRequest.authentication_token = Me.m_strAuthenticationToken
        objRequest.order = New MerchantOrdersOrderRequest()
        objRequest.order.amount = [decAmount]
        objRequest.order.order_type = "refund"
        ' refund_id ties this refund to the transaction being refunded, which must be a positive
        ' ID.
        objRequest.order.refund_id = intTransactionID

        ' Submit request to server.
        Dim objResponse As MerchantOrdersResponse
        objResponse = WebRequestor.ProcessPost(Of MerchantOrdersResponse)(Me.BaseUri, "merchant/orders", objRequest, Nothing, Me.TimeoutMS).Result

        Return New Transaction(objResponse.order)
    End Function

    ''' <summary>
    ''' Cancel a transaction. 
    ''' </summary>
    ''' <param name="[intTransactionID]">The transaction ID to be cancelled.</param>
    Public Sub [CancelTransaction](intTransactionID As Integer) Implements ILoyaltyApi.CancelTransaction
        ' IDs of zero or less are rejected before any request is made.
        If (intTransactionID <= 0) Then
            Throw New ArgumentException("TransactionID must be greater than zero.", NameOf(intTransactionID))
        ElseIf (Me.m_strAuthenticationToken Is Nothing) Then
            Throw New InvalidOperationException("Merchant session is not open.")
        End If

        ' Create request object.
        Dim objRequest As MerchantDeleteOrdersRequest
        ' The transaction ID goes in the path, for example merchant/orders/42, while the body
        ' carries only the token.
        objRequest = New MerchantDeleteOrdersRequest
        objRequest.authentication_token = Me.m_strAuthenticationToken

        ' Submit request to server.
        WebRequestor.ProcessDelete(Me.BaseUri, "merchant/orders/" & intTransactionID, objRequest, Nothing, Me.TimeoutMS)
    End Sub

    ''' <summary>
    ''' Get all transactions.
    ''' </summary>
    Public Function [GetTransactions]() As List(Of Transaction) Implements ILoyaltyApi.GetTransactions
        Dim colTransactions As List(Of Transaction)
        Dim colParameters As Dictionary(Of String, String)
        Dim intPage As Integer
        Dim objResponse As MerchantGetOrdersResponse

        colParameters = New Dictionary(Of String, String)
        colParameters.Add("authentication_token", Me.m_strAuthenticationToken)
        ' The page value is only a placeholder; the loop overwrites it before every request.
        colParameters.Add("page", "1")

        Do
            ' The list is rebuilt on every outer pass so a repeated scan never duplicates records;
            ' for example, if 40 records were collected but the last page reports total_count 41,
            ' the whole scan restarts from page 1.
            colTransactions = New List(Of Transaction)
            intPage = 0

            Do
                intPage += 1
                ' Pages are numbered from 1.
                colParameters("page") = intPage.ToString()

                ' Execute request.
                objResponse = WebRequestor.ProcessGet(Of MerchantGetOrdersResponse)(Me.BaseUri, "merchant/orders", colParameters, Me.TimeoutMS).Result

                ' Process records.
                For Each objOrder As MerchantGetOrdersOrdersResponse In objResponse.orders
                    colTransactions.Add(New Transaction(objOrder))
                Next

                ' The stop test uses total_pages from the most recent response, so a reply of 0 or
                ' 1 ends the scan after the first request.
                If (intPage >= objResponse.metadata.pagination.total_pages) Then
                    Exit Do
                End If
            Loop

            ' Repeat the query if another transaction was inserted during the first pass (thereby inserting a
            ' new record at the beginning of the returned list).
        Loop While (colTransactions.Count <> objResponse.metadata.pagination.total_count)

        ' The list is returned only once its count equals the total_count reported by the last
        ' page fetched.
        Return colTransactions
    End Function

    ''' <summary>
    ''' Get all transactions according to the specified filter.
    ''' </summary>
    Public Function [GetTransactions](fFilter As Filter) As List(Of Transaction) Implements ILoyaltyApi.GetTransactions
        Dim colTransactions As List(Of Transaction)
        Dim colParameters As Dictionary(Of String, String)
        Dim intPage As Integer
        Dim objResponse As MerchantGetOrdersResponse

        colParameters = New Dictionary(Of String, String)
        ' The token is taken as it stands; this method does not check that a session is open.
        colParameters.Add("authentication_token", Me.m_strAuthenticationToken)
        colParameters.Add("page", "1")

        ' Process filter.
        Select Case fFilter.TransactionType
            ' Any other TransactionType value adds no order_type parameter, so every type is
            ' listed.
            Case TransactionFilterTypeEnum.PayWithCash
                colParameters.Add("order_type", "counter")

            Case TransactionFilterTypeEnum.PayWithPoints
                colParameters.Add("order_type", "loyalty")
        End Select
        Select Case fFilter.TransactionStatus
            Case TransactionFilterStatusEnum.Pending
                colParameters.Add("state", "pending")

            Case TransactionFilterStatusEnum.Complete
                colParameters.Add("state", "accepted")
        End Select
        ' A StartTimestamp of Date.MinValue, which is also the default, sends no start_at, so the
        ' list is unbounded at the start.
        If (fFilter.StartTimestamp > Date.MinValue) Then
            ' Seconds are dropped and K adds the offset from the Kind of the Date: a Local
            ' 14:37:59 at UTC+2 ends in T14:37+02:00, a Utc value ends in Z, and an Unspecified
            ' value has no offset at all.
            colParameters.Add("start_at", fFilter.StartTimestamp.ToString("yyyy-MM-ddTHH:mmK"))
        End If
        ' Only Date.MaxValue suppresses end_at; any other value, including Date.MinValue, is sent
        ' as an upper bound.
        If (fFilter.EndTimestamp < Date.MaxValue) Then
            colParameters.Add("end_at", fFilter.EndTimestamp.ToString("yyyy-MM-ddTHH:mmK"))
        End If

        Do
            colTransactions = New List(Of Transaction)
            intPage = 0

            Do
                intPage += 1
                colParameters("page") = intPage.ToString()

                ' Execute request.
                objResponse = WebRequestor.ProcessGet(Of MerchantGetOrdersResponse)(Me.BaseUri, "merchant/orders", colParameters, Me.TimeoutMS).Result

                ' Process records.
                For Each objOrder As MerchantGetOrdersOrdersResponse In objResponse.orders
                    colTransactions.Add(New Transaction(objOrder))
                Next

                If (intPage >= objResponse.metadata.pagination.total_pages) Then
                    Exit Do
                End If
            Loop

            ' Repeat the query if another transaction was inserted during the first pass (thereby inserting a
            ' new record at the beginning of the returned list).
        Loop While (colTransactions.Count <> objResponse.metadata.pagination.total_count)

        Return colTransactions
    End Function

    ''' <summary>
    ''' Get the status of the specified transaction.
    ''' </summary>
    Public Function [GetTransactionStaus](tTransaction As Transaction) As TransactionStatusEnum Implements ILoyaltyApi.GetTransactionStaus
        Dim colTransactions As List(Of Transaction)
        Dim colParameters As Dictionary(Of String, String)
        Dim intPage As Integer
        Dim objResponse As MerchantGetOrdersResponse

        colParameters = New Dictionary(Of String, String)
        colParameters.Add("authentication_token", Me.m_strAuthenticationToken)
        colParameters.Add("page", "1")

        ' Process filter.
        Select Case tTransaction.TransactionType
            Case TransactionTypeEnum.PayWithCash
                colParameters.Add("order_type", "counter")

            Case TransactionTypeEnum.PayWithPoints
                colParameters.Add("order_type", "loyalty")
        End Select
        ' The window spans one minute either side, but the format drops seconds, so it is one to
        ' two minutes wide; a timestamp of 14:37:59 sends start_at 14:36 and end_at 14:38.
        colParameters.Add("start_at", tTransaction.TransactionTimestamp.AddMinutes(-1).ToString("yyyy-MM-ddTHH:mmK"))
        colParameters.Add("end_at", tTransaction.TransactionTimestamp.AddMinutes(1).ToString("yyyy-MM-ddTHH:mmK"))

        Do
            colTransactions = New List(Of Transaction)
            intPage = 0

            Do
                intPage += 1
                colParameters("page") = intPage.ToString()

                ' Execute request.
                objResponse = WebRequestor.ProcessGet(Of MerchantGetOrdersResponse)(Me.BaseUri, "merchant/orders", colParameters, Me.TimeoutMS).Result

                ' Process records.
                For Each objOrder As MerchantGetOrdersOrdersResponse In objResponse.orders
                    colTransactions.Add(New Transaction(objOrder))
                Next

                If (intPage >= objResponse.metadata.pagination.total_pages) Then
                    Exit Do
                End If
            Loop

            ' Repeat the query if another transaction was inserted during the first pass (thereby inserting a
            ' new record at the beginning of the returned list).
        Loop While (colTransactions.Count <> objResponse.metadata.pagination.total_count)

        ' Matching is by TransactionID only, and the first match in page order wins.
        For Each objTransaction As Transaction In colTransactions
            If (objTransaction.TransactionID = tTransaction.TransactionID) Then
                Return objTransaction.TransactionStatus
            End If
        Next

        ' This is raised when no order with the ID falls inside the window, even if the
        ' transaction exists outside it.
        Throw New LoyaltyException("no_transaction", "Transaction was not found.")
    End Function

#Region "Async methods"
    ''' <summary>
    ''' Open a new merchant session.
    ''' </summary>
    ''' <param name="strEmail">The registered email for the merchant account.</param>
    ''' <param name="strPassword">The password for the merchant account.</param>
    ''' <param name="[strPinCode]">If a pin code is specified then it will be verified during the opening of the
    ''' session. This saves a separate API call to verify the pin code after opening the session.</param>
    Public Async Function [OpenSessionAsync](strEmail As String, strPassword As String, Optional [strPinCode] As String = Nothing) As Task Implements ILoyaltyApi.OpenSessionAsync
        ' Because this is an Async function, these argument and state exceptions surface when the
        ' returned task is awaited, not at the call itself.
        If (String.IsNullOrEmpty(strEmail)) Then
            Throw New ArgumentNullException(NameOf(strEmail))
        ElseIf (String.IsNullOrEmpty(strPassword)) Then
            Throw New ArgumentNullException(NameOf(strPassword))
        ElseIf (Me.m_strAuthenticationToken IsNot Nothing) Then
            Throw New InvalidOperationException("Merchant session is already open.")
        End If

        ' Create request object.
        Dim objRequest As MerchantSessionsRequest
        objRequest = New MerchantSessionsRequest
        If ([strPinCode] IsNot Nothing) Then
            objRequest.staff = New MerchantSessionsStaffPinRequest
            CType(objRequest.staff, MerchantSessionsStaffPinRequest).pin_code_verification = [strPinCode]
        Else
            objRequest.staff = New MerchantSessionsStaffRequest
        End If
        objRequest.staff.device_os = Environment.OSVersion.Platform.ToString + " " + Environment.OSVersion.VersionString
        objRequest.staff.device_token = ""
        objRequest.staff.device_uid = Me.DeviceUid.ToString.Replace("{", "").Replace("}", "")
        objRequest.staff.email = strEmail
        objRequest.staff.password = strPassword

        ' Execute request.
        ' The awaited value is the requestor's result wrapper; its Result property holds the
        ' deserialized response.
        Dim objResponse As MerchantSessionsResponse = (Await WebRequestor.ProcessPostAsync(Of MerchantSessionsResponse)(Me.BaseUri, "merchant/sessions", objRequest, Nothing, Me.TimeoutMS)).Result

        ' Return session variables.
        Me.m_strAuthenticationToken = objResponse.resource.authentication_token
        Me.m_decStoreMultiplier = objResponse.resource.store_multiplier
        Me.m_decStoreBalance = objResponse.resource.store_balance
    End Function

    ''' <summary>
    ''' Close a merchant session.
    ''' </summary>
    Public Async Function [CloseSessionAsync]() As Task Implements ILoyaltyApi.CloseSessionAsync
        If (Me.m_strAuthenticationToken Is Nothing) Then
            Throw New InvalidOperationException("No merchant session to close.")
        End If

        ' Create request object.
        Dim objRequest As MerchantDeleteSessionsRequest
        objRequest = New MerchantDeleteSessionsRequest
        objRequest.authentication_token = Me.m_strAuthenticationToken

        ' Execute request.
        Await WebRequestor.ProcessDeleteAsync(Me.BaseUri, "merchant/sessions", objRequest, Nothing, Me.TimeoutMS)

        ' Clear session variables.
        Me.m_strAuthenticationToken = Nothing
        Me.m_decStoreMultiplier = 0
        Me.m_decStoreBalance = 0
    End Function

    ''' <summary>
    ''' Verify a pin code for the currently open session.
    ''' </summary>
    ''' <param name="strPinCode">The pin code to verify.</param>
    Public Async Function [VerifyPinCodeAsync](strPinCode As String) As Task(Of Boolean) Implements ILoyaltyApi.VerifyPinCodeAsync
        If (strPinCode Is Nothing) Then
            Throw New ArgumentNullException(NameOf(strPinCode))
        ElseIf (Me.m_strAuthenticationToken Is Nothing) Then
            Throw New InvalidOperationException("Merchant session is not open.")
        End If

        ' Create request object.
        Dim objRequest As UserProfileVerifyPinCodeRequest
        objRequest = New UserProfileVerifyPinCodeRequest
        objRequest.authentication_token = Me.m_strAuthenticationToken
        objRequest.pin_code = strPinCode

        ' Execute request.
        Dim objResult As WebRequestor.WebServiceResult
        objResult = Await WebRequestor.ProcessPostNoCheckAsync(Me.BaseUri, "user/profile/verify_pin_code", objRequest, Nothing, Me.TimeoutMS)

        ' Read response.
        Select Case (objResult.StatusCode)
            ' Same status handling as VerifyPinCode: 401 and 422 bodies are answers, and any other
            ' status throws.
            Case 200, 201, 401, 422

                ' Deserialize response.
                Dim objResponse As UserProfileVerifyPinCodeResponse
                objResponse = JsonConvert.DeserializeObject(Of UserProfileVerifyPinCodeResponse)(objResult.Result, Me.m_jssSettings)

                ' Check response.
                If (objResponse.success) Then
                    Return True
                Else

                    ' Sleep for one second to throttle requests.
                    Await Task.Delay(1000)

                    ' A rejected pin takes at least one second before False is returned, as in
                    ' VerifyPinCode.
                    Return False
                End If

            Case Else
                Throw New Exception("Web service returned error: HTTP/" & objResult.StatusCode)
        End Select
    End Function

    ''' <summary>
    ''' Update the store balance for the currently open session.
    ''' </summary>
    Public Async Function [UpdateStoreBalanceAsync]() As Task Implements ILoyaltyApi.UpdateStoreBalanceAsync
        Dim colParameters As Dictionary(Of String, String)
        colParameters = New Dictionary(Of String, String)

        If (Me.m_strAuthenticationToken Is Nothing) Then
            Throw New InvalidOperationException("Merchant session is not open.")
        End If
        colParameters.Add("authentication_token", Me.m_strAuthenticationToken)

        ' Execute request.
        Dim objResponse As MerchantMeResponse = (Await WebRequestor.ProcessGetAsync(Of MerchantMeResponse)(Me.BaseUri, "merchant/me", colParameters, Me.TimeoutMS)).Result
        Me.m_decStoreBalance = objResponse.staff.store_balance
    End Function

    ''' <summary>
    ''' Begin a cash payment transaction. 
    ''' </summary>
    ''' <param name="[decAmount]">The transaction amount.</param>
    Public Async Function [BeginPayWithCashAsync](decAmount As Decimal) As Task(Of Transaction) Implements ILoyaltyApi.BeginPayWithCashAsync
        If (decAmount <= 0) Then
            Throw New ArgumentException("Amount must be greater than zero.", NameOf(decAmount))
        ElseIf (Me.m_strAuthenticationToken Is Nothing) Then
            Throw New InvalidOperationException("Merchant session is not open.")
        End If

        ' Create request object.
        Dim objRequest As MerchantOrdersRequest
        objRequest = New MerchantOrdersRequest
        objRequest.authentication_token = Me.m_strAuthenticationToken
        objRequest.order = New MerchantOrdersOrderRequest()
        objRequest.order.amount = [decAmount]
        objRequest.order.order_type = "counter"

        ' Submit request to server.
        Dim objResponse As MerchantOrdersResponse = (Await WebRequestor.ProcessPostAsync(Of MerchantOrdersResponse)(Me.BaseUri, "merchant/orders", objRequest, Nothing, Me.TimeoutMS)).Result

        Return New Transaction(objResponse.order)
    End Function

    ''' <summary>
    ''' Begin a loyalty payment transaction. 
    ''' </summary>
    ''' <param name="[decAmount]">The transaction amount.</param>
    Public Async Function [BeginPayWithPointsAsync](decAmount As Decimal) As Task(Of Transaction) Implements ILoyaltyApi.BeginPayWithPointsAsync
        If (decAmount <= 0) Then
            Throw New ArgumentException("Amount must be greater than zero.", NameOf(decAmount))
        ElseIf (Me.m_strAuthenticationToken Is Nothing) Then
            Throw New InvalidOperationException("Merchant session is not open.")
        End If

        ' Create request object.
        Dim objRequest As MerchantOrdersRequest
        objRequest = New MerchantOrdersRequest
        objRequest.authentication_token = Me.m_strAuthenticationToken
        objRequest.order = New MerchantOrdersOrderRequest()
        objRequest.order.amount = [decAmount]
        objRequest.order.order_type = "loyalty"

        ' Submit request to server.
        Dim objResponse As MerchantOrdersResponse = (Await WebRequestor.ProcessPostAsync(Of MerchantOrdersResponse)(Me.BaseUri, "merchant/orders", objRequest, Nothing, Me.TimeoutMS)).Result

        Return New Transaction(objResponse.order)
    End Function

    ''' <summary>
    ''' Begin a refund payment transaction.
    ''' </summary>
    ''' <param name="[decAmount]">The transaction amount.</param>
    ''' <param name="[intTransactionID]">The transaction ID to be refunded.</param>
    Public Async Function [BeginRefundAsync](decAmount As Decimal, intTransactionID As Integer) As Task(Of Transaction) Implements ILoyaltyApi.BeginRefundAsync
        ' Refund amounts must be negative here as well, e.g. -5.00 to refund 5.00.
        If (decAmount >= 0) Then
            Throw New ArgumentException("Amount must be less than zero.", NameOf(decAmount))
        ElseIf (intTransactionID <= 0) Then
            Throw New ArgumentException("TransactionID must be greater than zero.", NameOf(intTransactionID))
        ElseIf (Me.m_strAuthenticationToken Is Nothing) Then
            Throw New InvalidOperationException("Merchant session is not open.")
        End If

        ' Create request object.
        Dim objRequest As MerchantOrdersRequest
        objRequest = New MerchantOrdersRequest
        objRequest.authentication_token = Me.m_strAuthenticationToken
        objRequest.order = New MerchantOrdersOrderRequest()
        objRequest.order.amount = [decAmount]
        objRequest.order.order_type = "refund"
        objRequest.order.refund_id = intTransactionID

        ' Submit request to server.
        Dim objResponse As MerchantOrdersResponse = (Await WebRequestor.ProcessPostAsync(Of MerchantOrdersResponse)(Me.BaseUri, "merchant/orders", objRequest, Nothing, Me.TimeoutMS)).Result

        Return New Transaction(objResponse.order)
    End Function

    ''' <summary>
    ''' Cancel a transaction. 
    ''' </summary>
    ''' <param name="[intTransactionID]">The transaction ID to be cancelled.</param>
    Public Async Function [CancelTransactionAsync](intTransactionID As Integer) As Task Implements ILoyaltyApi.CancelTransactionAsync
        If (intTransactionID <= 0) Then
            Throw New ArgumentException("TransactionID must be greater than zero.", NameOf(intTransactionID))
        ElseIf (Me.m_strAuthenticationToken Is Nothing) Then
            Throw New InvalidOperationException("Merchant session is not open.")
        End If

        ' Create request object.
        Dim objRequest As MerchantDeleteOrdersRequest
        objRequest = New MerchantDeleteOrdersRequest
        objRequest.authentication_token = Me.m_strAuthenticationToken

        ' Submit request to server.
        Await WebRequestor.ProcessDeleteAsync(Me.BaseUri, "merchant/orders/" & intTransactionID, objRequest, Nothing, Me.TimeoutMS)
    End Function

    ''' <summary>
    ''' Get all transactions.
    ''' </summary>
    Public Async Function [GetTransactionsASync]() As Task(Of List(Of Transaction)) Implements ILoyaltyApi.GetTransactionsASync
        Dim colTransactions As List(Of Transaction)
        Dim colParameters As Dictionary(Of String, String)
        Dim intPage As Integer
        Dim objResponse As MerchantGetOrdersResponse

        colParameters = New Dictionary(Of String, String)
        colParameters.Add("authentication_token", Me.m_strAuthenticationToken)
        colParameters.Add("page", "1")

        ' Same restart rule as GetTransactions: a full rescan from page 1 whenever the collected
        ' count differs from the last reported total_count.
        Do
            colTransactions = New List(Of Transaction)
            intPage = 0

            Do
                intPage += 1
                colParameters("page") = intPage.ToString()

                ' Execute request.
                objResponse = (Await WebRequestor.ProcessGetAsync(Of MerchantGetOrdersResponse)(Me.BaseUri, "merchant/orders", colParameters, Me.TimeoutMS)).Result

                ' Process records.
                For Each objOrder As MerchantGetOrdersOrdersResponse In objResponse.orders
                    colTransactions.Add(New Transaction(objOrder))
                Next

                If (intPage >= objResponse.metadata.pagination.total_pages) Then
                    Exit Do
                End If
            Loop

            ' Repeat the query if another transaction was inserted during the first pass (thereby inserting a
            ' new record at the beginning of the returned list).
        Loop While (colTransactions.Count <> objResponse.metadata.pagination.total_count)

        Return colTransactions
    End Function

    ''' <summary>
    ''' Get all transactions according to the specified filter.
    ''' </summary>
    Public Async Function [GetTransactionsASync](fFilter As Filter) As Task(Of List(Of Transaction)) Implements ILoyaltyApi.GetTransactionsASync
        Dim colTransactions As List(Of Transaction)
        Dim colParameters As Dictionary(Of String, String)
        Dim intPage As Integer
        Dim objResponse As MerchantGetOrdersResponse

        colParameters = New Dictionary(Of String, String)
        colParameters.Add("authentication_token", Me.m_strAuthenticationToken)
        colParameters.Add("page", "1")

        ' Process filter.
        Select Case fFilter.TransactionType
            Case TransactionFilterTypeEnum.PayWithCash
                colParameters.Add("order_type", "counter")

            Case TransactionFilterTypeEnum.PayWithPoints
                colParameters.Add("order_type", "loyalty")
        End Select
        Select Case fFilter.TransactionStatus
            Case TransactionFilterStatusEnum.Pending
                colParameters.Add("state", "pending")

            Case TransactionFilterStatusEnum.Complete
                colParameters.Add("state", "accepted")
        End Select
        ' Date.MinValue for the start sends no start_at, as in the blocking overload.
        If (fFilter.StartTimestamp > Date.MinValue) Then
            colParameters.Add("start_at", fFilter.StartTimestamp.ToString("yyyy-MM-ddTHH:mmK"))
        End If
        If (fFilter.EndTimestamp < Date.MaxValue) Then
            colParameters.Add("end_at", fFilter.EndTimestamp.ToString("yyyy-MM-ddTHH:mmK"))
        End If

        Do
            colTransactions = New List(Of Transaction)
            intPage = 0

            Do
                intPage += 1
                colParameters("page") = intPage.ToString()

                ' Execute request.
                objResponse = (Await WebRequestor.ProcessGetAsync(Of MerchantGetOrdersResponse)(Me.BaseUri, "merchant/orders", colParameters, Me.TimeoutMS)).Result

                ' Process records.
                For Each objOrder As MerchantGetOrdersOrdersResponse In objResponse.orders
                    colTransactions.Add(New Transaction(objOrder))
                Next

                If (intPage >= objResponse.metadata.pagination.total_pages) Then
                    Exit Do
                End If
            Loop

            ' Repeat the query if another transaction was inserted during the first pass (thereby inserting a
            ' new record at the beginning of the returned list).
        Loop While (colTransactions.Count <> objResponse.metadata.pagination.total_count)

        Return colTransactions
    End Function

    ''' <summary>
    ''' Get the status of the specified transaction.
    ''' </summary>
    Public Async Function [GetTransactionStausAsync](tTransaction As Transaction) As Task(Of TransactionStatusEnum) Implements ILoyaltyApi.GetTransactionStausAsync
        Dim colTransactions As List(Of Transaction)
        Dim colParameters As Dictionary(Of String, String)
        Dim intPage As Integer
        Dim objResponse As MerchantGetOrdersResponse

        colParameters = New Dictionary(Of String, String)
        colParameters.Add("authentication_token", Me.m_strAuthenticationToken)
        colParameters.Add("page", "1")

        ' Process filter.
        Select Case tTransaction.TransactionType
            Case TransactionTypeEnum.PayWithCash
                colParameters.Add("order_type", "counter")

            Case TransactionTypeEnum.PayWithPoints
                colParameters.Add("order_type", "loyalty")
        End Select
        ' Same window as GetTransactionStaus: one minute either side, truncated to whole minutes.
        colParameters.Add("start_at", tTransaction.TransactionTimestamp.AddMinutes(-1).ToString("yyyy-MM-ddTHH:mmK"))
        colParameters.Add("end_at", tTransaction.TransactionTimestamp.AddMinutes(1).ToString("yyyy-MM-ddTHH:mmK"))

        Do
            colTransactions = New List(Of Transaction)
            intPage = 0

            Do
                intPage += 1
                colParameters("page") = intPage.ToString()

                ' Execute request.
                objResponse = (Await WebRequestor.ProcessGetAsync(Of MerchantGetOrdersResponse)(Me.BaseUri, "merchant/orders", colParameters, Me.TimeoutMS)).Result

                ' Process records.
                For Each objOrder As MerchantGetOrdersOrdersResponse In objResponse.orders
                    colTransactions.Add(New Transaction(objOrder))
                Next

                If (intPage >= objResponse.metadata.pagination.total_pages) Then
                    Exit Do
                End If
            Loop

            ' Repeat the query if another transaction was inserted during the first pass (thereby inserting a
            ' new record at the beginning of the returned list).
        Loop While (colTransactions.Count <> objResponse.metadata.pagination.total_count)

        For Each objTransaction As Transaction In colTransactions
            If (objTransaction.TransactionID = tTransaction.TransactionID) Then
                Return objTransaction.TransactionStatus
            End If
        Next

        ' Raised when no order with a matching ID falls inside the window.
        Throw New LoyaltyException("no_transaction", "Transaction was not found.")
    End Function
#End Region

#Region "Public properties"

    ''' <summary>
    ''' The device UID to be sent to the server.
    ''' </summary>
    Public Property [DeviceUid] As Guid Implements ILoyaltyApi.DeviceUid

    ''' <summary>
    ''' The store multiplier.
    ''' </summary>
    Public ReadOnly Property [StoreMultiplier] As Decimal Implements ILoyaltyApi.StoreMultiplier
        Get
            ' Holds the value received when the session opened, and 0 before any session or after
            ' it is closed.
            Return Me.m_decStoreMultiplier
        End Get
    End Property

    ''' <summary>
    ''' The store balance.
    ''' </summary>
    Public ReadOnly Property [StoreBalance] As Decimal Implements ILoyaltyApi.StoreBalance
        Get
            ' Holds the value from session open or the latest UpdateStoreBalance, and 0 while no
            ' session is open.
            Return Me.m_decStoreBalance
        End Get
    End Property

#End Region

End Class
