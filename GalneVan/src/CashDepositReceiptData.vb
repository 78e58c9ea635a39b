' Gathers the data for a shift-end cash deposit receipt from the database and serializes it to an
' XML docket through IReceiptDataSource.Serialize. The loading constructor fills every section in
' one pass over a single open SqlConnection: print properties, shift info, the cash payment
' totals, the denomination counts, config and receipt options. The two nested classes each load
' their part with a shared Load function. Their parameterless constructors and public read/write
' properties are what XmlSerializer uses to write the object graph, and to read it back.
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.Serialization

<Serializable()>
<XmlRoot("docket")>
Public Class CashDepositReceiptData
    Implements IReceiptDataSource

    ''' <summary>
    ''' Required by XmlSerializer, which builds the object through this constructor and then sets
    ''' its properties.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(scConnection As SqlConnection,
                   lngShiftID As Long,
                   intOperatorCode As Integer,
                   strReceiptName As String)
        ' CShort throws OverflowException if the operator code is outside the Short range. An
        ' operator that is not found gives an empty name, not an error.
        Dim pOperator As DbPcsOperator = DbPcsOperator.LoadByID(CShort(intOperatorCode), scConnection, Nothing)
        Dim strOperatorName As String = If(pOperator?.fldOperatorName, String.Empty)

        PrintProperties = New ReceiptDataPrintProperties(intOperatorCode, strOperatorName, "shiftend")
        ShiftInfo = New ReceiptDataShiftInfo(scConnection, lngShiftID)
        ' Throws ApplicationException if there is no cash payment type or no cash record for the
        ' shift, so the whole receipt fails to build.
        CashDeposit = ReceiptDataCashDeposit.Load(scConnection, lngShiftID)
        Denominations = ReceiptDataDenomination.Load(scConnection, lngShiftID)
        ConfigTable = ReceiptProcessor.GetConfigDictionary(scConnection)
        Options = DbPcsPosReceiptOption.GetReceipDataDictionary(strReceiptName, scConnection, Nothing)
    End Sub

    <XmlElement("printproperties")>
    Public Property PrintProperties() As ReceiptDataPrintProperties

    <XmlElement("shiftinfo")>
    Public Property ShiftInfo() As ReceiptDataShiftInfo

    <XmlElement("cashdeposit")>
    Public Property CashDeposit() As ReceiptDataCashDeposit

    <XmlArray("denominations")>
    <XmlArrayItem("denomination")>
    Public Property Denominations() As List(Of ReceiptDataDenomination) = New List(Of ReceiptDataDenomination)

    <XmlElement("config")>
    Public Property ConfigTable() As ReceiptDataDictionary = New ReceiptDataDictionary

    <XmlElement("options")>
    Public Property Options() As ReceiptDataDictionary = New ReceiptDataDictionary

    <Serializable()>
    <XmlRoot("cashdeposit")>
    Public Class ReceiptDataCashDeposit

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Both counted and collected amounts are nullable; reading .Value on an empty one throws
        ''' InvalidOperationException, so the record must be complete.
        ''' </summary>
        Public Sub New(sspSalesShiftPayment As DbPcsSalesShiftPayment)
            FloatIn = sspSalesShiftPayment.fldSalesShiftPaymentAmount
            FloatOut = sspSalesShiftPayment.fldSalesShiftCountedAmount.Value
            AmountTaken = sspSalesShiftPayment.fldSalesShiftPaymentCollected.Value
            Difference = sspSalesShiftPayment.fldSalesShiftPaymentDiffrence
        End Sub

        Public Shared Function Load(scConnection As SqlConnection,
                                   lngShiftID As Long) As ReceiptDataCashDeposit
            ' first, find out the cash ID
            Dim lngCashID As Long = -1

            ' The loop does not stop at the first match, so if several active payments have
            ' process CASH, the last one returned sets the ID. -1 stays as the sentinel when none
            ' match.
            For Each pPayment As DbPcsPayment In DbPcsPayment.LoadAllActive(scConnection, Nothing)
                If pPayment.fldPaymentProcess.ToUpper = "CASH" Then
                    lngCashID = pPayment.fldPaymentID
                End If
            Next

            If lngCashID = -1 Then
                Throw New ApplicationException("Cash payment type not found in database.")
            End If

            ' finally, load the payment node
            Dim pShiftPayment As DbPcsSalesShiftPayment = DbPcsSalesShiftPayment.LoadByID(lngShiftID, lngCashID, scConnection, Nothing)


            If pShiftPayment Is Nothing Then
                Throw New ApplicationException("Cash payment record is missing for this shift.")
            End If

            Return New ReceiptDataCashDeposit(pShiftPayment)

        End Function


        <XmlElement("floatin")>
        Public Property FloatIn As Decimal

        <XmlElement("floatout")>
        Public Property FloatOut As Decimal

        <XmlElement("amounttaken")>
        Public Property AmountTaken As Decimal

        <XmlElement("difference")>
        Public Property Difference As Decimal

    End Class

    <Serializable()>
    <XmlRoot("denomination")>
    Public Class ReceiptDataDenomination
        ' used to display denomination groups (buckets)

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Returns one entry per denomination definition, in SortIndex order, whether or not it was
        ''' counted in this shift.
        ''' </summary>
        Public Shared Function Load(scConnection As SqlConnection, lngShiftID As Long)
            Dim lstDenominations As New List(Of ReceiptDataDenomination)

            ' first, load the definitions
            Dim strSQL As String = String.Concat("SELECT ptcd.[Name], ptcd.[Value], ptc.[Value], ptc.[Count], ptc.[TotalValue] ",
                                                 "FROM [PosTillCountDenominations] ptcd ",
                                                 "LEFT JOIN (SELECT [DenominationID], [Value], [Count], [TotalValue] ",
                                                 "FROM [PosTillCounts] ",
                                                 "WHERE [fldSalesShiftID] = @fldSalesShiftID) ptc ",
                                                 "ON ptc.[DenominationID] = ptcd.[DenominationID] ",
                                                 "ORDER BY ptcd.[SortIndex] ASC")

            Using scCommand As New SqlCommand(strSQL, scConnection)
                scCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngShiftID

                Using drReader As SqlDataReader = scCommand.ExecuteReader
                    Try
                        While drReader.Read
                            Dim rdiNew As New ReceiptDataDenomination
                            rdiNew.Name = drReader(0)
                            ' Column 2 (counted value) wins over column 1 (defined value) when
                            ' present. For example, a definition with value 5 and no count row
                            ' gives Value 5, Count 0, Total 0.
                            rdiNew.Value = If(drReader.IsDBNull(2), drReader(1), drReader(2))
                            rdiNew.Count = If(drReader.IsDBNull(3), 0, drReader(3))
                            rdiNew.Total = If(drReader.IsDBNull(4), 0D, drReader(4))

                            lstDenominations.Add(rdiNew)
                        End While
                    Finally
                        drReader.Close()
                    End Try
                End Using
            End Using

            Return lstDenominations
        End Function


        <XmlElement("name")>
        Public Property Name As String

        <XmlElement("value")>
        Public Property Value As Decimal

        <XmlElement("count")>
        Public Property Count As Integer

        <XmlElement("total")>
        Public Property Total As Decimal

    End Class

    ''' <summary>
    ''' The namespace list replaces the serializer's default namespace declarations in the output.
    ''' </summary>
    Public Function Serialize() As XDocument Implements IReceiptDataSource.Serialize
        Dim xmlSerializer As New XmlSerializer(GetType(CashDepositReceiptData))
        Dim xmlDocument As New XDocument(New XDeclaration("1.0", "utf-8", "yes"))

        ' The writer must be disposed before the document is returned, because disposing it
        ' flushes the serialized content into the XDocument.
        Using xmlWriter As XmlWriter = xmlDocument.CreateWriter()
            Dim nspace As New XmlSerializerNamespaces(New XmlQualifiedName() {
                                                         New XmlQualifiedName(String.Empty, "urn:Abracadabra")})

            xmlSerializer.Serialize(xmlWriter, Me, nspace)
        End Using

        Return xmlDocument
    End Function

End Class
