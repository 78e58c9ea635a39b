Imports System.Data.SqlClient

''' <summary>
''' Data-access record for one row of [PosOnSpecial]. A record from the default constructor is new;
''' one loaded from a reader is neither new nor dirty. Save, Delete and the bulk calls choose their
''' SQL from these two flags. Every setter except ID marks the record dirty when its value actually
''' changes.
''' </summary>
Public Class DbPcsPosOnSpecial
	Implements ComponentModel.INotifyPropertyChanged

	''' <summary>
	'''   Occurs when an object property value changes.
	''' </summary>
	Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' SQL command timeout default value.
	''' </summary>
	Public Const SQLTIMEOUT As Integer = 30

	''' <summary>
	''' The column name of the bit column that determines whether a row is new/changed or not.
	''' </summary>
	Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

	''' <summary>
	''' Stores the field value.
	''' </summary>
	Private m_intID As Integer

	''' <summary>
	''' Stores the field value.
	''' </summary>
	Private m_strProductCode As String

	''' <summary>
	''' Stores the field value.
	''' </summary>
	Private m_dDateStart As Date?

	''' <summary>
	''' Stores the field value.
	''' </summary>
	Private m_dDateEnd As Date?

	''' <summary>
	''' Stores the field value.
	''' </summary>
	Private m_decPriceIncTax As Decimal

	''' <summary>
	''' Stores the field value.
	''' </summary>
	Private m_blnEnabled As Boolean

	''' <summary>
	''' Stores the field value.
	''' </summary>
	Private m_blnIsDeleted As Boolean

	''' <summary>
	''' Marks the record as new/modified or not.
	''' </summary>
	Private m_blnIsNew As Boolean

	''' <summary>
	''' Marks the record as changed or not.
	''' </summary>
	Private m_blnIsDirty As Boolean

	''' <summary>
	''' The escaped names of the selected fields.
	''' </summary>
	Public Shared ReadOnly EscapedSelectFields As String() = {"[ID]", "[ProductCode]", "[DateStart]", "[DateEnd]", "[PriceIncTax]", "[Enabled]", "[IsDeleted]"}

	''' <summary>
	''' Gets or sets the field value.
	''' </summary>
	Public Property ID As Integer
		Get
			Return m_intID
		End Get
		Set(ByVal value As Integer)
			' ID is the only setter that leaves the dirty flag alone, so IDs assigned by Save or
			' the merge do not make the record look changed.
			If Not Object.Equals(m_intID, value) Then
				m_intID = value
				RaisePropertyChanged("ID")
			End If
		End Set
	End Property

	''' <summary>
	''' Gets or sets the field value.
	''' </summary>
	Public Property ProductCode As String
		Get
			Return m_strProductCode
		End Get
		Set(ByVal value As String)
			' Object.Equals compares the boxed values, so assigning an equal value raises no event
			' and leaves the record clean. For the nullable dates two Nothing values count as
			' equal.
			If Not Object.Equals(m_strProductCode, value) Then
				m_strProductCode = value
				m_blnIsDirty = True
				RaisePropertyChanged("ProductCode")
			End If
		End Set
	End Property

	''' <summary>
	''' Gets or sets the field value.
	''' </summary>
	Public Property DateStart As Date?
		Get
			Return m_dDateStart
		End Get
		Set(ByVal value As Date?)
			If Not Object.Equals(m_dDateStart, value) Then
				m_dDateStart = value
				m_blnIsDirty = True
				RaisePropertyChanged("DateStart")
			End If
		End Set
	End Property

	''' <summary>
	''' Gets or sets the field value.
	''' </summary>
	Public Property DateEnd As Date?
		Get
			Return m_dDateEnd
		End Get
		Set(ByVal value As Date?)
			If Not Object.Equals(m_dDateEnd, value) Then
				m_dDateEnd = value
				m_blnIsDirty = True
				RaisePropertyChanged("DateEnd")
			End If
		End Set
	End Property

	''' <summary>
	''' Gets or sets the field value.
	''' </summary>
	Public Property PriceIncTax As Decimal
		Get
			Return m_decPriceIncTax
		End Get
		Set(ByVal value As Decimal)
			If Not Object.Equals(m_decPriceIncTax, value) Then
				m_decPriceIncTax = value
				m_blnIsDirty = True
				RaisePropertyChanged("PriceIncTax")
			End If
		End Set
	End Property

	''' <summary>
	''' Gets or sets the field value.
	''' </summary>
	Public Property Enabled As Boolean
		Get
			Return m_blnEnabled
		End Get
		Set(ByVal value As Boolean)
			If Not Object.Equals(m_blnEnabled, value) Then
				m_blnEnabled = value
				m_blnIsDirty = True
				RaisePropertyChanged("Enabled")
			End If
		End Set
	End Property

	''' <summary>
	''' Gets or sets the field value.
	''' </summary>
	Public Property IsDeleted As Boolean
		Get
			Return m_blnIsDeleted
		End Get
		Set(ByVal value As Boolean)
			If Not Object.Equals(m_blnIsDeleted, value) Then
				m_blnIsDeleted = value
				m_blnIsDirty = True
				RaisePropertyChanged("IsDeleted")
			End If
		End Set
	End Property

	''' <summary>
	''' Default constructor.
	''' </summary>
	Public Sub New()
		m_blnIsNew = True
	End Sub

	''' <summary>
	''' Constructor for loading from reader. The Reader will be closed automatically at the end.
	''' </summary>
	Protected Sub New(ByVal drReader As SqlDataReader)
		' Ordinals 0 to 6 must follow the SELECT column order of CreateSelect and
		' EscapedSelectFields. ProductCode, PriceIncTax, Enabled and IsDeleted must not be NULL
		' here, as the conversions throw on DBNull; only the dates are checked for it. The flags
		' stay False, so a loaded record saves as an UPDATE.
		m_intID = CInt(drReader.Item(0))
		m_strProductCode = CStr(drReader.Item(1))
		m_dDateStart = If(Not drReader.IsDBNull(2), CDate(drReader.Item(2)), CType(Nothing, Date?))
		m_dDateEnd = If(Not drReader.IsDBNull(3), CDate(drReader.Item(3)), CType(Nothing, Date?))
		m_decPriceIncTax = CDec(drReader.Item(4))
		m_blnEnabled = CBool(drReader.Item(5))
		m_blnIsDeleted = CBool(drReader.Item(6))
	End Sub

	''' <summary>
	''' Constructor for loading from reader with custom field ordinals. The Reader will be closed automatically at the end.
	''' </summary>
	Public Sub New(ByVal drReader As SqlDataReader, ByVal oOrdinals As Ordinals)
		' An ordinal of -1 means the Ordinals class did not find the column; that field keeps its
		' default of 0, Nothing or False. The record is not marked new, so Save updates by the ID
		' read, or by 0 if ID was absent.
		If oOrdinals.FieldID > -1 Then m_intID = CInt(drReader.Item(oOrdinals.FieldID))
		If oOrdinals.FieldProductCode > -1 Then m_strProductCode = CStr(drReader.Item(oOrdinals.FieldProductCode))
		If oOrdinals.FieldDateStart > -1 Then m_dDateStart = If(Not drReader.IsDBNull(oOrdinals.FieldDateStart), CDate(drReader.Item(oOrdinals.FieldDateStart)), CType(Nothing, Date?))
		If oOrdinals.FieldDateEnd > -1 Then m_dDateEnd = If(Not drReader.IsDBNull(oOrdinals.FieldDateEnd), CDate(drReader.Item(oOrdinals.FieldDateEnd)), CType(Nothing, Date?))
		If oOrdinals.FieldPriceIncTax > -1 Then m_decPriceIncTax = CDec(drReader.Item(oOrdinals.FieldPriceIncTax))
		If oOrdinals.FieldEnabled > -1 Then m_blnEnabled = CBool(drReader.Item(oOrdinals.FieldEnabled))
		If oOrdinals.FieldIsDeleted > -1 Then m_blnIsDeleted = CBool(drReader.Item(oOrdinals.FieldIsDeleted))
	End Sub

	''' <summary>
	''' Raise the <see cref="PropertyChanged"/> event.
	''' </summary>
	''' <param name="strPropertyName">The property name to notify about.</param>
	Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
		RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(strPropertyName))
	End Sub

	''' <summary>
	''' Sets the command parameters from the record values for inserting.
	''' </summary>
	Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)
		' Indexes follow the order in which CreateInsert adds parameters; reordering either side
		' shifts values into the wrong columns. Nothing dates go out as DBNull.Value, the value
		' ADO.NET sends as SQL NULL.
		scCommand.Parameters(0).Value = m_strProductCode
		scCommand.Parameters(1).Value = If(m_dDateStart IsNot Nothing, m_dDateStart, DBNull.Value)
		scCommand.Parameters(2).Value = If(m_dDateEnd IsNot Nothing, m_dDateEnd, DBNull.Value)
		scCommand.Parameters(3).Value = m_decPriceIncTax
		scCommand.Parameters(4).Value = m_blnEnabled
		scCommand.Parameters(5).Value = m_blnIsDeleted
	End Sub

	''' <summary>
	''' Sets the command parameters from the record values for updating.
	''' </summary>
	Protected Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
		' Index 0 is @ID, which CreateUpdate adds first; the rest follow its order.
		scCommand.Parameters(0).Value = m_intID
		scCommand.Parameters(1).Value = m_strProductCode
		scCommand.Parameters(2).Value = If(m_dDateStart IsNot Nothing, m_dDateStart, DBNull.Value)
		scCommand.Parameters(3).Value = If(m_dDateEnd IsNot Nothing, m_dDateEnd, DBNull.Value)
		scCommand.Parameters(4).Value = m_decPriceIncTax
		scCommand.Parameters(5).Value = m_blnEnabled
		scCommand.Parameters(6).Value = m_blnIsDeleted
	End Sub

	''' <summary>
	''' Sets the command parameters from the record values for deleting.
	''' </summary>
	Protected Sub SetParamsDelete(ByVal scCommand As SqlCommand)
		scCommand.Parameters(0).Value = m_intID
	End Sub

	''' <summary>
	''' Sets the data table row values from the record for bulk inserting.
	''' </summary>
	Protected Sub SetRowMerge(ByVal drRow As DataRow)
		' Item indexes follow the column order of CreateBulkMergeTable. Item 7 is the __MODIFIED__
		' flag, which lets the MERGE update only dirty rows while clean rows still sit in #Source
		' and so escape deletion in Sync. A new record with no changes sends 0 here but is still
		' inserted, since the insert branch ignores the flag.
		drRow.Item(0) = m_intID
		drRow.Item(1) = m_strProductCode
		drRow.Item(2) = If(m_dDateStart IsNot Nothing, m_dDateStart, DBNull.Value)
		drRow.Item(3) = If(m_dDateEnd IsNot Nothing, m_dDateEnd, DBNull.Value)
		drRow.Item(4) = m_decPriceIncTax
		drRow.Item(5) = m_blnEnabled
		drRow.Item(6) = m_blnIsDeleted
		drRow.Item(7) = m_blnIsDirty
	End Sub

	''' <summary>
	''' Sets the data table row values from the record for bulk deleting.
	''' </summary>
	Protected Sub SetRowDelete(ByVal drRow As DataRow)
		drRow.Item(0) = m_intID
	End Sub

	''' <summary>
	''' Gets the count of matching records.
	''' </summary>
	Public Shared Function GetCount(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
		Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return CInt(LoadFromScalar(scCommand))
		End Using
	End Function

	''' <summary>
	''' Loads all the records.
	''' </summary>
	Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosOnSpecial)
		Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return LoadFromCommandList(scCommand)
		End Using
	End Function

	''' <summary>
	''' Loads a single record.
	''' </summary>
	Public Shared Function LoadByID(ByVal intID As Integer, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsPosOnSpecial
		' Returns Nothing when no row has this ID.
		Using scCommand As SqlCommand = CreateSelect({"[ID] = @ID"}, {CreateParam("@ID", SqlDbType.Int, intID)}, Nothing, scConnection, stTransaction)
			Return LoadFromCommand(scCommand)
		End Using
	End Function

	''' <summary>
	''' Saves the record.
	''' </summary>
	Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
		' A new record always inserts, dirty or not. A loaded record runs an UPDATE only after a
		' setter changed a value; otherwise Save sends nothing.
		If m_blnIsNew Then
			Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(scCommand)
				'Load returned value from database.
				Using drReader As SqlDataReader = scCommand.ExecuteReader()
					Try
						' If the batch returns no row, ID keeps its value, but the record is still
						' marked saved.
						If drReader.Read Then ID = CInt(drReader(0))
					Finally
						drReader.Close()
					End Try
				End Using
				'Mark as saved.
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		ElseIf m_blnIsDirty Then
			Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
				SetParamsUpdate(scCommand)
				' The affected row count is not checked. If no row has this ID the update changes
				' nothing, and the record is still marked saved.
				scCommand.ExecuteNonQuery()
				'Mark as saved.
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		End If
	End Sub

	''' <summary>
	''' Deletes the record.
	''' </summary>
	Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
		' A new record has no row yet, so nothing is sent. The new and dirty flags are left as
		' they are after deleting.
		If Not m_blnIsNew Then
			Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)
				scCommand.ExecuteNonQuery()
			End Using
		End If
	End Sub

	''' <summary>
	''' Saves the list by inserting new and updating changed values by bulk merge.
	''' </summary>
	Public Shared Function Save(ByVal lstRecords As List(Of DbPcsPosOnSpecial), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
		'Keep only the new and changed.
		Dim qRecords As New LinkedList(Of DbPcsPosOnSpecial)
		For Each oRecord As DbPcsPosOnSpecial In lstRecords
			' Only new or dirty records are sent, and delete is off; with delete on, every row
			' missing from this filtered set would be removed. An empty or all-clean list still
			' creates and drops the temp table and returns zero counts.
			If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then qRecords.AddLast(oRecord)
		Next
		'Merge the changed.
		Return BulkMerge(qRecords.ToArray, True, True, False, scConnection, stTransaction)
	End Function

	''' <summary>
	''' Synchronizes the list by inserting new, updating changed and deleting removed values by bulk merge.
	''' </summary>
	Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsPosOnSpecial), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
		' Every record is sent, clean ones included, because the merge deletes every target row
		' whose ID is absent from #Source. A partial list therefore removes all other rows of
		' [PosOnSpecial], and an empty list removes them all.
		Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
	End Function

	''' <summary>
	''' Deletes the list by bulk delete.
	''' </summary>
	Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsPosOnSpecial), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
		' Rows are matched by ID only. Returns the number of table rows deleted.
		Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)
	End Function

	''' <summary>
	''' Merges records into the database.
	''' </summary>
	Protected Shared Function BulkMerge(ByVal atRecords As DbPcsPosOnSpecial(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
		Dim oChanges As Changes
		Dim oException As Exception = Nothing
		'Create temp table.
		CreateMergeSourceTempTable(scConnection, stTransaction)
		' The temp table is created before the Try, so a failed CREATE leaves nothing to drop.
		' #Source has a fixed name, so the CREATE fails while it still exists on this connection,
		' and only one bulk call can use it at a time. When a transaction is passed and a step
		' fails, the drop is skipped and the caught exception is rethrown.
		Try
			'Upload records to the temp table.
			UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)
			'Create and execute the merge command.
			Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				oChanges = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
			End Using
		Catch oEx As Exception
			oException = oEx
		Finally
			'If we do not have a transaction and an exception occured, then the temp table was already dropped.
			If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
		End Try

		'Throw en exception if occured.
		If oException IsNot Nothing Then Throw oException

		' Flags are cleared only after the merge succeeded, and for every uploaded record,
		' including those the MERGE left untouched.
		For Each oRecord As DbPcsPosOnSpecial In atRecords
			oRecord.m_blnIsNew = False
			oRecord.m_blnIsDirty = False
		Next

		Return oChanges
	End Function

	''' <summary>
	''' Delete records from the database.
	''' </summary>
	Protected Shared Function BulkDelete(ByVal atRecords As DbPcsPosOnSpecial(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Integer
		Dim oException As Exception = Nothing
		Dim drRow As DataRow

		'Create temp table.
		CreateDeleteSourceTempTable(scConnection, stTransaction)
		Try

			'Create the table to upload.
			Using dtTable As DataTable = CreateBulkDeleteTable()
				'Add records to the data table.
				For Each oRecord As DbPcsPosOnSpecial In atRecords
					drRow = dtTable.NewRow()
					oRecord.SetRowDelete(drRow)
					dtTable.Rows.Add(drRow)
				Next
				Using bcCopier As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.[Default], stTransaction)
					'Set the target into the source temp table.
					bcCopier.DestinationTableName = "#Source"
					'Define the column mapping.
					For Each dcColumn As DataColumn In dtTable.Columns
						bcCopier.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
					Next
					'Upload records into the temp table.
					bcCopier.WriteToServer(dtTable)
				End Using
			End Using

			'Create and execute the delete command.
			Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
				' Returned from inside the Try, so the Finally drops #Source before the caller
				' gets the count.
				Return scDelete.ExecuteNonQuery()
			End Using
		Catch oEx As Exception
			oException = oEx
		Finally
			'If we do not have a transaction and an exception occured, then the temp table was already dropped.
			If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
		End Try

		'Throw en exception if occured.
		If oException IsNot Nothing Then Throw oException
	End Function

	''' <summary>
	''' Processes the merge command and sets the merge flags for new records.
	''' </summary>
	Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsPosOnSpecial(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
		Dim intInserted As Integer, intUpdated As Integer, intDeleted As Integer
		Using drReader As SqlDataReader = scMerge.ExecuteReader
			Try
				' A non-null record index selects the array entry that receives INSERTED.[ID]. For
				' the list Save this is the filtered array, not the caller's list. Deleted rows
				' have no source row, so their index is NULL and they are skipped. An updated row
				' gets its own ID back, which raises no event because the value is unchanged.
				While drReader.Read
					'Assign Ids to the records inserted.
					If Not drReader.IsDBNull(2) Then atRecords(CInt(drReader(2))).ID = CInt(drReader(0))
					'Count by actions.
					Select Case CStr(drReader(1)).ToLowerInvariant
						' $action yields INSERT, UPDATE or DELETE, lower-cased here before the
						' comparison.
						Case "insert" : intInserted += 1
						Case "update" : intUpdated += 1
						Case "delete" : intDeleted += 1
					End Select
				End While
			Finally
				drReader.Close()
			End Try
		End Using
		Return New Changes(intInserted, intUpdated, intDeleted)
	End Function

	''' <summary>
	''' Uploads the new records to a temp table.
	''' </summary>
	Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords As DbPcsPosOnSpecial(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		Dim drRow As DataRow
		'Create the table to upload.
		Using dtTable As DataTable = CreateBulkMergeTable()
			'Add records to the data table.
			For Each oRecord As DbPcsPosOnSpecial In atRecords
				' Rows are added in array order, and this order becomes __RecordIndex__ 0, 1, 2
				' and so on, on the server.
				drRow = dtTable.NewRow()
				oRecord.SetRowMerge(drRow)
				dtTable.Rows.Add(drRow)
			Next
			'Upload records to the database.
			Using bcCopier As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.[Default], stTransaction)
				'Set the target into the source temp table.
				bcCopier.DestinationTableName = "#Source"
				'Define the column mapping.
				For Each dcColumn As DataColumn In dtTable.Columns
					' Columns map by name, so DataTable and #Source names must be equal.
					bcCopier.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
				Next
				'Upload records into the temp table.
				bcCopier.WriteToServer(dtTable)
			End Using
		End Using
	End Sub

	''' <summary>
	''' Creates the temp source table.
	''' </summary>
	Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		' __RecordIndex__ has no DataTable column, so the bulk copy leaves it to the IDENTITY,
		' which numbers the rows from 0 in upload order. That number equals the record's position
		' in the array given to BulkMerge, and ProcessMerge uses it to find the record for each
		' OUTPUT row. __MODIFIED__ is NOT NULL, so every uploaded row must carry it; SetRowMerge
		' always writes it. DATE drops any time of day, and DECIMAL(29,9) keeps at most 9 decimals
		' and 20 integer digits.
		Dim strSql As String = "CREATE TABLE [#Source] ([ID] INT, [ProductCode] VARCHAR(MAX), [DateStart] DATE, [DateEnd] DATE, [PriceIncTax] DECIMAL(29,9), [Enabled] BIT, [IsDeleted] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
		Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
			' CommandTimeout is in seconds, so 30 allows 30 seconds per command.
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub

	''' <summary>
	''' Creates the temp source table.
	''' </summary>
	Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		Dim strSql As String = "CREATE TABLE [#Source] ([ID] INT)"
		Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub

	''' <summary>
	''' Drops the temp source table.
	''' </summary>
	Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		' Both the merge and delete paths create a temp table with this name, and this drops it.
		Dim strSql As String = "DROP TABLE [#Source]"
		Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub

	''' <summary>
	''' Creates the merge datatable.
	''' </summary>
	Protected Shared Function CreateBulkMergeTable() As DataTable
		' Column names must equal the #Source names because the bulk copy maps by name. The order
		' must match the item indexes in SetRowMerge.
		Dim dtTable As New DataTable("PosOnSpecial")
		dtTable.Columns.Add("ID", GetType(Integer))
		dtTable.Columns.Add("ProductCode", GetType(String))
		dtTable.Columns.Add("DateStart", GetType(Date))
		dtTable.Columns.Add("DateEnd", GetType(Date))
		dtTable.Columns.Add("PriceIncTax", GetType(Decimal))
		dtTable.Columns.Add("Enabled", GetType(Boolean))
		dtTable.Columns.Add("IsDeleted", GetType(Boolean))
		dtTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
		Return dtTable
	End Function

	''' <summary>
	''' Creates the bulk delete datatable.
	''' </summary>
	Protected Shared Function CreateBulkDeleteTable() As DataTable
		Dim dtTable As New DataTable("PosOnSpecial")
		dtTable.Columns.Add("ID", GetType(Integer))
		Return dtTable
	End Function

	''' <summary>
	''' Loads record(s) from a command by executing scalar.
	''' </summary>
	Protected Shared Function LoadFromScalar(ByVal scCommand As SqlCommand) As Object
		Return scCommand.ExecuteScalar
	End Function

	''' <summary>
	''' Loads a single record from a command by executing reader. The Reader will be closed automatically at the end.
	''' </summary>
	Protected Shared Function LoadFromCommand(ByVal scCommand As SqlCommand) As DbPcsPosOnSpecial
		Dim oRecord As DbPcsPosOnSpecial = Nothing
		' Returns Nothing when the query yields no row; only the first row is read.
		Using drReader As SqlDataReader = scCommand.ExecuteReader
			Try
				If drReader.Read Then oRecord = New DbPcsPosOnSpecial(drReader)
			Finally
				drReader.Close()
			End Try
		End Using
		Return oRecord
	End Function

	''' <summary>
	''' Loads record(s) from a command by executing reader. The Reader will be closed automatically at the end.
	''' </summary>
	Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlCommand) As List(Of DbPcsPosOnSpecial)
		Dim lstRecords As New List(Of DbPcsPosOnSpecial)
		Using drReader As SqlDataReader = scCommand.ExecuteReader
			Try
				While drReader.Read
					lstRecords.Add(New DbPcsPosOnSpecial(drReader))
				End While
			Finally
				drReader.Close()
			End Try
		End Using
		Return lstRecords
	End Function

	''' <summary>
	''' Creates a parameter. (Soesn't check if string is /max)
	''' </summary>
	Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlParameter
		Return New SqlParameter(strName, sdtType) With {.Value = objValue}
	End Function

	''' <summary>
	''' Creates the command for counting with the specified criteria.
	''' </summary>
	Protected Shared Function CreateCount(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		Dim strSql As String = ("SELECT COUNT(*)" & vbNewLine &
             "FROM [PosOnSpecial]")

		'Add WHERE clause if necessary
		If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
			' Each condition is wrapped in parentheses and joined with AND; {"A = 1", "B = 2"}
			' gives WHERE (A = 1) AND (B = 2). Conditions are raw SQL text, and values belong in
			' aspParams.
			strSql &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
		End If

		Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction)
		scCommand.CommandTimeout = SQLTIMEOUT

		'Add parameters if necessary.
		If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)

		Return scCommand
	End Function

	''' <summary>
	''' Creates the command for selecting with the specified criteria.
	''' </summary>
	Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
	End Function

	''' <summary>
	''' Creates the command for selecting with the specified criteria.
	''' </summary>
	Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal intLimit As Integer, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		' A negative limit means no TOP; a limit of 5 gives SELECT TOP (5).
		Dim strSql As String

		'SELECT ... FROM part with or without LIMIT
		If intLimit < 0 Then strSql = "SELECT " Else strSql = "SELECT TOP (" & intLimit & ") "

		' The reader constructor reads columns by position in this order.
		strSql &= ("[ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted]" & vbNewLine &
             "FROM [PosOnSpecial]")

		'Add WHERE clause if necessary.
		If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
			strSql &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
		End If

		'Add ORDER BY clause if necessary.
		If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then strSql &= vbNewLine & "ORDER BY " & String.Join(", ", astrSort)

		Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction)
		scCommand.CommandTimeout = SQLTIMEOUT

		'Add parameters.
		If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)

		Return scCommand
	End Function

	''' <summary>
	''' Creates the INSERT command.
	''' </summary>
	Protected Shared Function CreateInsert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		' The ID is returned through OUTPUT INTO a table variable plus a SELECT, which SQL Server
		' accepts even when the table has enabled triggers; a bare OUTPUT clause is rejected
		' there.
		Dim strSql As String = ("DECLARE @Output TABLE([ID] INT);" & vbNewLine &
             "INSERT INTO [PosOnSpecial] ([ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted])" & vbNewLine &
             "OUTPUT INSERTED.[ID] INTO @Output" & vbNewLine &
             "VALUES (@ProductCode, @DateStart, @DateEnd, @PriceIncTax, @Enabled, @IsDeleted);" & vbNewLine &
             "SELECT * FROM @Output")
		Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction) With {
			.CommandTimeout = SQLTIMEOUT
		}
		' Parameters are added in the order SetParamsInsert fills them by index. SqlDbType.Date
		' stores no time of day.
		scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar)
		scCommand.Parameters.Add("@DateStart", SqlDbType.Date)
		scCommand.Parameters.Add("@DateEnd", SqlDbType.Date)
		scCommand.Parameters.Add("@PriceIncTax", SqlDbType.Decimal)
		scCommand.Parameters.Add("@Enabled", SqlDbType.Bit)
		scCommand.Parameters.Add("@IsDeleted", SqlDbType.Bit)
		Return scCommand
	End Function

	''' <summary>
	''' Creates the UPDATE command.
	''' </summary>
	Protected Shared Function CreateUpdate(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		Dim strSql As String = ("UPDATE [PosOnSpecial]" & vbNewLine &
             "SET [ProductCode] = @ProductCode, [DateStart] = @DateStart, [DateEnd] = @DateEnd, [PriceIncTax] = @PriceIncTax, [Enabled] = @Enabled, [IsDeleted] = @IsDeleted" & vbNewLine &
             "WHERE ([ID] = @ID)")
		Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction) With {
			.CommandTimeout = SQLTIMEOUT
		}
		' @ID comes first, matching SetParamsUpdate.
		scCommand.Parameters.Add("@ID", SqlDbType.Int)
		scCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar)
		scCommand.Parameters.Add("@DateStart", SqlDbType.Date)
		scCommand.Parameters.Add("@DateEnd", SqlDbType.Date)
		scCommand.Parameters.Add("@PriceIncTax", SqlDbType.Decimal)
		scCommand.Parameters.Add("@Enabled", SqlDbType.Bit)
		scCommand.Parameters.Add("@IsDeleted", SqlDbType.Bit)
		Return scCommand
	End Function

	''' <summary>
	''' Creates the DELETE command.
	''' </summary>
	Protected Shared Function CreateDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		Dim strSql As String = ("DELETE FROM [PosOnSpecial]" & vbNewLine &
             "WHERE [ID] = @ID")
		Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction) With {
			.CommandTimeout = SQLTIMEOUT
		}
		scCommand.Parameters.Add("@ID", SqlDbType.Int)
		Return scCommand
	End Function

	''' <summary>
	''' Creates the bulk merge command.
	''' </summary>
	''' <remarks>Only MERGE has multiple WHEN MATCHED clauses. Most RDBs wouldn't support the MERGE functionality.</remarks>
	Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		Dim strSql As String

		' ON matches by ID. A new record carries ID 0, so it matches only if a target row has ID 0
		' and otherwise falls to NOT MATCHED BY TARGET. The NULL branch matches only rows whose ID
		' is NULL on both sides.
		strSql = (
		"DECLARE @Output TABLE([ID] INT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine &
		"MERGE INTO [PosOnSpecial] AS d" & vbNewLine &
		"USING [#Source] AS s" & vbNewLine &
		"ON (((d.[ID] IS NOT NULL AND s.[ID] IS NOT NULL AND d.[ID] = s.[ID]) OR (d.[ID] IS NULL AND s.[ID] IS NULL)))" & vbNewLine
		)

		'To split the merge instead of updating everything we need one more condition in the ON clause.
		If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
			' Partition fields add equality conditions, so only rows with equal values in those
			' columns can match. BulkMerge and BulkMergeAsync pass Nothing, so they skip this
			' branch.
			strSql &= "AND ("
			strSql &= String.Join(") AND (", astrPartitionFields.Select(
			Function(strField As String) (
				"d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)
			)
			).ToArray)
			strSql &= ")" & vbNewLine
		End If

		'Insert missing records to the target.
		If blnInsert Then
			' The insert omits [ID], so the table assigns it, and OUTPUT hands it back together
			' with the record index.
			strSql &= ("WHEN NOT MATCHED BY TARGET" & vbNewLine &
			"    THEN INSERT ([ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted])" & vbNewLine &
			"    VALUES (s.[ProductCode], s.[DateStart], s.[DateEnd], s.[PriceIncTax], s.[Enabled], s.[IsDeleted])" & vbNewLine)
		End If

		'Delete records from the target that are not present in the source.
		If blnDelete Then
			'Specify the partition to change (otherwise all would be deleted).
			If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
				strSql &= "WHEN NOT MATCHED BY SOURCE AND ("
				strSql &= String.Join(") AND (", astrPartitionFields.Select(
				Function(strField As String) (
					"d." & EscapeSqlName(strField) & " = @" & strField
				)
				).ToArray)
				strSql &= ")" & vbNewLine
			Else
				' Without partition fields every target row not found in #Source is deleted.
				strSql &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine
			End If

			strSql &= "    THEN DELETE" & vbNewLine
		End If

		If blnUpdate Then
			'Update changed records from the target that are present in the target too.
			'We need to determine which is new and which is modified. Otherwise update limited to modified only would not work.
			strSql &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine
			' Matched rows with __MODIFIED__ = 0 are left untouched and produce no OUTPUT row, so
			' they are not counted as updates.
			strSql &= "    THEN UPDATE SET d.[ProductCode] = s.[ProductCode], d.[DateStart] = s.[DateStart], d.[DateEnd] = s.[DateEnd], d.[PriceIncTax] = s.[PriceIncTax], d.[Enabled] = s.[Enabled], d.[IsDeleted] = s.[IsDeleted]" & vbNewLine
		End If

		' One OUTPUT row per inserted, updated or deleted target row, read by ProcessMerge in the
		' column order ID, action, record index. For deletes both ID and record index are NULL.
		strSql &= "OUTPUT INSERTED.[ID], $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine
		strSql &= "SELECT * FROM @Output"

		Return New SqlCommand(strSql, scConnection, stTransaction) With {
		.CommandTimeout = SQLTIMEOUT
		}
	End Function

	''' <summary>
	''' Creates the bulk delete command.
	''' </summary>
	Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		' Deletes target rows whose ID appears in #Source. IDs without a row are ignored, and a
		' repeated ID deletes its row once.
		Dim strSql As String = "DELETE d" & vbNewLine &
             "FROM [PosOnSpecial] d" & vbNewLine &
             "INNER JOIN [#Source] s ON (((d.[ID] IS NOT NULL AND s.[ID] IS NOT NULL AND d.[ID] = s.[ID]) OR (d.[ID] IS NULL AND s.[ID] IS NULL)))"

		Return New SqlCommand(strSql, scConnection, stTransaction) With {
			.CommandTimeout = SQLTIMEOUT
		}
	End Function

	''' <summary>
	''' Escapes SQL item (table or field) names.
	''' </summary>
	Protected Shared Function EscapeSqlName(ByVal strName As String) As String
		' Closing brackets are doubled; a]b becomes [a]]b].
		Return "[" & strName.Replace("]", "]]") & "]"
	End Function

	''' <summary>
	'''   Returns enabled and not deleted records.
	''' </summary>
	''' <param name="scConnection">The database connection to use.</param>
	''' <param name="stTransaction">The optional transaction to use.</param>
	''' <returns>Returns the records.</returns>
	Public Shared Function LoadAvailable(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosOnSpecial)
		' Only Enabled and IsDeleted are checked. Dates are not, so specials outside their date
		' range are included.
		Using scCommand As SqlCommand = CreateSelect({"[IsDeleted] = 0", "[Enabled] = 1"}, Nothing, Nothing, scConnection, stTransaction)
			Return LoadFromCommandList(scCommand)
		End Using
	End Function

	''' <summary>
	'''   Returns enabled and not deleted records by product code.
	''' </summary>
	''' <param name="strProductCode">The Code value to search by.</param>
	''' <param name="scConnection">The database connection to use.</param>
	''' <param name="stTransaction">The optional transaction to use.</param>
	''' <returns>Returns the records.</returns>
	Public Shared Function LoadByProductCodeAvailable(ByVal strProductCode As String, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosOnSpecial)
		' Can return several records for one code, and dates are not filtered.
		Using scCommand As SqlCommand = CreateSelect({"[IsDeleted] = 0", "[Enabled] = 1", "[ProductCode] = @ProductCode"}, {CreateParam("@ProductCode", SqlDbType.VarChar, strProductCode)}, Nothing, scConnection, stTransaction)
			Return LoadFromCommandList(scCommand)
		End Using
	End Function

	''' <summary>
	''' This object makes the record accessible by field ordinal. Can be used to determine ordinals once.
	''' </summary>
	Public NotInheritable Class Ordinals
		''' <summary>
		''' Stores the <see cref="ID"/> field ordinal.
		''' </summary>
		Public FieldID As Integer
		''' <summary>
		''' Stores the <see cref="ProductCode"/> field ordinal.
		''' </summary>
		Public FieldProductCode As Integer
		''' <summary>
		''' Stores the <see cref="DateStart"/> field ordinal.
		''' </summary>
		Public FieldDateStart As Integer
		''' <summary>
		''' Stores the <see cref="DateEnd"/> field ordinal.
		''' </summary>
		Public FieldDateEnd As Integer
		''' <summary>
		''' Stores the <see cref="PriceIncTax"/> field ordinal.
		''' </summary>
		Public FieldPriceIncTax As Integer
		''' <summary>
		''' Stores the <see cref="Enabled"/> field ordinal.
		''' </summary>
		Public FieldEnabled As Integer
		''' <summary>
		''' Stores the <see cref="IsDeleted"/> field ordinal.
		''' </summary>
		Public FieldIsDeleted As Integer

		''' <summary>
		''' Gets the ordinals from a data-reader by field names.
		''' </summary>
		Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
			'Gets field names from the data-reader.
			Dim lstFields As New List(Of String)
			' Names are lower-cased so the lookup ignores case. If two columns share a name,
			' IndexOf returns the first.
			For intReaderOrdinal As Integer = 0 To drReader.FieldCount - 1
				lstFields.Add(drReader.GetName(intReaderOrdinal).ToLower)
			Next

			'Initializes the ordinals.
			FieldID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ID").ToLower)
			' A missing column gives -1, which the reader constructor skips. With prefix "s" the
			' lookup is for "sid", "sproductcode" and so on.
			FieldProductCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "ProductCode").ToLower)
			FieldDateStart = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "DateStart").ToLower)
			FieldDateEnd = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "DateEnd").ToLower)
			FieldPriceIncTax = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PriceIncTax").ToLower)
			FieldEnabled = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Enabled").ToLower)
			FieldIsDeleted = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "IsDeleted").ToLower)
		End Sub
	End Class

	''' <summary>
	''' Stores the row count changes.
	''' </summary>
	Public Structure Changes
		''' <summary>
		''' Get the total number of changes.
		''' </summary>
		Public Total As Integer
		''' <summary>
		''' Get the number of rows inserted.
		''' </summary>
		Public Inserted As Integer
		''' <summary>
		''' Get the number of rows updated.
		''' </summary>
		Public Updated As Integer
		''' <summary>
		''' Get the number of rows deleted.
		''' </summary>
		Public Deleted As Integer

		''' <summary>
		''' Gets the number of rows changed.
		''' </summary>
		Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
			' Total is set once here; 2 inserted, 3 updated and 1 deleted give 6. Later changes to
			' the fields do not update it.
			Total = intInserted + intUpdated + intDeleted
			Inserted = intInserted
			Updated = intUpdated
			Deleted = intDeleted
		End Sub
	End Structure

	''' <summary>
	''' Asynchronously gets the count of matching records.
	''' </summary>
	Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
		Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return CInt(Await LoadFromScalarAsync(scCommand))
		End Using
	End Function

	''' <summary>
	''' Asynchronously loads all records.
	''' </summary>
	Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosOnSpecial))
		Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return Await LoadFromCommandListAsync(scCommand)
		End Using
	End Function

	''' <summary>
	''' Asynchronously loads a record.
	''' </summary>
	Public Shared Async Function LoadByIDAsync(ByVal intID As Integer, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosOnSpecial)
		Using scCommand As SqlCommand = CreateSelect({"[ID] = @ID"}, {CreateParam("@ID", SqlDbType.Int, intID)}, Nothing, scConnection, stTransaction)
			Return Await LoadFromCommandAsync(scCommand)
		End Using
	End Function

	''' <summary>
	''' Asynchronously saves the record.
	''' </summary>
	Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
		' Same flow as the blocking Save, with each database call awaited.
		If m_blnIsNew Then
			Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(scCommand)
				'Load returned value from database.
				Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
					Try
						If Await drReader.ReadAsync Then ID = CInt(drReader(0))
					Finally
						drReader.Close()
					End Try
				End Using
				'Mark as saved.
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		ElseIf m_blnIsDirty Then
			Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
				SetParamsUpdate(scCommand)
				Await scCommand.ExecuteNonQueryAsync()
				'Mark as saved.
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		End If
	End Function

	''' <summary>
	''' Asynchronously deletes the record.
	''' </summary>
	Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
		If Not m_blnIsNew Then
			Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)
				Await scCommand.ExecuteNonQueryAsync()
			End Using
		End If
	End Function

	''' <summary>
	''' Asynchronously saves the list by inserting new and updating changed values by bulk merge.
	''' </summary>
	Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsPosOnSpecial), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
		'Keep only the new and changed.
		Dim qRecords As New LinkedList(Of DbPcsPosOnSpecial)
		For Each oRecord As DbPcsPosOnSpecial In lstRecords
			' Same filter as the blocking Save; indexes in the OUTPUT refer to the filtered array.
			If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then qRecords.AddLast(oRecord)
		Next
		'Merge the changed.
		Return Await BulkMergeAsync(qRecords.ToArray, True, True, False, scConnection, stTransaction)
	End Function

	''' <summary>
	''' Asynchronously synchronizes the list by inserting new, updating changed and deleting removed values by bulk merge.
	''' </summary>
	Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsPosOnSpecial), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
		' Like Sync, a partial or empty list deletes every other row.
		Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
	End Function

	''' <summary>
	''' Asynchronously deletes the list by bulk delete.
	''' </summary>
	Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsPosOnSpecial), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
		Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)
	End Function

	''' <summary>
	''' Asynchronously merges records into the database.
	''' </summary>
	Protected Shared Async Function BulkMergeAsync(ByVal atRecords As DbPcsPosOnSpecial(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)

		Dim oChanges As Changes
		Dim oException As Exception = Nothing

		'Create temp table.
		Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

		' Same temp-table lifecycle as BulkMerge; the final drop here calls the blocking
		' DropSourceTempTable.
		Try

			'Upload records to the temp table.
			Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

			'Create and execute the merge command.
			Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				oChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
			End Using

		Catch oEx As Exception
			oException = oEx
		Finally
			'If we do not have a transaction and an exception occured, then the temp table was already dropped.
			If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
		End Try

		'Throw en exception if occured.
		If oException IsNot Nothing Then Throw oException

		For Each oRecord As DbPcsPosOnSpecial In atRecords
			oRecord.m_blnIsNew = False
			oRecord.m_blnIsDirty = False
		Next

		Return oChanges

	End Function

	''' <summary>
	''' Asynchronously delete records from the database.
	''' </summary>
	Protected Shared Async Function BulkDeleteAsync(ByVal atRecords As DbPcsPosOnSpecial(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Integer)

		Dim oException As Exception = Nothing
		Dim drRow As DataRow

		'Create temp table.
		Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

		' Same lifecycle as BulkDelete, awaiting the upload and the delete.
		Try

			'Create the table to upload.
			Using dtTable As DataTable = CreateBulkDeleteTable()

				'Add records to the data table.
				For Each oRecord As DbPcsPosOnSpecial In atRecords
					drRow = dtTable.NewRow()
					oRecord.SetRowDelete(drRow)
					dtTable.Rows.Add(drRow)
				Next

				'Upload records to the database.
				Using bcCopier As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.[Default], stTransaction)

					'Set the target into the source temp table.
					bcCopier.DestinationTableName = "#Source"

					'Define the column mapping.
					For Each dcColumn As DataColumn In dtTable.Columns
						bcCopier.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
					Next

					'Upload records into the temp table.
					Await bcCopier.WriteToServerAsync(dtTable)

				End Using
			End Using

			'Create and execute the delete command.
			Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
				Return Await scDelete.ExecuteNonQueryAsync()
			End Using

		Catch oEx As Exception
			oException = oEx
		Finally
			'If we do not have a transaction and an exception occured, then the temp table was already dropped.
			If oException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
		End Try

		'Throw en exception if occured.
		If oException IsNot Nothing Then Throw oException

	End Function

	''' <summary>
	''' Asynchronously processes the merge command and sets the merge flags for new records.
	''' </summary>
	Protected Shared Async Function ProcessMergeAsync(ByVal atRecords As DbPcsPosOnSpecial(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)

		Dim intInserted As Integer, intUpdated As Integer, intDeleted As Integer

		Using drReader As SqlDataReader = Await scMerge.ExecuteReaderAsync
			Try
				' Same OUTPUT handling as ProcessMerge: a NULL record index marks a deleted row.
				While Await drReader.ReadAsync

					'Assign Ids to the records inserted.
					If Not drReader.IsDBNull(2) Then atRecords(CInt(drReader(2))).ID = CInt(drReader(0))

					'Count by actions.
					Select Case CStr(drReader(1)).ToLowerInvariant
						Case "insert" : intInserted += 1
						Case "update" : intUpdated += 1
						Case "delete" : intDeleted += 1
					End Select
				End While
			Finally
				drReader.Close()
			End Try
		End Using

		Return New Changes(intInserted, intUpdated, intDeleted)

	End Function

	''' <summary>
	''' Asynchronously uploads the new records to a temp table.
	''' </summary>
	Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords As DbPcsPosOnSpecial(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
		Dim drRow As DataRow

		'Create the table to upload.
		Using dtTable As DataTable = CreateBulkMergeTable()

			'Add records to the data table.
			For Each oRecord As DbPcsPosOnSpecial In atRecords
				drRow = dtTable.NewRow()
				oRecord.SetRowMerge(drRow)
				dtTable.Rows.Add(drRow)
			Next

			'Upload records to the database.
			Using bcCopier As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.[Default], stTransaction)

				'Set the target into the source temp table.
				bcCopier.DestinationTableName = "#Source"

				'Define the column mapping.
				For Each dcColumn As DataColumn In dtTable.Columns
					bcCopier.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
				Next

				'Upload records into the temp table.
				Await bcCopier.WriteToServerAsync(dtTable)
			End Using
		End Using
	End Function

	''' <summary>
	''' Asynchronously creates the temp source table.
	''' </summary>
	Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
		Dim strSql As String = "CREATE TABLE [#Source] ([ID] INT, [ProductCode] VARCHAR(MAX), [DateStart] DATE, [DateEnd] DATE, [PriceIncTax] DECIMAL(29,9), [Enabled] BIT, [IsDeleted] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
		Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync
		End Using
	End Function

	''' <summary>
	''' Asynchronously creates the temp source table.
	''' </summary>
	Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
		Dim strSql As String = "CREATE TABLE [#Source] ([ID] INT)"
		Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync
		End Using
	End Function

	''' <summary>
	''' Asynchronously drops the temp source table.
	''' </summary>
	Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
		Dim strSql As String = "DROP TABLE [#Source]"
		Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync
		End Using
	End Function

	''' <summary>
	''' Asynchronously loads record(s) from a command by executing scalar.
	''' </summary>
	Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlCommand) As Task(Of Object)
		Return Await scCommand.ExecuteScalarAsync
	End Function

	''' <summary>
	''' Asynchronously loads a single record from a command by executing reader. The Reader will be closed automatically at the end.
	''' </summary>
	Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlCommand) As Task(Of DbPcsPosOnSpecial)
		Dim oRecord As DbPcsPosOnSpecial = Nothing
		Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
			Try
				' Returns Nothing when the query yields no row.
				If Await drReader.ReadAsync Then oRecord = New DbPcsPosOnSpecial(drReader)
			Finally
				drReader.Close()
			End Try
		End Using
		Return oRecord
	End Function

	''' <summary>
	''' Asynchronously loads record(s) from a command by executing reader. The Reader will be closed automatically at the end.
	''' </summary>
	Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlCommand) As Task(Of List(Of DbPcsPosOnSpecial))
		Dim lstRecords As New List(Of DbPcsPosOnSpecial)
		Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
			Try
				While Await drReader.ReadAsync
					lstRecords.Add(New DbPcsPosOnSpecial(drReader))
				End While
			Finally
				drReader.Close()
			End Try
		End Using
		Return lstRecords
	End Function

End Class
