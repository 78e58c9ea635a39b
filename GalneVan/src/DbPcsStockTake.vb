Public Class DbPcsStockTake
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Raised only from RaisePropertyChanged, which runs only when a setter sees a value different
    ''' from the stored one; the constructors and the flag resets in Save and BulkMerge write fields
    ''' directly and raise nothing.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Default query timeout
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30

    ''' <summary>
    ''' Field name for the cached modification flag
    ''' </summary>
    ''' <remarks>This column does not exist in the table, but is included in the schema for caching purposes</remarks>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    ''' <summary>
    ''' The value of fldStockTakeID
    ''' </summary>
    Private m_lngfldStockTakeID As Long
    ''' <summary>
    ''' The value of fldStockTakeProductDescription
    ''' </summary>
    Private m_strfldStockTakeProductDescription As String
    ''' <summary>
    ''' The value of fldStockTakeProductPackage
    ''' </summary>
    Private m_strfldStockTakeProductPackage As String
    ''' <summary>
    ''' The value of fldStockTakeProductWeight
    ''' </summary>
    Private m_decfldStockTakeProductWeight As Decimal
    ''' <summary>
    ''' The value of fldStockTakeProductQty
    ''' </summary>
    Private m_intfldStockTakeProductQty As Integer
    ''' <summary>
    ''' The value of fldStockTakeProductCode
    ''' </summary>
    Private m_strfldStockTakeProductCode As String
    ''' <summary>
    ''' The value of fldStockTakeProductBarCode
    ''' </summary>
    Private m_strfldStockTakeProductBarCode As String
    ''' <summary>
    ''' The value of fldStockTakeGrade
    ''' </summary>
    Private m_strfldStockTakeGrade As String
    ''' <summary>
    ''' The value of fldStockTakeBBD
    ''' </summary>
    Private m_dfldStockTakeBBD As Date
    ''' <summary>
    ''' The value of fldStockTakeEAN
    ''' </summary>
    Private m_lngfldStockTakeEAN As Long
    ''' <summary>
    ''' The value of fldStockTakeProductPrice
    ''' </summary>
    Private m_decfldStockTakeProductPrice As Decimal?
    ''' <summary>
    ''' The value of fldStockTakeProductType
    ''' </summary>
    Private m_strfldStockTakeProductType As String
    ''' <summary>
    ''' The value of fldStockTakeProductQtyCurrent
    ''' </summary>
    Private m_intfldStockTakeProductQtyCurrent As Integer?
    ''' <summary>
    ''' The value of fldStockTakeProductWeightCurrent
    ''' </summary>
    Private m_decfldStockTakeProductWeightCurrent As Decimal?
    ''' <summary>
    ''' The value of fldStockTakeProductSpecie
    ''' </summary>
    Private m_strfldStockTakeProductSpecie As String
    ''' <summary>
    ''' The value of fldStockTakeDate
    ''' </summary>
    Private m_dfldStockTakeDate As Date?
    ''' <summary>
    ''' The value of fldStockTakeSerial
    ''' </summary>
    Private m_lngfldStockTakeSerial As Long?
    ''' <summary>
    ''' The value of fldStockTakeLocationID
    ''' </summary>
    Private m_lngfldStockTakeLocationID As Long?
    ''' <summary>
    ''' The value of StockTakeScannedCode
    ''' </summary>
    Private m_strStockTakeScannedCode As String
    ''' <summary>
    ''' The value of StockTakeNote
    ''' </summary>
    Private m_strStockTakeNote As String
    ''' <summary>
    ''' The value of fldStocktakeProcessed
    ''' </summary>
    Private m_blnfldStocktakeProcessed As Boolean?

    ''' <summary>
    ''' Property for fldStockTakeID
    ''' </summary>
    Public Property fldStockTakeID As Long
        Get
            Return m_lngfldStockTakeID
        End Get
        Set(value As Long)
            ' Object.Equals boxes both Long values and compares them numerically, so assigning the
            ' same ID again does nothing at all.
            If Not Object.Equals(m_lngfldStockTakeID, value) Then
                m_lngfldStockTakeID = value
                ' Unlike every other setter this one does not set the dirty flag, so changing only
                ' the ID of a loaded record leaves Save with nothing to send; Save, ProcessMerge
                ' and their async forms store generated IDs through this setter so that listeners
                ' hear about them.
                RaisePropertyChanged("fldStockTakeID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for fldStockTakeProductDescription
    ''' </summary>
    Public Property fldStockTakeProductDescription As String
        Get
            Return m_strfldStockTakeProductDescription
        End Get
        Set(value As String)
            ' Object.Equals on strings compares by ordinal value, so a change in letter case
            ' counts as a change, and Nothing differs from an empty string.
            If Not Object.Equals(m_strfldStockTakeProductDescription, value) Then
                m_strfldStockTakeProductDescription = value
                ' Setting the dirty flag is what makes a loaded record take Save's UPDATE branch,
                ' pass the filter in the list Save, and upload 1 in the __MODIFIED__ column of a
                ' merge.
                m_blnIsDirty = True
                RaisePropertyChanged("fldStockTakeProductDescription")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for fldStockTakeProductPackage
    ''' </summary>
    Public Property fldStockTakeProductPackage As String
        Get
            Return m_strfldStockTakeProductPackage
        End Get
        Set(value As String)
            If Not Object.Equals(m_strfldStockTakeProductPackage, value) Then
                ' Description, package, code and grade are written to the database as they stand,
                ' without a Nothing-to-DBNull step, unlike the nullable text columns.
                m_strfldStockTakeProductPackage = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldStockTakeProductPackage")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for fldStockTakeProductWeight
    ''' </summary>
    Public Property fldStockTakeProductWeight As Decimal
        Get
            Return m_decfldStockTakeProductWeight
        End Get
        Set(value As Decimal)
            ' Decimal equality is numeric, so assigning 1.50 over a stored 1.5 counts as no
            ' change; the value is sent as MONEY, which keeps four decimal places, so 1.23456
            ' comes back from the database as 1.2346.
            If Not Object.Equals(m_decfldStockTakeProductWeight, value) Then
                m_decfldStockTakeProductWeight = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldStockTakeProductWeight")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for fldStockTakeProductQty
    ''' </summary>
    Public Property fldStockTakeProductQty As Integer
        Get
            Return m_intfldStockTakeProductQty
        End Get
        Set(value As Integer)
            ' A plain Integer cannot be empty, so a record built by the parameterless constructor
            ' starts with quantity 0 and writes 0 unless a value is assigned.
            If Not Object.Equals(m_intfldStockTakeProductQty, value) Then
                m_intfldStockTakeProductQty = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldStockTakeProductQty")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for fldStockTakeProductCode
    ''' </summary>
    Public Property fldStockTakeProductCode As String
        Get
            Return m_strfldStockTakeProductCode
        End Get
        Set(value As String)
            If Not Object.Equals(m_strfldStockTakeProductCode, value) Then
                m_strfldStockTakeProductCode = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldStockTakeProductCode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for fldStockTakeProductBarCode
    ''' </summary>
    Public Property fldStockTakeProductBarCode As String
        Get
            Return m_strfldStockTakeProductBarCode
        End Get
        Set(value As String)
            ' Nothing here is turned into DBNull by the insert, update and merge mappings, and a
            ' NULL column loads back as Nothing, so an empty bar code round-trips as Nothing.
            If Not Object.Equals(m_strfldStockTakeProductBarCode, value) Then
                m_strfldStockTakeProductBarCode = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldStockTakeProductBarCode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for fldStockTakeGrade
    ''' </summary>
    Public Property fldStockTakeGrade As String
        Get
            Return m_strfldStockTakeGrade
        End Get
        Set(value As String)
            If Not Object.Equals(m_strfldStockTakeGrade, value) Then
                m_strfldStockTakeGrade = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldStockTakeGrade")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for fldStockTakeBBD
    ''' </summary>
    Public Property fldStockTakeBBD As Date
        Get
            Return m_dfldStockTakeBBD
        End Get
        Set(value As Date)
            ' The value is sent as SQL DATETIME, which rounds to about a third of a millisecond,
            ' so a date reloaded from the database can compare unequal to the one originally set
            ' and would mark the record dirty if assigned again.
            If Not Object.Equals(m_dfldStockTakeBBD, value) Then
                m_dfldStockTakeBBD = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldStockTakeBBD")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for fldStockTakeEAN
    ''' </summary>
    Public Property fldStockTakeEAN As Long
        Get
            Return m_lngfldStockTakeEAN
        End Get
        Set(value As Long)
            ' Stored as a plain Long and written without a null check, so an unset EAN is saved as
            ' 0.
            If Not Object.Equals(m_lngfldStockTakeEAN, value) Then
                m_lngfldStockTakeEAN = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldStockTakeEAN")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for fldStockTakeProductPrice
    ''' </summary>
    Public Property fldStockTakeProductPrice As Decimal?
        Get
            Return m_decfldStockTakeProductPrice
        End Get
        Set(value As Decimal?)
            ' Boxing an empty Decimal? gives Nothing, so Object.Equals treats two empty prices as
            ' equal but an empty price and a zero price as different, and clearing a price marks
            ' the record dirty.
            If Not Object.Equals(m_decfldStockTakeProductPrice, value) Then
                m_decfldStockTakeProductPrice = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldStockTakeProductPrice")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for fldStockTakeProductType
    ''' </summary>
    Public Property fldStockTakeProductType As String
        Get
            Return m_strfldStockTakeProductType
        End Get
        Set(value As String)
            ' The product type column is nullable: Nothing is written as DBNull and a NULL column
            ' reads back as Nothing.
            If Not Object.Equals(m_strfldStockTakeProductType, value) Then
                m_strfldStockTakeProductType = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldStockTakeProductType")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for fldStockTakeProductQtyCurrent
    ''' </summary>
    Public Property fldStockTakeProductQtyCurrent As Integer?
        Get
            Return m_intfldStockTakeProductQtyCurrent
        End Get
        Set(value As Integer?)
            ' An empty current quantity is written as NULL rather than 0 by every writer, so
            ' readers can tell "not counted" apart from "counted as zero".
            If Not Object.Equals(m_intfldStockTakeProductQtyCurrent, value) Then
                m_intfldStockTakeProductQtyCurrent = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldStockTakeProductQtyCurrent")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for fldStockTakeProductWeightCurrent
    ''' </summary>
    Public Property fldStockTakeProductWeightCurrent As Decimal?
        Get
            Return m_decfldStockTakeProductWeightCurrent
        End Get
        Set(value As Decimal?)
            ' Like the price, an empty current weight maps to NULL and a set one is sent as MONEY
            ' with four decimal places.
            If Not Object.Equals(m_decfldStockTakeProductWeightCurrent, value) Then
                m_decfldStockTakeProductWeightCurrent = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldStockTakeProductWeightCurrent")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for fldStockTakeProductSpecie
    ''' </summary>
    Public Property fldStockTakeProductSpecie As String
        Get
            Return m_strfldStockTakeProductSpecie
        End Get
        Set(value As String)
            If Not Object.Equals(m_strfldStockTakeProductSpecie, value) Then
                m_strfldStockTakeProductSpecie = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldStockTakeProductSpecie")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for fldStockTakeDate
    ''' </summary>
    Public Property fldStockTakeDate As Date?
        Get
            Return m_dfldStockTakeDate
        End Get
        Set(value As Date?)
            ' LoadAllByLocationDate filters on this column with a range, so a record whose date
            ' stays empty is never returned by that loader.
            If Not Object.Equals(m_dfldStockTakeDate, value) Then
                m_dfldStockTakeDate = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldStockTakeDate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for fldStockTakeSerial
    ''' </summary>
    Public Property fldStockTakeSerial As Long?
        Get
            Return m_lngfldStockTakeSerial
        End Get
        Set(value As Long?)
            ' An empty serial is written as NULL; any Long, including 0, counts as a set value and
            ' is written as it is.
            If Not Object.Equals(m_lngfldStockTakeSerial, value) Then
                m_lngfldStockTakeSerial = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldStockTakeSerial")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for fldStockTakeLocationID
    ''' </summary>
    Public Property fldStockTakeLocationID As Long?
        Get
            Return m_lngfldStockTakeLocationID
        End Get
        Set(value As Long?)
            ' LoadAllByLocationDate compares this column by equality, so a record with no location
            ' never appears in its results.
            If Not Object.Equals(m_lngfldStockTakeLocationID, value) Then
                m_lngfldStockTakeLocationID = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldStockTakeLocationID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for StockTakeScannedCode
    ''' </summary>
    '''<remarks>Do not delete or change this property name.If renamed, the existing code will not work!Change only the database column to which this is mapped.</remarks>
    Public Property StockTakeScannedCode As String
        Get
            Return m_strStockTakeScannedCode
        End Get
        Set(value As String)
            If Not Object.Equals(m_strStockTakeScannedCode, value) Then
                ' Scanned code and note follow the same Nothing-to-DBNull mapping as the other
                ' nullable text columns and are sent as NVARCHAR.
                m_strStockTakeScannedCode = value
                m_blnIsDirty = True
                RaisePropertyChanged("StockTakeScannedCode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for StockTakeNote
    ''' </summary>
    '''<remarks>Do not delete or change this property name.If renamed, the existing code will not work!Change only the database column to which this is mapped.</remarks>
    Public Property StockTakeNote As String
        Get
            Return m_strStockTakeNote
        End Get
        Set(value As String)
            If Not Object.Equals(m_strStockTakeNote, value) Then
                m_strStockTakeNote = value
                m_blnIsDirty = True
                RaisePropertyChanged("StockTakeNote")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Property for fldStocktakeProcessed
    ''' </summary>
    Public Property fldStocktakeProcessed As Boolean?
        Get
            Return m_blnfldStocktakeProcessed
        End Get
        Set(value As Boolean?)
            ' Three states are possible; Object.Equals tells Nothing apart from False, so going
            ' from unset to False marks the record dirty and raises the event.
            If Not Object.Equals(m_blnfldStocktakeProcessed, value) Then
                m_blnfldStocktakeProcessed = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldStocktakeProcessed")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag whether the record is new (ie not in the DB)
    ''' </summary>
    Private m_blnIsNew As Boolean

    ''' <summary>
    ''' Flag whether the record is modified
    ''' </summary>
    Private m_blnIsDirty As Boolean

    ''' <summary>
    ''' List of the escaped select fields
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields() As String = {
        "[fldStockTakeID]",
        "[fldStockTakeProductDescription]",
        "[fldStockTakeProductPackage]",
        "[fldStockTakeProductWeight]",
        "[fldStockTakeProductQty]",
        "[fldStockTakeProductCode]",
        "[fldStockTakeProductBarCode]",
        "[fldStockTakeGrade]",
        "[fldStockTakeBBD]",
        "[fldStockTakeEAN]",
        "[fldStockTakeProductPrice]",
        "[fldStockTakeProductType]",
        "[fldStockTakeProductQtyCurrent]",
        "[fldStockTakeProductWeightCurrent]",
        "[fldStockTakeProductSpecie]",
        "[fldStockTakeDate]",
        "[fldStockTakeSerial]",
        "[fldStockTakeLocationID]",
        "[StockTakeScannedCode]",
        "[StockTakeNote]",
        "[fldStocktakeProcessed]"
        }

    ''' <summary>
    ''' Class constructor
    ''' </summary>
    Public Sub New()
        ' Only this constructor marks a record as new; records built from a reader keep the
        ' default False, so Save updates them and Delete acts on them.
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Class constructor, used internally to create a record based on a Data Reader containing ALL fields of the DbPCSStockTake enumerated in the same order. 
    ''' </summary>
    Protected Sub New(ByVal drReader As System.Data.SqlClient.SqlDataReader)
        ' Reads by position, so the reader must return columns in the order CreateSelect writes
        ' them, which is also the order of EscapedSelectFields; the columns read here without an
        ' IsDBNull check must be non-null in the row, otherwise converting DBNull throws.
        m_lngfldStockTakeID = drReader(0)
        m_strfldStockTakeProductDescription = drReader(1)
        m_strfldStockTakeProductPackage = drReader(2)
        m_decfldStockTakeProductWeight = drReader(3)
        m_intfldStockTakeProductQty = drReader(4)
        m_strfldStockTakeProductCode = drReader(5)
        ' Nullable text columns are tested with IsDBNull first and become Nothing, which the
        ' writers turn back into DBNull.
        m_strfldStockTakeProductBarCode = If(drReader.IsDBNull(6), Nothing, drReader(6))
        m_strfldStockTakeGrade = drReader(7)
        m_dfldStockTakeBBD = drReader(8)
        m_lngfldStockTakeEAN = drReader(9)
        ' CType(Nothing, Decimal?) gives the If operator a nullable result type; with a bare
        ' Nothing the result type would be Decimal and a NULL price would load as 0 instead of
        ' empty.
        m_decfldStockTakeProductPrice = If(drReader.IsDBNull(10), CType(Nothing, Decimal?), CDec(drReader(10)))
        m_strfldStockTakeProductType = If(drReader.IsDBNull(11), Nothing, drReader(11))
        m_intfldStockTakeProductQtyCurrent = If(drReader.IsDBNull(12), CType(Nothing, Integer?), CInt(drReader(12)))
        m_decfldStockTakeProductWeightCurrent = If(drReader.IsDBNull(13), CType(Nothing, Decimal?), CDec(drReader(13)))
        m_strfldStockTakeProductSpecie = If(drReader.IsDBNull(14), Nothing, drReader(14))
        m_dfldStockTakeDate = If(drReader.IsDBNull(15), CType(Nothing, Date?), CDate(drReader(15)))
        m_lngfldStockTakeSerial = If(drReader.IsDBNull(16), CType(Nothing, Long?), CLng(drReader(16)))
        m_lngfldStockTakeLocationID = If(drReader.IsDBNull(17), CType(Nothing, Long?), CLng(drReader(17)))
        m_strStockTakeScannedCode = If(drReader.IsDBNull(18), Nothing, drReader(18))
        m_strStockTakeNote = If(drReader.IsDBNull(19), Nothing, drReader(19))
        m_blnfldStocktakeProcessed = If(drReader.IsDBNull(20), CType(Nothing, Boolean?), CBool(drReader(20)))
    End Sub

    ''' <summary>
    ''' Reader class constructor, used internally to create a record based on a Data Reader containing ALL or ANY fields of the DbPCSStockTake. The field positions are passed in the oOrdinal object.
    ''' </summary> 
    Public Sub New(drReader As System.Data.SqlClient.SqlDataReader, oOrdinals As Ordinals)
        ' An ordinal of -1 means the reader has no such column, and the field keeps its default
        ' (0, Nothing or an empty nullable) instead of throwing; this is what lets partial or
        ' prefixed result sets load. The new flag stays False here too.
        If oOrdinals.FieldfldStockTakeID > -1 Then m_lngfldStockTakeID = drReader(oOrdinals.FieldfldStockTakeID)
        If oOrdinals.FieldfldStockTakeProductDescription > -1 Then m_strfldStockTakeProductDescription = drReader(oOrdinals.FieldfldStockTakeProductDescription)
        If oOrdinals.FieldfldStockTakeProductPackage > -1 Then m_strfldStockTakeProductPackage = drReader(oOrdinals.FieldfldStockTakeProductPackage)
        If oOrdinals.FieldfldStockTakeProductWeight > -1 Then m_decfldStockTakeProductWeight = drReader(oOrdinals.FieldfldStockTakeProductWeight)
        If oOrdinals.FieldfldStockTakeProductQty > -1 Then m_intfldStockTakeProductQty = drReader(oOrdinals.FieldfldStockTakeProductQty)
        If oOrdinals.FieldfldStockTakeProductCode > -1 Then m_strfldStockTakeProductCode = drReader(oOrdinals.FieldfldStockTakeProductCode)
        ' Positions come from an Ordinals object built on a reader of the same shape; ordinals
        ' taken from a different reader would read the wrong columns or fail.
        If oOrdinals.FieldfldStockTakeProductBarCode > -1 Then m_strfldStockTakeProductBarCode = If(drReader.IsDBNull(oOrdinals.FieldfldStockTakeProductBarCode), Nothing, drReader(oOrdinals.FieldfldStockTakeProductBarCode))
        If oOrdinals.FieldfldStockTakeGrade > -1 Then m_strfldStockTakeGrade = drReader(oOrdinals.FieldfldStockTakeGrade)
        If oOrdinals.FieldfldStockTakeBBD > -1 Then m_dfldStockTakeBBD = drReader(oOrdinals.FieldfldStockTakeBBD)
        If oOrdinals.FieldfldStockTakeEAN > -1 Then m_lngfldStockTakeEAN = drReader(oOrdinals.FieldfldStockTakeEAN)
        If oOrdinals.FieldfldStockTakeProductPrice > -1 Then m_decfldStockTakeProductPrice = If(drReader.IsDBNull(oOrdinals.FieldfldStockTakeProductPrice), CType(Nothing, Decimal?), CDec(drReader(oOrdinals.FieldfldStockTakeProductPrice)))
        If oOrdinals.FieldfldStockTakeProductType > -1 Then m_strfldStockTakeProductType = If(drReader.IsDBNull(oOrdinals.FieldfldStockTakeProductType), Nothing, drReader(oOrdinals.FieldfldStockTakeProductType))
        If oOrdinals.FieldfldStockTakeProductQtyCurrent > -1 Then m_intfldStockTakeProductQtyCurrent = If(drReader.IsDBNull(oOrdinals.FieldfldStockTakeProductQtyCurrent), CType(Nothing, Integer?), CInt(drReader(oOrdinals.FieldfldStockTakeProductQtyCurrent)))
        If oOrdinals.FieldfldStockTakeProductWeightCurrent > -1 Then m_decfldStockTakeProductWeightCurrent = If(drReader.IsDBNull(oOrdinals.FieldfldStockTakeProductWeightCurrent), CType(Nothing, Decimal?), CDec(drReader(oOrdinals.FieldfldStockTakeProductWeightCurrent)))
        If oOrdinals.FieldfldStockTakeProductSpecie > -1 Then m_strfldStockTakeProductSpecie = If(drReader.IsDBNull(oOrdinals.FieldfldStockTakeProductSpecie), Nothing, drReader(oOrdinals.FieldfldStockTakeProductSpecie))
        If oOrdinals.FieldfldStockTakeDate > -1 Then m_dfldStockTakeDate = If(drReader.IsDBNull(oOrdinals.FieldfldStockTakeDate), CType(Nothing, Date?), CDate(drReader(oOrdinals.FieldfldStockTakeDate)))
        If oOrdinals.FieldfldStockTakeSerial > -1 Then m_lngfldStockTakeSerial = If(drReader.IsDBNull(oOrdinals.FieldfldStockTakeSerial), CType(Nothing, Long?), CLng(drReader(oOrdinals.FieldfldStockTakeSerial)))
        If oOrdinals.FieldfldStockTakeLocationID > -1 Then m_lngfldStockTakeLocationID = If(drReader.IsDBNull(oOrdinals.FieldfldStockTakeLocationID), CType(Nothing, Long?), CLng(drReader(oOrdinals.FieldfldStockTakeLocationID)))
        If oOrdinals.FieldStockTakeScannedCode > -1 Then m_strStockTakeScannedCode = If(drReader.IsDBNull(oOrdinals.FieldStockTakeScannedCode), Nothing, drReader(oOrdinals.FieldStockTakeScannedCode))
        If oOrdinals.FieldStockTakeNote > -1 Then m_strStockTakeNote = If(drReader.IsDBNull(oOrdinals.FieldStockTakeNote), Nothing, drReader(oOrdinals.FieldStockTakeNote))
        If oOrdinals.FieldfldStocktakeProcessed > -1 Then m_blnfldStocktakeProcessed = If(drReader.IsDBNull(oOrdinals.FieldfldStocktakeProcessed), CType(Nothing, Boolean?), CBool(drReader(oOrdinals.FieldfldStocktakeProcessed)))

    End Sub

    ''' <summary>
    ''' Raises the PropertyChanged event
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        ' Handlers run synchronously on the calling thread, before the setter that triggered them
        ' returns.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Sets the params for the INSERT stored procedure
    ''' </summary>
    Protected Sub SetParamsInsert(ByVal scCommand As SqlClient.SqlCommand)
        ' Indexes follow the order CreateInsert adds its parameters, which leaves out the ID
        ' because the database assigns it; this list and that Add list have to change together.
        scCommand.Parameters.Item(0).Value = m_strfldStockTakeProductDescription
        scCommand.Parameters.Item(1).Value = m_strfldStockTakeProductPackage
        scCommand.Parameters.Item(2).Value = m_decfldStockTakeProductWeight
        scCommand.Parameters.Item(3).Value = m_intfldStockTakeProductQty
        scCommand.Parameters.Item(4).Value = m_strfldStockTakeProductCode
        ' DirectCast to Object gives both If branches the common type Object, so a Nothing string
        ' becomes DBNull.Value rather than an unset parameter.
        scCommand.Parameters.Item(5).Value = If(m_strfldStockTakeProductBarCode Is Nothing, DBNull.Value, DirectCast(m_strfldStockTakeProductBarCode, Object))
        scCommand.Parameters.Item(6).Value = m_strfldStockTakeGrade
        scCommand.Parameters.Item(7).Value = m_dfldStockTakeBBD
        scCommand.Parameters.Item(8).Value = m_lngfldStockTakeEAN
        ' For nullable values HasValue chooses between the unwrapped value and DBNull.Value, and
        ' the If result is Object because the two branches share no other type.
        scCommand.Parameters.Item(9).Value = If(m_decfldStockTakeProductPrice.HasValue, m_decfldStockTakeProductPrice.Value, DBNull.Value)
        scCommand.Parameters.Item(10).Value = If(m_strfldStockTakeProductType Is Nothing, DBNull.Value, DirectCast(m_strfldStockTakeProductType, Object))
        scCommand.Parameters.Item(11).Value = If(m_intfldStockTakeProductQtyCurrent.HasValue, m_intfldStockTakeProductQtyCurrent.Value, DBNull.Value)
        scCommand.Parameters.Item(12).Value = If(m_decfldStockTakeProductWeightCurrent.HasValue, m_decfldStockTakeProductWeightCurrent.Value, DBNull.Value)
        scCommand.Parameters.Item(13).Value = If(m_strfldStockTakeProductSpecie Is Nothing, DBNull.Value, DirectCast(m_strfldStockTakeProductSpecie, Object))
        scCommand.Parameters.Item(14).Value = If(m_dfldStockTakeDate.HasValue, m_dfldStockTakeDate.Value, DBNull.Value)
        scCommand.Parameters.Item(15).Value = If(m_lngfldStockTakeSerial.HasValue, m_lngfldStockTakeSerial.Value, DBNull.Value)
        scCommand.Parameters.Item(16).Value = If(m_lngfldStockTakeLocationID.HasValue, m_lngfldStockTakeLocationID.Value, DBNull.Value)
        scCommand.Parameters.Item(17).Value = If(m_strStockTakeScannedCode Is Nothing, DBNull.Value, DirectCast(m_strStockTakeScannedCode, Object))
        scCommand.Parameters.Item(18).Value = If(m_strStockTakeNote Is Nothing, DBNull.Value, DirectCast(m_strStockTakeNote, Object))
        scCommand.Parameters.Item(19).Value = If(m_blnfldStocktakeProcessed.HasValue, m_blnfldStocktakeProcessed.Value, DBNull.Value)
    End Sub

    ''' <summary>
    ''' Sets the params for the UPDATE stored procedure
    ''' </summary>
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlClient.SqlCommand)
        ' Index 0 is the ID because CreateUpdate adds @fldStockTakeID first, although the SQL text
        ' uses it only in the WHERE clause; the SQL matches parameters by name, so only the Add
        ' order and these indexes have to agree.
        scCommand.Parameters.Item(0).Value = m_lngfldStockTakeID
        scCommand.Parameters.Item(1).Value = m_strfldStockTakeProductDescription
        scCommand.Parameters.Item(2).Value = m_strfldStockTakeProductPackage
        scCommand.Parameters.Item(3).Value = m_decfldStockTakeProductWeight
        scCommand.Parameters.Item(4).Value = m_intfldStockTakeProductQty
        scCommand.Parameters.Item(5).Value = m_strfldStockTakeProductCode
        scCommand.Parameters.Item(6).Value = If(m_strfldStockTakeProductBarCode Is Nothing, DBNull.Value, DirectCast(m_strfldStockTakeProductBarCode, Object))
        scCommand.Parameters.Item(7).Value = m_strfldStockTakeGrade
        scCommand.Parameters.Item(8).Value = m_dfldStockTakeBBD
        scCommand.Parameters.Item(9).Value = m_lngfldStockTakeEAN
        scCommand.Parameters.Item(10).Value = If(m_decfldStockTakeProductPrice.HasValue, m_decfldStockTakeProductPrice.Value, DBNull.Value)
        scCommand.Parameters.Item(11).Value = If(m_strfldStockTakeProductType Is Nothing, DBNull.Value, DirectCast(m_strfldStockTakeProductType, Object))
        scCommand.Parameters.Item(12).Value = If(m_intfldStockTakeProductQtyCurrent.HasValue, m_intfldStockTakeProductQtyCurrent.Value, DBNull.Value)
        scCommand.Parameters.Item(13).Value = If(m_decfldStockTakeProductWeightCurrent.HasValue, m_decfldStockTakeProductWeightCurrent.Value, DBNull.Value)
        scCommand.Parameters.Item(14).Value = If(m_strfldStockTakeProductSpecie Is Nothing, DBNull.Value, DirectCast(m_strfldStockTakeProductSpecie, Object))
        scCommand.Parameters.Item(15).Value = If(m_dfldStockTakeDate.HasValue, m_dfldStockTakeDate.Value, DBNull.Value)
        scCommand.Parameters.Item(16).Value = If(m_lngfldStockTakeSerial.HasValue, m_lngfldStockTakeSerial.Value, DBNull.Value)
        scCommand.Parameters.Item(17).Value = If(m_lngfldStockTakeLocationID.HasValue, m_lngfldStockTakeLocationID.Value, DBNull.Value)
        scCommand.Parameters.Item(18).Value = If(m_strStockTakeScannedCode Is Nothing, DBNull.Value, DirectCast(m_strStockTakeScannedCode, Object))
        scCommand.Parameters.Item(19).Value = If(m_strStockTakeNote Is Nothing, DBNull.Value, DirectCast(m_strStockTakeNote, Object))
        scCommand.Parameters.Item(20).Value = If(m_blnfldStocktakeProcessed.HasValue, m_blnfldStocktakeProcessed.Value, DBNull.Value)
    End Sub

    ''' <summary>
    ''' Sets the params for the DELETE stored procedure
    ''' </summary>
    Protected Sub SetParamsDelete(ByVal scCommand As SqlClient.SqlCommand)
        ' The DELETE command has a single parameter, the ID, at index 0.
        scCommand.Parameters.Item(0).Value = m_lngfldStockTakeID
    End Sub

    ''' <summary>
    ''' Maps the object to the record set that is used for merging (UPSERT). This function needs to be kept in sync with CreateBulkMergeTable() and the schema of the temporary table.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As System.Data.DataRow)
        ' Positions must match the columns CreateBulkMergeTable adds. A new record carries ID 0,
        ' which the MERGE ON clause matches only against a target row whose ID is 0, so new
        ' records normally reach the insert branch.
        drRow(0) = m_lngfldStockTakeID
        drRow(1) = m_strfldStockTakeProductDescription
        drRow(2) = m_strfldStockTakeProductPackage
        drRow(3) = m_decfldStockTakeProductWeight
        drRow(4) = m_intfldStockTakeProductQty
        drRow(5) = m_strfldStockTakeProductCode
        drRow(6) = If(m_strfldStockTakeProductBarCode Is Nothing, DBNull.Value, DirectCast(m_strfldStockTakeProductBarCode, Object))
        drRow(7) = m_strfldStockTakeGrade
        drRow(8) = m_dfldStockTakeBBD
        drRow(9) = m_lngfldStockTakeEAN
        drRow(10) = If(m_decfldStockTakeProductPrice.HasValue, m_decfldStockTakeProductPrice.Value, DBNull.Value)
        drRow(11) = If(m_strfldStockTakeProductType Is Nothing, DBNull.Value, DirectCast(m_strfldStockTakeProductType, Object))
        drRow(12) = If(m_intfldStockTakeProductQtyCurrent.HasValue, m_intfldStockTakeProductQtyCurrent.Value, DBNull.Value)
        drRow(13) = If(m_decfldStockTakeProductWeightCurrent.HasValue, m_decfldStockTakeProductWeightCurrent.Value, DBNull.Value)
        drRow(14) = If(m_strfldStockTakeProductSpecie Is Nothing, DBNull.Value, DirectCast(m_strfldStockTakeProductSpecie, Object))
        drRow(15) = If(m_dfldStockTakeDate.HasValue, m_dfldStockTakeDate.Value, DBNull.Value)
        drRow(16) = If(m_lngfldStockTakeSerial.HasValue, m_lngfldStockTakeSerial.Value, DBNull.Value)
        drRow(17) = If(m_lngfldStockTakeLocationID.HasValue, m_lngfldStockTakeLocationID.Value, DBNull.Value)
        drRow(18) = If(m_strStockTakeScannedCode Is Nothing, DBNull.Value, DirectCast(m_strStockTakeScannedCode, Object))
        drRow(19) = If(m_strStockTakeNote Is Nothing, DBNull.Value, DirectCast(m_strStockTakeNote, Object))
        drRow(20) = If(m_blnfldStocktakeProcessed.HasValue, m_blnfldStocktakeProcessed.Value, DBNull.Value)
        ' The dirty flag becomes the __MODIFIED__ column, which gates the MERGE update branch: a
        ' loaded record left untouched uploads 0 and is matched but not rewritten. The insert
        ' branch does not check this flag, so a new record is inserted whatever it holds.
        drRow(21) = m_blnIsDirty
    End Sub

    ''' <summary>
    ''' Maps the object to the record set that is used for deleting. This function needs to be kept in sync with CreateBulkDeleteTable() and the schema of the temporary table.
    ''' </summary>
    Protected Sub SetRowDelete(ByVal drRow As System.Data.DataRow)
        ' Only the ID goes to the delete temp table; the joined DELETE matches on it alone.
        drRow(0) = m_lngfldStockTakeID
    End Sub

#Region "Get Count"

    ''' <summary>
    ''' Gets the total number of records in the database for the table
    ''' </summary>
    Public Shared Function GetCount(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
        ' No WHERE and no parameters, so the count covers the whole table; the Object from the
        ' scalar is converted to Integer on return.
        Using scCmd As SqlClient.SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromScalar(scCmd)
        End Using
    End Function

#End Region

#Region "Load"

    ''' <summary>
    ''' Load all StockTake records.
    ''' </summary>       
    Public Shared Function LoadAll(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As List(Of DbPcsStockTake)
        ' No WHERE, parameters or ORDER BY, so every row is returned in whatever order the server
        ' produces, and each object built this way is not new and not dirty.
        Using scCmd As SqlClient.SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCmd)
        End Using
    End Function

    ''' <summary>
    ''' Load a StockTake record by a StockTake object. 
    ''' </summary>
    Public Shared Function LoadByID(lngfldStockTakeID As Long, scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As DbPcsStockTake
        ' The ID travels as a BIGINT parameter rather than in the SQL text; the result is Nothing
        ' when no row matches, since LoadFromCommand builds an object only after a successful
        ' Read.
        Using scCmd As SqlClient.SqlCommand = CreateSelect({"[fldStockTakeID] = @fldStockTakeID"}, {CreateParam("@fldStockTakeID", System.Data.SqlDbType.BigInt, lngfldStockTakeID)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCmd)
        End Using
    End Function

#End Region

#Region "Save, Sync"

    ''' <summary>
    ''' Saves or Inserts a StockTake object. 
    ''' </summary>
    Public Sub Save(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing)
        ' The new flag decides INSERT versus UPDATE; a loaded record that no setter changed falls
        ' through both branches and nothing is sent.
        If m_blnIsNew Then
            Using scCmd As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCmd)
                ' The INSERT batch ends with SELECT * FROM @Output, so the first row of this
                ' reader holds the ID the database generated.
                Using drReader As SqlClient.SqlDataReader = scCmd.ExecuteReader()
                    Try
                        If drReader.Read Then
                            ' Assigned through the property so listeners see the new ID; that
                            ' setter does not touch the dirty flag, which is cleared just below
                            ' anyway.
                            fldStockTakeID = drReader(0)
                        End If
                    Finally
                        drReader.Close()
                    End Try
                End Using
                ' The flags are cleared only after the reader finished without an exception; if
                ' the command throws, the record stays new and calling Save again runs another
                ' INSERT.
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scCmd As SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCmd)
                ' Every column is rewritten from the object in one statement, whichever property
                ' changed.
                scCmd.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Delete a StockTake object. 
    ''' </summary>
    Public Sub Delete(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing)
        ' A record that was never saved has no row, so nothing is sent; after a delete the flags
        ' are left as they were.
        If Not m_blnIsNew Then
            Using scCmd As SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCmd)
                scCmd.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Merge-saves a list of StockTake objects using a custom bulk merge. This allows for inserting, updating, and skipping delete, which avoids the SELECT-DELETE-SELECT-UPDATE-SELECT-INSERT-SELECT sequence of normal inserting.
    ''' </summary>
    ''' <returns>A Changes object with the number of records deleted, inserted and updated by the sync.</returns>
    Public Shared Function Save(lstRecords As List(Of DbPcsStockTake), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
        ' Only new or dirty records are passed on, so untouched ones are neither uploaded nor
        ' counted; an empty list still creates the temp table, runs the merge and drops the table,
        ' returning all counts as 0.
        Dim tRecord As DbPcsStockTake, lstSave = New LinkedList(Of DbPcsStockTake)
        For Each tRecord In lstRecords
            If tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty Then
                lstSave.AddLast(tRecord)
            End If
        Next
        ' Insert and update are enabled and delete is not, so table rows missing from the list
        ' stay in place.
        Return BulkMerge(lstSave.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Merge-saves a list of StockTake objects using a custom bulk merge. This allows for inserting, updating, and deleting of the table in the database based on the list passed in.
    ''' </summary>
    ''' <returns>A Changes object with the number of records deleted, inserted and updated by the sync.</returns>
    Public Shared Function Sync(lstRecords As List(Of DbPcsStockTake), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
        ' The whole list is uploaded with delete enabled and no partition fields, so every
        ' StockTake row whose ID is absent from the list is deleted. Example: the table holds IDs
        ' 1, 2 and 3 and the list holds loaded record 1 plus one new record; the merge deletes 2
        ' and 3, inserts the new one and rewrites 1 only if dirty, giving Inserted 1 and Deleted
        ' 2. An empty list deletes every row.
        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Deletes all StockTake objects in a list from the database. 
    ''' </summary>
    ''' <returns>The number of records deleted from the database</returns>
    Public Shared Function Delete(lstRecords As List(Of DbPcsStockTake), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
        ' Matching is by ID alone; records never saved carry ID 0 and remove nothing unless a row
        ' has ID 0, and the return value counts only rows actually removed.
        Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Merges objects in an array and saves this to the database based on the objects' modification state
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords() As DbPcsStockTake, blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Changes
        ' The temp table is created before the Try, so a failure there propagates directly and no
        ' drop is attempted.
        Dim tStats As Changes, oException As Exception = Nothing
        CreateMergeSourceTempTable(scConnection, stTransaction)
        Try
            ' Rows are uploaded in array order, which the IDENTITY record index in #Source relies
            ' on to map merge output back to atRecords.
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)
            ' Partition fields are always Nothing from here, so the generated MERGE has neither
            ' the extra ON terms nor the limited delete condition.
            Using scCmd As SqlClient.SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                tStats = ProcessMerge(atRecords, scCmd, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            ' The exception is held instead of rethrown at once so that the Finally block can
            ' decide about dropping the temp table first.
            oException = ex
        Finally
            ' The temp table is dropped on success, or on failure when no transaction was passed;
            ' when a transaction was passed and a step failed, no DROP is sent and #Source is left
            ' as the failed transaction left it.
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        ' Rethrown after cleanup, so on failure no record has its flags reset and a later retry
        ' uploads the same records again.
        If oException IsNot Nothing Then Throw oException
        ' Every uploaded record is marked saved, including those the merge matched without
        ' updating; with Sync this covers the whole list.
        For Each tRecord In atRecords
            tRecord.m_blnIsNew = False
            tRecord.m_blnIsDirty = False
        Next
        Return tStats
    End Function

    ''' <summary>
    ''' Deletes all objects in an array from the database
    ''' </summary>
    Protected Shared Function BulkDelete(atRecords() As DbPcsStockTake, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Integer
        Dim drRow As System.Data.DataRow, oException As Exception = Nothing
        ' Uses the same #Source name as the merge, so a bulk merge and a bulk delete cannot run at
        ' once on one connection.
        CreateDeleteSourceTempTable(scConnection, stTransaction)
        Try
            Using dtBulk As System.Data.DataTable = CreateBulkDeleteTable()
                For Each tRecord In atRecords
                    drRow = dtBulk.NewRow
                    tRecord.SetRowDelete(drRow)
                    dtBulk.Rows.Add(drRow)
                Next
                ' The bulk copy runs on the same connection and transaction, which is what makes
                ' the session-scoped temp table visible to it.
                Using scBulk As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                    scBulk.DestinationTableName = "#Source"
                    For Each dcCol As System.Data.DataColumn In dtBulk.Columns
                        ' Columns are mapped by name, so the DataTable column order need not match
                        ' the temp table's.
                        scBulk.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(dcCol.ColumnName, dcCol.ColumnName))
                    Next
                    scBulk.WriteToServer(dtBulk)
                End Using
            End Using
            Using scCmd As SqlClient.SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' Returns the number of StockTake rows the join removed; the Finally block still
                ' runs after this Return and drops the temp table.
                Return scCmd.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            oException = ex
        Finally
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        ' Reached only on failure, because a successful run returns from inside the Try.
        If oException IsNot Nothing Then Throw oException
    End Function

    ''' <summary>
    ''' Processes merge
    ''' </summary>
    Protected Shared Function ProcessMerge(atRecords() As DbPcsStockTake, scMerge As SqlClient.SqlCommand, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Changes
        Dim intCountInserted As Integer, intCountUpdated As Integer, intCountDeleted As Integer
        Using drResults As SqlClient.SqlDataReader = scMerge.ExecuteReader
            Try
                ' Each output row holds the ID from INSERTED (NULL for deletes), the MERGE action
                ' text and the source row index.
                While drResults.Read
                    ' The record index is NULL for deleted rows, which have no source row, so
                    ' those are skipped. For inserts and updates it is the 0-based number the
                    ' IDENTITY(0, 1) column gave the row on upload, matching its position in
                    ' atRecords as long as bulk copy writes rows in DataTable order; for example
                    ' the third uploaded record has index 2 and atRecords(2) receives the ID.
                    If Not drResults.IsDBNull(2) Then atRecords(drResults(2)).fldStockTakeID = CLng(drResults(0))
                    ' $action yields INSERT, UPDATE or DELETE, and lowering it with the invariant
                    ' culture lets the cases be written in lower case; any other text is ignored
                    ' by the Select.
                    Select Case CStr(drResults(1)).ToLowerInvariant
                        Case "insert" : intCountInserted += 1
                        Case "update" : intCountUpdated += 1
                        Case "delete" : intCountDeleted += 1
                    End Select
                End While
            Finally
                drResults.Close()
            End Try
        End Using
        ' Total in the returned structure is the sum of the three counts.
        Return New Changes(intCountInserted, intCountUpdated, intCountDeleted)
    End Function

    ''' <summary>
    ''' Prepares the merge source temporary table and uploads the records to it
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(atRecords() As DbPcsStockTake, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
        Dim drRow As System.Data.DataRow
        ' The DataTable has no __RecordIndex__ column, so the name-based mappings leave that
        ' column to the temp table's IDENTITY, which numbers rows from 0 in upload order.
        Using dtBulk As System.Data.DataTable = CreateBulkMergeTable()
            For Each tRecord In atRecords
                drRow = dtBulk.NewRow
                ' SetRowMerge fills positions 0 to 21, so it relies on CreateBulkMergeTable having
                ' exactly that column order.
                tRecord.SetRowMerge(drRow)
                dtBulk.Rows.Add(drRow)
            Next
            Using scBulk As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                scBulk.DestinationTableName = "#Source"
                For Each dcCol As System.Data.DataColumn In dtBulk.Columns
                    scBulk.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(dcCol.ColumnName, dcCol.ColumnName))
                Next
                ' Sends all rows in one bulk copy; a type mismatch between DataTable and temp
                ' table surfaces here as an exception, which BulkMerge captures.
                scBulk.WriteToServer(dtBulk)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Prepares the temp table for merge sourcing
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
        Dim strSQL As String
        ' Columns mirror CreateBulkMergeTable plus __RecordIndex__; __MODIFIED__ is NOT NULL, so
        ' every uploaded row needs a flag, which SetRowMerge always writes. The MAX-length types
        ' accept any length here, leaving size limits to the real table during the merge.
        strSQL = "CREATE TABLE [#Source] (" &
                 "[fldStockTakeID] BIGINT, " &
                 "[fldStockTakeProductDescription] NVARCHAR(MAX), " &
                 "[fldStockTakeProductPackage] VARCHAR(MAX), " &
                 "[fldStockTakeProductWeight] MONEY, " &
                 "[fldStockTakeProductQty] INT, " &
                 "[fldStockTakeProductCode] VARCHAR(MAX), " &
                 "[fldStockTakeProductBarCode] NVARCHAR(MAX), " &
                 "[fldStockTakeGrade] VARCHAR(MAX), " &
                 "[fldStockTakeBBD] DATETIME, " &
                 "[fldStockTakeEAN] BIGINT, " &
                 "[fldStockTakeProductPrice] MONEY, " &
                 "[fldStockTakeProductType] VARCHAR(MAX), " &
                 "[fldStockTakeProductQtyCurrent] INT, " &
                 "[fldStockTakeProductWeightCurrent] MONEY, " &
                 "[fldStockTakeProductSpecie] VARCHAR(MAX), " &
                 "[fldStockTakeDate] DATETIME, " &
                 "[fldStockTakeSerial] BIGINT, " &
                 "[fldStockTakeLocationID] BIGINT, " &
                 "[StockTakeScannedCode] NVARCHAR(MAX), " &
                 "[StockTakeNote] NVARCHAR(MAX), " &
                 "[fldStocktakeProcessed] BIT, " &
                 "[__RecordIndex__] BIGINT IDENTITY(0, 1), " &
                 "[__MODIFIED__] BIT NOT NULL)"
        Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            ' CommandTimeout counts seconds, so SQLTIMEOUT allows 30 s
            ' per command.
            scCmd.CommandTimeout = SQLTIMEOUT
            ' Fails if #Source already exists on this connection, for example when a previous
            ' failed merge inside a transaction left it behind.
            scCmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Prepares the temp table for deletion sourcing
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
        ' A single ID column is enough, because CreateBulkDelete joins on the ID alone.
        Dim strSQL As String = "CREATE TABLE [#Source] ([fldStockTakeID] BIGINT)"
        Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCmd.CommandTimeout = SQLTIMEOUT
            scCmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Drops the temporary source table (in case of non-temp table)
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
        ' DROP TABLE raises an error if #Source is absent, and both bulk paths call this only
        ' after they created the table.
        Dim strSQL As String = "DROP TABLE [#Source]"
        Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCmd.CommandTimeout = SQLTIMEOUT
            scCmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Creates the source table schema for merging
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As System.Data.DataTable
        ' Column order must match the indexes in SetRowMerge, and names must match the temp-table
        ' columns because bulk copy maps by name; nullable fields use plain value types here and
        ' carry DBNull when empty.
        Dim dtTable As New System.Data.DataTable("StockTake")
        dtTable.Columns.Add("fldStockTakeID", GetType(Long))
        dtTable.Columns.Add("fldStockTakeProductDescription", GetType(String))
        dtTable.Columns.Add("fldStockTakeProductPackage", GetType(String))
        dtTable.Columns.Add("fldStockTakeProductWeight", GetType(Decimal))
        dtTable.Columns.Add("fldStockTakeProductQty", GetType(Integer))
        dtTable.Columns.Add("fldStockTakeProductCode", GetType(String))
        dtTable.Columns.Add("fldStockTakeProductBarCode", GetType(String))
        dtTable.Columns.Add("fldStockTakeGrade", GetType(String))
        dtTable.Columns.Add("fldStockTakeBBD", GetType(Date))
        dtTable.Columns.Add("fldStockTakeEAN", GetType(Long))
        dtTable.Columns.Add("fldStockTakeProductPrice", GetType(Decimal))
        dtTable.Columns.Add("fldStockTakeProductType", GetType(String))
        dtTable.Columns.Add("fldStockTakeProductQtyCurrent", GetType(Integer))
        dtTable.Columns.Add("fldStockTakeProductWeightCurrent", GetType(Decimal))
        dtTable.Columns.Add("fldStockTakeProductSpecie", GetType(String))
        dtTable.Columns.Add("fldStockTakeDate", GetType(Date))
        dtTable.Columns.Add("fldStockTakeSerial", GetType(Long))
        dtTable.Columns.Add("fldStockTakeLocationID", GetType(Long))
        dtTable.Columns.Add("StockTakeScannedCode", GetType(String))
        dtTable.Columns.Add("StockTakeNote", GetType(String))
        dtTable.Columns.Add("fldStocktakeProcessed", GetType(Boolean))
        ' The flag column is named by BULK_MERGE_MODIFIED_FLAG_FIELD, the same constant
        ' CreateBulkMerge uses in its update condition, so both stay in step.
        dtTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dtTable
    End Function

    ''' <summary>
    ''' Creates the source table schema for deletion
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As System.Data.DataTable
        Dim dtTable As New System.Data.DataTable("StockTake")
        ' Built to match CreateDeleteSourceTempTable, with a single ID column.
        dtTable.Columns.Add("fldStockTakeID", GetType(Long))
        Return dtTable
    End Function

    ''' <summary>
    ''' Loads a value from a scalar query
    ''' </summary>
    Protected Shared Function LoadFromScalar(ByVal scCommand As SqlClient.SqlCommand) As Object
        ' Returns the first column of the first row, or Nothing when the query returns no rows.
        Return scCommand.ExecuteScalar
    End Function

    ''' <summary>
    ''' Loads a record from a command
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlClient.SqlCommand) As DbPcsStockTake
        ' Nothing is the default result when Read finds no row; the Return inside the Try still
        ' runs the Finally that closes the reader.
        LoadFromCommand = Nothing
        Using drReader As SqlClient.SqlDataReader = scCommand.ExecuteReader
            Try
                If drReader.Read Then
                    ' Only the first row is used; any further rows are ignored.
                    Return New DbPcsStockTake(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads a record list from a command
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlClient.SqlCommand) As List(Of DbPcsStockTake)
        ' The list is created before reading, so an empty result gives an empty list rather than
        ' Nothing.
        LoadFromCommandList = New List(Of DbPcsStockTake)
        Using drReader As SqlClient.SqlDataReader = scCommand.ExecuteReader
            Try
                While drReader.Read
                    ' Each row uses the positional constructor, so the command must select the
                    ' columns in CreateSelect's order.
                    LoadFromCommandList.Add(New DbPcsStockTake(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Creates a parameter for query
    ''' </summary>
    Protected Shared Function CreateParam(strName As String, sdtType As System.Data.SqlDbType, objValue As Object) As SqlClient.SqlParameter
        ' The type is set explicitly instead of being inferred from objValue; the loaders here
        ' pass values only through this helper.
        Return New SqlClient.SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

#End Region

#Region "Select, Insert, Update, Delete"

    ''' <summary>
    ''' Creates SELECT COUNT(*) command
    ''' </summary>
    ''' <param name="astrWhere">WHERE condition</param>
    ''' <param name="aspParams">SQL parameters to use</param>
    Protected Shared Function CreateCount(astrWhere As String(), aspParams As SqlClient.SqlParameter(), scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String
        strSQL = "SELECT COUNT(*)" & vbNewLine &
            "FROM [StockTake]"
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            ' Each condition is wrapped in parentheses and joined with AND on its own line; for
            ' example a = 1 and b = 2 become WHERE (a = 1) AND (b = 2). Conditions are inserted as
            ' text, while the loaders here pass values through parameters.
            strSQL = strSQL & vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If
        CreateCount = New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            ' Parameters are attached only when the array is non-empty; an SqlParameter can belong
            ' to one command at a time, so a parameter array cannot be reused for a second
            ' command.
            CreateCount.Parameters.AddRange(aspParams)
        End If
    End Function

    ''' <summary>
    ''' Creates a SELECT query
    ''' </summary>
    ''' <param name="astrWhere">WHERE condition</param>
    ''' <param name="aspParams">SQL parameters to use</param>
    ''' <param name="astrSort">SORT command</param>
    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlClient.SqlParameter(), astrSort As String(), scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        ' Passing -1 makes the overload below omit the TOP clause.
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Creates a SELECT query with LIMIT
    ''' </summary>
    ''' <param name="astrWhere">WHERE condition</param>
    ''' <param name="aspParams">SQL parameters to use</param>
    ''' <param name="astrSort">SORT command</param>
    ''' <param name="intLimit">LIMIT command</param>
    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlClient.SqlParameter(), astrSort As String(), intLimit As Integer, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String
        ' Any negative limit omits TOP; 0 gives TOP (0), which returns no rows, and 10 gives
        ' SELECT TOP (10).
        If intLimit < 0 Then
            strSQL = "SELECT "
        Else
            strSQL = "SELECT TOP (" & intLimit & ") "
        End If
        ' This column order is what the positional constructor reads and matches
        ' EscapedSelectFields, so it must not be reordered on its own.
        strSQL &= "[fldStockTakeID], [fldStockTakeProductDescription], [fldStockTakeProductPackage], [fldStockTakeProductWeight], [fldStockTakeProductQty], [fldStockTakeProductCode], [fldStockTakeProductBarCode], [fldStockTakeGrade], [fldStockTakeBBD], [fldStockTakeEAN], [fldStockTakeProductPrice], [fldStockTakeProductType], [fldStockTakeProductQtyCurrent], [fldStockTakeProductWeightCurrent], [fldStockTakeProductSpecie], [fldStockTakeDate], [fldStockTakeSerial], [fldStockTakeLocationID], [StockTakeScannedCode], [StockTakeNote], [fldStocktakeProcessed]" & vbNewLine &
            "FROM [StockTake]"
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSQL = strSQL & vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If
        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
            ' Sort items are joined with commas as given, so each may carry its own ASC or DESC.
            strSQL &= vbNewLine & "ORDER BY " & String.Join(", ", astrSort)
        End If
        ' The command is returned to the caller, which disposes it; the loaders here do so with
        ' Using.
        CreateSelect = New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
            CreateSelect.Parameters.AddRange(aspParams)
        End If
    End Function

    ''' <summary>
    ''' Creates an INSERT command.
    ''' </summary>
    Protected Shared Function CreateInsert(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String
        ' The OUTPUT clause writes the generated ID into a table variable and the final SELECT
        ' returns it, which is why Save reads the result with ExecuteReader.
        strSQL = "DECLARE @Output TABLE([fldStockTakeID] BIGINT);" & vbNewLine &
            "INSERT INTO [StockTake] ([fldStockTakeProductDescription], [fldStockTakeProductPackage], [fldStockTakeProductWeight], [fldStockTakeProductQty], [fldStockTakeProductCode], [fldStockTakeProductBarCode], [fldStockTakeGrade], [fldStockTakeBBD], [fldStockTakeEAN], [fldStockTakeProductPrice], [fldStockTakeProductType], [fldStockTakeProductQtyCurrent], [fldStockTakeProductWeightCurrent], [fldStockTakeProductSpecie], [fldStockTakeDate], [fldStockTakeSerial], [fldStockTakeLocationID], [StockTakeScannedCode], [StockTakeNote], [fldStocktakeProcessed])" & vbNewLine &
            "OUTPUT INSERTED.[fldStockTakeID] INTO @Output" & vbNewLine &
            "VALUES (@fldStockTakeProductDescription, @fldStockTakeProductPackage, @fldStockTakeProductWeight, @fldStockTakeProductQty, @fldStockTakeProductCode, @fldStockTakeProductBarCode, @fldStockTakeGrade, @fldStockTakeBBD, @fldStockTakeEAN, @fldStockTakeProductPrice, @fldStockTakeProductType, @fldStockTakeProductQtyCurrent, @fldStockTakeProductWeightCurrent, @fldStockTakeProductSpecie, @fldStockTakeDate, @fldStockTakeSerial, @fldStockTakeLocationID, @StockTakeScannedCode, @StockTakeNote, @fldStocktakeProcessed);" & vbNewLine &
            "SELECT * FROM @Output"
        Dim scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        ' Parameters are added without sizes, and the Add order fixes the indexes that
        ' SetParamsInsert writes to.
        scCmd.Parameters.Add("@fldStockTakeProductDescription", System.Data.SqlDbType.NVarChar)
        scCmd.Parameters.Add("@fldStockTakeProductPackage", System.Data.SqlDbType.VarChar)
        scCmd.Parameters.Add("@fldStockTakeProductWeight", System.Data.SqlDbType.Money)
        scCmd.Parameters.Add("@fldStockTakeProductQty", System.Data.SqlDbType.Int)
        scCmd.Parameters.Add("@fldStockTakeProductCode", System.Data.SqlDbType.VarChar)
        scCmd.Parameters.Add("@fldStockTakeProductBarCode", System.Data.SqlDbType.NVarChar)
        scCmd.Parameters.Add("@fldStockTakeGrade", System.Data.SqlDbType.VarChar)
        scCmd.Parameters.Add("@fldStockTakeBBD", System.Data.SqlDbType.DateTime)
        scCmd.Parameters.Add("@fldStockTakeEAN", System.Data.SqlDbType.BigInt)
        scCmd.Parameters.Add("@fldStockTakeProductPrice", System.Data.SqlDbType.Money)
        scCmd.Parameters.Add("@fldStockTakeProductType", System.Data.SqlDbType.VarChar)
        scCmd.Parameters.Add("@fldStockTakeProductQtyCurrent", System.Data.SqlDbType.Int)
        scCmd.Parameters.Add("@fldStockTakeProductWeightCurrent", System.Data.SqlDbType.Money)
        scCmd.Parameters.Add("@fldStockTakeProductSpecie", System.Data.SqlDbType.VarChar)
        scCmd.Parameters.Add("@fldStockTakeDate", System.Data.SqlDbType.DateTime)
        scCmd.Parameters.Add("@fldStockTakeSerial", System.Data.SqlDbType.BigInt)
        scCmd.Parameters.Add("@fldStockTakeLocationID", System.Data.SqlDbType.BigInt)
        scCmd.Parameters.Add("@StockTakeScannedCode", System.Data.SqlDbType.NVarChar)
        scCmd.Parameters.Add("@StockTakeNote", System.Data.SqlDbType.NVarChar)
        scCmd.Parameters.Add("@fldStocktakeProcessed", System.Data.SqlDbType.Bit)
        Return scCmd
    End Function

    ''' <summary>
    ''' Creates an UPDATE command.
    ''' </summary>
    Protected Shared Function CreateUpdate(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String
        ' The statement sets all 20 data columns from parameters, so one UPDATE writes every
        ' value, and a record whose ID is absent from the table updates nothing without raising an
        ' error.
        strSQL = "UPDATE [StockTake]" & vbNewLine &
         "SET [fldStockTakeProductDescription] = @fldStockTakeProductDescription, [fldStockTakeProductPackage] = @fldStockTakeProductPackage, [fldStockTakeProductWeight] = @fldStockTakeProductWeight, [fldStockTakeProductQty] = @fldStockTakeProductQty, [fldStockTakeProductCode] = @fldStockTakeProductCode, [fldStockTakeProductBarCode] = @fldStockTakeProductBarCode, [fldStockTakeGrade] = @fldStockTakeGrade, [fldStockTakeBBD] = @fldStockTakeBBD, [fldStockTakeEAN] = @fldStockTakeEAN, [fldStockTakeProductPrice] = @fldStockTakeProductPrice, [fldStockTakeProductType] = @fldStockTakeProductType, [fldStockTakeProductQtyCurrent] = @fldStockTakeProductQtyCurrent, [fldStockTakeProductWeightCurrent] = @fldStockTakeProductWeightCurrent, [fldStockTakeProductSpecie] = @fldStockTakeProductSpecie, [fldStockTakeDate] = @fldStockTakeDate, [fldStockTakeSerial] = @fldStockTakeSerial, [fldStockTakeLocationID] = @fldStockTakeLocationID, [StockTakeScannedCode] = @StockTakeScannedCode, [StockTakeNote] = @StockTakeNote, [fldStocktakeProcessed] = @fldStocktakeProcessed" & vbNewLine &
         "WHERE ([fldStockTakeID] = @fldStockTakeID)"
        Dim scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        ' Adding the ID first puts it at index 0, which SetParamsUpdate relies on.
        scCmd.Parameters.Add("@fldStockTakeID", System.Data.SqlDbType.BigInt)
        scCmd.Parameters.Add("@fldStockTakeProductDescription", System.Data.SqlDbType.NVarChar)
        scCmd.Parameters.Add("@fldStockTakeProductPackage", System.Data.SqlDbType.VarChar)
        scCmd.Parameters.Add("@fldStockTakeProductWeight", System.Data.SqlDbType.Money)
        scCmd.Parameters.Add("@fldStockTakeProductQty", System.Data.SqlDbType.Int)
        scCmd.Parameters.Add("@fldStockTakeProductCode", System.Data.SqlDbType.VarChar)
        scCmd.Parameters.Add("@fldStockTakeProductBarCode", System.Data.SqlDbType.NVarChar)
        scCmd.Parameters.Add("@fldStockTakeGrade", System.Data.SqlDbType.VarChar)
        scCmd.Parameters.Add("@fldStockTakeBBD", System.Data.SqlDbType.DateTime)
        scCmd.Parameters.Add("@fldStockTakeEAN", System.Data.SqlDbType.BigInt)
        scCmd.Parameters.Add("@fldStockTakeProductPrice", System.Data.SqlDbType.Money)
        scCmd.Parameters.Add("@fldStockTakeProductType", System.Data.SqlDbType.VarChar)
        scCmd.Parameters.Add("@fldStockTakeProductQtyCurrent", System.Data.SqlDbType.Int)
        scCmd.Parameters.Add("@fldStockTakeProductWeightCurrent", System.Data.SqlDbType.Money)
        scCmd.Parameters.Add("@fldStockTakeProductSpecie", System.Data.SqlDbType.VarChar)
        scCmd.Parameters.Add("@fldStockTakeDate", System.Data.SqlDbType.DateTime)
        scCmd.Parameters.Add("@fldStockTakeSerial", System.Data.SqlDbType.BigInt)
        scCmd.Parameters.Add("@fldStockTakeLocationID", System.Data.SqlDbType.BigInt)
        scCmd.Parameters.Add("@StockTakeScannedCode", System.Data.SqlDbType.NVarChar)
        scCmd.Parameters.Add("@StockTakeNote", System.Data.SqlDbType.NVarChar)
        scCmd.Parameters.Add("@fldStocktakeProcessed", System.Data.SqlDbType.Bit)
        Return scCmd
    End Function

    ''' <summary>
    ''' Creates a DELETE command.
    ''' </summary>
    Protected Shared Function CreateDelete(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String
        ' Deletes at most the row with the given ID; an unknown ID removes nothing and raises no
        ' error.
        strSQL = "DELETE FROM [StockTake]" & vbNewLine &
         "WHERE [fldStockTakeID] = @fldStockTakeID"
        Dim scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scCmd.Parameters.Add("@fldStockTakeID", System.Data.SqlDbType.BigInt)
        Return scCmd
    End Function

    ''' <summary>
    ''' Creates a parameterized MERGE command
    ''' </summary>
    ''' <param name="blnInsert">Whether to include INSERT in the merge results</param>
    ''' <param name="blnUpdate">Whether to include UPDATE in the merge results</param>
    ''' <param name="blnDelete">Whether to include DELETE in the merge results</param>
    ''' <param name="astrPartitionFields">The names of the fields in the source temp table to partition the deletion by, if deletion is enabled</param>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields As String(), scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String
        ' The output table collects the affected ID, the MERGE action and the source row index for
        ' ProcessMerge. In the ON clause IDs match when both are non-null and equal, or when both
        ' are null; a new record's ID 0 matches no row unless one has ID 0.
        strSQL = "DECLARE @Output TABLE([fldStockTakeID] BIGINT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine &
            "MERGE INTO [StockTake] AS d" & vbNewLine &
            "USING [#Source] AS s" & vbNewLine &
            "ON (((d.[fldStockTakeID] IS NOT NULL AND s.[fldStockTakeID] IS NOT NULL AND d.[fldStockTakeID] = s.[fldStockTakeID]) OR (d.[fldStockTakeID] IS NULL AND s.[fldStockTakeID] IS NULL)))" & vbNewLine
        ' Partition fields add d.field = s.field terms to the ON clause, each name escaped with
        ' EscapeSqlName.
        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then strSQL &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbNewLine
        If blnInsert Then
            ' Source rows with no matching target row are inserted with every column except the
            ' ID, which the database assigns.
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbNewLine
            strSQL &= "    THEN INSERT ([fldStockTakeProductDescription], [fldStockTakeProductPackage], [fldStockTakeProductWeight], [fldStockTakeProductQty], [fldStockTakeProductCode], [fldStockTakeProductBarCode], [fldStockTakeGrade], [fldStockTakeBBD], [fldStockTakeEAN], [fldStockTakeProductPrice], [fldStockTakeProductType], [fldStockTakeProductQtyCurrent], [fldStockTakeProductWeightCurrent], [fldStockTakeProductSpecie], [fldStockTakeDate], [fldStockTakeSerial], [fldStockTakeLocationID], [StockTakeScannedCode], [StockTakeNote], [fldStocktakeProcessed])" & vbNewLine
            strSQL &= "    VALUES (s.[fldStockTakeProductDescription], s.[fldStockTakeProductPackage], s.[fldStockTakeProductWeight], s.[fldStockTakeProductQty], s.[fldStockTakeProductCode], s.[fldStockTakeProductBarCode], s.[fldStockTakeGrade], s.[fldStockTakeBBD], s.[fldStockTakeEAN], s.[fldStockTakeProductPrice], s.[fldStockTakeProductType], s.[fldStockTakeProductQtyCurrent], s.[fldStockTakeProductWeightCurrent], s.[fldStockTakeProductSpecie], s.[fldStockTakeDate], s.[fldStockTakeSerial], s.[fldStockTakeLocationID], s.[StockTakeScannedCode], s.[StockTakeNote], s.[fldStocktakeProcessed])" & vbNewLine
        End If
        If blnDelete Then
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                ' With partition fields, only target rows whose fields equal @-parameters named
                ' after those fields are deleted, so rows outside that partition are kept.
                strSQL &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbNewLine
            Else
                ' Without partition fields, any target row absent from #Source is deleted.
                strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine
            End If
            strSQL &= "    THEN DELETE" & vbNewLine
        End If
        If blnUpdate Then
            ' StockTake has no __MODIFIED__ column, so the name resolves to the source row and
            ' only rows uploaded with the dirty flag set are updated.
            strSQL &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine
            strSQL &= "    THEN UPDATE SET " & "d.[fldStockTakeProductDescription] = s.[fldStockTakeProductDescription], d.[fldStockTakeProductPackage] = s.[fldStockTakeProductPackage], d.[fldStockTakeProductWeight] = s.[fldStockTakeProductWeight], d.[fldStockTakeProductQty] = s.[fldStockTakeProductQty], d.[fldStockTakeProductCode] = s.[fldStockTakeProductCode], d.[fldStockTakeProductBarCode] = s.[fldStockTakeProductBarCode], d.[fldStockTakeGrade] = s.[fldStockTakeGrade], d.[fldStockTakeBBD] = s.[fldStockTakeBBD], d.[fldStockTakeEAN] = s.[fldStockTakeEAN], d.[fldStockTakeProductPrice] = s.[fldStockTakeProductPrice], d.[fldStockTakeProductType] = s.[fldStockTakeProductType], d.[fldStockTakeProductQtyCurrent] = s.[fldStockTakeProductQtyCurrent], d.[fldStockTakeProductWeightCurrent] = s.[fldStockTakeProductWeightCurrent], d.[fldStockTakeProductSpecie] = s.[fldStockTakeProductSpecie], d.[fldStockTakeDate] = s.[fldStockTakeDate], d.[fldStockTakeSerial] = s.[fldStockTakeSerial], d.[fldStockTakeLocationID] = s.[fldStockTakeLocationID], d.[StockTakeScannedCode] = s.[StockTakeScannedCode], d.[StockTakeNote] = s.[StockTakeNote], d.[fldStocktakeProcessed] = s.[fldStocktakeProcessed]" & vbNewLine
        End If
        ' For deleted rows the INSERTED values and s.[__RecordIndex__] come out NULL, which
        ' ProcessMerge uses to skip the ID write-back.
        strSQL &= "OUTPUT INSERTED.[fldStockTakeID], $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine
        strSQL &= "SELECT * FROM @Output"

        ' The command has no parameters, because all values come from #Source.
        Return New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) With {
                .CommandTimeout = SQLTIMEOUT
            }
    End Function

    ''' <summary>
    ''' Creates a bulk DELETE command.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        Dim strSQL As String
        ' Uses the same ID-or-both-null match as the merge; each StockTake row matched by any
        ' #Source row is deleted once, even if its ID was uploaded twice.
        strSQL = "DELETE d" & vbNewLine &
            "FROM [StockTake] d" & vbNewLine &
            "INNER JOIN [#Source] s ON (((d.[fldStockTakeID] IS NOT NULL AND s.[fldStockTakeID] IS NOT NULL AND d.[fldStockTakeID] = s.[fldStockTakeID]) OR (d.[fldStockTakeID] IS NULL AND s.[fldStockTakeID] IS NULL)))"
        Return New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }
    End Function

    ''' <summary>
    ''' Escapes the name of a database object
    ''' </summary>
    Protected Shared Function EscapeSqlName(strName As String) As String
        ' Closing brackets are doubled so the name stays inside one bracketed identifier; for
        ' example a]b becomes [a]]b].
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

#End Region

#Region "Custom Optimized Loads"

    'Put your custom loaders here.

    Public Shared Function LoadAllByLocationDate(lngLocationID As Long, dStartDate As Date, dEndDate As Date, scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As List(Of DbPcsStockTake)
        ' Location is matched exactly and the date range is inclusive at both ends, so an end
        ' value at midnight excludes rows stamped later that day; rows whose date or location is
        ' NULL never match.
        Using scCmd As SqlClient.SqlCommand = CreateSelect({
                "[fldStockTakeLocationID] = @LocationID",
                "[fldStockTakeDate] >= @DateStart",
                "[fldStockTakeDate] <= @DateEnd"
            }, {
                CreateParam("@LocationID", System.Data.SqlDbType.BigInt, lngLocationID),
                CreateParam("@DateStart", System.Data.SqlDbType.DateTime2, dStartDate),
                CreateParam("@DateEnd", System.Data.SqlDbType.DateTime2, dEndDate)
            }, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCmd)
        End Using
    End Function

#End Region

#Region "Inner Classes"

    ''' <summary>
    ''' Caches the ordinals for fastest model loading
    ''' </summary>
    Public NotInheritable Class Ordinals
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldfldStockTakeID As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldfldStockTakeProductDescription As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldfldStockTakeProductPackage As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldfldStockTakeProductWeight As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldfldStockTakeProductQty As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldfldStockTakeProductCode As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldfldStockTakeProductBarCode As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldfldStockTakeGrade As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldfldStockTakeBBD As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldfldStockTakeEAN As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldfldStockTakeProductPrice As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldfldStockTakeProductType As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldfldStockTakeProductQtyCurrent As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldfldStockTakeProductWeightCurrent As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldfldStockTakeProductSpecie As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldfldStockTakeDate As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldfldStockTakeSerial As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldfldStockTakeLocationID As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldStockTakeScannedCode As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldStockTakeNote As Integer
        ''' <remarks>Used to load the data fields</remarks>
        Public FieldfldStocktakeProcessed As Integer
        ''' <summary>
        ''' Constructor
        ''' </summary>
        Public Sub New(ByVal drReader As SqlClient.SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
            ' Names are lower-cased once here and each lookup lowers its target too, so matching
            ' ignores case; a missing column gives -1 from IndexOf, and a repeated name resolves
            ' to its first position.
            Dim lstFields As New List(Of String)
            For intI As Integer = 0 To drReader.FieldCount - 1
                lstFields.Add(drReader.GetName(intI).ToLower)
            Next
            ' The optional prefix goes in front of every name, for example prefix st_ searches for
            ' st_fldstocktakeid, so columns from a joined query can be told apart; with no prefix
            ' the plain names are searched.
            FieldfldStockTakeID = lstFields.IndexOf((strFieldPrefix & "fldStockTakeID").ToLower)
            FieldfldStockTakeProductDescription = lstFields.IndexOf((strFieldPrefix & "fldStockTakeProductDescription").ToLower)
            FieldfldStockTakeProductPackage = lstFields.IndexOf((strFieldPrefix & "fldStockTakeProductPackage").ToLower)
            FieldfldStockTakeProductWeight = lstFields.IndexOf((strFieldPrefix & "fldStockTakeProductWeight").ToLower)
            FieldfldStockTakeProductQty = lstFields.IndexOf((strFieldPrefix & "fldStockTakeProductQty").ToLower)
            FieldfldStockTakeProductCode = lstFields.IndexOf((strFieldPrefix & "fldStockTakeProductCode").ToLower)
            FieldfldStockTakeProductBarCode = lstFields.IndexOf((strFieldPrefix & "fldStockTakeProductBarCode").ToLower)
            FieldfldStockTakeGrade = lstFields.IndexOf((strFieldPrefix & "fldStockTakeGrade").ToLower)
            FieldfldStockTakeBBD = lstFields.IndexOf((strFieldPrefix & "fldStockTakeBBD").ToLower)
            FieldfldStockTakeEAN = lstFields.IndexOf((strFieldPrefix & "fldStockTakeEAN").ToLower)
            FieldfldStockTakeProductPrice = lstFields.IndexOf((strFieldPrefix & "fldStockTakeProductPrice").ToLower)
            FieldfldStockTakeProductType = lstFields.IndexOf((strFieldPrefix & "fldStockTakeProductType").ToLower)
            FieldfldStockTakeProductQtyCurrent = lstFields.IndexOf((strFieldPrefix & "fldStockTakeProductQtyCurrent").ToLower)
            FieldfldStockTakeProductWeightCurrent = lstFields.IndexOf((strFieldPrefix & "fldStockTakeProductWeightCurrent").ToLower)
            FieldfldStockTakeProductSpecie = lstFields.IndexOf((strFieldPrefix & "fldStockTakeProductSpecie").ToLower)
            FieldfldStockTakeDate = lstFields.IndexOf((strFieldPrefix & "fldStockTakeDate").ToLower)
            FieldfldStockTakeSerial = lstFields.IndexOf((strFieldPrefix & "fldStockTakeSerial").ToLower)
            FieldfldStockTakeLocationID = lstFields.IndexOf((strFieldPrefix & "fldStockTakeLocationID").ToLower)
            FieldStockTakeScannedCode = lstFields.IndexOf((strFieldPrefix & "StockTakeScannedCode").ToLower)
            FieldStockTakeNote = lstFields.IndexOf((strFieldPrefix & "StockTakeNote").ToLower)
            FieldfldStocktakeProcessed = lstFields.IndexOf((strFieldPrefix & "fldStocktakeProcessed").ToLower)
        End Sub

    End Class

    ''' <summary>
    ''' A structure to store the sync stats
    ''' </summary>
    Public Structure Changes
        Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
            ' Total is the sum of the three counts; for example 3 inserted, 2 updated and 1
            ' deleted give Total 6.
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub

        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

    End Structure

#End Region

#Region "Async"

#Region "Async Count"

    ''' <summary>
    ''' Same as GetCount but awaits ExecuteScalarAsync; the Using disposes the command only after
    ''' the await completes.
    ''' </summary>
    Public Shared Async Function GetCountAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Integer)
        Using scCmd As SqlClient.SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromScalarAsync(scCmd)
        End Using
    End Function

#End Region

#Region "Async Load"

    ''' <summary>
    ''' Same query as LoadAll; the async reader loop builds each object with the positional
    ''' constructor.
    ''' </summary>
    Public Shared Async Function LoadAllAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of List(Of DbPcsStockTake))
        Using scCmd As SqlClient.SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scCmd)
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing when no row has the ID, as LoadByID does.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(lngfldStockTakeID As Long, scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of DbPcsStockTake)
        Using scCmd As SqlClient.SqlCommand = CreateSelect({"[fldStockTakeID] = @fldStockTakeID"}, {CreateParam("@fldStockTakeID", System.Data.SqlDbType.BigInt, lngfldStockTakeID)}, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(scCmd)
        End Using
    End Function

#End Region

#Region "Async Save, Sync"

    ''' <summary>
    ''' Follows the same INSERT-or-UPDATE choice as Save, with awaited database calls; flags are
    ''' cleared only after the awaited call completes without an exception.
    ''' </summary>
    Public Async Function SaveAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task
        If m_blnIsNew Then
            Using scCmd As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCmd)
                ' The reader's first row holds the generated ID from the OUTPUT table variable, as
                ' in Save.
                Using drReader As SqlClient.SqlDataReader = Await scCmd.ExecuteReaderAsync()
                    Try
                        If Await drReader.ReadAsync() Then
                            fldStockTakeID = drReader(0)
                        End If
                    Finally
                        drReader.Close()
                    End Try
                End Using
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scCmd As SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCmd)
                Await scCmd.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Function

    ''' <summary>
    ''' Does nothing for a record that was never saved, and leaves the flags untouched afterwards,
    ''' as Delete does.
    ''' </summary>
    Public Async Function DeleteAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task
        If Not m_blnIsNew Then
            Using scCmd As SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCmd)
                Await scCmd.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

    ''' <summary>
    ''' Filters to new or dirty records exactly as the synchronous list Save does, then merges
    ''' without deleting.
    ''' </summary>
    Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsStockTake), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Changes)
        Dim tRecord As DbPcsStockTake, lstSave = New LinkedList(Of DbPcsStockTake)
        For Each tRecord In lstRecords
            If tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty Then
                lstSave.AddLast(tRecord)
            End If
        Next
        Return Await BulkMergeAsync(lstSave.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Uploads the whole list with delete enabled, so table rows whose IDs are absent from the list
    ''' are removed, as in Sync.
    ''' </summary>
    Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsStockTake), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Deletes by ID through the temp table and returns the number of rows removed.
    ''' </summary>
    Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsStockTake), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Same sequence as BulkMerge with awaited steps; Visual Basic does not allow Await inside a
    ''' Finally block, so the drop there runs synchronously through DropSourceTempTable.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(atRecords() As DbPcsStockTake, blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task(Of Changes)
        Dim tStats As Changes, oException As Exception = Nothing
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)
            Using scCmd As SqlClient.SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                tStats = Await ProcessMergeAsync(atRecords, scCmd, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            oException = ex
        Finally
            ' The same rule as BulkMerge: drop on success, or on failure when no transaction was
            ' passed.
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If oException IsNot Nothing Then Throw oException
        ' Flags are reset only after the merge and cleanup succeeded, matching BulkMerge.
        For Each tRecord In atRecords
            tRecord.m_blnIsNew = False
            tRecord.m_blnIsDirty = False
        Next
        Return tStats
    End Function

    Protected Shared Async Function BulkDeleteAsync(atRecords() As DbPcsStockTake, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task(Of Integer)
        Dim drRow As System.Data.DataRow, oException As Exception = Nothing
        ' Fails if #Source already exists on this connection, because both bulk paths use that
        ' name.
        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
        Try
            Using dtBulk As System.Data.DataTable = CreateBulkDeleteTable()
                For Each tRecord In atRecords
                    drRow = dtBulk.NewRow
                    tRecord.SetRowDelete(drRow)
                    dtBulk.Rows.Add(drRow)
                Next
                Using scBulk As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                    scBulk.DestinationTableName = "#Source"
                    For Each dcCol As System.Data.DataColumn In dtBulk.Columns
                        scBulk.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(dcCol.ColumnName, dcCol.ColumnName))
                    Next
                    ' Awaited bulk copy on the caller's connection and transaction, so the rows
                    ' land in the session's temp table.
                    Await scBulk.WriteToServerAsync(dtBulk)
                End Using
            End Using
            Using scCmd As SqlClient.SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' The awaited row count is returned after the Finally block drops the temp table.
                Return Await scCmd.ExecuteNonQueryAsync()
            End Using
        Catch ex As Exception
            oException = ex
        Finally
            If oException Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        ' Reached only on failure, because a successful run returns from inside the Try.
        If oException IsNot Nothing Then Throw oException
    End Function

    Protected Shared Async Function ProcessMergeAsync(atRecords() As DbPcsStockTake, scMerge As SqlClient.SqlCommand, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task(Of Changes)
        Dim intCountInserted As Integer, intCountUpdated As Integer, intCountDeleted As Integer
        Using drResults As SqlClient.SqlDataReader = Await scMerge.ExecuteReaderAsync
            Try
                While Await drResults.ReadAsync
                    ' Same write-back as ProcessMerge: NULL indexes from deleted rows are skipped
                    ' and other rows assign the inserted or updated ID to the record at that
                    ' upload position.
                    If Not drResults.IsDBNull(2) Then atRecords(drResults(2)).fldStockTakeID = CLng(drResults(0))
                    Select Case CStr(drResults(1)).ToLowerInvariant
                        Case "insert" : intCountInserted += 1
                        Case "update" : intCountUpdated += 1
                        Case "delete" : intCountDeleted += 1
                    End Select
                End While
            Finally
                drResults.Close()
            End Try
        End Using
        Return New Changes(intCountInserted, intCountUpdated, intCountDeleted)
    End Function

    ''' <summary>
    ''' Builds the same DataTable as UploadMergeRecordsToTemp, so row positions still match the temp
    ''' table's IDENTITY numbering.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords() As DbPcsStockTake, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task
        Dim drRow As System.Data.DataRow
        Using dtBulk As System.Data.DataTable = CreateBulkMergeTable()
            For Each tRecord In atRecords
                drRow = dtBulk.NewRow
                tRecord.SetRowMerge(drRow)
                dtBulk.Rows.Add(drRow)
            Next
            Using scBulk As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                scBulk.DestinationTableName = "#Source"
                For Each dcCol As System.Data.DataColumn In dtBulk.Columns
                    scBulk.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(dcCol.ColumnName, dcCol.ColumnName))
                Next
                ' The whole table is sent in one awaited bulk copy.
                Await scBulk.WriteToServerAsync(dtBulk)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The DDL is identical to CreateMergeSourceTempTable's, and both have to change together with
    ''' CreateBulkMergeTable.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task
        Dim strSQL As String
        strSQL = "CREATE TABLE [#Source] (" &
                 "[fldStockTakeID] BIGINT, " &
                 "[fldStockTakeProductDescription] NVARCHAR(MAX), " &
                 "[fldStockTakeProductPackage] VARCHAR(MAX), " &
                 "[fldStockTakeProductWeight] MONEY, " &
                 "[fldStockTakeProductQty] INT, " &
                 "[fldStockTakeProductCode] VARCHAR(MAX), " &
                 "[fldStockTakeProductBarCode] NVARCHAR(MAX), " &
                 "[fldStockTakeGrade] VARCHAR(MAX), " &
                 "[fldStockTakeBBD] DATETIME, " &
                 "[fldStockTakeEAN] BIGINT, " &
                 "[fldStockTakeProductPrice] MONEY, " &
                 "[fldStockTakeProductType] VARCHAR(MAX), " &
                 "[fldStockTakeProductQtyCurrent] INT, " &
                 "[fldStockTakeProductWeightCurrent] MONEY, " &
                 "[fldStockTakeProductSpecie] VARCHAR(MAX), " &
                 "[fldStockTakeDate] DATETIME, " &
                 "[fldStockTakeSerial] BIGINT, " &
                 "[fldStockTakeLocationID] BIGINT, " &
                 "[StockTakeScannedCode] NVARCHAR(MAX), " &
                 "[StockTakeNote] NVARCHAR(MAX), " &
                 "[fldStocktakeProcessed] BIT, " &
                 "[__RecordIndex__] BIGINT IDENTITY(0, 1), " &
                 "[__MODIFIED__] BIT NOT NULL)"
        Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCmd.CommandTimeout = SQLTIMEOUT
            Await scCmd.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Creates the single-column delete source table, as CreateDeleteSourceTempTable does.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task
        Dim strSQL As String = "CREATE TABLE [#Source] ([fldStockTakeID] BIGINT)"
        Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCmd.CommandTimeout = SQLTIMEOUT
            Await scCmd.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Awaitable form of the drop; the async bulk paths call the synchronous DropSourceTempTable
    ''' from their Finally blocks instead.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task
        Dim strSQL As String = "DROP TABLE [#Source]"
        Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCmd.CommandTimeout = SQLTIMEOUT
            Await scCmd.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlClient.SqlCommand) As Task(Of Object)
        ' Returns the first column of the first row, or Nothing for an empty result.
        Return Await scCommand.ExecuteScalarAsync
    End Function

    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlClient.SqlCommand) As Task(Of DbPcsStockTake)
        ' The record is kept in a local and returned after the reader is closed, so the result is
        ' Nothing when no row is read.
        Dim tRecord As DbPcsStockTake = Nothing
        Using drReader As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                If Await drReader.ReadAsync Then
                    ' Only the first row is used, through the positional constructor.
                    tRecord = New DbPcsStockTake(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return tRecord
    End Function

    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlClient.SqlCommand) As Task(Of List(Of DbPcsStockTake))
        ' Created before reading, so an empty result returns an empty list rather than Nothing.
        Dim lstRecords As New List(Of DbPcsStockTake)
        Using drReader As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                While Await drReader.ReadAsync
                    lstRecords.Add(New DbPcsStockTake(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function

#End Region

#End Region

End Class
