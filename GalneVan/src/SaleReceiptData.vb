' Builds a printable snapshot of one sale from the database and turns it into an XML document for
' a receipt. The constructor chain first resolves the receipt options and the config dictionary.
' The main constructor then loads the operator name, the payment names, the sale lines, the
' totals, the payments, the payment transactions and the loyalty card logs for the sale ID, and
' copies each into a nested XML-serializable class. Gift cards and loyalty cards are sorted after
' loading, so their XML order follows each class's CompareTo. Serialize writes the whole object
' graph into an XDocument; each class keeps a public parameterless constructor because
' XmlSerializer needs one.
Imports System.Runtime.CompilerServices
Imports System.Xml.Serialization
Imports System.Data.SqlClient

<Serializable, XmlRoot("docket")>
Public Class SaleReceiptData
    Implements IReceiptDataSource
    

    <XmlElement("printproperties")>
    Public Property PrintProperties As ReceiptDataPrintProperties
    <XmlElement("saleproperties")>
    Public Property SaleProperties As ReceiptDataSaleProperties

    ''' <summary>
    ''' The list starts empty rather than Nothing, so a sale with no lines still writes an empty
    ''' saleitems element instead of leaving it out.
    ''' </summary>
    <XmlArray("saleitems"), XmlArrayItem("item")>
    Public Property SaleItems As New List(Of SaleReceiptDataSaleItem)
    <XmlElement("saletotal")>
    Public Property SaleTotals As SaleReceiptDataSaleTotals
    <XmlArray("payments"), XmlArrayItem("payment")>
    Public Property Payments As New List(Of SaleReceiptDataPayment)
    <XmlArray("loyaltycards"), XmlArrayItem("loyaltycard")>
    Public Property LoyaltyCards As New List(Of SaleReceiptDataLoyaltyCard)
    <XmlArray("GiftCards"), XmlArrayItem("GiftCard")>
    Public Property GiftCards As New List(Of SaleReceiptDataGiftCard)
    ''' <summary>
    ''' Holds the receipt text of each payment transaction that has any; the entries are written in
    ''' the order the transactions were loaded.
    ''' </summary>
    <XmlArray("receipts"), XmlArrayItem("receipt")>
    Public Property Receipts As New List(Of String)

    ''' <summary>
    ''' The main constructor replaces both dictionaries outright, so these initial values only
    ''' matter for the parameterless constructor.
    ''' </summary>
    <XmlElement("config")>
    Public Property ConfigTable As New ReceiptDataDictionary
    <XmlElement("options")>
    Public Property Options As New ReceiptDataDictionary


    Public Sub New()

    End Sub
    ''' <summary>
    ''' Looks up the options of the named receipt, then delegates, which in turn loads the config
    ''' dictionary from the same connection.
    ''' </summary>
    Public Sub New(scConnection As SqlConnection, sSale As Sale,
                   strReceiptName As String,
                   blnHasGiftCardPayment As Boolean,
                   decGiftCardValueRemaining As Decimal)
        Me.New(scConnection, sSale, DbPcsPosReceiptOption.LoadByReceiptName(strReceiptName, scConnection, Nothing), blnHasGiftCardPayment, decGiftCardValueRemaining)
    End Sub
    Public Sub New(scConnection As SqlConnection, sSale As Sale,
                   lstReceiptOptions As List(Of DbPcsPosReceiptOption),
                   blnHasGiftCardPayment As Boolean,
                   decGiftCardValueRemaining As Decimal)
        Me.New(scConnection, sSale, lstReceiptOptions, ReceiptProcessor.GetConfigDictionary(scConnection), blnHasGiftCardPayment, decGiftCardValueRemaining)
    End Sub
    ''' <summary>
    ''' Main constructor. Each section is loaded with its own query on the connection, so the
    ''' connection must be open and usable for every call made here.
    ''' </summary>
    Public Sub New(scConnection As SqlConnection, sSale As Sale,
                   lstReceiptOptions As List(Of DbPcsPosReceiptOption),
                   rddConfigTagle As ReceiptDataDictionary,
                   blnHasGiftCardPayment As Boolean,
                   decGiftCardValueRemaining As Decimal
                   )
        Dim slLine As SaleLine
        Dim spSalesPayment As DbPcsSalePayment
        Dim pptTransaction As DbPcsPosPaymentsTransaction
        Dim plcLogCard As PosLoyaltyCard
        Dim gcGiftCard As GiftCard

        ' A missing operator gives an empty name through the null-conditional, but the CShort
        ' conversion of the operator code must succeed, or the constructor throws before anything
        ' is built.
        Dim strOperatorName As String = If(DbPcsOperator.LoadByID(CShort(sSale.OperatorCode), scConnection, Nothing)?.fldOperatorName, String.Empty)
        ' Maps payment ID to payment name. SaleReceiptDataPayment indexes it directly, so every
        ' payment ID on the sale must be a key here.
        Dim dicPaymentNames As Dictionary(Of Long, String) = DbPcsPayment.GetPaymentsDictionary(True, scConnection, Nothing)

        Me.PrintProperties = New ReceiptDataPrintProperties(sSale.OperatorCode, strOperatorName, "receipt")
        Me.SaleProperties = New ReceiptDataSaleProperties(scConnection, sSale, strOperatorName, blnHasGiftCardPayment, decGiftCardValueRemaining)

        For Each slLine In sSale.SaleLines
            Me.SaleItems.Add(New SaleReceiptDataSaleItem(scConnection, slLine))
        Next

        Me.SaleTotals = New SaleReceiptDataSaleTotals(scConnection, sSale)

        For Each spSalesPayment In DbPcsSalePayment.LoadAllBySaleID(sSale.SaleID, scConnection, Nothing)
            ' Payments of exactly zero are skipped; negative amounts, such as refunds, are kept.
            If spSalesPayment.fldPaymentAmount <> 0 Then Me.Payments.Add(New SaleReceiptDataPayment(spSalesPayment, dicPaymentNames))
        Next

        For Each pptTransaction In DbPcsPosPaymentsTransaction.LoadBySaleID(sSale.SaleID, scConnection, Nothing)
            If Not String.IsNullOrEmpty(pptTransaction.TransactonReceipt) AndAlso Not String.IsNullOrEmpty(pptTransaction.TransactonReceipt) Then
                Me.Receipts.Add(pptTransaction.TransactonReceipt)
            End If

            If Not String.IsNullOrEmpty(pptTransaction.TransactionGiftCardCode) Then
                ' The lookup result may be Nothing; SaleReceiptDataGiftCard then falls back to the
                ' transaction's gift card code.
                gcGiftCard = GiftCard.LoadCode(pptTransaction.TransactionGiftCardCode)
                Me.GiftCards.Add(New SaleReceiptDataGiftCard(pptTransaction, gcGiftCard))
            End If
        Next
        ' Orders the cards by code through SaleReceiptDataGiftCard.CompareTo.
        Me.GiftCards.Sort()

        For Each plclLog As PosLoyaltyCardLog In PosLoyaltyCardLog.LoadBySaleID(sSale.SaleID, scConnection, Nothing)
            plcLogCard = PosLoyaltyCard.LoadByID(plclLog.CardID, scConnection, Nothing)
            ' Log entries whose card can no longer be loaded are dropped, so the list can be
            ' shorter than the log.
            If plcLogCard IsNot Nothing Then Me.LoyaltyCards.Add(New SaleReceiptDataLoyaltyCard(plclLog, plcLogCard))
        Next
        ' Ascending by points earned; on ties, by points redeemed in descending order (see
        ' CompareTo below).
        Me.LoyaltyCards.Sort()

        ' Stored by reference, so the caller's dictionary and this object share one instance.
        Me.ConfigTable = rddConfigTagle
        Me.Options = GetOptionsDictionary(lstReceiptOptions)
    End Sub

    ''' <summary>
    ''' The document gets its declaration first. The serializer then writes the root element through
    ''' a writer that builds nodes directly into that document.
    ''' </summary>
    Public Function Serialize() As System.Xml.Linq.XDocument Implements IReceiptDataSource.Serialize
        Dim xsSerializer As New XmlSerializer(GetType(SaleReceiptData))
        Dim xmlDocument As New System.Xml.Linq.XDocument(
            New System.Xml.Linq.XDeclaration("1.0", "utf-8", "yes")
            )

        Using xmlWriter As System.Xml.XmlWriter = xmlDocument.CreateWriter()
            ' Passing an explicit namespace set stops XmlSerializer from adding its default xsi
            ' and xsd declarations to the root element.
            Dim xsnNamespaces As New System.Xml.Serialization.XmlSerializerNamespaces(
                New System.Xml.XmlQualifiedName() {New System.Xml.XmlQualifiedName(String.Empty, "urn:Abracadabra")}
                )
            xsSerializer.Serialize(xmlWriter, Me, xsnNamespaces)
        End Using

        ' Returned only after the Using block, because disposing the writer is what flushes the
        ' written nodes into the document.
        Return xmlDocument
    End Function

    ''' <summary>
    ''' Turns each Boolean option into "1" or "0" under its option name. If two options share a
    ''' name, the later one overwrites the earlier one; an empty list gives an empty dictionary.
    ''' </summary>
    Private Function GetOptionsDictionary(lstReceiptOptions As List(Of DbPcsPosReceiptOption)) As ReceiptDataDictionary
        Dim dicOptions As New ReceiptDataDictionary

        For Each roOption As DbPcsPosReceiptOption In lstReceiptOptions
            dicOptions(roOption.ReceiptOptionName) = If(roOption.ReceiptOptionValue, "1", "0")
        Next

        Return dicOptions
    End Function

    <Serializable, XmlRoot("item")>
    Public Class SaleReceiptDataSaleItem

        <XmlElement("barcode")>
        Public Property Barcode As String
        <XmlElement("code")>
        Public Property Code As String
        <XmlElement("description")>
        Public Property Description As String
        <XmlElement("quantity")>
        Public Property Quantity As Decimal
        <XmlElement("weight")>
        Public Property Weight As Decimal
        <XmlElement("productWeightBased")>
        Public Property ProductWeightBased As Boolean
        <XmlElement("productManualWeight")>
        Public Property ProductManualWeight As Boolean
        <XmlElement("productAdjustedPrice")>
        Public Property ProductAdjustedPrice As Boolean
        <XmlElement("isWeightCalculated")>
        Public Property IsWeightCalculated As Boolean
        <XmlElement("priceUnitIncTax")>
        Public Property PriceUnitIncTax As Decimal
        <XmlElement("priceItemIncTax")>
        Public Property PriceItemIncTax As Decimal
        <XmlElement("totalExTax")>
        Public Property TotalExTax As Decimal
        <XmlElement("totalIncTax")>
        Public Property TotalIncTax As Decimal
        <XmlElement("tax")>
        Public Property Tax As Decimal
        <XmlElement("notes")>
        Public Property Notes As String

        <XmlArray("subitems"), XmlArrayItem("item")>
        Public Property SubItems As New List(Of SaleReceiptDataSaleItem)

        Public Sub New()

        End Sub
        ''' <summary>
        ''' Copies one sale line and, recursively, its sub-lines. Only the three line totals pass
        ''' through the whole-cent rounding helper; the unit and item prices are copied as they are.
        ''' </summary>
        Public Sub New(scConnection As SqlConnection, slLine As SaleLine)
            Dim slSubSaleLine As SaleLine

            Me.Barcode = slLine.Barcode
            Me.Code = slLine.ProductCode
            Me.Description = slLine.Description
            Me.Quantity = CDec(slLine.Quantity)
            Me.Weight = slLine.Weight
            Me.ProductWeightBased = slLine.WeightBased
            Me.ProductManualWeight = slLine.ManualWeight
            Me.ProductAdjustedPrice = slLine.ManualPrice
            Me.IsWeightCalculated = slLine.IsWeightCalculated
            Me.PriceUnitIncTax = slLine.PricePerUnitIncTax
            Me.PriceItemIncTax = slLine.PricePerItemIncTax
            Me.TotalExTax = modHelpers.RoundMoneyToWholeCents(slLine.LineTotalExTax)
            Me.TotalIncTax = modHelpers.RoundMoneyToWholeCents(slLine.LineTotalIncTax)
            Me.Tax = modHelpers.RoundMoneyToWholeCents(slLine.LineTotalTax)
            Me.Notes = slLine.Notes

            ' The list is only replaced when the source line has sub-items. Otherwise the
            ' initializer's empty list stays, so subitems is written empty rather than left out.
            If slLine.SubItems IsNot Nothing AndAlso slLine.SubItems.Count > 0 Then
                Me.SubItems = New List(Of SaleReceiptDataSaleItem)
                For Each slSubSaleLine In slLine.SubItems
                    Me.SubItems.Add(New SaleReceiptDataSaleItem(scConnection, slSubSaleLine))
                Next
            End If
        End Sub

    End Class
    <Serializable, XmlRoot("saletotal")>
    Public Class SaleReceiptDataSaleTotals

        <XmlElement("subtotal")>
        Public Property Subtotal As Decimal
        <XmlElement("discount")>
        Public Property Discount As Decimal
        <XmlElement("markdown")>
        Public Property Markdown As Decimal
        <XmlElement("total")>
        Public Property Total As Decimal
        <XmlElement("tax")>
        Public Property Tax As Decimal
        <XmlElement("paid")>
        Public Property Paid As Decimal
        <XmlElement("change")>
        Public Property Change As Decimal
        <XmlElement("cashout")>
        Public Property CashOut As Decimal

        Public Sub New()

        End Sub
        ''' <summary>
        ''' Subtotal takes the sale's TotalIncTax and Total takes GrandTotalIncTax, so any discount
        ''' or markdown applied between the two shows as their difference.
        ''' </summary>
        Public Sub New(scConnection As SqlConnection, sSale As Sale)
            Me.Subtotal = sSale.TotalIncTax
            Me.Discount = sSale.Discount
            Me.Markdown = sSale.Markdown
            Me.Total = sSale.GrandTotalIncTax
            Me.Tax = sSale.GrandTotalTax
            Me.Paid = sSale.MoneyReceived
            ' The difference is taken before rounding: paying 50.00 against a total of 42.37 gives
            ' 7.63, which the helper then rounds to a five-cent step. If less was received than
            ' the total, the result is negative.
            Me.Change = modHelpers.RoundMoneyToFiveCents(sSale.MoneyReceived - sSale.GrandTotalIncTax)
            Me.CashOut = DbPcsPosPaymentsTransaction.GetSaleTotal2(sSale.SaleID, scConnection, Nothing)
        End Sub
    End Class
    <Serializable, XmlRoot("payment")>
    Public Class SaleReceiptDataPayment

        <XmlElement("id")>
        Public Property ID As Long
        <XmlElement("type")>
        Public Property Type As String
        <XmlElement("amount")>
        Public Property Amount As Decimal

        Public Sub New()

        End Sub
        Public Sub New(spSalesPayment As DbPcsSalePayment, dicPaymentNames As Dictionary(Of Long, String))
            Me.ID = spSalesPayment.fldPaymentID
            ' Throws KeyNotFoundException if the payment ID is missing from the names dictionary.
            Me.Type = dicPaymentNames(spSalesPayment.fldPaymentID)
            Me.Amount = spSalesPayment.fldPaymentAmount
        End Sub
    End Class
    <Serializable, XmlRoot("loyaltycard")>
    Public Class SaleReceiptDataLoyaltyCard
        Implements IComparable(Of SaleReceiptDataLoyaltyCard)

        <XmlElement("cardnumber")>
        Public Property CardNumber As String
        <XmlElement("pointsearned")>
        Public Property PointsEarned As Long
        <XmlElement("pointsredeemed")>
        Public Property PointsRedeemed As Long
        <XmlElement("currentbalance")>
        Public Property CurrentBalance As Long

        Public Sub New()

        End Sub
        Public Sub New(plclLog As PosLoyaltyCardLog, plcCard As PosLoyaltyCard)
            Me.CardNumber = plcCard.CardNumber
            ' Null point counts in the log become 0.
            Me.PointsEarned = plclLog.CardLogPointsEarned.GetValueOrDefault()
            Me.PointsRedeemed = plclLog.CardLogPointsRedeemed.GetValueOrDefault()
            Me.CurrentBalance = plcCard.CardBalance
        End Sub

        ''' <summary>
        ''' Ascending by points earned; ties are broken by the negated redeemed comparison. For
        ''' example, two cards both earned 10 and redeemed 5 and 2: the comparison gives -(1) = -1,
        ''' so the card that redeemed 5 comes first.
        ''' </summary>
        Public Function CompareTo(other As SaleReceiptDataLoyaltyCard) As Integer Implements IComparable(Of SaleReceiptDataLoyaltyCard).CompareTo
            Dim intCompare as Integer = Me.PointsEarned.CompareTo(other.PointsEarned)
            If intCompare = 0 Then intCompare = -Me.PointsRedeemed.CompareTo(other.PointsRedeemed)
            Return intCompare
        End Function
    End Class
    <Serializable, XmlRoot("GiftCard")>
    Public Class SaleReceiptDataGiftCard
        Implements IComparable(Of SaleReceiptDataGiftCard)

        <XmlElement("Code")>
        Public Property Code As String
        <XmlElement("Amount")>
        Public Property Amount As Decimal
        <XmlElement("CurrentValue")>
        Public Property CurrentValue As Decimal?
        <XmlElement("Expiry")>
        Public Property Expiry As Date?

        Public Sub New()

        End Sub
        Public Sub New(pptTransaction As DbPcsPosPaymentsTransaction,
                       gcGiftCard As GiftCard)
            ' When no gift card was found, the code comes from the transaction, while CurrentValue
            ' and Expiry stay Nothing and are left out of the XML.
            Me.Code = If(gcGiftCard?.Code, pptTransaction.TransactionGiftCardCode)
            Me.Amount = pptTransaction.TransactionAmount
            Me.CurrentValue = gcGiftCard?.CurrentValue
            Me.Expiry = gcGiftCard?.Expiry
        End Sub

        ''' <summary>
        ''' String.Compare here is culture-sensitive and case-sensitive, and a Nothing code sorts
        ''' before any other code.
        ''' </summary>
        Public Function CompareTo(other As SaleReceiptDataGiftCard) As Integer Implements IComparable(Of SaleReceiptDataGiftCard).CompareTo
            Return String.Compare(Me.Code, other.Code)
        End Function
    End Class

End Class
