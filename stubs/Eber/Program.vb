' Stand-in for the Eber loyalty web service (its v3 public integration API), for running
' Valtatia.EberApi and GalneVan's Eber screens on this machine. Start: mono EberStub.exe <port> [data.json]
' It answers on http://127.0.0.1:<port>/ the calls that EberIntegration makes: user/show, issue_point,
' redeem_reward, issued_reward/use, user/{id}/available_reward, point_transaction and
' point_transaction/void. Members and the reward list come from the data file (eber-data.json beside
' the program by default); points, point transactions and issued rewards are kept in memory only.
' Any bearer key is accepted, a missing one is refused. Errors are {"error":{"field":["message"]}}.
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' Main reads members and rewards from the JSON data file, then serves one request at a time in an
''' endless loop on the local port. Handle turns each request away without a bearer header, parses
''' each POST body as JSON and picks a handler by method and path. The handlers find members through
''' FindUser and change the shared in-memory lists. An ApiError becomes its status with an error
''' body, and a JSON parse error becomes 400.
''' </summary>
Module Program

    Private m_lstUsers As New List(Of JObject)
    Private m_lstRewards As New List(Of JObject)
    Private ReadOnly m_lstTransactions As New List(Of JObject)
    Private ReadOnly m_lstIssuedRewards As New List(Of JObject)

    ''' <summary>
    ''' Thrown by a handler to answer with an error body and status.
    ''' </summary>
    Private Class ApiError
        Inherits Exception

        Public ReadOnly Status As Integer
        Public ReadOnly Field As String

        Public Sub New(intStatus As Integer, strField As String, strMessage As String)
            MyBase.New(strMessage)
            Status = intStatus
            Field = strField
        End Sub
    End Class

    Function Main(args As String()) As Integer
        If args.Length < 1 Then
            Console.Error.WriteLine("Usage: EberStub.exe <port> [data.json]")
            Return 2
        End If

        Dim strData As String = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "eber-data.json"))
        Dim data As JObject = JObject.Parse(File.ReadAllText(strData))
        m_lstUsers = data("users").Cast(Of JObject).ToList()
        m_lstRewards = data("rewards").Cast(Of JObject).ToList()

        Dim listener As New HttpListener()
        listener.Prefixes.Add($"http://127.0.0.1:{CInt(args(0))}/")
        listener.Start()
        Console.WriteLine($"Eber stand-in listening on http://127.0.0.1:{CInt(args(0))}/")

        ' One request at a time, so the lists need no locking.
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Dim intStatus As Integer = 200
            Dim reply As JObject
            Try
                reply = Handle(ctx.Request)
            Catch ex As ApiError
                intStatus = ex.Status
                reply = ErrorBody(ex.Field, ex.Message)
            Catch ex As JsonException
                intStatus = 400
                reply = ErrorBody("body", ex.Message)
            End Try

            Console.WriteLine($"{ctx.Request.HttpMethod} {ctx.Request.Url.PathAndQuery} -> {intStatus}")
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(reply.ToString(Formatting.None))
            ctx.Response.StatusCode = intStatus
            ctx.Response.ContentType = "application/json"
            ctx.Response.ContentLength64 = bytes.Length
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        Loop
    End Function

    Private Function ErrorBody(strField As String, strMessage As String) As JObject
        Return New JObject(New JProperty("error", New JObject(New JProperty(strField, New JArray(strMessage)))))
    End Function

    Private Function Handle(req As HttpListenerRequest) As JObject
        Dim strAuth As String = req.Headers("Authorization")
        If String.IsNullOrWhiteSpace(strAuth) OrElse strAuth.Trim() = "Bearer" Then
            Throw New ApiError(401, "api_key", "API key is missing.")
        End If

        Dim strPath As String = req.Url.AbsolutePath.Trim("/"c)
        Dim body As JObject = Nothing
        If req.HttpMethod = "POST" Then
            Using reader As New StreamReader(req.InputStream, Encoding.UTF8)
                body = JObject.Parse(reader.ReadToEnd())
            End Using
        End If

        Select Case req.HttpMethod & " " & strPath
            Case "GET user/show" : Return ShowUser(req.QueryString)
            Case "POST issue_point" : Return IssuePoint(body)
            Case "POST redeem_reward" : Return RedeemReward(body)
            Case "POST issued_reward/use" : Return UseIssuedReward(body)
            Case "GET point_transaction" : Return ListTransactions(req.QueryString)
            Case "POST point_transaction/void" : Return VoidTransaction(body)
        End Select

        Dim parts As String() = strPath.Split("/"c)
        If req.HttpMethod = "GET" AndAlso parts.Length = 3 AndAlso parts(0) = "user" AndAlso parts(2) = "available_reward" Then
            Dim user As JObject = FindUser(CInt(parts(1)))
            Dim lstIssued = m_lstIssuedRewards.Where(Function(r) CInt(r("user_id")) = CInt(user("id")) AndAlso CStr(r("status")) = "active")
            Return New JObject(New JProperty("data", New JObject(New JProperty("issued_rewards", New JArray(lstIssued)))))
        End If

        Throw New ApiError(404, "path", $"No such call: {req.HttpMethod} {strPath}")
    End Function

