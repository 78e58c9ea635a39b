' Represents one product row from the Product table, with optional extra data joined from
' ProductAdditional, and writes edits back. LoadAll and LoadAllActive run a query, resolve column
' ordinals once through Ordinals, and build one Product per row with the private constructor. That
' constructor is also where lookup names, supplier text and colours are resolved. Property setters
' go through SetValue, which sets the dirty flag and raises PropertyChanged, and some setters also
' raise notifications for dependent properties. Save chooses between INSERT and UPDATE from the
' new and dirty flags. SetParams then binds the fields to the parameters built by CreateInsert or
' CreateUpdate.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Public Class Product
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Raised by SetValue for the property being set, and by RaisePropertyChanged for derived
    ''' properties such as PricePerUnitIncTax, StockLevel, Category, Type and Location, so bound
    ''' views refresh values they never set directly.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Backing fields mirror the Product columns one to one. SetParams writes these fields
    ''' directly, not through the properties, so any value held here is what gets saved.
    ''' </summary>
    Private m_strBarcode As String
    Private m_strCustCode As String
    Private m_decPricePerUnit As Decimal
    Private m_decProductCostPrice As Decimal
    Private m_strDescription As String
    Private m_blnWeightBased As Boolean
    Private m_decFixWeight As Decimal
    Private m_blnTaxable As Boolean
    Private m_decTareWeight As Decimal
    ''' <summary>
    ''' Lookup keys stay Nothing when the column is NULL. SetParams turns Nothing back into DBNull,
    ''' so a NULL key survives a load and save unchanged.
    ''' </summary>
    Private m_intCategoryID As Integer?
    Private m_intTypeID As Integer?
    Private m_intLocationID As Integer?
    ''' <summary>
    ''' Cached display names for the three IDs. They are filled in the reader constructor and
    ''' replaced by the ID setters. They stay Nothing when the ID is Nothing or has no entry in its
    ''' dictionary.
    ''' </summary>
    Private m_strCategory As String
    Private m_strType As String
    Private m_strLocation As String
    Private m_strGrade As String
    Private m_strPackage As String
    Private m_intShelfSize As Integer?
    ''' <summary>
    ''' Holds the value shown as StockLevel. It is always a copy of either the weight or the count
    ''' field below, chosen by m_blnWeightBased, and is never saved itself.
    ''' </summary>
    Private m_decStockLevel As Decimal
    ''' <summary>
    ''' The weight and count stock values are kept separately and both are saved. Switching
    ''' WeightBased only changes which one StockLevel exposes.
    ''' </summary>
    Private m_decStockLevelWeight As Decimal
    Private m_decStockLevelCount As Decimal
    ''' <summary>
    ''' Nothing means no colour is stored. When the colour has a value it always has alpha 255,
    ''' because parsing forces the alpha and saving drops it.
    ''' </summary>
    Private m_cForeColor As System.Drawing.Color?
    Private m_cBackColor As System.Drawing.Color?
    Private m_intSortOrder As Integer?

    Private m_decNutritionServesPerPack As Decimal
    Private m_decNutritionServingSizeGrams As Decimal
    Private m_decNutritionEnergyKJ As Decimal
    Private m_decNutritionProteinGrams As Decimal
    Private m_decNutritionFatTotalGrams As Decimal
    Private m_decNutritionFatSaturatedGrams As Decimal
    Private m_decNutritionCarbsTotalGrams As Decimal
    Private m_decNutritionCarbsSugarGrams As Decimal
    Private m_decNutritionSodiumGrams As Decimal
    Private m_decNutritionPotassium As Decimal
    Private m_strNutritionIngredients As String
    Private m_strNutritionAllergens As String

    Private m_blnPosAllowDiscount As Boolean
    Private m_blnIgnoreVariableMeasure As Boolean
    Private m_blnUseExpiry As Boolean

    ''' <summary>
    ''' These are the same dictionary instances that were passed to the reader constructor; they are
    ''' assigned, not copied. LoadAll hands one set to every product it builds. The public
    ''' constructor leaves them Nothing, which is why the ID setters test for Nothing before looking
    ''' up a key.
    ''' </summary>
    Private ReadOnly m_dicCategories As Dictionary(Of Integer, String)
    Private ReadOnly m_dicTypes As Dictionary(Of Integer, String)
    Private ReadOnly m_dicLocations As Dictionary(Of Long, String)

    ''' <summary>
    ''' Nothing when LoadAll found no entry for this product's code, so callers of ExtraBarcodes
    ''' must allow for a Nothing result.
    ''' </summary>
    Private ReadOnly m_lstExtraBarcodes As List(Of String)

    ''' <summary>
    ''' m_blnIsNew is True only for instances made with the public constructor, and it makes Save
    ''' run an INSERT. m_blnIsDirty is set by any setter that changes a value and is cleared after a
    ''' successful save.
    ''' </summary>
    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    ''' <summary>
    ''' Set only in the reader constructor. The UPDATE uses it as the key in its WHERE clause, so a
    ''' loaded product cannot be moved to another code through this class.
    ''' </summary>
    Public ReadOnly Property ProductCode As String
    ''' <summary>
    ''' These come from the ProductAdditional join and are read-only here. SetParams does not bind
    ''' them, so they never take part in a save.
    ''' </summary>
    Public ReadOnly Property CoOLRequired As Boolean
    Public ReadOnly Property CoOLPercentage As Decimal
    Public ReadOnly Property CoOLDescription As String
    Public ReadOnly Property Traceble As Boolean?
    Public ReadOnly Property DefaultLocationID As Long?
    Public ReadOnly Property PiecesDependent As Boolean?
    Public ReadOnly Property Pieces As Integer?

    ''' <summary>
    ''' Comma-separated summaries built from the product's supplier list. They stay Nothing when
    ''' LoadAll found no suppliers for the code.
    ''' </summary>
    Public ReadOnly Property SupplierName As String
    Public ReadOnly Property SupplierProductCode As String

    ''' <summary>
    ''' Builds a product from the reader's current row. The caller must already have called Read and
    ''' must pass an Ordinals built from the same result set. The three dictionaries must not be
    ''' Nothing, because the lookups at the end index them without checking.
    ''' </summary>
    Private Sub New(drReader As SqlClient.SqlDataReader,
                    oOrds As Ordinals,
                    dicCategories As Dictionary(Of Integer, String),
                    dicTypes As Dictionary(Of Integer, String),
                    dicLocations As Dictionary(Of Long, String),
                    lstSuppliers As List(Of ProductSupplier),
                    lstExtraBarcodes As List(Of String))
        m_dicCategories = dicCategories
        m_dicTypes = dicTypes
        m_dicLocations = dicLocations
        m_lstExtraBarcodes = lstExtraBarcodes

        ' ItemIfNull takes a fallback per column: empty strings for code, barcode and description,
        ' Nothing for customer code, grade and package, and zero or False for numbers and flags.
        ' That choice decides whether SetParams later writes an empty string or NULL.
        Me.ProductCode = ItemIfNull(drReader, oOrds.fldProductCode, String.Empty)
        m_strBarcode = ItemIfNull(drReader, oOrds.fldProductEANBarcode, String.Empty)
        m_strCustCode = ItemIfNull(drReader, oOrds.fldProductCustCode, Nothing)
        m_decPricePerUnit = ItemIfNull(drReader, oOrds.fldProductPrice, 0D)
        m_decProductCostPrice = ItemIfNull(drReader, oOrds.fldProductValue, 0D)
        m_strDescription = ItemIfNull(drReader, oOrds.fldProductDescription, String.Empty)
        m_blnWeightBased = ItemIfNull(drReader, oOrds.fldProductWeightBase, False)
        m_decFixWeight = ItemIfNull(drReader, oOrds.fldProductFixWeight, 0D)
        m_blnTaxable = ItemIfNull(drReader, oOrds.fldProductTax, False)
        m_decTareWeight = ItemIfNull(drReader, oOrds.fldProductTareWeight, 0D)
        ' Nullable columns go through ItemNull so that a NULL stays distinguishable from zero for
        ' IDs, shelf size and sort order.
        m_intCategoryID = ItemNull(Of Integer)(drReader, oOrds.fldProductCategoryID)
        m_intTypeID = ItemNull(Of Integer)(drReader, oOrds.fldProductTypeID)
        m_intLocationID = ItemNull(Of Integer)(drReader, oOrds.fldProductLocationID)
        m_strGrade = ItemIfNull(drReader, oOrds.fldProductGrade, Nothing)
        m_strPackage = ItemIfNull(drReader, oOrds.fldProductPackage, Nothing)
        m_intShelfSize = ItemNull(Of Integer)(drReader, oOrds.fldProductShelfSize)
        m_decStockLevelWeight = ItemIfNull(drReader, oOrds.fldProductLevelWeight, 0D)
        m_decStockLevelCount = ItemIfNull(drReader, oOrds.fldProductLevel, 0D)
        ' Picks the exposed stock value from the weight flag read two lines above. This must come
        ' after m_blnWeightBased is assigned. For example, a weight-based product with level
        ' weight 12.5 and level 3 shows StockLevel 12.5.
        m_decStockLevel = If(m_blnWeightBased, m_decStockLevelWeight, m_decStockLevelCount)

        ' Colours arrive as text and are parsed further down, after the other columns are read. A
        ' value that is missing or cannot be parsed leaves the colour Nothing.
        Dim strForeColor As String = ItemIfNull(drReader, oOrds.ProductPosForeColor, Nothing)
        Dim strBackColor As String = ItemIfNull(drReader, oOrds.ProductPosBackColor, Nothing)
        m_intSortOrder = ItemNull(Of Integer)(drReader, oOrds.ProductPosSortOrder)

        'Nutrition Information
        m_decNutritionServesPerPack = ItemIfNull(drReader, oOrds.fldProductNutritionServes, 0D)
        m_decNutritionServingSizeGrams = ItemIfNull(drReader, oOrds.fldProductNutritionSize, 0D)
        m_decNutritionEnergyKJ = ItemIfNull(drReader, oOrds.fldProductNutritionEnergy, 0D)
        m_decNutritionProteinGrams = ItemIfNull(drReader, oOrds.fldProductNutritionProtein, 0D)
        m_decNutritionFatTotalGrams = ItemIfNull(drReader, oOrds.fldProductNutritionFatTotal, 0D)
        m_decNutritionFatSaturatedGrams = ItemIfNull(drReader, oOrds.fldProductNutritionFat, 0D)
        m_decNutritionCarbsTotalGrams = ItemIfNull(drReader, oOrds.fldProductNutritionCarbTotal, 0D)
        m_decNutritionCarbsSugarGrams = ItemIfNull(drReader, oOrds.fldProductNutritionSugars, 0D)
        m_decNutritionSodiumGrams = ItemIfNull(drReader, oOrds.fldProductNutritionSodium, 0D)
        m_decNutritionPotassium = ItemIfNull(drReader, oOrds.fldProductNutritionPotassium, 0D)
        m_strNutritionIngredients = ItemIfNull(drReader, oOrds.fldProductNutritionIngredients, String.Empty)
        m_strNutritionAllergens = ItemIfNull(drReader, oOrds.fldProductNutritionAllergens, String.Empty)

        'new additions
        m_blnPosAllowDiscount = ItemIfNull(drReader, oOrds.PosAllowDiscount, True)
        m_blnIgnoreVariableMeasure = ItemIfNull(drReader, oOrds.IgnoreVariableMeasure, False)
        m_blnUseExpiry = ItemIfNull(drReader, oOrds.fldProductUseExpiry, True)

        ' These columns come from the LEFT JOIN, so a product with no ProductAdditional row
        ' returns NULL for all of them and gets the fallbacks given here.
        Me.CoOLRequired = ItemIfNull(drReader, oOrds.ProductCoOLLogo, False)
        Me.CoOLPercentage = ItemIfNull(drReader, oOrds.ProductCoOLPercentage, 0D)
        Me.CoOLDescription = ItemIfNull(drReader, oOrds.ProductCoOLDescription, String.Empty)
        Me.Traceble = ItemIfNull(drReader, oOrds.ProductTraceble, False)
        Me.DefaultLocationID = ItemNull(Of Long)(drReader, oOrds.ProductDefaultLocationID)
        Me.PiecesDependent = ItemIfNull(drReader, oOrds.fldProductPiecesDependent, False)
        Me.Pieces = ItemIfNull(drReader, oOrds.fldProductPieces, 0)

        'parse supplier infformation to string
        If lstSuppliers IsNot Nothing Then
            Me._SupplierName = String.Join(", ", lstSuppliers.Select(Function(i) i.SupplierName).Distinct)
            Me._SupplierProductCode = String.Join(", ", lstSuppliers.Select(Function(i) i.SupplierProductCode).Distinct)
        End If

        ' The text is read as hexadecimal RGB and the alpha byte is forced to FF. For example,
        ' "FF8800" parses to &H00FF8800, and the OR makes it &HFFFF8800, an opaque colour. Text
        ' that is not hex or does not fit in an Integer leaves the colour Nothing.
        If strForeColor IsNot Nothing Then
            Dim iVal As Integer
            If Integer.TryParse(strForeColor, Globalization.NumberStyles.HexNumber, Nothing, iVal) Then
                m_cForeColor = Drawing.Color.FromArgb(iVal Or &HFF000000)
            End If
        End If

        If strBackColor IsNot Nothing Then
            Dim iVal As Integer
            If Integer.TryParse(strBackColor, Globalization.NumberStyles.HexNumber, Nothing, iVal) Then
                m_cBackColor = Drawing.Color.FromArgb(iVal Or &HFF000000)
            End If
        End If

        ' An ID with no dictionary entry leaves the name Nothing rather than failing. That covers
        ' a deleted category, for example.
        If m_intCategoryID.HasValue AndAlso m_dicCategories.ContainsKey(m_intCategoryID.Value) Then
            m_strCategory = m_dicCategories(m_intCategoryID.Value)
        End If

        If m_intTypeID.HasValue AndAlso m_dicTypes.ContainsKey(m_intTypeID.Value) Then
            m_strType = m_dicTypes(m_intTypeID.Value)
        End If

        ' The Integer location ID is widened to Long to match the dictionary's key type.
        If m_intLocationID.HasValue AndAlso m_dicLocations.ContainsKey(m_intLocationID.Value) Then
            m_strLocation = m_dicLocations(m_intLocationID.Value)
        End If
    End Sub

    ''' <summary>
    ''' Shared setter logic. It stores the value, marks the object dirty and raises PropertyChanged
    ''' under the calling property's name, supplied by CallerMemberName. It returns True only when
    ''' the value changed, so callers can refresh dependent properties. The store is passed ByRef,
    ''' so the backing field itself is updated.
    ''' </summary>
    Private Function SetValue(Of T)(ByRef tStore As T, tVal As T, <CallerMemberName> Optional strPropertyName As String = Nothing)
        ' Compares with Object.Equals on boxed values. Two Nothing values count as equal, and
        ' Decimal 1.0 equals 1.00, so neither marks the object dirty or raises an event.
        If Not Object.Equals(tStore, tVal) Then
            tStore = tVal
            m_blnIsDirty = True
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Used for properties whose value changes as a side effect of another setter, where
    ''' CallerMemberName would supply the wrong name.
    ''' </summary>
    Private Sub RaisePropertyChanged(strProperty As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strProperty))
    End Sub

    ''' <summary>
    ''' Creates an unsaved product, so the first Save runs an INSERT. ProductCode, the dictionaries
    ''' and the extra barcodes stay Nothing, and the numeric fields start at their default of zero
    ''' or False.
    ''' </summary>
    Public Sub New()
        m_blnIsNew = True
    End Sub

    Public Property Barcode As String
        Get
            Return m_strBarcode
        End Get
        Set(value As String)
            SetValue(Of String)(m_strBarcode, value)
        End Set
    End Property

    Public Property CustCode As String
        Get
            Return m_strCustCode
        End Get
        Set(value As String)
            SetValue(Of String)(m_strCustCode, value)
        End Set
    End Property

    ''' <summary>
    ''' The stored price excludes tax. A change here also notifies PricePerUnitIncTax, because that
    ''' value is derived from it.
    ''' </summary>
    Public Property PricePerUnitExTax As Decimal
        Get
            Return m_decPricePerUnit
        End Get
        Set(value As Decimal)
            If SetValue(Of Decimal)(m_decPricePerUnit, value) Then
                RaisePropertyChanged("PricePerUnitIncTax")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Derived from the ex-tax price and Config.TaxRate and never stored. For example, with a rate
    ''' of 0.1, a taxable product at 10.00 ex tax shows 11.00, while a non-taxable one shows 10.00.
    ''' </summary>
    Public Property PricePerUnitIncTax As Decimal
        Get
            If m_blnTaxable Then
                Return m_decPricePerUnit * (1 + Config.TaxRate)
            Else
                Return m_decPricePerUnit
            End If
        End Get
        Set(value As Decimal)
            ' Converts the entered price back to ex tax before storing it. With a rate of 0.1,
            ' entering 11.00 on a taxable product stores 10.00. Decimal division can leave long
            ' fractions, for example 10.00 / 1.1 stores 9.0909...
            Dim decEx As Decimal
            If Me.Taxable Then
                decEx = value / (1 + Config.TaxRate)
            Else
                decEx = value
            End If

            ' Done by hand instead of through SetValue, because the stored field is
            ' PricePerUnitExTax and both price names must be notified. SetValue would raise only
            ' PricePerUnitIncTax.
            If Not Object.Equals(m_decPricePerUnit, decEx) Then
                m_decPricePerUnit = decEx
                m_blnIsDirty = True
                RaisePropertyChanged("PricePerUnitExTax")
                RaisePropertyChanged("PricePerUnitIncTax")
            End If
        End Set
    End Property

    Public Property ProductCostPrice As Decimal
        Get
            Return m_decProductCostPrice
        End Get
        Set(value As Decimal)
            SetValue(Of Decimal)(m_decProductCostPrice, value)
        End Set
    End Property

    Public Property Description As String
        Get
            Return m_strDescription
        End Get
        Set(value As String)
            SetValue(Of String)(m_strDescription, value)
        End Set
    End Property

    ''' <summary>
    ''' When the flag changes, the exposed stock value is swapped to the other stored level and
    ''' StockLevel is notified. The weight and count values themselves are left untouched.
    ''' </summary>
    Public Property WeightBased As Boolean
        Get
            Return m_blnWeightBased
        End Get
        Set(value As Boolean)
            If SetValue(Of Boolean)(m_blnWeightBased, value) Then
                m_decStockLevel = If(m_blnWeightBased, m_decStockLevelWeight, m_decStockLevelCount)
                RaisePropertyChanged("StockLevel")
            End If
        End Set
    End Property

    Public Property FixWeight As Decimal
        Get
            Return m_decFixWeight
        End Get
        Set(value As Decimal)
            SetValue(Of Decimal)(m_decFixWeight, value)
        End Set
    End Property

    Public Property Taxable As Boolean
        Get
            Return m_blnTaxable
        End Get
        Set(value As Boolean)
            SetValue(Of Boolean)(m_blnTaxable, value)
        End Set
    End Property

    Public Property TareWeight As Decimal
        Get
            Return m_decTareWeight
        End Get
        Set(value As Decimal)
            SetValue(Of Decimal)(m_decTareWeight, value)
        End Set
    End Property

    ''' <summary>
    ''' Changing the ID also refreshes the cached Category name and notifies it. All three branches
    ''' raise Category, so a view updates even when the new ID has no name.
    ''' </summary>
    Public Property CategoryID As Integer?
        Get
            Return m_intCategoryID
        End Get
        Set(value As Integer?)
            If SetValue(Of Integer?)(m_intCategoryID, value) Then
                ' The dictionary is checked for Nothing because products made with the public
                ' constructor have no lookups. In that case Category becomes Nothing.
                If value.HasValue Then
                    If m_dicCategories IsNot Nothing AndAlso m_dicCategories.ContainsKey(value.Value) Then
                        m_strCategory = m_dicCategories(value.Value)
                        RaisePropertyChanged("Category")
                    Else
                        m_strCategory = Nothing
                        RaisePropertyChanged("Category")
                    End If
                Else
                    m_strCategory = Nothing
                    RaisePropertyChanged("Category")
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read-only; it changes only through CategoryID. Type and Location follow the same pattern.
    ''' </summary>
    Public ReadOnly Property Category As String
        Get
            Return m_strCategory
        End Get
    End Property

    Public Property TypeID As Integer?
        Get
            Return m_intTypeID
        End Get
        Set(value As Integer?)
            If SetValue(Of Integer?)(m_intTypeID, value) Then
                If value.HasValue Then
                    If m_dicTypes IsNot Nothing AndAlso m_dicTypes.ContainsKey(value.Value) Then
                        m_strType = m_dicTypes(value.Value)
                        RaisePropertyChanged("Type")
                    Else
                        m_strType = Nothing
                        RaisePropertyChanged("Type")
                    End If
                Else
                    m_strType = Nothing
                    RaisePropertyChanged("Type")
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property Type As String
        Get
            Return m_strType
        End Get
    End Property

    ''' <summary>
    ''' Same lookup pattern as CategoryID. The Integer value is widened to the dictionary's Long
    ''' key.
    ''' </summary>
    Public Property LocationID As Integer?
        Get
            Return m_intLocationID
        End Get
        Set(value As Integer?)
            If SetValue(Of Integer?)(m_intLocationID, value) Then
                If value.HasValue Then
                    If m_dicLocations IsNot Nothing AndAlso m_dicLocations.ContainsKey(value.Value) Then
                        m_strLocation = m_dicLocations(value.Value)
                        RaisePropertyChanged("Location")
                    Else
                        m_strLocation = Nothing
                        RaisePropertyChanged("Location")
                    End If
                Else
                    m_strLocation = Nothing
                    RaisePropertyChanged("Location")
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property Location As String
        Get
            Return m_strLocation
        End Get
    End Property

    Public Property Grade As String
        Get
            Return m_strGrade
        End Get
        Set(value As String)
            SetValue(Of String)(m_strGrade, value)
        End Set
    End Property

    Public Property Package As String
        Get
            Return m_strPackage
        End Get
        Set(value As String)
            SetValue(Of String)(m_strPackage, value)
        End Set
    End Property

    Public Property ShelfSize As Integer?
        Get
            Return m_intShelfSize
        End Get
        Set(value As Integer?)
            SetValue(Of Integer?)(m_intShelfSize, value)
        End Set
    End Property

    ''' <summary>
    ''' Writes through to whichever stored level the current mode exposes. For example, when
    ''' weight-based with weight 12.5 and count 3, setting 10 changes the weight to 10 and leaves
    ''' the count at 3. Switching WeightBased off then shows 3.
    ''' </summary>
    Public Property StockLevel As Decimal
        Get
            Return m_decStockLevel
        End Get
        Set(value As Decimal)
            ' Only a real change reaches the stored level fields, because SetValue returns False
            ' for an equal value.
            If SetValue(Of Decimal)(m_decStockLevel, value) Then
                If m_blnWeightBased Then
                    m_decStockLevelWeight = value
                Else
                    m_decStockLevelCount = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigning a colour with a non-opaque alpha is kept in memory as is. On save, only the RGB
    ''' part is written, so after a reload the colour comes back opaque.
    ''' </summary>
    Public Property ForeColor As System.Drawing.Color?
        Get
            Return m_cForeColor
        End Get
        Set(value As System.Drawing.Color?)
            SetValue(Of System.Drawing.Color?)(m_cForeColor, value)
        End Set
    End Property

    Public Property BackColor As System.Drawing.Color?
        Get
            Return m_cBackColor
        End Get
        Set(value As System.Drawing.Color?)
            SetValue(Of System.Drawing.Color?)(m_cBackColor, value)
        End Set
    End Property

    Public Property SortOrder As Integer?
        Get
            Return m_intSortOrder
        End Get
        Set(value As Integer?)
            SetValue(Of Integer?)(m_intSortOrder, value)
        End Set
    End Property

    ''' <summary>
    ''' The nutrition setters are plain SetValue wrappers with no validation. Negative or zero
    ''' values are stored and saved as given.
    ''' </summary>
    Public Property NutritionServesPerPack As Decimal
        Get
            Return m_decNutritionServesPerPack
        End Get
        Set(value As Decimal)
            SetValue(Of Decimal)(m_decNutritionServesPerPack, value)
        End Set
    End Property

    Public Property NutritionServingSizeGrams As Decimal
        Get
            Return m_decNutritionServingSizeGrams
        End Get
        Set(value As Decimal)
            SetValue(Of Decimal)(m_decNutritionServingSizeGrams, value)
        End Set
    End Property

    Public Property NutritionEnergyKJ As Decimal
        Get
            Return m_decNutritionEnergyKJ
        End Get
        Set(value As Decimal)
            SetValue(Of Decimal)(m_decNutritionEnergyKJ, value)
        End Set
    End Property

    Public Property NutritionProteinGrams As Decimal
        Get
            Return m_decNutritionProteinGrams
        End Get
        Set(value As Decimal)
            SetValue(Of Decimal)(m_decNutritionProteinGrams, value)
        End Set
    End Property

    Public Property NutritionFatTotalGrams As Decimal
        Get
            Return m_decNutritionFatTotalGrams
        End Get
        Set(value As Decimal)
            SetValue(Of Decimal)(m_decNutritionFatTotalGrams, value)
        End Set
    End Property

    Public Property NutritionFatSaturatedGrams As Decimal
        Get
            Return m_decNutritionFatSaturatedGrams
        End Get
        Set(value As Decimal)
            SetValue(Of Decimal)(m_decNutritionFatSaturatedGrams, value)
        End Set
    End Property

    Public Property NutritionCarbsTotalGrams As Decimal
        Get
            Return m_decNutritionCarbsTotalGrams
        End Get
        Set(value As Decimal)
            SetValue(Of Decimal)(m_decNutritionCarbsTotalGrams, value)
        End Set
    End Property

    Public Property NutritionCarbsSugarGrams As Decimal
        Get
            Return m_decNutritionCarbsSugarGrams
        End Get
        Set(value As Decimal)
            SetValue(Of Decimal)(m_decNutritionCarbsSugarGrams, value)
        End Set
    End Property

    Public Property NutritionSodiumGrams As Decimal
        Get
            Return m_decNutritionSodiumGrams
        End Get
        Set(value As Decimal)
            SetValue(Of Decimal)(m_decNutritionSodiumGrams, value)
        End Set
    End Property

    Public Property NutritionPotassium As Decimal
        Get
            Return m_decNutritionPotassium
        End Get
        Set(value As Decimal)
            SetValue(Of Decimal)(m_decNutritionPotassium, value)
        End Set
    End Property

    Public Property NutritionIngredients As String
        Get
            Return m_strNutritionIngredients
        End Get
        Set(value As String)
            SetValue(Of String)(m_strNutritionIngredients, value)
        End Set
    End Property

    Public Property NutritionAllergens As String
        Get
            Return m_strNutritionAllergens
        End Get
        Set(value As String)
            SetValue(Of String)(m_strNutritionAllergens, value)
        End Set
    End Property


    ''' <summary>
    ''' Loaded as True when the column is NULL, so a product is discountable unless the column says
    ''' otherwise.
    ''' </summary>
    Public Property PosAllowDiscount As Boolean
        Get
            Return m_blnPosAllowDiscount
        End Get
        Set(value As Boolean)
            SetValue(Of Boolean)(m_blnPosAllowDiscount, value)
        End Set
    End Property

    Public Property IgnoreVariableMeasure As Boolean
        Get
            Return m_blnIgnoreVariableMeasure
        End Get
        Set(value As Boolean)
            SetValue(Of Boolean)(m_blnIgnoreVariableMeasure, value)
        End Set
    End Property

    Public Property UseExpiry As Boolean
        Get
            Return m_blnUseExpiry
        End Get
        Set(value As Boolean)
            SetValue(Of Boolean)(m_blnUseExpiry, value)
        End Set
    End Property

    ''' <summary>
    ''' Exposes the list LoadAll handed in, without copying it. The result is Nothing when the
    ''' product had no extra barcodes or was made with the public constructor.
    ''' </summary>
    Public ReadOnly Property ExtraBarcodes() As IReadOnlyList(Of String)
        Get
            Return m_lstExtraBarcodes
        End Get
    End Property

    ''' <summary>
    ''' Holds the column positions of one result set so that each row is read by index instead of by
    ''' name lookup. It is built once per query, before the read loop.
    ''' </summary>
    Private Class Ordinals
        Public ReadOnly fldProductCode As Integer
        Public ReadOnly fldProductEANBarcode As Integer
        Public ReadOnly fldProductCustCode As Integer
        Public ReadOnly fldProductPrice As Integer
        Public ReadOnly fldProductValue As Integer
        Public ReadOnly fldProductDescription As Integer
        Public ReadOnly fldProductWeightBase As Integer
        Public ReadOnly fldProductFixWeight As Integer
        Public ReadOnly fldProductTax As Integer
        Public ReadOnly fldProductTareWeight As Integer
        Public ReadOnly fldProductCategoryID As Integer
        Public ReadOnly fldProductTypeID As Integer
        Public ReadOnly fldProductLocationID As Integer
        Public ReadOnly fldProductGrade As Integer
        Public ReadOnly fldProductPackage As Integer
        Public ReadOnly fldProductShelfSize As Integer
        Public ReadOnly fldProductLevelWeight As Integer
        Public ReadOnly fldProductLevel As Integer
        Public ReadOnly ProductPosForeColor As Integer
        Public ReadOnly ProductPosBackColor As Integer
        Public ReadOnly ProductPosSortOrder As Integer

        'Prod Nutrition Information
        Public ReadOnly fldProductNutritionServes As Integer
        Public ReadOnly fldProductNutritionSize As Integer
        Public ReadOnly fldProductNutritionEnergy As Integer
        Public ReadOnly fldProductNutritionProtein As Integer
        Public ReadOnly fldProductNutritionFatTotal As Integer
        Public ReadOnly fldProductNutritionFat As Integer
        Public ReadOnly fldProductNutritionCarbTotal As Integer
        Public ReadOnly fldProductNutritionSugars As Integer
        Public ReadOnly fldProductNutritionSodium As Integer
        Public ReadOnly fldProductNutritionPotassium As Integer
        Public ReadOnly fldProductNutritionIngredients As Integer
        Public ReadOnly fldProductNutritionAllergens As Integer

        Public ReadOnly PosAllowDiscount As Integer
        Public ReadOnly IgnoreVariableMeasure As Integer
        Public ReadOnly fldProductUseExpiry As Integer

        Public ReadOnly ProductCoOLLogo As Integer
        Public ReadOnly ProductCoOLPercentage As Integer
        Public ReadOnly ProductCoOLDescription As Integer

        Public ReadOnly ProductTraceble As Integer
        Public ReadOnly ProductDefaultLocationID As Integer

        'Piece dependency
        Public ReadOnly fldProductPiecesDependent As Integer
        Public ReadOnly fldProductPieces As Integer

        ''' <summary>
        ''' GetOrdinal throws if a column name is absent from the reader. Every name here must
        ''' therefore appear in the SELECT lists of LoadAll and LoadAllActive, including the
        ''' unprefixed ProductAdditional columns.
        ''' </summary>
        Public Sub New(drReader As SqlClient.SqlDataReader)
            Me.fldProductCode = drReader.GetOrdinal("fldProductCode")
            Me.fldProductEANBarcode = drReader.GetOrdinal("fldProductEANBarcode")
            Me.fldProductCustCode = drReader.GetOrdinal("fldProductCustCode")
            Me.fldProductPrice = drReader.GetOrdinal("fldProductPrice")
            Me.fldProductValue = drReader.GetOrdinal("fldProductValue")
            Me.fldProductDescription = drReader.GetOrdinal("fldProductDescription")
            Me.fldProductWeightBase = drReader.GetOrdinal("fldProductWeightBase")
            Me.fldProductFixWeight = drReader.GetOrdinal("fldProductFixWeight")
            Me.fldProductTax = drReader.GetOrdinal("fldProductTax")
            Me.fldProductTareWeight = drReader.GetOrdinal("fldProductTareWeight")
            Me.fldProductCategoryID = drReader.GetOrdinal("fldProductCategoryID")
            Me.fldProductTypeID = drReader.GetOrdinal("fldProductTypeID")
            Me.fldProductLocationID = drReader.GetOrdinal("fldProductLocationID")
            Me.fldProductGrade = drReader.GetOrdinal("fldProductGrade")
            Me.fldProductPackage = drReader.GetOrdinal("fldProductPackage")
            Me.fldProductShelfSize = drReader.GetOrdinal("fldProductShelfSize")
            Me.fldProductLevelWeight = drReader.GetOrdinal("fldProductLevelWeight")
            Me.fldProductLevel = drReader.GetOrdinal("fldProductLevel")
            Me.ProductPosForeColor = drReader.GetOrdinal("ProductPosForeColor")
            Me.ProductPosBackColor = drReader.GetOrdinal("ProductPosBackColor")
            Me.ProductPosSortOrder = drReader.GetOrdinal("ProductPosSortOrder")

            Me.fldProductNutritionServes = drReader.GetOrdinal("fldProductNutritionServes")
            Me.fldProductNutritionSize = drReader.GetOrdinal("fldProductNutritionSize")
            Me.fldProductNutritionEnergy = drReader.GetOrdinal("fldProductNutritionEnergy")
            Me.fldProductNutritionProtein = drReader.GetOrdinal("fldProductNutritionProtein")
            Me.fldProductNutritionFatTotal = drReader.GetOrdinal("fldProductNutritionFatTotal")
            Me.fldProductNutritionFat = drReader.GetOrdinal("fldProductNutritionFat")
            Me.fldProductNutritionCarbTotal = drReader.GetOrdinal("fldProductNutritionCarbTotal")
            Me.fldProductNutritionSugars = drReader.GetOrdinal("fldProductNutritionSugars")
            Me.fldProductNutritionSodium = drReader.GetOrdinal("fldProductNutritionSodium")
            Me.fldProductNutritionPotassium = drReader.GetOrdinal("fldProductNutritionPotassium")
            Me.fldProductNutritionIngredients = drReader.GetOrdinal("fldProductNutritionIngredients")
            Me.fldProductNutritionAllergens = drReader.GetOrdinal("fldProductNutritionAllergens")

            Me.PosAllowDiscount = drReader.GetOrdinal("PosAllowDiscount")
            Me.IgnoreVariableMeasure = drReader.GetOrdinal("IgnoreVariableMeasure")
            Me.fldProductUseExpiry = drReader.GetOrdinal("fldProductUseExpiry")


            Me.ProductCoOLLogo = drReader.GetOrdinal("ProductCoOLLogo")
            Me.ProductCoOLPercentage = drReader.GetOrdinal("ProductCoOLPercentage")
            Me.ProductCoOLDescription = drReader.GetOrdinal("ProductCoOLDescription")

            Me.ProductTraceble = drReader.GetOrdinal("ProductTraceble")
            Me.ProductDefaultLocationID = drReader.GetOrdinal("ProductDefaultLocationID")

            Me.fldProductPiecesDependent = drReader.GetOrdinal("fldProductPiecesDependent")
            Me.fldProductPieces = drReader.GetOrdinal("fldProductPieces")

        End Sub

    End Class

    ''' <summary>
    ''' Binds every saved field by parameter name. Each name must exist in both CreateInsert and
    ''' CreateUpdate, or the indexer throws. The colours, the piece fields and the ProductAdditional
    ''' values are not among the bound columns.
    ''' </summary>
    Private Sub SetParams(scCommand As SqlClient.SqlCommand)
        scCommand.Parameters("@fldProductCode").Value = Me.ProductCode
        ' Nothing becomes DBNull, but an empty string is sent as is. Fields loaded with
        ' String.Empty as their fallback therefore save as empty strings, not NULL.
        scCommand.Parameters("@fldProductEANBarcode").Value = If(m_strBarcode, CType(DBNull.Value, Object))
        scCommand.Parameters("@fldProductCustCode").Value = If(m_strCustCode, CType(DBNull.Value, Object))
        scCommand.Parameters("@fldProductPrice").Value = m_decPricePerUnit
        scCommand.Parameters("@fldProductValue").Value = m_decProductCostPrice
        scCommand.Parameters("@fldProductDescription").Value = If(m_strDescription, CType(DBNull.Value, Object))
        scCommand.Parameters("@fldProductWeightBase").Value = m_blnWeightBased
        scCommand.Parameters("@fldProductFixWeight").Value = m_decFixWeight
        scCommand.Parameters("@fldProductTax").Value = m_blnTaxable
        scCommand.Parameters("@fldProductTareWeight").Value = m_decTareWeight
        scCommand.Parameters("@fldProductCategoryID").Value = If(m_intCategoryID, CType(DBNull.Value, Object))
        scCommand.Parameters("@fldProductTypeID").Value = If(m_intTypeID, CType(DBNull.Value, Object))
        scCommand.Parameters("@fldProductLocationID").Value = If(m_intLocationID, CType(DBNull.Value, Object))
        scCommand.Parameters("@fldProductGrade").Value = If(m_strGrade, CType(DBNull.Value, Object))
        scCommand.Parameters("@fldProductPackage").Value = If(m_strPackage, CType(DBNull.Value, Object))
        scCommand.Parameters("@fldProductShelfSize").Value = If(m_intShelfSize, CType(DBNull.Value, Object))
        scCommand.Parameters("@fldProductLevelWeight").Value = m_decStockLevelWeight
        scCommand.Parameters("@fldProductLevel").Value = m_decStockLevelCount
        ' Drops the alpha byte and writes six uppercase hex digits. For example, an opaque colour
        ' with ARGB &HFFFF8800 becomes "FF8800", the same form the constructor parses. A Nothing
        ' colour is written as NULL.
        scCommand.Parameters("@ProductPosForeColor").Value = If(m_cForeColor.HasValue, CType((m_cForeColor.Value.ToArgb() And &HFFFFFF).ToString("X6"), Object), DBNull.Value)
        scCommand.Parameters("@ProductPosBackColor").Value = If(m_cBackColor.HasValue, CType((m_cBackColor.Value.ToArgb() And &HFFFFFF).ToString("X6"), Object), DBNull.Value)
        scCommand.Parameters("@ProductPosSortOrder").Value = If(m_intSortOrder, CType(DBNull.Value, Object))

        scCommand.Parameters("@fldProductNutritionServes").Value = m_decNutritionServesPerPack
        scCommand.Parameters("@fldProductNutritionSize").Value = m_decNutritionServingSizeGrams
        scCommand.Parameters("@fldProductNutritionEnergy").Value = m_decNutritionEnergyKJ
        scCommand.Parameters("@fldProductNutritionProtein").Value = m_decNutritionProteinGrams
        scCommand.Parameters("@fldProductNutritionFatTotal").Value = m_decNutritionFatTotalGrams
        scCommand.Parameters("@fldProductNutritionFat").Value = m_decNutritionFatSaturatedGrams
        scCommand.Parameters("@fldProductNutritionCarbTotal").Value = m_decNutritionCarbsTotalGrams
        scCommand.Parameters("@fldProductNutritionSugars").Value = m_decNutritionCarbsSugarGrams
        scCommand.Parameters("@fldProductNutritionSodium").Value = m_decNutritionSodiumGrams
        scCommand.Parameters("@fldProductNutritionPotassium").Value = m_decNutritionPotassium
        scCommand.Parameters("@fldProductNutritionIngredients").Value = If(m_strNutritionIngredients, CType(DBNull.Value, Object))
        scCommand.Parameters("@fldProductNutritionAllergens").Value = If(m_strNutritionAllergens, CType(DBNull.Value, Object))

        scCommand.Parameters("@PosAllowDiscount").Value = m_blnPosAllowDiscount
        scCommand.Parameters("@IgnoreVariableMeasure").Value = m_blnIgnoreVariableMeasure
        scCommand.Parameters("@fldProductUseExpiry").Value = m_blnUseExpiry

    End Sub

    ''' <summary>
    ''' Loads every product. The supplier and extra-barcode maps are keyed by product code, and a
    ''' product with no entry gets Nothing for that list. The category, type and location
    ''' dictionaries are shared by all returned products.
    ''' </summary>
    Public Shared Function LoadAll(scConnection As SqlClient.SqlConnection,
                                   dicCategories As Dictionary(Of Integer, String),
                                   dicTypes As Dictionary(Of Integer, String),
                                   dicLocations As Dictionary(Of Long, String),
                                   dicSuppliers As Dictionary(Of String, List(Of ProductSupplier)),
                                   dicExtraBarcodes As Dictionary(Of String, List(Of String))) As List(Of Product)
        Dim lstProducts As New List(Of Product)
        ' ROW_NUMBER partitioned by code, with RowNum = 1 in the join, keeps at most one
        ' ProductAdditional row per product, so a code never appears twice in the result. The LEFT
        ' JOIN keeps products that have no additional row.
        Const SQL As String = "WITH pa AS (
	SELECT [ProductCode], [ProductCoOLLogo], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductTraceble], [ProductDefaultLocationID], ROW_NUMBER() OVER (PARTITION BY [ProductCode] ORDER BY [ProductCode]) AS [RowNum]
	FROM [ProductAdditional]
)
SELECT p.[fldProductCode], p.[fldProductEANBarcode], p.[fldProductCustCode], p.[fldProductPrice], p.[fldProductValue], p.[fldProductDescription], p.[fldProductWeightBase], p.[fldProductFixWeight], p.[fldProductTax], p.[fldProductTareWeight], p.[fldProductCategoryID], p.[fldProductTypeID], p.[fldProductLocationID], p.[fldProductGrade], p.[fldProductPackage], p.[fldProductShelfSize], p.[fldProductLevelWeight], p.[fldProductLevel], p.[ProductPosForeColor], p.[ProductPosBackColor], p.[ProductPosSortOrder], p.[fldProductNutritionServes], p.[fldProductNutritionSize], p.[fldProductNutritionEnergy], p.[fldProductNutritionProtein], p.[fldProductNutritionFatTotal], p.[fldProductNutritionFat], p.[fldProductNutritionCarbTotal], p.[fldProductNutritionSugars], p.[fldProductNutritionSodium], p.[fldProductNutritionPotassium], p.[fldProductNutritionIngredients], p.[fldProductNutritionAllergens], p.[PosAllowDiscount], p.[IgnoreVariableMeasure], p.[fldProductUseExpiry], p.[fldProductPiecesDependent], p.[fldProductPieces], pa.[ProductCoOLLogo], pa.[ProductCoOLPercentage], pa.[ProductCoOLDescription], pa.[ProductTraceble], pa.[ProductDefaultLocationID]
FROM [Product] p
LEFT JOIN pa ON pa.[ProductCode] = p.[fldProductCode] AND pa.[RowNum] = 1"
        Using scCommand As New SqlClient.SqlCommand(SQL, scConnection)
            Using drReader As SqlClient.SqlDataReader = scCommand.ExecuteReader()
                Try
                    ' The ordinals are taken before the first Read and reused for every row, since
                    ' the column layout is fixed for the result set.
                    Dim oOrds As New Ordinals(drReader)
                    Dim lstSuppliers As List(Of ProductSupplier)
                    Dim lstExtraBarcodes As List(Of String)
                    While drReader.Read
                        ' The code column value is used as the dictionary key after conversion to
                        ' String. A NULL code would not match any key, so that row would get
                        ' Nothing lists.
                        If dicSuppliers.ContainsKey(drReader(oOrds.fldProductCode)) Then
                            lstSuppliers = dicSuppliers(drReader(oOrds.fldProductCode))
                        Else
                            lstSuppliers = Nothing
                        End If
                        If dicExtraBarcodes.ContainsKey(drReader(oOrds.fldProductCode)) Then
                            lstExtraBarcodes = dicExtraBarcodes(drReader(oOrds.fldProductCode))
                        Else
                            lstExtraBarcodes = Nothing
                        End If
                        ' Each row is turned into a Product while the reader is positioned on it.
                        ' The constructor reads the columns straight from the live reader.
                        lstProducts.Add(New Product(drReader, oOrds, dicCategories, dicTypes, dicLocations, lstSuppliers, lstExtraBarcodes))
                    End While
                Finally
                    ' Closing in Finally releases the reader even when a constructor throws
                    ' mid-loop. In that case the partially filled list is not returned.
                    drReader.Close()
                End Try
            End Using
        End Using
        Return lstProducts
    End Function

    ''' <summary>
    ''' Identical to LoadAll except that the query keeps only rows with fldProductActive = 1. Both
    ''' SELECT lists must stay in step with Ordinals.
    ''' </summary>
    Public Shared Function LoadAllActive(scConnection As SqlClient.SqlConnection,
                                         dicCategories As Dictionary(Of Integer, String),
                                         dicTypes As Dictionary(Of Integer, String),
                                         dicLocations As Dictionary(Of Long, String),
                                         dicSuppliers As Dictionary(Of String, List(Of ProductSupplier)),
                                         dicExtraBarcodes As Dictionary(Of String, List(Of String))) As List(Of Product)
        Dim lstProducts As New List(Of Product)
        ' The same query as LoadAll with an active filter. A product whose flag is NULL or 0 is
        ' left out.
        Const SQL As String = "WITH pa AS (
	SELECT [ProductCode], [ProductCoOLLogo], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductTraceble], [ProductDefaultLocationID], ROW_NUMBER() OVER (PARTITION BY [ProductCode] ORDER BY [ProductCode]) AS [RowNum]
	FROM [ProductAdditional]
)
SELECT p.[fldProductCode], p.[fldProductEANBarcode], p.[fldProductCustCode], p.[fldProductPrice], p.[fldProductValue], p.[fldProductDescription], p.[fldProductWeightBase], p.[fldProductFixWeight], p.[fldProductTax], p.[fldProductTareWeight], p.[fldProductCategoryID], p.[fldProductTypeID], p.[fldProductLocationID], p.[fldProductGrade], p.[fldProductPackage], p.[fldProductShelfSize], p.[fldProductLevelWeight], p.[fldProductLevel], p.[ProductPosForeColor], p.[ProductPosBackColor], p.[ProductPosSortOrder], p.[fldProductNutritionServes], p.[fldProductNutritionSize], p.[fldProductNutritionEnergy], p.[fldProductNutritionProtein], p.[fldProductNutritionFatTotal], p.[fldProductNutritionFat], p.[fldProductNutritionCarbTotal], p.[fldProductNutritionSugars], p.[fldProductNutritionSodium], p.[fldProductNutritionPotassium], p.[fldProductNutritionIngredients], p.[fldProductNutritionAllergens], p.[PosAllowDiscount], p.[IgnoreVariableMeasure], p.[fldProductUseExpiry], p.[fldProductPiecesDependent], p.[fldProductPieces], pa.[ProductCoOLLogo], pa.[ProductCoOLPercentage], pa.[ProductCoOLDescription], pa.[ProductTraceble], pa.[ProductDefaultLocationID]
FROM [Product] p
LEFT JOIN pa ON pa.[ProductCode] = p.[fldProductCode] AND pa.[RowNum] = 1
WHERE p.[fldProductActive] = 1"
        Using scCommand As New SqlClient.SqlCommand(SQL, scConnection)
            Using drReader As SqlClient.SqlDataReader = scCommand.ExecuteReader()
                Try
                    Dim oOrds As New Ordinals(drReader)
                    Dim lstSuppliers As List(Of ProductSupplier)
                    Dim lstExtraBarcodes As List(Of String)
                    While drReader.Read
                        If dicSuppliers.ContainsKey(drReader(oOrds.fldProductCode)) Then
                            lstSuppliers = dicSuppliers(drReader(oOrds.fldProductCode))
                        Else
                            lstSuppliers = Nothing
                        End If
                        If dicExtraBarcodes.ContainsKey(drReader(oOrds.fldProductCode)) Then
                            lstExtraBarcodes = dicExtraBarcodes(drReader(oOrds.fldProductCode))
                        Else
                            lstExtraBarcodes = Nothing
                        End If
                        lstProducts.Add(New Product(drReader, oOrds, dicCategories, dicTypes, dicLocations, lstSuppliers, lstExtraBarcodes))
                    End While
                Finally
                    drReader.Close()
                End Try
            End Using
        End Using
        Return lstProducts
    End Function

    ''' <summary>
    ''' Builds a fresh INSERT command with its parameters declared but unset. SetParams fills them
    ''' afterwards, and the caller owns and disposes the command.
    ''' </summary>
    Private Shared Function CreateInsert(scConnection As SqlClient.SqlConnection) As SqlClient.SqlCommand
        Const SQL As String = "INSERT INTO [Product] ([fldProductCode], [fldProductEANBarcode], [fldProductCustCode], [fldProductPrice], [fldProductValue], [fldProductDescription], [fldProductWeightBase], [fldProductFixWeight], [fldProductTax], [fldProductTareWeight], [fldProductCategoryID], [fldProductTypeID], [fldProductLocationID], [fldProductGrade], [fldProductPackage], [fldProductShelfSize], [fldProductLevelWeight], [fldProductLevel], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [fldProductNutritionServes], [fldProductNutritionSize], [fldProductNutritionEnergy], [fldProductNutritionProtein], [fldProductNutritionFatTotal], [fldProductNutritionFat], [fldProductNutritionCarbTotal], [fldProductNutritionSugars], [fldProductNutritionSodium], [fldProductNutritionPotassium], [fldProductNutritionIngredients], [fldProductNutritionAllergens], [PosAllowDiscount], [IgnoreVariableMeasure], [fldProductUseExpiry])
VALUES (@fldProductCode, @fldProductEANBarcode, @fldProductCustCode, @fldProductPrice, @fldProductValue, @fldProductDescription, @fldProductWeightBase, @fldProductFixWeight, @fldProductTax, @fldProductTareWeight, @fldProductCategoryID, @fldProductTypeID, @fldProductLocationID, @fldProductGrade, @fldProductPackage, @fldProductShelfSize, @fldProductLevelWeight, @fldProductLevel, @ProductPosForeColor, @ProductPosBackColor, @ProductPosSortOrder, @fldProductNutritionServes, @fldProductNutritionSize, @fldProductNutritionEnergy, @fldProductNutritionProtein, @fldProductNutritionFatTotal, @fldProductNutritionFat, @fldProductNutritionCarbTotal, @fldProductNutritionSugars, @fldProductNutritionSodium, @fldProductNutritionPotassium, @fldProductNutritionIngredients, @fldProductNutritionAllergens, @PosAllowDiscount, @IgnoreVariableMeasure, @fldProductUseExpiry)"
        Dim scCommand As New SqlClient.SqlCommand(SQL, scConnection)
        With scCommand.Parameters
            ' Each parameter name here must match a placeholder in the SQL and a line in
            ' SetParams. The values assigned in SetParams are converted to these declared types
            ' when the command runs.
            .Add("@fldProductCode", SqlDbType.VarChar)
            .Add("@fldProductEANBarcode", SqlDbType.VarChar)
            .Add("@fldProductCustCode", SqlDbType.VarChar)
            .Add("@fldProductPrice", SqlDbType.VarChar)
            .Add("@fldProductValue", SqlDbType.VarChar)
            .Add("@fldProductDescription", SqlDbType.VarChar)
            .Add("@fldProductWeightBase", SqlDbType.VarChar)
            .Add("@fldProductFixWeight", SqlDbType.VarChar)
            .Add("@fldProductTax", SqlDbType.VarChar)
            .Add("@fldProductTareWeight", SqlDbType.VarChar)
            .Add("@fldProductCategoryID", SqlDbType.VarChar)
            .Add("@fldProductTypeID", SqlDbType.VarChar)
            .Add("@fldProductLocationID", SqlDbType.VarChar)
            .Add("@fldProductGrade", SqlDbType.VarChar)
            .Add("@fldProductPackage", SqlDbType.VarChar)
            .Add("@fldProductShelfSize", SqlDbType.VarChar)
            .Add("@fldProductLevelWeight", SqlDbType.VarChar)
            .Add("@fldProductLevel", SqlDbType.VarChar)
            .Add("@ProductPosForeColor", SqlDbType.VarChar)
            .Add("@ProductPosBackColor", SqlDbType.VarChar)
            .Add("@ProductPosSortOrder", SqlDbType.VarChar)
            .Add("@fldProductNutritionServes", SqlDbType.VarChar)
            .Add("@fldProductNutritionSize", SqlDbType.VarChar)
            .Add("@fldProductNutritionEnergy", SqlDbType.VarChar)
            .Add("@fldProductNutritionProtein", SqlDbType.VarChar)
            .Add("@fldProductNutritionFatTotal", SqlDbType.VarChar)
            .Add("@fldProductNutritionFat", SqlDbType.VarChar)
            .Add("@fldProductNutritionCarbTotal", SqlDbType.VarChar)
            .Add("@fldProductNutritionSugars", SqlDbType.VarChar)
            .Add("@fldProductNutritionSodium", SqlDbType.VarChar)
            .Add("@fldProductNutritionPotassium", SqlDbType.VarChar)
            .Add("@fldProductNutritionIngredients", SqlDbType.VarChar)
            .Add("@fldProductNutritionAllergens", SqlDbType.VarChar)
            ' The three flags are declared Bit, so the Boolean fields go across as 0 or 1.
            .Add("@PosAllowDiscount", SqlDbType.Bit)
            .Add("@IgnoreVariableMeasure", SqlDbType.Bit)
            .Add("@fldProductUseExpiry", SqlDbType.Bit)
        End With
        Return scCommand
    End Function

    Private Shared Function CreateUpdate(scConnection As SqlClient.SqlConnection) As SqlClient.SqlCommand
        ' A code matching no row updates nothing and raises no error. Save still clears the dirty
        ' flag afterwards.
        Const SQL As String = "UPDATE [Product] SET [fldProductEANBarcode] = @fldProductEANBarcode, [fldProductCustCode] = @fldProductCustCode, [fldProductPrice] = @fldProductPrice, [fldProductValue] = @fldProductValue, [fldProductDescription] = @fldProductDescription, [fldProductWeightBase] = @fldProductWeightBase, [fldProductFixWeight] = @fldProductFixWeight, [fldProductTax] = @fldProductTax, [fldProductTareWeight] = @fldProductTareWeight, [fldProductCategoryID] = @fldProductCategoryID, [fldProductTypeID] = @fldProductTypeID, [fldProductLocationID] = @fldProductLocationID, [fldProductGrade] = @fldProductGrade, [fldProductPackage] = @fldProductPackage, [fldProductShelfSize] = @fldProductShelfSize, [fldProductLevelWeight] = @fldProductLevelWeight, [fldProductLevel] = @fldProductLevel, [ProductPosForeColor] = @ProductPosForeColor, [ProductPosBackColor] = @ProductPosBackColor, [ProductPosSortOrder] = @ProductPosSortOrder, [fldProductNutritionServes] = @fldProductNutritionServes, [fldProductNutritionSize] = @fldProductNutritionSize, [fldProductNutritionEnergy] = @fldProductNutritionEnergy, [fldProductNutritionProtein] = @fldProductNutritionProtein, [fldProductNutritionFatTotal] = @fldProductNutritionFatTotal, [fldProductNutritionFat] = @fldProductNutritionFat, [fldProductNutritionCarbTotal] = @fldProductNutritionCarbTotal, [fldProductNutritionSugars] = @fldProductNutritionSugars, [fldProductNutritionSodium] = @fldProductNutritionSodium, [fldProductNutritionPotassium] = @fldProductNutritionPotassium, [fldProductNutritionIngredients] = @fldProductNutritionIngredients, [fldProductNutritionAllergens] = @fldProductNutritionAllergens, [PosAllowDiscount] = @PosAllowDiscount, [IgnoreVariableMeasure] = @IgnoreVariableMeasure, [fldProductUseExpiry] = @fldProductUseExpiry WHERE [fldProductCode] = @fldProductCode"
        Dim scCommand As New SqlClient.SqlCommand(SQL, scConnection)
        With scCommand.Parameters
            .Add("@fldProductCode", SqlDbType.VarChar)
            .Add("@fldProductEANBarcode", SqlDbType.VarChar)
            .Add("@fldProductCustCode", SqlDbType.VarChar)
            .Add("@fldProductPrice", SqlDbType.VarChar)
            .Add("@fldProductValue", SqlDbType.VarChar)
            .Add("@fldProductDescription", SqlDbType.VarChar)
            .Add("@fldProductWeightBase", SqlDbType.VarChar)
            .Add("@fldProductFixWeight", SqlDbType.VarChar)
            .Add("@fldProductTax", SqlDbType.VarChar)
            .Add("@fldProductTareWeight", SqlDbType.VarChar)
            .Add("@fldProductCategoryID", SqlDbType.VarChar)
            .Add("@fldProductTypeID", SqlDbType.VarChar)
            .Add("@fldProductLocationID", SqlDbType.VarChar)
            .Add("@fldProductGrade", SqlDbType.VarChar)
            .Add("@fldProductPackage", SqlDbType.VarChar)
            .Add("@fldProductShelfSize", SqlDbType.VarChar)
            .Add("@fldProductLevelWeight", SqlDbType.VarChar)
            .Add("@fldProductLevel", SqlDbType.VarChar)
            .Add("@ProductPosForeColor", SqlDbType.VarChar)
            .Add("@ProductPosBackColor", SqlDbType.VarChar)
            .Add("@ProductPosSortOrder", SqlDbType.VarChar)
            .Add("@fldProductNutritionServes", SqlDbType.VarChar)
            .Add("@fldProductNutritionSize", SqlDbType.VarChar)
            .Add("@fldProductNutritionEnergy", SqlDbType.VarChar)
            .Add("@fldProductNutritionProtein", SqlDbType.VarChar)
            .Add("@fldProductNutritionFatTotal", SqlDbType.VarChar)
            .Add("@fldProductNutritionFat", SqlDbType.VarChar)
            .Add("@fldProductNutritionCarbTotal", SqlDbType.VarChar)
            .Add("@fldProductNutritionSugars", SqlDbType.VarChar)
            .Add("@fldProductNutritionSodium", SqlDbType.VarChar)
            .Add("@fldProductNutritionPotassium", SqlDbType.VarChar)
            .Add("@fldProductNutritionIngredients", SqlDbType.VarChar)
            .Add("@fldProductNutritionAllergens", SqlDbType.VarChar)
            .Add("@PosAllowDiscount", SqlDbType.Bit)
            .Add("@IgnoreVariableMeasure", SqlDbType.Bit)
            .Add("@fldProductUseExpiry", SqlDbType.Bit)
        End With
        Return scCommand
    End Function

    ''' <summary>
    ''' Opens a connection from g_strConnectionString just for this save. The Using block disposes
    ''' it even if the save throws.
    ''' </summary>
    Public Sub Save()
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
            scConnection.Open()
            Save(scConnection)
            scConnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Needs an open connection. A new product is always inserted, even if nothing was set on it. A
    ''' loaded product is updated only when dirty, and otherwise the method does nothing.
    ''' </summary>
    Public Sub Save(scConnection As SqlClient.SqlConnection)
        ' Both flags are cleared only after ExecuteNonQuery returns. If the command throws, the
        ' product stays new or dirty and a later Save tries again.
        If m_blnIsNew Then
            Using scCommand As SqlClient.SqlCommand = CreateInsert(scConnection)
                SetParams(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
            ' Clearing IsNew makes the next change on this instance go through the UPDATE path.
            m_blnIsNew = False
            m_blnIsDirty = False
        ElseIf m_blnIsDirty Then
            ' Every saved column is rewritten, not just the properties that changed.
            Using scCommand As SqlClient.SqlCommand = CreateUpdate(scConnection)
                SetParams(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
            m_blnIsDirty = False
        End If
    End Sub

    ''' <summary>
    ''' Formats the ex-tax price as currency with the current culture. For example, under a culture
    ''' that uses a dollar sign, code "A1" with description "Apples" at 1.5 reads "A1 - Apples @
    ''' $1.50".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return ProductCode & " - " & Description & " @ " & Me.PricePerUnitExTax.ToString("C2")
    End Function

End Class
