' Represents one sale-product row as a bindable object with change tracking. There are 32 backing
' fields, one per column named in EscapedSelectFields, and each public property wraps one of them.
' A row loaded from a query is built by the reader constructor, which copies columns by ordinal
' straight into the fields, so loading neither raises events nor marks the object dirty. A fresh
' row comes from the parameterless constructor, which sets the new flag. From then on, each setter
' compares the incoming value with the stored one; only when they differ does it store the value,
' set the dirty flag (except for fldSaleID and fldSaleProductID) and raise PropertyChanged through
' RaisePropertyChanged.
Option Explicit On
Option Infer On
Option Strict On
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient

Partial Public Class DbPcsSaleProduct
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Each setter names its property here as a string literal, so renaming a property also means
    ''' updating that literal, or bound listeners will be told about a name that no longer exists.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
   ''' <summary>
   ''' Being Const, this value is compiled into any assembly that reads it, so changing it means
   ''' rebuilding those callers too.
   ''' </summary>
   Public Const SQLTIMEOUT As Integer = 30
   ''' <summary>
   ''' Protected so derived types can use the same string; like the public constant, it is inlined
   ''' at compile time.
   ''' </summary>
   Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"
   ''' <summary>
   ''' Backing fields follow the reader constructor's NULL handling: value-type columns it guards
   ''' with IsDBNull are Nullable here, and guarded strings hold Nothing for NULL.
   ''' </summary>
   Private m_lngfldSaleID As Long
   Private m_intfldSaleProductID As Integer
   Private m_strfldSaleProductCode As String
   Private m_decfldSaleProductWeight As Decimal
   Private m_decfldSaleProductPrice As Decimal
   Private m_intfldSaleProductQuantity As Integer
   Private m_strfldSaleProductDescription As String
   Private m_decfldSaleProductTax As Decimal?
   Private m_decfldSaleProductPriceOrg As Decimal?
   Private m_decfldSaleProductPricePerUnit As Decimal?
   Private m_blnfldSaleProductManualWeight As Boolean?
   ''' <summary>
   ''' Unlike the neighbouring Boolean? flags, this one is a plain Boolean, which matches the reader
   ''' constructor reading its column with no NULL check.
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

    ''' <summary>
    ''' Setting this ID only raises PropertyChanged and never sets m_blnIsDirty, so any check based
    ''' on the dirty flag alone will not see an ID change.
    ''' </summary>
    Public Property fldSaleID As Long
        Get
            Return m_lngfldSaleID
        End Get
        Set(value As Long)
            If Object.Equals(m_lngfldSaleID, value) = False Then
                m_lngfldSaleID = value
                ' The event fires only after the field holds the new value, so a handler that
                ' reads fldSaleID gets the updated ID.
                Me.RaisePropertyChanged("fldSaleID")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Like fldSaleID, a change here raises the event but leaves the dirty flag as it was, so a
    ''' clean object stays clean.
    ''' </summary>
    Public Property fldSaleProductID As Integer
        Get
            Return m_intfldSaleProductID
        End Get
        Set(value As Integer)
            If Object.Equals(m_intfldSaleProductID, value) = False Then
                m_intfldSaleProductID = value
                Me.RaisePropertyChanged("fldSaleProductID")
            End If
        End Set
    End Property
    Public Property fldSaleProductCode As String
        Get
            Return m_strfldSaleProductCode
        End Get
        Set(value As String)
            ' Object.Equals on strings is ordinal and case-sensitive, so changing "abc" to "ABC"
            ' counts as a change, while Nothing compared with Nothing counts as equal.
            If Object.Equals(m_strfldSaleProductCode, value) = False Then
                m_strfldSaleProductCode = value
                ' The dirty flag is set before the event, so a handler reacting to the change
                ' already sees the object as dirty.
                m_blnIsDirty = True
                Me.RaisePropertyChanged("fldSaleProductCode")
            End If
        End Set
    End Property
    Public Property fldSaleProductWeight As Decimal
        Get
            Return m_decfldSaleProductWeight
        End Get
        Set(value As Decimal)
            ' Decimal equality ignores scale: with 1.5 stored, assigning 1.50 compares equal, so
            ' the field keeps 1.5, no event fires and the dirty flag is untouched.
            If Object.Equals(m_decfldSaleProductWeight, value) = False Then
                m_decfldSaleProductWeight = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("fldSaleProductWeight")
            End If
        End Set
    End Property
    Public Property fldSaleProductPrice As Decimal
        Get
            Return m_decfldSaleProductPrice
        End Get
        Set(value As Decimal)
            If Object.Equals(m_decfldSaleProductPrice, value) = False Then
                m_decfldSaleProductPrice = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("fldSaleProductPrice")
            End If
        End Set
    End Property
    Public Property fldSaleProductQuantity As Integer
        Get
            Return m_intfldSaleProductQuantity
        End Get
        Set(value As Integer)
            If Object.Equals(m_intfldSaleProductQuantity, value) = False Then
                m_intfldSaleProductQuantity = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("fldSaleProductQuantity")
            End If
        End Set
    End Property
    Public Property fldSaleProductDescription As String
        Get
            Return m_strfldSaleProductDescription
        End Get
        Set(value As String)
            If Object.Equals(m_strfldSaleProductDescription, value) = False Then
                m_strfldSaleProductDescription = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("fldSaleProductDescription")
            End If
        End Set
    End Property
    Public Property fldSaleProductTax As Decimal?
        Get
            Return m_decfldSaleProductTax
        End Get
        Set(value As Decimal?)
            ' An empty Decimal? boxes to Nothing, so Nothing against Nothing is equal but Nothing
            ' against 0 is a change; setting 0 on an empty tax therefore marks the row dirty.
            If Object.Equals(m_decfldSaleProductTax, value) = False Then
                m_decfldSaleProductTax = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("fldSaleProductTax")
            End If
        End Set
    End Property
    Public Property fldSaleProductPriceOrg As Decimal?
        Get
            Return m_decfldSaleProductPriceOrg
        End Get
        Set(value As Decimal?)
            If Object.Equals(m_decfldSaleProductPriceOrg, value) = False Then
                m_decfldSaleProductPriceOrg = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("fldSaleProductPriceOrg")
            End If
        End Set
    End Property
    Public Property fldSaleProductPricePerUnit As Decimal?
        Get
            Return m_decfldSaleProductPricePerUnit
        End Get
        Set(value As Decimal?)
            If Object.Equals(m_decfldSaleProductPricePerUnit, value) = False Then
                m_decfldSaleProductPricePerUnit = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("fldSaleProductPricePerUnit")
            End If
        End Set
    End Property
    ''' <summary>
    ''' This is a three-state flag: Nothing, False and True are all distinct to the equality check,
    ''' so False replacing Nothing raises the event and dirties the row.
    ''' </summary>
    Public Property fldSaleProductManualWeight As Boolean?
        Get
            Return m_blnfldSaleProductManualWeight
        End Get
        Set(value As Boolean?)
            If Object.Equals(m_blnfldSaleProductManualWeight, value) = False Then
                m_blnfldSaleProductManualWeight = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("fldSaleProductManualWeight")
            End If
        End Set
    End Property
    Public Property fldSaleProductManualPrice As Boolean
        Get
            Return m_blnfldSaleProductManualPrice
        End Get
        Set(value As Boolean)
            If Object.Equals(m_blnfldSaleProductManualPrice, value) = False Then
                m_blnfldSaleProductManualPrice = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("fldSaleProductManualPrice")
            End If
        End Set
    End Property
    Public Property fldSaleProductWeightBased As Boolean?
        Get
            Return m_blnfldSaleProductWeightBased
        End Get
        Set(value As Boolean?)
            If Object.Equals(m_blnfldSaleProductWeightBased, value) = False Then
                m_blnfldSaleProductWeightBased = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("fldSaleProductWeightBased")
            End If
        End Set
    End Property
    Public Property fldSaleProductCostPrice As Decimal?
        Get
            Return m_decfldSaleProductCostPrice
        End Get
        Set(value As Decimal?)
            If Object.Equals(m_decfldSaleProductCostPrice, value) = False Then
                m_decfldSaleProductCostPrice = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("fldSaleProductCostPrice")
            End If
        End Set
    End Property
    Public Property GiftCardID As Integer?
        Get
            Return m_intGiftCardID
        End Get
        Set(value As Integer?)
            If Object.Equals(m_intGiftCardID, value) = False Then
                m_intGiftCardID = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("GiftCardID")
            End If
        End Set
    End Property
    Public Property ScannedBarcode As String
        Get
            Return m_strScannedBarcode
        End Get
        Set(value As String)
            If Object.Equals(m_strScannedBarcode, value) = False Then
                m_strScannedBarcode = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("ScannedBarcode")
            End If
        End Set
    End Property
    Public Property IsWeightCalculated As Boolean?
        Get
            Return m_blnIsWeightCalculated
        End Get
        Set(value As Boolean?)
            If Object.Equals(m_blnIsWeightCalculated, value) = False Then
                m_blnIsWeightCalculated = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("IsWeightCalculated")
            End If
        End Set
    End Property
    Public Property ParentSaleProductID As Integer?
        Get
            Return m_intParentSaleProductID
        End Get
        Set(value As Integer?)
            If Object.Equals(m_intParentSaleProductID, value) = False Then
                m_intParentSaleProductID = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("ParentSaleProductID")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Two Guid? values compare equal only when both are empty or both hold the same Guid.
    ''' </summary>
    Public Property PosKitItemID As Guid?
        Get
            Return m_gPosKitItemID
        End Get
        Set(value As Guid?)
            If Object.Equals(m_gPosKitItemID, value) = False Then
                m_gPosKitItemID = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("PosKitItemID")
            End If
        End Set
    End Property
    Public Property PosKitID As Guid?
        Get
            Return m_gPosKitID
        End Get
        Set(value As Guid?)
            If Object.Equals(m_gPosKitID, value) = False Then
                m_gPosKitID = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("PosKitID")
            End If
        End Set
    End Property
    Public Property Notes As String
        Get
            Return m_strNotes
        End Get
        Set(value As String)
            If Object.Equals(m_strNotes, value) = False Then
                m_strNotes = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("Notes")
            End If
        End Set
    End Property
    Public Property IsSpecial As Boolean?
        Get
            Return m_blnIsSpecial
        End Get
        Set(value As Boolean?)
            If Object.Equals(m_blnIsSpecial, value) = False Then
                m_blnIsSpecial = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("IsSpecial")
            End If
        End Set
    End Property
    Public Property PriceBreakPricePerUnitIncTax As Decimal?
        Get
            Return m_decPriceBreakPricePerUnitIncTax
        End Get
        Set(value As Decimal?)
            If Object.Equals(m_decPriceBreakPricePerUnitIncTax, value) = False Then
                m_decPriceBreakPricePerUnitIncTax = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("PriceBreakPricePerUnitIncTax")
            End If
        End Set
    End Property
    Public Property PriceBreakTaxPerItem As Decimal?
        Get
            Return m_decPriceBreakTaxPerItem
        End Get
        Set(value As Decimal?)
            If Object.Equals(m_decPriceBreakTaxPerItem, value) = False Then
                m_decPriceBreakTaxPerItem = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("PriceBreakTaxPerItem")
            End If
        End Set
    End Property
    Public Property Taxable As Boolean?
        Get
            Return m_blnTaxable
        End Get
        Set(value As Boolean?)
            If Object.Equals(m_blnTaxable, value) = False Then
                m_blnTaxable = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("Taxable")
            End If
        End Set
    End Property
    Public Property ProductPLU As String
        Get
            Return m_strProductPLU
        End Get
        Set(value As String)
            If Object.Equals(m_strProductPLU, value) = False Then
                m_strProductPLU = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("ProductPLU")
            End If
        End Set
    End Property
    Public Property Printed As Boolean?
        Get
            Return m_blnPrinted
        End Get
        Set(value As Boolean?)
            If Object.Equals(m_blnPrinted, value) = False Then
                m_blnPrinted = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("Printed")
            End If
        End Set
    End Property
    Public Property GiftCardCode As String
        Get
            Return m_strGiftCardCode
        End Get
        Set(value As String)
            If Object.Equals(m_strGiftCardCode, value) = False Then
                m_strGiftCardCode = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("GiftCardCode")
            End If
        End Set
    End Property
    Public Property IsPriceBreak As Boolean?
        Get
            Return m_blnIsPriceBreak
        End Get
        Set(value As Boolean?)
            If Object.Equals(m_blnIsPriceBreak, value) = False Then
                m_blnIsPriceBreak = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("IsPriceBreak")
            End If
        End Set
    End Property
    Public Property PosProductOptionID As Guid?
        Get
            Return m_gPosProductOptionID
        End Get
        Set(value As Guid?)
            If Object.Equals(m_gPosProductOptionID, value) = False Then
                m_gPosProductOptionID = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("PosProductOptionID")
            End If
        End Set
    End Property
    Public Property IsSurchargeRow As Boolean?
        Get
            Return m_blnIsSurchargeRow
        End Get
        Set(value As Boolean?)
            If Object.Equals(m_blnIsSurchargeRow, value) = False Then
                m_blnIsSurchargeRow = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("IsSurchargeRow")
            End If
        End Set
    End Property
    Public Property IsDiscountable As Boolean?
        Get
            Return m_blnIsDiscountable
        End Get
        Set(value As Boolean?)
            If Object.Equals(m_blnIsDiscountable, value) = False Then
                m_blnIsDiscountable = value
                m_blnIsDirty = True
                Me.RaisePropertyChanged("IsDiscountable")
            End If
        End Set
    End Property
   ''' <summary>
   ''' Bracket-quoted column names, 32 of them, in exactly the order the reader constructor reads
   ''' ordinals 0 to 31. A query whose column order differs from this list puts values into the
   ''' wrong fields or makes a cast throw. Adding, removing or reordering a name here must be
   ''' mirrored there.
   ''' </summary>
   Public Shared ReadOnly EscapedSelectFields() As String = New String() {"[fldSaleID]",
          "[fldSaleProductID]",
          "[fldSaleProductCode]",
          "[fldSaleProductWeight]",
          "[fldSaleProductPrice]",
          "[fldSaleProductQuantity]",
          "[fldSaleProductDescription]",
          "[fldSaleProductTax]",
          "[fldSaleProductPriceOrg]",
          "[fldSaleProductPricePerUnit]",
          "[fldSaleProductManualWeight]",
          "[fldSaleProductManualPrice]",
          "[fldSaleProductWeightBased]",
          "[fldSaleProductCostPrice]",
          "[GiftCardID]",
          "[ScannedBarcode]",
          "[IsWeightCalculated]",
          "[ParentSaleProductID]",
          "[PosKitItemID]",
          "[PosKitID]",
          "[Notes]",
          "[IsSpecial]",
          "[PriceBreakPricePerUnitIncTax]",
          "[PriceBreakTaxPerItem]",
          "[Taxable]",
          "[ProductPLU]",
          "[Printed]",
          "[GiftCardCode]",
          "[IsPriceBreak]",
          "[PosProductOptionID]",
          "[IsSurchargeRow]",
          "[IsDiscountable]"}
    ''' <summary>
    ''' True only for objects made by the parameterless constructor; the reader constructor leaves
    ''' it False, marking a row that came from a query.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Starts False in both constructors; setters other than fldSaleID and fldSaleProductID set it
    ''' True, but only on a real change.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    ''' <summary>
    ''' Fields keep their type defaults (0, False, Nothing) until set, and because no setter runs, a
    ''' new object starts out not dirty even though it is new.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' The reader must already be positioned on a row (Read returned True) with columns in
    ''' EscapedSelectFields order. Fields are assigned directly rather than through the properties,
    ''' so no PropertyChanged events fire and m_blnIsDirty stays False. Being Protected, it is
    ''' reachable only from this class or a derived one.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlDataReader)
        MyBase.New()
        ' Columns 0, 1, 3, 4, 5, 6 and 11 are converted with no IsDBNull check, so each must be
        ' non-NULL; CLng, CInt, CDec, CStr and CBool all throw InvalidCastException on
        ' DBNull.Value.
        m_lngfldSaleID = CLng(drReader.Item(0))
        m_intfldSaleProductID = CInt(drReader.Item(1))
        ' A string column that may be NULL becomes Nothing here rather than an empty string, and
        ' the property setters later treat the two as different values.
        m_strfldSaleProductCode = If(drReader.IsDBNull(2), Nothing, CType(drReader.Item(2), String))
        m_decfldSaleProductWeight = CDec(drReader.Item(3))
        m_decfldSaleProductPrice = CDec(drReader.Item(4))
        m_intfldSaleProductQuantity = CInt(drReader.Item(5))
        m_strfldSaleProductDescription = CStr(drReader.Item(6))
        ' New Decimal? without arguments is an empty Nullable (HasValue False), which keeps a NULL
        ' column distinct from a stored 0.
        m_decfldSaleProductTax = If(drReader.IsDBNull(7), New Decimal?, New Decimal?(CDec(drReader.Item(7))))
        m_decfldSaleProductPriceOrg = If(drReader.IsDBNull(8), New Decimal?, New Decimal?(CDec(drReader.Item(8))))
        m_decfldSaleProductPricePerUnit = If(drReader.IsDBNull(9), New Decimal?, New Decimal?(CDec(drReader.Item(9))))
        m_blnfldSaleProductManualWeight = If(drReader.IsDBNull(10), New Boolean?, New Boolean?(CBool(drReader.Item(10))))
        ' CBool converts the boxed column value; if it held a number rather than a bit, any
        ' nonzero value would become True.
        m_blnfldSaleProductManualPrice = CBool(drReader.Item(11))
        m_blnfldSaleProductWeightBased = If(drReader.IsDBNull(12), New Boolean?, New Boolean?(CBool(drReader.Item(12))))
        m_decfldSaleProductCostPrice = If(drReader.IsDBNull(13), New Decimal?, New Decimal?(CDec(drReader.Item(13))))
        m_intGiftCardID = If(drReader.IsDBNull(14), New Integer?, New Integer?(CInt(drReader.Item(14))))
        m_strScannedBarcode = If(drReader.IsDBNull(15), Nothing, CType(drReader.Item(15), String))
        m_blnIsWeightCalculated = If(drReader.IsDBNull(16), New Boolean?, New Boolean?(CBool(drReader.Item(16))))
        m_intParentSaleProductID = If(drReader.IsDBNull(17), New Integer?, New Integer?(CInt(drReader.Item(17))))
        ' CType unboxes the object to Guid, so a non-NULL value in this column must already be a
        ' Guid.
        m_gPosKitItemID = If(drReader.IsDBNull(18), New Guid?, New Guid?(CType(drReader.Item(18), System.Guid)))
        m_gPosKitID = If(drReader.IsDBNull(19), New Guid?, New Guid?(CType(drReader.Item(19), System.Guid)))
        m_strNotes = If(drReader.IsDBNull(20), Nothing, CType(drReader.Item(20), String))
        m_blnIsSpecial = If(drReader.IsDBNull(21), New Boolean?, New Boolean?(CBool(drReader.Item(21))))
        m_decPriceBreakPricePerUnitIncTax = If(drReader.IsDBNull(22), New Decimal?, New Decimal?(CDec(drReader.Item(22))))
        m_decPriceBreakTaxPerItem = If(drReader.IsDBNull(23), New Decimal?, New Decimal?(CDec(drReader.Item(23))))
        m_blnTaxable = If(drReader.IsDBNull(24), New Boolean?, New Boolean?(CBool(drReader.Item(24))))
        m_strProductPLU = If(drReader.IsDBNull(25), Nothing, CType(drReader.Item(25), String))
        m_blnPrinted = If(drReader.IsDBNull(26), New Boolean?, New Boolean?(CBool(drReader.Item(26))))
        m_strGiftCardCode = If(drReader.IsDBNull(27), Nothing, CType(drReader.Item(27), String))
        m_blnIsPriceBreak = If(drReader.IsDBNull(28), New Boolean?, New Boolean?(CBool(drReader.Item(28))))
        m_gPosProductOptionID = If(drReader.IsDBNull(29), New Guid?, New Guid?(CType(drReader.Item(29), System.Guid)))
        m_blnIsSurchargeRow = If(drReader.IsDBNull(30), New Boolean?, New Boolean?(CBool(drReader.Item(30))))
        ' Ordinal 31 is the last of the 32 columns, so a query returning fewer columns makes
        ' Item(31) throw IndexOutOfRangeException.
        m_blnIsDiscountable = If(drReader.IsDBNull(31), New Boolean?, New Boolean?(CBool(drReader.Item(31))))
    End Sub
End Class
