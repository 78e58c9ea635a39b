' Builds the data for a shift-end receipt from the database and turns it into an XML document. The
' full constructor loads, in order, the print properties for the printing operator, the shift
' info, per-payment float and count figures, computed shift totals, counted cash denominations,
' the config table and the receipt's options, all through the one connection it is given.
' ShiftEndReceiptDataShiftTotals does most of the work. It walks the shift's payment transactions
' to get takings and cash-out. It then walks every complete sale and its lines to get item counts,
' sales, refund, discount and surcharge totals, plus per-operator and per-discount-type
' breakdowns. Serialize writes the whole object graph with XmlSerializer, using the XmlElement and
' XmlArray names on each property as element names.
Imports System.Xml
Imports System.Xml.Linq
Imports System.Xml.Serialization

Imports Valtatia.POS.ReceiptEntities

''' <summary>
''' Serialized with docket as the root element. The parameterless constructor and the public
''' read-write properties are what XmlSerializer needs to create and fill instances; Serialize is
''' the IReceiptDataSource entry point that produces the XML.
''' </summary>
<Serializable()> _
<XmlRoot("docket")> _
Public Class ShiftEndReceiptData
    Implements IReceiptDataSource

#Region "Serialized Properties"

    ''' <summary>
    ''' Set only by the full constructor. After the parameterless constructor it stays Nothing, and
    ''' XmlSerializer then leaves the printproperties element out.
    ''' </summary>
    Private _PrintProperties As ReceiptDataPrintProperties
    <XmlElement("printproperties")> _
    Public Property PrintProperties As ReceiptDataPrintProperties
        Set(value As ReceiptDataPrintProperties)
            _PrintProperties = value
        End Set
        Get
            Return _PrintProperties
        End Get
    End Property

    Private _ShiftInfo As ReceiptDataShiftInfo
    <XmlElement("shiftinfo")> _
    Public Property ShiftInfo As ReceiptDataShiftInfo
        Set(value As ReceiptDataShiftInfo)
            _ShiftInfo = value
        End Set
        Get
            Return _ShiftInfo
        End Get
    End Property

    ''' <summary>
    ''' Starts as an empty list, so the full constructor can Add to it directly and an instance made
    ''' with the parameterless constructor still serializes an empty shiftpayments element.
    ''' </summary>
    Private _ShiftPayments As New List(Of ShiftEndReceiptDataPaymentItem)
    <XmlArray("shiftpayments")> _
    <XmlArrayItem("paymentitem")> _
    Public Property ShiftPayments As List(Of ShiftEndReceiptDataPaymentItem)
        Set(value As List(Of ShiftEndReceiptDataPaymentItem))
            _ShiftPayments = value
        End Set
        Get
            Return _ShiftPayments
        End Get
    End Property

    ''' <summary>
    ''' Filled by the ShiftEndReceiptDataShiftTotals constructor, which runs its own queries for the
    ''' shift.
    ''' </summary>
    Private _ShiftTotals As ShiftEndReceiptDataShiftTotals
    <XmlElement("shifttotals")> _
    Public Property ShiftTotals As ShiftEndReceiptDataShiftTotals
        Set(value As ShiftEndReceiptDataShiftTotals)
            _ShiftTotals = value
        End Set
        Get
            Return _ShiftTotals
        End Get
    End Property

    ''' <summary>
    ''' Holds only denominations that have a till count for the shift, in the order the denomination
    ''' table is loaded.
    ''' </summary>
    Private _CashDenominations As New List(Of ShiftEndReceiptCashDenominationEntry)
    <XmlArray("cashdenominations")> _
    <XmlArrayItem("denomination")> _
    Public Property CashDenominations As List(Of ShiftEndReceiptCashDenominationEntry)
        Set(value As List(Of ShiftEndReceiptCashDenominationEntry))
            _CashDenominations = value
        End Set
        Get
            Return _CashDenominations
        End Get
    End Property

    ''' <summary>
    ''' The full constructor replaces this empty dictionary rather than adding to it.
    ''' </summary>
    Private _ConfigTable As New ReceiptDataDictionary
    <XmlElement("config")> _
    Public Property ConfigTable As ReceiptDataDictionary
        Set(value As ReceiptDataDictionary)
            _ConfigTable = value
        End Set
        Get
            Return _ConfigTable
        End Get
    End Property

    ''' <summary>
    ''' Like ConfigTable, the full constructor replaces this wholesale; the options are looked up by
    ''' the receipt name passed in.
    ''' </summary>
    Private _Options As New ReceiptDataDictionary
    <XmlElement("options")> _
    Public Property Options As ReceiptDataDictionary
        Set(value As ReceiptDataDictionary)
            _Options = value
        End Set
        Get
            Return _Options
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Needed by XmlSerializer. It leaves PrintProperties, ShiftInfo and ShiftTotals as Nothing and
    ''' the lists and dictionaries empty.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Gathers every section for one shift. intOperatorCode is the operator printing the receipt,
    ''' strReceiptName selects which receipt options are loaded, and lngShiftID scopes the payments,
    ''' totals and cash counts. Nothing here catches exceptions, so any failing query aborts
    ''' construction.
    ''' </summary>
    Public Sub New(scConnection As SqlClient.SqlConnection, lngShiftID As Long, intOperatorCode As Integer, strReceiptName As String)
        Dim strOperatorName As String = Nothing, dicPayments As Dictionary(Of Long, String)

        ' A missing operator record and a null name both give an empty string, through the
        ' null-conditional and If. CShort throws OverflowException for a code outside the Short
        ' range.
        strOperatorName = If(DbPcsOperator.LoadByID(CShort(intOperatorCode), scConnection, Nothing)?.fldOperatorName, String.Empty)
        ' Payment ID to name map shared by all payment items. Each item indexes it directly, so a
        ' shift payment whose ID is absent here throws KeyNotFoundException.
        dicPayments = DbPcsPayment.GetPaymentsDictionary(True, scConnection, Nothing)

        Me.PrintProperties = New ReceiptDataPrintProperties(intOperatorCode, strOperatorName, "shiftend")
        Me.ShiftInfo = New ReceiptDataShiftInfo(scConnection, lngShiftID)

        ' One payment item per shift payment record, in load order.
        For Each sspSalesShiftPayments In DbPcsSalesShiftPayment.LoadBySalesShiftID(lngShiftID, scConnection, Nothing)
            Me.ShiftPayments.Add(New ShiftEndReceiptDataPaymentItem(sspSalesShiftPayments, dicPayments))
        Next sspSalesShiftPayments

        Me.ShiftTotals = New ShiftEndReceiptDataShiftTotals(scConnection, lngShiftID)

        ' Keyed by denomination ID so the counts can be matched against the denomination table
        ' below.
        Dim dicCashCount As New Dictionary(Of Long, DbPcsPosTillCount) ' Denomination ID, Count

        ' If the shift has more than one count for a denomination, the later one in load order
        ' overwrites the earlier, so one entry per denomination survives. Counts of 3 then 5 for
        ' the same note leave 5.
        For Each pctCount In DbPcsPosTillCount.LoadByShiftID(lngShiftID, scConnection, Nothing)
            If dicCashCount.ContainsKey(pctCount.DenominationID) Then
                dicCashCount(pctCount.DenominationID) = pctCount
            Else
                dicCashCount.Add(pctCount.DenominationID, pctCount)
            End If
        Next pctCount

        ' Walks the denomination table rather than the counts, so the output follows that table's
        ' order and takes each name from it. A count whose ID is not in the table is dropped, and
        ' a denomination with no count produces no entry.
        For Each pcrDenomination In DbPcsPosTillCountDenomination.LoadAll(scConnection, Nothing)
            If dicCashCount.ContainsKey(pcrDenomination.DenominationID) Then
                Dim pctCount As DbPcsPosTillCount
                pctCount = dicCashCount(pcrDenomination.DenominationID)

                ' A null TotalValue becomes 0 through GetValueOrDefault; Count is passed as
                ' stored.
                Me.CashDenominations.Add(New ShiftEndReceiptCashDenominationEntry(pcrDenomination.Name, pctCount.Count, pctCount.TotalValue.GetValueOrDefault()))
            End If
        Next pcrDenomination

        ' Replaces the empty dictionary created by the field initializer.
        Me.ConfigTable = ReceiptProcessor.GetConfigDictionary(scConnection)

        Me.Options = DbPcsPosReceiptOption.GetReceipDataDictionary(strReceiptName, scConnection, Nothing)

    End Sub

    ''' <summary>
    ''' Serializes this instance into a new XDocument through a writer created on that document.
    ''' Disposing the writer at End Using flushes it, so the document is returned only after that.
    ''' </summary>
    Public Function Serialize() As XDocument Implements IReceiptDataSource.Serialize
        Dim xdDocument As XDocument
        ' The serializer is built for ShiftEndReceiptData, so the nested types are named by the
        ' parent's XmlElement and XmlArrayItem attributes; their own XmlRoot attributes apply only
        ' when a type is serialized as the root.
        Dim xserXML As New XmlSerializer(GetType(ShiftEndReceiptData))

        ' The declaration set here stays on the XDocument, and the serializer writes the docket
        ' element into it through the writer.
        xdDocument = New XDocument(New XDeclaration("1.0", "utf-8", "yes"))
        Using wrtWriter As XmlWriter = xdDocument.CreateWriter
            ' Add blank namespace or you get all these unwanted namespaces in your XML
            Dim qualifiedNames As XmlQualifiedName() = _
                {New XmlQualifiedName(String.Empty, "urn:Abracadabra")}
            Dim xnsNameSpace As New XmlSerializerNamespaces(qualifiedNames)
            xserXML.Serialize(wrtWriter, Me, xnsNameSpace)
        End Using
        Return xdDocument
    End Function

#Region "Nested Types"

    ''' <summary>
    ''' One row per payment method for the shift: float in, counted amount, amount collected and
    ''' difference, all copied from the stored shift payment record.
    ''' </summary>
    <Serializable()> _
    <XmlRoot("paymentitem")> _
    Public Class ShiftEndReceiptDataPaymentItem

        Private _PaymentID As Long
        <XmlElement("paymentid")> _
        Public Property PaymentID As Long
            Set(value As Long)
                _PaymentID = value
            End Set
            Get
                Return _PaymentID
            End Get
        End Property

        Private _PaymentName As String
        <XmlElement("paymentname")> _
        Public Property PaymentName As String
            Set(value As String)
                _PaymentName = value
            End Set
            Get
                Return _PaymentName
            End Get
        End Property

        Private _FloatIn As Decimal
        <XmlElement("floatin")> _
        Public Property FloatIn As Decimal
            Set(value As Decimal)
                _FloatIn = value
            End Set
            Get
                Return _FloatIn
            End Get
        End Property

        Private _FloatOut As Decimal
        <XmlElement("floatout")> _
        Public Property FloatOut As Decimal
            Set(value As Decimal)
                _FloatOut = value
            End Set
            Get
                Return _FloatOut
            End Get
        End Property

        Private _AmountTaken As Decimal
        <XmlElement("amounttaken")> _
        Public Property AmountTaken As Decimal
            Set(value As Decimal)
                _AmountTaken = value
            End Set
            Get
                Return _AmountTaken
            End Get
        End Property

        Private _Difference As Decimal
        <XmlElement("difference")> _
        Public Property Difference As Decimal
            Set(value As Decimal)
                _Difference = value
            End Set
            Get
                Return _Difference
            End Get
        End Property

        ''' <summary>
        ''' Needed by XmlSerializer.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Copies values straight from the shift payment record; Difference is taken as stored, not
        ''' computed from the other three. The counted and collected amounts are read through .Value
        ''' with no default, unlike TotalValue in the denomination loop. The name lookup throws if
        ''' the payment ID is not in dicPaymentNames.
        ''' </summary>
        Public Sub New(sspSalesShiftPayments As DbPcsSalesShiftPayment, dicPaymentNames As Dictionary(Of Long, String))
            Me.PaymentID = sspSalesShiftPayments.fldPaymentID
            Me.PaymentName = dicPaymentNames(sspSalesShiftPayments.fldPaymentID)
            Me.FloatIn = sspSalesShiftPayments.fldSalesShiftPaymentAmount
            Me.FloatOut = sspSalesShiftPayments.fldSalesShiftCountedAmount.Value
            Me.AmountTaken = sspSalesShiftPayments.fldSalesShiftPaymentCollected.Value
            Me.Difference = sspSalesShiftPayments.fldSalesShiftPaymentDiffrence
        End Sub

    End Class

    ''' <summary>
    ''' Totals computed from the shift's transactions and sales rather than loaded. Inside
    ''' ShiftEndReceiptData it is written under the shifttotals name from the parent property.
    ''' </summary>
    <Serializable()> _
    <XmlRoot("paymentitem")> _
    Public Class ShiftEndReceiptDataShiftTotals

        Private _TotalSafeDrop As Decimal
        <XmlElement("totalsafedrop")> _
        Public Property TotalSafeDrop As Decimal
            Set(value As Decimal)
                _TotalSafeDrop = value
            End Set
            Get
                Return _TotalSafeDrop
            End Get
        End Property

        Private _TotalCashOut As Decimal
        <XmlElement("totalcashout")> _
        Public Property TotalCashOut As Decimal
            Set(value As Decimal)
                _TotalCashOut = value
            End Set
            Get
                Return _TotalCashOut
            End Get
        End Property

        Private _TotalCashAdjustment As Decimal
        <XmlElement("totalcashadjustment")> _
        Public Property TotalCashAdjustment As Decimal
            Set(value As Decimal)
                _TotalCashAdjustment = value
            End Set
            Get
                Return _TotalCashAdjustment
            End Get
        End Property

        Private _TotalTakings As Decimal
        <XmlElement("totaltakings")> _
        Public Property TotalTakings As Decimal
            Set(value As Decimal)
                _TotalTakings = value
            End Set
            Get
                Return _TotalTakings
            End Get
        End Property

        Private _TotalSaleCount As Integer
        <XmlElement("TotalSaleCount")> _
        Public Property TotalSaleCount As Integer
            Set(value As Integer)
                _TotalSaleCount = value
            End Set
            Get
                Return _TotalSaleCount
            End Get
        End Property

        Private _TotalItemCount As Integer
        <XmlElement("TotalItemCount")> _
        Public Property TotalItemCount As Integer
            Set(value As Integer)
                _TotalItemCount = value
            End Set
            Get
                Return _TotalItemCount
            End Get
        End Property

        Private _TotalItemSaleCount As Integer
        <XmlElement("TotalItemSaleCount")> _
        Public Property TotalItemSaleCount As Integer
            Set(value As Integer)
                _TotalItemSaleCount = value
            End Set
            Get
                Return _TotalItemSaleCount
            End Get
        End Property

        Private _TotalItemRefundCount As Integer
        <XmlElement("TotalItemRefundCount")> _
        Public Property TotalItemRefundCount As Integer
            Set(value As Integer)
                _TotalItemRefundCount = value
            End Set
            Get
                Return _TotalItemRefundCount
            End Get
        End Property

        Private _SalesTotalExTax As Decimal
        <XmlElement("SalesTotalExTax")> _
        Public Property SalesTotalExTax As Decimal
            Set(value As Decimal)
                _SalesTotalExTax = value
            End Set
            Get
                Return _SalesTotalExTax
            End Get
        End Property

        Private _SalesTotalIncTax As Decimal
        <XmlElement("SalesTotalIncTax")> _
        Public Property SalesTotalIncTax As Decimal
            Set(value As Decimal)
                _SalesTotalIncTax = value
            End Set
            Get
                Return _SalesTotalIncTax
            End Get
        End Property

        Private _SalesTotalTax As Decimal
        <XmlElement("SalesTotalTax")> _
        Public Property SalesTotalTax As Decimal
            Set(value As Decimal)
                _SalesTotalTax = value
            End Set
            Get
                Return _SalesTotalTax
            End Get
        End Property

        Private _RoundingTotal As Decimal
        <XmlElement("RoundingTotal")> _
        Public Property RoundingTotal As Decimal
            Set(value As Decimal)
                _RoundingTotal = value
            End Set
            Get
                Return _RoundingTotal
            End Get
        End Property

        Private _MarkdownTotalIncTax As Decimal
        <XmlElement("MarkdownTotalIncTax")> _
        Public Property MarkdownTotalIncTax As Decimal
            Set(value As Decimal)
                _MarkdownTotalIncTax = value
            End Set
            Get
                Return _MarkdownTotalIncTax
            End Get
        End Property

        Private _DiscountsTotalIncTax As Decimal
        <XmlElement("DiscountsTotalIncTax")> _
        Public Property DiscountsTotalIncTax As Decimal
            Set(value As Decimal)
                _DiscountsTotalIncTax = value
            End Set
            Get
                Return _DiscountsTotalIncTax
            End Get
        End Property

        Private _RefundsTotalIncTax As Decimal
        <XmlElement("RefundsTotalIncTax")> _
        Public Property RefundsTotalIncTax As Decimal
            Set(value As Decimal)
                _RefundsTotalIncTax = value
            End Set
            Get
                Return _RefundsTotalIncTax
            End Get
        End Property

        Private _SurchargesTotalIncTax As Decimal
        <XmlElement("SurchargesTotalIncTax")> _
        Public Property SurchargesTotalIncTax As Decimal
            Set(value As Decimal)
                _SurchargesTotalIncTax = value
            End Set
            Get
                Return _SurchargesTotalIncTax
            End Get
        End Property

        ''' <summary>
        ''' Read-only. The constructor fills this list in place at the end, and XmlSerializer adds
        ''' into the existing list rather than setting the property.
        ''' </summary>
        Private _OperatorBreakdown As New List(Of ShiftEndReceiptDataShiftTotalsOperatorBreakdownEntry)
        <XmlArray("OperatorBreakdown")> _
        <XmlArrayItem("Operator")> _
        Public ReadOnly Property OperatorBreakdown As List(Of ShiftEndReceiptDataShiftTotalsOperatorBreakdownEntry)
            Get
                Return _OperatorBreakdown
            End Get
        End Property

        ''' <summary>
        ''' Same pattern as OperatorBreakdown: one entry per discount type found on a complete sale.
        ''' </summary>
        Private _DiscountTypeBreakdown As New List(Of ShiftEndReceiptDataShiftTotalsDiscountTypeBreakdownEntry)
        <XmlArray("DiscountBreakdown")> _
        <XmlArrayItem("Discount")> _
        Public ReadOnly Property DiscountTypeBreakdown As List(Of ShiftEndReceiptDataShiftTotalsDiscountTypeBreakdownEntry)
            Get
                Return _DiscountTypeBreakdown
            End Get
        End Property

        ''' <summary>
        ''' For XmlSerializer; all totals are zero and both breakdowns are empty.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Works in two passes. The first runs over active payment methods and the shift's payment
        ''' transactions to get TotalTakings, RoundingTotal and TotalCashOut. The second runs over
        ''' complete sales and their lines to get the counts, sales, refunds, markdowns, discounts,
        ''' surcharges and breakdowns. Every money total is a sum of values rounded one at a time,
        ''' so it can differ by cents from rounding the raw sum once.
        ''' </summary>
        Public Sub New(scConnection As SqlClient.SqlConnection, lngShiftID As Long)
            ' Payment ID of the first active CASH payment. If there is none it stays empty, and no
            ' transaction is then five-cent rounded.
            Dim intInternalRoundID As Integer?

            ' Calculate TotalTakings and TotalCashOut
            Dim decCollectedPayments As Decimal = 0D, decTotalCashOut As Decimal = 0D

            Dim lstSales As List(Of Sale)

            Dim dicOperatorBreakdown As New Dictionary(Of Integer, ShiftEndReceiptDataShiftTotalsOperatorBreakdownEntry)
            Dim dicDiscountTypeBreakdown As New Dictionary(Of Long, ShiftEndReceiptDataShiftTotalsDiscountTypeBreakdownEntry)
            Dim dicOperatorNames As Dictionary(Of Integer, String) = DbPcsOperator.GetDictionary(scConnection, Nothing)
            ' IDs of active payments flagged for takings. Transactions of any other payment add
            ' nothing to TotalTakings.
            Dim lstTakingsPaymentIDs As New List(Of Integer)

            For Each plmPayment In DbPcsPayment.LoadAllActive(scConnection, Nothing)
                ' Only the first CASH match is kept, and the comparison ignores case, so cash or
                ' Cash also match.
                If Not intInternalRoundID.HasValue AndAlso plmPayment.fldPaymentProcess.Equals("CASH", StringComparison.OrdinalIgnoreCase) Then
                    intInternalRoundID = CInt(plmPayment.fldPaymentID)
                End If
                If plmPayment.fldPaymentIncludeInTakings Then
                    lstTakingsPaymentIDs.Add(CInt(plmPayment.fldPaymentID))
                End If
            Next plmPayment


            ' Every transaction of the shift is visited, whether or not its payment counts toward
            ' takings.
            For Each ptnTransaction In DbPcsPosPaymentsTransaction.LoadByShiftID(lngShiftID, scConnection, Nothing)
                If lstTakingsPaymentIDs.Contains(CInt(ptnTransaction.TransactionPaymentID)) Then
                    If intInternalRoundID.HasValue AndAlso ptnTransaction.TransactionPaymentID = intInternalRoundID.Value Then
                        ' Cash takings go through the five-cent helper and the rest through the
                        ' whole-cent helper. RoundingTotal gets the rounded amount minus the raw
                        ' amount: if the helper turns 10.03 into 10.05, takings rise by 10.05 and
                        ' RoundingTotal by 0.02.
                        decCollectedPayments += modHelpers.RoundMoneyToFiveCents(ptnTransaction.TransactionAmount)
                        Me.RoundingTotal += modHelpers.RoundMoneyToFiveCents(ptnTransaction.TransactionAmount) - ptnTransaction.TransactionAmount
                    Else
                        decCollectedPayments += modHelpers.RoundMoneyToWholeCents(ptnTransaction.TransactionAmount)
                    End If
                End If
                ' TransactionAmount2 is summed for every transaction without rounding, including
                ' transactions of payments outside the takings list.
                decTotalCashOut += ptnTransaction.TransactionAmount2
            Next

            ' Safe drops and cash adjustments come from their own shift total queries, not from
            ' the transaction loop.
            Me.TotalSafeDrop = DbPcsPosSafeDrop.GetShiftSafeDropTotal(lngShiftID, scConnection, Nothing)
            Me.TotalCashOut = decTotalCashOut
            Me.TotalCashAdjustment = DbPcsPosCashAdjustment.GetShiftCashAdjustmentTotal(lngShiftID, scConnection, Nothing)

            Me.TotalTakings = decCollectedPayments

            ' Sales that are not Complete are skipped below and touch no total or breakdown.
            lstSales = Sale.LoadShift(lngShiftID, scConnection, Nothing)

            For Each sleSale In lstSales
                If sleSale.Complete Then
                    Dim osbOperatorBreakdown As ShiftEndReceiptDataShiftTotalsOperatorBreakdownEntry, sdtDiscountBreakdown As ShiftEndReceiptDataShiftTotalsDiscountTypeBreakdownEntry

                    'Get Operator breakdown entry
                    If dicOperatorBreakdown.ContainsKey(sleSale.OperatorCode) Then
                        osbOperatorBreakdown = dicOperatorBreakdown(sleSale.OperatorCode)
                    Else
                        ' An operator code missing from the operator table still gets its own
                        ' entry, named Unknown, so its sales stay in the breakdown.
                        If dicOperatorNames.ContainsKey(sleSale.OperatorCode) Then
                            osbOperatorBreakdown = New ShiftEndReceiptDataShiftTotalsOperatorBreakdownEntry(sleSale.OperatorCode, dicOperatorNames(sleSale.OperatorCode))
                        Else
                            osbOperatorBreakdown = New ShiftEndReceiptDataShiftTotalsOperatorBreakdownEntry(sleSale.OperatorCode, "Unknown")
                        End If
                        dicOperatorBreakdown.Add(sleSale.OperatorCode, osbOperatorBreakdown)
                    End If

                    'Get discount entry
                    If sleSale.DiscountType IsNot Nothing Then
                        ' A sale without a discount type leaves sdtDiscountBreakdown as Nothing,
                        ' so only discounted sales create or update discount entries.
                        If dicDiscountTypeBreakdown.ContainsKey(sleSale.DiscountType.fldDiscountTypeID) Then
                            sdtDiscountBreakdown = dicDiscountTypeBreakdown(sleSale.DiscountType.fldDiscountTypeID)
                        Else
                            sdtDiscountBreakdown = New ShiftEndReceiptDataShiftTotalsDiscountTypeBreakdownEntry(CInt(sleSale.DiscountType.fldDiscountTypeID), sleSale.DiscountType.fldDiscountTypeDescription)
                            dicDiscountTypeBreakdown.Add(sleSale.DiscountType.fldDiscountTypeID, sdtDiscountBreakdown)
                        End If
                    Else
                        sdtDiscountBreakdown = Nothing
                    End If

                    ' Running sums for this sale of the line totals without and with the sale
                    ' discount. Their difference after the line loop is the discount the sale
                    ' gave.
                    Dim decSaleNoDiscountTotalsIncTax As Decimal = 0D, decSaleDiscountTotalsIncTax As Decimal = 0D

                    For Each sleLine In sleSale.SaleLines
                        ' Sale and refund lines both add their absolute quantity, so lines of
                        ' quantity 3 and -2 add 5 to TotalItemCount.
                        Me.TotalItemCount += Math.Abs(sleLine.Quantity)
                        ' Markdowns are subtracted, so positive markdown amounts make
                        ' MarkdownTotalIncTax negative. This happens for every line, whether
                        ' discountable or not and whether sale or refund.
                        Me.MarkdownTotalIncTax -= modHelpers.RoundMoneyToWholeCents(sleLine.Markdown)

                        ' Only discountable lines pass through the sale's ApplyDiscount.
                        ' Non-discountable lines use their totals unchanged, so both per-sale sums
                        ' rise equally and add nothing to the discount total.
                        If sleLine.IsDiscountable Then
                            ' Count discountable line
                            If sleLine.Quantity >= 0 Then
                                'Sale line
                                Me.TotalItemSaleCount += sleLine.Quantity
                                ' The absolute line total is discounted first and then rounded to
                                ' whole cents. Surcharge rows count in SalesTotalExTax and
                                ' SalesTotalIncTax as well as in SurchargesTotalIncTax.
                                Me.SalesTotalExTax += modHelpers.RoundMoneyToWholeCents(sleSale.ApplyDiscount(Math.Abs(sleLine.LineTotalExTax)))
                                Me.SalesTotalIncTax += modHelpers.RoundMoneyToWholeCents(sleSale.ApplyDiscount(Math.Abs(sleLine.LineTotalIncTax)))
                                If sleLine.IsSurchargeRow Then
                                    Me.SurchargesTotalIncTax += modHelpers.RoundMoneyToWholeCents(sleSale.ApplyDiscount(Math.Abs(sleLine.LineTotalIncTax)))
                                End If

                                'Update breakdown
                                osbOperatorBreakdown.SaleTotalsIncTax += modHelpers.RoundMoneyToWholeCents(sleSale.ApplyDiscount(Math.Abs(sleLine.LineTotalIncTax)))

                                ' For a 10.00 line that ApplyDiscount turns into 9.00, the
                                ' undiscounted sum gains 10.00 and the discounted sum 9.00, giving
                                ' the sale a difference of -1.00.
                                decSaleNoDiscountTotalsIncTax += modHelpers.RoundMoneyToWholeCents(Math.Abs(sleLine.LineTotalIncTax))
                                decSaleDiscountTotalsIncTax += modHelpers.RoundMoneyToWholeCents(sleSale.ApplyDiscount(Math.Abs(sleLine.LineTotalIncTax)))
                            Else
                                'Refund line
                                Me.TotalItemRefundCount -= sleLine.Quantity
                                ' Refund lines never reduce SalesTotalExTax or SalesTotalIncTax.
                                ' They go only to RefundsTotalIncTax, which becomes negative, and
                                ' surcharge refunds lower SurchargesTotalIncTax.
                                Me.RefundsTotalIncTax -= modHelpers.RoundMoneyToWholeCents(sleSale.ApplyDiscount(Math.Abs(sleLine.LineTotalIncTax)))
                                If sleLine.IsSurchargeRow Then
                                    Me.SurchargesTotalIncTax -= modHelpers.RoundMoneyToWholeCents(sleSale.ApplyDiscount(Math.Abs(sleLine.LineTotalIncTax)))
                                End If

                                ' The operator's SaleTotalsIncTax is a net figure, with refunds
                                ' taken off sales, unlike the shop-wide sales totals.
                                osbOperatorBreakdown.SaleTotalsIncTax -= modHelpers.RoundMoneyToWholeCents(sleSale.ApplyDiscount(Math.Abs(sleLine.LineTotalIncTax)))

                                ' Refund lines reverse both per-sale sums, so a discounted refund
                                ' pushes the sale's discount difference upward.
                                decSaleNoDiscountTotalsIncTax -= modHelpers.RoundMoneyToWholeCents(Math.Abs(sleLine.LineTotalIncTax))
                                decSaleDiscountTotalsIncTax -= modHelpers.RoundMoneyToWholeCents(sleSale.ApplyDiscount(Math.Abs(sleLine.LineTotalIncTax)))
                            End If
                        Else
                            'Count non discountable line
                            If sleLine.Quantity >= 0 Then
                                'Sale line
                                Me.TotalItemSaleCount += sleLine.Quantity
                                ' Same totals as for a discountable sale line, but without
                                ' ApplyDiscount.
                                Me.SalesTotalExTax += modHelpers.RoundMoneyToWholeCents(Math.Abs(sleLine.LineTotalExTax))
                                Me.SalesTotalIncTax += modHelpers.RoundMoneyToWholeCents(Math.Abs(sleLine.LineTotalIncTax))
                                If sleLine.IsSurchargeRow Then
                                    Me.SurchargesTotalIncTax += modHelpers.RoundMoneyToWholeCents(Math.Abs(sleLine.LineTotalIncTax))
                                End If

                                osbOperatorBreakdown.SaleTotalsIncTax += modHelpers.RoundMoneyToWholeCents(Math.Abs(sleLine.LineTotalIncTax))

                                decSaleNoDiscountTotalsIncTax += modHelpers.RoundMoneyToWholeCents(Math.Abs(sleLine.LineTotalIncTax))
                                ' Both sums get the same amount, so this line leaves the sale's
                                ' discount difference unchanged.
                                decSaleDiscountTotalsIncTax += modHelpers.RoundMoneyToWholeCents(Math.Abs(sleLine.LineTotalIncTax))
                            Else
                                'Refund line
                                Me.TotalItemRefundCount -= sleLine.Quantity
                                ' A line of quantity -1 and total -5.00 adds 1 to
                                ' TotalItemRefundCount and -5.00 to RefundsTotalIncTax, because
                                ' the absolute value is taken before subtracting.
                                Me.RefundsTotalIncTax -= modHelpers.RoundMoneyToWholeCents(Math.Abs(sleLine.LineTotalIncTax))
                                If sleLine.IsSurchargeRow Then
                                    Me.SurchargesTotalIncTax -= modHelpers.RoundMoneyToWholeCents(Math.Abs(sleLine.LineTotalIncTax))
                                End If

                                osbOperatorBreakdown.SaleTotalsIncTax -= modHelpers.RoundMoneyToWholeCents(Math.Abs(sleLine.LineTotalIncTax))

                                decSaleNoDiscountTotalsIncTax -= modHelpers.RoundMoneyToWholeCents(Math.Abs(sleLine.LineTotalIncTax))
                                decSaleDiscountTotalsIncTax -= modHelpers.RoundMoneyToWholeCents(Math.Abs(sleLine.LineTotalIncTax))
                            End If
                        End If
                    Next sleLine

                    'Update total number of sales
                    Me.TotalSaleCount += 1

                    'Update total discounts
                    Me.DiscountsTotalIncTax += decSaleDiscountTotalsIncTax - decSaleNoDiscountTotalsIncTax

                    'Update discount breakdown
                    If sdtDiscountBreakdown IsNot Nothing Then
                        ' A discount entry counts each complete sale of its type once. Its
                        ' DiscountDifferenceIncTax takes the sale's difference with the opposite
                        ' sign to DiscountsTotalIncTax: the -1.00 from the 10.00 to 9.00 example
                        ' adds -1.00 to DiscountsTotalIncTax and +1.00 to this entry.
                        sdtDiscountBreakdown.TotalSaleCount += 1
                        sdtDiscountBreakdown.DiscountDifferenceIncTax -= decSaleDiscountTotalsIncTax - decSaleNoDiscountTotalsIncTax
                    End If

                    ' Counted once per complete sale, including sales whose lines are all refunds
                    ' and sales with no lines.
                    osbOperatorBreakdown.TotalSaleCount += 1

                End If
            Next

            ' Derived only from sale lines, since refunds never enter SalesTotalIncTax or
            ' SalesTotalExTax. With 11.00 inc tax and 10.00 ex tax, the tax is 1.00.
            Me.SalesTotalTax = Me.SalesTotalIncTax - Me.SalesTotalExTax

            'Update Breakdown Reports
            Me.OperatorBreakdown.AddRange(dicOperatorBreakdown.Values)
            ' The entries added here are the same objects that were updated through the
            ' dictionaries during the loop, so they already hold their final counts and totals.
            Me.DiscountTypeBreakdown.AddRange(dicDiscountTypeBreakdown.Values)
        End Sub

#Region "Nested Types"
        ''' <summary>
        ''' Per-operator line of the breakdown, built from complete sales only. With no XmlElement
        ''' attributes, its members serialize under their property names.
        ''' </summary>
        <Serializable()> _
        <Xml.Serialization.XmlRoot("Operator")> _
        Public Class ShiftEndReceiptDataShiftTotalsOperatorBreakdownEntry

            Private _Code As Integer
            Public Property Code As Integer
                Set(value As Integer)
                    _Code = value
                End Set
                Get
                    Return Me._Code
                End Get
            End Property

            Private _Name As String
            Public Property Name As String
                Set(value As String)
                    _Name = value
                End Set
                Get
                    Return Me._Name
                End Get
            End Property

            Private _TotalSaleCount As Integer
            Public Property TotalSaleCount As Integer
                Set(value As Integer)
                    _TotalSaleCount = value
                End Set
                Get
                    Return Me._TotalSaleCount
                End Get
            End Property

            Private _SaleTotalsIncTax As Decimal
            Public Property SaleTotalsIncTax As Decimal
                Set(value As Decimal)
                    _SaleTotalsIncTax = value
                End Set
                Get
                    Return Me._SaleTotalsIncTax
                End Get
            End Property

            Public Sub New()
            End Sub

            ''' <summary>
            ''' TotalSaleCount and SaleTotalsIncTax start at zero and are raised by the
            ''' ShiftEndReceiptDataShiftTotals constructor.
            ''' </summary>
            Public Sub New(intCode As Integer, strName As String)
                Me.Code = intCode
                Me.Name = strName
            End Sub

        End Class

        ''' <summary>
        ''' Per-discount-type line of the breakdown. ID arrives through CInt, which throws
        ''' OverflowException for a discount type ID outside the Integer range.
        ''' </summary>
        <Serializable()> _
        <XmlRoot("Discount")> _
        Public Class ShiftEndReceiptDataShiftTotalsDiscountTypeBreakdownEntry

            Private _ID As Integer
            Public Property ID As Integer
                Set(value As Integer)
                    _ID = value
                End Set
                Get
                    Return Me._ID
                End Get
            End Property

            Private _Name As String
            Public Property Name As String
                Set(value As String)
                    _Name = value
                End Set
                Get
                    Return Me._Name
                End Get
            End Property

            Private _TotalSaleCount As Integer
            Public Property TotalSaleCount As Integer
                Set(value As Integer)
                    _TotalSaleCount = value
                End Set
                Get
                    Return Me._TotalSaleCount
                End Get
            End Property

            Private _DiscountDifferenceIncTax As Decimal
            Public Property DiscountDifferenceIncTax As Decimal
                Set(value As Decimal)
                    _DiscountDifferenceIncTax = value
                End Set
                Get
                    Return Me._DiscountDifferenceIncTax
                End Get
            End Property

            Public Sub New()
            End Sub

            ''' <summary>
            ''' TotalSaleCount and DiscountDifferenceIncTax start at zero and are built up sale by
            ''' sale.
            ''' </summary>
            Public Sub New(intID As Integer, strName As String)
                Me.ID = intID
                Me.Name = strName
            End Sub

        End Class
#End Region

    End Class

    ''' <summary>
    ''' One counted denomination: its name, the count and the total value counted.
    ''' </summary>
    <Serializable()> _
    <XmlRoot("denomination")> _
    Public Class ShiftEndReceiptCashDenominationEntry

        Private _Name As String
        <XmlElement("name")> _
        Public Property Name As String
            Set(value As String)
                _Name = value
            End Set
            Get
                Return _Name
            End Get
        End Property

        Private _Count As Integer
        <XmlElement("count")> _
        Public Property Count As Integer
            Set(value As Integer)
                _Count = value
            End Set
            Get
                Return _Count
            End Get
        End Property

        Private _Total As Decimal
        <XmlElement("total")> _
        Public Property Total As Decimal
            Set(value As Decimal)
                _Total = value
            End Set
            Get
                Return _Total
            End Get
        End Property

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The parent constructor passes a TotalValue that has already defaulted a null to zero; no
        ''' check ties Total to Count.
        ''' </summary>
        Public Sub New(strName As String, intCount As Integer, decTotal As Decimal)
            Me.Name = strName
            Me.Count = intCount
            Me.Total = decTotal
        End Sub

    End Class

#End Region

End Class
