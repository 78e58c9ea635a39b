' Wraps the loyalty service's public integration HTTP API in shared methods that look up members,
' their rewards and their point transactions, and that issue points, redeem or use rewards and
' void point transactions. Each call builds either a query string through GetSearchParams or
' GetUserSearchParams, or a private request object, then sends it with the Http helpers to BaseUrl
' plus a path, passing ApiKey. The reply body is deserialized with Json.NET into a private type
' derived from Response. CheckForErrors runs on every reply before any data is returned, so an
' error the service reports surfaces as an EberException rather than a partly filled result. Most
' operations have a blocking and an Async form that mirror each other, and both read the shared
' ApiKey and BaseUrl, which must therefore be set first.
Imports Valtatia.EberApi.Models
Imports Newtonsoft.Json

Public Class EberIntegration

    ''' <summary>
    ''' Reply shape for the available_reward endpoint, with the payload under "data" and the error
    ''' dictionary inherited from Response. GetIssuedReward, GetAvailableRewards and their Async
    ''' forms all read it.
    ''' </summary>
    Private Class AvailableRewardResponse

        Inherits Response

        <JsonProperty("data")>
        Public Property Data As AvailableRewards

    End Class

    ''' <summary>
    ''' Reply for the point_transaction listing; the list under "data" is handed back to the caller
    ''' as is.
    ''' </summary>
    Private Class PointTransactionResponse

        Inherits Response

        <JsonProperty("data")>
        Public Property Data As List(Of PointsTransaction)

    End Class

    ''' <summary>
    ''' Body posted to issue_point. Amount, Points and Notify are nullable, so a value the caller
    ''' leaves as Nothing stays distinct from 0 or False.
    ''' </summary>
    Private Class IssuePointsRequest

        <JsonProperty("email")>
        Public Property EMailAddress As String

        <JsonProperty("phone")>
        Public Property PhoneNo As String

        <JsonProperty("phone_code")>
        Public Property PhoneCode As String

        <JsonProperty("display_name")>
        Public Property DisplayName As String

        <JsonProperty("amount")>
        Public Property Amount As Decimal?

        <JsonProperty("points")>
        Public Property Points As Integer?

        <JsonProperty("note")>
        Public Property SaleNotes As String

        <JsonProperty("transaction_no")>
        Public Property TransactionNo As String

        <JsonProperty("notify")>
        Public Property Notify As Boolean?

        <JsonProperty("custom_store_id")>
        Public Property CustomStoreID As String

        <JsonProperty("custom_staff_id")>
        Public Property CustomStaffID As String

        ''' <summary>
        ''' Sale items travel as a JSON string inside this JSON body, not as a nested array;
        ''' IssuePoints serializes the list before setting this property.
        ''' </summary>
        <JsonProperty("item_data_json")>
        Public Property ItemDataJson As String

    End Class

    Private Class IssuePointsResponse

        Inherits Response

        <JsonProperty("status")>
        Public Property Status As Boolean

        ''' <summary>
        ''' IssuePoints returns only this ID. The Status flag beside it is never read, so success is
        ''' judged by CheckForErrors alone.
        ''' </summary>
        <JsonProperty("transaction_id")>
        Public Property TransactionID As Integer

    End Class

    ''' <summary>
    ''' Body posted to redeem_reward. Quantity defaults to 1 here, but RedeemReward and
    ''' RedeemRewardAsync both overwrite it with their argument and always set Notify to True.
    ''' </summary>
    Private Class RedeemRewardRequest

        <JsonProperty("user_id")>
        Public Property UserID As Integer

        <JsonProperty("reward_id")>
        Public Property RewardID As Integer

        <JsonProperty("quantity")>
        Public Property Quantity As Integer = 1

        <JsonProperty("custom_store_id")>
        Public Property CustomStoreID As String

        <JsonProperty("custom_staff_id")>
        Public Property CustomStaffID As String

        <JsonProperty("transaction_no")>
        Public Property TransactionNo As String

        <JsonProperty("notify")>
        Public Property Notify As Boolean

    End Class

    ''' <summary>
    ''' Reply for redeem_reward; the reward object sits at the top level under "issued_reward", not
    ''' under "data".
    ''' </summary>
    Private Class RedeemRewardResponse

        Inherits Response

        <JsonProperty("issued_reward")>
        Public Property IssuedReward As IssuedReward

    End Class

    ''' <summary>
    ''' Body posted to issued_reward/use. RewardID is nullable so UseIssuedRewardAsync can pass
    ''' Nothing, while UseIssuedReward takes a plain Integer and so always sets it.
    ''' </summary>
    Private Class UseIssuedRewardRequest

        <JsonProperty("issued_reward_id")>
        Public Property RewardID As Integer?

        <JsonProperty("issued_reward_hash")>
        Public Property RewardHash As String

        <JsonProperty("custom_store_id")>
        Public Property StoreID As String

        <JsonProperty("custom_staff_id")>
        Public Property StaffID As String

        <JsonProperty("notify")>
        Public Property Notify As Boolean?

        <JsonProperty("use_location")>
        Public Property UseLocation As String

    End Class

    Private Class UseIssuedRewardResponse

        Inherits Response

        <JsonProperty("issued_reward")>
        Public Property IssuedReward As IssuedReward

    End Class

    ''' <summary>
    ''' Body posted to point_transaction/void; only the transaction ID is sent.
    ''' </summary>
    Private Class VoidPointTransactionRequest

        <JsonProperty("transaction_id")>
        Public Property TransactionID As Integer

    End Class

    ''' <summary>
    ''' Base of every reply type. GetUserInfo and VoidPointTransaction also deserialize it on its
    ''' own when only the error part of a body matters.
    ''' </summary>
    Private Class Response

        ''' <summary>
        ''' Maps each key under "error" to its array of messages. It starts as an empty dictionary,
        ''' so a body with no "error" key leaves Count at 0 and CheckForErrors does nothing.
        ''' </summary>
        <JsonProperty("error")>
        Public Property Errors As New Dictionary(Of String, String())

        ''' <summary>
        ''' Flattens every error message into one string and throws EberException if any error entry
        ''' exists. Example: {"error":{"email":["is invalid"],"phone":["is missing","too short"]}}
        ''' joins each array with spaces, then joins the entries, giving "is invalid is missing too
        ''' short". Callers run this right after deserializing, so an error reply never yields data.
        ''' </summary>
        Public Sub CheckForErrors()

            Dim lstErrors As New List(Of String)

            If Me.Errors.Count > 0 Then
                For Each kvp In Me.Errors
                    lstErrors.Add(String.Join(" ", kvp.Value))
                Next

                If lstErrors.Count > 0 Then
                    Throw New EberException(String.Join(" ", lstErrors))
                Else
                    Throw New EberException("Operation failed.")
                End If
            End If

        End Sub

    End Class

    ''' <summary>
    ''' Passed to every request through the Http helpers. It is shared by all callers and threads,
    ''' so it must be set before the first call, and changing it affects every later call.
    ''' </summary>
    Public Shared Property ApiKey As String

    ''' <summary>
    ''' Where every request goes. Set it to reach another server, e.g. a local stand-in.
    ''' </summary>
    Public Shared Property BaseUrl As String = "https://api.eber.co/v3/public/integration"

    ''' <param name="intUserID">Member ID in EBER system.</param>
    ''' <param name="strRewardHash">Issued reward hash in EBER system.</param>
    Public Shared Function GetIssuedReward(intUserID As Integer, strRewardHash As String) As Models.IssuedReward

        ' Fetches the member's whole available_reward list and searches it locally; there is no
        ' per-hash request. BaseUrl becomes part of the format string, so any brace in it would be
        ' read as a format item. {0} becomes the member ID, so 42 gives BaseUrl plus
        ' /user/42/available_reward. Paths start with "/", so BaseUrl should have no trailing
        ' slash.
        Dim reply As AvailableRewardResponse = JsonConvert.DeserializeObject(Of AvailableRewardResponse)(Http.WebGet(String.Format(BaseUrl & "/user/{0}/available_reward", intUserID), ApiKey).Body)

        reply.CheckForErrors()

        ' Returns the first issued reward whose Hash equals the given hash under VB string
        ' equality; the remaining entries are ignored.
        For Each rwd As Models.IssuedReward In reply.Data.IssuedRewards
            If rwd.Hash = strRewardHash Then
                Return rwd
            End If
        Next rwd

        ' Reached when no issued reward has that hash, including when the list is empty. An error
        ' reply has already thrown above.
        Throw New EberException("Reward was not found for this user.")

    End Function

    ''' <summary>
    ''' Async form of GetIssuedReward, with the same URL, search and exception; only the GET is
    ''' awaited.
    ''' </summary>
    Public Shared Async Function GetIssuedRewardAsync(intUserID As Integer, strRewardHash As String) As Task(Of Models.IssuedReward)

        Dim reply As AvailableRewardResponse = JsonConvert.DeserializeObject(Of AvailableRewardResponse)(
            (Await Http.WebGetAsync(String.Format(BaseUrl & "/user/{0}/available_reward", intUserID), ApiKey)).Body
        )

        reply.CheckForErrors()

        For Each rwd As Models.IssuedReward In reply.Data.IssuedRewards
            If rwd.Hash = strRewardHash Then
                Return rwd
            End If
        Next rwd

        Throw New EberException("Reward was not found for this user.")

    End Function

    ''' <param name="intUserID">Member ID in EBER system.</param>
    Public Shared Function GetAvailableRewards(intUserID As Integer) As Models.AvailableRewards

        ' Sends the same request as GetIssuedReward but returns the whole Data object unfiltered,
        ' once CheckForErrors has found no error entries.
        Dim reply As AvailableRewardResponse = JsonConvert.DeserializeObject(Of AvailableRewardResponse)(Http.WebGet(String.Format(BaseUrl & "/user/{0}/available_reward", intUserID), ApiKey).Body)

        reply.CheckForErrors()

        Return reply.Data

    End Function

    ''' <summary>
    ''' Async form of GetAvailableRewards; only the GET is awaited.
    ''' </summary>
    Public Shared Async Function GetAvailableRewardsAsync(intUserID As Integer) As Task(Of Models.AvailableRewards)

        Dim reply As AvailableRewardResponse = JsonConvert.DeserializeObject(Of AvailableRewardResponse)(
            (Await Http.WebGetAsync(String.Format(BaseUrl & "/user/{0}/available_reward", intUserID), ApiKey)).Body
        )

        reply.CheckForErrors()

        Return reply.Data

    End Function

    ''' <param name="intUserID">Member ID in EBER system.</param>
    ''' <param name="dtFromDate">From transaction date.</param>
    ''' <param name="dtToDate">To transaction date.</param>
    ''' <param name="strStoreID">Store ID in EBER system.</param>
    ''' <param name="strUseStoreID">Use store ID.</param>
    ''' <param name="strRewardID">Reward ID in EBER system.</param>
    Public Shared Function GetPointTransactions(Optional intUserID As Integer? = Nothing,
                                                Optional dtFromDate As Date? = Nothing,
                                                Optional dtToDate As Date? = Nothing,
                                                Optional strStoreID As String = Nothing,
                                                Optional strUseStoreID As String = Nothing,
                                                Optional strRewardID As String = Nothing,
                                                Optional strStatus As String = Nothing) As List(Of PointsTransaction)

        ' Every filter is optional. Any filter left as Nothing is omitted from the query, so a
        ' call with no arguments sends no filters at all.
        Dim params As String = EberIntegration.GetSearchParams(intUserID, dtFromDate, dtToDate, strStoreID, strUseStoreID, strRewardID, strStatus)

        ' The "?" is added only when GetSearchParams produced text, so an empty filter set
        ' requests BaseUrl plus /point_transaction with no trailing "?".
        Dim reply As PointTransactionResponse = JsonConvert.DeserializeObject(Of PointTransactionResponse)(Http.WebGet(BaseUrl & "/point_transaction" & If(params IsNot Nothing AndAlso params.Length > 0, "?" & params, String.Empty), ApiKey).Body)

        reply.CheckForErrors()

        Return reply.Data

    End Function

    Public Shared Async Function GetPointTransactionsAsync(Optional intUserID As Integer? = Nothing,
                                                           Optional dtFromDate As Date? = Nothing,
                                                           Optional dtToDate As Date? = Nothing,
                                                           Optional strStoreID As String = Nothing,
                                                           Optional strUseStoreID As String = Nothing,
                                                           Optional strRewardID As String = Nothing,
                                                           Optional strStatus As String = Nothing) As Task(Of List(Of PointsTransaction))

        ' Same filter building and URL as GetPointTransactions; only the GET is awaited.
        Dim params As String = EberIntegration.GetSearchParams(intUserID, dtFromDate, dtToDate, strStoreID, strUseStoreID, strRewardID, strStatus)

        Dim reply As PointTransactionResponse = JsonConvert.DeserializeObject(Of PointTransactionResponse)(
            (Await Http.WebGetAsync(BaseUrl & "/point_transaction" & If(params IsNot Nothing AndAlso params.Length > 0, "?" & params, String.Empty), ApiKey)).Body
        )

        reply.CheckForErrors()

        Return reply.Data

    End Function

    ''' <summary>
    ''' Builds a URL query string from whichever filters are set, escaping each value with
    ''' Uri.EscapeDataString. The keys are fixed literals and are not escaped. Example: user 42 with
    ''' store "A 1" gives "user_id=42&amp;store_id=A%201". With no filter set it returns an empty
    ''' string, not Nothing, which the callers test before adding "?".
    ''' </summary>
    Private Shared Function GetSearchParams(intUserID As Integer?, dtFromDate As Date?, dtToDate As Date?, strStoreID As String, strUseStoreID As String, strRewardID As String, strStatus As String) As String

        Dim keyvaluesOriginal As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim keyvalues As List(Of String) = New List(Of String)

        ' Each key is added at most once, so Dictionary.Add never meets a duplicate key here.
        If intUserID.HasValue Then
            keyvaluesOriginal.Add("user_id", intUserID.Value.ToString())
        End If

        If dtFromDate.HasValue Then
            ' Only the date part is sent, as year-month-day. Any time of day on the argument is
            ' dropped, so both bounds name whole days.
            keyvaluesOriginal.Add("from_date", dtFromDate.Value.Date.ToString("yyyy-MM-dd"))
        End If

        If dtToDate.HasValue Then
            keyvaluesOriginal.Add("to_date", dtToDate.Value.Date.ToString("yyyy-MM-dd"))
        End If

        ' String filters are skipped only when they are Nothing. An empty string is still sent as
        ' "store_id=", which differs from leaving the filter out.
        If strStoreID IsNot Nothing Then
            keyvaluesOriginal.Add("store_id", strStoreID)
        End If

        If strUseStoreID IsNot Nothing Then
            keyvaluesOriginal.Add("use_store_id", strUseStoreID)
        End If

        If strRewardID IsNot Nothing Then
            keyvaluesOriginal.Add("reward_id", strRewardID)
        End If

        ' The status filter goes out under the key issued_reward_status.
        If strStatus IsNot Nothing Then
            keyvaluesOriginal.Add("issued_reward_status", strStatus)
        End If

        ' The escaped pairs are joined with "&" below. Escaping keeps an "&" or "=" inside a value
        ' from splitting the query.
        For Each kvp As KeyValuePair(Of String, String) In keyvaluesOriginal
            keyvalues.Add(kvp.Key & "=" & System.Uri.EscapeDataString(kvp.Value))
        Next kvp

        Return String.Join("&", keyvalues)

    End Function

    ''' <param name="strPhone">(Optional) Member phone number.</param>
    ''' <param name="strPhoneCode">(Optional) Member phone code.</param>
    ''' <param name="strEmail">(Optional) Member email address.</param>
    ''' <param name="strQrCode">(Optional) Member QR code.</param>
    ''' <param name="strExternalMemberID">(Optional) External member ID.</param>
    Public Shared Function GetUserInfo(Optional strPhone As String = Nothing, Optional strPhoneCode As String = Nothing, Optional strEmail As String = Nothing, Optional strQrCode As String = Nothing, Optional strExternalMemberID As String = Nothing) As Models.UserInfo

        ' Any mix of phone, phone code, email, QR code or external member ID can be given. Nothing
        ' checks that at least one is set, so with none the request goes to /user/show with no
        ' query.
        Dim params As String = EberIntegration.GetUserSearchParams(strPhone, strPhoneCode, strEmail, strQrCode, strExternalMemberID)

        Dim reply As Http.HttpResponse = Http.WebGet(BaseUrl & "/user/show" & If(params IsNot Nothing AndAlso params.Length > 0, "?" & params, String.Empty), ApiKey)
        ' The body is parsed twice. First it is read as a bare Response only to throw on error
        ' entries, then below as UserInfo, whose fields are read from the top level of the body
        ' rather than from "data".
        JsonConvert.DeserializeObject(Of Response)(reply.Body).CheckForErrors()

        Return JsonConvert.DeserializeObject(Of Models.UserInfo)(reply.Body)

    End Function

    ''' <summary>
    ''' Async form of GetUserInfo. The one awaited response body feeds both the error check and the
    ''' UserInfo parse.
    ''' </summary>
    Public Shared Async Function GetUserInfoAsync(Optional strPhone As String = Nothing, Optional strPhoneCode As String = Nothing, Optional strEmail As String = Nothing, Optional strQrCode As String = Nothing, Optional strExternalMemberID As String = Nothing) As Task(Of Models.UserInfo)

        Dim params As String = EberIntegration.GetUserSearchParams(strPhone, strPhoneCode, strEmail, strQrCode, strExternalMemberID)

        Dim reply As Http.HttpResponse = Await Http.WebGetAsync(BaseUrl & "/user/show" & If(params IsNot Nothing AndAlso params.Length > 0, "?" & params, String.Empty), ApiKey)
        JsonConvert.DeserializeObject(Of Response)(reply.Body).CheckForErrors()

        Return JsonConvert.DeserializeObject(Of Models.UserInfo)(reply.Body)

    End Function

    ''' <summary>
    ''' Follows the same scheme as GetSearchParams: Nothing omits a key, an empty string sends
    ''' "key=", and values are escaped. For example, email "a b" becomes "email=a%20b".
    ''' </summary>
    Private Shared Function GetUserSearchParams(strPhone As String, strPhoneCode As String, strEmail As String, strQrCode As String, strExternalMemberID As String) As String

        Dim keyvaluesOriginal As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim keyvalues As List(Of String) = New List(Of String)

        If strPhone IsNot Nothing Then
            keyvaluesOriginal.Add("phone", strPhone)
        End If

        If strPhoneCode IsNot Nothing Then
            keyvaluesOriginal.Add("phone_code", strPhoneCode)
        End If

        If strEmail IsNot Nothing Then
            keyvaluesOriginal.Add("email", strEmail)
        End If

        If strQrCode IsNot Nothing Then
            keyvaluesOriginal.Add("qr_code", strQrCode)
        End If

        If strExternalMemberID IsNot Nothing Then
            keyvaluesOriginal.Add("external_member_id", strExternalMemberID)
        End If

        For Each kvp As KeyValuePair(Of String, String) In keyvaluesOriginal
            keyvalues.Add(kvp.Key & "=" & System.Uri.EscapeDataString(kvp.Value))
        Next kvp

        Return String.Join("&", keyvalues)

    End Function

    ''' <param name="strEmail">(Optional) Member email address.</param>
    ''' <param name="strPhoneNo">(Optional) Member phone number.</param>
    ''' <param name="strPhoneCode">(Optional) Member phone code.</param>
    ''' <param name="strDisplayName">(Optional) Member name.</param>
    ''' <param name="decAmount">(Optional) Sale amount, either this or Points value is required.</param>
    ''' <param name="intPoints">(Optional) Points to be issued, either this or Amount is required.</param>
    ''' <param name="strNotes">(Optional) Sale notes.</param>
    ''' <param name="strTransactionNo">(Optional) Transaction No.</param>
    ''' <param name="blnNotify">(Optional) Send notification.</param>
    ''' <param name="strCustomStoreID">(Optional) Store ID which sale occured in EBER system.</param>
    ''' <param name="strCustomStaffID">(Optional) Sales operator ID in EBER system.</param>
    ''' <param name="lstSaleItems">(Optional) List of items involved in sale.</param>
    Public Shared Function IssuePoints(Optional strEmail As String = Nothing, Optional strPhoneNo As String = Nothing, Optional strPhoneCode As String = Nothing, Optional strDisplayName As String = Nothing, Optional decAmount As Decimal? = Nothing, Optional intPoints As Integer? = Nothing, Optional strNotes As String = Nothing, Optional strTransactionNo As String = Nothing, Optional blnNotify As Boolean? = Nothing, Optional strCustomStoreID As String = Nothing, Optional strCustomStaffID As String = Nothing, Optional lstSaleItems As List(Of SaleItem) = Nothing) As Integer

        ' Sale items are serialized first, so they travel as the item_data_json string field. With
        ' no list given, the field stays Nothing.
        Dim strItemDataJson As String = If(lstSaleItems IsNot Nothing, Global.Newtonsoft.Json.JsonConvert.SerializeObject(lstSaleItems), Nothing)
        ' Every argument is passed through unchanged. The method does not check that either Amount
        ' or Points is given.
        Dim request As New IssuePointsRequest With {.EMailAddress = strEmail, .PhoneNo = strPhoneNo, .PhoneCode = strPhoneCode, .DisplayName = strDisplayName, .Amount = decAmount, .Points = intPoints, .SaleNotes = strNotes, .TransactionNo = strTransactionNo, .Notify = blnNotify, .CustomStoreID = strCustomStoreID, .CustomStaffID = strCustomStaffID, .ItemDataJson = strItemDataJson}

        ' Http.WebPost receives the request object itself, not JSON text, along with the
        ' issue_point URL and the key.
        Dim reply As IssuePointsResponse = JsonConvert.DeserializeObject(Of IssuePointsResponse)(Http.WebPost(BaseUrl & "/issue_point", ApiKey, request).Body)

        reply.CheckForErrors()

        ' If the reply has no transaction_id, this is 0, the Integer default, even though
        ' CheckForErrors passed.
        Return reply.TransactionID

    End Function

    ''' <summary>
    ''' Async form of IssuePoints, with the same request building; only the POST is awaited.
    ''' </summary>
    Public Shared Async Function IssuePointsAsync(Optional strEmail As String = Nothing, Optional strPhoneNo As String = Nothing, Optional strPhoneCode As String = Nothing, Optional strDisplayName As String = Nothing, Optional decAmount As Decimal? = Nothing, Optional intPoints As Integer? = Nothing, Optional strNotes As String = Nothing, Optional strTransactionNo As String = Nothing, Optional blnNotify As Boolean? = Nothing, Optional strCustomStoreID As String = Nothing, Optional strCustomStaffID As String = Nothing, Optional lstSaleItems As List(Of SaleItem) = Nothing) As Task(Of Integer)

        Dim strItemDataJson As String = If(lstSaleItems IsNot Nothing, Global.Newtonsoft.Json.JsonConvert.SerializeObject(lstSaleItems), Nothing)
        Dim request As New IssuePointsRequest With {.EMailAddress = strEmail, .PhoneNo = strPhoneNo, .PhoneCode = strPhoneCode, .DisplayName = strDisplayName, .Amount = decAmount, .Points = intPoints, .SaleNotes = strNotes, .TransactionNo = strTransactionNo, .Notify = blnNotify, .CustomStoreID = strCustomStoreID, .CustomStaffID = strCustomStaffID, .ItemDataJson = strItemDataJson}

        Dim reply As IssuePointsResponse = JsonConvert.DeserializeObject(Of IssuePointsResponse)(
            (Await Http.WebPostAsync(BaseUrl & "/issue_point", ApiKey, request)).Body
        )

        reply.CheckForErrors()

        Return reply.TransactionID

    End Function

    ''' <summary>
    ''' Issuing reward to member.
    ''' </summary>
    ''' <param name="intUserID">Member ID in EBER system.</param>
    ''' <param name="intRewardID">Reward ID to be redeemed.</param>
    ''' <param name="intQuantity">Quantity to be redeemed.</param>
    ''' <param name="strStoreID">Store ID in EBER system.</param>
    ''' <param name="strOperatorID">Sales operator ID.</param>
    ''' <param name="lngSaleID">Sale ID in POS system.</param>
    Public Shared Function RedeemReward(intUserID As Integer, intRewardID As Integer, intQuantity As Integer, strStoreID As String, strOperatorID As String, lngSaleID As Long) As IssuedReward

        ' The point-of-sale ID goes out as its decimal text in transaction_no, so 10045 becomes
        ' "10045". Notification is always requested, and unlike UseIssuedReward the caller cannot
        ' turn it off.
        Dim request As New RedeemRewardRequest With {.UserID = intUserID, .RewardID = intRewardID, .Quantity = intQuantity, .CustomStoreID = strStoreID, .CustomStaffID = strOperatorID, .TransactionNo = lngSaleID.ToString, .Notify = True}
        Dim reply As RedeemRewardResponse = JsonConvert.DeserializeObject(Of RedeemRewardResponse)(Http.WebPost(BaseUrl & "/redeem_reward", ApiKey, request).Body)

        reply.CheckForErrors()

        ' The reward comes from the top-level issued_reward field, and is Nothing if the reply
        ' lacks it.
        Return reply.IssuedReward

    End Function

    ''' <summary>
    ''' Async form of RedeemReward, with the same fixed Notify and text sale ID; only the POST is
    ''' awaited.
    ''' </summary>
    Public Shared Async Function RedeemRewardAsync(intUserID As Integer, intRewardID As Integer, intQuantity As Integer, strStoreID As String, strOperatorID As String, lngSaleID As Long) As Task(Of IssuedReward)

        Dim request As New RedeemRewardRequest With {.UserID = intUserID, .RewardID = intRewardID, .Quantity = intQuantity, .CustomStoreID = strStoreID, .CustomStaffID = strOperatorID, .TransactionNo = lngSaleID.ToString, .Notify = True}
        Dim reply As RedeemRewardResponse = JsonConvert.DeserializeObject(Of RedeemRewardResponse)(
            (Await Http.WebPostAsync(BaseUrl & "/redeem_reward", ApiKey, request)).Body
        )

        reply.CheckForErrors()

        Return reply.IssuedReward

    End Function

    Public Shared Function UseIssuedReward(intRewardID As Integer, strRewardHash As String, strStoreID As String, strOperatorID As String, Optional blnNotify As Boolean? = Nothing) As IssuedReward

        ' Sends both the numeric reward ID and the hash. Notify stays Nothing unless the caller
        ' passes a value.
        Dim request As New UseIssuedRewardRequest With {.RewardID = intRewardID, .RewardHash = strRewardHash, .StoreID = strStoreID, .StaffID = strOperatorID, .Notify = blnNotify}
        Dim reply As UseIssuedRewardResponse = JsonConvert.DeserializeObject(Of UseIssuedRewardResponse)(Http.WebPost(BaseUrl & "/issued_reward/use", ApiKey, request).Body)

        reply.CheckForErrors()

        Return reply.IssuedReward

    End Function

    ''' <summary>
    ''' Unlike UseIssuedReward, the reward ID here is nullable, so Nothing can be passed for it
    ''' while the hash is still sent.
    ''' </summary>
    Public Shared Async Function UseIssuedRewardAsync(intRewardID As Integer?, strRewardHash As String, strStoreID As String, strOperatorID As String, Optional blnNotify As Boolean? = Nothing) As Task(Of IssuedReward)

        Dim request As New UseIssuedRewardRequest With {.RewardID = intRewardID, .RewardHash = strRewardHash, .StoreID = strStoreID, .StaffID = strOperatorID, .Notify = blnNotify}
        Dim reply As UseIssuedRewardResponse = JsonConvert.DeserializeObject(Of UseIssuedRewardResponse)(
            (Await Http.WebPostAsync(BaseUrl & "/issued_reward/use", ApiKey, request)).Body
        )

        reply.CheckForErrors()

        Return reply.IssuedReward

    End Function

    ''' <param name="intTransactionID">Transaction ID in EBER system.</param>
    Public Shared Sub VoidPointTransaction(intTransactionID As Integer)

        Dim request As New VoidPointTransactionRequest With {.TransactionID = intTransactionID}

        ' A void returns no data, so the body is read as a bare Response purely to throw
        ' EberException on error entries. A reply with no "error" key ends the call normally.
        JsonConvert.DeserializeObject(Of Response)(Http.WebPost(BaseUrl & "/point_transaction/void", ApiKey, request).Body).CheckForErrors()

    End Sub

    Public Shared Async Function VoidPointTransactionAsync(intTransactionID As Integer) As Task

        Dim request As New VoidPointTransactionRequest With {.TransactionID = intTransactionID}

        ' Async form of VoidPointTransaction. The POST is awaited inside the expression before the
        ' body is parsed and checked.
        JsonConvert.DeserializeObject(Of Response)((Await Http.WebPostAsync(BaseUrl & "/point_transaction/void", ApiKey, request)).Body).CheckForErrors()

    End Function

End Class
