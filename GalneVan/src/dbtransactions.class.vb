' Holds one row of the transaction table as a change-tracking object. The reader constructor fills
' the backing fields straight from a SqlDataReader whose columns come in the order of
' EscapedSelectFields, and the property setters then record later edits. Each setter compares the
' new value with the stored one through Object.Equals, and only when they differ does it store the
' value, usually set m_blnIsDirty, and call RaisePropertyChanged with the property's name. Objects
' made by the parameterless constructor start with m_blnIsNew set, while loaded ones start neither
' new nor dirty because loading bypasses the setters. The row version, read last, sits behind a
' private setter.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports System.Data.SqlClient

Partial Public Class DbPcsTransaction


    ''' <summary>
    ''' Column list in the exact order the reader constructor reads by ordinal: entry 0 is the ID,
    ''' entry 36 the row version, 37 entries in all. Each name is wrapped in square brackets, SQL
    ''' Server's identifier quoting, so it can be joined into query text unchanged. Inserting,
    ''' removing or reordering an entry shifts every later index the constructor reads, so the two
    ''' must always change together.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[fldTransactionID]", "[fldProductCode]", "[fldGradeCode]", "[fldTransactionFresh]", "[fldPackageCode]", "[fldTransactionDateTime]", "[fldTransactionExpiryOffset]", "[fldTransactionExpiryDate]", "[fldTransactionPieces]", "[fldTransactionNetWeight]", "[fldTransactionExport]", "[fldOperatorCode]", "[fldTransactionCarton]", "[fldProductEAN]", "[fldTransactionStateID]", "[fldTransactionSold]", "[fldTransactionPC]", "[fldBatchID]", "[fldTrasnactionMark]", "[fldTrasnactionNote]", "[fldTransactionSupplier]", "[fldTransactionTareWeight]", "[fldTransactionCustomer]", "[fldTransactionPrice]", "[fldExternalSerial]", "[fldIsProcessed]", "[fldTransactionActualWeight]", "[fldTransactionSubOp]", "[NonTraceableNote]", "[StockQty]", "[StockConsumed]", "[fldTransactionOrderID]", "[fldKillNumber]", "[fldTemperature]", "[ProcessorID]", "[ExternalBatchId]", "[TransactionRowVersion]"}

