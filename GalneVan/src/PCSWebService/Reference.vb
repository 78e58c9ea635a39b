Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Xml.Serialization

Namespace PCSWebService

    ''' <summary>
    ''' Wrapped request message for creating a gift card with an expiry. The public fields below
    ''' become child elements of one wrapper element, in the service namespace, in the sequence set
    ''' by their Order values. Renaming the wrapper, a field or the namespace, or changing an Order
    ''' value, changes the message on the wire so that it no longer matches what the service
    ''' expects.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="CreateGiftCardWithExpiry", WrapperNamespace:="http://tempuri.org//PCSWebServices", IsWrapped:=true)>  _
    Public Class CreateGiftCardWithExpiryRequest

        ''' <summary>
        ''' Order 0 puts the auth key first inside the wrapper; every gift card operation on the
        ''' client below takes it as its first argument as well.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org//PCSWebServices", Order:=0)>  _
        Public strAuthKey As String

        ''' <summary>
        ''' Order 1 places the card code directly after the key; element names come from the field
        ''' names, so these fields must keep their exact spelling.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org//PCSWebServices", Order:=1)>  _
        Public strCode As String

        ''' <summary>
        ''' Decimal keeps the card value exact when written to the message, with no binary rounding:
        ''' 12.10 is sent as 12.10.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org//PCSWebServices", Order:=2)>  _
        Public decValue As Decimal

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org//PCSWebServices", Order:=3)>  _
        Public strSiteName As String

        ''' <summary>
        ''' Nullable so a card can be created with no expiry; IsNullable makes a value of Nothing go
        ''' out as an explicit nil element instead of being left out of the message.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org//PCSWebServices", Order:=4),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public dExpiry As System.Nullable(Of Date)

        ''' <summary>
        ''' Used by the five-argument CreateGiftCardWithExpiry overload on the client, which creates
        ''' the request empty and then assigns each field.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Arguments map by position onto the same-named fields; a Nothing expiry is stored as is
        ''' and later sent as nil.
        ''' </summary>
        Public Sub New(ByVal strAuthKey As String, ByVal strCode As String, ByVal decValue As Decimal, ByVal strSiteName As String, ByVal dExpiry As System.Nullable(Of Date))
            MyBase.New
            Me.strAuthKey = strAuthKey
            Me.strCode = strCode
            Me.decValue = decValue
            Me.strSiteName = strSiteName
            Me.dExpiry = dExpiry
        End Sub
    End Class

    ''' <summary>
    ''' Wrapped reply to the expiry-taking create. Its single body member carries the card object
    ''' sent back, and the flat overload on the client returns only that member.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="CreateGiftCardWithExpiryResponse", WrapperNamespace:="http://tempuri.org//PCSWebServices", IsWrapped:=true)>  _
    Public Class CreateGiftCardWithExpiryResponse

        ''' <summary>
        ''' The field name is also the element name read from the reply, so it must stay unchanged
        ''' for the card to be picked up.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org//PCSWebServices", Order:=0)>  _
        Public CreateGiftCardWithExpiryResult As RemoteGiftCard

        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Wraps an existing card in a response; on the client side this object is normally filled
        ''' from the incoming reply instead.
        ''' </summary>
        Public Sub New(ByVal CreateGiftCardWithExpiryResult As RemoteGiftCard)
            MyBase.New
            Me.CreateGiftCardWithExpiryResult = CreateGiftCardWithExpiryResult
        End Sub
    End Class

    ''' <summary>
    ''' Wrapped request that changes a card's expiry. The same wire rules as the create request
    ''' apply: the wrapper name, the namespace and the Order values fix the shape of the message.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SetGiftCardExpiry", WrapperNamespace:="http://tempuri.org//PCSWebServices", IsWrapped:=true)>  _
    Public Class SetGiftCardExpiryRequest

        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org//PCSWebServices", Order:=0)>  _
        Public strAuthKey As String

        ''' <summary>
        ''' The card is identified here by its Integer ID, while the create request uses a code
        ''' string.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org//PCSWebServices", Order:=1)>  _
        Public intGiftCardID As Integer

        ''' <summary>
        ''' Passing Nothing still sends the element, marked nil, so the service receives an explicit
        ''' empty expiry rather than a missing element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org//PCSWebServices", Order:=2),  _
         System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public dExpiry As System.Nullable(Of Date)

        ''' <summary>
        ''' Used by the three-argument SetGiftCardExpiry overload, which then assigns the key, the
        ''' ID and the expiry one by one.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal strAuthKey As String, ByVal intGiftCardID As Integer, ByVal dExpiry As System.Nullable(Of Date))
            MyBase.New
            Me.strAuthKey = strAuthKey
            Me.intGiftCardID = intGiftCardID
            Me.dExpiry = dExpiry
        End Sub
    End Class

    ''' <summary>
    ''' Wrapped reply to the expiry change; the card comes back in its single result member.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="SetGiftCardExpiryResponse", WrapperNamespace:="http://tempuri.org//PCSWebServices", IsWrapped:=true)>  _
    Public Class SetGiftCardExpiryResponse

        ''' <summary>
        ''' Read by the three-argument SetGiftCardExpiry overload and handed to its caller.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Namespace:="http://tempuri.org//PCSWebServices", Order:=0)>  _
        Public SetGiftCardExpiryResult As RemoteGiftCard

        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal SetGiftCardExpiryResult As RemoteGiftCard)
            MyBase.New
            Me.SetGiftCardExpiryResult = SetGiftCardExpiryResult
        End Sub
    End Class

    ''' <summary>
    ''' Client proxy for the service contract. Each interface method forwards its arguments
    ''' unchanged to the channel that ClientBase builds from the chosen endpoint, then returns the
    ''' channel's answer. No method here catches exceptions, so communication, timeout and service
    ''' fault exceptions reach the caller. Once a ClientBase has faulted it cannot be reused; the
    ''' caller must abort it and create a new instance. Two operations also have a flat-argument
    ''' overload that packs a request message, calls the message-contract form and unpacks the
    ''' result.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class PCSWebServicesSoapClient
        Inherits System.ServiceModel.ClientBase(Of GalneVan.PCSWebService.PCSWebServicesSoap)
        Implements GalneVan.PCSWebService.PCSWebServicesSoap

        ''' <summary>
        ''' Reads the endpoint for this contract from application configuration; this works only
        ''' when exactly one endpoint for the contract is configured there.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Picks a named endpoint element from configuration, which is required when several
        ''' endpoints are configured for the same contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Keeps the binding and settings of the named configured endpoint but sends requests to
        ''' the given address string instead of the configured one.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Same as the string form, but takes a prepared EndpointAddress, which can also carry an
        ''' identity and headers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Builds the client entirely in code from a binding and an address, with no lookup in
        ''' configuration.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Calls through Channel open the client on first use if Open was not called first. Each
        ''' call blocks until the reply arrives or the binding's timeout runs out.
        ''' </summary>
        Public Function About() As String Implements GalneVan.PCSWebService.PCSWebServicesSoap.About
            Return MyBase.Channel.About
        End Function

        Public Function GetDateTime() As Date Implements GalneVan.PCSWebService.PCSWebServicesSoap.GetDateTime
            Return MyBase.Channel.GetDateTime
        End Function

        ''' <summary>
        ''' The kill number goes out as a Long and the grading reply comes back as plain text; the
        ''' caller has to interpret that text.
        ''' </summary>
        Public Function MSAGrading(ByVal lngKillNumber As Long) As String Implements GalneVan.PCSWebService.PCSWebServicesSoap.MSAGrading
            Return MyBase.Channel.MSAGrading(lngKillNumber)
        End Function

        Public Function GradeMSACarcasseData(ByVal lngKillNumber As Long) As String Implements GalneVan.PCSWebService.PCSWebServicesSoap.GradeMSACarcasseData
            Return MyBase.Channel.GradeMSACarcasseData(lngKillNumber)
        End Function

        ''' <summary>
        ''' Answers with a numeric lot ID. GetLotIDNoDateFromKillNumber below takes the same kill
        ''' number but returns a String.
        ''' </summary>
        Public Function GetLotIDFromKillNumber(ByVal lngKillNumber As Long) As Long Implements GalneVan.PCSWebService.PCSWebServicesSoap.GetLotIDFromKillNumber
            Return MyBase.Channel.GetLotIDFromKillNumber(lngKillNumber)
        End Function

        Public Function GetPiecesFromTransactionID(ByVal lngTransactionID As Long) As Integer Implements GalneVan.PCSWebService.PCSWebServicesSoap.GetPiecesFromTransactionID
            Return MyBase.Channel.GetPiecesFromTransactionID(lngTransactionID)
        End Function

        Public Function GetLotIDNoDateFromKillNumber(ByVal lngKillNumber As Long) As String Implements GalneVan.PCSWebService.PCSWebServicesSoap.GetLotIDNoDateFromKillNumber
            Return MyBase.Channel.GetLotIDNoDateFromKillNumber(lngKillNumber)
        End Function

        ''' <summary>
        ''' Only a Boolean comes back, so no detail on why verification failed travels through this
        ''' call.
        ''' </summary>
        Public Function VerifyLotData(ByVal lngKillNumber As Long) As Boolean Implements GalneVan.PCSWebService.PCSWebServicesSoap.VerifyLotData
            Return MyBase.Channel.VerifyLotData(lngKillNumber)
        End Function

        Public Function GetLotMSAData(ByVal lngLotID As Long) As String Implements GalneVan.PCSWebService.PCSWebServicesSoap.GetLotMSAData
            Return MyBase.Channel.GetLotMSAData(lngLotID)
        End Function

        ''' <summary>
        ''' The seven arguments are sent by position. Swapping two Boolean arguments still compiles,
        ''' so check the order against the parameter names.
        ''' </summary>
        Public Function SaveLotMSAData(ByVal lngLotID As Long, ByVal intBreed As Integer, ByVal blnHGP As Boolean, ByVal blnRinse As Boolean, ByVal blnMFV As Boolean, ByVal strHung As String, ByVal blnSaleyard As Boolean) As Boolean Implements GalneVan.PCSWebService.PCSWebServicesSoap.SaveLotMSAData
            Return MyBase.Channel.SaveLotMSAData(lngLotID, intBreed, blnHGP, blnRinse, blnMFV, strHung, blnSaleyard)
        End Function

        ''' <summary>
        ''' The eighteen arguments are forwarded in the same order. Many of them share the types
        ''' Single or Integer, so a swap between two of them compiles without warning and sends
        ''' wrong values.
        ''' </summary>
        Public Function SaveCarcassMSAData(ByVal lngKillNumber As Long, ByVal strDNABarcode As String, ByVal sngLoinTemp As Single, ByVal intOSS As Integer, ByVal intEMA As Integer, ByVal intHumpHeight As Integer, ByVal strMeatColour As String, ByVal intFatColour As Integer, ByVal sngPHU As Single, ByVal sngAUSMB As Single, ByVal intMB As Integer, ByVal sngRibFat As Single, ByVal intRib As Integer, ByVal intGradeCode As Integer, ByVal intHidePullerDamage As Integer, ByVal intFailMisc As Integer, ByVal blnFatDist As Boolean, ByVal intOperator As Integer) As Boolean Implements GalneVan.PCSWebService.PCSWebServicesSoap.SaveCarcassMSAData
            Return MyBase.Channel.SaveCarcassMSAData(lngKillNumber, strDNABarcode, sngLoinTemp, intOSS, intEMA, intHumpHeight, strMeatColour, intFatColour, sngPHU, sngAUSMB, intMB, sngRibFat, intRib, intGradeCode, intHidePullerDamage, intFailMisc, blnFatDist, intOperator)
        End Function

        Public Function SaveCarcassBoningGroup(ByVal lngKillNumber As Long, ByVal strBoningGroup As String) As Boolean Implements GalneVan.PCSWebService.PCSWebServicesSoap.SaveCarcassBoningGroup
            Return MyBase.Channel.SaveCarcassBoningGroup(lngKillNumber, strBoningGroup)
        End Function

        Public Function GetCarcassMSAData(ByVal lngKillNumber As Long) As String Implements GalneVan.PCSWebService.PCSWebServicesSoap.GetCarcassMSAData
            Return MyBase.Channel.GetCarcassMSAData(lngKillNumber)
        End Function

        Public Function CheckCarcassExists(ByVal lngKillNumber As Long) As Boolean Implements GalneVan.PCSWebService.PCSWebServicesSoap.CheckCarcassExists
            Return MyBase.Channel.CheckCarcassExists(lngKillNumber)
        End Function

        ''' <summary>
        ''' The side string is forwarded without any check; which values are valid is decided by the
        ''' service.
        ''' </summary>
        Public Function GetCarcassWeight(ByVal lngKillNumber As Long, ByVal strSide As String) As Single Implements GalneVan.PCSWebService.PCSWebServicesSoap.GetCarcassWeight
            Return MyBase.Channel.GetCarcassWeight(lngKillNumber, strSide)
        End Function

        ''' <summary>
        ''' The count comes back as a String, not a number, so callers must convert it.
        ''' </summary>
        Public Function GetGradedCount(ByVal lngKillnumber As Long) As String Implements GalneVan.PCSWebService.PCSWebServicesSoap.GetGradedCount
            Return MyBase.Channel.GetGradedCount(lngKillnumber)
        End Function

        ''' <summary>
        ''' The whole DataSet is serialized into the request, so its size sets the size of the
        ''' message; a large set can exceed the binding's configured maximum message size.
        ''' </summary>
        Public Function UploadOrderPicked(ByVal lngOrderNumber As Long, ByVal dsOrderData As System.Data.DataSet) As Boolean Implements GalneVan.PCSWebService.PCSWebServicesSoap.UploadOrderPicked
            Return MyBase.Channel.UploadOrderPicked(lngOrderNumber, dsOrderData)
        End Function

        Public Function SearchCustomerByString(ByVal strSearch As String) As String Implements GalneVan.PCSWebService.PCSWebServicesSoap.SearchCustomerByString
            Return MyBase.Channel.SearchCustomerByString(strSearch)
        End Function

        Public Function InsertNewDelivery(ByVal strTruckRego As String, ByVal intOperatorCode As Integer, ByVal lngCustomerID As Long, ByVal strNote As String) As Long Implements GalneVan.PCSWebService.PCSWebServicesSoap.InsertNewDelivery
            Return MyBase.Channel.InsertNewDelivery(strTruckRego, intOperatorCode, lngCustomerID, strNote)
        End Function

        Public Function InsertNewGoodsReceived(ByVal strOrderNo As String, ByVal strSupplier As String, ByVal strNote As String, ByVal intOperatorCode As Integer) As Long Implements GalneVan.PCSWebService.PCSWebServicesSoap.InsertNewGoodsReceived
            Return MyBase.Channel.InsertNewGoodsReceived(strOrderNo, strSupplier, strNote, intOperatorCode)
        End Function

        Public Function InsertNewGoodsDespatched(ByVal strOrderNo As String, ByVal strCustomer As String, ByVal strNote As String, ByVal intOperatorCode As Integer) As Long Implements GalneVan.PCSWebService.PCSWebServicesSoap.InsertNewGoodsDespatched
            Return MyBase.Channel.InsertNewGoodsDespatched(strOrderNo, strCustomer, strNote, intOperatorCode)
        End Function

        ''' <summary>
        ''' Sends an entire DataSet together with a company ID and reports success only as a
        ''' Boolean.
        ''' </summary>
        Public Function InsertNewOrder(ByVal dsOrder As System.Data.DataSet, ByVal lngCompanyID As Long) As Boolean Implements GalneVan.PCSWebService.PCSWebServicesSoap.InsertNewOrder
            Return MyBase.Channel.InsertNewOrder(dsOrder, lngCompanyID)
        End Function

        ''' <summary>
        ''' Sends a DataTable instead of a DataSet and returns an OrderInsertDetails object. A
        ''' DataTable can be serialized only when its TableName is set; without one the call fails
        ''' before it is sent.
        ''' </summary>
        Public Function InsertNewOrderWithDate(ByVal dtOrder As System.Data.DataTable, ByVal lngCustomerID As Long, ByVal dtDeliveryDate As Date) As OrderInsertDetails Implements GalneVan.PCSWebService.PCSWebServicesSoap.InsertNewOrderWithDate
            Return MyBase.Channel.InsertNewOrderWithDate(dtOrder, lngCustomerID, dtDeliveryDate)
        End Function

        ''' <summary>
        ''' The SQL text is passed through exactly as written; the Boolean is whatever the service
        ''' reports.
        ''' </summary>
        Public Function ExecuteSQLStatement(ByVal strSQL As String) As Boolean Implements GalneVan.PCSWebService.PCSWebServicesSoap.ExecuteSQLStatement
            Return MyBase.Channel.ExecuteSQLStatement(strSQL)
        End Function

        Public Function ExecuteSQLStatementSMS(ByVal strSQL As String) As Boolean Implements GalneVan.PCSWebService.PCSWebServicesSoap.ExecuteSQLStatementSMS
            Return MyBase.Channel.ExecuteSQLStatementSMS(strSQL)
        End Function

        ''' <summary>
        ''' TableName is typed Object, so any value compiles here; the service decides what it
        ''' accepts.
        ''' </summary>
        Public Function UpdateDataSet(ByVal ConnectionName As String, ByVal insertCommandName As String, ByVal deleteCommandName As String, ByVal updateCommandName As String, ByVal ds As System.Data.DataSet, ByVal TableName As Object) As Boolean Implements GalneVan.PCSWebService.PCSWebServicesSoap.UpdateDataSet
            Return MyBase.Channel.UpdateDataSet(ConnectionName, insertCommandName, deleteCommandName, updateCommandName, ds, TableName)
        End Function

        ''' <summary>
        ''' The parameters travel as an Object array, and each element is serialized by its runtime
        ''' type. An element of a type the serializer does not know fails when the call is made, not
        ''' at compile time.
        ''' </summary>
        Public Function GetDataSet(ByVal ConnectionName As String, ByVal selectCommandName As String, ByVal selectCommandParms() As Object) As System.Data.DataSet Implements GalneVan.PCSWebService.PCSWebServicesSoap.GetDataSet
            Return MyBase.Channel.GetDataSet(ConnectionName, selectCommandName, selectCommandParms)
        End Function

        Public Function GetDataSet2(ByVal strSQL As String) As System.Data.DataSet Implements GalneVan.PCSWebService.PCSWebServicesSoap.GetDataSet2
            Return MyBase.Channel.GetDataSet2(strSQL)
        End Function

        Public Function GetDataSetSMS(ByVal strSQL As String) As System.Data.DataSet Implements GalneVan.PCSWebService.PCSWebServicesSoap.GetDataSetSMS
            Return MyBase.Channel.GetDataSetSMS(strSQL)
        End Function

        ''' <summary>
        ''' Uses the same name-plus-Object-array parameter pattern as GetDataSet, but returns an
        ''' Integer instead of data.
        ''' </summary>
        Public Function ExecuteNonQuery(ByVal ConnectionName As String, ByVal spName As String, ByVal spParms() As Object) As Integer Implements GalneVan.PCSWebService.PCSWebServicesSoap.ExecuteNonQuery
            Return MyBase.Channel.ExecuteNonQuery(ConnectionName, spName, spParms)
        End Function

        Public Function InsertNewPallet(ByVal strProductCode As String, ByVal sngQuantity As Single, ByVal sngWeight As Single, ByVal intOperatorCode As Integer) As Long Implements GalneVan.PCSWebService.PCSWebServicesSoap.InsertNewPallet
            Return MyBase.Channel.InsertNewPallet(strProductCode, sngQuantity, sngWeight, intOperatorCode)
        End Function

        Public Function PrintPalletLabel(ByVal lngPalletID As Long) As Boolean Implements GalneVan.PCSWebService.PCSWebServicesSoap.PrintPalletLabel
            Return MyBase.Channel.PrintPalletLabel(lngPalletID)
        End Function

        Public Function PrintBatchLabel(ByVal lngBatchID As Long) As Boolean Implements GalneVan.PCSWebService.PCSWebServicesSoap.PrintBatchLabel
            Return MyBase.Channel.PrintBatchLabel(lngBatchID)
        End Function

        Public Function PrintCustomerLabel(ByVal lngCustomerID As Long) As Boolean Implements GalneVan.PCSWebService.PCSWebServicesSoap.PrintCustomerLabel
            Return MyBase.Channel.PrintCustomerLabel(lngCustomerID)
        End Function

        Public Function CalcPalletTotals(ByVal lngPalletID As Long) As Boolean Implements GalneVan.PCSWebService.PCSWebServicesSoap.CalcPalletTotals
            Return MyBase.Channel.CalcPalletTotals(lngPalletID)
        End Function

        Public Function InsertBoningRoomTransactionLimited(ByVal strProductCode As String, ByVal lngProductEAN As Long, ByVal strGradeCode As String, ByVal blnFresh As Boolean, ByVal strPackageCode As String, ByVal intPieces As Integer, ByVal sngWeight As Single, ByVal blnExport As Boolean, ByVal blnCarton As Boolean, ByVal intOperator As Integer) As Long Implements GalneVan.PCSWebService.PCSWebServicesSoap.InsertBoningRoomTransactionLimited
            Return MyBase.Channel.InsertBoningRoomTransactionLimited(strProductCode, lngProductEAN, strGradeCode, blnFresh, strPackageCode, intPieces, sngWeight, blnExport, blnCarton, intOperator)
        End Function

        ''' <summary>
        ''' These three subs return nothing, so the caller gets no result to check whether any
        ''' processing happened.
        ''' </summary>
        Public Sub ProcessGoodsReceived() Implements GalneVan.PCSWebService.PCSWebServicesSoap.ProcessGoodsReceived
            MyBase.Channel.ProcessGoodsReceived
        End Sub

        Public Sub ProcessGoodsDespatched() Implements GalneVan.PCSWebService.PCSWebServicesSoap.ProcessGoodsDespatched
            MyBase.Channel.ProcessGoodsDespatched
        End Sub

        Public Sub ProcessSubOperation() Implements GalneVan.PCSWebService.PCSWebServicesSoap.ProcessSubOperation
            MyBase.Channel.ProcessSubOperation
        End Sub

        ''' <summary>
        ''' Forwards the order ID and the print quantity as given; no range check happens on the
        ''' client.
        ''' </summary>
        Public Sub SMSPrintCustomerOrderDetails(ByVal lngOrderID As Long, ByVal intQTYPrint As Integer) Implements GalneVan.PCSWebService.PCSWebServicesSoap.SMSPrintCustomerOrderDetails
            MyBase.Channel.SMSPrintCustomerOrderDetails(lngOrderID, intQTYPrint)
        End Sub

        Public Function CheckNLISExceptions(ByVal strRFID As String) As System.Data.DataSet Implements GalneVan.PCSWebService.PCSWebServicesSoap.CheckNLISExceptions
            Return MyBase.Channel.CheckNLISExceptions(strRFID)
        End Function

        ''' <summary>
        ''' The reply is typed Object, so callers must cast the result themselves.
        ''' </summary>
        Public Function UpdateProductLevelCount(ByVal strProductCode As String, ByVal sngWeight As Single, ByVal sngCount As Single) As Object Implements GalneVan.PCSWebService.PCSWebServicesSoap.UpdateProductLevelCount
            Return MyBase.Channel.UpdateProductLevelCount(strProductCode, sngWeight, sngCount)
        End Function

        Public Function GetProductDate(ByVal strProductCode As String) As System.Data.DataSet Implements GalneVan.PCSWebService.PCSWebServicesSoap.GetProductDate
            Return MyBase.Channel.GetProductDate(strProductCode)
        End Function

        Public Function DownloadTablesLotInformation(ByVal dt As Date) As System.Data.DataSet Implements GalneVan.PCSWebService.PCSWebServicesSoap.DownloadTablesLotInformation
            Return MyBase.Channel.DownloadTablesLotInformation(dt)
        End Function

        ''' <summary>
        ''' Both uploads return Object, like UpdateProductLevelCount, and take a DataSet; the
        ''' fixed-order form also sends a date.
        ''' </summary>
        Public Function UploadNewMobileOrders(ByVal ds As System.Data.DataSet) As Object Implements GalneVan.PCSWebService.PCSWebServicesSoap.UploadNewMobileOrders
            Return MyBase.Channel.UploadNewMobileOrders(ds)
        End Function

        Public Function UploadFixedCustomerOrder(ByVal ds As System.Data.DataSet, ByVal dteDate As Date) As Object Implements GalneVan.PCSWebService.PCSWebServicesSoap.UploadFixedCustomerOrder
            Return MyBase.Channel.UploadFixedCustomerOrder(ds, dteDate)
        End Function

        ''' <summary>
        ''' Returns a String array; the meaning of each position in it is set by the service.
        ''' </summary>
        Public Function CheckNLISExceptionsKnockingBox(ByVal strRFID As String, ByVal upRFID As String, ByVal upSex As String, ByVal upDentition As Integer, ByVal upEarTag As String, ByVal upNote As String) As String() Implements GalneVan.PCSWebService.PCSWebServicesSoap.CheckNLISExceptionsKnockingBox
            Return MyBase.Channel.CheckNLISExceptionsKnockingBox(strRFID, upRFID, upSex, upDentition, upEarTag, upNote)
        End Function

        Public Function GetBoningRoomEntryCarcassWeight() As Decimal Implements GalneVan.PCSWebService.PCSWebServicesSoap.GetBoningRoomEntryCarcassWeight
            Return MyBase.Channel.GetBoningRoomEntryCarcassWeight
        End Function

        ''' <summary>
        ''' The same product sync exists in two forms: this one sends a DataSet and the next sends a
        ''' DataTable, and both are answered with a String.
        ''' </summary>
        Public Function Sync_Products_Dataset(ByVal dsProducts As System.Data.DataSet) As String Implements GalneVan.PCSWebService.PCSWebServicesSoap.Sync_Products_Dataset
            Return MyBase.Channel.Sync_Products_Dataset(dsProducts)
        End Function

        Public Function Sync_Products_DataTable(ByVal dt As System.Data.DataTable) As String Implements GalneVan.PCSWebService.PCSWebServicesSoap.Sync_Products_DataTable
            Return MyBase.Channel.Sync_Products_DataTable(dt)
        End Function

        Public Function QueryProduct(ByVal strProductCode As String) As StockLevel Implements GalneVan.PCSWebService.PCSWebServicesSoap.QueryProduct
            Return MyBase.Channel.QueryProduct(strProductCode)
        End Function

        ''' <summary>
        ''' Sends all codes in one request and receives one array back, which saves a round trip per
        ''' code compared with calling QueryProduct in a loop.
        ''' </summary>
        Public Function QueryProductsMultiple(ByVal lstProductCodes() As String) As StockLevel() Implements GalneVan.PCSWebService.PCSWebServicesSoap.QueryProductsMultiple
            Return MyBase.Channel.QueryProductsMultiple(lstProductCodes)
        End Function

        ''' <summary>
        ''' Looks a card up by numeric ID; QueryGiftCardByCode below does the same lookup by code
        ''' string.
        ''' </summary>
        Public Function QueryGiftCardByID(ByVal strAuthKey As String, ByVal intGiftCardID As Integer) As RemoteGiftCard Implements GalneVan.PCSWebService.PCSWebServicesSoap.QueryGiftCardByID
            Return MyBase.Channel.QueryGiftCardByID(strAuthKey, intGiftCardID)
        End Function

        Public Function QueryGiftCardByCode(ByVal strAuthKey As String, ByVal strCode As String) As RemoteGiftCard Implements GalneVan.PCSWebService.PCSWebServicesSoap.QueryGiftCardByCode
            Return MyBase.Channel.QueryGiftCardByCode(strAuthKey, strCode)
        End Function

        Public Function ActivateGiftCard(ByVal strAuthKey As String, ByVal intGiftCardID As Integer, ByVal strSiteName As String) As RemoteGiftCard Implements GalneVan.PCSWebService.PCSWebServicesSoap.ActivateGiftCard
            Return MyBase.Channel.ActivateGiftCard(strAuthKey, intGiftCardID, strSiteName)
        End Function

        ''' <summary>
        ''' Creates a card without an expiry argument; CreateGiftCardWithExpiry further down adds a
        ''' nullable expiry.
        ''' </summary>
        Public Function CreateGiftCard(ByVal strAuthKey As String, ByVal strCode As String, ByVal decValue As Decimal, ByVal strSiteName As String) As RemoteGiftCard Implements GalneVan.PCSWebService.PCSWebServicesSoap.CreateGiftCard
            Return MyBase.Channel.CreateGiftCard(strAuthKey, strCode, decValue, strSiteName)
        End Function

        ''' <summary>
        ''' Message-contract form: the request object is sent as one wrapped body and the response
        ''' object is returned whole. Marked Advanced so that editors offer the flat overload below
        ''' first.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function CreateGiftCardWithExpiry(ByVal request As GalneVan.PCSWebService.CreateGiftCardWithExpiryRequest) As GalneVan.PCSWebService.CreateGiftCardWithExpiryResponse Implements GalneVan.PCSWebService.PCSWebServicesSoap.CreateGiftCardWithExpiry
            Return MyBase.Channel.CreateGiftCardWithExpiry(request)
        End Function

        ''' <summary>
        ''' Flat overload, not tied to the interface. It packs its five arguments into a request,
        ''' sends it through the message-contract form and returns only the card. For example,
        ''' passing 50D as the value and Nothing as the expiry sends a nil expiry element.
        ''' </summary>
        Public Function CreateGiftCardWithExpiry(ByVal strAuthKey As String, ByVal strCode As String, ByVal decValue As Decimal, ByVal strSiteName As String, ByVal dExpiry As System.Nullable(Of Date)) As RemoteGiftCard
            Dim inValue As GalneVan.PCSWebService.CreateGiftCardWithExpiryRequest = New GalneVan.PCSWebService.CreateGiftCardWithExpiryRequest()
            inValue.strAuthKey = strAuthKey
            inValue.strCode = strCode
            inValue.decValue = decValue
            inValue.strSiteName = strSiteName
            inValue.dExpiry = dExpiry
            ' The cast sends the call through the interface member, which resolves to the
            ' request-taking overload rather than to this one.
            Dim retVal As GalneVan.PCSWebService.CreateGiftCardWithExpiryResponse = CType(Me,GalneVan.PCSWebService.PCSWebServicesSoap).CreateGiftCardWithExpiry(inValue)
            ' The response wrapper is dropped here; only its card field reaches the caller.
            Return retVal.CreateGiftCardWithExpiryResult
        End Function

        Public Function ActivateGiftCardWithValue(ByVal strAuthKey As String, ByVal intGiftCardID As Integer, ByVal decValue As Decimal, ByVal strSiteName As String) As RemoteGiftCard Implements GalneVan.PCSWebService.PCSWebServicesSoap.ActivateGiftCardWithValue
            Return MyBase.Channel.ActivateGiftCardWithValue(strAuthKey, intGiftCardID, decValue, strSiteName)
        End Function

        ''' <summary>
        ''' Deduct and add share one signature: card ID, Decimal amount and site name, with the card
        ''' returned.
        ''' </summary>
        Public Function DeductValueFromGiftCard(ByVal strAuthKey As String, ByVal intGiftCardID As Integer, ByVal decAmount As Decimal, ByVal strSiteName As String) As RemoteGiftCard Implements GalneVan.PCSWebService.PCSWebServicesSoap.DeductValueFromGiftCard
            Return MyBase.Channel.DeductValueFromGiftCard(strAuthKey, intGiftCardID, decAmount, strSiteName)
        End Function

        Public Function AddValueToGiftCard(ByVal strAuthKey As String, ByVal intGiftCardID As Integer, ByVal decAmount As Decimal, ByVal strSiteName As String) As RemoteGiftCard Implements GalneVan.PCSWebService.PCSWebServicesSoap.AddValueToGiftCard
            Return MyBase.Channel.AddValueToGiftCard(strAuthKey, intGiftCardID, decAmount, strSiteName)
        End Function

        ''' <summary>
        ''' Message-contract form for the expiry change, also marked Advanced in favour of the flat
        ''' overload that follows.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Function SetGiftCardExpiry(ByVal request As GalneVan.PCSWebService.SetGiftCardExpiryRequest) As GalneVan.PCSWebService.SetGiftCardExpiryResponse Implements GalneVan.PCSWebService.PCSWebServicesSoap.SetGiftCardExpiry
            Return MyBase.Channel.SetGiftCardExpiry(request)
        End Function

        ''' <summary>
        ''' Same pattern as the flat create overload: packs the key, ID and expiry, sends them, and
        ''' returns only the card. A Nothing expiry is sent as an explicit nil element.
        ''' </summary>
        Public Function SetGiftCardExpiry(ByVal strAuthKey As String, ByVal intGiftCardID As Integer, ByVal dExpiry As System.Nullable(Of Date)) As RemoteGiftCard
            Dim inValue As GalneVan.PCSWebService.SetGiftCardExpiryRequest = New GalneVan.PCSWebService.SetGiftCardExpiryRequest()
            inValue.strAuthKey = strAuthKey
            inValue.intGiftCardID = intGiftCardID
            inValue.dExpiry = dExpiry
            ' Going through the interface reaches the request-taking SetGiftCardExpiry, which
            ' forwards to the channel.
            Dim retVal As GalneVan.PCSWebService.SetGiftCardExpiryResponse = CType(Me,GalneVan.PCSWebService.PCSWebServicesSoap).SetGiftCardExpiry(inValue)
            Return retVal.SetGiftCardExpiryResult
        End Function
    End Class
End Namespace
