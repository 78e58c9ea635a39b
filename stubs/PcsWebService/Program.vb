' Stand-in for the head office's PCS web service (SOAP 1.1 over HTTP, as GalneVan's PCSWebService client sends it through
' WCF's BasicHttpBinding), which can't be had here. An HttpListener on 127.0.0.1 answering:
'   About, GetDateTime; QueryProduct (from a tab-separated products file: code, description, weight based, price ex
'   tax, price inc tax, cost, taxable, quantity, weight); and the gift-card calls QueryGiftCardByID/ByCode,
'   CreateGiftCard(WithExpiry), ActivateGiftCard(WithValue), DeductValueFromGiftCard, AddValueToGiftCard and
'   SetGiftCardExpiry, keeping the cards in memory, starting from the head office's stock of inactive cards in an
'   optional tab-separated file (code, value; no value: a variable card). Gift-card calls need an auth key made from
'   the site password (checked with GalneVan's Security.Validate); refusals come back as SOAP faults "Server error: <reason>".
' Usage: mono PcsWebService.exe <port> <password> [products.tsv|"" [giftcards.tsv]]
Imports System.Net
Imports System.Text
Imports System.Xml
Imports System.Xml.Linq

Module Program
    Private ReadOnly NsSoap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private ReadOnly NsXsi As XNamespace = "http://www.w3.org/2001/XMLSchema-instance"
    Private ReadOnly NsPcs As XNamespace = "http://tempuri.org//PCSWebServices"

    Private Class Card
        Public GiftCardID As Integer, Code As String, Created As Date, Activated As Date?
        Public InitialValue As Decimal?, CurrentValue As Decimal, Active As Boolean, Expiry As Date?, SiteName As String
    End Class

    ''' <summary>A refusal, sent back as a SOAP fault.</summary>
    Private Class Refusal
        Inherits Exception
        Public Sub New(strMessage As String)
            MyBase.New(strMessage)
        End Sub
    End Class

    Private m_strPassword As String
    Private ReadOnly m_dicCards As New Dictionary(Of Integer, Card)
    Private ReadOnly m_dicProducts As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)

    Function Main(args As String()) As Integer
        If args.Length < 2 Then
            Console.Error.WriteLine("usage: PcsWebService.exe <port> <password> [products.tsv|"""" [giftcards.tsv]]")
            Return 2
        End If
        m_strPassword = args(1)
        If args.Length > 2 AndAlso args(2) <> "" Then
            For Each strLine In IO.File.ReadAllLines(args(2))
                Dim astrFields = strLine.Split(ControlChars.Tab)
                If astrFields.Length >= 9 AndAlso Not strLine.StartsWith("#") Then m_dicProducts(astrFields(0)) = astrFields
            Next
        End If
        If args.Length > 3 Then
            For Each strLine In IO.File.ReadAllLines(args(3))
                Dim astrFields = strLine.Split(ControlChars.Tab)
                If astrFields(0) = "" OrElse strLine.StartsWith("#") Then Continue For
                Dim decValue As Decimal? = If(astrFields.Length > 1 AndAlso astrFields(1) <> "", XmlConvert.ToDecimal(astrFields(1)), CType(Nothing, Decimal?))
                Dim cCard As New Card With {.GiftCardID = m_dicCards.Count + 1, .Code = astrFields(0), .Created = Date.Now, .InitialValue = decValue, .CurrentValue = decValue.GetValueOrDefault()}
                m_dicCards.Add(cCard.GiftCardID, cCard)
            Next
        End If
        Dim hlListener As New HttpListener
        hlListener.Prefixes.Add("http://127.0.0.1:" & Integer.Parse(args(0)) & "/")
        hlListener.Start()
        Console.WriteLine("PCS web service stand-in listening on http://127.0.0.1:" & args(0) & "/")
        Do
            Serve(hlListener.GetContext())
        Loop
    End Function

    Private Sub Serve(hcContext As HttpListenerContext)
        Dim xeReply As XElement
        Dim strOperation As String = "?"
        Try
            Dim xeCall As XElement = XDocument.Load(hcContext.Request.InputStream).Root.Element(NsSoap + "Body").Elements().First()
            strOperation = xeCall.Name.LocalName
            Dim xeResult As XElement = Perform(strOperation, xeCall)
            hcContext.Response.StatusCode = 200
            xeReply = New XElement(NsPcs + (strOperation & "Response"), If(xeResult Is Nothing, Nothing, New XElement(NsPcs + (strOperation & "Result"), xeResult.Nodes())))
        Catch ex As Exception
            hcContext.Response.StatusCode = 500
            xeReply = New XElement(NsSoap + "Fault",
                New XElement("faultcode", If(TypeOf ex Is Refusal, "soap:Client", "soap:Server")),
                New XElement("faultstring", "Server error: " & ex.Message))
        End Try
        Dim xdReply As New XDocument(New XElement(NsSoap + "Envelope",
            New XAttribute(XNamespace.Xmlns + "soap", NsSoap), New XAttribute(XNamespace.Xmlns + "xsi", NsXsi),
            New XElement(NsSoap + "Body", xeReply)))
        Dim abytBody As Byte() = New UTF8Encoding(False).GetBytes(xdReply.ToString(SaveOptions.DisableFormatting))
        hcContext.Response.ContentType = "text/xml; charset=utf-8"
        hcContext.Response.ContentLength64 = abytBody.Length
        hcContext.Response.OutputStream.Write(abytBody, 0, abytBody.Length)
        hcContext.Response.Close()
        Console.WriteLine(strOperation & " -> " & hcContext.Response.StatusCode)
    End Sub

    ''' <summary>Runs one call; the returned element's children become the call's result (Nothing: no result).</summary>
    Private Function Perform(strOperation As String, xeCall As XElement) As XElement
        Dim fnArg = Function(strName As String) As String
                        Dim xeArg = xeCall.Element(NsPcs + strName)
                        If xeArg Is Nothing OrElse CStr(xeArg.Attribute(NsXsi + "nil")) = "true" Then Return Nothing
                        Return xeArg.Value
                    End Function
        Select Case strOperation
            Case "About"
                Return New XElement("r", "PCS web service stand-in")
            Case "GetDateTime"
                Return New XElement("r", XmlConvert.ToString(Date.Now, XmlDateTimeSerializationMode.RoundtripKind))
            Case "QueryProduct"
                Dim astrProduct As String() = Nothing
                If Not m_dicProducts.TryGetValue(fnArg("strProductCode"), astrProduct) Then Return Nothing
                Dim astrNames = {"ProductCode", "Description", "WeightBased", "PriceExTax", "PriceIncTax", "Cost", "Taxable", "Quantity", "Weight"}
                Return New XElement("r", astrNames.Select(Function(n, i) New XElement(NsPcs + n, astrProduct(i))))
        End Select

        If Not Security.Validate(fnArg("strAuthKey"), m_strPassword) Then Throw New Refusal("Authentication failed.")
        Dim cCard As Card
        Select Case strOperation
            Case "QueryGiftCardByID"
                cCard = Find(Integer.Parse(fnArg("intGiftCardID")))
            Case "QueryGiftCardByCode"
                Dim lstFound = m_dicCards.Values.Where(Function(c) c.Code = fnArg("strCode")).ToList()
                If lstFound.Count = 0 Then Throw New Refusal("Gift card not found.")
                If lstFound.Count > 1 Then Throw New Refusal("Multiple gift cards found for this code.")
                cCard = lstFound(0)
            Case "CreateGiftCard", "CreateGiftCardWithExpiry"
                ' An inactive card under the code is reissued with the new value; an active one is refused.
                cCard = m_dicCards.Values.FirstOrDefault(Function(c) c.Code = fnArg("strCode"))
                If cCard IsNot Nothing AndAlso cCard.Active Then Throw New Refusal("Gift card already exists, and is active.")
                If cCard Is Nothing Then
                    cCard = New Card With {.GiftCardID = m_dicCards.Count + 1, .Code = fnArg("strCode")}
                    m_dicCards.Add(cCard.GiftCardID, cCard)
                End If
                cCard.Created = Date.Now
                cCard.InitialValue = XmlConvert.ToDecimal(fnArg("decValue"))
                cCard.CurrentValue = cCard.InitialValue.Value
                cCard.Expiry = ToDate(fnArg("dExpiry"))
                cCard.SiteName = fnArg("strSiteName")
            Case "ActivateGiftCard", "ActivateGiftCardWithValue"
                cCard = Find(Integer.Parse(fnArg("intGiftCardID")))
                If cCard.Active Then Throw New Refusal("Gift card is already active.")
                Dim strValue As String = fnArg("decValue")
                If strValue Is Nothing AndAlso Not cCard.InitialValue.HasValue Then Throw New Refusal("Gift card requires an amount to be specified when activating.")
                If strValue IsNot Nothing AndAlso cCard.InitialValue.HasValue Then Throw New Refusal("Gift card is a fixed value. An amount cannot be specified when activating.")
                If strValue IsNot Nothing Then cCard.InitialValue = XmlConvert.ToDecimal(strValue)
                cCard.CurrentValue = cCard.InitialValue.Value
                cCard.Active = True
                cCard.Activated = Date.Now
            Case "DeductValueFromGiftCard", "AddValueToGiftCard"
                cCard = Find(Integer.Parse(fnArg("intGiftCardID")))
                If Not cCard.Active Then Throw New Refusal("Gift card has not been activated.")
                Dim decAmount As Decimal = XmlConvert.ToDecimal(fnArg("decAmount"))
                If strOperation = "AddValueToGiftCard" Then
                    cCard.CurrentValue += decAmount
                ElseIf cCard.CurrentValue < decAmount Then
                    Throw New Refusal("Insufficient funds available on card.")
                Else
                    cCard.CurrentValue -= decAmount
                End If
            Case "SetGiftCardExpiry"
                cCard = Find(Integer.Parse(fnArg("intGiftCardID")))
                cCard.Expiry = ToDate(fnArg("dExpiry"))
            Case Else
                Throw New Refusal("Operation not served by the stand-in: " & strOperation)
        End Select
        Return New XElement("r",
            New XElement(NsPcs + "GiftCardID", cCard.GiftCardID),
            New XElement(NsPcs + "Code", cCard.Code),
            New XElement(NsPcs + "Created", XmlConvert.ToString(cCard.Created, XmlDateTimeSerializationMode.RoundtripKind)),
            New XElement(NsPcs + "Activated", XmlConvert.ToString(cCard.Activated.GetValueOrDefault(), XmlDateTimeSerializationMode.RoundtripKind)),
            New XElement(NsPcs + "InitialValue", XmlConvert.ToString(cCard.InitialValue.GetValueOrDefault())),
            New XElement(NsPcs + "CurrentValue", XmlConvert.ToString(cCard.CurrentValue)),
            New XElement(NsPcs + "Active", XmlConvert.ToString(cCard.Active)),
            New XElement(NsPcs + "IsVariable", XmlConvert.ToString(Not cCard.InitialValue.HasValue)),
            New XElement(NsPcs + "Expiry", If(cCard.Expiry.HasValue, CObj(XmlConvert.ToString(cCard.Expiry.Value, XmlDateTimeSerializationMode.RoundtripKind)), New XAttribute(NsXsi + "nil", "true"))))
    End Function

    Private Function ToDate(strValue As String) As Date?
        If strValue Is Nothing Then Return Nothing
        Return XmlConvert.ToDateTime(strValue, XmlDateTimeSerializationMode.Local)
    End Function

    Private Function Find(intGiftCardID As Integer) As Card
        Dim cCard As Card = Nothing
        If Not m_dicCards.TryGetValue(intGiftCardID, cCard) Then Throw New Refusal("Gift card not found.")
        Return cCard
    End Function
End Module