#Region "Members"

    ''' <summary>
    ''' Phone numbers match on their digits, leading zeros aside, so "0412 345 678" finds "412345678".
    ''' </summary>
    Private Function PhoneDigits(strPhone As String) As String
        Return New String((If(strPhone, "")).Where(AddressOf Char.IsDigit).ToArray()).TrimStart("0"c)
    End Function

    Private Function FindUser(intID As Integer) As JObject
        Dim user = m_lstUsers.FirstOrDefault(Function(u) CInt(u("id")) = intID)
        If user Is Nothing Then Throw New ApiError(404, "user", "User not found.")
        Return user
    End Function

    ''' <summary>
    ''' Finds the one member that every given identifier matches.
    ''' </summary>
    Private Function FindUser(strPhone As String, strPhoneCode As String, strEmail As String, strQrCode As String, strExternalID As String) As JObject
        If String.IsNullOrEmpty(strPhone) AndAlso String.IsNullOrEmpty(strEmail) AndAlso String.IsNullOrEmpty(strQrCode) AndAlso String.IsNullOrEmpty(strExternalID) Then
            Throw New ApiError(422, "user", "Phone, email, QR code or external member ID is required.")
        End If

        For Each user In m_lstUsers
            If Not String.IsNullOrEmpty(strPhone) AndAlso (PhoneDigits(strPhone) <> PhoneDigits(CStr(user("phone"))) OrElse
                (Not String.IsNullOrEmpty(strPhoneCode) AndAlso Not strPhoneCode.Equals(CStr(user("phone_code")), StringComparison.OrdinalIgnoreCase))) Then Continue For
            If Not String.IsNullOrEmpty(strEmail) AndAlso Not strEmail.Equals(CStr(user("email")), StringComparison.OrdinalIgnoreCase) Then Continue For
            If Not String.IsNullOrEmpty(strQrCode) AndAlso strQrCode <> CStr(user("qr_code")) Then Continue For
            If Not String.IsNullOrEmpty(strExternalID) AndAlso strExternalID <> CStr(user("external_member_id")) Then Continue For
            Return user
        Next

        Throw New ApiError(404, "user", "User not found.")
    End Function

    ''' <summary>
    ''' The member's fields at the top level, with the balance as a one-business points list.
    ''' </summary>
    Private Function UserReply(user As JObject) As JObject
        Dim reply As JObject = CType(user.DeepClone(), JObject)
        reply.Remove("qr_code")
        reply("points") = New JArray(New JObject(
            New JProperty("id", user("id")), New JProperty("user_id", user("id")), New JProperty("business_id", user("business_id")),
            New JProperty("points", CInt(user("points"))), New JProperty("num_visits", If(CType(user("num_visits"), Integer?), 0)),
            New JProperty("num_claimed_rewards", If(CType(user("num_claimed_rewards"), Integer?), 0))))
        Return reply
    End Function

    Private Function ShowUser(q As Specialized.NameValueCollection) As JObject
        Return UserReply(FindUser(q("phone"), q("phone_code"), q("email"), q("qr_code"), q("external_member_id")))
    End Function

    Private Sub AddPoints(user As JObject, intPoints As Integer)
        user("points") = CInt(user("points")) + intPoints
        user("updated_at") = Date.UtcNow
    End Sub

#End Region

#Region "Points"

    Private Function NewTransaction(user As JObject, intPoints As Integer, body As JObject) As JObject
        Dim tx As New JObject(
            New JProperty("id", m_lstTransactions.Count + 1), New JProperty("user_id", user("id")), New JProperty("points", intPoints),
            New JProperty("transaction_no", body("transaction_no")), New JProperty("store_id", body("custom_store_id")),
            New JProperty("staff_id", body("custom_staff_id")), New JProperty("status", "active"), New JProperty("created_at", Date.UtcNow))
        m_lstTransactions.Add(tx)
        Return tx
    End Function

    ''' <summary>
    ''' Points are the given points, or else one per whole dollar of the amount.
    ''' </summary>
    Private Function IssuePoint(body As JObject) As JObject
        Dim user As JObject
        If Not String.IsNullOrEmpty(CStr(body("email"))) Then
            user = FindUser(Nothing, Nothing, CStr(body("email")), Nothing, Nothing)
        ElseIf Not String.IsNullOrEmpty(CStr(body("phone"))) Then
            user = FindUser(CStr(body("phone")), CStr(body("phone_code")), Nothing, Nothing, Nothing)
        Else
            Throw New ApiError(422, "user", "Email or phone is required.")
        End If

        Dim intPoints As Integer
        If body("points")?.Type = JTokenType.Integer Then
            intPoints = CInt(body("points"))
        ElseIf body("amount")?.Type = JTokenType.Float OrElse body("amount")?.Type = JTokenType.Integer Then
            intPoints = CInt(Math.Floor(CDec(body("amount"))))
        Else
            Throw New ApiError(422, "amount", "Amount or points is required.")
        End If
        If intPoints < 0 Then Throw New ApiError(422, "points", "Points must not be negative.")

        Dim tx As JObject = NewTransaction(user, intPoints, body)
        tx("amount") = body("amount")
        If Not String.IsNullOrEmpty(CStr(body("item_data_json"))) Then
            tx("items") = JArray.Parse(CStr(body("item_data_json")))
        End If

        AddPoints(user, intPoints)
        user("num_visits") = If(CType(user("num_visits"), Integer?), 0) + 1
        Return New JObject(New JProperty("status", True), New JProperty("transaction_id", tx("id")))
    End Function

    Private Function ListTransactions(q As Specialized.NameValueCollection) As JObject
        Dim found As IEnumerable(Of JObject) = m_lstTransactions
        If q("user_id") IsNot Nothing Then found = found.Where(Function(t) CStr(t("user_id")) = q("user_id"))
        If q("from_date") IsNot Nothing Then found = found.Where(Function(t) CDate(t("created_at")).ToLocalTime().Date >= Date.ParseExact(q("from_date"), "yyyy-MM-dd", Nothing))
        If q("to_date") IsNot Nothing Then found = found.Where(Function(t) CDate(t("created_at")).ToLocalTime().Date <= Date.ParseExact(q("to_date"), "yyyy-MM-dd", Nothing))
        If q("store_id") IsNot Nothing Then found = found.Where(Function(t) CStr(t("store_id")) = q("store_id"))
        If q("use_store_id") IsNot Nothing Then found = found.Where(Function(t) CStr(t("use_store_id")) = q("use_store_id"))
        If q("reward_id") IsNot Nothing Then found = found.Where(Function(t) CStr(t("reward_id")) = q("reward_id"))
        If q("issued_reward_status") IsNot Nothing Then found = found.Where(Function(t) CStr(t("issued_reward_status")) = q("issued_reward_status"))
        Return New JObject(New JProperty("data", New JArray(found)))
    End Function

    ''' <summary>
    ''' Takes back what the transaction gave: issued points, or a redemption's spent points along
    ''' with its rewards, as long as none of them has been used.
    ''' </summary>
    Private Function VoidTransaction(body As JObject) As JObject
        Dim tx = m_lstTransactions.FirstOrDefault(Function(t) CInt(t("id")) = CInt(body("transaction_id")))
        If tx Is Nothing Then Throw New ApiError(404, "transaction_id", "Point transaction not found.")
        If CStr(tx("status")) = "voided" Then Throw New ApiError(422, "transaction_id", "Point transaction has already been voided.")

        Dim lstIssued = m_lstIssuedRewards.Where(Function(r) CInt(r("point_transaction_id")) = CInt(tx("id"))).ToList()
        If lstIssued.Any(Function(r) CStr(r("status")) = "used") Then
            Throw New ApiError(422, "transaction_id", "A reward of this transaction has been used.")
        End If

        For Each rwd In lstIssued
            rwd("status") = "voided"
        Next
        If lstIssued.Count > 0 Then tx("issued_reward_status") = "voided"
        AddPoints(FindUser(CInt(tx("user_id"))), -CInt(tx("points")))
        tx("status") = "voided"
        Return New JObject()
    End Function

