Imports System
Imports System.Xml.Serialization
Imports System.ServiceModel


Namespace PCSWebService
    
    ''' <summary>
    ''' Declares the SOAP contract a client uses to reach a remote service for carcass grading, lot
    ''' lookups, orders, deliveries, goods movements, raw SQL and dataset access, pallet and label
    ''' printing, stock queries and gift cards. A proxy, such as a ChannelFactory channel,
    ''' implements this interface. It turns each call into a request whose Action header is that
    ''' operation's Action string, then waits until the reply is read back into the return type.
    ''' Every operation uses XmlSerializer, so parameter names become element names on the wire.
    ''' ConfigurationName is the contract name that a configured endpoint must refer to.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(Namespace:="http://tempuri.org//PCSWebServices", ConfigurationName:="PCSWebService.PCSWebServicesSoap")>  _
    Public Interface PCSWebServicesSoap
        
        ''' <summary>
        ''' A ReplyAction of "*" lets the client accept a reply with any Action header; every
        ''' operation here shares that setting. With SupportFaults set, SOAP faults are also read
        ''' with XmlSerializer and reach the caller as FaultException rather than as a normal return
        ''' value.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/About", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function About() As String
        
        ''' <summary>
        ''' The Date is read from an xs:dateTime element, so the value reflects the service's clock
        ''' and any offset it writes, not the caller's clock.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/GetDateTime", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetDateTime() As Date
        
        ''' <summary>
        ''' The kill number is a VB Long, a 64-bit value sent as xs:long. The result is whatever
        ''' text the service returns, and the contract does not constrain its format.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/MSAGrading", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function MSAGrading(ByVal lngKillNumber As Long) As String
        
        ''' <summary>
        ''' Has the same single kill-number argument and String result as MSAGrading. Only the
        ''' Action string tells the two apart, so a call goes to whichever server operation matches
        ''' that exact Action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/GradeMSACarcasseData", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GradeMSACarcasseData(ByVal lngKillNumber As Long) As String
        
        ''' <summary>
        ''' Returns a Long, whereas GetLotIDNoDateFromKillNumber returns a String for the same
        ''' input. Callers of the two must handle the results differently and cannot swap one for
        ''' the other.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/GetLotIDFromKillNumber", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetLotIDFromKillNumber(ByVal lngKillNumber As Long) As Long
        
        ''' <summary>
        ''' Keyed by transaction ID rather than kill number. The piece count comes back as a 32-bit
        ''' Integer.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/GetPiecesFromTransactionID", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetPiecesFromTransactionID(ByVal lngTransactionID As Long) As Integer
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/GetLotIDNoDateFromKillNumber", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetLotIDNoDateFromKillNumber(ByVal lngKillNumber As Long) As String
        
        ''' <summary>
        ''' A False result and a service fault are distinct outcomes. A fault raises an exception in
        ''' the caller instead of returning False.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/VerifyLotData", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function VerifyLotData(ByVal lngKillNumber As Long) As Boolean
        
        ''' <summary>
        ''' Keyed by lot ID, unlike the kill-number lookups above. The lot ID would come from a call
        ''' such as GetLotIDFromKillNumber.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/GetLotMSAData", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetLotMSAData(ByVal lngLotID As Long) As String
        
        ''' <summary>
        ''' Sends each lot field as a separate flat argument; strHung is the only free-text value
        ''' among mostly Boolean flags. Arguments are matched by element name on the wire, so
        ''' renaming a parameter here breaks the call even though it still compiles.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/SaveLotMSAData", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function SaveLotMSAData(ByVal lngLotID As Long, ByVal intBreed As Integer, ByVal blnHGP As Boolean, ByVal blnRinse As Boolean, ByVal blnMFV As Boolean, ByVal strHung As String, ByVal blnSaleyard As Boolean) As Boolean
        
        ''' <summary>
        ''' Takes eighteen arguments, with several adjacent Integer and Single parameters of the
        ''' same type. A swapped pair at a call site compiles and sends wrong values silently, so
        ''' named arguments at call sites guard against that.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/SaveCarcassMSAData", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function SaveCarcassMSAData(ByVal lngKillNumber As Long, ByVal strDNABarcode As String, ByVal sngLoinTemp As Single, ByVal intOSS As Integer, ByVal intEMA As Integer, ByVal intHumpHeight As Integer, ByVal strMeatColour As String, ByVal intFatColour As Integer, ByVal sngPHU As Single, ByVal sngAUSMB As Single, ByVal intMB As Integer, ByVal sngRibFat As Single, ByVal intRib As Integer, ByVal intGradeCode As Integer, ByVal intHidePullerDamage As Integer, ByVal intFailMisc As Integer, ByVal blnFatDist As Boolean, ByVal intOperator As Integer) As Boolean
        
        ''' <summary>
        ''' The boning group is sent as a free string; the contract imposes no list of allowed
        ''' values.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/SaveCarcassBoningGroup", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function SaveCarcassBoningGroup(ByVal lngKillNumber As Long, ByVal strBoningGroup As String) As Boolean
        
        ''' <summary>
        ''' The read counterpart of SaveCarcassMSAData. The data comes back as a single String
        ''' rather than as the typed fields the save call takes.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/GetCarcassMSAData", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetCarcassMSAData(ByVal lngKillNumber As Long) As String
        
        ''' <summary>
        ''' Returns only existence as a Boolean. Getting the carcass data itself takes a separate
        ''' call such as GetCarcassMSAData.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/CheckCarcassExists", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function CheckCarcassExists(ByVal lngKillNumber As Long) As Boolean
        
        ''' <summary>
        ''' The side is passed as free text, and the weight comes back as a Single, so values carry
        ''' single-precision rounding.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/GetCarcassWeight", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetCarcassWeight(ByVal lngKillNumber As Long, ByVal strSide As String) As Single
        
        ''' <summary>
        ''' The count comes back as a String, so callers must parse it. The parameter is spelled
        ''' lngKillnumber, unlike the other kill-number parameters; XML element names are
        ''' case-sensitive, so changing its case alone would change what is sent.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/GetGradedCount", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetGradedCount(ByVal lngKillnumber As Long) As String
        
        ''' <summary>
        ''' The DataSet is written as XML through its own serialization, which includes its schema.
        ''' Large order data can therefore exceed the binding's message size quota and fail before
        ''' reaching the service.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/UploadOrderPicked", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function UploadOrderPicked(ByVal lngOrderNumber As Long, ByVal dsOrderData As System.Data.DataSet) As Boolean
        
        ''' <summary>
        ''' Search results come back as one String, not as a DataSet, so callers parse the text
        ''' themselves.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/SearchCustomerByString", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function SearchCustomerByString(ByVal strSearch As String) As String
        
        ''' <summary>
        ''' Returns a Long instead of the Boolean success flag most save calls use. The operator
        ''' code comes second here, while the goods calls below take it last.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/InsertNewDelivery", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function InsertNewDelivery(ByVal strTruckRego As String, ByVal intOperatorCode As Integer, ByVal lngCustomerID As Long, ByVal strNote As String) As Long
        
        ''' <summary>
        ''' Has the same shape as InsertNewGoodsDespatched: order number, party, note, then operator
        ''' code. Mixing up the two calls still compiles, so the operation name is the only guard.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/InsertNewGoodsReceived", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function InsertNewGoodsReceived(ByVal strOrderNo As String, ByVal strSupplier As String, ByVal strNote As String, ByVal intOperatorCode As Integer) As Long
        
        ''' <summary>
        ''' The customer is passed here as a name string, whereas InsertNewDelivery takes a numeric
        ''' customer ID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/InsertNewGoodsDespatched", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function InsertNewGoodsDespatched(ByVal strOrderNo As String, ByVal strCustomer As String, ByVal strNote As String, ByVal intOperatorCode As Integer) As Long
        
        ''' <summary>
        ''' Takes a whole DataSet plus a company ID and reports only a Boolean. Callers get no
        ''' per-row outcome from this call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/InsertNewOrder", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function InsertNewOrder(ByVal dsOrder As System.Data.DataSet, ByVal lngCompanyID As Long) As Boolean
        
        ''' <summary>
        ''' Sends a lone DataTable, which cannot be serialized unless its TableName is set. The
        ''' structured OrderInsertDetails reply carries more than the Boolean that InsertNewOrder
        ''' returns.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/InsertNewOrderWithDate", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function InsertNewOrderWithDate(ByVal dtOrder As System.Data.DataTable, ByVal lngCustomerID As Long, ByVal dtDeliveryDate As Date) As OrderInsertDetails
        
        ''' <summary>
        ''' The SQL text travels as a single string and only a Boolean comes back. Row counts or
        ''' errors are visible only as False or as a fault.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/ExecuteSQLStatement", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function ExecuteSQLStatement(ByVal strSQL As String) As Boolean
        
        ''' <summary>
        ''' Has the same signature as ExecuteSQLStatement; only the Action string chooses which
        ''' server operation runs the text.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/ExecuteSQLStatementSMS", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function ExecuteSQLStatementSMS(ByVal strSQL As String) As Boolean
        
        ''' <summary>
        ''' TableName is typed Object, so XmlSerializer tags its runtime type in the message. A
        ''' value of a type the serializer was not told about cannot be sent; a plain string or
        ''' number works.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/UpdateDataSet", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function UpdateDataSet(ByVal ConnectionName As String, ByVal insertCommandName As String, ByVal deleteCommandName As String, ByVal updateCommandName As String, ByVal ds As System.Data.DataSet, ByVal TableName As Object) As Boolean
        
        ''' <summary>
        ''' Each element of selectCommandParms is typed Object and serialized with its runtime type.
        ''' The parameter array must therefore hold simple values the serializer knows.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/GetDataSet", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetDataSet(ByVal ConnectionName As String, ByVal selectCommandName As String, ByVal selectCommandParms() As Object) As System.Data.DataSet
        
        ''' <summary>
        ''' Takes raw SQL instead of the connection and command names GetDataSet uses, and returns
        ''' the whole result as one DataSet message.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/GetDataSet2", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetDataSet2(ByVal strSQL As String) As System.Data.DataSet
        
        ''' <summary>
        ''' Mirrors GetDataSet2 under a different Action, just as ExecuteSQLStatementSMS mirrors
        ''' ExecuteSQLStatement.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/GetDataSetSMS", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetDataSetSMS(ByVal strSQL As String) As System.Data.DataSet
        
        ''' <summary>
        ''' Returns an Integer, unlike the Boolean results of ExecuteSQLStatement. Its Object
        ''' parameter array has the same serialization limits as GetDataSet.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/ExecuteNonQuery", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function ExecuteNonQuery(ByVal ConnectionName As String, ByVal spName As String, ByVal spParms() As Object) As Integer
        
        ''' <summary>
        ''' Quantity and weight are both Single. The Long result is what the pallet calls below take
        ''' as lngPalletID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/InsertNewPallet", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function InsertNewPallet(ByVal strProductCode As String, ByVal sngQuantity As Single, ByVal sngWeight As Single, ByVal intOperatorCode As Integer) As Long
        
        ''' <summary>
        ''' Like the other print calls, reports only a Boolean. Whether a label physically printed
        ''' is not visible beyond that flag.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/PrintPalletLabel", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function PrintPalletLabel(ByVal lngPalletID As Long) As Boolean
        
        ''' <summary>
        ''' Keyed by batch ID, a value no operation in this contract returns directly.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/PrintBatchLabel", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function PrintBatchLabel(ByVal lngBatchID As Long) As Boolean
        
        ''' <summary>
        ''' Takes a numeric customer ID, the same kind of value InsertNewDelivery receives.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/PrintCustomerLabel", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function PrintCustomerLabel(ByVal lngCustomerID As Long) As Boolean
        
        ''' <summary>
        ''' Takes only the pallet ID, so the totals are worked out from data held by the service,
        ''' not from values the caller sends.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/CalcPalletTotals", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function CalcPalletTotals(ByVal lngPalletID As Long) As Boolean
        
        ''' <summary>
        ''' The EAN is a 64-bit Long, so long barcode numbers fit without overflow. The ten flat
        ''' arguments have the same swap risk as SaveCarcassMSAData.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/InsertBoningRoomTransactionLimited", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function InsertBoningRoomTransactionLimited(ByVal strProductCode As String, ByVal lngProductEAN As Long, ByVal strGradeCode As String, ByVal blnFresh As Boolean, ByVal strPackageCode As String, ByVal intPieces As Integer, ByVal sngWeight As Single, ByVal blnExport As Boolean, ByVal blnCarton As Boolean, ByVal intOperator As Integer) As Long
        
        ''' <summary>
        ''' Has no arguments or result, but it is not one-way. The caller still blocks until the
        ''' reply arrives, and a fault still surfaces as an exception.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/ProcessGoodsReceived", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Sub ProcessGoodsReceived()
        
        ''' <summary>
        ''' Behaves like ProcessGoodsReceived: a request-reply call with an empty reply body.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/ProcessGoodsDespatched", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Sub ProcessGoodsDespatched()
        
        ''' <summary>
        ''' Another argument-free request-reply call. A timeout on a long-running service step
        ''' appears to the caller as a communication exception.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/ProcessSubOperation", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Sub ProcessSubOperation()
        
        ''' <summary>
        ''' The quantity is a 32-bit Integer passed alongside the order ID. No result comes back
        ''' beyond a normal reply or a fault.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/SMSPrintCustomerOrderDetails", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Sub SMSPrintCustomerOrderDetails(ByVal lngOrderID As Long, ByVal intQTYPrint As Integer)
        
        ''' <summary>
        ''' Takes the RFID as a string, so leading zeros or letters are kept as sent. The result is
        ''' a DataSet whose shape the contract does not fix.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/CheckNLISExceptions", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function CheckNLISExceptions(ByVal strRFID As String) As System.Data.DataSet
        
        ''' <summary>
        ''' The result is typed Object. XmlSerializer yields a known type when the reply names one,
        ''' otherwise an array of XML nodes, so callers must check the type before casting.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/UpdateProductLevelCount", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function UpdateProductLevelCount(ByVal strProductCode As String, ByVal sngWeight As Single, ByVal sngCount As Single) As Object
        
        ''' <summary>
        ''' Keyed by product code string, and returns the data as a DataSet rather than a single
        ''' Date.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/GetProductDate", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetProductDate(ByVal strProductCode As String) As System.Data.DataSet
        
        ''' <summary>
        ''' The only argument is a Date, sent as xs:dateTime. The returned DataSet may hold several
        ''' tables.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/DownloadTablesLotInformation", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function DownloadTablesLotInformation(ByVal dt As Date) As System.Data.DataSet
        
        ''' <summary>
        ''' Returns Object, with the same casting caveat as UpdateProductLevelCount.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/UploadNewMobileOrders", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function UploadNewMobileOrders(ByVal ds As System.Data.DataSet) As Object
        
        ''' <summary>
        ''' Adds a Date to the uploaded DataSet; the result is again an untyped Object.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/UploadFixedCustomerOrder", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function UploadFixedCustomerOrder(ByVal ds As System.Data.DataSet, ByVal dteDate As Date) As Object
        
        ''' <summary>
        ''' Sends the looked-up RFID plus the fields to update, and returns a String array. Callers
        ''' depend on the element order the service writes, which the contract does not describe.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/CheckNLISExceptionsKnockingBox", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function CheckNLISExceptionsKnockingBox(ByVal strRFID As String, ByVal upRFID As String, ByVal upSex As String, ByVal upDentition As Integer, ByVal upEarTag As String, ByVal upNote As String) As String()
        
        ''' <summary>
        ''' Takes no argument and returns a Decimal, so the weight keeps exact decimal digits rather
        ''' than Single rounding.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/GetBoningRoomEntryCarcassWeight", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function GetBoningRoomEntryCarcassWeight() As Decimal
        
        ''' <summary>
        ''' Does the same sync as Sync_Products_DataTable but wraps the data in a DataSet. Either
        ''' way the reply is a String.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/Sync_Products_Dataset", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function Sync_Products_Dataset(ByVal dsProducts As System.Data.DataSet) As String
        
        ''' <summary>
        ''' The DataTable needs a TableName set before sending, as with InsertNewOrderWithDate.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/Sync_Products_DataTable", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function Sync_Products_DataTable(ByVal dt As System.Data.DataTable) As String
        
        ''' <summary>
        ''' Returns one StockLevel object for a single code.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/QueryProduct", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function QueryProduct(ByVal strProductCode As String) As StockLevel
        
        ''' <summary>
        ''' Sends all codes in one message and returns a StockLevel array. One round trip replaces a
        ''' QueryProduct call per code.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/QueryProductsMultiple", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function QueryProductsMultiple(ByVal lstProductCodes() As String) As StockLevel()
        
        ''' <summary>
        ''' Every gift card call takes strAuthKey as its first argument and returns a
        ''' RemoteGiftCard. Lookup here is by numeric ID.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/QueryGiftCardByID", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function QueryGiftCardByID(ByVal strAuthKey As String, ByVal intGiftCardID As Integer) As RemoteGiftCard
        
        ''' <summary>
        ''' Looks a card up by its code string instead of its ID. Both lookups return the same
        ''' RemoteGiftCard type.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/QueryGiftCardByCode", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function QueryGiftCardByCode(ByVal strAuthKey As String, ByVal strCode As String) As RemoteGiftCard
        
        ''' <summary>
        ''' Names the site making the change, as every gift card call that alters a card does.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/ActivateGiftCard", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function ActivateGiftCard(ByVal strAuthKey As String, ByVal intGiftCardID As Integer, ByVal strSiteName As String) As RemoteGiftCard
        
        ''' <summary>
        ''' The value is a Decimal, so money amounts keep exact cents in transit.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/CreateGiftCard", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function CreateGiftCard(ByVal strAuthKey As String, ByVal strCode As String, ByVal decValue As Decimal, ByVal strSiteName As String) As RemoteGiftCard
        
        ''' <summary>
        ''' Unlike the other gift card calls, takes a single request object and returns a response
        ''' object. Adding a field means changing those types rather than this signature.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/CreateGiftCardWithExpiry", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function CreateGiftCardWithExpiry(ByVal request As CreateGiftCardWithExpiryRequest) As CreateGiftCardWithExpiryResponse
        
        ''' <summary>
        ''' Combines activation with setting a Decimal value, where ActivateGiftCard takes no
        ''' amount.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/ActivateGiftCardWithValue", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function ActivateGiftCardWithValue(ByVal strAuthKey As String, ByVal intGiftCardID As Integer, ByVal decValue As Decimal, ByVal strSiteName As String) As RemoteGiftCard
        
        ''' <summary>
        ''' The amount is a Decimal. The returned RemoteGiftCard reflects the card as the service
        ''' reports it after the call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/DeductValueFromGiftCard", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function DeductValueFromGiftCard(ByVal strAuthKey As String, ByVal intGiftCardID As Integer, ByVal decAmount As Decimal, ByVal strSiteName As String) As RemoteGiftCard
        
        ''' <summary>
        ''' Has the same signature as DeductValueFromGiftCard, so only the operation chosen decides
        ''' whether value is added or removed.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/AddValueToGiftCard", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function AddValueToGiftCard(ByVal strAuthKey As String, ByVal intGiftCardID As Integer, ByVal decAmount As Decimal, ByVal strSiteName As String) As RemoteGiftCard
        
        ''' <summary>
        ''' Uses request and response objects like CreateGiftCardWithExpiry, not flat arguments.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org//PCSWebServices/SetGiftCardExpiry", ReplyAction:="*"),  _
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=true)>  _
        Function SetGiftCardExpiry(ByVal request As SetGiftCardExpiryRequest) As SetGiftCardExpiryResponse
        
    End Interface
    
End Namespace
