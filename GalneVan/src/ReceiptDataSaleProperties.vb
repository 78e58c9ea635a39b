' Snapshots one sale's header details into a saleproperties element for XmlSerializer. The full
' constructor copies fields straight from the Sale. It then resolves the table name with a
' database load on the given connection. Finally it fills the customer fields from the cache.
Imports System.Xml.Serialization

<Serializable()>
<XmlRoot("saleproperties")>
Public Class ReceiptDataSaleProperties

    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor to rebuild the object when reading.
    ''' </summary>
    Public Sub New()

        'Nothing to do really

    End Sub

    Public Sub New(ByVal scConnection As SqlClient.SqlConnection, ByVal sSale As Sale, ByVal strOperatorName As String, ByVal blnHasGiftCardPayment As Boolean, ByVal decGiftCardValueRemaining As Decimal)

        Me.Terminal = sSale.ComputerName
        Me.OperatorCode = sSale.OperatorCode
        Me.OperatorName = strOperatorName
        Me.Timestamp = sSale.SaleDateTime
        Me.InvoiceNum = sSale.InvoiceNumber
        Me.SaleID = sSale.SaleID
        Me.SaleNotes = sSale.Notes

        ' Table becomes an empty string in three cases: the sale has no table, the table row is
        ' not found, or its name is Nothing. This way the serializer still writes an empty table
        ' element instead of omitting it.
        If sSale.TableID.HasValue = False Then
            Me.Table = String.Empty
        Else
            Dim dbtTable As DbPcsPosTable = DbPcsPosTable.LoadByID(sSale.TableID.Value, scConnection, Nothing)

            If dbtTable Is Nothing Then
                Me.Table = String.Empty
            Else
                Me.Table = If(dbtTable.Name, String.Empty)
            End If
        End If

        Me.HasGiftCardPayment = blnHasGiftCardPayment
        Me.GiftCardValueRemaining = decGiftCardValueRemaining

        ' When no customer comes back, CustomerID stays 0 and the code and name stay Nothing, so
        ' those two elements are left out of the XML.
        Dim dbcCustomer As DbPcsCustomer = Cache.GetCustomerByID(sSale.CustomerID)

        If dbcCustomer IsNot Nothing Then
            Me.CustomerID = dbcCustomer.fldCustomerID
            Me.CustomerCode = dbcCustomer.fldCustomerCode
            Me.CustomerName = dbcCustomer.fldCustomerName
        End If

    End Sub

#Region "Serialized Properties"

    <XmlElement("terminal")>
    Property Terminal As String

    <XmlElement("operatorcode")>
    Property OperatorCode As Integer

    <XmlElement("operatorname")>
    Property OperatorName As String

    <XmlElement("timestamp", DataType:="dateTime")>
    Property Timestamp As DateTime

    <XmlElement("invoicenum")>
    Property InvoiceNum As String

    <XmlElement("saleid")>
    Property SaleID As Long

    <XmlElement("salenotes")>
    Property SaleNotes As String

    <XmlElement("table")>
    Property Table As String

    <XmlElement("hasgiftcardpayment")>
    Property HasGiftCardPayment As Boolean

    <XmlElement("giftcardvalueremaining")>
    Property GiftCardValueRemaining As Decimal

    <XmlElement("customerid")>
    Property CustomerID As Long

    <XmlElement("customercode")>
    Property CustomerCode As String

    <XmlElement("customername")>
    Property CustomerName As String

#End Region

End Class