#Region " Properties "

    ''' <summary>
    ''' Unlike every other setter in this region, this one never sets m_blnIsDirty, so assigning
    ''' only the ID leaves the object's dirty state as it was; it still stores the value and raises
    ''' the notification.
    ''' </summary>
    Public Property fldTransactionID() As Long
        Get
            Return m_lngfldTransactionID
        End Get
        Set(ByVal value As Long)
            ' Object.Equals boxes both Long values and compares them by value, so reassigning the
            ' current ID does nothing and raises no event.
            If Not Object.Equals(m_lngfldTransactionID, value) Then
                m_lngfldTransactionID = value
                RaisePropertyChanged("fldTransactionID")
            End If
        End Set
    End Property

    Public Property fldProductCode() As String
        Get
            Return m_strfldProductCode
        End Get
        Set(ByVal value As String)
            ' String comparison through Object.Equals is ordinal and case-sensitive: changing "ab"
            ' to "AB" counts as a change, Nothing to Nothing does not, and Nothing versus an empty
            ' string compares unequal, so swapping one for the other marks the row dirty.
            If Not Object.Equals(m_strfldProductCode, value) Then
                m_strfldProductCode = value
                ' Let's force the pc records to update
                ' when changes to the product code occur
                m_blnIsDirty = True
                ' The string passed must match the property name exactly; renaming the property
                ' without renaming this literal makes the notification name a property that no
                ' longer exists.
                RaisePropertyChanged("fldProductCode")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as the product code: a real change stores the value, sets m_blnIsDirty and
    ''' raises the notification, in that order, so handlers already see the new value and the dirty
    ''' flag.
    ''' </summary>
    Public Property fldGradeCode() As String
        Get
            Return m_strfldGradeCode
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strfldGradeCode, value) Then
                m_strfldGradeCode = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldGradeCode")
            End If
        End Set
    End Property

    Public Property fldTransactionFresh() As Boolean
        Get
            Return m_blnfldTransactionFresh
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(m_blnfldTransactionFresh, value) Then
                m_blnfldTransactionFresh = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTransactionFresh")
            End If
        End Set
    End Property

    Public Property fldPackageCode() As String
        Get
            Return m_strfldPackageCode
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strfldPackageCode, value) Then
                m_strfldPackageCode = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldPackageCode")
            End If
        End Set
    End Property

    Public Property fldTransactionDateTime() As Date
        Get
            Return m_dfldTransactionDateTime
        End Get
        Set(ByVal value As Date)
            ' DateTime equality compares ticks only, so assigning the same instant with a
            ' different Kind, say Local instead of Unspecified, counts as no change and the stored
            ' value keeps its old Kind.
            If Not Object.Equals(m_dfldTransactionDateTime, value) Then
                m_dfldTransactionDateTime = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTransactionDateTime")
            End If
        End Set
    End Property

    Public Property fldTransactionExpiryOffset() As Integer
        Get
            Return m_intfldTransactionExpiryOffset
        End Get
        Set(ByVal value As Integer)
            If Not Object.Equals(m_intfldTransactionExpiryOffset, value) Then
                m_intfldTransactionExpiryOffset = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTransactionExpiryOffset")
            End If
        End Set
    End Property

    Public Property fldTransactionExpiryDate() As Date
        Get
            Return m_dfldTransactionExpiryDate
        End Get
        Set(ByVal value As Date)
            If Not Object.Equals(m_dfldTransactionExpiryDate, value) Then
                m_dfldTransactionExpiryDate = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTransactionExpiryDate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable properties such as this one hold an empty value when the database column is NULL,
    ''' as the reader constructor maps it.
    ''' </summary>
    Public Property fldTransactionPieces() As Nullable(Of Integer)
        Get
            Return m_intfldTransactionPieces
        End Get
        Set(ByVal value As Nullable(Of Integer))
            ' Boxing an empty Nullable yields Nothing, so two empty values compare equal and
            ' nothing happens; going from empty to 0 compares Nothing with a boxed 0, which is
            ' unequal, and so marks the row dirty.
            If Not Object.Equals(m_intfldTransactionPieces, value) Then
                m_intfldTransactionPieces = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTransactionPieces")
            End If
        End Set
    End Property

    Public Property fldTransactionNetWeight() As Decimal
        Get
            Return m_decfldTransactionNetWeight
        End Get
        Set(ByVal value As Decimal)
            ' Decimal equality ignores scale: with 2.5 stored, assigning 2.50 makes Object.Equals
            ' return True, so the stored value keeps its single decimal place and no event fires.
            If Not Object.Equals(m_decfldTransactionNetWeight, value) Then
                m_decfldTransactionNetWeight = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTransactionNetWeight")
            End If
        End Set
    End Property

    Public Property fldTransactionExport() As Boolean
        Get
            Return m_blnfldTransactionExport
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(m_blnfldTransactionExport, value) Then
                m_blnfldTransactionExport = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTransactionExport")
            End If
        End Set
    End Property

    Public Property fldOperatorCode() As Short
        Get
            Return m_shtfldOperatorCode
        End Get
        Set(ByVal value As Short)
            ' Both sides box as Short and compare by value; the Short type confines operator codes
            ' to -32768 through 32767.
            If Not Object.Equals(m_shtfldOperatorCode, value) Then
                m_shtfldOperatorCode = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldOperatorCode")
            End If
        End Set
    End Property


    Public Property fldTransactionCarton() As Boolean
        Get
            Return m_blnfldTransactionCarton
        End Get
        Set(ByVal value As Boolean)
            If Not Object.Equals(m_blnfldTransactionCarton, value) Then
                m_blnfldTransactionCarton = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTransactionCarton")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Held as a nullable Long, so a code with leading zeros keeps only its numeric value here.
    ''' </summary>
    Public Property fldProductEAN() As Nullable(Of Long)
        Get
            Return m_lngfldProductEAN
        End Get
        Set(ByVal value As Nullable(Of Long))
            If Not Object.Equals(m_lngfldProductEAN, value) Then
                m_lngfldProductEAN = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldProductEAN")
            End If
        End Set
    End Property


    Public Property fldTransactionStateID() As Nullable(Of Long)
        Get
            Return m_lngfldTransactionStateID
        End Get
        Set(ByVal value As Nullable(Of Long))
            If Not Object.Equals(m_lngfldTransactionStateID, value) Then
                m_lngfldTransactionStateID = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTransactionStateID")
            End If
        End Set
    End Property


    Public Property fldTransactionSold() As Nullable(Of Boolean)
        Get
            Return m_blnfldTransactionSold
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            ' Nothing, False and True are three distinct states for this comparison, so clearing a
            ' False to Nothing marks the row dirty just as changing it to True would.
            If Not Object.Equals(m_blnfldTransactionSold, value) Then
                m_blnfldTransactionSold = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTransactionSold")
            End If
        End Set
    End Property

    Public Property fldTransactionPC() As String
        Get
            Return m_strfldTransactionPC
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strfldTransactionPC, value) Then
                m_strfldTransactionPC = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTransactionPC")
            End If
        End Set
    End Property

    Public Property fldBatchID() As Nullable(Of Long)
        Get
            Return m_lngfldBatchID
        End Get
        Set(ByVal value As Nullable(Of Long))
            If Not Object.Equals(m_lngfldBatchID, value) Then
                m_lngfldBatchID = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldBatchID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The property keeps the spelling fldTrasnactionMark, matching the bracketed column name in
    ''' EscapedSelectFields; the same holds for fldTrasnactionNote below.
    ''' </summary>
    Public Property fldTrasnactionMark() As Nullable(Of Boolean)
        Get
            Return m_blnfldTrasnactionMark
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            If Not Object.Equals(m_blnfldTrasnactionMark, value) Then
                m_blnfldTrasnactionMark = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTrasnactionMark")
            End If
        End Set
    End Property

    Public Property fldTrasnactionNote() As String
        Get
            Return m_strfldTrasnactionNote
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strfldTrasnactionNote, value) Then
                m_strfldTrasnactionNote = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTrasnactionNote")
            End If
        End Set
    End Property

    Public Property fldTransactionSupplier() As String
        Get
            Return m_strfldTransactionSupplier
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strfldTransactionSupplier, value) Then
                m_strfldTransactionSupplier = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTransactionSupplier")
            End If
        End Set
    End Property

    Public Property fldTransactionTareWeight() As Nullable(Of Decimal)
        Get
            Return m_decfldTransactionTareWeight
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            ' Combines the rules above: an empty value equals only another empty value, and a
            ' stored 1.0 equals an assigned 1.00, so neither raises an event.
            If Not Object.Equals(m_decfldTransactionTareWeight, value) Then
                m_decfldTransactionTareWeight = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTransactionTareWeight")
            End If
        End Set
    End Property

    Public Property fldTransactionCustomer() As String
        Get
            Return m_strfldTransactionCustomer
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strfldTransactionCustomer, value) Then
                m_strfldTransactionCustomer = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTransactionCustomer")
            End If
        End Set
    End Property

    Public Property fldTransactionPrice() As Nullable(Of Decimal)
        Get
            Return m_decfldTransactionPrice
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            If Not Object.Equals(m_decfldTransactionPrice, value) Then
                m_decfldTransactionPrice = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTransactionPrice")
            End If
        End Set
    End Property

    Public Property fldExternalSerial() As String
        Get
            Return m_strfldExternalSerial
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strfldExternalSerial, value) Then
                m_strfldExternalSerial = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldExternalSerial")
            End If
        End Set
    End Property

    Public Property fldIsProcessed() As Nullable(Of Boolean)
        Get
            Return m_blnfldIsProcessed
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            If Not Object.Equals(m_blnfldIsProcessed, value) Then
                m_blnfldIsProcessed = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldIsProcessed")
            End If
        End Set
    End Property

    Public Property fldTransactionActualWeight() As Nullable(Of Decimal)
        Get
            Return m_decfldTransactionActualWeight
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            If Not Object.Equals(m_decfldTransactionActualWeight, value) Then
                m_decfldTransactionActualWeight = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTransactionActualWeight")
            End If
        End Set
    End Property

    Public Property fldTransactionSubOp() As Nullable(Of Boolean)
        Get
            Return m_blnfldTransactionSubOp
        End Get
        Set(ByVal value As Nullable(Of Boolean))
            If Not Object.Equals(m_blnfldTransactionSubOp, value) Then
                m_blnfldTransactionSubOp = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTransactionSubOp")
            End If
        End Set
    End Property

    Public Property NonTraceableNote() As String
        Get
            Return m_strNonTraceableNote
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strNonTraceableNote, value) Then
                m_strNonTraceableNote = value
                m_blnIsDirty = True
                RaisePropertyChanged("NonTraceableNote")
            End If
        End Set
    End Property

    ''' <summary>
    ''' StockQty and StockConsumed are set independently; neither setter checks one against the
    ''' other.
    ''' </summary>
    Public Property StockQty() As Nullable(Of Decimal)
        Get
            Return m_decStockQty
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            If Not Object.Equals(m_decStockQty, value) Then
                m_decStockQty = value
                m_blnIsDirty = True
                RaisePropertyChanged("StockQty")
            End If
        End Set
    End Property

    Public Property StockConsumed() As Nullable(Of Decimal)
        Get
            Return m_decStockConsumed
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            If Not Object.Equals(m_decStockConsumed, value) Then
                m_decStockConsumed = value
                m_blnIsDirty = True
                RaisePropertyChanged("StockConsumed")
            End If
        End Set
    End Property

    Public Property fldTransactionOrderID() As Nullable(Of Integer)
        Get
            Return m_intfldTransactionOrderID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            If Not Object.Equals(m_intfldTransactionOrderID, value) Then
                m_intfldTransactionOrderID = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTransactionOrderID")
            End If
        End Set
    End Property

    Public Property fldKillNumber() As Nullable(Of Long)
        Get
            Return m_lngfldKillNumber
        End Get
        Set(ByVal value As Nullable(Of Long))
            If Not Object.Equals(m_lngfldKillNumber, value) Then
                m_lngfldKillNumber = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldKillNumber")
            End If
        End Set
    End Property

    Public Property fldTemperature() As Nullable(Of Decimal)
        Get
            Return m_decfldTemperature
        End Get
        Set(ByVal value As Nullable(Of Decimal))
            If Not Object.Equals(m_decfldTemperature, value) Then
                m_decfldTemperature = value
                m_blnIsDirty = True
                RaisePropertyChanged("fldTemperature")
            End If
        End Set
    End Property

    Public Property ProcessorID() As Nullable(Of Long)
        Get
            Return m_lngProcessorID
        End Get
        Set(ByVal value As Nullable(Of Long))
            If Not Object.Equals(m_lngProcessorID, value) Then
                m_lngProcessorID = value
                m_blnIsDirty = True
                RaisePropertyChanged("ProcessorID")
            End If
        End Set
    End Property

    Public Property ExternalBatchId() As String
        Get
            Return m_strExternalBatchId
        End Get
        Set(ByVal value As String)
            If Not Object.Equals(m_strExternalBatchId, value) Then
                m_strExternalBatchId = value
                m_blnIsDirty = True
                RaisePropertyChanged("ExternalBatchId")
            End If
        End Set
    End Property


    ''' <summary>
    ''' The setter is private, so only code inside this class can change the version through it; the
    ''' reader constructor writes the backing field directly instead.
    ''' </summary>
    Public Property TransactionRowVersion As ULong
        Get
            Return Me.m_lngTransactionRowVersion
        End Get
        Private Set(value As ULong)
            ' Assigning a different version through this setter counts as an edit and sets
            ' m_blnIsDirty like any data column.
            If Not Object.Equals(m_lngTransactionRowVersion, value) Then
                m_lngTransactionRowVersion = value
                m_blnIsDirty = True
                RaisePropertyChanged("TransactionRowVersion")
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' True only for objects made with the parameterless constructor; the reader constructor never
    ''' assigns it, so loaded objects keep the Boolean default, False.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by every setter except the ID setter when a value actually changes. Neither constructor
    ''' sets it, and no code in this file clears it once set.
    ''' </summary>
    Private m_blnIsDirty As Boolean



    Public Sub New()
        MyBase.New()
        ' This flag is the only thing that tells a blank object apart from one built by the reader
        ' constructor.
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Builds an object from the reader's current row, so Read must already have returned True.
    ''' Columns are taken by ordinal, not by name, so the query must select them exactly in
    ''' EscapedSelectFields order. Backing fields are written directly and no setter runs: no change
    ''' events fire, and m_blnIsDirty and m_blnIsNew both stay False.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlDataReader)
        ' Columns 0 to 7 and 9 to 12 are read without a DBNull check; a NULL in any of them makes
        ' the conversion throw InvalidCastException, so construction fails rather than storing a
        ' default.
        m_lngfldTransactionID = CLng(drReader.Item(0))
        m_strfldProductCode = CStr(drReader.Item(1))
        m_strfldGradeCode = CStr(drReader.Item(2))
        m_blnfldTransactionFresh = CBool(drReader.Item(3))
        m_strfldPackageCode = CStr(drReader.Item(4))
        m_dfldTransactionDateTime = CDate(drReader.Item(5))
        m_intfldTransactionExpiryOffset = CInt(drReader.Item(6))
        m_dfldTransactionExpiryDate = CDate(drReader.Item(7))
        ' Nullable columns test IsDBNull first: NULL gives an empty Nullable, and any other value
        ' is converted and wrapped. CInt, CLng and CDec convert between numeric types and throw
        ' OverflowException when the stored value is outside the target type's range.
        m_intfldTransactionPieces = If(drReader.IsDBNull(8), New Nullable(Of Integer), New Nullable(Of Integer)(CInt(drReader.Item(8))))
        m_decfldTransactionNetWeight = CDec(drReader.Item(9))
        m_blnfldTransactionExport = CBool(drReader.Item(10))
        ' CShort throws OverflowException if the stored operator code lies outside the Short
        ' range.
        m_shtfldOperatorCode = CShort(drReader.Item(11))
        m_blnfldTransactionCarton = CBool(drReader.Item(12))
        m_lngfldProductEAN = If(drReader.IsDBNull(13), New Nullable(Of Long), New Nullable(Of Long)(CLng(drReader.Item(13))))
        m_lngfldTransactionStateID = If(drReader.IsDBNull(14), New Nullable(Of Long), New Nullable(Of Long)(CLng(drReader.Item(14))))
        m_blnfldTransactionSold = If(drReader.IsDBNull(15), New Nullable(Of Boolean), New Nullable(Of Boolean)(CBool(drReader.Item(15))))
        ' Nullable text columns map NULL to Nothing, not an empty string, which matters for the
        ' setters' comparisons: a later assignment of "" counts as a change.
        m_strfldTransactionPC = If(drReader.IsDBNull(16), Nothing, CStr(drReader.Item(16)))
        m_lngfldBatchID = If(drReader.IsDBNull(17), New Nullable(Of Long), New Nullable(Of Long)(CLng(drReader.Item(17))))
        m_blnfldTrasnactionMark = If(drReader.IsDBNull(18), New Nullable(Of Boolean), New Nullable(Of Boolean)(CBool(drReader.Item(18))))
        m_strfldTrasnactionNote = If(drReader.IsDBNull(19), Nothing, CStr(drReader.Item(19)))
        m_strfldTransactionSupplier = If(drReader.IsDBNull(20), Nothing, CStr(drReader.Item(20)))
        m_decfldTransactionTareWeight = If(drReader.IsDBNull(21), New Nullable(Of Decimal), New Nullable(Of Decimal)(CDec(drReader.Item(21))))
        m_strfldTransactionCustomer = If(drReader.IsDBNull(22), Nothing, CStr(drReader.Item(22)))
        m_decfldTransactionPrice = If(drReader.IsDBNull(23), New Nullable(Of Decimal), New Nullable(Of Decimal)(CDec(drReader.Item(23))))
        m_strfldExternalSerial = If(drReader.IsDBNull(24), Nothing, CStr(drReader.Item(24)))
        m_blnfldIsProcessed = If(drReader.IsDBNull(25), New Nullable(Of Boolean), New Nullable(Of Boolean)(CBool(drReader.Item(25))))
        m_decfldTransactionActualWeight = If(drReader.IsDBNull(26), New Nullable(Of Decimal), New Nullable(Of Decimal)(CDec(drReader.Item(26))))
        m_blnfldTransactionSubOp = If(drReader.IsDBNull(27), New Nullable(Of Boolean), New Nullable(Of Boolean)(CBool(drReader.Item(27))))
        m_strNonTraceableNote = If(drReader.IsDBNull(28), Nothing, CStr(drReader.Item(28)))
        m_decStockQty = If(drReader.IsDBNull(29), New Nullable(Of Decimal), New Nullable(Of Decimal)(CDec(drReader.Item(29))))
        m_decStockConsumed = If(drReader.IsDBNull(30), New Nullable(Of Decimal), New Nullable(Of Decimal)(CDec(drReader.Item(30))))
        m_intfldTransactionOrderID = If(drReader.IsDBNull(31), New Nullable(Of Integer), New Nullable(Of Integer)(CInt(drReader.Item(31))))
        m_lngfldKillNumber = If(drReader.IsDBNull(32), New Nullable(Of Long), New Nullable(Of Long)(CLng(drReader.Item(32))))
        m_decfldTemperature = If(drReader.IsDBNull(33), New Nullable(Of Decimal), New Nullable(Of Decimal)(CDec(drReader.Item(33))))
        m_lngProcessorID = If(drReader.IsDBNull(34), New Nullable(Of Long), New Nullable(Of Long)(CLng(drReader.Item(34))))
        m_strExternalBatchId = If(drReader.IsDBNull(35), Nothing, CStr(drReader.Item(35)))
        ' Column 36 must hold a byte array; a NULL there makes the CType cast throw. GetRowVersion
        ' turns those bytes into the ULong kept in the backing field, bypassing the private setter
        ' so a freshly loaded row is not marked dirty.
        m_lngTransactionRowVersion = GetRowVersion(CType(drReader.Item(36), Byte()))
    End Sub

End Class
