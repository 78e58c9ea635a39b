' Wraps a merchant loyalty web service spoken to as JSON over HTTP: one abstract base class holds
' every call, and two subclasses only supply the root address. A caller first calls OpenSession,
' which stores the authentication token along with the store multiplier and balance; the pin,
' balance, order and cancel calls refuse to run until that token exists, and CloseSession clears
' it. Each call builds a request object and serializes it with Json.NET using one shared settings
' object. It then sends it through WebRequestor, lets HandleErrors turn 4xx and 5xx replies into
' exceptions, and deserializes the reply body. The listing methods page through merchant/orders
' and repeat the whole read until the item count matches the server's total.
Imports Newtonsoft.Json

Public MustInherit Class LoyaltyApiBase
    Implements ILoyaltyApi

    ''' <summary>
    ''' Session token, where Nothing means no session is open. IsSessionOpen and every guard clause
    ''' test this field alone; only OpenSession sets it and only CloseSession resets it.
    ''' </summary>
    Private m_strAuthenticationToken As String = Nothing
    ''' <summary>
    ''' Multiplier captured from the session reply and kept until CloseSession sets it back to 0;
    ''' nothing refreshes it in between.
    ''' </summary>
    Private m_decStoreMultiplier As Decimal
    ''' <summary>
    ''' Store balance from the session reply, refreshed by UpdateStoreBalance and zeroed by
    ''' CloseSession.
    ''' </summary>
    Private m_decStoreBalance As Decimal

    ''' <summary>
    ''' One settings instance is shared by every serialize and deserialize call; Formatting.None
    ''' writes compact JSON without indentation into the request bodies.
    ''' </summary>
    Private m_jssSettings As New JsonSerializerSettings With {.Formatting = Formatting.None}

    ''' <summary>
    ''' Root address supplied by each subclass; every request passes it to WebRequestor together
    ''' with a relative path such as "merchant/orders".
    ''' </summary>
    Protected MustOverride ReadOnly Property BaseUri() As String

    ''' <summary>
    ''' Passed unchanged to every WebRequestor call; if left unset it is passed as Nothing.
    ''' </summary>
    Public Property TimeoutMS As Integer?
    ''' <summary>
    ''' Reflects only the locally held token, not any check against the server.
    ''' </summary>
    Public ReadOnly Property IsSessionOpen As Boolean Implements ILoyaltyApi.IsSessionOpen
        Get
            Return (m_strAuthenticationToken IsNot Nothing)
        End Get
    End Property
    ''' <summary>
    ''' Device identifier sent in the staff block when a session is opened.
    ''' </summary>
    Public Property DeviceUid() As Guid Implements ILoyaltyApi.DeviceUid
    Public ReadOnly Property StoreMultiplier As Decimal Implements ILoyaltyApi.StoreMultiplier
        Get
            Return m_decStoreMultiplier
        End Get
    End Property
    Public ReadOnly Property StoreBalance As Decimal Implements ILoyaltyApi.StoreBalance
        Get
            Return m_decStoreBalance
        End Get
    End Property

    ''' <summary>
    ''' Logs in a staff member and caches the token, multiplier and balance. It fails before any
    ''' network call when email or password is Nothing or empty (both reported as
    ''' ArgumentNullException) or when a session already exists, so a second login must be preceded
    ''' by CloseSession.
    ''' </summary>
    Public Sub OpenSession(strEmail As String, strPassword As String, Optional strPinCode As String = Nothing) Implements ILoyaltyApi.OpenSession
        If (String.IsNullOrEmpty(strEmail)) Then
            Throw New ArgumentNullException("strEmail")
        End If

        If (String.IsNullOrEmpty(strPassword)) Then
            Throw New ArgumentNullException("strPassword")
        End If

        If m_strAuthenticationToken IsNot Nothing Then
            Throw New InvalidOperationException("Merchant session is already open.")
        End If

        Dim msrRequest As New MerchantSessionsRequest
        ' Any pin that is not Nothing, even an empty string, selects the pin-carrying staff
        ' request; only Nothing sends the plain variant.
        If strPinCode IsNot Nothing Then
            msrRequest.staff = New MerchantSessionsStaffPinRequest
            CType(msrRequest.staff, MerchantSessionsStaffPinRequest).pin_code_verification = strPinCode
        Else
            msrRequest.staff = New MerchantSessionsStaffRequest
        End If
        ' The operating system is reported as the platform name and the version string, joined by
        ' one space.
        msrRequest.staff.device_os = System.Environment.OSVersion.Platform.ToString & " " & System.Environment.OSVersion.VersionString
        msrRequest.staff.device_token = ""
        ' Sent as GUID text with any curly braces stripped.
        msrRequest.staff.device_uid = DeviceUid.ToString().Replace("{", "").Replace("}", "")
        msrRequest.staff.email = strEmail
        msrRequest.staff.password = strPassword
        Dim wcrResponse As WebRequestor.WebServiceResult = WebRequestor.SendRequest(BaseUri, "merchant/sessions", "POST", JsonConvert.SerializeObject(msrRequest, m_jssSettings), TimeoutMS)
        ' On a 4xx or 5xx status this throws and the fields below stay untouched, so a failed
        ' login leaves the session closed.
        HandleErrors(wcrResponse)
        Dim msrResponse As MerchantSessionsResponse = JsonConvert.DeserializeObject(Of MerchantSessionsResponse)(wcrResponse.Result, m_jssSettings)

        ' Storing the token is what opens the session; from here IsSessionOpen returns True.
        m_strAuthenticationToken = msrResponse.resource.authentication_token

        m_decStoreMultiplier = msrResponse.resource.store_multiplier

        m_decStoreBalance = msrResponse.resource.store_balance
    End Sub

    ''' <summary>
    ''' Ends the server session first and clears local state only afterwards.
    ''' </summary>
    Public Sub CloseSession() Implements ILoyaltyApi.CloseSession
        If m_strAuthenticationToken Is Nothing Then
            Throw New InvalidOperationException("No merchant session to close.")
        End If

        Dim mdsrRequest As New MerchantDeleteSessionsRequest
        mdsrRequest.authentication_token = m_strAuthenticationToken
        Dim wcrResponse As WebRequestor.WebServiceResult = WebRequestor.SendRequest(BaseUri, "merchant/sessions", "DELETE", JsonConvert.SerializeObject(mdsrRequest, m_jssSettings), TimeoutMS)
        ' If the server rejects the DELETE, the exception leaves the token in place, so the
        ' session still counts as open and CloseSession can be retried.
        HandleErrors(wcrResponse)
        m_strAuthenticationToken = Nothing
        m_decStoreMultiplier = 0
        m_decStoreBalance = 0
    End Sub

    ''' <summary>
    ''' Checks a pin within the current session and returns the server's success flag. Unlike the
    ''' other calls it bypasses HandleErrors: statuses 401 and 422 are read as normal replies whose
    ''' body carries success. Any status other than 200, 201, 401 or 422 throws a generic Exception
    ''' rather than a LoyaltyException.
    ''' </summary>
    Public Function VerifyPinCode(strPinCode As String) As Boolean Implements ILoyaltyApi.VerifyPinCode
        If (strPinCode Is Nothing) Then
            Throw New ArgumentNullException("strPinCode")
        End If

        If m_strAuthenticationToken Is Nothing Then
            Throw New InvalidOperationException("Merchant session is not open.")
        End If

        Dim uvpcrRequest As New UserProfileVerifyPinCodeRequest
        uvpcrRequest.authentication_token = m_strAuthenticationToken
        uvpcrRequest.pin_code = strPinCode
        Dim wcrResponse As WebRequestor.WebServiceResult = WebRequestor.SendRequest(BaseUri, "user/profile/verify_pin_code", "POST", JsonConvert.SerializeObject(uvpcrRequest, m_jssSettings), TimeoutMS)
        Select Case wcrResponse.StatusCode
            Case 200, 201, 401, 422
                Dim uvpcrResponse As UserProfileVerifyPinCodeResponse = JsonConvert.DeserializeObject(Of UserProfileVerifyPinCodeResponse)(wcrResponse.Result, m_jssSettings)
                If uvpcrResponse.success Then
                    Return True
                Else
                    ' This isn't an error, there's just no code.  We don't want an infinite loop of codes, so we wait a second.
                    Threading.Thread.Sleep(1000)
                    Return False
                End If
            Case Else
                Throw New Exception("Web service returned error: HTTP/" & wcrResponse.StatusCode)
        End Select
    End Function

    ''' <summary>
    ''' Reads merchant/me with the token as a query parameter and replaces only the cached balance;
    ''' the multiplier keeps its value from the session reply.
    ''' </summary>
    Public Sub UpdateStoreBalance() Implements ILoyaltyApi.UpdateStoreBalance
        Dim dicParameters As New Dictionary(Of String, String)
        If m_strAuthenticationToken Is Nothing Then
            Throw New InvalidOperationException("Merchant session is not open.")
        End If
        dicParameters.Add("authentication_token", m_strAuthenticationToken)

        Dim wcrResponse As WebRequestor.WebServiceResult = WebRequestor.SendGetRequest(BaseUri, "merchant/me", dicParameters, TimeoutMS)
        HandleErrors(wcrResponse)
        Dim mmrResponse As MerchantMeResponse = JsonConvert.DeserializeObject(Of MerchantMeResponse)(wcrResponse.Result, m_jssSettings)

        m_decStoreBalance = mmrResponse.staff.store_balance
    End Sub

    ''' <summary>
    ''' Posts a "counter" order for a positive amount and wraps the server's returned order in a
    ''' Transaction. A zero or negative amount throws before the session check.
    ''' </summary>
    Public Function BeginPayWithCash(decAmount As Decimal) As Transaction Implements ILoyaltyApi.BeginPayWithCash
        Dim mitReq As MerchantOrdersRequest
        Dim mitResponse As MerchantOrdersResponse
        Dim wcrResponse As WebRequestor.WebServiceResult

        If decAmount <= 0 Then
            Throw New ArgumentException("Amount must be greater than zero.", "decAmount")
        End If

        If m_strAuthenticationToken Is Nothing Then
            Throw New InvalidOperationException("Merchant session is not open.")
        End If

        mitReq = New MerchantOrdersRequest
        mitReq.authentication_token = m_strAuthenticationToken
        mitReq.order = New MerchantOrdersOrderRequest
        mitReq.order.amount = decAmount
        mitReq.order.order_type = "counter"
        wcrResponse = WebRequestor.SendRequest(BaseUri, "merchant/orders", "POST", JsonConvert.SerializeObject(mitReq, m_jssSettings), TimeoutMS)
        HandleErrors(wcrResponse)
        mitResponse = JsonConvert.DeserializeObject(Of MerchantOrdersResponse)(wcrResponse.Result, m_jssSettings)

        Return New Transaction(mitResponse.order)
    End Function

    ''' <summary>
    ''' Same flow as BeginPayWithCash; the only difference is the order type "loyalty".
    ''' </summary>
    Public Function BeginPayWithPoints(decAmount As Decimal) As Transaction Implements ILoyaltyApi.BeginPayWithPoints
        Dim mitReq As MerchantOrdersRequest
        Dim mitResponse As MerchantOrdersResponse
        Dim wcrResponse As WebRequestor.WebServiceResult

        If decAmount <= 0 Then
            Throw New ArgumentException("Amount must be greater than zero.", "decAmount")
        End If

        If m_strAuthenticationToken Is Nothing Then
            Throw New InvalidOperationException("Merchant session is not open.")
        End If

        mitReq = New MerchantOrdersRequest
        mitReq.authentication_token = m_strAuthenticationToken
        mitReq.order = New MerchantOrdersOrderRequest
        mitReq.order.amount = decAmount
        mitReq.order.order_type = "loyalty"
        wcrResponse = WebRequestor.SendRequest(BaseUri, "merchant/orders", "POST", JsonConvert.SerializeObject(mitReq, m_jssSettings), TimeoutMS)
        HandleErrors(wcrResponse)
        mitResponse = JsonConvert.DeserializeObject(Of MerchantOrdersResponse)(wcrResponse.Result, m_jssSettings)

        Return New Transaction(mitResponse.order)
    End Function

    ''' <summary>
    ''' Refunds are sent as negative amounts tied to an earlier order. For example, decAmount -12.50
    ''' with intTransactionID 42 posts a "refund" order whose refund_id is 42. A zero or positive
    ''' amount, or an id of 0 or less, throws before the session check.
    ''' </summary>
    Public Function BeginRefund(decAmount As Decimal, intTransactionID As Integer) As Transaction Implements ILoyaltyApi.BeginRefund
        Dim mitReq As MerchantOrdersRequest
        Dim mitResponse As MerchantOrdersResponse
        Dim wcrResponse As WebRequestor.WebServiceResult

        If decAmount >= 0 Then
            Throw New ArgumentException("Amount must be less than zero.", "decAmount")
        End If

        If intTransactionID <= 0 Then
            Throw New ArgumentException("TransactionID must be greater than zero.", "intTransactionID")
        End If

        If m_strAuthenticationToken Is Nothing Then
            Throw New InvalidOperationException("Merchant session is not open.")
        End If

        mitReq = New MerchantOrdersRequest
        mitReq.authentication_token = m_strAuthenticationToken
        mitReq.order = New MerchantOrdersOrderRequest
        mitReq.order.amount = decAmount
        mitReq.order.order_type = "refund"
        mitReq.order.refund_id = intTransactionID
        wcrResponse = WebRequestor.SendRequest(BaseUri, "merchant/orders", "POST", JsonConvert.SerializeObject(mitReq, m_jssSettings), TimeoutMS)
        HandleErrors(wcrResponse)
        mitResponse = JsonConvert.DeserializeObject(Of MerchantOrdersResponse)(wcrResponse.Result, m_jssSettings)

        Return New Transaction(mitResponse.order)
    End Function

    ''' <summary>
    ''' Deletes the order by appending its id to the path, giving "merchant/orders/42" for id 42,
    ''' while the token travels in the JSON body. Nothing is returned, so success simply means no
    ''' exception was thrown.
    ''' </summary>
    Public Sub CancelTransaction(intTransactionID As Integer) Implements ILoyaltyApi.CancelTransaction
        Dim mdtReq As MerchantDeleteOrdersRequest
        Dim wcrResponse As WebRequestor.WebServiceResult

        If intTransactionID <= 0 Then
            Throw New ArgumentException("TransactionID must be greater than zero.", "intTransactionID")
        End If

        If m_strAuthenticationToken Is Nothing Then
            Throw New InvalidOperationException("Merchant session is not open.")
        End If

        mdtReq = New MerchantDeleteOrdersRequest
        mdtReq.authentication_token = m_strAuthenticationToken
        wcrResponse = WebRequestor.SendRequest(BaseUri, "merchant/orders/" & intTransactionID, "DELETE", JsonConvert.SerializeObject(mdtReq, m_jssSettings), TimeoutMS)
        HandleErrors(wcrResponse)
    End Sub

    ''' <summary>
    ''' Returns every order the session can list, with no filter parameters.
    ''' </summary>
    Public Function GetTransactions() As List(Of Transaction) Implements ILoyaltyApi.GetTransactions
        Dim lstTransactionsPage As List(Of Transaction)
        Dim dicParameters As New Dictionary(Of String, String)
        Dim intPage As Integer
        Dim wcrResponse As WebRequestor.WebServiceResult
        Dim mgotrResponse As MerchantGetOrdersResponse
        Dim mgotrResponseOrder As MerchantGetOrdersOrdersResponse

        dicParameters.Add("authentication_token", m_strAuthenticationToken)
        ' The page entry is created once here and overwritten before each request below.
        dicParameters.Add("page", "1")
        ' The outer loop restarts from page 1 with an empty list whenever the collected count
        ' differs from total_count in the last page's metadata, for example 49 collected against
        ' 50 reported. It repeats until the two match, with no limit on the number of retries.
        Do
            lstTransactionsPage = New List(Of Transaction)
            intPage = 0

            ' Pages are numbered from 1. With total_pages 3, pages 1, 2 and 3 are requested, and
            ' after page 3 the test 3 < 3 is false so the loop ends. With total_pages 0 or 1, only
            ' page 1 is fetched.
            Do
                intPage += 1
                dicParameters("page") = intPage.ToString()
                wcrResponse = WebRequestor.SendGetRequest(BaseUri, "merchant/orders", dicParameters, TimeoutMS)
                HandleErrors(wcrResponse)
                mgotrResponse = JsonConvert.DeserializeObject(Of MerchantGetOrdersResponse)(wcrResponse.Result, m_jssSettings)

                For Each mgotrResponseOrder In mgotrResponse.orders
                    lstTransactionsPage.Add(New Transaction(mgotrResponseOrder))
                Next
            Loop While intPage < mgotrResponse.metadata.pagination.total_pages
            ' This is a nonstandard way of preventing race conditions.  However, 
            ' there's no regression cost from getting a potentially inconsistent result and asking for it again.
        Loop While lstTransactionsPage.Count <> mgotrResponse.metadata.pagination.total_count

        Return lstTransactionsPage
    End Function

    ''' <summary>
    ''' Uses the same paging and retry as the unfiltered overload, with the filter turned into query
    ''' parameters first.
    ''' </summary>
    Public Function GetTransactions(fFilter As Filter) As List(Of Transaction) Implements ILoyaltyApi.GetTransactions
        Dim lstTransactionsPage As List(Of Transaction)
        Dim dicParameters As New Dictionary(Of String, String)
        Dim intPage As Integer
        Dim wcrResponse As WebRequestor.WebServiceResult
        Dim mgotrResponse As MerchantGetOrdersResponse
        Dim mgotrResponseOrder As MerchantGetOrdersOrdersResponse

        dicParameters.Add("authentication_token", m_strAuthenticationToken)
        dicParameters.Add("page", "1")
        ' A filter type other than PayWithCash or PayWithPoints adds no order_type, so orders of
        ' every type come back.
        Select Case fFilter.TransactionType
            Case TransactionFilterTypeEnum.PayWithCash
                dicParameters.Add("order_type", "counter")
            Case TransactionFilterTypeEnum.PayWithPoints
                dicParameters.Add("order_type", "loyalty")
        End Select

        ' Likewise, a status other than Pending or Complete adds no state; Complete maps to the
        ' server state "accepted".
        Select Case fFilter.TransactionStatus
            Case TransactionFilterStatusEnum.Pending
                dicParameters.Add("state", "pending")
            Case TransactionFilterStatusEnum.Complete
                dicParameters.Add("state", "accepted")
        End Select

        ' Date.MinValue and Date.MaxValue mean "no bound", so those ends are left out of the
        ' query. Bounds are sent to the minute, with K adding the offset for local times and Z for
        ' UTC.
        If fFilter.StartTimestamp > Date.MinValue Then
            dicParameters.Add("start_at", fFilter.StartTimestamp.ToString("yyyy-MM-ddTHH:mmK"))
        End If
        If fFilter.EndTimestamp < Date.MaxValue Then
            dicParameters.Add("end_at", fFilter.EndTimestamp.ToString("yyyy-MM-ddTHH:mmK"))
        End If

        Do
            lstTransactionsPage = New List(Of Transaction)
            intPage = 0

            Do
                intPage += 1
                dicParameters("page") = intPage.ToString()
                wcrResponse = WebRequestor.SendGetRequest(BaseUri, "merchant/orders", dicParameters, TimeoutMS)
                HandleErrors(wcrResponse)
                mgotrResponse = JsonConvert.DeserializeObject(Of MerchantGetOrdersResponse)(wcrResponse.Result, m_jssSettings)

                For Each mgotrResponseOrder In mgotrResponse.orders
                    lstTransactionsPage.Add(New Transaction(mgotrResponseOrder))
                Next
            Loop While intPage < mgotrResponse.metadata.pagination.total_pages
            ' This is a nonstandard way of preventing race conditions.  However, 
            ' there's no regression cost from getting a potentially inconsistent result and asking for it again.
        Loop While lstTransactionsPage.Count <> mgotrResponse.metadata.pagination.total_count

        Return lstTransactionsPage
    End Function

    ''' <summary>
    ''' Finds the current status of a known transaction. It lists orders of the same type within a
    ''' window around its timestamp and matches them on TransactionID, throwing LoyaltyException
    ''' "no_transaction" when no listed order has that id.
    ''' </summary>
    Public Function GetTransactionStaus(tTransaction As Transaction) As TransactionStatusEnum Implements ILoyaltyApi.GetTransactionStaus
        Dim lstTransactionsPage As List(Of Transaction)
        Dim dicParameters As New Dictionary(Of String, String)
        Dim intPage As Integer
        Dim wcrResponse As WebRequestor.WebServiceResult
        Dim mgotrResponse As MerchantGetOrdersResponse
        Dim mgotrResponseOrder As MerchantGetOrdersOrdersResponse

        dicParameters.Add("authentication_token", m_strAuthenticationToken)
        dicParameters.Add("page", "1")
        Select Case tTransaction.TransactionType
            Case TransactionTypeEnum.PayWithCash
                dicParameters.Add("order_type", "counter")
            Case TransactionTypeEnum.PayWithPoints
                dicParameters.Add("order_type", "loyalty")
        End Select
        ' Ensure we only get this order specifically
        dicParameters.Add("start_at", tTransaction.TransactionTimestamp.AddMinutes(-1).ToString("yyyy-MM-ddTHH:mmK"))
        ' For a timestamp of 10:15 the window sent runs from 10:14 to 10:16; seconds are dropped
        ' by the format.
        dicParameters.Add("end_at", tTransaction.TransactionTimestamp.AddMinutes(1).ToString("yyyy-MM-ddTHH:mmK"))

        ' Same paging and count-matching retry as GetTransactions, narrowed by the type and time
        ' window above.
        Do
            lstTransactionsPage = New List(Of Transaction)
            intPage = 0

            Do
                intPage += 1
                dicParameters("page") = intPage.ToString()
                wcrResponse = WebRequestor.SendGetRequest(BaseUri, "merchant/orders", dicParameters, TimeoutMS)
                HandleErrors(wcrResponse)
                mgotrResponse = JsonConvert.DeserializeObject(Of MerchantGetOrdersResponse)(wcrResponse.Result, m_jssSettings)

                For Each mgotrResponseOrder In mgotrResponse.orders
                    lstTransactionsPage.Add(New Transaction(mgotrResponseOrder))
                Next
            Loop While intPage < mgotrResponse.metadata.pagination.total_pages
            ' This is a nonstandard way of preventing race conditions.  However, 
            ' there's no regression cost from getting a potentially inconsistent result and asking for it again.
        Loop While lstTransactionsPage.Count <> mgotrResponse.metadata.pagination.total_count

        ' Linear search over the collected orders; the first order with a matching id supplies the
        ' status.
        For Each trTransaction As Transaction In lstTransactionsPage
            If trTransaction.TransactionID = tTransaction.TransactionID Then
                Return trTransaction.TransactionStatus
            End If
        Next
        Throw New LoyaltyException("no_transaction", "Transaction was not found.")
    End Function

    ''' <summary>
    ''' Turns failure statuses into exceptions and returns without effect for any other status,
    ''' including 2xx and 3xx. A 4xx body is read as CallResult and a 5xx body as CallError, and
    ''' each is wrapped in a LoyaltyException. If the body will not deserialize, a generic Exception
    ''' naming only the status code is thrown instead.
    ''' </summary>
    Private Sub HandleErrors(wsrResponse As WebRequestor.WebServiceResult)
        If wsrResponse.StatusCode >= 400 AndAlso wsrResponse.StatusCode < 500 Then
            Dim lrResponse As CallResult
            Try
                ' A deserialization failure is caught so that the caller still gets an error
                ' naming the HTTP status, not a JSON parsing error.
                lrResponse = JsonConvert.DeserializeObject(Of CallResult)(wsrResponse.Result, m_jssSettings)
            Catch ex As Exception
                Throw New Exception("Web service returned error: HTTP/" & wsrResponse.StatusCode)
            End Try
            Throw New LoyaltyException(lrResponse)
        ElseIf wsrResponse.StatusCode >= 500 And wsrResponse.StatusCode < 600 Then
            Dim leResponse As CallError
            Try
                leResponse = JsonConvert.DeserializeObject(Of CallError)(wsrResponse.Result, m_jssSettings)
            Catch ex As Exception
                Throw New Exception("Web service returned error: HTTP/" & wsrResponse.StatusCode)
            End Try
            Throw New LoyaltyException(leResponse)
        End If
    End Sub
End Class

''' <summary>
''' ClassInterfaceType.None generates no class interface for COM, so COM clients reach this class
''' through the interfaces it implements, such as ILoyaltyApi.
''' </summary>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
Public Class LoyaltyApiProduction
    Inherits LoyaltyApiBase

    ''' <summary>
    ''' This address is the only difference between the production client and the staging one; all
    ''' behaviour lives in the base class.
    ''' </summary>
    Protected Overrides ReadOnly Property BaseUri() As String
        Get
            Return "https://app.loyaltyapp.com.au/"
        End Get
    End Property
End Class

''' <summary>
''' Uses the same COM setting as the production class.
''' </summary>
<System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)> _
Public Class LoyaltyApiStaging
    Inherits LoyaltyApiBase

    ''' <summary>
    ''' Staging root address; in every other respect this client is identical to the production one.
    ''' </summary>
    Protected Overrides ReadOnly Property BaseUri() As String
        Get
            Return "https://staging.loyaltyapp.com.au/"
        End Get
    End Property
End Class
