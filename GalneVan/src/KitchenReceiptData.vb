' Builds the XML docket for a kitchen receipt from a sale and a chosen list of its lines, then
' serializes it through IReceiptDataSource.Serialize. The constructor loads config, receipt
' options and sale properties from the database. It turns each given line into an item, and each
' item copies its sub-lines recursively into nested items. Serialization works the same way as for
' the cash deposit docket.
Imports System.Data.SqlClient
Imports System.Xml
Imports System.Xml.Serialization

<Serializable()>
<XmlRoot("docket")>
Public Class KitchenReceiptData
    Implements IReceiptDataSource

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Only the lines in lstItems are printed, not every line of the sale. This lets a caller send
    ''' part of an order to the kitchen.
    ''' </summary>
    Public Sub New(scConnection As SqlConnection,
                   intOperatorCode As Integer,
                   strOperatorName As String,
                   sSale As Sale,
                   lstItems As List(Of SaleLine),
                   strReceiptName As String)

        Dim dctPayments As Dictionary(Of Long, String) = DbPcsPayment.GetPaymentsDictionary(True, scConnection, Nothing)

        PrintProperties = New ReceiptDataPrintProperties(intOperatorCode, strOperatorName, "receipt")
        ConfigTable = ReceiptProcessor.GetConfigDictionary(scConnection)
        Options = DbPcsPosReceiptOption.GetReceipDataDictionary(strReceiptName, scConnection, Nothing)
        SaleProperties = New ReceiptDataSaleProperties(scConnection, sSale, strOperatorName, False, 0D)

        ' The order of lstItems is kept as the order of the items element.
        For Each stLine As SaleLine In lstItems
            Items.Add(New KitchenReceiptDataItem(stLine))
        Next

    End Sub

    <Serializable()>
    <XmlRoot("item")>
    Public Class KitchenReceiptDataItem

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Recurses through SubItems to any depth, so each nested sale line becomes a nested item
        ''' element. A null or empty SubItems list leaves the empty default list.
        ''' </summary>
        Public Sub New(slLine As SaleLine)
            Barcode = slLine.Barcode
            Code = slLine.ProductCode
            Description = slLine.Description
            Quantity = slLine.Quantity
            Weight = slLine.Weight
            Notes = slLine.Notes

            If Not slLine.SubItems Is Nothing AndAlso slLine.SubItems.Count > 0 Then
                For Each slSubItem As SaleLine In slLine.SubItems
                    SubItems.Add(New KitchenReceiptDataItem(slSubItem))
                Next
            End If
        End Sub


        <XmlElement("quantity")>
        Public Property Quantity As Decimal

        <XmlElement("weight")>
        Public Property Weight As Decimal

        <XmlElement("barcode")>
        Public Property Barcode As String

        <XmlElement("code")>
        Public Property Code As String

        <XmlElement("description")>
        Public Property Description As String

        <XmlElement("notes")>
        Public Property Notes As String

        <XmlArray("subitems")>
        <XmlArrayItem("item")>
        Public Property SubItems() As List(Of KitchenReceiptDataItem) = New List(Of KitchenReceiptDataItem)

    End Class


    <XmlElement("printproperties")>
    Public Property PrintProperties() As ReceiptDataPrintProperties

    <XmlElement("config")>
    Public Property ConfigTable() As ReceiptDataDictionary = New ReceiptDataDictionary

    <XmlElement("options")>
    Public Property Options() As ReceiptDataDictionary = New ReceiptDataDictionary

    <XmlElement("saleproperties")>
    Public Property SaleProperties() As ReceiptDataSaleProperties

    <XmlArray("items")>
    <XmlArrayItem("item")>
    Public Property Items() As List(Of KitchenReceiptDataItem) = New List(Of KitchenReceiptDataItem)

    Public Function Serialize() As XDocument Implements IReceiptDataSource.Serialize
        Dim xmlSerializer As New XmlSerializer(GetType(KitchenReceiptData))
        Dim xmlDocument As New XDocument(New XDeclaration("1.0", "utf-8", "yes"))

        Using xmlWriter As XmlWriter = xmlDocument.CreateWriter()
            Dim nspace As New XmlSerializerNamespaces(New XmlQualifiedName() {
                                                         New XmlQualifiedName(String.Empty, "urn:Abracadabra")})

            ' The writer is disposed before returning so its buffered output is written into the
            ' XDocument.
            xmlSerializer.Serialize(xmlWriter, Me, nspace)
        End Using

        Return xmlDocument
    End Function

End Class