#End Region

#Region "Rewards"

    ''' <summary>
    ''' Spends the member's points on quantity rewards and issues them. The reply holds the first.
    ''' </summary>
    Private Function RedeemReward(body As JObject) As JObject
        Dim user As JObject = FindUser(CInt(body("user_id")))
        Dim reward = m_lstRewards.FirstOrDefault(Function(r) CInt(r("id")) = CInt(body("reward_id")))
        If reward Is Nothing Then Throw New ApiError(404, "reward_id", "Reward not found.")

        Dim intQuantity As Integer = If(CType(body("quantity"), Integer?), 1)
        If intQuantity < 1 Then Throw New ApiError(422, "quantity", "Quantity must be at least 1.")
        Dim intCost As Integer = CInt(reward("points")) * intQuantity
        If CInt(user("points")) < intCost Then Throw New ApiError(422, "points", "Not enough points to redeem this reward.")

        Dim tx As JObject = NewTransaction(user, -intCost, body)
        tx("reward_id") = reward("id")
        tx("issued_reward_status") = "active"
        AddPoints(user, -intCost)
        user("num_claimed_rewards") = If(CType(user("num_claimed_rewards"), Integer?), 0) + intQuantity

        Dim first As JObject = Nothing
        For i = 1 To intQuantity
            Dim issued As New JObject(
                New JProperty("id", m_lstIssuedRewards.Count + 1), New JProperty("hash", Guid.NewGuid().ToString("N")),
                New JProperty("user_id", user("id")), New JProperty("point_transaction_id", tx("id")),
                New JProperty("status", "active"), New JProperty("reward", reward))
            m_lstIssuedRewards.Add(issued)
            If first Is Nothing Then first = issued
        Next
        Return New JObject(New JProperty("issued_reward", first))
    End Function

    ''' <summary>
    ''' Marks one issued reward used, found by its ID, its hash, or both when both are given.
    ''' </summary>
    Private Function UseIssuedReward(body As JObject) As JObject
        Dim intID As Integer? = CType(body("issued_reward_id"), Integer?)
        Dim strHash As String = CStr(body("issued_reward_hash"))
        If intID Is Nothing AndAlso String.IsNullOrEmpty(strHash) Then
            Throw New ApiError(422, "issued_reward", "Issued reward ID or hash is required.")
        End If

        Dim issued = m_lstIssuedRewards.FirstOrDefault(Function(r) (intID Is Nothing OrElse CInt(r("id")) = intID.Value) AndAlso
                                                         (String.IsNullOrEmpty(strHash) OrElse CStr(r("hash")) = strHash))
        If issued Is Nothing Then Throw New ApiError(404, "issued_reward", "Issued reward not found.")
        If CStr(issued("status")) <> "active" Then Throw New ApiError(422, "issued_reward", $"Issued reward is {issued("status")}.")

        issued("status") = "used"
        issued("use_store_id") = body("custom_store_id")
        issued("use_staff_id") = body("custom_staff_id")
        issued("use_location") = body("use_location")
        Dim tx = m_lstTransactions.First(Function(t) CInt(t("id")) = CInt(issued("point_transaction_id")))
        tx("issued_reward_status") = "used"
        tx("use_store_id") = body("custom_store_id")
        tx("use_staff_id") = body("custom_staff_id")
        Return New JObject(New JProperty("issued_reward", issued))
    End Function

#End Region

End Module
