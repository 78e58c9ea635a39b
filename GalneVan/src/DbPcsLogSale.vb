Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Reflection

''' <summary>
''' Maps one row of the LogSales table to an object that tracks its own changes, and reads, inserts,
''' updates, deletes and bulk-merges such rows over SqlClient. Most property setters compare the new
''' value, store it, set the dirty flag and raise PropertyChanged. Save then inserts a new record or
''' updates a dirty one, building the command with a Create method and filling it by position with
''' the matching SetParams method. Bulk Save and Sync create a #Source temp table on the connection,
''' bulk-copy the records into it, run one MERGE keyed on LogSalesID, count the reported actions,
''' then drop the table and clear the flags; bulk Delete does the same with a joined DELETE and
''' returns the row count. The column order is shared by CreateSelect, the positional reader
''' constructor, the parameter lists and the bulk DataTable, so a column change must be made in all
''' of them together.
''' </summary>
Public Class DbPcsLogSale
	Implements INotifyPropertyChanged

#Region " Constants "

	''' <summary>
	''' CommandTimeout is in seconds, so 30 allows 30 seconds per command.
	''' </summary>
	Public Const SQLTIMEOUT As Integer = 30
	''' <summary>
	''' Names the flag column shared by the upload DataTable and #Source. The merge updates a
	''' matched row only where this flag is 1.
	''' </summary>
	Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

	''' <summary>
	''' Same order as the column list in CreateSelect and the reader ordinals 0 to 28.
	''' </summary>
	Public Shared ReadOnly EscapedSelectFields() As String = {"[LogSalesID]", "[LogSalesTimestamp]", "[LogSalesStatus]", "[fldSaleID]", "[fldSaleDateTime]", "[fldOperatorCode]", "[fldCustomerID]", "[fldSaleMoneyReceived]", "[fldDiscountResonID]", "[fldDiscountTypeID]", "[fldSaleDiscount]", "[fldSaleInvoiceNumber]", "[fldSaleMarkDown]", "[fldSaleComputerName]", "[fldSalesShiftID]", "[fldSaleGrandTotalEx]", "[fldSaleHoldComment]", "[fldSaledHold]", "[fldSalePostcode]", "[fldSaleComplete]", "[fldSaleInTender]", "[fldSaleTaxTotal]", "[fldSaleExported]", "[SaleNotes]", "[SaleInTenderTimestampUtc]", "[TableID]", "[LoyaltyCardID]", "[LastExportError]", "[SmsOrderID]"}

#End Region

#Region " INotifyPropertyChanged "

	''' <summary>
	''' Raised by the property setters only when a value really changes, so binding code can listen
	''' through INotifyPropertyChanged without receiving repeats.
	''' </summary>
	Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

	Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)

		' RaiseEvent does nothing when no handler is attached. Handlers run on the setter's thread
		' before the setter returns.
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))

	End Sub

#End Region

#Region " Field Members "

	''' <summary>
	''' Primary key for every write: the UPDATE WHERE clause, the single DELETE, the merge ON clause
	''' and the bulk delete join all match on it.
	''' </summary>
	Private m_gLogSalesID As Guid

	Private m_dLogSalesTimestamp As Date

	Private m_bytLogSalesStatus As Byte

	Private m_lngfldSaleID As Long

	Private m_dfldSaleDateTime As Date

	''' <summary>
	''' Nullable fields hold Nothing for a NULL column. Every write path turns Nothing into
	''' DBNull.Value, so a NULL read back is written back as NULL.
	''' </summary>
	Private m_shtfldOperatorCode As Nullable(Of Short)

	Private m_lngfldCustomerID As Long

	Private m_decfldSaleMoneyReceived As Decimal

	Private m_lngfldDiscountResonID As Nullable(Of Long)

	Private m_lngfldDiscountTypeID As Nullable(Of Long)

	Private m_decfldSaleDiscount As Nullable(Of Decimal)

	''' <summary>
	''' String fields hold Nothing for NULL. An empty string is a separate value and is written as
	''' an empty string, not as NULL.
	''' </summary>
	Private m_strfldSaleInvoiceNumber As String

	Private m_decfldSaleMarkDown As Nullable(Of Decimal)

	Private m_strfldSaleComputerName As String

	Private m_lngfldSalesShiftID As Nullable(Of Long)

	Private m_decfldSaleGrandTotalEx As Nullable(Of Decimal)

	Private m_strfldSaleHoldComment As String

	Private m_blnfldSaledHold As Nullable(Of Boolean)

	Private m_strfldSalePostcode As String

	Private m_blnfldSaleComplete As Nullable(Of Boolean)

	Private m_strfldSaleInTender As String

	Private m_decfldSaleTaxTotal As Nullable(Of Decimal)

	Private m_blnfldSaleExported As Nullable(Of Boolean)

	Private m_strSaleNotes As String

	Private m_dSaleInTenderTimestampUtc As Nullable(Of Date)

	Private m_gTableID As Nullable(Of Guid)

	Private m_gLoyaltyCardID As Nullable(Of Guid)

	Private m_strLastExportError As String

	Private m_intSmsOrderID As Nullable(Of Integer)

#End Region

#Region " Property Members "

