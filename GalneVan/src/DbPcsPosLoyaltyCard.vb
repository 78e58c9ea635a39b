' Maps rows of the PosLoyaltyCards SQL Server table to objects that track whether they are new or
' changed, and reads and writes them through SqlClient, both synchronously and asynchronously.
' Single records go through Save and Delete, which choose INSERT, UPDATE or DELETE from the IsNew
' and IsDirty flags and fill positional parameters from the fields. Lists go through a session
' temp table named #Source: records are copied into a DataTable, bulk-copied to #Source, then a
' MERGE or a joined DELETE runs against the real table, and the temp table is dropped. The MERGE
' outputs one row per action, which is counted into a Changes value, and record flags are cleared
' only after the whole sequence succeeds. Every command shares the connection and optional
' transaction passed in, and #Source exists on that connection only between its create and drop.
Option Strict On
Option Explicit On
Imports System.ComponentModel

Public Class DbPcsPosLoyaltyCard
	Implements INotifyPropertyChanged

	''' <summary>
	''' Raised by the property setters through RaisePropertyChanged, and only when Object.Equals
	''' reports that the new value differs from the stored one; the constructors write the fields
	''' directly and so raise nothing.
	''' </summary>
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' CommandTimeout is in seconds, so 30 allows 30 seconds for each command that
	''' uses it.
	''' </summary>
	Public Const SQLTIMEOUT As Integer = 30

	'************************************************************************************
	'	Constants	
	'************************************************************************************
	Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"


	'************************************************************************************
	'	Private member variables	
	'************************************************************************************
	Private m_gCardID As Guid
	Private m_strCardNumber As String
	Private m_blnCardActive As Boolean
	Private m_lngCardBalance As Long
	Private m_dCardCreatedDate As DateTime
	Private m_dCardIssuedDate As Nullable(Of DateTime)
	Private m_intCustomerID As Nullable(Of Integer)
	Private m_strNotes As String
	''' <summary>
	''' True only for objects made by the parameterless constructor. While set, Save and SaveAsync
	''' INSERT instead of UPDATE, Delete sends no command, and the list Save always includes the
	''' record. It is cleared after a successful insert, update or bulk merge.
	''' </summary>
	Private m_blnIsNew As Boolean
	''' <summary>
	''' Set by every setter except CardID's whenever the value changes. It makes Save issue an
	''' UPDATE, selects records for the list Save, and is written to the __MODIFIED__ column so that
	''' the MERGE updates only matched rows flagged 1.
	''' </summary>
	Private m_blnIsDirty As Boolean

	''' <summary>
	''' Holds the same bracketed columns, in the same order, as CreateSelect's column list and as
	''' positions 0 to 7 read by the protected reader constructor; reordering one without the others
	''' shifts values into the wrong fields.
	''' </summary>
	Public Shared ReadOnly EscapedSelectFields As String() = {"[CardID]", "[CardNumber]", "[CardActive]", "[CardBalance]", "[CardCreatedDate]", "[CardIssuedDate]", "[CustomerID]", "[Notes]"}


	'************************************************************************************
	'	Properties	
	'************************************************************************************
	Public Property CardID As Guid
		Get
			Return m_gCardID
		End Get
		Set(Value As Guid)
			' Unlike the other setters, this one does not set m_blnIsDirty. Changing only the key
			' of a loaded record therefore leaves Save with nothing to do. For a new record, the
			' changed key is simply the value the INSERT writes.
			If Not Object.Equals(m_gCardID, Value) Then
				m_gCardID = Value
				RaisePropertyChanged("CardID")
			End If
		End Set
	End Property

	Public Property CardNumber As String
		Get
			Return m_strCardNumber
		End Get
		Set(Value As String)
			' Object.Equals compares the values, so reassigning an equal string, including Nothing
			' to Nothing, neither marks the record dirty nor raises PropertyChanged.
			If Not Object.Equals(m_strCardNumber, Value) Then
				m_strCardNumber = Value
				m_blnIsDirty = True
				RaisePropertyChanged("CardNumber")
			End If
		End Set
	End Property

	Public Property CardActive As Boolean
		Get
			Return m_blnCardActive
		End Get
		Set(Value As Boolean)
			If Not Object.Equals(m_blnCardActive, Value) Then
				m_blnCardActive = Value
				m_blnIsDirty = True
				RaisePropertyChanged("CardActive")
			End If
		End Set
	End Property

	Public Property CardBalance As Long
		Get
			Return m_lngCardBalance
		End Get
		Set(Value As Long)
			If Not Object.Equals(m_lngCardBalance, Value) Then
				m_lngCardBalance = Value
				m_blnIsDirty = True
				RaisePropertyChanged("CardBalance")
			End If
		End Set
	End Property

	Public Property CardCreatedDate As DateTime
		Get
			Return m_dCardCreatedDate
		End Get
		Set(Value As DateTime)
			If Not Object.Equals(m_dCardCreatedDate, Value) Then
				m_dCardCreatedDate = Value
				m_blnIsDirty = True
				RaisePropertyChanged("CardCreatedDate")
			End If
		End Set
	End Property

	Public Property CardIssuedDate As Nullable(Of DateTime)
		Get
			Return m_dCardIssuedDate
		End Get
		Set(Value As Nullable(Of DateTime))
			' Boxing an empty Nullable gives Nothing, and Object.Equals treats two Nothings as
			' equal, so clearing an already empty date is a no-op.
			If Not Object.Equals(m_dCardIssuedDate, Value) Then
				m_dCardIssuedDate = Value
				m_blnIsDirty = True
				RaisePropertyChanged("CardIssuedDate")
			End If
		End Set
	End Property

	Public Property CustomerID As Nullable(Of Integer)
		Get
			Return m_intCustomerID
		End Get
		Set(Value As Nullable(Of Integer))
			If Not Object.Equals(m_intCustomerID, Value) Then
				m_intCustomerID = Value
				m_blnIsDirty = True
				RaisePropertyChanged("CustomerID")
			End If
		End Set
	End Property

	Public Property Notes As String
		Get
			Return m_strNotes
		End Get
		Set(Value As String)
			If Not Object.Equals(m_strNotes, Value) Then
				m_strNotes = Value
				m_blnIsDirty = True
				RaisePropertyChanged("Notes")
			End If
		End Set
	End Property

	'************************************************************************************
	'	Constructors	
	'************************************************************************************
	Public Sub New()
		' A fresh GUID gives the new record its key on the client, so the INSERT and any later
		' MERGE match on CardID without reading a generated value back.
		m_gCardID = Guid.NewGuid()
		' Only this constructor marks a record new. Records built from a reader start with both
		' flags False, which Save treats as nothing to write.
		m_blnIsNew = True
	End Sub

	Protected Sub New(drReader As SqlClient.SqlDataReader)
		' Reads by fixed position, so the reader's columns must come in the order CreateSelect
		' emits: CardID, CardNumber, CardActive, CardBalance, CardCreatedDate, CardIssuedDate,
		' CustomerID, Notes. LoadFromCommand and LoadFromCommandList rely on this.
		Me.m_gCardID = CType(drReader.Item(0), Guid)
		Me.m_strCardNumber = CType(drReader.Item(1), String)
		Me.m_blnCardActive = CType(drReader.Item(2), Boolean)
		Me.m_lngCardBalance = CType(drReader.Item(3), Long)
		Me.m_dCardCreatedDate = CType(drReader.Item(4), DateTime)
		' Only the two Nullable fields check IsDBNull; a database NULL in them becomes an empty
		' Nullable instead of a cast error.
		Me.m_dCardIssuedDate = If(Not drReader.IsDBNull(5), New Nullable(Of DateTime)(CType(drReader.Item(5), DateTime)), New Nullable(Of DateTime)())
		Me.m_intCustomerID = If(Not drReader.IsDBNull(6), New Nullable(Of Integer)(CType(drReader.Item(6), Integer)), New Nullable(Of Integer)())
		Me.m_strNotes = CType(drReader.Item(7), String)
	End Sub

	''' <summary>
	''' Lets callers read records by column name from any result set, such as a join. Each field is
	''' filled only when Ordinals found its column (an index above -1). A missing column leaves the
	''' field at its type default, for example Nothing for CardNumber and Guid.Empty for CardID.
	''' Neither flag is set, so the record counts as loaded and clean.
	''' </summary>
	Public Sub New(drReader As SqlClient.SqlDataReader, oOrdinals As Ordinals)
		If oOrdinals.FieldCardID > -1 Then Me.m_gCardID = CType(drReader.Item(oOrdinals.FieldCardID), Guid)
		If oOrdinals.FieldCardNumber > -1 Then Me.m_strCardNumber = CType(drReader.Item(oOrdinals.FieldCardNumber), String)
		If oOrdinals.FieldCardActive > -1 Then Me.m_blnCardActive = CType(drReader.Item(oOrdinals.FieldCardActive), Boolean)
		If oOrdinals.FieldCardBalance > -1 Then Me.m_lngCardBalance = CType(drReader.Item(oOrdinals.FieldCardBalance), Long)
		If oOrdinals.FieldCardCreatedDate > -1 Then Me.m_dCardCreatedDate = CType(drReader.Item(oOrdinals.FieldCardCreatedDate), DateTime)
		If oOrdinals.FieldCardIssuedDate > -1 Then Me.m_dCardIssuedDate = If(Not drReader.IsDBNull(oOrdinals.FieldCardIssuedDate), New Nullable(Of DateTime)(CType(drReader.Item(oOrdinals.FieldCardIssuedDate), DateTime)), New Nullable(Of DateTime)())
		If oOrdinals.FieldCustomerID > -1 Then Me.m_intCustomerID = If(Not drReader.IsDBNull(oOrdinals.FieldCustomerID), New Nullable(Of Integer)(CType(drReader.Item(oOrdinals.FieldCustomerID), Integer)), New Nullable(Of Integer)())
		If oOrdinals.FieldNotes > -1 Then Me.m_strNotes = CType(drReader.Item(oOrdinals.FieldNotes), String)
	End Sub

	Protected Sub RaisePropertyChanged(strPropertyName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
	End Sub


	'************************************************************************************
	'	Methods for writing updates to the database
	'************************************************************************************
	Protected Sub SetParamsInsert(scCommand As SqlClient.SqlCommand)
		' Parameter positions follow the Add order in CreateInsert (0 = @CardID through 7 =
		' @Notes), not the names, so the two must stay in step. Empty Nullables are sent as
		' DBNull.Value so the column is written as NULL.
		scCommand.Parameters.Item(0).Value = m_gCardID
		scCommand.Parameters.Item(1).Value = m_strCardNumber
		scCommand.Parameters.Item(2).Value = m_blnCardActive
		scCommand.Parameters.Item(3).Value = m_lngCardBalance
		scCommand.Parameters.Item(4).Value = m_dCardCreatedDate
		scCommand.Parameters.Item(5).Value = If(m_dCardIssuedDate.HasValue, CObj(m_dCardIssuedDate.Value), DBNull.Value)
		scCommand.Parameters.Item(6).Value = If(m_intCustomerID.HasValue, CObj(m_intCustomerID.Value), DBNull.Value)
		scCommand.Parameters.Item(7).Value = m_strNotes
	End Sub

	Protected Sub SetParamsUpdate(scCommand As SqlClient.SqlCommand)
		' CreateUpdate adds its parameters in the same order as CreateInsert, so index 0 is still
		' @CardID even though the SQL uses it only in the WHERE clause.
		scCommand.Parameters.Item(0).Value = m_gCardID
		scCommand.Parameters.Item(1).Value = m_strCardNumber
		scCommand.Parameters.Item(2).Value = m_blnCardActive
		scCommand.Parameters.Item(3).Value = m_lngCardBalance
		scCommand.Parameters.Item(4).Value = m_dCardCreatedDate
		scCommand.Parameters.Item(5).Value = If(m_dCardIssuedDate.HasValue, CObj(m_dCardIssuedDate.Value), DBNull.Value)
		scCommand.Parameters.Item(6).Value = If(m_intCustomerID.HasValue, CObj(m_intCustomerID.Value), DBNull.Value)
		scCommand.Parameters.Item(7).Value = m_strNotes
	End Sub

	Protected Sub SetParamsDelete(scCommand As SqlClient.SqlCommand)
		' Only the key is bound, because CreateDelete declares that single parameter.
		scCommand.Parameters.Item(0).Value = m_gCardID
	End Sub

	Protected Sub SetRowMerge(drRow As DataRow)
		' Fills a row of the DataTable built by CreateBulkMergeTable by position. Index 8 is the
		' __MODIFIED__ column, which the temp table declares NOT NULL; it carries the dirty flag
		' that the MERGE tests before updating. A new record whose properties were never set
		' writes 0 there but is still inserted, because the insert branch ignores the flag.
		drRow.Item(0) = m_gCardID
		drRow.Item(1) = m_strCardNumber
		drRow.Item(2) = m_blnCardActive
		drRow.Item(3) = m_lngCardBalance
		drRow.Item(4) = m_dCardCreatedDate
		drRow.Item(5) = If(m_dCardIssuedDate.HasValue, CObj(m_dCardIssuedDate.Value), DBNull.Value)
		drRow.Item(6) = If(m_intCustomerID.HasValue, CObj(m_intCustomerID.Value), DBNull.Value)
		drRow.Item(7) = m_strNotes
		drRow.Item(8) = m_blnIsDirty
	End Sub

	Protected Sub SetRowDelete(drRow As DataRow)
		' Matches the single CardID column of CreateBulkDeleteTable and of the delete temp table.
		drRow.Item(0) = m_gCardID
	End Sub

	'************************************************************************************
	'	Methods for reading from the database
	'************************************************************************************
	Public Shared Function GetCount(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
		' No filter is passed, so every row is counted. COUNT(*) comes back as an Integer boxed in
		' Object, which CType unboxes.
		Using scSelect As SqlClient.SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return CType(LoadFromScalar(scSelect), Integer)
		End Using
	End Function

	Public Shared Function LoadAll(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As List(Of DbPcsPosLoyaltyCard)
		' Has no filter, sort or limit, so the SELECT returns all rows in whatever order the
		' server chooses.
		Using scSelect As SqlClient.SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return LoadFromCommandList(scSelect)
		End Using
	End Function

	Public Shared Function LoadByID(gCardID As Guid, scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As DbPcsPosLoyaltyCard
		' The key goes in as a typed UniqueIdentifier parameter, not as SQL text. The result is
		' Nothing when no row has that CardID.
		Using scSelect As SqlClient.SqlCommand = CreateSelect({"[CardID] = @CardID"}, {CreateParam("@CardID", SqlDbType.UniqueIdentifier, gCardID)}, Nothing, scConnection, stTransaction)
			Return LoadFromCommand(scSelect)
		End Using
	End Function


	'************************************************************************************
	'	Methods for writing changes to the database
	'************************************************************************************
	Public Sub Save(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing)
		' New takes priority over dirty: a new record is always inserted with every field, even if
		' nothing was set. A loaded record that is not dirty causes no database call at all. Flags
		' are cleared only after ExecuteNonQuery returns, so a failed command leaves them as they
		' were and Save can run again.
		If m_blnIsNew Then
			Using scInsert As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(scInsert)
				scInsert.ExecuteNonQuery()
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		ElseIf m_blnIsDirty Then
			Using scUpdate As SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)
				SetParamsUpdate(scUpdate)
				scUpdate.ExecuteNonQuery()
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		End If
	End Sub

	Public Sub Delete(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing)
		' A new record has never been written, so there is nothing to delete and no command is
		' sent. The flags are left unchanged in either case.
		If Not m_blnIsNew Then
			Using scDelete As SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scDelete)
				scDelete.ExecuteNonQuery()
			End Using
		End If
	End Sub

	'************************************************************************************
	'	Utility methods for bulk updates
	'************************************************************************************
	Public Shared Function Save(lstRecords As List(Of DbPcsPosLoyaltyCard), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
		' Collects only records that are new or dirty, so clean ones are neither uploaded nor
		' counted. Insert and update are enabled but delete is not, so rows missing from the list
		' are kept. An empty selection still creates, merges and drops #Source, and returns zero
		' changes.
		Dim llModified As New LinkedList(Of DbPcsPosLoyaltyCard)
		For Each oRecord As DbPcsPosLoyaltyCard In lstRecords
			If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llModified.AddLast(oRecord)
		Next
		Return BulkMerge(llModified.ToArray(), True, True, False, scConnection, stTransaction)
	End Function

	Public Shared Function Sync(lstRecords As List(Of DbPcsPosLoyaltyCard), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
		' Uploads every record and enables all three MERGE branches with no partition fields, so
		' the table ends up holding exactly the listed CardIDs. Table rows absent from the list
		' are deleted; for an empty list that is every row. Example: the table holds B, C and D,
		' and the list has new A, dirty B and clean C. The MERGE inserts A, updates B, leaves C
		' because its flag is 0, and deletes D, giving Inserted 1, Updated 1, Deleted 1 and Total
		' 3.
		Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
	End Function

	Public Shared Function Delete(lstRecords As List(Of DbPcsPosLoyaltyCard), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
		' Deletes by CardID only, whether or not a record is new. The result is the number of
		' table rows removed, so CardIDs not in the table add nothing.
		Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
	End Function

	''' <summary>
	''' The steps must run in order on the same connection and transaction: #Source must exist
	''' before the bulk copy, and the MERGE reads it. The create runs outside the Try, so if it
	''' fails there is no table to drop and the error propagates directly.
	''' </summary>
	Protected Shared Function BulkMerge(atRecords As DbPcsPosLoyaltyCard(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Changes
		Dim oChanges As Changes
		Dim oEx As Exception = Nothing

		'Create the source temp table
		CreateMergeSourceTempTable(scConnection, stTransaction)

		' The Catch oEx below stores the exception in the local declared above instead of a new
		' variable. This lets Finally see whether an error happened and lets the method rethrow it
		' after cleanup.
		Try
			UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

			Using scMerge As SqlClient.SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				oChanges = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
			End Using
		Catch oEx
		Finally
			'Drop the source temp table
			If oEx Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
		End Try
		' The exception is rethrown only after the drop decision, so the caller gets the original
		' error and the records keep their flags. When a transaction was given and an error
		' occurred, the drop was skipped; rolling back that transaction also undoes the CREATE
		' TABLE of #Source.
		If oEx IsNot Nothing Then Throw oEx

		'Success - flag all records being clean
		For Each oRecord As DbPcsPosLoyaltyCard In atRecords
			' Every uploaded record is marked clean, including records the MERGE did not touch,
			' such as clean records passed to Sync.
			oRecord.m_blnIsNew = False
			oRecord.m_blnIsDirty = False
		Next
		Return oChanges
	End Function

	''' <summary>
	''' Follows the same create, upload, run and drop pattern as BulkMerge, but #Source holds only
	''' CardIDs and the work is a DELETE joined to it.
	''' </summary>
	Protected Shared Function BulkDelete(atRecords As DbPcsPosLoyaltyCard(), scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Integer
		Dim oEx As Exception = Nothing

		'Create the source temp table
		CreateDeleteSourceTempTable(scConnection, stTransaction)

		Try
			Using odtRecords As DataTable = CreateBulkDeleteTable()
				Dim odrRow As DataRow
				For Each oRecord As DbPcsPosLoyaltyCard In atRecords
					odrRow = odtRecords.NewRow()
					oRecord.SetRowDelete(odrRow)
					odtRecords.Rows.Add(odrRow)
				Next

				' The bulk copy runs on the caller's connection and transaction, which it needs in
				' order to reach the session's #Source temp table.
				Using oBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
					oBulkCopy.DestinationTableName = "#Source"
					For Each odcColumn As DataColumn In odtRecords.Columns
						oBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(odcColumn.ColumnName, odcColumn.ColumnName))
					Next
					oBulkCopy.WriteToServer(odtRecords)
				End Using
			End Using

			'Execute the delete
			Using scDeleteExisting As SqlClient.SqlCommand = CreateBulkDelete(scConnection, stTransaction)
				' Returns the affected-row count from the DELETE; the Finally block still decides
				' on the drop before the value reaches the caller.
				Return scDeleteExisting.ExecuteNonQuery()
			End Using
		Catch oEx
		Finally
			'Drop the source temp table
			If oEx Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
		End Try
		If oEx IsNot Nothing Then Throw oEx
	End Function


	Protected Shared Function ProcessMerge(atRecords As DbPcsPosLoyaltyCard(), scMerge As SqlClient.SqlCommand, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Changes
		Dim intInserted As Integer
		Dim intUpdated As Integer
		Dim intDeleted As Integer
		Using drResults As SqlClient.SqlDataReader = scMerge.ExecuteReader()
			Try
				Do While drResults.Read()
					Select Case CType(drResults.Item(0), String).ToLowerInvariant()
						Case "insert" : intInserted += 1
						Case "update" : intUpdated += 1
						Case "delete" : intDeleted += 1
					End Select
				Loop
			Finally
				drResults.Close()
			End Try
		End Using
		Return New Changes(intInserted, intUpdated, intDeleted)
	End Function

	Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsPosLoyaltyCard(), scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
		'Create the data table for upload
		Using odtRecords As DataTable = CreateBulkMergeTable()
			Dim odrRow As DataRow
			For Each oRecord As DbPcsPosLoyaltyCard In atRecords
				odrRow = odtRecords.NewRow()
				oRecord.SetRowMerge(odrRow)
				odtRecords.Rows.Add(odrRow)
			Next

			'Upload the data table
			Using oBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
				oBulkCopy.DestinationTableName = "#Source"
				For Each odcColumn As DataColumn In odtRecords.Columns
					' Each column is mapped by its own name, so the temp table's __RecordIndex__
					' stays unmapped and bulk copy does not write to the identity column.
					oBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(odcColumn.ColumnName, odcColumn.ColumnName))
				Next
				oBulkCopy.WriteToServer(odtRecords)
			End Using
		End Using
	End Sub

	Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
		' Column types match the parameter types used by the single-row commands, such as VARCHAR
		' for CardNumber and NVARCHAR for Notes. The # prefix makes this a session temp table
		' visible only on this connection, and creating it while one already exists in the same
		' session fails.
		Dim strCommand As String = "CREATE TABLE [#Source] ([CardID] UNIQUEIDENTIFIER, [CardNumber] VARCHAR(MAX), [CardActive] BIT, [CardBalance] BIGINT, [CardCreatedDate] DATETIME, [CardIssuedDate] DATETIME, [CustomerID] INT, [Notes] NVARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
		Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub

	Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
		' Only the key is needed to find the rows to delete.
		Dim strCommand As String = "CREATE TABLE [#Source] ([CardID] UNIQUEIDENTIFIER)"
		Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub

	Protected Shared Sub DropSourceTempTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
		' Every Finally path that drops the table calls this synchronous version, including the
		' paths in the async methods.
		Dim strCommand As String = "DROP TABLE [#Source]"
		Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub

	Protected Shared Function CreateBulkMergeTable() As DataTable
		' Column names here must equal the #Source column names, because bulk copy maps them by
		' name. The column order must match SetRowMerge's indexes 0 to 8.
		Dim odtRecords As New DataTable("PosLoyaltyCards")
		With odtRecords.Columns
			.Add("CardID", GetType(Guid))
			.Add("CardNumber", GetType(String))
			.Add("CardActive", GetType(Boolean))
			.Add("CardBalance", GetType(Long))
			.Add("CardCreatedDate", GetType(DateTime))
			.Add("CardIssuedDate", GetType(DateTime))
			.Add("CustomerID", GetType(Integer))
			.Add("Notes", GetType(String))
			.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
		End With
		Return odtRecords
	End Function

	Protected Shared Function CreateBulkDeleteTable() As DataTable
		Dim odtRecords As New DataTable("PosLoyaltyCards")
		With odtRecords.Columns
			.Add("CardID", GetType(Guid))
		End With
		Return odtRecords
	End Function

	Protected Shared Function LoadFromScalar(scCommand As SqlClient.SqlCommand) As Object
		' ExecuteScalar returns the first column of the first row, which here is the COUNT(*)
		' value.
		Return scCommand.ExecuteScalar()
	End Function

	Protected Shared Function LoadFromCommand(scCommand As SqlClient.SqlCommand) As DbPcsPosLoyaltyCard
		Dim oItem As DbPcsPosLoyaltyCard = Nothing
		Using drReader As SqlClient.SqlDataReader = scCommand.ExecuteReader()
			Try
				' Reads at most one row; any further rows are discarded when the reader closes.
				If drReader.Read() Then oItem = New DbPcsPosLoyaltyCard(drReader)
			Finally
				drReader.Close()
			End Try
		End Using
		Return oItem
	End Function

	Protected Shared Function LoadFromCommandList(scCommand As SqlClient.SqlCommand) As List(Of DbPcsPosLoyaltyCard)
		Dim lstRecords As New List(Of DbPcsPosLoyaltyCard)()
		Using drReader As SqlClient.SqlDataReader = scCommand.ExecuteReader()
			Try
				Do While drReader.Read()
					' Each row builds a record with the positional constructor, so the command
					' must select columns in CreateSelect's order.
					lstRecords.Add(New DbPcsPosLoyaltyCard(drReader))
				Loop
			Finally
				drReader.Close()
			End Try
		End Using
		Return lstRecords
	End Function


	'************************************************************************************
	'	Utility methods for SQL commands
	'************************************************************************************
	Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter(strName, sdtType) With {.Value = objValue}
	End Function

	Protected Shared Function CreateCount(astrWhere As String(), aspParams As SqlClient.SqlParameter(), scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim strCommand As String = "SELECT COUNT(*)" & vbCrLf &
			"FROM [PosLoyaltyCards]"

		' Each WHERE fragment is wrapped in parentheses and joined with AND. For example, {"a =
		' 1", "b = 2 OR c = 3"} becomes WHERE (a = 1) AND (b = 2 OR c = 3), so an OR inside one
		' fragment cannot widen the others. The fragments are raw SQL text, while values travel in
		' aspParams.
		If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then strCommand &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"

		Dim scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
		scCommand.CommandTimeout = SQLTIMEOUT
		If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)
		Return scCommand
	End Function

	Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlClient.SqlParameter(), astrSort As String(), scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		' A limit of -1 means no TOP clause.
		Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
	End Function

	Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlClient.SqlParameter(), astrSort As String(), intLimit As Integer, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim strCommand As String
		' Any negative limit omits TOP. A limit of 0 emits TOP (0), which returns no rows, and 10
		' emits SELECT TOP (10).
		If intLimit < 0 Then strCommand = "SELECT " Else strCommand = "SELECT TOP (" & intLimit & ") "
		strCommand &= "[CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes]" & vbCrLf &
			"FROM [PosLoyaltyCards]"

		If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then strCommand &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
		' Sort items are raw SQL joined by commas, for example {"[CardNumber]", "[CardBalance]
		' DESC"}.
		If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then strCommand &= vbCrLf & "ORDER BY " & String.Join(", ", astrSort)

		Dim scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
		scCommand.CommandTimeout = SQLTIMEOUT
		If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)
		Return scCommand
	End Function

	Protected Shared Function CreateInsert(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim strCommand As String = "INSERT INTO [PosLoyaltyCards] ([CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes])" & vbCrLf &
			"VALUES (@CardID, @CardNumber, @CardActive, @CardBalance, @CardCreatedDate, @CardIssuedDate, @CustomerID, @Notes)"

		' These Add calls fix the parameter order that SetParamsInsert indexes into. No sizes are
		' set, so SqlClient infers them from the values at execution.
		Dim scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
		With scCommand.Parameters
			.Add("@CardID", SqlDbType.UniqueIdentifier)
			.Add("@CardNumber", SqlDbType.VarChar)
			.Add("@CardActive", SqlDbType.Bit)
			.Add("@CardBalance", SqlDbType.BigInt)
			.Add("@CardCreatedDate", SqlDbType.DateTime)
			.Add("@CardIssuedDate", SqlDbType.DateTime)
			.Add("@CustomerID", SqlDbType.Int)
			.Add("@Notes", SqlDbType.NVarChar)
		End With
		Return scCommand
	End Function

	Protected Shared Function CreateUpdate(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim strCommand As String = "UPDATE [PosLoyaltyCards]" & vbCrLf &
			"SET [CardNumber] = @CardNumber, [CardActive] = @CardActive, [CardBalance] = @CardBalance, [CardCreatedDate] = @CardCreatedDate, [CardIssuedDate] = @CardIssuedDate, [CustomerID] = @CustomerID, [Notes] = @Notes" & vbCrLf &
			"WHERE ([CardID] = @CardID)"

		' The WHERE clause uses CardID, so the stored key decides which row is updated; an unknown
		' CardID updates zero rows without raising an error.
		Dim scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
		With scCommand.Parameters
			.Add("@CardID", SqlDbType.UniqueIdentifier)
			.Add("@CardNumber", SqlDbType.VarChar)
			.Add("@CardActive", SqlDbType.Bit)
			.Add("@CardBalance", SqlDbType.BigInt)
			.Add("@CardCreatedDate", SqlDbType.DateTime)
			.Add("@CardIssuedDate", SqlDbType.DateTime)
			.Add("@CustomerID", SqlDbType.Int)
			.Add("@Notes", SqlDbType.NVarChar)
		End With
		Return scCommand
	End Function

	Protected Shared Function CreateDelete(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim strCommand As String = "DELETE FROM [PosLoyaltyCards]" & vbCrLf &
			"WHERE [CardID] = @CardID"
		' Deleting a CardID that is not present affects zero rows and raises no error.
		Dim scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
		scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier)
		Return scCommand
	End Function

	Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields As String(), scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim strCommand As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf &
			"MERGE INTO [PosLoyaltyCards] AS d" & vbCrLf &
			"USING [#Source] AS s" & vbCrLf &
			"ON (((d.[CardID] IS NOT NULL AND s.[CardID] IS NOT NULL AND d.[CardID] = s.[CardID]) OR (d.[CardID] IS NULL AND s.[CardID] IS NULL)))" & vbCrLf

		' With partition fields, say {"CustomerID"}, the ON clause gains AND (d.[CustomerID] =
		' s.[CustomerID]), and the delete branch becomes WHEN NOT MATCHED BY SOURCE AND
		' (d.[CustomerID] = @CustomerID), which limits deletes to one partition. This method adds
		' no @ parameters, so a caller using partitions must add one per field before executing.
		If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then strCommand &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) ("d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField))).ToArray()) & ")" & vbCrLf

		If blnInsert Then
			strCommand &= "WHEN NOT MATCHED BY TARGET" & vbCrLf
			strCommand &= "    THEN INSERT ([CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes])" & vbCrLf
			strCommand &= "    VALUES (s.[CardID], s.[CardNumber], s.[CardActive], s.[CardBalance], s.[CardCreatedDate], s.[CardIssuedDate], s.[CustomerID], s.[Notes])" & vbCrLf
		End If

		If blnDelete Then
			If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
				strCommand &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) ("d." & EscapeSqlName(strField) & " = @" & strField)).ToArray()) & ")" & vbCrLf
			Else
				strCommand &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf
			End If
			strCommand &= "    THEN DELETE" & vbCrLf
		End If

		If blnUpdate Then
			' Matched rows are updated only when the uploaded __MODIFIED__ flag is 1; matched
			' clean rows get no action and no output row. CardID is left out of the SET list
			' because it is the join key.
			strCommand &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf
			strCommand &= "    THEN UPDATE SET d.[CardNumber] = s.[CardNumber], d.[CardActive] = s.[CardActive], d.[CardBalance] = s.[CardBalance], d.[CardCreatedDate] = s.[CardCreatedDate], d.[CardIssuedDate] = s.[CardIssuedDate], d.[CustomerID] = s.[CustomerID], d.[Notes] = s.[Notes]" & vbCrLf
		End If

		' $action and the source row's __RecordIndex__ are captured for each inserted, updated or
		' deleted row. A delete has no source row, so its index is NULL.
		strCommand &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
		strCommand &= "SELECT * FROM @Output"

		Return New SqlClient.SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
	End Function

	Protected Shared Function CreateBulkDelete(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		' The join uses the same NULL-aware key match as the MERGE, so a NULL CardID in #Source
		' deletes the rows whose CardID is NULL.
		Dim strCommand As String = "DELETE d" & vbCrLf &
			"FROM [PosLoyaltyCards] d" & vbCrLf &
			"INNER JOIN [#Source] s ON (((d.[CardID] IS NOT NULL AND s.[CardID] IS NOT NULL AND d.[CardID] = s.[CardID]) OR (d.[CardID] IS NULL AND s.[CardID] IS NULL)))"

		Return New SqlClient.SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
	End Function

	Protected Shared Function EscapeSqlName(strName As String) As String
		' Doubling closing brackets keeps a name inside one bracketed identifier: a]b becomes
		' [a]]b].
		Return "[" & strName.Replace("]", "]]") & "]"
	End Function

	'************************************************************************************
	'	Ordinals class
	'************************************************************************************
	Public NotInheritable Class Ordinals
		'Public members for each field, containing the ordinal of the field in the data reader
		Public FieldCardID As Integer
		Public FieldCardNumber As Integer
		Public FieldCardActive As Integer
		Public FieldCardBalance As Integer
		Public FieldCardCreatedDate As Integer
		Public FieldCardIssuedDate As Integer
		Public FieldCustomerID As Integer
		Public FieldNotes As Integer

		''' <summary>
		''' Names are lowered on both sides, so matching ignores case. IndexOf takes the first
		''' match, so with duplicate column names the leftmost wins, and a missing column gives -1.
		''' With the prefix "lc_", CardID is looked up as "lc_cardid"; a Nothing prefix is treated
		''' as empty.
		''' </summary>
		Public Sub New(drReader As SqlClient.SqlDataReader, Optional strFieldPrefix As String = Nothing)
			Dim lstColumns As New List(Of String)()
			For intCount As Integer = 0 To drReader.FieldCount - 1
				lstColumns.Add(drReader.GetName(intCount).ToLower())
			Next

			Me.FieldCardID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "CardID").ToLower())
			Me.FieldCardNumber = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "CardNumber").ToLower())
			Me.FieldCardActive = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "CardActive").ToLower())
			Me.FieldCardBalance = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "CardBalance").ToLower())
			Me.FieldCardCreatedDate = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "CardCreatedDate").ToLower())
			Me.FieldCardIssuedDate = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "CardIssuedDate").ToLower())
			Me.FieldCustomerID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "CustomerID").ToLower())
			Me.FieldNotes = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "Notes").ToLower())
		End Sub
	End Class

	''' <summary>
	''' Total is fixed at construction as the sum of the three counts, and assigning a field
	''' afterwards does not update it. Example: Changes(2, 3, 1) has Total 6.
	''' </summary>
	Public Structure Changes
		Public Total As Integer
		Public Inserted As Integer
		Public Updated As Integer
		Public Deleted As Integer

		Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
			Total = intInserted + intUpdated + intDeleted

			Inserted = intInserted
			Updated = intUpdated
			Deleted = intDeleted
		End Sub
	End Structure

	'************************************************************************************
	'	Methods for reading from the database
	'************************************************************************************
	Public Shared Async Function GetCountAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Integer)
		' Runs the same query as GetCount; the Using block disposes the command only after the
		' awaited scalar returns.
		Using scSelect As SqlClient.SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return CType(Await LoadFromScalarAsync(scSelect), Integer)
		End Using
	End Function

	Public Shared Async Function LoadAllAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosLoyaltyCard))
		Using scSelect As SqlClient.SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return Await LoadFromCommandListAsync(scSelect)
		End Using
	End Function

	Public Shared Async Function LoadByIDAsync(gCardID As Guid, scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of DbPcsPosLoyaltyCard)
		Using scSelect As SqlClient.SqlCommand = CreateSelect({"[CardID] = @CardID"}, {CreateParam("@CardID", SqlDbType.UniqueIdentifier, gCardID)}, Nothing, scConnection, stTransaction)
			Return Await LoadFromCommandAsync(scSelect)
		End Using
	End Function


	'************************************************************************************
	'	Methods for writing changes to the database
	'************************************************************************************
	Public Async Function SaveAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task
		' Makes the same decisions as Save. The flags are cleared after the awaited command
		' completes, so a faulted task leaves the record new or dirty.
		If m_blnIsNew Then
			Using scInsert As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(scInsert)
				Await scInsert.ExecuteNonQueryAsync()
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		ElseIf m_blnIsDirty Then
			Using scUpdate As SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)
				SetParamsUpdate(scUpdate)
				Await scUpdate.ExecuteNonQueryAsync()
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		End If
	End Function

	Public Async Function DeleteAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task
		' As in Delete, a record that was never inserted sends no command.
		If Not m_blnIsNew Then
			Using scDelete As SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scDelete)
				Await scDelete.ExecuteNonQueryAsync()
			End Using
		End If
	End Function


	'************************************************************************************
	'	Utility methods for bulk updates
	'************************************************************************************
	Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsPosLoyaltyCard), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Changes)
		' Filters the same way as the synchronous list Save, then awaits the merge.
		Dim llModified As New LinkedList(Of DbPcsPosLoyaltyCard)
		For Each oRecord As DbPcsPosLoyaltyCard In lstRecords
			If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then llModified.AddLast(oRecord)
		Next
		Return Await BulkMergeAsync(llModified.ToArray(), True, True, False, scConnection, stTransaction)
	End Function

	Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsPosLoyaltyCard), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Changes)
		Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
	End Function

	Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsPosLoyaltyCard), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Integer)
		Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
	End Function

	''' <summary>
	''' Mirrors BulkMerge step for step, awaiting the create, upload and merge. The drop in Finally
	''' uses the synchronous DropSourceTempTable, so it blocks the calling thread for that one
	''' command.
	''' </summary>
	Protected Shared Async Function BulkMergeAsync(atRecords As DbPcsPosLoyaltyCard(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task(Of Changes)
		Dim oEx As Exception = Nothing
		Dim oChanges As Changes

		'Create the source temp table
		Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

		Try
			Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

			Using scMerge As SqlClient.SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				oChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
			End Using
		Catch oEx
		Finally
			'Drop the source temp table
			If oEx Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
		End Try
		' The stored exception is rethrown here, outside the Try and after cleanup, so the loop
		' below that clears flags runs only on success.
		If oEx IsNot Nothing Then Throw oEx

		'Success - flag all records being clean
		For Each oRecord As DbPcsPosLoyaltyCard In atRecords
			oRecord.m_blnIsNew = False
			oRecord.m_blnIsDirty = False
		Next
		Return oChanges
	End Function

	''' <summary>
	''' Mirrors BulkDelete with an awaited create, bulk copy and delete; the count from the DELETE
	''' becomes the task's result.
	''' </summary>
	Protected Shared Async Function BulkDeleteAsync(atRecords As DbPcsPosLoyaltyCard(), scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task(Of Integer)
		Dim oEx As Exception = Nothing

		'Create the source temp table
		Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

		Try
			Using odtRecords As DataTable = CreateBulkDeleteTable()
				Dim odrRow As DataRow
				For Each oRecord As DbPcsPosLoyaltyCard In atRecords
					odrRow = odtRecords.NewRow()
					oRecord.SetRowDelete(odrRow)
					odtRecords.Rows.Add(odrRow)
				Next

				Using oBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
					oBulkCopy.DestinationTableName = "#Source"
					For Each odcColumn As DataColumn In odtRecords.Columns
						oBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(odcColumn.ColumnName, odcColumn.ColumnName))
					Next
					Await oBulkCopy.WriteToServerAsync(odtRecords)
				End Using
			End Using

			'Execute the delete
			Using scDeleteExisting As SqlClient.SqlCommand = CreateBulkDelete(scConnection, stTransaction)
				Return Await scDeleteExisting.ExecuteNonQueryAsync()
			End Using
		Catch oEx
		Finally
			'Drop the source temp table
			If oEx Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
		End Try
		If oEx IsNot Nothing Then Throw oEx
	End Function


	Protected Shared Async Function ProcessMergeAsync(atRecords As DbPcsPosLoyaltyCard(), scMerge As SqlClient.SqlCommand, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task(Of Changes)
		Dim intInserted As Integer
		Dim intUpdated As Integer
		Dim intDeleted As Integer
		' Counts the same way as ProcessMerge, awaiting ReadAsync for each output row.
		Using drResults As SqlClient.SqlDataReader = Await scMerge.ExecuteReaderAsync()
			Try
				Do While Await drResults.ReadAsync()
					Select Case CType(drResults.Item(0), String).ToLowerInvariant()
						Case "insert" : intInserted += 1
						Case "update" : intUpdated += 1
						Case "delete" : intDeleted += 1
					End Select
				Loop
			Finally
				drResults.Close()
			End Try
		End Using
		Return New Changes(intInserted, intUpdated, intDeleted)
	End Function

	''' <summary>
	''' Uses the same DataTable and name mapping as UploadMergeRecordsToTemp, with
	''' WriteToServerAsync awaited.
	''' </summary>
	Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords As DbPcsPosLoyaltyCard(), scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task
		'Create the data table for upload
		Using odtRecords As DataTable = CreateBulkMergeTable()
			Dim odrRow As DataRow
			For Each oRecord As DbPcsPosLoyaltyCard In atRecords
				odrRow = odtRecords.NewRow()
				oRecord.SetRowMerge(odrRow)
				odtRecords.Rows.Add(odrRow)
			Next

			'Upload the data table
			Using oBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
				oBulkCopy.DestinationTableName = "#Source"
				For Each odcColumn As DataColumn In odtRecords.Columns
					oBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(odcColumn.ColumnName, odcColumn.ColumnName))
				Next
				Await oBulkCopy.WriteToServerAsync(odtRecords)
			End Using
		End Using
	End Function

	Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task
		' Must define the same columns as CreateMergeSourceTempTable, since both feed the same
		' MERGE text and bulk-copy mapping.
		Dim strCommand As String = "CREATE TABLE [#Source] ([CardID] UNIQUEIDENTIFIER, [CardNumber] VARCHAR(MAX), [CardActive] BIT, [CardBalance] BIGINT, [CardCreatedDate] DATETIME, [CardIssuedDate] DATETIME, [CustomerID] INT, [Notes] NVARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
		Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using
	End Function

	Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task
		Dim strCommand As String = "CREATE TABLE [#Source] ([CardID] UNIQUEIDENTIFIER)"
		Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using
	End Function

	Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task
		Dim strCommand As String = "DROP TABLE [#Source]"
		Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using
	End Function


	'************************************************************************************
	'	Methods for reading from the database
	'************************************************************************************
	Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlClient.SqlCommand) As Task(Of Object)
		Return Await scCommand.ExecuteScalarAsync()
	End Function

	Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlClient.SqlCommand) As Task(Of DbPcsPosLoyaltyCard)
		Dim oItem As DbPcsPosLoyaltyCard = Nothing
		Using drReader As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync()
			Try
				' Returns Nothing when the query yields no row, as LoadFromCommand does.
				If Await drReader.ReadAsync() Then oItem = New DbPcsPosLoyaltyCard(drReader)
			Finally
				drReader.Close()
			End Try
		End Using
		Return oItem
	End Function

	Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlClient.SqlCommand) As Task(Of List(Of DbPcsPosLoyaltyCard))
		Dim lstRecords As New List(Of DbPcsPosLoyaltyCard)()
		Using drReader As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync()
			Try
				' Each row uses the positional constructor, so the column order must match
				' CreateSelect.
				Do While Await drReader.ReadAsync()
					lstRecords.Add(New DbPcsPosLoyaltyCard(drReader))
				Loop
			Finally
				drReader.Close()
			End Try
		End Using
		Return lstRecords
	End Function

End Class
