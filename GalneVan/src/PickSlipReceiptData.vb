' Builds the data behind a pick slip docket and turns it into an XML document for printing. The
' main constructor fills the print properties, a config dictionary read through the given
' connection, and a pick slip copied from an order pick record. It then adds one line per pick
' item, taking each product's description and taxable flag from a lookup by product code.
' Serialize runs XmlSerializer over the whole object graph into an XDocument rooted at docket, so
' the XmlElement names on these properties and on the nested classes become the element names in
' the output. Options is not filled by this constructor and serializes as whatever it holds.
Imports PlantControlSystem
Imports System.Xml
Imports System.Xml.Serialization

<Serializable()>
<XmlRoot("docket")>
Public Class PickSlipReceiptData
    Implements IReceiptDataSource

    ''' <summary>
    ''' Initializers give every section an instance, so an object made by the parameterless
    ''' constructor still writes each of these elements instead of leaving them out.
    ''' </summary>
    <XmlElement("printproperties")> Public Property PrintProperties As New ReceiptDataPrintProperties
    <XmlElement("pickslip")> Public Property PickSlip As New ReceiptDataPickSlip
    <XmlElement("config")> Public Property ConfigTable As New ReceiptDataDictionary
    <XmlElement("options")> Public Property Options As New ReceiptDataDictionary

    Public Sub New()
        'Necessary for serialization
    End Sub

    ''' <summary>
    ''' Items are added in the order of lstItems. An item whose product code is not in the product
    ''' dictionary stops construction with an exception, so no slip is returned with only some of
    ''' its lines.
    ''' </summary>
    Public Sub New(scConnection As SqlClient.SqlConnection, psopPick As DbPcsPosShopifyOrderPick, lstItems As List(Of DbPcsPosShopifyOrderPickItem))

        ' A pick slip gets operator code 0 and no operator name; the third argument is "pickslip"
        ' where the safe drop docket passes "safedrop".
        PrintProperties = New ReceiptDataPrintProperties(0, String.Empty, "pickslip")
        ConfigTable = ReceiptProcessor.GetConfigDictionary(scConnection)
        PickSlip = New ReceiptDataPickSlip(psopPick)
        ' The product dictionary is read once before the loop rather than once per item.
        Dim dctProducts = Cache.ProductsByCode
        For Each psopiItem In lstItems

            ' The description and taxable flag come from the product entry, not from the pick
            ' item.
            If dctProducts.ContainsKey(psopiItem.ProductCode) Then
                Dim prodItem = dctProducts(psopiItem.ProductCode)
                PickSlip.Items.Add(New ReceiptDataPickItem(psopiItem, prodItem.Description, prodItem.Taxable))
            Else
                ' The first unknown code aborts the loop, with the code quoted in the message, for
                ' example: Product code "ABC" not found.
                Throw New ApplicationException("Product code """ & psopiItem.ProductCode & """ not found.")
            End If
        Next psopiItem
    End Sub

    ''' <summary>
    ''' Serialize Pick Slip receipt data.
    ''' </summary>
    Public Function Serialize() As XDocument Implements IReceiptDataSource.Serialize
        Dim xmlS As New XmlSerializer(GetType(PickSlipReceiptData))
        Dim xDoc = New XDocument(New XDeclaration("1.0", "utf-8", "yes")) ' Serialize directly into an XDocument.

        Using xWriter = xDoc.CreateWriter
            ' Mapping the empty prefix here stops XmlSerializer from adding its usual xsi and xsd
            ' namespace declarations, so docket is written without namespace attributes.
            Dim xNamespaces = New XmlSerializerNamespaces(New XmlQualifiedName() {New XmlQualifiedName(String.Empty, "urn:Abracadabra")}) ' AND get rid of ALL namespaces.
            ' Writing through the XDocument's own writer fills xDoc directly. The Using block
            ' disposes the writer before the return, which flushes all content into xDoc.
            xmlS.Serialize(xWriter, Me, xNamespaces)
        End Using

        Return xDoc
    End Function

    ''' <summary>
    ''' Holds the order header, the totals and the pick lines, which serialize as the pickslip
    ''' element with an items list of item elements.
    ''' </summary>
    <Serializable()>
    <XmlRoot("pickslip")>
    Public Class ReceiptDataPickSlip
        ''' <summary>
        ''' These defaults last only when the parameterless constructor is used, such as when
        ''' deserializing XML that lacks these elements. The pick constructor overwrites every one.
        ''' </summary>
        <XmlElement("created")> Public Property Created As Date = Date.Now.AddDays(-3)
        <XmlElement("orderno")> Public Property OrderNo As String = "#1011"
        <XmlElement("firstname")> Public Property FirstName As String = "John"
        <XmlElement("lastname")> Public Property LastName As String = "Doe"
        <XmlElement("company")> Public Property Company As String = "Awesomesauce Inc"
        <XmlElement("phone")> Public Property Phone As String = "+61 8 5550 0100"
        <XmlElement("email")> Public Property Email As String = "sales@shop.example"
        <XmlElement("ordernotes")> Public Property OrderNotes As String = "Please supply only your most awesome products."
        <XmlElement("subtotalinctax")> Public Property SubTotalIncTax As Decimal
        <XmlElement("subtotaltax")> Public Property SubTotalTax As Decimal
        <XmlElement("shippinginctax")> Public Property ShippingIncTax As Decimal = 10
        ''' <summary>
        ''' Initializers run in declaration order, so ShippingIncTax is already 10 here. With a tax
        ''' rate of 0.1 this gives 10 - 10 / 1.1 ≈ 0.9091, the tax part of a tax-inclusive amount.
        ''' </summary>
        <XmlElement("shippingtax")> Public Property ShippingTax As Decimal = ShippingIncTax - (ShippingIncTax / (1 + Config.TaxRate))
        <XmlElement("grandtotalinctax")> Public Property GrandTotalIncTax As Decimal
        <XmlElement("grandtotaltax")> Public Property GrandTotalTax As Decimal
        <XmlArray("items"), XmlArrayItem("item")> Public Property Items As New List(Of ReceiptDataPickItem)

        Public Sub New()
            'Necessary for serialization
        End Sub

        Public Sub New(psopPick As DbPcsPosShopifyOrderPick)
            Created = psopPick.OrderPickCreated
            OrderNo = psopPick.OrderPickShopifyOrderNo
            FirstName = psopPick.OrderPickShopifyFirstName
            LastName = psopPick.OrderPickShopifyLastName
            Company = psopPick.OrderPickShopifyCompany
            Phone = psopPick.OrderPickShopifyPhone
            Email = psopPick.OrderPickShopifyEmail
            OrderNotes = psopPick.OrderPickNotes
            ' Subtotals leave out shipping. An order total of 110.00 with shipping of 10.00 gives
            ' a subtotal of 100.00, and the tax subtotal is split the same way.
            SubTotalIncTax = psopPick.OrderPickTotalIncTax - psopPick.OrderPickShippingTotalIncTax
            SubTotalTax = psopPick.OrderPickTotalTax - psopPick.OrderPickShippingTotalTax
            ShippingIncTax = psopPick.OrderPickShippingTotalIncTax
            ShippingTax = psopPick.OrderPickShippingTotalTax
            ' Grand totals are the order totals as stored, shipping included.
            GrandTotalIncTax = psopPick.OrderPickTotalIncTax
            GrandTotalTax = psopPick.OrderPickTotalTax
        End Sub
    End Class

    <Serializable()>
    <XmlRoot("item")>
    Public Class ReceiptDataPickItem
        <XmlElement("productcode")> Public Property ProductCode As String
        <XmlElement("productname")> Public Property ProductName As String
        <XmlElement("weightbased")> Public Property WeightBased As Boolean
        <XmlElement("quantity")> Public Property Quantity As Integer
        <XmlElement("weight")> Public Property Weight As Decimal
        <XmlElement("notes")> Public Property Notes As String
        <XmlElement("taxable")> Public Property Taxable As Boolean
        <XmlElement("unitpriceinctax")> Public Property UnitPriceIncTax As Decimal
        <XmlElement("unitpricetax")> Public Property UnitPriceTax As Decimal
        <XmlElement("totalpriceinctax")> Public Property TotalPriceIncTax As Decimal
        <XmlElement("totalpricetax")> Public Property TotalPriceTax As Decimal

        Public Sub New()
            'Necessary for serialization
        End Sub

        Public Sub New(psopiItem As DbPcsPosShopifyOrderPickItem, strProductName As String, blnTaxable As Boolean)
            ProductCode = psopiItem.ProductCode
            ProductName = strProductName
            WeightBased = psopiItem.OrderPickItemWeightBased
            Quantity = psopiItem.OrderPickItemQuantity
            Weight = psopiItem.OrderPickItemWeight
            Notes = psopiItem.OrderPickItemNotes
            ' Taxable is the product's flag passed in by the caller, not a value from the pick
            ' item.
            Taxable = blnTaxable

            UnitPriceIncTax = psopiItem.OrderPickItemUnitPriceIncTax
            UnitPriceTax = psopiItem.OrderPickItemUnitPriceTax
            ' Weight-based lines multiply by weight as well: 12.50 × 0.4 × 2 = 10.00. Other lines
            ' ignore weight: 12.50 × 3 = 37.50.
            If psopiItem.OrderPickItemWeightBased Then
                TotalPriceIncTax = psopiItem.OrderPickItemUnitPriceIncTax * psopiItem.OrderPickItemWeight * psopiItem.OrderPickItemQuantity
                TotalPriceTax = psopiItem.OrderPickItemUnitPriceTax * psopiItem.OrderPickItemWeight * psopiItem.OrderPickItemQuantity
            Else
                TotalPriceIncTax = psopiItem.OrderPickItemUnitPriceIncTax * psopiItem.OrderPickItemQuantity
                TotalPriceTax = psopiItem.OrderPickItemUnitPriceTax * psopiItem.OrderPickItemQuantity
            End If
        End Sub
    End Class

End Class
