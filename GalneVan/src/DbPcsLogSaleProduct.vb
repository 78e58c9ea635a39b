' Represents one sale product row as an object with 36 column-backed fields, each exposed through
' a property. A row read from SQL Server comes in through the protected SqlDataReader constructor,
' which reads columns by position only, so any SELECT feeding it must list EscapedSelectFields in
' exactly that order. A row built in code comes from the parameterless constructor, which gives it
' a fresh Guid key and marks it new. After either constructor, the setters handle change tracking.
' Each setter compares the incoming value with the stored one. Only when the value really changes
' does it store it, set the shared dirty flag and pass the property name to RaisePropertyChanged.
Imports System.Data
Imports System.Data.SqlClient

Imports System.ComponentModel

Partial Public Class DbPcsLogSaleProduct
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Raised through RaisePropertyChanged from the setters, and only when a value actually
    ''' changes. Both constructors write the fields directly, so creating or loading an object
    ''' raises nothing and listeners see only later edits.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Const SQLTIMEOUT = 30

    ' Flag has to be hardcoded with identical value on database side. 
    ' This value cannot be changed or should be used to create a second version of temp type & procedure to use.
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    ' member variables. This may be changed in the partial classes
    Private m_gLogSalesProductsID As Guid
    Private m_gLogSalesID As Guid
    Private m_dLogSalesProductsTimestamp As System.DateTime
    Private m_bytLogSalesProductsStatus As Byte
    Private m_lngfldSaleID As Long
    Private m_intfldSaleProductID As Integer
    ''' <summary>
    ''' May hold Nothing: the reader constructor maps a NULL code column to Nothing rather than to
    ''' an empty string.
    ''' </summary>
    Private m_strfldSaleProductCode As String
    Private m_decfldSaleProductWeight As Decimal
    Private m_decfldSaleProductPrice As Decimal
    Private m_intfldSaleProductQuantity As Integer
    ''' <summary>
    ''' Loaded without a DBNull check, so a row whose description column is NULL cannot be read into
    ''' this object.
    ''' </summary>
    Private m_strfldSaleProductDescription As String
    ''' <summary>
    ''' Fields typed with ? match columns that the reader constructor tests for DBNull. Nothing in
    ''' them means the column was NULL, which is distinct from 0 or False.
    ''' </summary>
    Private m_decfldSaleProductTax As Decimal?
    Private m_decfldSaleProductPriceOrg As Decimal?
    Private m_decfldSaleProductPricePerUnit As Decimal?
    Private m_blnfldSaleProductManualWeight As Boolean?
    ''' <summary>
    ''' Plain Boolean, unlike the manual-weight and weight-based flags beside it, so it has no NULL
    ''' state and starts as False on a new object.
    ''' </summary>
    Private m_blnfldSaleProductManualPrice As Boolean
    Private m_blnfldSaleProductWeightBased As Boolean?
    Private m_decfldSaleProductCostPrice As Decimal?
    Private m_intGiftCardID As Integer?
    Private m_strScannedBarcode As String
    Private m_blnIsWeightCalculated As Boolean?
    Private m_intParentSaleProductID As Integer?
    Private m_gPosKitItemID As Guid?
    Private m_gPosKitID As Guid?
    Private m_strNotes As String
    Private m_blnIsSpecial As Boolean?
    Private m_decPriceBreakPricePerUnitIncTax As Decimal?
    Private m_decPriceBreakTaxPerItem As Decimal?
    Private m_blnTaxable As Boolean?
    Private m_strProductPLU As String
    Private m_blnPrinted As Boolean?
    Private m_strGiftCardCode As String
    Private m_blnIsPriceBreak As Boolean?
    Private m_gPosProductOptionID As Guid?
    Private m_blnIsSurchargeRow As Boolean?
    Private m_blnIsDiscountable As Boolean?

    ' store other object info
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Both flags start False by type default. The parameterless constructor sets m_blnIsNew, and
    ''' every setter except LogSalesProductsID sets m_blnIsDirty. Nothing in this class clears
    ''' either flag.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    ' fields to return in a select query - the order must match New(drReader As SqlDataReader) below
    Public Shared ReadOnly EscapedSelectFields() As String = {
    "[LogSalesProductsID]",    ' 0
    "[LogSalesID]",    ' 1
    "[LogSalesProductsTimestamp]",    ' 2
    "[LogSalesProductsStatus]",    ' 3
    "[fldSaleID]",    ' 4
    "[fldSaleProductID]",    ' 5
    "[fldSaleProductCode]",    ' 6
    "[fldSaleProductWeight]",    ' 7
    "[fldSaleProductPrice]",    ' 8
    "[fldSaleProductQuantity]",    ' 9
    "[fldSaleProductDescription]",    ' 10
    "[fldSaleProductTax]",    ' 11
    "[fldSaleProductPriceOrg]",    ' 12
    "[fldSaleProductPricePerUnit]",    ' 13
    "[fldSaleProductManualWeight]",    ' 14
    "[fldSaleProductManualPrice]",    ' 15
    "[fldSaleProductWeightBased]",    ' 16
    "[fldSaleProductCostPrice]",    ' 17
    "[GiftCardID]",    ' 18
    "[ScannedBarcode]",    ' 19
    "[IsWeightCalculated]",    ' 20
    "[ParentSaleProductID]",    ' 21
    "[PosKitItemID]",    ' 22
    "[PosKitID]",    ' 23
    "[Notes]",    ' 24
    "[IsSpecial]",    ' 25
    "[PriceBreakPricePerUnitIncTax]",    ' 26
    "[PriceBreakTaxPerItem]",    ' 27
    "[Taxable]",    ' 28
    "[ProductPLU]",    ' 29
    "[Printed]",    ' 30
    "[GiftCardCode]",    ' 31
    "[IsPriceBreak]",    ' 32
    "[PosProductOptionID]",    ' 33
    "[IsSurchargeRow]",    ' 34
    "[IsDiscountable]" ' 35
    }

    ''' <summary>
    ''' The key property. Changing it raises PropertyChanged, but unlike every other setter here it
    ''' leaves m_blnIsDirty untouched. A row whose only edit is a new ID therefore still reads as
    ''' clean.
    ''' </summary>
    Public Property LogSalesProductsID() As Guid
        Get
            Return m_gLogSalesProductsID
        End Get
        Set(value As Guid)
            If Not Equals(m_gLogSalesProductsID, value) Then
                m_gLogSalesProductsID = value
                RaisePropertyChanged("LogSalesProductsID")
            End If
        End Set
    End Property

    Public Property LogSalesID() As Guid
        Get
            Return m_gLogSalesID
        End Get
        Set(value As Guid)
            ' Equals here resolves to the shared Object.Equals, which boxes both values and
            ' compares them with the type's own equality. Assigning the current value again skips
            ' the store, the dirty flag and the event. Every setter in the class uses the same
            ' guard.
            If Not Equals(m_gLogSalesID, value) Then
                m_gLogSalesID = value
                m_blnIsDirty = True
                RaisePropertyChanged("LogSalesID")
            End If
        End Set
    End Property

    Public Property LogSalesProductsTimestamp() As System.DateTime
        Get
            Return m_dLogSalesProductsTimestamp
        End Get
        Set(value As System.DateTime)
            ' DateTime equality compares ticks only and ignores Kind. Assigning a value with the
            ' same tick count but a different Kind counts as no change, so the stored Kind stays
            ' as it was and no event fires.
            If Not Equals(m_dLogSalesProductsTimestamp, value) Then
                m_dLogSalesProductsTimestamp = value
                m_blnIsDirty = True
                RaisePropertyChanged("LogSalesProductsTimestamp")
            End If
        End Set
    End Property

    Public Property LogSalesProductsStatus() As Byte
        Get
            Return m_bytLogSalesProductsStatus
        End Get
        Set(value As Byte)
            If Not Equals(m_bytLogSalesProductsStatus, value) Then
                m_bytLogSalesProductsStatus = value
                m_blnIsDirty = True
                RaisePropertyChanged("LogSalesProductsStatus")
            End If
        End Set
    End Property

    Public Property fldSaleID() As Long
        Get
            Return m_lngfldSaleID
        End Get
        Set(value As Long)
            If Not Equals(m_lngfldSaleID, value) Then
                m_lngfldSaleID = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSaleID")
            End If
        End Set
    End Property

    Public Property fldSaleProductID() As Integer
        Get
            Return m_intfldSaleProductID
        End Get
        Set(value As Integer)
            If Not Equals(m_intfldSaleProductID, value) Then
                m_intfldSaleProductID = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSaleProductID")
            End If
        End Set
    End Property

    Public Property fldSaleProductCode() As String
        Get
            Return m_strfldSaleProductCode
        End Get
        Set(value As String)
            ' Object.Equals on strings is ordinal and case-sensitive, and it treats Nothing and an
            ' empty string as different. Changing Nothing to "" or "abc" to "ABC" both mark the
            ' row dirty and raise the event.
            If Not Equals(m_strfldSaleProductCode, value) Then
                m_strfldSaleProductCode = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSaleProductCode")
            End If
        End Set
    End Property

    Public Property fldSaleProductWeight() As Decimal
        Get
            Return m_decfldSaleProductWeight
        End Get
        Set(value As Decimal)
            ' Decimal equality ignores scale. Replacing a stored 1.5 with 1.50 is seen as no
            ' change, so the field keeps scale 1, stays clean and raises nothing.
            If Not Equals(m_decfldSaleProductWeight, value) Then
                m_decfldSaleProductWeight = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSaleProductWeight")
            End If
        End Set
    End Property

    Public Property fldSaleProductPrice() As Decimal
        Get
            Return m_decfldSaleProductPrice
        End Get
        Set(value As Decimal)
            If Not Equals(m_decfldSaleProductPrice, value) Then
                m_decfldSaleProductPrice = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSaleProductPrice")
            End If
        End Set
    End Property

    Public Property fldSaleProductQuantity() As Integer
        Get
            Return m_intfldSaleProductQuantity
        End Get
        Set(value As Integer)
            If Not Equals(m_intfldSaleProductQuantity, value) Then
                m_intfldSaleProductQuantity = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSaleProductQuantity")
            End If
        End Set
    End Property

    Public Property fldSaleProductDescription() As String
        Get
            Return m_strfldSaleProductDescription
        End Get
        Set(value As String)
            If Not Equals(m_strfldSaleProductDescription, value) Then
                m_strfldSaleProductDescription = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSaleProductDescription")
            End If
        End Set
    End Property

    Public Property fldSaleProductTax() As Decimal?
        Get
            Return m_decfldSaleProductTax
        End Get
        Set(value As Decimal?)
            ' A Decimal? without a value boxes to Nothing, and Equals(Nothing, Nothing) is True,
            ' so clearing an already empty value does nothing. Going from Nothing to 0 is a real
            ' change that marks the row dirty. A Decimal? with a value boxes to a plain Decimal
            ' and follows the scale-blind comparison above.
            If Not Equals(m_decfldSaleProductTax, value) Then
                m_decfldSaleProductTax = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSaleProductTax")
            End If
        End Set
    End Property

    Public Property fldSaleProductPriceOrg() As Decimal?
        Get
            Return m_decfldSaleProductPriceOrg
        End Get
        Set(value As Decimal?)
            If Not Equals(m_decfldSaleProductPriceOrg, value) Then
                m_decfldSaleProductPriceOrg = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSaleProductPriceOrg")
            End If
        End Set
    End Property

    Public Property fldSaleProductPricePerUnit() As Decimal?
        Get
            Return m_decfldSaleProductPricePerUnit
        End Get
        Set(value As Decimal?)
            If Not Equals(m_decfldSaleProductPricePerUnit, value) Then
                m_decfldSaleProductPricePerUnit = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSaleProductPricePerUnit")
            End If
        End Set
    End Property

    Public Property fldSaleProductManualWeight() As Boolean?
        Get
            Return m_blnfldSaleProductManualWeight
        End Get
        Set(value As Boolean?)
            ' Three states here. Moving from Nothing to False counts as a change, whereas the
            ' plain Boolean ManualPrice setter treats False on a new object as equal to its
            ' default.
            If Not Equals(m_blnfldSaleProductManualWeight, value) Then
                m_blnfldSaleProductManualWeight = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSaleProductManualWeight")
            End If
        End Set
    End Property

    Public Property fldSaleProductManualPrice() As Boolean
        Get
            Return m_blnfldSaleProductManualPrice
        End Get
        Set(value As Boolean)
            ' On a new object the field is already False, so assigning False is ignored and the
            ' row stays clean until True is set.
            If Not Equals(m_blnfldSaleProductManualPrice, value) Then
                m_blnfldSaleProductManualPrice = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSaleProductManualPrice")
            End If
        End Set
    End Property

    Public Property fldSaleProductWeightBased() As Boolean?
        Get
            Return m_blnfldSaleProductWeightBased
        End Get
        Set(value As Boolean?)
            If Not Equals(m_blnfldSaleProductWeightBased, value) Then
                m_blnfldSaleProductWeightBased = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSaleProductWeightBased")
            End If
        End Set
    End Property

    Public Property fldSaleProductCostPrice() As Decimal?
        Get
            Return m_decfldSaleProductCostPrice
        End Get
        Set(value As Decimal?)
            If Not Equals(m_decfldSaleProductCostPrice, value) Then
                m_decfldSaleProductCostPrice = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldSaleProductCostPrice")
            End If
        End Set
    End Property

    Public Property GiftCardID() As Integer?
        Get
            Return m_intGiftCardID
        End Get
        Set(value As Integer?)
            If Not Equals(m_intGiftCardID, value) Then
                m_intGiftCardID = value
                m_blnIsDirty = True
                RaisePropertyChanged("GiftCardID")
            End If
        End Set
    End Property

    Public Property ScannedBarcode() As String
        Get
            Return m_strScannedBarcode
        End Get
        Set(value As String)
            If Not Equals(m_strScannedBarcode, value) Then
                m_strScannedBarcode = value
                m_blnIsDirty = True
                RaisePropertyChanged("ScannedBarcode")
            End If
        End Set
    End Property

    Public Property IsWeightCalculated() As Boolean?
        Get
            Return m_blnIsWeightCalculated
        End Get
        Set(value As Boolean?)
            If Not Equals(m_blnIsWeightCalculated, value) Then
                m_blnIsWeightCalculated = value
                m_blnIsDirty = True
                RaisePropertyChanged("IsWeightCalculated")
            End If
        End Set
    End Property

    Public Property ParentSaleProductID() As Integer?
        Get
            Return m_intParentSaleProductID
        End Get
        Set(value As Integer?)
            If Not Equals(m_intParentSaleProductID, value) Then
                m_intParentSaleProductID = value
                m_blnIsDirty = True
                RaisePropertyChanged("ParentSaleProductID")
            End If
        End Set
    End Property

    Public Property PosKitItemID() As Guid?
        Get
            Return m_gPosKitItemID
        End Get
        Set(value As Guid?)
            ' A Guid? with a value boxes to a plain Guid, and an empty one boxes to Nothing.
            ' Nothing and Guid.Empty are therefore different values, and switching between them
            ' marks the row dirty.
            If Not Equals(m_gPosKitItemID, value) Then
                m_gPosKitItemID = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosKitItemID")
            End If
        End Set
    End Property

    Public Property PosKitID() As Guid?
        Get
            Return m_gPosKitID
        End Get
        Set(value As Guid?)
            If Not Equals(m_gPosKitID, value) Then
                m_gPosKitID = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosKitID")
            End If
        End Set
    End Property

    Public Property Notes() As String
        Get
            Return m_strNotes
        End Get
        Set(value As String)
            If Not Equals(m_strNotes, value) Then
                m_strNotes = value
                m_blnIsDirty = True
                RaisePropertyChanged("Notes")
            End If
        End Set
    End Property

    Public Property IsSpecial() As Boolean?
        Get
            Return m_blnIsSpecial
        End Get
        Set(value As Boolean?)
            If Not Equals(m_blnIsSpecial, value) Then
                m_blnIsSpecial = value
                m_blnIsDirty = True
                RaisePropertyChanged("IsSpecial")
            End If
        End Set
    End Property

    Public Property PriceBreakPricePerUnitIncTax() As Decimal?
        Get
            Return m_decPriceBreakPricePerUnitIncTax
        End Get
        Set(value As Decimal?)
            If Not Equals(m_decPriceBreakPricePerUnitIncTax, value) Then
                m_decPriceBreakPricePerUnitIncTax = value
                m_blnIsDirty = True
                RaisePropertyChanged("PriceBreakPricePerUnitIncTax")
            End If
        End Set
    End Property

    Public Property PriceBreakTaxPerItem() As Decimal?
        Get
            Return m_decPriceBreakTaxPerItem
        End Get
        Set(value As Decimal?)
            If Not Equals(m_decPriceBreakTaxPerItem, value) Then
                m_decPriceBreakTaxPerItem = value
                m_blnIsDirty = True
                RaisePropertyChanged("PriceBreakTaxPerItem")
            End If
        End Set
    End Property

    Public Property Taxable() As Boolean?
        Get
            Return m_blnTaxable
        End Get
        Set(value As Boolean?)
            If Not Equals(m_blnTaxable, value) Then
                m_blnTaxable = value
                m_blnIsDirty = True
                RaisePropertyChanged("Taxable")
            End If
        End Set
    End Property

    Public Property ProductPLU() As String
        Get
            Return m_strProductPLU
        End Get
        Set(value As String)
            If Not Equals(m_strProductPLU, value) Then
                m_strProductPLU = value
                m_blnIsDirty = True
                RaisePropertyChanged("ProductPLU")
            End If
        End Set
    End Property

    Public Property Printed() As Boolean?
        Get
            Return m_blnPrinted
        End Get
        Set(value As Boolean?)
            If Not Equals(m_blnPrinted, value) Then
                m_blnPrinted = value
                m_blnIsDirty = True
                RaisePropertyChanged("Printed")
            End If
        End Set
    End Property

    Public Property GiftCardCode() As String
        Get
            Return m_strGiftCardCode
        End Get
        Set(value As String)
            If Not Equals(m_strGiftCardCode, value) Then
                m_strGiftCardCode = value
                m_blnIsDirty = True
                RaisePropertyChanged("GiftCardCode")
            End If
        End Set
    End Property

    Public Property IsPriceBreak() As Boolean?
        Get
            Return m_blnIsPriceBreak
        End Get
        Set(value As Boolean?)
            If Not Equals(m_blnIsPriceBreak, value) Then
                m_blnIsPriceBreak = value
                m_blnIsDirty = True
                RaisePropertyChanged("IsPriceBreak")
            End If
        End Set
    End Property

    Public Property PosProductOptionID() As Guid?
        Get
            Return m_gPosProductOptionID
        End Get
        Set(value As Guid?)
            If Not Equals(m_gPosProductOptionID, value) Then
                m_gPosProductOptionID = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosProductOptionID")
            End If
        End Set
    End Property

    Public Property IsSurchargeRow() As Boolean?
        Get
            Return m_blnIsSurchargeRow
        End Get
        Set(value As Boolean?)
            If Not Equals(m_blnIsSurchargeRow, value) Then
                m_blnIsSurchargeRow = value
                m_blnIsDirty = True
                RaisePropertyChanged("IsSurchargeRow")
            End If
        End Set
    End Property

    Public Property IsDiscountable() As Boolean?
        Get
            Return m_blnIsDiscountable
        End Get
        Set(value As Boolean?)
            If Not Equals(m_blnIsDiscountable, value) Then
                m_blnIsDiscountable = value
                m_blnIsDirty = True
                RaisePropertyChanged("IsDiscountable")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts an unsaved row: a fresh Guid from Guid.NewGuid, so each new object has a distinct
    ''' key, and m_blnIsNew set to True. The key is written to the field, bypassing the setter, so
    ''' no event fires. Every other field keeps its type default: Nothing for strings and ? types, 0
    ''' for numbers, False for Boolean and DateTime.MinValue for the timestamp.
    ''' </summary>
    Public Sub New()
        ' set members to default values for this object
        m_gLogSalesProductsID = Guid.NewGuid
        ' set object flags
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' The reader must already be positioned on a row, which means Read has returned True, and its
    ''' columns must follow EscapedSelectFields by index. Values are taken by ordinal alone. A
    ''' SELECT with columns reordered would put values into the wrong fields or fail with a cast
    ''' error.
    ''' </summary>
    Protected Sub New(drReader As SqlDataReader)
        ' load the members from the SqlDataReader
        m_gLogSalesProductsID = drReader(0)
        ' Columns 0 to 5, 7 to 10 and 15 are assigned through implicit conversion from Object with
        ' no DBNull check. A NULL in any of them cannot convert, and the constructor throws
        ' InvalidCastException.
        m_gLogSalesID = drReader(1)
        m_dLogSalesProductsTimestamp = drReader(2)
        m_bytLogSalesProductsStatus = drReader(3)
        m_lngfldSaleID = drReader(4)
        m_intfldSaleProductID = drReader(5)
        ' The If expression yields Object, which is then converted to String. A NULL column
        ' therefore loads as Nothing, never as an empty string.
        m_strfldSaleProductCode = If(drReader.IsDBNull(6), Nothing, drReader(6))
        m_decfldSaleProductWeight = drReader(7)
        m_decfldSaleProductPrice = drReader(8)
        m_intfldSaleProductQuantity = drReader(9)
        m_strfldSaleProductDescription = drReader(10)
        ' The CType(Nothing, Decimal?) makes the If expression's type Decimal?. Written as a bare
        ' Nothing, the type would be inferred as Decimal and a NULL tax would load as 0 rather
        ' than as no value. The same cast protects every Boolean?, Integer? and Guid? line below.
        m_decfldSaleProductTax = If(drReader.IsDBNull(11), CType(Nothing, Decimal?), CDec(drReader(11)))
        m_decfldSaleProductPriceOrg = If(drReader.IsDBNull(12), CType(Nothing, Decimal?), CDec(drReader(12)))
        m_decfldSaleProductPricePerUnit = If(drReader.IsDBNull(13), CType(Nothing, Decimal?), CDec(drReader(13)))
        m_blnfldSaleProductManualWeight = If(drReader.IsDBNull(14), CType(Nothing, Boolean?), CBool(drReader(14)))
        ' Read directly into a plain Boolean, so this bit column must be non-NULL in every row
        ' loaded here.
        m_blnfldSaleProductManualPrice = drReader(15)
        m_blnfldSaleProductWeightBased = If(drReader.IsDBNull(16), CType(Nothing, Boolean?), CBool(drReader(16)))
        m_decfldSaleProductCostPrice = If(drReader.IsDBNull(17), CType(Nothing, Decimal?), CDec(drReader(17)))
        ' CInt converts the boxed column value. A stored value outside the Integer range would
        ' make it throw OverflowException.
        m_intGiftCardID = If(drReader.IsDBNull(18), CType(Nothing, Integer?), CInt(drReader(18)))
        m_strScannedBarcode = If(drReader.IsDBNull(19), Nothing, drReader(19))
        m_blnIsWeightCalculated = If(drReader.IsDBNull(20), CType(Nothing, Boolean?), CBool(drReader(20)))
        m_intParentSaleProductID = If(drReader.IsDBNull(21), CType(Nothing, Integer?), CInt(drReader(21)))
        ' CType unboxes the uniqueidentifier column to Guid, which is then widened to Guid? to
        ' match the If result.
        m_gPosKitItemID = If(drReader.IsDBNull(22), CType(Nothing, Guid?), CType(drReader(22), Guid))
        m_gPosKitID = If(drReader.IsDBNull(23), CType(Nothing, Guid?), CType(drReader(23), Guid))
        m_strNotes = If(drReader.IsDBNull(24), Nothing, drReader(24))
        m_blnIsSpecial = If(drReader.IsDBNull(25), CType(Nothing, Boolean?), CBool(drReader(25)))
        m_decPriceBreakPricePerUnitIncTax = If(drReader.IsDBNull(26), CType(Nothing, Decimal?), CDec(drReader(26)))
        m_decPriceBreakTaxPerItem = If(drReader.IsDBNull(27), CType(Nothing, Decimal?), CDec(drReader(27)))
        m_blnTaxable = If(drReader.IsDBNull(28), CType(Nothing, Boolean?), CBool(drReader(28)))
        m_strProductPLU = If(drReader.IsDBNull(29), Nothing, drReader(29))
        m_blnPrinted = If(drReader.IsDBNull(30), CType(Nothing, Boolean?), CBool(drReader(30)))
        m_strGiftCardCode = If(drReader.IsDBNull(31), Nothing, drReader(31))
        m_blnIsPriceBreak = If(drReader.IsDBNull(32), CType(Nothing, Boolean?), CBool(drReader(32)))
        m_gPosProductOptionID = If(drReader.IsDBNull(33), CType(Nothing, Guid?), CType(drReader(33), Guid))
        m_blnIsSurchargeRow = If(drReader.IsDBNull(34), CType(Nothing, Boolean?), CBool(drReader(34)))
        ' Once the last column is read the object is neither new nor dirty, and no PropertyChanged
        ' event has been raised for any loaded value.
        m_blnIsDiscountable = If(drReader.IsDBNull(35), CType(Nothing, Boolean?), CBool(drReader(35)))
    End Sub

End Class
