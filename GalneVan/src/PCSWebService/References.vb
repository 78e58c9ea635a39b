' Defines three data classes that XmlSerializer maps to and from elements in one shared XML
' namespace, one class per message shape (an order insert result, a gift card and a stock line).
' Each public property wraps a private field, and its setter stores the value and then raises
' PropertyChanged with the property's name, so a bound UI or other listener sees every assignment,
' including those the serializer makes while reading. The XmlElement Order values fix the sequence
' of child elements in the XML. The classes share no state and can be filled in any order.
Option Strict On
Option Explicit On


Namespace PCSWebService
    
    ''' <summary>
    ''' Because any member carries an Order value, XmlSerializer requires every serialized member to
    ''' carry one, so a new property needs the next number (5 here) or serialization throws.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org//PCSWebServices")>  _
    Public Class OrderInsertDetails
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Until assigned, the fields hold the type defaults: False, 0, Nothing for the string and
        ''' Date.MinValue for the dates.
        ''' </summary>
        Private successField As Boolean
        
        Private orderIDField As Long
        
        Private pONumberField As String
        
        Private orderedDateField As Date
        
        Private deliverDateField As Date
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property Success() As Boolean
            Get
                Return Me.successField
            End Get
            Set
                ' Each setter assigns first and notifies second, so a handler reading the property
                ' sees the new value. It notifies even when the value is unchanged.
                Me.successField = value
                ' The name is a string literal, so renaming the property without editing this text
                ' leaves listeners keyed on the old name.
                Me.RaisePropertyChanged("Success")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property OrderID() As Long
            Get
                Return Me.orderIDField
            End Get
            Set
                Me.orderIDField = value
                Me.RaisePropertyChanged("OrderID")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property PONumber() As String
            Get
                Return Me.pONumberField
            End Get
            Set
                Me.pONumberField = value
                Me.RaisePropertyChanged("PONumber")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property OrderedDate() As Date
            Get
                Return Me.orderedDateField
            End Get
            Set
                Me.orderedDateField = value
                Me.RaisePropertyChanged("OrderedDate")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property DeliverDate() As Date
            Get
                Return Me.deliverDateField
            End Get
            Set
                Me.deliverDateField = value
                Me.RaisePropertyChanged("DeliverDate")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Copies the event's hidden backing field PropertyChangedEvent into a local before testing
        ''' it. A handler removed on another thread between the test and the call then cannot cause
        ''' a null reference, and with no subscribers the call is skipped.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Shares the element namespace of OrderInsertDetails. Its nine members use Order values 0 to 8
    ''' in declaration order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org//PCSWebServices")>  _
    Public Class RemoteGiftCard
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private giftCardIDField As Integer
        
        Private codeField As String
        
        ''' <summary>
        ''' Created and Activated are plain Date values, so they are always written. A card whose
        ''' activation was never set serializes Date.MinValue instead of leaving the element out.
        ''' </summary>
        Private createdField As Date
        
        Private activatedField As Date
        
        ''' <summary>
        ''' InitialValue and CurrentValue are Decimal, so amounts such as 25.10 keep exact cents
        ''' instead of binary floating-point rounding. The setters do not relate the two, so
        ''' CurrentValue may exceed InitialValue.
        ''' </summary>
        Private initialValueField As Decimal
        
        Private currentValueField As Decimal
        
        Private activeField As Boolean
        
        Private isVariableField As Boolean
        
        ''' <summary>
        ''' Expiry is the only nullable member in the file, so Nothing is its one way to mean no
        ''' date, unlike the Date fields above.
        ''' </summary>
        Private expiryField As System.Nullable(Of Date)
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property GiftCardID() As Integer
            Get
                Return Me.giftCardIDField
            End Get
            Set
                Me.giftCardIDField = value
                Me.RaisePropertyChanged("GiftCardID")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
                Me.RaisePropertyChanged("Code")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property Created() As Date
            Get
                Return Me.createdField
            End Get
            Set
                Me.createdField = value
                Me.RaisePropertyChanged("Created")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property Activated() As Date
            Get
                Return Me.activatedField
            End Get
            Set
                Me.activatedField = value
                Me.RaisePropertyChanged("Activated")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property InitialValue() As Decimal
            Get
                Return Me.initialValueField
            End Get
            Set
                Me.initialValueField = value
                Me.RaisePropertyChanged("InitialValue")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property CurrentValue() As Decimal
            Get
                Return Me.currentValueField
            End Get
            Set
                Me.currentValueField = value
                Me.RaisePropertyChanged("CurrentValue")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property Active() As Boolean
            Get
                Return Me.activeField
            End Get
            Set
                Me.activeField = value
                Me.RaisePropertyChanged("Active")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property IsVariable() As Boolean
            Get
                Return Me.isVariableField
            End Get
            Set
                Me.isVariableField = value
                Me.RaisePropertyChanged("IsVariable")
            End Set
        End Property
        
        ''' <summary>
        ''' With IsNullable true, a Nothing Expiry is written as an empty element marked
        ''' xsi:nil="true" rather than omitted, and that marker reads back as Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true, Order:=8)>  _
        Public Property Expiry() As System.Nullable(Of Date)
            Get
                Return Me.expiryField
            End Get
            Set
                Me.expiryField = value
                Me.RaisePropertyChanged("Expiry")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Same snapshot-then-invoke pattern as in OrderInsertDetails. Each class declares its own
        ''' copy because none inherits from a shared base.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Same attributes and namespace as the two classes above. Its nine elements use Order values 0
    ''' to 8.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org//PCSWebServices")>  _
    Public Class StockLevel
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private productCodeField As String
        
        Private descriptionField As String
        
        ''' <summary>
        ''' WeightBased is stored next to both Quantity and Weight, but no setter ties them
        ''' together. Either can be nonzero whatever the flag says.
        ''' </summary>
        Private weightBasedField As Boolean
        
        ''' <summary>
        ''' PriceExTax, PriceIncTax and Cost are stored independently, and nothing here derives one
        ''' from another or checks Taxable. A price of 10.00 ex tax with 11.00 inc tax is kept
        ''' exactly as given, as is an inconsistent pair.
        ''' </summary>
        Private priceExTaxField As Decimal
        
        Private priceIncTaxField As Decimal
        
        Private costField As Decimal
        
        Private taxableField As Boolean
        
        ''' <summary>
        ''' Quantity is Decimal rather than an integer type, so fractional amounts such as 2.5
        ''' round-trip exactly.
        ''' </summary>
        Private quantityField As Decimal
        
        Private weightField As Decimal
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property ProductCode() As String
            Get
                Return Me.productCodeField
            End Get
            Set
                Me.productCodeField = value
                Me.RaisePropertyChanged("ProductCode")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
                Me.RaisePropertyChanged("Description")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property WeightBased() As Boolean
            Get
                Return Me.weightBasedField
            End Get
            Set
                Me.weightBasedField = value
                Me.RaisePropertyChanged("WeightBased")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property PriceExTax() As Decimal
            Get
                Return Me.priceExTaxField
            End Get
            Set
                Me.priceExTaxField = value
                Me.RaisePropertyChanged("PriceExTax")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property PriceIncTax() As Decimal
            Get
                Return Me.priceIncTaxField
            End Get
            Set
                Me.priceIncTaxField = value
                Me.RaisePropertyChanged("PriceIncTax")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property Cost() As Decimal
            Get
                Return Me.costField
            End Get
            Set
                Me.costField = value
                Me.RaisePropertyChanged("Cost")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property Taxable() As Boolean
            Get
                Return Me.taxableField
            End Get
            Set
                Me.taxableField = value
                Me.RaisePropertyChanged("Taxable")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property Quantity() As Decimal
            Get
                Return Me.quantityField
            End Get
            Set
                Me.quantityField = value
                Me.RaisePropertyChanged("Quantity")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property Weight() As Decimal
            Get
                Return Me.weightField
            End Get
            Set
                Me.weightField = value
                Me.RaisePropertyChanged("Weight")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Same snapshot-then-invoke pattern as the other two classes. Listeners run on whichever
        ''' thread performs the property assignment.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