#Region " Field Properties "

	''' <summary>
	''' Changing the key on a loaded record makes Save aim its UPDATE at the new ID, so the row
	''' stored under the old ID is not the one written.
	''' </summary>
	Public Property LogSalesID As Guid
		Get
			Return Me.m_gLogSalesID
		End Get
		Set(ByVal uniqueidentifierLogSalesID As Guid)
			' Object.Equals compares boxed values, so setting the same value raises no event.
			' Unlike the other setters, this one does not mark the record dirty. An existing
			' record whose only change is its ID is therefore not written by Save.
			If Not Object.Equals(Me.m_gLogSalesID, uniqueidentifierLogSalesID) Then
				Me.m_gLogSalesID = uniqueidentifierLogSalesID
				' The field is stored before the event is raised, so a handler that reads
				' LogSalesID sees the new value.
				RaisePropertyChanged("LogSalesID")
			End If
		End Set
	End Property

	Public Property LogSalesTimestamp As Date
		Get
			Return Me.m_dLogSalesTimestamp
		End Get
		Set(ByVal datetime2LogSalesTimestamp As Date)
			If Not Object.Equals(Me.m_dLogSalesTimestamp, datetime2LogSalesTimestamp) Then
				Me.m_dLogSalesTimestamp = datetime2LogSalesTimestamp
				' The dirty flag is what makes Save update an existing record and what bulk Save
				' uses to select records. It is also uploaded as __MODIFIED__, which decides
				' whether the merge overwrites the matching row.
				Me.m_blnIsDirty = True
				RaisePropertyChanged("LogSalesTimestamp")
			End If
		End Set
	End Property

	Public Property LogSalesStatus As Byte
		Get
			Return Me.m_bytLogSalesStatus
		End Get
		Set(ByVal tinyintLogSalesStatus As Byte)
			If Not Object.Equals(Me.m_bytLogSalesStatus, tinyintLogSalesStatus) Then
				Me.m_bytLogSalesStatus = tinyintLogSalesStatus
				Me.m_blnIsDirty = True
				RaisePropertyChanged("LogSalesStatus")
			End If
		End Set
	End Property

	Public Property fldSaleID As Long
		Get
			Return Me.m_lngfldSaleID
		End Get
		Set(ByVal bigintfldSaleID As Long)
			If Not Object.Equals(Me.m_lngfldSaleID, bigintfldSaleID) Then
				Me.m_lngfldSaleID = bigintfldSaleID
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldSaleID")
			End If
		End Set
	End Property

	''' <summary>
	''' Sent as SQL DATETIME, which covers years from 1753 onward and stores time in steps of about
	''' 3 ms, unlike the DATETIME2 timestamp columns. A new record starts with Date's default in
	''' year 1, which that type cannot hold, so this must be set before a new record is saved.
	''' </summary>
	Public Property fldSaleDateTime As Date
		Get
			Return Me.m_dfldSaleDateTime
		End Get
		Set(ByVal datetimefldSaleDateTime As Date)
			If Not Object.Equals(Me.m_dfldSaleDateTime, datetimefldSaleDateTime) Then
				Me.m_dfldSaleDateTime = datetimefldSaleDateTime
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldSaleDateTime")
			End If
		End Set
	End Property

	Public Property fldOperatorCode As Nullable(Of Short)
		Get
			Return Me.m_shtfldOperatorCode
		End Get
		Set(ByVal smallintfldOperatorCode As Nullable(Of Short))
			' An empty Nullable boxes to Nothing, so setting Nothing over Nothing counts as no
			' change.
			If Not Object.Equals(Me.m_shtfldOperatorCode, smallintfldOperatorCode) Then
				Me.m_shtfldOperatorCode = smallintfldOperatorCode
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldOperatorCode")
			End If
		End Set
	End Property

	''' <summary>
	''' Not nullable here, so a record whose customer was never set sends 0 rather than NULL.
	''' </summary>
	Public Property fldCustomerID As Long
		Get
			Return Me.m_lngfldCustomerID
		End Get
		Set(ByVal bigintfldCustomerID As Long)
			If Not Object.Equals(Me.m_lngfldCustomerID, bigintfldCustomerID) Then
				Me.m_lngfldCustomerID = bigintfldCustomerID
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldCustomerID")
			End If
		End Set
	End Property

	''' <summary>
	''' Sent as SQL MONEY, which keeps four decimal places, so digits beyond the fourth are not kept
	''' in the table.
	''' </summary>
	Public Property fldSaleMoneyReceived As Decimal
		Get
			Return Me.m_decfldSaleMoneyReceived
		End Get
		Set(ByVal moneyfldSaleMoneyReceived As Decimal)
			If Not Object.Equals(Me.m_decfldSaleMoneyReceived, moneyfldSaleMoneyReceived) Then
				Me.m_decfldSaleMoneyReceived = moneyfldSaleMoneyReceived
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldSaleMoneyReceived")
			End If
		End Set
	End Property

	''' <summary>
	''' An empty value is sent as NULL by SetParamsInsert, SetParamsUpdate and SetRowMerge, through
	''' If(value, DBNull.Value).
	''' </summary>
	Public Property fldDiscountResonID As Nullable(Of Long)
		Get
			Return Me.m_lngfldDiscountResonID
		End Get
		Set(ByVal bigintfldDiscountResonID As Nullable(Of Long))
			If Not Object.Equals(Me.m_lngfldDiscountResonID, bigintfldDiscountResonID) Then
				Me.m_lngfldDiscountResonID = bigintfldDiscountResonID
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldDiscountResonID")
			End If
		End Set
	End Property

	Public Property fldDiscountTypeID As Nullable(Of Long)
		Get
			Return Me.m_lngfldDiscountTypeID
		End Get
		Set(ByVal bigintfldDiscountTypeID As Nullable(Of Long))
			If Not Object.Equals(Me.m_lngfldDiscountTypeID, bigintfldDiscountTypeID) Then
				Me.m_lngfldDiscountTypeID = bigintfldDiscountTypeID
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldDiscountTypeID")
			End If
		End Set
	End Property

	Public Property fldSaleDiscount As Nullable(Of Decimal)
		Get
			Return Me.m_decfldSaleDiscount
		End Get
		Set(ByVal moneyfldSaleDiscount As Nullable(Of Decimal))
			If Not Object.Equals(Me.m_decfldSaleDiscount, moneyfldSaleDiscount) Then
				Me.m_decfldSaleDiscount = moneyfldSaleDiscount
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldSaleDiscount")
			End If
		End Set
	End Property

	''' <summary>
	''' Object.Equals compares string text, and Nothing differs from an empty string. Changing
	''' Nothing to "" therefore marks the record dirty, and Save then writes an empty string where
	''' NULL was stored.
	''' </summary>
	Public Property fldSaleInvoiceNumber As String
		Get
			Return Me.m_strfldSaleInvoiceNumber
		End Get
		Set(ByVal varcharfldSaleInvoiceNumber As String)
			If Not Object.Equals(Me.m_strfldSaleInvoiceNumber, varcharfldSaleInvoiceNumber) Then
				Me.m_strfldSaleInvoiceNumber = varcharfldSaleInvoiceNumber
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldSaleInvoiceNumber")
			End If
		End Set
	End Property

	Public Property fldSaleMarkDown As Nullable(Of Decimal)
		Get
			Return Me.m_decfldSaleMarkDown
		End Get
		Set(ByVal moneyfldSaleMarkDown As Nullable(Of Decimal))
			If Not Object.Equals(Me.m_decfldSaleMarkDown, moneyfldSaleMarkDown) Then
				Me.m_decfldSaleMarkDown = moneyfldSaleMarkDown
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldSaleMarkDown")
			End If
		End Set
	End Property

	Public Property fldSaleComputerName As String
		Get
			Return Me.m_strfldSaleComputerName
		End Get
		Set(ByVal varcharfldSaleComputerName As String)
			If Not Object.Equals(Me.m_strfldSaleComputerName, varcharfldSaleComputerName) Then
				Me.m_strfldSaleComputerName = varcharfldSaleComputerName
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldSaleComputerName")
			End If
		End Set
	End Property

	Public Property fldSalesShiftID As Nullable(Of Long)
		Get
			Return Me.m_lngfldSalesShiftID
		End Get
		Set(ByVal bigintfldSalesShiftID As Nullable(Of Long))
			If Not Object.Equals(Me.m_lngfldSalesShiftID, bigintfldSalesShiftID) Then
				Me.m_lngfldSalesShiftID = bigintfldSalesShiftID
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldSalesShiftID")
			End If
		End Set
	End Property

	Public Property fldSaleGrandTotalEx As Nullable(Of Decimal)
		Get
			Return Me.m_decfldSaleGrandTotalEx
		End Get
		Set(ByVal moneyfldSaleGrandTotalEx As Nullable(Of Decimal))
			If Not Object.Equals(Me.m_decfldSaleGrandTotalEx, moneyfldSaleGrandTotalEx) Then
				Me.m_decfldSaleGrandTotalEx = moneyfldSaleGrandTotalEx
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldSaleGrandTotalEx")
			End If
		End Set
	End Property

	Public Property fldSaleHoldComment As String
		Get
			Return Me.m_strfldSaleHoldComment
		End Get
		Set(ByVal varcharfldSaleHoldComment As String)
			If Not Object.Equals(Me.m_strfldSaleHoldComment, varcharfldSaleHoldComment) Then
				Me.m_strfldSaleHoldComment = varcharfldSaleHoldComment
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldSaleHoldComment")
			End If
		End Set
	End Property

	''' <summary>
	''' The three states True, False and Nothing are stored as BIT 1, 0 and NULL.
	''' </summary>
	Public Property fldSaledHold As Nullable(Of Boolean)
		Get
			Return Me.m_blnfldSaledHold
		End Get
		Set(ByVal bitfldSaledHold As Nullable(Of Boolean))
			If Not Object.Equals(Me.m_blnfldSaledHold, bitfldSaledHold) Then
				Me.m_blnfldSaledHold = bitfldSaledHold
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldSaledHold")
			End If
		End Set
	End Property

	Public Property fldSalePostcode As String
		Get
			Return Me.m_strfldSalePostcode
		End Get
		Set(ByVal varcharfldSalePostcode As String)
			If Not Object.Equals(Me.m_strfldSalePostcode, varcharfldSalePostcode) Then
				Me.m_strfldSalePostcode = varcharfldSalePostcode
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldSalePostcode")
			End If
		End Set
	End Property

	Public Property fldSaleComplete As Nullable(Of Boolean)
		Get
			Return Me.m_blnfldSaleComplete
		End Get
		Set(ByVal bitfldSaleComplete As Nullable(Of Boolean))
			If Not Object.Equals(Me.m_blnfldSaleComplete, bitfldSaleComplete) Then
				Me.m_blnfldSaleComplete = bitfldSaleComplete
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldSaleComplete")
			End If
		End Set
	End Property

	Public Property fldSaleInTender As String
		Get
			Return Me.m_strfldSaleInTender
		End Get
		Set(ByVal varcharfldSaleInTender As String)
			If Not Object.Equals(Me.m_strfldSaleInTender, varcharfldSaleInTender) Then
				Me.m_strfldSaleInTender = varcharfldSaleInTender
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldSaleInTender")
			End If
		End Set
	End Property

	Public Property fldSaleTaxTotal As Nullable(Of Decimal)
		Get
			Return Me.m_decfldSaleTaxTotal
		End Get
		Set(ByVal moneyfldSaleTaxTotal As Nullable(Of Decimal))
			If Not Object.Equals(Me.m_decfldSaleTaxTotal, moneyfldSaleTaxTotal) Then
				Me.m_decfldSaleTaxTotal = moneyfldSaleTaxTotal
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldSaleTaxTotal")
			End If
		End Set
	End Property

	Public Property fldSaleExported As Nullable(Of Boolean)
		Get
			Return Me.m_blnfldSaleExported
		End Get
		Set(ByVal bitfldSaleExported As Nullable(Of Boolean))
			If Not Object.Equals(Me.m_blnfldSaleExported, bitfldSaleExported) Then
				Me.m_blnfldSaleExported = bitfldSaleExported
				Me.m_blnIsDirty = True
				RaisePropertyChanged("fldSaleExported")
			End If
		End Set
	End Property

	Public Property SaleNotes As String
		Get
			Return Me.m_strSaleNotes
		End Get
		Set(ByVal varcharSaleNotes As String)
			If Not Object.Equals(Me.m_strSaleNotes, varcharSaleNotes) Then
				Me.m_strSaleNotes = varcharSaleNotes
				Me.m_blnIsDirty = True
				RaisePropertyChanged("SaleNotes")
			End If
		End Set
	End Property

	''' <summary>
	''' Stored exactly as given. Nothing in this class converts the value to UTC.
	''' </summary>
	Public Property SaleInTenderTimestampUtc As Nullable(Of Date)
		Get
			Return Me.m_dSaleInTenderTimestampUtc
		End Get
		Set(ByVal datetime2SaleInTenderTimestampUtc As Nullable(Of Date))
			If Not Object.Equals(Me.m_dSaleInTenderTimestampUtc, datetime2SaleInTenderTimestampUtc) Then
				Me.m_dSaleInTenderTimestampUtc = datetime2SaleInTenderTimestampUtc
				Me.m_blnIsDirty = True
				RaisePropertyChanged("SaleInTenderTimestampUtc")
			End If
		End Set
	End Property

	Public Property TableID As Nullable(Of Guid)
		Get
			Return Me.m_gTableID
		End Get
		Set(ByVal uniqueidentifierTableID As Nullable(Of Guid))
			If Not Object.Equals(Me.m_gTableID, uniqueidentifierTableID) Then
				Me.m_gTableID = uniqueidentifierTableID
				Me.m_blnIsDirty = True
				RaisePropertyChanged("TableID")
			End If
		End Set
	End Property

	Public Property LoyaltyCardID As Nullable(Of Guid)
		Get
			Return Me.m_gLoyaltyCardID
		End Get
		Set(ByVal uniqueidentifierLoyaltyCardID As Nullable(Of Guid))
			If Not Object.Equals(Me.m_gLoyaltyCardID, uniqueidentifierLoyaltyCardID) Then
				Me.m_gLoyaltyCardID = uniqueidentifierLoyaltyCardID
				Me.m_blnIsDirty = True
				RaisePropertyChanged("LoyaltyCardID")
			End If
		End Set
	End Property

	''' <summary>
	''' This is the only string sent as NVARCHAR. The other strings go as VARCHAR, whose character
	''' range depends on the database collation.
	''' </summary>
	Public Property LastExportError As String
		Get
			Return Me.m_strLastExportError
		End Get
		Set(ByVal nvarcharLastExportError As String)
			If Not Object.Equals(Me.m_strLastExportError, nvarcharLastExportError) Then
				Me.m_strLastExportError = nvarcharLastExportError
				Me.m_blnIsDirty = True
				RaisePropertyChanged("LastExportError")
			End If
		End Set
	End Property

	Public Property SmsOrderID As Nullable(Of Integer)
		Get
			Return Me.m_intSmsOrderID
		End Get
		Set(ByVal intSmsOrderID As Nullable(Of Integer))
			If Not Object.Equals(Me.m_intSmsOrderID, intSmsOrderID) Then
				Me.m_intSmsOrderID = intSmsOrderID
				Me.m_blnIsDirty = True
				RaisePropertyChanged("SmsOrderID")
			End If
		End Set
	End Property

#End Region

#End Region

#Region " Members "

	''' <summary>
	''' True only for records created by the parameterless constructor, which FromSale uses. It is
	''' cleared by a successful Save or bulk merge. While it is True, Save inserts and the instance
	''' Delete sends nothing.
	''' </summary>
	Private m_blnIsNew As Boolean

	''' <summary>
	''' Set by every setter except LogSalesID's when the value changes. It is read by Save, by the
	''' bulk Save filter and by SetRowMerge for the __MODIFIED__ column, and is cleared together
	''' with m_blnIsNew after a successful write.
	''' </summary>
	Private m_blnIsDirty As Boolean

#End Region

#Region " Construction/Destruction "

	''' <summary>
	''' A fresh record is new but not dirty, and Save inserts it in either case.
	''' </summary>
	Public Sub New()

		' The key is generated on the client, so the insert and the merge can send it, and the
		' object knows its ID before the row exists.
		Me.m_gLogSalesID = Guid.NewGuid()

		' Marking the record new makes Save choose the INSERT branch even though no setter has run
		' yet.
		Me.m_blnIsNew = True

	End Sub

	''' <summary>
	''' Expects the columns in the order CreateSelect lists them, from ordinal 0 for LogSalesID to
	''' 28 for SmsOrderID. Non-nullable fields are cast directly, so a DBNull there throws an
	''' InvalidCastException. A loaded record is neither new nor dirty.
	''' </summary>
	Protected Sub New(ByVal drReader As SqlDataReader)

		' drReader(n) returns Object, and the assignment converts it implicitly to the field type.
		' This relies on the column's SQL type giving the matching .NET type, e.g. TINYINT giving
		' Byte for column 2.
		Me.m_gLogSalesID = drReader(0)

		Me.m_dLogSalesTimestamp = drReader(1)

		Me.m_bytLogSalesStatus = drReader(2)

		Me.m_lngfldSaleID = drReader(3)

		Me.m_dfldSaleDateTime = drReader(4)

		' Nullable columns are checked with IsDBNull first, so a NULL becomes Nothing rather than
		' a cast failure.
		Me.m_shtfldOperatorCode = If(Not drReader.IsDBNull(5), New Nullable(Of Short)(drReader(5)), Nothing)

		Me.m_lngfldCustomerID = drReader(6)

		Me.m_decfldSaleMoneyReceived = drReader(7)

		Me.m_lngfldDiscountResonID = If(Not drReader.IsDBNull(8), New Nullable(Of Long)(drReader(8)), Nothing)

		Me.m_lngfldDiscountTypeID = If(Not drReader.IsDBNull(9), New Nullable(Of Long)(drReader(9)), Nothing)

		Me.m_decfldSaleDiscount = If(Not drReader.IsDBNull(10), New Nullable(Of Decimal)(drReader(10)), Nothing)

		' For strings, NULL becomes Nothing, not an empty string.
		Me.m_strfldSaleInvoiceNumber = If(drReader.IsDBNull(11), Nothing, drReader(11))

		Me.m_decfldSaleMarkDown = If(Not drReader.IsDBNull(12), New Nullable(Of Decimal)(drReader(12)), Nothing)

		Me.m_strfldSaleComputerName = If(drReader.IsDBNull(13), Nothing, drReader(13))

		Me.m_lngfldSalesShiftID = If(Not drReader.IsDBNull(14), New Nullable(Of Long)(drReader(14)), Nothing)

		Me.m_decfldSaleGrandTotalEx = If(Not drReader.IsDBNull(15), New Nullable(Of Decimal)(drReader(15)), Nothing)

		Me.m_strfldSaleHoldComment = If(drReader.IsDBNull(16), Nothing, drReader(16))

		Me.m_blnfldSaledHold = If(Not drReader.IsDBNull(17), New Nullable(Of Boolean)(drReader(17)), Nothing)

		Me.m_strfldSalePostcode = If(drReader.IsDBNull(18), Nothing, drReader(18))

		Me.m_blnfldSaleComplete = If(Not drReader.IsDBNull(19), New Nullable(Of Boolean)(drReader(19)), Nothing)

		Me.m_strfldSaleInTender = If(drReader.IsDBNull(20), Nothing, drReader(20))

		Me.m_decfldSaleTaxTotal = If(Not drReader.IsDBNull(21), New Nullable(Of Decimal)(drReader(21)), Nothing)

		Me.m_blnfldSaleExported = If(Not drReader.IsDBNull(22), New Nullable(Of Boolean)(drReader(22)), Nothing)

		Me.m_strSaleNotes = If(drReader.IsDBNull(23), Nothing, drReader(23))

		Me.m_dSaleInTenderTimestampUtc = If(Not drReader.IsDBNull(24), New Nullable(Of Date)(drReader(24)), Nothing)

		Me.m_gTableID = If(Not drReader.IsDBNull(25), New Nullable(Of Guid)(drReader(25)), Nothing)

		Me.m_gLoyaltyCardID = If(Not drReader.IsDBNull(26), New Nullable(Of Guid)(drReader(26)), Nothing)

		Me.m_strLastExportError = If(drReader.IsDBNull(27), Nothing, drReader(27))

		Me.m_intSmsOrderID = If(Not drReader.IsDBNull(28), New Nullable(Of Integer)(drReader(28)), Nothing)

	End Sub

#Region "Optimized Reader Constructor"

	''' <summary>
	''' Reads only the columns Ordinals found; a field whose column is missing (-1) keeps its
	''' default value. Non-nullable fields still throw on DBNull. The record is not marked new, so
	''' Save updates it instead of inserting it.
	''' </summary>
	Public Sub New(ByVal drReader As SqlClient.SqlDataReader, ByVal oOrdinals As Ordinals)
		' Each field is guarded by its own ordinal. A result set with only LogSalesID and
		' fldSaleID fills those two fields and leaves the other 27 at their defaults. Once such a
		' record is dirty, Save writes all 29 columns, defaults included.
		If oOrdinals.FieldLogSalesID > -1 Then Me.m_gLogSalesID = drReader(oOrdinals.FieldLogSalesID)

		If oOrdinals.FieldLogSalesTimestamp > -1 Then Me.m_dLogSalesTimestamp = drReader(oOrdinals.FieldLogSalesTimestamp)

		If oOrdinals.FieldLogSalesStatus > -1 Then Me.m_bytLogSalesStatus = drReader(oOrdinals.FieldLogSalesStatus)

		If oOrdinals.FieldfldSaleID > -1 Then Me.m_lngfldSaleID = drReader(oOrdinals.FieldfldSaleID)

		If oOrdinals.FieldfldSaleDateTime > -1 Then Me.m_dfldSaleDateTime = drReader(oOrdinals.FieldfldSaleDateTime)

		If oOrdinals.FieldfldOperatorCode > -1 Then Me.m_shtfldOperatorCode = If(Not drReader.IsDBNull(oOrdinals.FieldfldOperatorCode), New Nullable(Of Short)(drReader(oOrdinals.FieldfldOperatorCode)), Nothing)

		If oOrdinals.FieldfldCustomerID > -1 Then Me.m_lngfldCustomerID = drReader(oOrdinals.FieldfldCustomerID)

		If oOrdinals.FieldfldSaleMoneyReceived > -1 Then Me.m_decfldSaleMoneyReceived = drReader(oOrdinals.FieldfldSaleMoneyReceived)

		If oOrdinals.FieldfldDiscountResonID > -1 Then Me.m_lngfldDiscountResonID = If(Not drReader.IsDBNull(oOrdinals.FieldfldDiscountResonID), New Nullable(Of Long)(drReader(oOrdinals.FieldfldDiscountResonID)), Nothing)

		If oOrdinals.FieldfldDiscountTypeID > -1 Then Me.m_lngfldDiscountTypeID = If(Not drReader.IsDBNull(oOrdinals.FieldfldDiscountTypeID), New Nullable(Of Long)(drReader(oOrdinals.FieldfldDiscountTypeID)), Nothing)

		If oOrdinals.FieldfldSaleDiscount > -1 Then Me.m_decfldSaleDiscount = If(Not drReader.IsDBNull(oOrdinals.FieldfldSaleDiscount), New Nullable(Of Decimal)(drReader(oOrdinals.FieldfldSaleDiscount)), Nothing)

		If oOrdinals.FieldfldSaleInvoiceNumber > -1 Then Me.m_strfldSaleInvoiceNumber = If(drReader.IsDBNull(oOrdinals.FieldfldSaleInvoiceNumber), Nothing, drReader(oOrdinals.FieldfldSaleInvoiceNumber))

		If oOrdinals.FieldfldSaleMarkDown > -1 Then Me.m_decfldSaleMarkDown = If(Not drReader.IsDBNull(oOrdinals.FieldfldSaleMarkDown), New Nullable(Of Decimal)(drReader(oOrdinals.FieldfldSaleMarkDown)), Nothing)

		If oOrdinals.FieldfldSaleComputerName > -1 Then Me.m_strfldSaleComputerName = If(drReader.IsDBNull(oOrdinals.FieldfldSaleComputerName), Nothing, drReader(oOrdinals.FieldfldSaleComputerName))

		If oOrdinals.FieldfldSalesShiftID > -1 Then Me.m_lngfldSalesShiftID = If(Not drReader.IsDBNull(oOrdinals.FieldfldSalesShiftID), New Nullable(Of Long)(drReader(oOrdinals.FieldfldSalesShiftID)), Nothing)

		If oOrdinals.FieldfldSaleGrandTotalEx > -1 Then Me.m_decfldSaleGrandTotalEx = If(Not drReader.IsDBNull(oOrdinals.FieldfldSaleGrandTotalEx), New Nullable(Of Decimal)(drReader(oOrdinals.FieldfldSaleGrandTotalEx)), Nothing)

		If oOrdinals.FieldfldSaleHoldComment > -1 Then Me.m_strfldSaleHoldComment = If(drReader.IsDBNull(oOrdinals.FieldfldSaleHoldComment), Nothing, drReader(oOrdinals.FieldfldSaleHoldComment))

		If oOrdinals.FieldfldSaledHold > -1 Then Me.m_blnfldSaledHold = If(Not drReader.IsDBNull(oOrdinals.FieldfldSaledHold), New Nullable(Of Boolean)(drReader(oOrdinals.FieldfldSaledHold)), Nothing)

		If oOrdinals.FieldfldSalePostcode > -1 Then Me.m_strfldSalePostcode = If(drReader.IsDBNull(oOrdinals.FieldfldSalePostcode), Nothing, drReader(oOrdinals.FieldfldSalePostcode))

		If oOrdinals.FieldfldSaleComplete > -1 Then Me.m_blnfldSaleComplete = If(Not drReader.IsDBNull(oOrdinals.FieldfldSaleComplete), New Nullable(Of Boolean)(drReader(oOrdinals.FieldfldSaleComplete)), Nothing)

		If oOrdinals.FieldfldSaleInTender > -1 Then Me.m_strfldSaleInTender = If(drReader.IsDBNull(oOrdinals.FieldfldSaleInTender), Nothing, drReader(oOrdinals.FieldfldSaleInTender))

		If oOrdinals.FieldfldSaleTaxTotal > -1 Then Me.m_decfldSaleTaxTotal = If(Not drReader.IsDBNull(oOrdinals.FieldfldSaleTaxTotal), New Nullable(Of Decimal)(drReader(oOrdinals.FieldfldSaleTaxTotal)), Nothing)

		If oOrdinals.FieldfldSaleExported > -1 Then Me.m_blnfldSaleExported = If(Not drReader.IsDBNull(oOrdinals.FieldfldSaleExported), New Nullable(Of Boolean)(drReader(oOrdinals.FieldfldSaleExported)), Nothing)

		If oOrdinals.FieldSaleNotes > -1 Then Me.m_strSaleNotes = If(drReader.IsDBNull(oOrdinals.FieldSaleNotes), Nothing, drReader(oOrdinals.FieldSaleNotes))

		If oOrdinals.FieldSaleInTenderTimestampUtc > -1 Then Me.m_dSaleInTenderTimestampUtc = If(Not drReader.IsDBNull(oOrdinals.FieldSaleInTenderTimestampUtc), New Nullable(Of Date)(drReader(oOrdinals.FieldSaleInTenderTimestampUtc)), Nothing)

		If oOrdinals.FieldTableID > -1 Then Me.m_gTableID = If(Not drReader.IsDBNull(oOrdinals.FieldTableID), New Nullable(Of Guid)(drReader(oOrdinals.FieldTableID)), Nothing)

		If oOrdinals.FieldLoyaltyCardID > -1 Then Me.m_gLoyaltyCardID = If(Not drReader.IsDBNull(oOrdinals.FieldLoyaltyCardID), New Nullable(Of Guid)(drReader(oOrdinals.FieldLoyaltyCardID)), Nothing)

		If oOrdinals.FieldLastExportError > -1 Then Me.m_strLastExportError = If(drReader.IsDBNull(oOrdinals.FieldLastExportError), Nothing, drReader(oOrdinals.FieldLastExportError))

		If oOrdinals.FieldSmsOrderID > -1 Then Me.m_intSmsOrderID = If(Not drReader.IsDBNull(oOrdinals.FieldSmsOrderID), New Nullable(Of Integer)(drReader(oOrdinals.FieldSmsOrderID)), Nothing)

	End Sub

	''' <summary>
	''' Parameter positions must follow the Add order in CreateInsert. A Nothing nullable or string
	''' is sent as DBNull.
	''' </summary>
	Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)

		' Parameters are addressed by index, so the order in which CreateInsert adds them is what
		' ties each value to its column. If(nullable, DBNull.Value) is needed because a parameter
		' whose Value is Nothing counts as not supplied, while DBNull sends NULL.
		scCommand.Parameters(0).Value = Me.m_gLogSalesID
		scCommand.Parameters(1).Value = Me.m_dLogSalesTimestamp
		scCommand.Parameters(2).Value = Me.m_bytLogSalesStatus
		scCommand.Parameters(3).Value = Me.m_lngfldSaleID
		scCommand.Parameters(4).Value = Me.m_dfldSaleDateTime
		scCommand.Parameters(5).Value = If(Me.m_shtfldOperatorCode, DBNull.Value)
		scCommand.Parameters(6).Value = Me.m_lngfldCustomerID
		scCommand.Parameters(7).Value = Me.m_decfldSaleMoneyReceived
		scCommand.Parameters(8).Value = If(Me.m_lngfldDiscountResonID, DBNull.Value)
		scCommand.Parameters(9).Value = If(Me.m_lngfldDiscountTypeID, DBNull.Value)
		scCommand.Parameters(10).Value = If(Me.m_decfldSaleDiscount, DBNull.Value)
		scCommand.Parameters(11).Value = If(Me.m_strfldSaleInvoiceNumber, DBNull.Value)
		scCommand.Parameters(12).Value = If(Me.m_decfldSaleMarkDown, DBNull.Value)
		scCommand.Parameters(13).Value = If(Me.m_strfldSaleComputerName, DBNull.Value)
		scCommand.Parameters(14).Value = If(Me.m_lngfldSalesShiftID, DBNull.Value)
		scCommand.Parameters(15).Value = If(Me.m_decfldSaleGrandTotalEx, DBNull.Value)
		scCommand.Parameters(16).Value = If(Me.m_strfldSaleHoldComment, DBNull.Value)
		scCommand.Parameters(17).Value = If(Me.m_blnfldSaledHold, DBNull.Value)
		scCommand.Parameters(18).Value = If(Me.m_strfldSalePostcode, DBNull.Value)
		scCommand.Parameters(19).Value = If(Me.m_blnfldSaleComplete, DBNull.Value)
		scCommand.Parameters(20).Value = If(Me.m_strfldSaleInTender, DBNull.Value)
		scCommand.Parameters(21).Value = If(Me.m_decfldSaleTaxTotal, DBNull.Value)
		scCommand.Parameters(22).Value = If(Me.m_blnfldSaleExported, DBNull.Value)
		scCommand.Parameters(23).Value = If(Me.m_strSaleNotes, DBNull.Value)
		scCommand.Parameters(24).Value = If(Me.m_dSaleInTenderTimestampUtc, DBNull.Value)
		scCommand.Parameters(25).Value = If(Me.m_gTableID, DBNull.Value)
		scCommand.Parameters(26).Value = If(Me.m_gLoyaltyCardID, DBNull.Value)
		scCommand.Parameters(27).Value = If(Me.m_strLastExportError, DBNull.Value)
		scCommand.Parameters(28).Value = If(Me.m_intSmsOrderID, DBNull.Value)

	End Sub

	Protected Sub SetParamsUpdate(ByVal scCommand As SqlCommand)

		' Index 0 is @LogSalesID. CreateUpdate adds it first, although the SQL uses it only in the
		' WHERE clause. Parameters bind by name in the SQL, so only the Add order matters for
		' these indexes.
		scCommand.Parameters(0).Value = Me.m_gLogSalesID
		scCommand.Parameters(1).Value = Me.m_dLogSalesTimestamp
		scCommand.Parameters(2).Value = Me.m_bytLogSalesStatus
		scCommand.Parameters(3).Value = Me.m_lngfldSaleID
		scCommand.Parameters(4).Value = Me.m_dfldSaleDateTime
		scCommand.Parameters(5).Value = If(Me.m_shtfldOperatorCode, DBNull.Value)
		scCommand.Parameters(6).Value = Me.m_lngfldCustomerID
		scCommand.Parameters(7).Value = Me.m_decfldSaleMoneyReceived
		scCommand.Parameters(8).Value = If(Me.m_lngfldDiscountResonID, DBNull.Value)
		scCommand.Parameters(9).Value = If(Me.m_lngfldDiscountTypeID, DBNull.Value)
		scCommand.Parameters(10).Value = If(Me.m_decfldSaleDiscount, DBNull.Value)
		scCommand.Parameters(11).Value = If(Me.m_strfldSaleInvoiceNumber, DBNull.Value)
		scCommand.Parameters(12).Value = If(Me.m_decfldSaleMarkDown, DBNull.Value)
		scCommand.Parameters(13).Value = If(Me.m_strfldSaleComputerName, DBNull.Value)
		scCommand.Parameters(14).Value = If(Me.m_lngfldSalesShiftID, DBNull.Value)
		scCommand.Parameters(15).Value = If(Me.m_decfldSaleGrandTotalEx, DBNull.Value)
		scCommand.Parameters(16).Value = If(Me.m_strfldSaleHoldComment, DBNull.Value)
		scCommand.Parameters(17).Value = If(Me.m_blnfldSaledHold, DBNull.Value)
		scCommand.Parameters(18).Value = If(Me.m_strfldSalePostcode, DBNull.Value)
		scCommand.Parameters(19).Value = If(Me.m_blnfldSaleComplete, DBNull.Value)
		scCommand.Parameters(20).Value = If(Me.m_strfldSaleInTender, DBNull.Value)
		scCommand.Parameters(21).Value = If(Me.m_decfldSaleTaxTotal, DBNull.Value)
		scCommand.Parameters(22).Value = If(Me.m_blnfldSaleExported, DBNull.Value)
		scCommand.Parameters(23).Value = If(Me.m_strSaleNotes, DBNull.Value)
		scCommand.Parameters(24).Value = If(Me.m_dSaleInTenderTimestampUtc, DBNull.Value)
		scCommand.Parameters(25).Value = If(Me.m_gTableID, DBNull.Value)
		scCommand.Parameters(26).Value = If(Me.m_gLoyaltyCardID, DBNull.Value)
		scCommand.Parameters(27).Value = If(Me.m_strLastExportError, DBNull.Value)
		scCommand.Parameters(28).Value = If(Me.m_intSmsOrderID, DBNull.Value)

	End Sub

	Protected Sub SetParamsDelete(ByVal scCommand As SqlCommand)

		' Only the key is needed, because CreateDelete adds the single @LogSalesID parameter.
		scCommand.Parameters(0).Value = Me.m_gLogSalesID

	End Sub

	''' <summary>
	''' Indexes 0 to 28 follow the column order of CreateBulkMergeTable. Index 29 is the
	''' __MODIFIED__ flag, taken from the dirty flag, and it decides whether a matched row is
	''' updated. That column is NOT NULL in #Source, so it must always be set.
	''' </summary>
	Protected Sub SetRowMerge(ByVal drRow As DataRow)

		' Values are written by column index. Reordering the columns in CreateBulkMergeTable
		' without changing these indexes would put values in the wrong columns or fail on type.
		drRow(0) = Me.m_gLogSalesID
		drRow(1) = Me.m_dLogSalesTimestamp
		drRow(2) = Me.m_bytLogSalesStatus
		drRow(3) = Me.m_lngfldSaleID
		drRow(4) = Me.m_dfldSaleDateTime
		' A DataRow column accepts DBNull.Value, which the bulk copy sends as NULL into #Source.
		drRow(5) = If(Me.m_shtfldOperatorCode, DBNull.Value)
		drRow(6) = Me.m_lngfldCustomerID
		drRow(7) = Me.m_decfldSaleMoneyReceived
		drRow(8) = If(Me.m_lngfldDiscountResonID, DBNull.Value)
		drRow(9) = If(Me.m_lngfldDiscountTypeID, DBNull.Value)
		drRow(10) = If(Me.m_decfldSaleDiscount, DBNull.Value)
		drRow(11) = If(Me.m_strfldSaleInvoiceNumber, DBNull.Value)
		drRow(12) = If(Me.m_decfldSaleMarkDown, DBNull.Value)
		drRow(13) = If(Me.m_strfldSaleComputerName, DBNull.Value)
		drRow(14) = If(Me.m_lngfldSalesShiftID, DBNull.Value)
		drRow(15) = If(Me.m_decfldSaleGrandTotalEx, DBNull.Value)
		drRow(16) = If(Me.m_strfldSaleHoldComment, DBNull.Value)
		drRow(17) = If(Me.m_blnfldSaledHold, DBNull.Value)
		drRow(18) = If(Me.m_strfldSalePostcode, DBNull.Value)
		drRow(19) = If(Me.m_blnfldSaleComplete, DBNull.Value)
		drRow(20) = If(Me.m_strfldSaleInTender, DBNull.Value)
		drRow(21) = If(Me.m_decfldSaleTaxTotal, DBNull.Value)
		drRow(22) = If(Me.m_blnfldSaleExported, DBNull.Value)
		drRow(23) = If(Me.m_strSaleNotes, DBNull.Value)
		drRow(24) = If(Me.m_dSaleInTenderTimestampUtc, DBNull.Value)
		drRow(25) = If(Me.m_gTableID, DBNull.Value)
		drRow(26) = If(Me.m_gLoyaltyCardID, DBNull.Value)
		drRow(27) = If(Me.m_strLastExportError, DBNull.Value)
		drRow(28) = If(Me.m_intSmsOrderID, DBNull.Value)
		drRow(29) = Me.m_blnIsDirty

	End Sub

	Protected Sub SetRowDelete(ByVal drRow As DataRow)

		' The delete table has only this key column, at index 0.
		drRow(0) = Me.m_gLogSalesID

	End Sub

	''' <summary>
	''' Column positions for the ordinal-based reader constructor. They are computed once per result
	''' set and can be passed for every row of that reader, so names are not looked up row by row.
	''' </summary>
	Public NotInheritable Class Ordinals

		Public FieldLogSalesID As Integer

		Public FieldLogSalesTimestamp As Integer

		Public FieldLogSalesStatus As Integer

		Public FieldfldSaleID As Integer

		Public FieldfldSaleDateTime As Integer

		Public FieldfldOperatorCode As Integer

		Public FieldfldCustomerID As Integer

		Public FieldfldSaleMoneyReceived As Integer

		Public FieldfldDiscountResonID As Integer

		Public FieldfldDiscountTypeID As Integer

		Public FieldfldSaleDiscount As Integer

		Public FieldfldSaleInvoiceNumber As Integer

		Public FieldfldSaleMarkDown As Integer

		Public FieldfldSaleComputerName As Integer

		Public FieldfldSalesShiftID As Integer

		Public FieldfldSaleGrandTotalEx As Integer

		Public FieldfldSaleHoldComment As Integer

		Public FieldfldSaledHold As Integer

		Public FieldfldSalePostcode As Integer

		Public FieldfldSaleComplete As Integer

		Public FieldfldSaleInTender As Integer

		Public FieldfldSaleTaxTotal As Integer

		Public FieldfldSaleExported As Integer

		Public FieldSaleNotes As Integer

		Public FieldSaleInTenderTimestampUtc As Integer

		Public FieldTableID As Integer

		Public FieldLoyaltyCardID As Integer

		Public FieldLastExportError As Integer

		Public FieldSmsOrderID As Integer

		''' <summary>
		''' Maps each column name to its position in the reader, with -1 when the name is missing.
		''' strFieldPrefix is prepended to every name for result sets whose columns carry a prefix;
		''' Nothing means no prefix. Lookup is case-sensitive, and with duplicate names the first
		''' position wins.
		''' </summary>
		Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
			' Names are collected in reader order, so each IndexOf result below is the column's
			' position, or -1 when the name is absent.
			Dim lstOrdinals As New List(Of String)
			For intIndex As Integer = 0 To drReader.FieldCount - 1
				lstOrdinals.Add(drReader.GetName(intIndex))
			Next

			' With the prefix "x_", this looks up "x_LogSalesID". A column named just LogSalesID
			' would then be treated as missing.
			Me.FieldLogSalesID = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "LogSalesID"))

			Me.FieldLogSalesTimestamp = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "LogSalesTimestamp"))

			Me.FieldLogSalesStatus = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "LogSalesStatus"))

			Me.FieldfldSaleID = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleID"))

			Me.FieldfldSaleDateTime = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleDateTime"))

			Me.FieldfldOperatorCode = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldOperatorCode"))

			Me.FieldfldCustomerID = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldCustomerID"))

			Me.FieldfldSaleMoneyReceived = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleMoneyReceived"))

			Me.FieldfldDiscountResonID = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldDiscountResonID"))

			Me.FieldfldDiscountTypeID = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldDiscountTypeID"))

			Me.FieldfldSaleDiscount = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleDiscount"))

			Me.FieldfldSaleInvoiceNumber = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleInvoiceNumber"))

			Me.FieldfldSaleMarkDown = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleMarkDown"))

			Me.FieldfldSaleComputerName = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleComputerName"))

			Me.FieldfldSalesShiftID = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldSalesShiftID"))

			Me.FieldfldSaleGrandTotalEx = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleGrandTotalEx"))

			Me.FieldfldSaleHoldComment = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleHoldComment"))

			Me.FieldfldSaledHold = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaledHold"))

			Me.FieldfldSalePostcode = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldSalePostcode"))

			Me.FieldfldSaleComplete = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleComplete"))

			Me.FieldfldSaleInTender = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleInTender"))

			Me.FieldfldSaleTaxTotal = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleTaxTotal"))

			Me.FieldfldSaleExported = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "fldSaleExported"))

			Me.FieldSaleNotes = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "SaleNotes"))

			Me.FieldSaleInTenderTimestampUtc = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "SaleInTenderTimestampUtc"))

			Me.FieldTableID = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "TableID"))

			Me.FieldLoyaltyCardID = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "LoyaltyCardID"))

			Me.FieldLastExportError = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "LastExportError"))

			Me.FieldSmsOrderID = lstOrdinals.IndexOf((If(strFieldPrefix, String.Empty) & "SmsOrderID"))

		End Sub

	End Class

	''' <summary>
	''' Total is always the sum of the three counts, e.g. 3 inserted, 2 updated and 1 deleted give
	''' Total 6.
	''' </summary>
	Public Structure Changes

		Public Total As Integer

		Public Inserted As Integer

		Public Updated As Integer

		Public Deleted As Integer

		Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)

			Me.Total = intInserted + intUpdated + intDeleted

			Me.Inserted = intInserted

			Me.Updated = intUpdated

			Me.Deleted = intDeleted

		End Sub

	End Structure

	''' <summary>
	''' COUNT(*) comes back as an Object and is converted to Integer on return.
	''' </summary>
	Public Shared Function GetCount(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer

		' No conditions and no parameters are passed, so the count covers every row of LogSales.
		Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return LoadFromScalar(scCommand)
		End Using

	End Function

	''' <summary>
	''' There is no WHERE and no ORDER BY, so every row comes back in whatever order the server
	''' returns it. An empty table gives an empty list, not Nothing.
	''' </summary>
	Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsLogSale)

		Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return LoadFromCommandList(scCommand)
		End Using

	End Function

	''' <summary>
	''' Returns Nothing when no row has this ID.
	''' </summary>
	Public Shared Function LoadByID(ByVal gLogSalesID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsLogSale

		' The key is passed as a UniqueIdentifier parameter rather than placed in the SQL text.
		Using scCommand As SqlCommand = CreateSelect({"[LogSalesID] = @LogSalesID"}, {CreateParam("@LogSalesID", SqlDbType.UniqueIdentifier, gLogSalesID)}, Nothing, scConnection, stTransaction)
			Return LoadFromCommand(scCommand)
		End Using

	End Function

	''' <summary>
	''' A new record is inserted even when clean, and an existing record is updated only when dirty;
	''' otherwise nothing is sent. The flags change only after ExecuteNonQuery returns, so a failed
	''' call leaves them as they were.
	''' </summary>
	Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)

		' New takes priority, so a record that is both new and dirty is inserted, not updated.
		If Me.m_blnIsNew Then
			Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(scCommand)
				scCommand.ExecuteNonQuery()
				Me.m_blnIsNew = False
				Me.m_blnIsDirty = False
			End Using
		ElseIf Me.m_blnIsDirty Then
			Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
				SetParamsUpdate(scCommand)
				' The affected-row count is not checked. An update that matches no row, e.g.
				' because the row was removed elsewhere, still clears the flags.
				scCommand.ExecuteNonQuery()
				Me.m_blnIsNew = False
				Me.m_blnIsDirty = False
			End Using
		End If

	End Sub

	''' <summary>
	''' A record still marked new has no row yet, so nothing is sent.
	''' </summary>
	Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)

		' After a successful delete the flags are left as they were, so the object still counts as
		' existing. If it is made dirty and saved again, Save runs an UPDATE that matches no row.
		If Not Me.m_blnIsNew Then
			Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)
				scCommand.ExecuteNonQuery()
			End Using
		End If

	End Sub

	Public Shared Function Save(ByVal lstRecords As List(Of DbPcsLogSale), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes

		' Filled in input order and then copied to an array for BulkMerge, so the upload keeps the
		' caller's order.
		Dim lstUpdates As New LinkedList(Of DbPcsLogSale)
		For Each tRecord As DbPcsLogSale In lstRecords
			If tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty Then lstUpdates.AddLast(tRecord)
		Next

		' Only new or dirty records are sent, and delete is off, so LogSales rows not in the list
		' are left alone. With nothing to save, the temp table is still created and the merge runs
		' on zero rows, giving all counts as 0.
		Return BulkMerge(lstUpdates.ToArray(), True, True, False, scConnection, stTransaction)

	End Function

	Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsLogSale), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes

		' Sync uploads every record and turns on the delete branch with no partition fields. Every
		' LogSales row whose LogSalesID is not in lstRecords is therefore deleted, and an empty
		' list empties the table. Clean records are still uploaded but are only matched, not
		' updated.
		Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)

	End Function

	''' <summary>
	''' Every record is sent whatever its flags. A new record that was never inserted simply matches
	''' no row and adds nothing to the count.
	''' </summary>
	Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsLogSale), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer

		Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)

	End Function

	''' <summary>
	''' All steps share the single #Source table and must run in this order on one connection:
	''' create, upload, merge, drop.
	''' </summary>
	Protected Shared Function BulkMerge(ByVal atRecords() As DbPcsLogSale, ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes

		Dim toResult As Changes
		Dim exError As Exception = Nothing

		' Created before the Try, so if creation fails the exception leaves at once and no drop is
		' tried on a table that does not exist.
		CreateMergeSourceTempTable(scConnection, stTransaction)
		Try
			UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)
			' Passing Nothing for the partition fields keys the merge on LogSalesID alone. With
			' blnDelete set, the delete branch then has no filter and covers the whole table.
			Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				toResult = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
			End Using
		Catch exChange As Exception
			' The exception is held rather than rethrown at once, so the Finally block can first
			' decide whether to drop #Source.
			exError = exChange
		Finally
			' With a transaction, a failed step can leave the transaction unusable, and a further
			' DROP on it can throw and replace the original error, so the drop is skipped then.
			' The #Source table created inside the transaction is removed if the caller rolls
			' back. If the caller does not roll back, the table stays on the connection, and the
			' next CREATE TABLE [#Source] there fails.
			If exError Is Nothing OrElse stTransaction Is Nothing Then
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try
		If exError IsNot Nothing Then Throw exError

		' Flags are cleared only after the whole merge succeeded. On any failure every record
		' keeps its new and dirty state, so a retry sends the same rows again. Records that were
		' uploaded but only matched are also marked clean here.
		For Each toRecord As DbPcsLogSale In atRecords
			' Every uploaded record is reset here, including ones the merge only matched, so after
			' this call each record counts as saved.
			toRecord.m_blnIsNew = False
			toRecord.m_blnIsDirty = False
		Next

		Return toResult

	End Function

	''' <summary>
	''' Uploads only the IDs and deletes the matching LogSales rows. Returns the number of rows
	''' removed: IDs with no row add nothing, and a duplicated ID removes its row once. The records
	''' keep their new and dirty flags.
	''' </summary>
	Protected Shared Function BulkDelete(ByVal atRecords() As DbPcsLogSale, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Integer

		Dim intRecords As Integer
		Dim drbRecord As DataRow
		Dim exError As Exception = Nothing

		' Creates the one-column #Source. The create runs outside the Try for the same reason as
		' in BulkMerge.
		CreateDeleteSourceTempTable(scConnection, stTransaction)
		Try
			Using dtbRecords As DataTable = CreateBulkDeleteTable()
				For Each tRecord As DbPcsLogSale In atRecords
					drbRecord = dtbRecords.NewRow()
					' SetRowDelete writes only the key, so the other fields play no part in which
					' rows are deleted.
					tRecord.SetRowDelete(drbRecord)
					dtbRecords.Rows.Add(drbRecord)
				Next
				' Passing stTransaction keeps the bulk copy inside the caller's transaction, as
				' the upload in UploadMergeRecordsToTemp does.
				Using scbCopier As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
					scbCopier.DestinationTableName = "#Source"
					For Each dtcColumn As DataColumn In dtbRecords.Columns
						scbCopier.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dtcColumn.ColumnName, dtcColumn.ColumnName))
					Next
					scbCopier.WriteToServer(dtbRecords)
				End Using
			End Using
			Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
				' ExecuteNonQuery returns the number of LogSales rows removed by the joined
				' DELETE, and that number becomes the method's result.
				intRecords = scDelete.ExecuteNonQuery()
			End Using
		Catch exChange As Exception
			exError = exChange
		Finally
			If exError Is Nothing OrElse stTransaction Is Nothing Then
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try
		If exError IsNot Nothing Then Throw exError

		Return intRecords

	End Function

	''' <summary>
	''' Counts one OUTPUT row per affected target row. Total is therefore the number of rows changed
	''' in LogSales, not the number of records passed in.
	''' </summary>
	Protected Shared Function ProcessMerge(ByVal atRecords() As DbPcsLogSale, ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes

		Dim intInserted As Integer
		Dim intUpdated As Integer
		Dim intDeleted As Integer
		Dim strResult As String

		' The batch declares @Output, runs the MERGE into it and ends with SELECT * FROM @Output.
		' The only result set this reader sees is that SELECT: column 0 is the action and column 1
		' the record index.
		Using drResults As SqlDataReader = scMerge.ExecuteReader()
			Try
				Do While drResults.Read()
					' $action yields INSERT, UPDATE or DELETE, and lower-casing makes the
					' comparison case-insensitive. Only the action column is read; the record
					' index plays no part in the counts.
					strResult = CStr(drResults(0)).ToLower()
					' For example, output rows INSERT, INSERT and UPDATE give Changes(2, 1, 0)
					' with Total 3. Any other action text would be read but not counted.
					If strResult = "insert" Then
						intInserted += 1
					ElseIf strResult = "update" Then
						intUpdated += 1
					ElseIf strResult = "delete" Then
						intDeleted += 1
					End If
				Loop
			Finally
				drResults.Close()
			End Try
		End Using

		Return New Changes(intInserted, intUpdated, intDeleted)

	End Function

	Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords() As DbPcsLogSale, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

		Dim drbRecord As DataRow

		' One DataRow per record, built in array order, with the __MODIFIED__ flag taken from each
		' record's dirty state.
		Using dtbRecords As DataTable = CreateBulkMergeTable()
			For Each tRecord As DbPcsLogSale In atRecords
				drbRecord = dtbRecords.NewRow()
				tRecord.SetRowMerge(drbRecord)
				dtbRecords.Rows.Add(drbRecord)
			Next
			' The transaction must be passed when one is open on the connection, or the bulk copy
			' cannot run on it.
			Using scbCopier As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
				scbCopier.DestinationTableName = "#Source"
				' Mapping by name is needed because #Source has the extra IDENTITY column
				' __RecordIndex__ before __MODIFIED__. Mapped by position, the flag would land in
				' __RecordIndex__, and the NOT NULL __MODIFIED__ column would get nothing.
				For Each dtcColumn As DataColumn In dtbRecords.Columns
					scbCopier.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dtcColumn.ColumnName, dtcColumn.ColumnName))
				Next
				' All rows are sent in one call. An empty array sends no rows and leaves #Source
				' empty, so the merge that follows matches nothing by source.
				scbCopier.WriteToServer(dtbRecords)
			End Using
		End Using

	End Sub

	''' <summary>
	''' This is a local temp table tied to this connection. Both bulk paths use the name #Source, so
	''' only one bulk operation can run on a connection at a time.
	''' </summary>
	Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

		' __RecordIndex__ numbers rows from 0 as the bulk copy inserts them. The column names here
		' must equal the DataTable column names in CreateBulkMergeTable, because the bulk copy
		' maps by name.
		Dim strQuery As String = "CREATE TABLE [#Source] ([LogSalesID] UNIQUEIDENTIFIER, [LogSalesTimestamp] DATETIME2(7), [LogSalesStatus] TINYINT, [fldSaleID] BIGINT, [fldSaleDateTime] DATETIME, [fldOperatorCode] SMALLINT, [fldCustomerID] BIGINT, [fldSaleMoneyReceived] MONEY, [fldDiscountResonID] BIGINT, [fldDiscountTypeID] BIGINT, [fldSaleDiscount] MONEY, [fldSaleInvoiceNumber] VARCHAR(MAX), [fldSaleMarkDown] MONEY, [fldSaleComputerName] VARCHAR(MAX), [fldSalesShiftID] BIGINT, [fldSaleGrandTotalEx] MONEY, [fldSaleHoldComment] VARCHAR(MAX), [fldSaledHold] BIT, [fldSalePostcode] VARCHAR(MAX), [fldSaleComplete] BIT, [fldSaleInTender] VARCHAR(MAX), [fldSaleTaxTotal] MONEY, [fldSaleExported] BIT, [SaleNotes] VARCHAR(MAX), [SaleInTenderTimestampUtc] DATETIME2(7), [TableID] UNIQUEIDENTIFIER, [LoyaltyCardID] UNIQUEIDENTIFIER, [LastExportError] NVARCHAR(MAX), [SmsOrderID] INT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] BIT NOT NULL)"

		Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using

	End Sub

	''' <summary>
	''' Only the key column is needed for the join in CreateBulkDelete.
	''' </summary>
	Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

		' The single key column is enough, because the delete join compares only LogSalesID.
		Dim strQuery As String = "CREATE TABLE [#Source] ([LogSalesID] UNIQUEIDENTIFIER)"

		Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using

	End Sub

	Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

		' Drops by name on the same connection and transaction. It throws if #Source does not
		' exist there.
		Dim strQuery As String = "DROP TABLE [#Source]"

		Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using

	End Sub

	Protected Shared Function LoadFromScalar(ByVal scCommand As SqlCommand) As Object

		' ExecuteScalar returns the first column of the first row, here the COUNT(*) value, as
		' Object. The caller converts it.
		Return scCommand.ExecuteScalar()

	End Function

	Protected Shared Function LoadFromCommand(ByVal scCommand As SqlCommand) As DbPcsLogSale

		Dim sRecord As DbPcsLogSale = Nothing
		Using drResults As SqlDataReader = scCommand.ExecuteReader()
			Try
				' Reads only the first row; any further rows are ignored.
				If drResults.Read() Then sRecord = New DbPcsLogSale(drResults)
			Finally
				drResults.Close()
			End Try
		End Using

		Return sRecord

	End Function

	''' <summary>
	''' Every row goes through the positional constructor, so the command must select its columns in
	''' CreateSelect's order. A NULL in a non-nullable column throws, and the rows read so far are
	''' not returned.
	''' </summary>
	Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlCommand) As List(Of DbPcsLogSale)

		Dim lstResults As New List(Of DbPcsLogSale)
		Using drResults As SqlDataReader = scCommand.ExecuteReader()
			Try
				Do While drResults.Read()
					lstResults.Add(New DbPcsLogSale(drResults))
				Loop
			Finally
				drResults.Close()
			End Try
		End Using

		Return lstResults

	End Function

	''' <summary>
	''' Same query as GetCount. The Object result is converted to Integer when the awaited scalar
	''' comes back.
	''' </summary>
	Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)

		Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return Await LoadFromScalarAsync(scCommand)
		End Using

	End Function

	''' <summary>
	''' Same as LoadAll, with the reader opened and advanced asynchronously.
	''' </summary>
	Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsLogSale))

		Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return Await LoadFromCommandListAsync(scCommand)
		End Using

	End Function

	''' <summary>
	''' Same as LoadByID. The result is Nothing when no row has the ID.
	''' </summary>
	Public Shared Async Function LoadByIDAsync(ByVal gLogSalesID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsLogSale)

		Using scCommand As SqlCommand = CreateSelect({"[LogSalesID] = @LogSalesID"}, {CreateParam("@LogSalesID", SqlDbType.UniqueIdentifier, gLogSalesID)}, Nothing, scConnection, stTransaction)
			Return Await LoadFromCommandAsync(scCommand)
		End Using

	End Function

	''' <summary>
	''' Same branch order and flag handling as Save. The flags are cleared only after the awaited
	''' execute completes without an exception.
	''' </summary>
	Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task

		If Me.m_blnIsNew Then
			Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(scCommand)
				Await scCommand.ExecuteNonQueryAsync()
				Me.m_blnIsNew = False
				Me.m_blnIsDirty = False
			End Using
		ElseIf Me.m_blnIsDirty Then
			Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
				SetParamsUpdate(scCommand)
				Await scCommand.ExecuteNonQueryAsync()
				Me.m_blnIsNew = False
				Me.m_blnIsDirty = False
			End Using
		End If

	End Function

	''' <summary>
	''' Same rule as Delete: a record still marked new sends nothing, and the flags are not changed.
	''' </summary>
	Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task

		If Not Me.m_blnIsNew Then
			Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)
				Await scCommand.ExecuteNonQueryAsync()
			End Using
		End If

	End Function

	''' <summary>
	''' Same filter as the synchronous Save: only new or dirty records reach the merge, and delete
	''' is off.
	''' </summary>
	Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsLogSale), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)

		Dim lstUpdates As New LinkedList(Of DbPcsLogSale)
		For Each tRecord As DbPcsLogSale In lstRecords
			If tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty Then lstUpdates.AddLast(tRecord)
		Next

		Return Await BulkMergeAsync(lstUpdates.ToArray(), True, True, False, scConnection, stTransaction)

	End Function

	''' <summary>
	''' Like Sync, every record is uploaded with the delete branch on, so LogSales rows whose ID is
	''' not in the list are removed.
	''' </summary>
	Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsLogSale), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)

		Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)

	End Function

	''' <summary>
	''' Async form of the shared Delete. It returns the number of rows removed, not the number of
	''' records passed in.
	''' </summary>
	Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsLogSale), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)

		Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)

	End Function

	''' <summary>
	''' Same steps, failure handling and flag reset as BulkMerge.
	''' </summary>
	Protected Shared Async Function BulkMergeAsync(ByVal atRecords() As DbPcsLogSale, ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)

		Dim toResult As Changes
		Dim exError As Exception = Nothing

		' Awaited before the Try, so a failed create is thrown directly without a drop, as in
		' BulkMerge.
		Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
		Try
			Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)
			Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				toResult = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
			End Using
		Catch exChange As Exception
			exError = exChange
		Finally
			If exError Is Nothing OrElse stTransaction Is Nothing Then
				' Await is not allowed in a Finally block in Visual Basic, so the synchronous drop
				' is used here even on the async path.
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try
		If exError IsNot Nothing Then Throw exError

		For Each toRecord As DbPcsLogSale In atRecords
			toRecord.m_blnIsNew = False
			toRecord.m_blnIsDirty = False
		Next

		Return toResult

	End Function

	''' <summary>
	''' Same steps as BulkDelete, with the create, the bulk copy and the delete awaited. The drop in
	''' Finally stays synchronous.
	''' </summary>
	Protected Shared Async Function BulkDeleteAsync(ByVal atRecords() As DbPcsLogSale, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Integer)

		Dim intRecords As Integer
		Dim drbRecord As DataRow
		Dim exError As Exception = Nothing

		Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
		Try
			Using dtbRecords As DataTable = CreateBulkDeleteTable()
				For Each tRecord As DbPcsLogSale In atRecords
					drbRecord = dtbRecords.NewRow()
					tRecord.SetRowDelete(drbRecord)
					dtbRecords.Rows.Add(drbRecord)
				Next
				Using scbCopier As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
					scbCopier.DestinationTableName = "#Source"
					For Each dtcColumn As DataColumn In dtbRecords.Columns
						scbCopier.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dtcColumn.ColumnName, dtcColumn.ColumnName))
					Next
					Await scbCopier.WriteToServerAsync(dtbRecords)
				End Using
			End Using
			Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
				intRecords = Await scDelete.ExecuteNonQueryAsync()
			End Using
		Catch exChange As Exception
			exError = exChange
		Finally
			If exError Is Nothing OrElse stTransaction Is Nothing Then
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try
		If exError IsNot Nothing Then Throw exError

		Return intRecords

	End Function

	''' <summary>
	''' Same counting as ProcessMerge, with the rows read through ReadAsync.
	''' </summary>
	Protected Shared Async Function ProcessMergeAsync(ByVal atRecords() As DbPcsLogSale, ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)

		Dim intInserted As Integer
		Dim intUpdated As Integer
		Dim intDeleted As Integer
		Dim strResult As String

		Using drResults As SqlDataReader = Await scMerge.ExecuteReaderAsync()
			Try
				Do While Await drResults.ReadAsync()
					strResult = CStr(drResults(0)).ToLower()
					If strResult = "insert" Then
						intInserted += 1
					ElseIf strResult = "update" Then
						intUpdated += 1
					ElseIf strResult = "delete" Then
						intDeleted += 1
					End If
				Loop
			Finally
				drResults.Close()
			End Try
		End Using

		Return New Changes(intInserted, intUpdated, intDeleted)

	End Function

	''' <summary>
	''' Same DataTable and name mapping as UploadMergeRecordsToTemp, with the copy awaited.
	''' </summary>
	Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords() As DbPcsLogSale, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task

		Dim drbRecord As DataRow

		Using dtbRecords As DataTable = CreateBulkMergeTable()
			For Each tRecord As DbPcsLogSale In atRecords
				drbRecord = dtbRecords.NewRow()
				tRecord.SetRowMerge(drbRecord)
				dtbRecords.Rows.Add(drbRecord)
			Next
			Using scbCopier As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
				scbCopier.DestinationTableName = "#Source"
				For Each dtcColumn As DataColumn In dtbRecords.Columns
					scbCopier.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dtcColumn.ColumnName, dtcColumn.ColumnName))
				Next
				Await scbCopier.WriteToServerAsync(dtbRecords)
			End Using
		End Using

	End Function

	''' <summary>
	''' The CREATE text must stay identical to the one in CreateMergeSourceTempTable, since the
	''' upload maps to these columns by name and the merge reads them.
	''' </summary>
	Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task

		Dim strQuery As String = "CREATE TABLE [#Source] ([LogSalesID] UNIQUEIDENTIFIER, [LogSalesTimestamp] DATETIME2(7), [LogSalesStatus] TINYINT, [fldSaleID] BIGINT, [fldSaleDateTime] DATETIME, [fldOperatorCode] SMALLINT, [fldCustomerID] BIGINT, [fldSaleMoneyReceived] MONEY, [fldDiscountResonID] BIGINT, [fldDiscountTypeID] BIGINT, [fldSaleDiscount] MONEY, [fldSaleInvoiceNumber] VARCHAR(MAX), [fldSaleMarkDown] MONEY, [fldSaleComputerName] VARCHAR(MAX), [fldSalesShiftID] BIGINT, [fldSaleGrandTotalEx] MONEY, [fldSaleHoldComment] VARCHAR(MAX), [fldSaledHold] BIT, [fldSalePostcode] VARCHAR(MAX), [fldSaleComplete] BIT, [fldSaleInTender] VARCHAR(MAX), [fldSaleTaxTotal] MONEY, [fldSaleExported] BIT, [SaleNotes] VARCHAR(MAX), [SaleInTenderTimestampUtc] DATETIME2(7), [TableID] UNIQUEIDENTIFIER, [LoyaltyCardID] UNIQUEIDENTIFIER, [LastExportError] NVARCHAR(MAX), [SmsOrderID] INT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] BIT NOT NULL)"

		Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using

	End Function

	''' <summary>
	''' Async form of CreateDeleteSourceTempTable, creating the same one-column #Source.
	''' </summary>
	Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task

		Dim strQuery As String = "CREATE TABLE [#Source] ([LogSalesID] UNIQUEIDENTIFIER)"

		Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using

	End Function

	''' <summary>
	''' Async form of DropSourceTempTable. It throws if #Source is absent on the connection.
	''' </summary>
	Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task

		Dim strQuery As String = "DROP TABLE [#Source]"

		Using scCommand As New SqlCommand(strQuery, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using

	End Function

	''' <summary>
	''' Column names must match the #Source columns, and their order must match the indexes in
	''' SetRowMerge. __RecordIndex__ is left out so the server fills it.
	''' </summary>
	Protected Shared Function CreateBulkMergeTable() As DataTable

		' The DataTable's own name is not used by the bulk copy, which writes to its
		' DestinationTableName of #Source.
		Dim dtbRecords As New DataTable("LogSales")

		With dtbRecords.Columns
			' Each column's type matches the field that SetRowMerge writes into it, so the field
			' values go in as they are. Empty nullable fields go in as DBNull.
			.Add("LogSalesID", GetType(Guid))
			.Add("LogSalesTimestamp", GetType(Date))
			.Add("LogSalesStatus", GetType(Byte))
			.Add("fldSaleID", GetType(Long))
			.Add("fldSaleDateTime", GetType(Date))
			.Add("fldOperatorCode", GetType(Short))
			.Add("fldCustomerID", GetType(Long))
			.Add("fldSaleMoneyReceived", GetType(Decimal))
			.Add("fldDiscountResonID", GetType(Long))
			.Add("fldDiscountTypeID", GetType(Long))
			.Add("fldSaleDiscount", GetType(Decimal))
			.Add("fldSaleInvoiceNumber", GetType(String))
			.Add("fldSaleMarkDown", GetType(Decimal))
			.Add("fldSaleComputerName", GetType(String))
			.Add("fldSalesShiftID", GetType(Long))
			.Add("fldSaleGrandTotalEx", GetType(Decimal))
			.Add("fldSaleHoldComment", GetType(String))
			.Add("fldSaledHold", GetType(Boolean))
			.Add("fldSalePostcode", GetType(String))
			.Add("fldSaleComplete", GetType(Boolean))
			.Add("fldSaleInTender", GetType(String))
			.Add("fldSaleTaxTotal", GetType(Decimal))
			.Add("fldSaleExported", GetType(Boolean))
			.Add("SaleNotes", GetType(String))
			.Add("SaleInTenderTimestampUtc", GetType(Date))
			.Add("TableID", GetType(Guid))
			.Add("LoyaltyCardID", GetType(Guid))
			.Add("LastExportError", GetType(String))
			.Add("SmsOrderID", GetType(Integer))
			' The flag comes last here, while in #Source it follows __RecordIndex__. The name
			' mapping, not the position, puts it in the right column.
			.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
		End With

		Return dtbRecords

	End Function

	Protected Shared Function CreateBulkDeleteTable() As DataTable

		Dim dtbRecords As New DataTable("LogSales")

		With dtbRecords.Columns
			' Only the key is uploaded for a bulk delete, matching the one column of the delete
			' version of #Source.
			.Add("LogSalesID", GetType(Guid))
		End With

		Return dtbRecords

	End Function

	Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlCommand) As Task(Of Object)

		' Returns the first column of the first row, here the count, as Object.
		Return Await scCommand.ExecuteScalarAsync

	End Function

	''' <summary>
	''' Same as LoadFromCommand, with the reader opened and the first row read asynchronously. Later
	''' rows are ignored.
	''' </summary>
	Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlCommand) As Task(Of DbPcsLogSale)

		Dim sRecord As DbPcsLogSale = Nothing
		Using drResults As SqlDataReader = Await scCommand.ExecuteReaderAsync()
			Try
				If Await drResults.ReadAsync() Then sRecord = New DbPcsLogSale(drResults)
			Finally
				drResults.Close()
			End Try
		End Using

		Return sRecord

	End Function

	''' <summary>
	''' Same as LoadFromCommandList, with every row read through ReadAsync. An empty result gives an
	''' empty list.
	''' </summary>
	Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlCommand) As Task(Of List(Of DbPcsLogSale))

		Dim lstResults As New List(Of DbPcsLogSale)
		Using drResults As SqlDataReader = Await scCommand.ExecuteReaderAsync()
			Try
				Do While Await drResults.ReadAsync()
					lstResults.Add(New DbPcsLogSale(drResults))
				Loop
			Finally
				drResults.Close()
			End Try
		End Using

		Return lstResults

	End Function

	Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlParameter

		' The SQL type is fixed up front, so a Guid or Long is sent as the stated type rather than
		' an inferred one. A value of Nothing would leave the parameter counted as not supplied.
		Return New SqlParameter(strName, sdtType) With {.Value = objValue}

	End Function

	''' <summary>
	''' Builds the same WHERE as CreateSelect, so a condition list and its parameters can be used
	''' for both the count and the select.
	''' </summary>
	Protected Shared Function CreateCount(ByVal astrWhere() As String, ByVal aspParams() As SqlParameter, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

		Dim strQuery As String = "SELECT COUNT(*)" & vbNewLine &
			"FROM [LogSales]"

		' Conditions are combined as in CreateSelect: each is parenthesised and joined with AND.
		If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
			strQuery &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine &
				"AND (", astrWhere) & ")"
		End If

		Dim scCommand As New SqlCommand(strQuery, scConnection, stTransaction)

		scCommand.CommandTimeout = SQLTIMEOUT

		If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)

		Return scCommand

	End Function

	Protected Shared Function CreateSelect(ByVal astrWhere() As String, ByVal aspParams() As SqlParameter, ByVal astrSort() As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

		' -1 takes the no-limit branch of the other overload, so the query has no TOP clause.
		Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)

	End Function

	Protected Shared Function CreateSelect(ByVal astrWhere() As String, ByVal aspParams() As SqlParameter, ByVal astrSort() As String, ByVal intLimit As Integer, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

		Dim strQuery As String

		' A negative limit means no TOP clause, while 0 gives TOP (0), which returns no rows.
		If intLimit < 0 Then
			strQuery = "SELECT "
		Else
			' For intLimit 10 the query begins SELECT TOP (10) [LogSalesID], and so on. The number
			' is built into the text, which works because it is an Integer.
			strQuery = "SELECT TOP (" & intLimit & ") "
		End If
		strQuery &= "[LogSalesID], [LogSalesTimestamp], [LogSalesStatus], [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID]" & vbNewLine &
			"FROM [LogSales]"

		' Each condition is wrapped in parentheses and joined with AND. For example, {"a = 1", "b
		' = 2 OR c = 3"} gives WHERE (a = 1) AND (b = 2 OR c = 3). Conditions and sort terms go
		' into the SQL as written, and values belong in aspParams.
		If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
			strQuery &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine &
				"AND (", astrWhere) & ")"
		End If

		If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
			' Sort terms are joined with commas, e.g. {"[fldSaleID]", "[LogSalesTimestamp] DESC"}
			' gives ORDER BY [fldSaleID], [LogSalesTimestamp] DESC.
			strQuery &= vbNewLine & "ORDER BY " & String.Join(", ", astrSort)
		End If

		Dim scCommand As New SqlCommand(strQuery, scConnection, stTransaction)

		scCommand.CommandTimeout = SQLTIMEOUT

		If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)

		Return scCommand

	End Function

	Protected Shared Function CreateInsert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

		' The column list and the VALUES list have the same 29 entries, in the order of
		' EscapedSelectFields.
		Dim strQuery As String = "INSERT INTO [LogSales] ([LogSalesID], [LogSalesTimestamp], [LogSalesStatus], [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID])" & vbNewLine &
			"VALUES (@LogSalesID, @LogSalesTimestamp, @LogSalesStatus, @fldSaleID, @fldSaleDateTime, @fldOperatorCode, @fldCustomerID, @fldSaleMoneyReceived, @fldDiscountResonID, @fldDiscountTypeID, @fldSaleDiscount, @fldSaleInvoiceNumber, @fldSaleMarkDown, @fldSaleComputerName, @fldSalesShiftID, @fldSaleGrandTotalEx, @fldSaleHoldComment, @fldSaledHold, @fldSalePostcode, @fldSaleComplete, @fldSaleInTender, @fldSaleTaxTotal, @fldSaleExported, @SaleNotes, @SaleInTenderTimestampUtc, @TableID, @LoyaltyCardID, @LastExportError, @SmsOrderID)"

		Dim scCommand As New SqlCommand(strQuery, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
		With scCommand.Parameters
			' Parameters are added without values, and SetParamsInsert fills them by index, so
			' this Add order is the contract between the two methods. String parameters get no
			' size, so SqlClient takes it from each value.
			.Add("@LogSalesID", SqlDbType.UniqueIdentifier)
			.Add("@LogSalesTimestamp", SqlDbType.DateTime2)
			.Add("@LogSalesStatus", SqlDbType.TinyInt)
			.Add("@fldSaleID", SqlDbType.BigInt)
			.Add("@fldSaleDateTime", SqlDbType.DateTime)
			.Add("@fldOperatorCode", SqlDbType.SmallInt)
			.Add("@fldCustomerID", SqlDbType.BigInt)
			.Add("@fldSaleMoneyReceived", SqlDbType.Money)
			.Add("@fldDiscountResonID", SqlDbType.BigInt)
			.Add("@fldDiscountTypeID", SqlDbType.BigInt)
			.Add("@fldSaleDiscount", SqlDbType.Money)
			.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar)
			.Add("@fldSaleMarkDown", SqlDbType.Money)
			.Add("@fldSaleComputerName", SqlDbType.VarChar)
			.Add("@fldSalesShiftID", SqlDbType.BigInt)
			.Add("@fldSaleGrandTotalEx", SqlDbType.Money)
			.Add("@fldSaleHoldComment", SqlDbType.VarChar)
			.Add("@fldSaledHold", SqlDbType.Bit)
			.Add("@fldSalePostcode", SqlDbType.VarChar)
			.Add("@fldSaleComplete", SqlDbType.Bit)
			.Add("@fldSaleInTender", SqlDbType.VarChar)
			.Add("@fldSaleTaxTotal", SqlDbType.Money)
			.Add("@fldSaleExported", SqlDbType.Bit)
			.Add("@SaleNotes", SqlDbType.VarChar)
			.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2)
			.Add("@TableID", SqlDbType.UniqueIdentifier)
			.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier)
			.Add("@LastExportError", SqlDbType.NVarChar)
			.Add("@SmsOrderID", SqlDbType.Int)
		End With

		Return scCommand

	End Function

	Protected Shared Function CreateUpdate(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

		' Every column except the key is overwritten, whether it changed or not, because the class
		' tracks one dirty flag for the whole record.
		Dim strQuery As String = "UPDATE [LogSales]" & vbNewLine &
			"SET [LogSalesTimestamp] = @LogSalesTimestamp, [LogSalesStatus] = @LogSalesStatus, [fldSaleID] = @fldSaleID, [fldSaleDateTime] = @fldSaleDateTime, [fldOperatorCode] = @fldOperatorCode, [fldCustomerID] = @fldCustomerID, [fldSaleMoneyReceived] = @fldSaleMoneyReceived, [fldDiscountResonID] = @fldDiscountResonID, [fldDiscountTypeID] = @fldDiscountTypeID, [fldSaleDiscount] = @fldSaleDiscount, [fldSaleInvoiceNumber] = @fldSaleInvoiceNumber, [fldSaleMarkDown] = @fldSaleMarkDown, [fldSaleComputerName] = @fldSaleComputerName, [fldSalesShiftID] = @fldSalesShiftID, [fldSaleGrandTotalEx] = @fldSaleGrandTotalEx, [fldSaleHoldComment] = @fldSaleHoldComment, [fldSaledHold] = @fldSaledHold, [fldSalePostcode] = @fldSalePostcode, [fldSaleComplete] = @fldSaleComplete, [fldSaleInTender] = @fldSaleInTender, [fldSaleTaxTotal] = @fldSaleTaxTotal, [fldSaleExported] = @fldSaleExported, [SaleNotes] = @SaleNotes, [SaleInTenderTimestampUtc] = @SaleInTenderTimestampUtc, [TableID] = @TableID, [LoyaltyCardID] = @LoyaltyCardID, [LastExportError] = @LastExportError, [SmsOrderID] = @SmsOrderID" & vbNewLine &
			"WHERE ([LogSalesID] = @LogSalesID)"

		Dim scCommand As New SqlCommand(strQuery, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
		With scCommand.Parameters
			' Added first so that SetParamsUpdate's index 0 holds the key. The SQL refers to it by
			' name, so its position in the text does not matter.
			.Add("@LogSalesID", SqlDbType.UniqueIdentifier)
			.Add("@LogSalesTimestamp", SqlDbType.DateTime2)
			.Add("@LogSalesStatus", SqlDbType.TinyInt)
			.Add("@fldSaleID", SqlDbType.BigInt)
			.Add("@fldSaleDateTime", SqlDbType.DateTime)
			.Add("@fldOperatorCode", SqlDbType.SmallInt)
			.Add("@fldCustomerID", SqlDbType.BigInt)
			.Add("@fldSaleMoneyReceived", SqlDbType.Money)
			.Add("@fldDiscountResonID", SqlDbType.BigInt)
			.Add("@fldDiscountTypeID", SqlDbType.BigInt)
			.Add("@fldSaleDiscount", SqlDbType.Money)
			.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar)
			.Add("@fldSaleMarkDown", SqlDbType.Money)
			.Add("@fldSaleComputerName", SqlDbType.VarChar)
			.Add("@fldSalesShiftID", SqlDbType.BigInt)
			.Add("@fldSaleGrandTotalEx", SqlDbType.Money)
			.Add("@fldSaleHoldComment", SqlDbType.VarChar)
			.Add("@fldSaledHold", SqlDbType.Bit)
			.Add("@fldSalePostcode", SqlDbType.VarChar)
			.Add("@fldSaleComplete", SqlDbType.Bit)
			.Add("@fldSaleInTender", SqlDbType.VarChar)
			.Add("@fldSaleTaxTotal", SqlDbType.Money)
			.Add("@fldSaleExported", SqlDbType.Bit)
			.Add("@SaleNotes", SqlDbType.VarChar)
			.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2)
			.Add("@TableID", SqlDbType.UniqueIdentifier)
			.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier)
			.Add("@LastExportError", SqlDbType.NVarChar)
			.Add("@SmsOrderID", SqlDbType.Int)
		End With

		Return scCommand

	End Function

	Protected Shared Function CreateDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

		' Deletes at most the row with this key. The affected count is not returned to the caller
		' of Delete.
		Dim strQuery As String = "DELETE FROM [LogSales]" & vbNewLine &
			"WHERE [LogSalesID] = @LogSalesID"

		Dim scCommand As New SqlCommand(strQuery, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
		With scCommand.Parameters
			' The only parameter, filled at index 0 by SetParamsDelete.
			.Add("@LogSalesID", SqlDbType.UniqueIdentifier)
		End With

		Return scCommand

	End Function

	Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields() As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

		' @Output collects one row per action taken. The ON clause treats two NULL keys as equal:
		' a source row whose LogSalesID is NULL matches a target row whose key is NULL, where a
		' plain = would never match.
		Dim strQuery As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine &
			"MERGE INTO [LogSales] AS d" & vbNewLine &
			"USING [#Source] AS s" & vbNewLine &
			"ON (((d.[LogSalesID] IS NOT NULL AND s.[LogSalesID] IS NOT NULL AND d.[LogSalesID] = s.[LogSalesID]) OR (d.[LogSalesID] IS NULL AND s.[LogSalesID] IS NULL)))" & vbNewLine

		' Partition fields narrow the match to rows that also agree on each field. For example,
		' {"fldSaleID"} adds AND (d.[fldSaleID] = s.[fldSaleID]) to the ON condition.
		If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
			' Each field name goes through EscapeSqlName on both sides, so every name is used as
			' one identifier.
			strQuery &= "AND (" & String.Join(
				") AND (", (From strField As String In astrPartitionFields
							Select "d." & EscapeSqlName(strField) & " = " & "s." & EscapeSqlName(strField)).ToArray()) & ")" & vbNewLine
		End If

		If blnInsert Then
			' A source row with no matching target row is inserted with its client-generated
			' LogSalesID and all other columns, whatever its __MODIFIED__ flag.
			strQuery &= "WHEN NOT MATCHED BY TARGET" & vbNewLine
			strQuery &= "    THEN INSERT ([LogSalesID], [LogSalesTimestamp], [LogSalesStatus], [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID])" & vbNewLine
			strQuery &= "    VALUES (s.[LogSalesID], s.[LogSalesTimestamp], s.[LogSalesStatus], s.[fldSaleID], s.[fldSaleDateTime], s.[fldOperatorCode], s.[fldCustomerID], s.[fldSaleMoneyReceived], s.[fldDiscountResonID], s.[fldDiscountTypeID], s.[fldSaleDiscount], s.[fldSaleInvoiceNumber], s.[fldSaleMarkDown], s.[fldSaleComputerName], s.[fldSalesShiftID], s.[fldSaleGrandTotalEx], s.[fldSaleHoldComment], s.[fldSaledHold], s.[fldSalePostcode], s.[fldSaleComplete], s.[fldSaleInTender], s.[fldSaleTaxTotal], s.[fldSaleExported], s.[SaleNotes], s.[SaleInTenderTimestampUtc], s.[TableID], s.[LoyaltyCardID], s.[LastExportError], s.[SmsOrderID])" & vbNewLine
		End If

		If blnDelete Then
			' With partition fields, deletion is limited to target rows whose fields equal
			' parameters named "@" plus the raw field name. Those parameters have to be added to
			' the command before it runs, or the statement fails.
			If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
				' For {"fldSalesShiftID"} this gives WHEN NOT MATCHED BY SOURCE AND
				' (d.[fldSalesShiftID] = @fldSalesShiftID), so only target rows in that shift can
				' be removed.
				strQuery &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(
					") AND (", (From strField As String In astrPartitionFields
								Select "d." & EscapeSqlName(strField) & " = " & "@" & strField).ToArray()) & ")" & vbNewLine
			Else
				strQuery &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine
			End If
			strQuery &= "    THEN DELETE" & vbNewLine
		End If

		If blnUpdate Then
			' Only source rows uploaded with __MODIFIED__ = 1 overwrite the matching row; that
			' flag is the record's dirty flag. A clean record that matches is neither changed nor
			' reported in the output.
			strQuery &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine
			strQuery &= "    THEN UPDATE SET d.[LogSalesTimestamp] = s.[LogSalesTimestamp], d.[LogSalesStatus] = s.[LogSalesStatus], d.[fldSaleID] = s.[fldSaleID], d.[fldSaleDateTime] = s.[fldSaleDateTime], d.[fldOperatorCode] = s.[fldOperatorCode], d.[fldCustomerID] = s.[fldCustomerID], d.[fldSaleMoneyReceived] = s.[fldSaleMoneyReceived], d.[fldDiscountResonID] = s.[fldDiscountResonID], d.[fldDiscountTypeID] = s.[fldDiscountTypeID], d.[fldSaleDiscount] = s.[fldSaleDiscount], d.[fldSaleInvoiceNumber] = s.[fldSaleInvoiceNumber], d.[fldSaleMarkDown] = s.[fldSaleMarkDown], d.[fldSaleComputerName] = s.[fldSaleComputerName], d.[fldSalesShiftID] = s.[fldSalesShiftID], d.[fldSaleGrandTotalEx] = s.[fldSaleGrandTotalEx], d.[fldSaleHoldComment] = s.[fldSaleHoldComment], d.[fldSaledHold] = s.[fldSaledHold], d.[fldSalePostcode] = s.[fldSalePostcode], d.[fldSaleComplete] = s.[fldSaleComplete], d.[fldSaleInTender] = s.[fldSaleInTender], d.[fldSaleTaxTotal] = s.[fldSaleTaxTotal], d.[fldSaleExported] = s.[fldSaleExported], d.[SaleNotes] = s.[SaleNotes], d.[SaleInTenderTimestampUtc] = s.[SaleInTenderTimestampUtc], d.[TableID] = s.[TableID], d.[LoyaltyCardID] = s.[LoyaltyCardID], d.[LastExportError] = s.[LastExportError], d.[SmsOrderID] = s.[SmsOrderID]" & vbNewLine
		End If

		' MERGE must end with a semicolon. Collecting OUTPUT into a table variable keeps the
		' statement valid when LogSales has enabled triggers, which OUTPUT straight to the client
		' does not allow. For deleted rows s.[__RecordIndex__] is NULL, because no source row
		' exists.
		strQuery &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine
		' Returns the collected action rows to ProcessMerge, which counts them by action.
		strQuery &= "SELECT * FROM @Output"

		' No parameters are added. The statement reads all its values from #Source, except the
		' partition parameters, which the caller must add.
		Return New SqlCommand(strQuery, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

	End Function

	Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

		' Uses the same NULL-aware key match as the merge. Rows of LogSales whose ID is not in
		' #Source are untouched.
		Dim strQuery As String = "DELETE d" & vbNewLine &
			"FROM [LogSales] d" & vbNewLine &
			"INNER JOIN [#Source] s ON (((d.[LogSalesID] IS NOT NULL AND s.[LogSalesID] IS NOT NULL AND d.[LogSalesID] = s.[LogSalesID]) OR (d.[LogSalesID] IS NULL AND s.[LogSalesID] IS NULL)))"

		' The command has no parameters. The rows to delete are fixed by what was bulk-copied into
		' #Source beforehand.
		Return New SqlCommand(strQuery, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

	End Function

	Protected Shared Function EscapeSqlName(ByVal strName As String) As String

		' Doubles every closing bracket so the name stays one identifier, e.g. a]b becomes [a]]b].
		Return "[" & strName.Replace("]", "]]") & "]"

	End Function

#End Region

#End Region

#Region " Instance Methods "

	Public Shared Function LoadBySaleID(ByVal lngSaleID As Long, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsLogSale

		' Several log entries can share one fldSaleID, and without ORDER BY it is not defined
		' which of them comes back. Returns Nothing when none matches.
		Using scCommand As SqlCommand = CreateSelect(New String() {"[fldSaleID] = @fldSaleID"}, New SqlParameter() {CreateParam("@fldSaleID", SqlDbType.BigInt, lngSaleID)}, Nothing, scConnection, stTransaction)
			Return LoadFromCommand(scCommand)
		End Using

	End Function

	''' <summary>
	''' Copies matching public properties from the sale onto this entry. LogSalesID, the timestamp
	''' and the status change only if the sale has properties with the same names. Setters raise
	''' PropertyChanged and mark the entry dirty only where a value differs. Passing Nothing throws
	''' from GetValue.
	''' </summary>
	Public Sub UpdateFromSale(ByVal sSale As DbPcsSale)

		' Each DbPcsSale property is looked up by name on this type. GetProperty is called without
		' IgnoreCase, so names must match exactly, case included.
		For Each piSale As PropertyInfo In GetType(DbPcsSale).GetProperties(BindingFlags.Instance Or BindingFlags.Public)
			Dim piSync As PropertyInfo
			piSync = GetType(DbPcsLogSale).GetProperty(piSale.Name, BindingFlags.Instance Or BindingFlags.Public)
			If piSync IsNot Nothing Then
				' SetValue goes through the property setter, so the equality check, the dirty flag
				' and PropertyChanged apply just as for a direct assignment. SetValue throws when
				' the two property types differ.
				piSync.SetValue(Me, piSale.GetValue(sSale))
			End If
		Next

	End Sub

	''' <summary>
	''' Always creates a separate entry rather than changing an existing one, with the status
	''' argument stored in LogSalesStatus.
	''' </summary>
	Public Shared Function FromSale(ByVal sSale As DbPcsSale, ByVal lesStatus As LogEntryStatus) As DbPcsLogSale

		' A new entry gets a fresh LogSalesID and stays marked new, so Save inserts it even if no
		' setter marked it dirty. Each call therefore adds another log row for the same sale.
		Dim sLogSale As New DbPcsLogSale

		' Local clock time from DateTime.Now, not UTC.
		sLogSale.LogSalesTimestamp = DateTime.Now
		' The enum value is stored as its Byte code, 0 to 2.
		sLogSale.LogSalesStatus = lesStatus

		' The copy runs after the timestamp and status are set, so same-named properties on the
		' sale would overwrite them.
		For Each piSale As PropertyInfo In GetType(DbPcsSale).GetProperties(BindingFlags.Instance Or BindingFlags.Public)
			Dim piLogSale As PropertyInfo
			' Copies every public instance property of DbPcsSale whose name also exists here as a
			' public instance property. The types must match, or SetValue throws. A same-named
			' property here without a setter also throws.
			piLogSale = GetType(DbPcsLogSale).GetProperty(piSale.Name, BindingFlags.Instance Or BindingFlags.Public)
			If piLogSale IsNot Nothing Then
				' Going through the setter marks the new entry dirty whenever a copied value
				' differs from the field's default.
				piLogSale.SetValue(sLogSale, piSale.GetValue(sSale))
			End If
		Next

		Return sLogSale

	End Function

#End Region

End Class
