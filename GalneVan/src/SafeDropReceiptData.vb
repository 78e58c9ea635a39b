' Builds the data for a safe drop docket and serializes it into an XML document rooted at docket.
' The main constructor looks up the operator's name and loads the safe drop record by its Guid. It
' also reads the config dictionary and the receipt options for the named receipt, all through the
' one connection. Serialize works the same way as for the pick slip docket and writes no namespace
' declarations.
Imports PlantControlSystem
Imports System.Xml
Imports System.Xml.Serialization

<Serializable()>
<XmlRoot("docket")>
Public Class SafeDropReceiptData
    Implements IReceiptDataSource

    ''' <summary>
    ''' These two have no initializer, so after the parameterless constructor they are Nothing and
    ''' XmlSerializer leaves those elements out.
    ''' </summary>
    <XmlElement("printproperties")> Public Property PrintProperties As ReceiptDataPrintProperties
    <XmlElement("safedrop")> Public Property SafeDrop As ReceiptDataSafeDrop
    <XmlElement("config")> Public Property ConfigTable As New ReceiptDataDictionary

    Public Sub New()
        'Necessary for serialization
    End Sub

    <XmlElement("options")> Public Property Options As New ReceiptDataDictionary

    Public Sub New(scConnection As SqlClient.SqlConnection, gSafeDropGuid As Guid, intOperatorCode As Integer, strReceiptName As String)
        ' When no operator matches, ?. yields Nothing and If falls back to an empty name instead
        ' of throwing. CShort throws an OverflowException for codes outside -32768 to 32767.
        Dim strOperatorName = If(DbPcsOperator.LoadByID(CShort(intOperatorCode), scConnection, Nothing)?.fldOperatorName, String.Empty)
        Dim dctPayments = DbPcsPayment.GetPaymentsDictionary(True, scConnection, Nothing)
        PrintProperties = New ReceiptDataPrintProperties(intOperatorCode, strOperatorName, "safedrop")
        ' Throws when the Guid has no stored safe drop, so the docket is never built without its
        ' record.
        SafeDrop = New ReceiptDataSafeDrop(scConnection, gSafeDropGuid)
        ConfigTable = ReceiptProcessor.GetConfigDictionary(scConnection)
        ' Options are looked up by the receipt name the caller passes, so each named receipt can
        ' carry its own options.
        Options = DbPcsPosReceiptOption.GetReceipDataDictionary(strReceiptName, scConnection, Nothing)

    End Sub

    ''' <summary>
    ''' Serialize Safe Drop receipt data.
    ''' </summary>
    Public Function Serialize() As XDocument Implements IReceiptDataSource.Serialize
        Dim xmlS As New XmlSerializer(GetType(SafeDropReceiptData))
        Dim xDoc = New XDocument(New XDeclaration("1.0", "utf-8", "yes")) ' Serialize directly into an XDocument.

        Using xWriter = xDoc.CreateWriter
            ' As on the pick slip, the empty prefix mapping suppresses the xsi and xsd
            ' declarations on the root.
            Dim xNamespaces = New XmlSerializerNamespaces(New XmlQualifiedName() {New XmlQualifiedName(String.Empty, "urn:Abracadabra")}) ' AND get rid of ALL namespaces.
            xmlS.Serialize(xWriter, Me, xNamespaces)
        End Using

        Return xDoc
    End Function

    <Serializable()>
    <XmlRoot("safedrop")>
    Public Class ReceiptDataSafeDrop
        <XmlElement("guid")> Public Property Guid As Guid
        ''' <summary>
        ''' DataType dateTime writes the value as an xs:dateTime string.
        ''' </summary>
        <XmlElement("timestamp", DataType:="dateTime")> Public Property Timestamp As Date
        <XmlElement("shiftid")> Public Property ShiftID As Long
        <XmlElement("operatorname")> Public Property OperatorName As String
        <XmlElement("terminal")> Public Property Terminal As String
        <XmlElement("amount")> Public Property Amount As Decimal

        Public Sub New()
            'Necessary for serialization
        End Sub

        Public Sub New(scConnection As SqlClient.SqlConnection, gSafeDropGuid As Guid)
            Dim psd = DbPcsPosSafeDrop.LoadByID(gSafeDropGuid, scConnection, Nothing)
            If psd Is Nothing Then Throw New ApplicationException("Safe drop ID not found in database.")
            Guid = psd.SafeDropGuid
            Timestamp = psd.SafeDropDate
            ShiftID = psd.SafeDropShiftID
            OperatorName = psd.SafeDropUser
            Terminal = psd.SafeDropTerminal
            Amount = psd.SafeDropAmount
        End Sub
    End Class

End Class
