' Stand-in for the loyalty app web service that Valtatia.LoyaltyAppApi calls (the real one can't be had here).
' An HttpListener on 127.0.0.1 that keeps one merchant's sessions, store balance and orders in memory and answers
' merchant/sessions (POST, DELETE), user/profile/verify_pin_code, merchant/me, merchant/orders (POST, GET with paging
' and filters) and merchant/orders/{id} (DELETE), with 4xx bodies {error_code, errors} and 5xx bodies {status, error}.
' POST customer/scan {"token"} stands for a customer scanning an order's QR code in the app: the order is accepted
' and the store balance moves by its points.
' Usage: mono LoyaltyApp.exe <port> <email> <password> <pin> [store_balance=10000] [store_multiplier=100]
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq

Module Program
    Private Const PAGE_SIZE As Integer = 10

    Private Class Order
        Public Id As Integer, OrderType As String, State As String = "pending", Amount As Decimal
        Public PointsEarned As Decimal, PointsSpent As Decimal, Token As String, CreatedAt As Date
    End Class

    ''' <summary>An error reply: its status and the body sent with it.</summary>
    Private Class HttpError
        Inherits Exception
        Public ReadOnly Status As Integer, Body As JToken

        Public Sub New(intStatus As Integer, objBody As Object)
            Status = intStatus
            Body = JToken.FromObject(objBody)
        End Sub

        Public Sub New(intStatus As Integer, strCode As String, strMessage As String)
            Me.New(intStatus, New With {.error_code = strCode, .errors = {strMessage}})
        End Sub
    End Class

    Private m_strEmail, m_strPassword, m_strPin As String
    Private m_decBalance As Decimal = 10000, m_decMultiplier As Decimal = 100
    Private ReadOnly m_setSessions As New HashSet(Of String)
    Private ReadOnly m_lstOrders As New List(Of Order)

    Function Main(args As String()) As Integer
        If args.Length < 4 Then
            Console.Error.WriteLine("usage: LoyaltyApp.exe <port> <email> <password> <pin> [store_balance] [store_multiplier]")
            Return 2
        End If
        m_strEmail = args(1) : m_strPassword = args(2) : m_strPin = args(3)
        If args.Length > 4 Then m_decBalance = Decimal.Parse(args(4), Globalization.CultureInfo.InvariantCulture)
        If args.Length > 5 Then m_decMultiplier = Decimal.Parse(args(5), Globalization.CultureInfo.InvariantCulture)

        Dim hlListener As New HttpListener
        hlListener.Prefixes.Add("http://127.0.0.1:" & Integer.Parse(args(0)) & "/")
        hlListener.Start()
        Console.WriteLine("Loyalty app stand-in listening on http://127.0.0.1:" & args(0) & "/")
        Do
            Serve(hlListener.GetContext())
        Loop
    End Function

    Private Sub Serve(hcContext As HttpListenerContext)
        Dim intStatus As Integer = 200, objReply As JToken
        Try
            Dim strBody As String
            Using srBody As New StreamReader(hcContext.Request.InputStream, Encoding.UTF8)
                strBody = srBody.ReadToEnd()
            End Using
            Dim objBody As JObject = If(strBody.Trim.Length > 0, JObject.Parse(strBody), New JObject)
            objReply = Route(hcContext.Request.HttpMethod, hcContext.Request.Url.AbsolutePath.Trim("/"c), hcContext.Request.QueryString, objBody)
        Catch ex As HttpError
            intStatus = ex.Status : objReply = ex.Body
        Catch ex As Exception
            intStatus = 500 : objReply = JToken.FromObject(New With {.status = "500", .error = ex.Message})
        End Try
        Console.WriteLine(hcContext.Request.HttpMethod & " " & hcContext.Request.Url.PathAndQuery & " -> " & intStatus)

        Dim abytReply As Byte() = Encoding.UTF8.GetBytes(objReply.ToString(Newtonsoft.Json.Formatting.None))
        hcContext.Response.StatusCode = intStatus
        hcContext.Response.ContentType = "application/json; charset=utf-8"
        hcContext.Response.ContentLength64 = abytReply.Length
        hcContext.Response.OutputStream.Write(abytReply, 0, abytReply.Length)
        hcContext.Response.Close()
    End Sub

    Private Function Route(strMethod As String, strPath As String, colQuery As Specialized.NameValueCollection, objBody As JObject) As JToken
        Select Case strMethod & " " & strPath
            Case "POST merchant/sessions"
                Dim objStaff As JToken = objBody("staff")
                If objStaff Is Nothing OrElse CStr(objStaff("email")) <> m_strEmail OrElse CStr(objStaff("password")) <> m_strPassword Then
                    Throw New HttpError(401, "invalid_credentials", "Invalid email or password.")
                ElseIf objStaff("pin_code_verification") IsNot Nothing AndAlso CStr(objStaff("pin_code_verification")) <> m_strPin Then
                    Throw New HttpError(401, "invalid_pin_code", "Invalid pin code.")
                End If
                Dim strToken As String = Guid.NewGuid().ToString("N")
                m_setSessions.Add(strToken)
                Return JToken.FromObject(New With {.resource = New With {.authentication_token = strToken, .store_multiplier = m_decMultiplier, .store_balance = m_decBalance}})

            Case "DELETE merchant/sessions"
                m_setSessions.Remove(Authorize(CStr(objBody("authentication_token"))))
                Return New JObject

            Case "POST user/profile/verify_pin_code"
                Authorize(CStr(objBody("authentication_token")))
                If CStr(objBody("pin_code")) <> m_strPin Then
                    Throw New HttpError(422, New With {.success = False, .error = "Invalid pin code."})
                End If
                Return JToken.FromObject(New With {.success = True})

            Case "GET merchant/me"
                Authorize(colQuery("authentication_token"))
                Return JToken.FromObject(New With {.staff = New With {.store_balance = m_decBalance}})

            Case "POST merchant/orders"
                Authorize(CStr(objBody("authentication_token")))
                Return JToken.FromObject(New With {.order = ToJson(NewOrder(objBody("order")))})

            Case "GET merchant/orders"
                Authorize(colQuery("authentication_token"))
                Return ListOrders(colQuery)

            Case "POST customer/scan"
                Dim oOrder As Order = m_lstOrders.Find(Function(o) o.Token = CStr(objBody("token")) AndAlso o.State = "pending")
                If oOrder Is Nothing Then Throw New HttpError(404, "not_found", "No pending order with this token.")
                oOrder.State = "accepted"
                m_decBalance += oOrder.PointsSpent - oOrder.PointsEarned
                Return JToken.FromObject(New With {.order = ToJson(oOrder)})
        End Select

        If strMethod = "DELETE" AndAlso strPath.StartsWith("merchant/orders/") Then
            Authorize(CStr(objBody("authentication_token")))
            Dim oOrder As Order = FindOrder(strPath.Substring("merchant/orders/".Length))
            If oOrder.State <> "pending" Then Throw New HttpError(422, "invalid_state", "Only a pending order can be cancelled.")
            oOrder.State = "cancelled"
            Return JToken.FromObject(New With {.order = ToJson(oOrder)})
        End If
        Throw New HttpError(404, "not_found", "No such endpoint: " & strMethod & " " & strPath)
    End Function

    Private Function Authorize(strToken As String) As String
        If strToken Is Nothing OrElse Not m_setSessions.Contains(strToken) Then
            Throw New HttpError(401, "unauthorized", "Invalid authentication token.")
        End If
        Return strToken
    End Function

    Private Function FindOrder(strId As String) As Order
        Dim oOrder As Order = m_lstOrders.Find(Function(o) o.Id.ToString() = strId)
        If oOrder Is Nothing Then Throw New HttpError(404, "not_found", "Order " & strId & " not found.")
        Return oOrder
    End Function

    ''' <summary>Points are the amount in the store's points: dollars = points * multiplier / 100.</summary>
    Private Function NewOrder(objOrder As JToken) As Order
        Dim dtNow As Date = Date.UtcNow
        Dim oOrder As New Order With {.Id = m_lstOrders.Count + 1, .OrderType = CStr(objOrder("order_type")), .Amount = CDec(objOrder("amount")),
                                      .Token = Guid.NewGuid().ToString("N"), .CreatedAt = New Date(dtNow.Ticks - dtNow.Ticks Mod TimeSpan.TicksPerSecond, DateTimeKind.Utc)}
        Dim decPoints As Decimal = Decimal.Round(oOrder.Amount * 100 / m_decMultiplier, 2)
        Select Case oOrder.OrderType
            Case "counter"
                If decPoints > m_decBalance Then Throw New HttpError(422, "insufficient_balance", "Store balance is too low.")
                oOrder.PointsEarned = decPoints
            Case "loyalty"
                oOrder.PointsSpent = decPoints
            Case "refund"
                Dim oRefunded As Order = FindOrder(CStr(objOrder("refund_id")))
                If oRefunded.State <> "accepted" OrElse oRefunded.OrderType = "refund" OrElse -oOrder.Amount > oRefunded.Amount Then
                    Throw New HttpError(422, "invalid_refund", "Order " & oRefunded.Id & " can't be refunded by this amount.")
                End If
                ' A refund takes back what the refunded order gave: earned points for a cash sale, spent points for a points payment.
                If oRefunded.OrderType = "counter" Then oOrder.PointsEarned = decPoints Else oOrder.PointsSpent = decPoints
            Case Else
                Throw New HttpError(422, "invalid_order_type", "Unknown order type.")
        End Select
        m_lstOrders.Add(oOrder)
        ' The token is what the customer would scan: POST customer/scan {"token": "..."} accepts the order.
        Console.WriteLine("order " & oOrder.Id & " (" & oOrder.OrderType & " " & oOrder.Amount & ") token " & oOrder.Token)
        Return oOrder
    End Function

    ''' <summary>Newest first, PAGE_SIZE a page; start_at and end_at are whole minutes, end_at's minute included.</summary>
    Private Function ListOrders(colQuery As Specialized.NameValueCollection) As JToken
        Dim lstFound As New List(Of Order)
        For Each oOrder As Order In m_lstOrders
            If colQuery("order_type") IsNot Nothing AndAlso colQuery("order_type") <> oOrder.OrderType Then Continue For
            If colQuery("state") IsNot Nothing AndAlso colQuery("state") <> oOrder.State Then Continue For
            If colQuery("start_at") IsNot Nothing AndAlso oOrder.CreatedAt < DateTimeOffset.Parse(colQuery("start_at")).UtcDateTime Then Continue For
            If colQuery("end_at") IsNot Nothing AndAlso oOrder.CreatedAt >= DateTimeOffset.Parse(colQuery("end_at")).UtcDateTime.AddMinutes(1) Then Continue For
            lstFound.Insert(0, oOrder)
        Next
        Dim intPage As Integer = If(colQuery("page") Is Nothing, 1, Integer.Parse(colQuery("page")))
        Dim lstPage As New List(Of Object)
        For i As Integer = (intPage - 1) * PAGE_SIZE To Math.Min(intPage * PAGE_SIZE, lstFound.Count) - 1
            lstPage.Add(ToJson(lstFound(i)))
        Next
        Return JToken.FromObject(New With {.orders = lstPage, .metadata = New With {.pagination = New With {
            .total_pages = (lstFound.Count + PAGE_SIZE - 1) \ PAGE_SIZE, .total_count = lstFound.Count}}})
    End Function

    Private Function ToJson(oOrder As Order) As Object
        Return New With {.id = oOrder.Id, .order_type = oOrder.OrderType, .state = oOrder.State, .amount = oOrder.Amount,
                         .points_earned = oOrder.PointsEarned, .points_spent = oOrder.PointsSpent, .token = oOrder.Token,
                         .created_at = DateTime.SpecifyKind(oOrder.CreatedAt, DateTimeKind.Utc)}
    End Function
End Module
