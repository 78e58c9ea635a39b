Imports System.Data.SqlClient

Public Class DbPcsPackage
	Implements System.ComponentModel.INotifyPropertyChanged

	' Constants
	Public Const SQLTIMEOUT As Integer = 30
	''' <summary>
	''' Flag column of the merge temp table; it must match [__MODIFIED__] in the CREATE TABLE text
	''' and the DataTable from CreateBulkMergeTable, because the MERGE update branch filters on it.
	''' </summary>
	Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"


	' Variables
	Private m_strfldPackageCode As String
	Private m_strfldPackageDescription As String
	Private m_shtfldPackageButtonSet As Nullable(Of Short)
	Private m_blnfldPackageActive As Boolean
	Private m_decfldPackageTare As Nullable(Of Decimal)

	''' <summary>
	''' True only for objects from the public parameterless constructor, until an insert or bulk
	''' merge succeeds; records read from a reader start False, so they are only ever updated or
	''' deleted.
	''' </summary>
	Private m_blnIsNew As Boolean
	''' <summary>
	''' Set by every setter except the key's when the value really changes, and cleared by
	''' successful saves; it selects UPDATE in Save and fills [__MODIFIED__] in bulk merges.
	''' </summary>
	Private m_blnIsDirty As Boolean


	' Properties
	Public Property fldPackageCode() As String
		Get
			Return m_strfldPackageCode
		End Get
		Set(ByVal value As String)
			' Object.Equals treats two Nothing values as equal, so assigning the same code raises
			' no event; this setter leaves the dirty flag alone, so changing only the code of a
			' loaded record makes Save send nothing.
			If Not Object.Equals(m_strfldPackageCode, value) Then
				m_strfldPackageCode = value
				' This record is primary key
				RaisePropertyChanged("fldPackageCode")
			End If
		End Set
	End Property

	Public Property fldPackageDescription() As String
		Get
			Return m_strfldPackageDescription
		End Get
		Set(ByVal value As String)
			' Only a real change marks the record dirty and notifies; assigning the current value
			' again changes nothing.
			If Not Object.Equals(m_strfldPackageDescription, value) Then
				m_strfldPackageDescription = value
				m_blnIsDirty = True
				RaisePropertyChanged("fldPackageDescription")
			End If
		End Set
	End Property

	Public Property fldPackageButtonSet() As Nullable(Of Short)
		Get
			Return m_shtfldPackageButtonSet
		End Get
		Set(ByVal value As Nullable(Of Short))
			' Equals compares the boxed nullable values: Nothing to Nothing is no change, while
			' Nothing to 0 is a change and marks the record dirty.
			If Not Object.Equals(m_shtfldPackageButtonSet, value) Then
				m_shtfldPackageButtonSet = value
				m_blnIsDirty = True
				RaisePropertyChanged("fldPackageButtonSet")
			End If
		End Set
	End Property

	Public Property fldPackageActive() As Boolean
		Get
			Return m_blnfldPackageActive
		End Get
		Set(ByVal value As Boolean)
			If Not Object.Equals(m_blnfldPackageActive, value) Then
				m_blnfldPackageActive = value
				m_blnIsDirty = True
				RaisePropertyChanged("fldPackageActive")
			End If
		End Set
	End Property

	Public Property fldPackageTare() As Nullable(Of Decimal)
		Get
			Return m_decfldPackageTare
		End Get
		Set(ByVal value As Nullable(Of Decimal))
			' Decimal equality compares values, not scale, so assigning 1.50 when the field holds
			' 1.5 is not a change and leaves the dirty flag as it was.
			If Not Object.Equals(m_decfldPackageTare, value) Then
				m_decfldPackageTare = value
				m_blnIsDirty = True
				RaisePropertyChanged("fldPackageTare")
			End If
		End Set
	End Property


	''' <summary>
	''' Only this constructor marks a record as new, so Save on an object built here issues an
	''' INSERT even if no property was set.
	''' </summary>
	Public Sub New()
		m_blnIsNew = True
	End Sub

	''' <summary>
	''' Bracketed column names in the same order as the select list in CreateSelect and the
	''' positional reads in the reader constructor.
	''' </summary>
	Public Shared ReadOnly EscapedSelectFields As String() = {
		"[fldPackageCode]",
		"[fldPackageDescription]",
		"[fldPackageButtonSet]",
		"[fldPackageActive]",
		"[fldPackageTare]"
	}

	''' <summary>
	''' Reads by position, so the reader's columns must follow CreateSelect's order: code,
	''' description, button set, active, tare. Description and active are converted without an
	''' IsDBNull check and expect non-null values, while button set and tare map DBNull to Nothing.
	''' The new flag stays False, so the record counts as existing.
	''' </summary>
	Protected Sub New(ByVal drReader As SqlClient.SqlDataReader)
		m_strfldPackageCode = CStr(drReader(0))
		m_strfldPackageDescription = CStr(drReader(1))
		m_shtfldPackageButtonSet = If(Not drReader.IsDBNull(2), CShort(drReader(2)), CType(Nothing, Nullable(Of Short)))
		m_blnfldPackageActive = CBool(drReader(3))
		m_decfldPackageTare = If(Not drReader.IsDBNull(4), CDec(drReader(4)), CType(Nothing, Nullable(Of Decimal)))
	End Sub

	''' <summary>
	''' Uses the positions found by Ordinals, so the reader may have any column order or extra
	''' columns; a field whose ordinal is -1 is skipped and keeps its default, Nothing or False for
	''' active.
	''' </summary>
	Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
		If oOrdinals.FieldfldPackageCode > -1 Then m_strfldPackageCode = CStr(drReader(oOrdinals.FieldfldPackageCode))
		If oOrdinals.FieldfldPackageDescription > -1 Then m_strfldPackageDescription = CStr(drReader(oOrdinals.FieldfldPackageDescription))
		If oOrdinals.FieldfldPackageButtonSet > -1 Then m_shtfldPackageButtonSet = If(Not drReader.IsDBNull(oOrdinals.FieldfldPackageButtonSet), CShort(drReader(oOrdinals.FieldfldPackageButtonSet)), CType(Nothing, Nullable(Of Short)))
		If oOrdinals.FieldfldPackageActive > -1 Then m_blnfldPackageActive = CBool(drReader(oOrdinals.FieldfldPackageActive))
		If oOrdinals.FieldfldPackageTare > -1 Then m_decfldPackageTare = If(Not drReader.IsDBNull(oOrdinals.FieldfldPackageTare), CDec(drReader(oOrdinals.FieldfldPackageTare)), CType(Nothing, Nullable(Of Decimal)))
	End Sub

	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	''' <summary>
	''' Raised synchronously from the setters after the backing field already holds the new value.
	''' </summary>
	Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
		RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(strPropertyName))
	End Sub


	''' <summary>
	''' Indexes follow the Add order in CreateInsert. If(nullable, DBNull.Value) sends the value
	''' when present and DBNull otherwise, since SqlParameter treats a Nothing value as not
	''' supplied.
	''' </summary>
	Protected Sub SetParamsInsert(
	ByVal scCommand As SqlClient.SqlCommand)
		scCommand.Parameters(0).Value = m_strfldPackageCode
		scCommand.Parameters(1).Value = m_strfldPackageDescription
		scCommand.Parameters(2).Value = If(m_shtfldPackageButtonSet, DBNull.Value)
		scCommand.Parameters(3).Value = m_blnfldPackageActive
		scCommand.Parameters(4).Value = If(m_decfldPackageTare, DBNull.Value)

	End Sub

	Protected Sub SetParamsUpdate(
	ByVal scCommand As SqlClient.SqlCommand)
		scCommand.Parameters(0).Value = m_strfldPackageCode
		scCommand.Parameters(1).Value = m_strfldPackageDescription
		scCommand.Parameters(2).Value = If(m_shtfldPackageButtonSet, DBNull.Value)
		scCommand.Parameters(3).Value = m_blnfldPackageActive
		scCommand.Parameters(4).Value = If(m_decfldPackageTare, DBNull.Value)

	End Sub

	''' <summary>
	''' CreateDelete adds a single parameter, the code, at index 0.
	''' </summary>
	Protected Sub SetParamsDelete(
	ByVal scCommand As SqlClient.SqlCommand)
		scCommand.Parameters(0).Value = m_strfldPackageCode
	End Sub

	''' <summary>
	''' Indexes follow CreateBulkMergeTable; index 5 carries the dirty flag into [__MODIFIED__],
	''' which decides whether a matched row is updated by the MERGE.
	''' </summary>
	Protected Sub SetRowMerge(
	ByVal drRow As DataRow)
		drRow(0) = m_strfldPackageCode
		drRow(1) = m_strfldPackageDescription
		drRow(2) = If(m_shtfldPackageButtonSet, DBNull.Value)
		drRow(3) = m_blnfldPackageActive
		drRow(4) = If(m_decfldPackageTare, DBNull.Value)
		drRow(5) = m_blnIsDirty
	End Sub

	''' <summary>
	''' Only the key travels for a bulk delete, matching the one-column table from
	''' CreateBulkDeleteTable.
	''' </summary>
	Protected Sub SetRowDelete(
	ByVal drRow As DataRow)
		drRow(0) = m_strfldPackageCode
	End Sub


	''' <summary>
	''' Counts of MERGE output rows by action, returned by the bulk save and sync methods.
	''' </summary>
	Public Structure Changes
		Public Total As Integer
		Public Inserted As Integer
		Public Updated As Integer
		Public Deleted As Integer

		Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)

			' Example: 2 inserted, 1 updated and 3 deleted give Total 6.
			Me.Total = intInserted + intUpdated + intDeleted
			Me.Inserted = intInserted
			Me.Updated = intUpdated
			Me.Deleted = intDeleted
		End Sub
	End Structure

	Public Shared Function GetCount(
	ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Integer

		' COUNT(*) over the whole table, with no filter or parameters.
		Using scCommand As SqlClient.SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return CInt(LoadFromScalar(scCommand))
		End Using
	End Function


	Public Shared Function LoadAll(
	ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As List(Of DbPcsPackage)

		' No filter or sort is passed, so row order is whatever the server returns.
		Using scCommand As SqlClient.SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return LoadFromCommandList(scCommand)
		End Using
	End Function

	Public Shared Function LoadByID(ByVal strfldPackageCode As String,
	ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As DbPcsPackage

		' Returns Nothing when no row has this code; if several rows match, only the first is
		' read.
		Using scCommand As SqlClient.SqlCommand = CreateSelect({"[fldPackageCode] = @fldPackageCode"},
		 {CreateParam("@fldPackageCode", SqlDbType.VarChar, strfldPackageCode)}, Nothing, scConnection, stTransaction)
			Return LoadFromCommand(scCommand)
		End Using
	End Function


	Public Sub Save(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing)
		' New wins over dirty: a new record is always inserted, with every column value it
		' currently holds.
		If m_blnIsNew Then
			Using scCommand As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(scCommand)
				scCommand.ExecuteNonQuery()
				' Flags clear only after ExecuteNonQuery returns, so if the command throws, the
				' record keeps its state and a later Save tries the same statement again.
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		ElseIf m_blnIsDirty Then
			' A record that is neither new nor dirty causes no database call at all.
			Using scCommand As SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)
				SetParamsUpdate(scCommand)
				scCommand.ExecuteNonQuery()
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		End If
	End Sub

	Public Sub Delete(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing)
		' A record never saved has no row to remove, so nothing is sent; the flags are left as
		' they are after the delete.
		If Not m_blnIsNew Then
			Using scCommand As SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)
				scCommand.ExecuteNonQuery()
			End Using
		End If
	End Sub


	''' <summary>
	''' Only new or dirty records are uploaded, and the merge inserts and updates but never deletes.
	''' Example: from three records, one new, one dirty and one unchanged, two rows go to [#Source],
	''' and the result could be Inserted 1, Updated 1. An empty list still creates and drops the
	''' temp table.
	''' </summary>
	Public Shared Function Save(ByVal lstRecords As List(Of DbPcsPackage), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes

		Dim lnkRecords As LinkedList(Of DbPcsPackage) = New LinkedList(Of DbPcsPackage)

		For Each oRecord In lstRecords
			If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then lnkRecords.AddLast(oRecord)
		Next

		Return BulkMerge(lnkRecords.ToArray(), True, True, False, scConnection, stTransaction)
	End Function

	''' <summary>
	''' Sends every record, and the delete branch removes every [Package] row whose code is absent
	''' from the list, so passing a partial list deletes the rest of the table. Matched records that
	''' are not dirty are left as they are, because their [__MODIFIED__] is 0.
	''' </summary>
	Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsPackage), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
		Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
	End Function

	''' <summary>
	''' Deletes rows whose code matches any record's code; the count is rows affected on the server,
	''' which can differ from the list length when codes are missing or repeated.
	''' </summary>
	Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsPackage), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
		Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
	End Function


	''' <summary>
	''' The temp table must exist before the bulk copy, and every step must use the same connection,
	''' since [#Source] is local to that session. The create runs outside Try, so if it fails
	''' nothing is dropped.
	''' </summary>
	Protected Shared Function BulkMerge(ByVal atRecords As DbPcsPackage(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes

		Dim oResult As Changes
		Dim oException As Exception = Nothing

		CreateMergeSourceTempTable(scConnection, stTransaction)

		Try
			' From here on, failures are caught so that cleanup can run before the exception is
			' rethrown.
			UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

			' The merge text carries no parameters; all data comes from [#Source].
			Using oCommand As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				oResult = ProcessMerge(atRecords, oCommand, scConnection, stTransaction)
			End Using
		Catch ex As Exception
			oException = ex
		Finally
			' After an error inside a caller's transaction, the drop is skipped and [#Source]
			' stays on the connection; on success, or with no transaction, it is dropped.
			If oException Is Nothing OrElse stTransaction Is Nothing Then
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try

		' Rethrown only after cleanup, and when that happens the record flags below are not
		' touched.
		If oException IsNot Nothing Then Throw oException

		' Every record passed in is marked saved, including ones the merge matched but did not
		' update.
		For Each o In atRecords
			o.m_blnIsNew = False
			o.m_blnIsDirty = False
		Next

		Return oResult
	End Function

	''' <summary>
	''' Same create, upload, run and drop order as BulkMerge, but with the key-only temp table and a
	''' join DELETE.
	''' </summary>
	Protected Shared Function BulkDelete(ByVal atRecords As DbPcsPackage(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Integer

		Dim intResult As Integer
		Dim oException As Exception = Nothing

		CreateDeleteSourceTempTable(scConnection, stTransaction)

		Try
			Using oTable As DataTable = CreateBulkDeleteTable()
				Dim oRow As DataRow

				For Each o In atRecords
					oRow = oTable.NewRow()
					o.SetRowDelete(oRow)
					oTable.Rows.Add(oRow)
				Next

				' Passing the caller's transaction lets the copy reach the temp table created
				' under it; columns are mapped by name.
				Using oBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)

					oBulkCopy.DestinationTableName = "#Source"

					For Each oColumn As DataColumn In oTable.Columns
						oBulkCopy.ColumnMappings.Add(
							New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
					Next

					oBulkCopy.WriteToServer(oTable)
				End Using
			End Using

			Using oCommand As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
				' Rows removed by the join delete, returned to the caller.
				intResult = oCommand.ExecuteNonQuery()
			End Using
		Catch ex As Exception
			oException = ex
		Finally
			If oException Is Nothing OrElse stTransaction Is Nothing Then
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try

		If oException IsNot Nothing Then Throw oException

		Return intResult
	End Function


	''' <summary>
	''' Counts rows from the MERGE's OUTPUT. $action values are lowered before matching, and any
	''' other value is ignored. Example: rows INSERT, INSERT, UPDATE give Inserted 2, Updated 1,
	''' Deleted 0 and Total 3.
	''' </summary>
	Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsPackage(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes

		Dim intInserted As Integer, intUpdated As Integer, intDeleted As Integer

		Using oReader As SqlDataReader = scMerge.ExecuteReader()

			Try
				While oReader.Read()

					Select Case CStr(oReader(0)).ToLowerInvariant()
						Case "insert"
							intInserted += 1

						Case "update"
							intUpdated += 1

						Case "delete"
							intDeleted += 1
					End Select
				End While
			Finally
				oReader.Close()
			End Try
		End Using

		Return New Changes(intInserted, intUpdated, intDeleted)
	End Function

	''' <summary>
	''' Fills one DataTable row per record and bulk copies them; [__RecordIndex__] is not a
	''' DataTable column, so the name mapping leaves it to the server's identity.
	''' </summary>
	Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords As DbPcsPackage(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

		Using oTable As DataTable = CreateBulkMergeTable()

			Dim oRow As DataRow

			For Each o In atRecords
				oRow = oTable.NewRow()
				o.SetRowMerge(oRow)
				oTable.Rows.Add(oRow)
			Next

			Using oBulkCopy As New SqlBulkCopy(
				scConnection, SqlBulkCopyOptions.Default, stTransaction)

				oBulkCopy.DestinationTableName = "#Source"

				For Each oColumn As DataColumn In oTable.Columns
					oBulkCopy.ColumnMappings.Add(
						New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
				Next

				oBulkCopy.WriteToServer(oTable)
			End Using
		End Using
	End Sub

	''' <summary>
	''' [__RecordIndex__] is an identity starting at 0 and rising by 1 per row, and the OUTPUT
	''' clause reads it. [__MODIFIED__] is NOT NULL, so each uploaded row needs a flag, which
	''' SetRowMerge writes. Creating fails if [#Source] already exists on this connection.
	''' </summary>
	Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

		Dim strCommand As String = "CREATE TABLE [#Source] ([fldPackageCode] VARCHAR(MAX), [fldPackageDescription] VARCHAR(MAX), [fldPackageButtonSet] SMALLINT, [fldPackageActive] BIT, [fldPackageTare] MONEY, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

		Using oCommand As New SqlCommand(strCommand, scConnection, stTransaction)
			oCommand.CommandTimeout = SQLTIMEOUT
			oCommand.ExecuteNonQuery()
		End Using
	End Sub

	''' <summary>
	''' Key-only source for BulkDelete; it shares the name [#Source] with the merge table, so only
	''' one bulk operation can hold it on a connection at a time.
	''' </summary>
	Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

		Dim strCommand As String = "CREATE TABLE [#Source] ([fldPackageCode] VARCHAR(MAX))"

		Using oCommand As New SqlCommand(strCommand, scConnection, stTransaction)
			oCommand.CommandTimeout = SQLTIMEOUT
			oCommand.ExecuteNonQuery()
		End Using
	End Sub

	''' <summary>
	''' Fails if [#Source] does not exist, which is why callers reach it only after a successful
	''' create.
	''' </summary>
	Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

		Dim strCommand As String = "DROP TABLE [#Source]"

		Using oCommand As New SqlCommand(strCommand, scConnection, stTransaction)
			oCommand.CommandTimeout = SQLTIMEOUT
			oCommand.ExecuteNonQuery()
		End Using
	End Sub

	''' <summary>
	''' Column names must match [#Source], because the bulk copy maps by name; the DataTable's own
	''' name plays no part in the copy.
	''' </summary>
	Protected Shared Function CreateBulkMergeTable() As DataTable

		Dim oTable As New DataTable("Package")

		With oTable.Columns
			.Add("fldPackageCode", GetType(String))
			.Add("fldPackageDescription", GetType(String))
			.Add("fldPackageButtonSet", GetType(Int16))
			.Add("fldPackageActive", GetType(Boolean))
			.Add("fldPackageTare", GetType(Decimal))
			.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
		End With

		Return oTable
	End Function

	Protected Shared Function CreateBulkDeleteTable() As DataTable

		Dim oTable As New DataTable("Package")

		With oTable.Columns
			.Add("fldPackageCode", GetType(String))
		End With

		Return oTable
	End Function

	''' <summary>
	''' Returns the first column of the first row as a raw object, COUNT(*) for GetCount.
	''' </summary>
	Protected Shared Function LoadFromScalar(
	ByVal scCommand As SqlClient.SqlCommand) As Object

		Return scCommand.ExecuteScalar()
	End Function

	''' <summary>
	''' Builds at most one record, from the first row, using the positional constructor.
	''' </summary>
	Protected Shared Function LoadFromCommand(
	ByVal scCommand As SqlClient.SqlCommand) As DbPcsPackage

		Dim oRecord As DbPcsPackage = Nothing

		Using drReader As SqlClient.SqlDataReader = scCommand.ExecuteReader()
			Try
				If drReader.Read() Then oRecord = New DbPcsPackage(drReader)
			Finally
				drReader.Close()
			End Try
		End Using

		Return oRecord
	End Function

	''' <summary>
	''' One record per row, each through the positional constructor, so the command's select list
	''' must follow CreateSelect's order.
	''' </summary>
	Protected Shared Function LoadFromCommandList(
	ByVal scCommand As SqlClient.SqlCommand) As List(Of DbPcsPackage)

		Dim lstRecords As New List(Of DbPcsPackage)

		Using drReader As SqlClient.SqlDataReader = scCommand.ExecuteReader()
			Try
				While drReader.Read()
					lstRecords.Add(New DbPcsPackage(drReader))
				End While
			Finally
				drReader.Close()
			End Try
		End Using

		Return lstRecords
	End Function

	''' <summary>
	''' No Size is set, so the provider infers it from the value.
	''' </summary>
	Protected Shared Function CreateParam(
	ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlClient.SqlParameter

		Return New SqlClient.SqlParameter(strName, sdtType) With {.Value = objValue}
	End Function

	''' <summary>
	''' Each filter string becomes one parenthesised term joined by AND. Example: {"a = 1", "b = 2"}
	''' gives WHERE (a = 1) AND (b = 2) on two lines. Filter text is inserted as given, so values
	''' belong in aspParams.
	''' </summary>
	Protected Shared Function CreateCount(ByVal astrWhere As String(),
	ByVal aspParams As SqlClient.SqlParameter(), ByVal scConnection As SqlClient.SqlConnection,
	ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand

		Dim strCommand As String = "SELECT COUNT(*)" & vbNewLine & "FROM [Package]"

		If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
			strCommand &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
		End If

		Dim scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)

		scCommand.CommandTimeout = SQLTIMEOUT

		If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
			scCommand.Parameters.AddRange(aspParams)
		End If

		Return scCommand
	End Function

	Protected Shared Function CreateSelect(ByVal astrWhere As String(),
	ByVal aspParams As SqlClient.SqlParameter(), ByVal astrSort As String(), ByVal scConnection As SqlClient.SqlConnection,
	ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand

		Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
	End Function

	''' <summary>
	''' A negative limit omits TOP; 0 gives TOP (0), which returns no rows; 5 gives SELECT TOP (5).
	''' Sort strings are joined with commas after ORDER BY.
	''' </summary>
	Protected Shared Function CreateSelect(ByVal astrWhere As String(),
	ByVal aspParams As SqlClient.SqlParameter(), ByVal astrSort As String(), ByVal intLimit As Integer, ByVal scConnection As SqlClient.SqlConnection,
	ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand

		Dim strCommand As String
		If intLimit < 0 Then
			strCommand = "SELECT "
		Else
			strCommand = "SELECT TOP (" & intLimit & ") "
		End If

		strCommand &= "[fldPackageCode], [fldPackageDescription], [fldPackageButtonSet], [fldPackageActive], [fldPackageTare]" & vbNewLine & "FROM [Package]"

		If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
			strCommand &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
		End If

		If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
			strCommand &= vbNewLine & "ORDER BY " & String.Join(", ", astrSort)
		End If

		Dim scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)

		scCommand.CommandTimeout = SQLTIMEOUT

		If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
			scCommand.Parameters.AddRange(aspParams)
		End If

		Return scCommand
	End Function

	''' <summary>
	''' Parameters are added in the index order that SetParamsInsert fills; the key is inserted as a
	''' supplied value.
	''' </summary>
	Protected Shared Function CreateInsert(
	ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand

		Dim strCommand As String = "INSERT INTO [Package] ([fldPackageCode], [fldPackageDescription], [fldPackageButtonSet], [fldPackageActive], [fldPackageTare])" & vbNewLine &
			"VALUES (@fldPackageCode, @fldPackageDescription, @fldPackageButtonSet, @fldPackageActive, @fldPackageTare)"

		Dim scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

		With scCommand.Parameters
			.Add("@fldPackageCode", SqlDbType.VarChar)
			.Add("@fldPackageDescription", SqlDbType.VarChar)
			.Add("@fldPackageButtonSet", SqlDbType.SmallInt)
			.Add("@fldPackageActive", SqlDbType.Bit)
			.Add("@fldPackageTare", SqlDbType.Money)
		End With

		Return scCommand
	End Function

	''' <summary>
	''' The key appears only in WHERE, so this UPDATE never changes it.
	''' </summary>
	Protected Shared Function CreateUpdate(
	ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand

		Dim strCommand As String = "UPDATE [Package]" & vbNewLine &
			"SET [fldPackageDescription] = @fldPackageDescription, [fldPackageButtonSet] = @fldPackageButtonSet, [fldPackageActive] = @fldPackageActive, [fldPackageTare] = @fldPackageTare" & vbNewLine &
			"WHERE ([fldPackageCode] = @fldPackageCode)"

		Dim scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

		With scCommand.Parameters
			.Add("@fldPackageCode", SqlDbType.VarChar)
			.Add("@fldPackageDescription", SqlDbType.VarChar)
			.Add("@fldPackageButtonSet", SqlDbType.SmallInt)
			.Add("@fldPackageActive", SqlDbType.Bit)
			.Add("@fldPackageTare", SqlDbType.Money)
		End With

		Return scCommand
	End Function

	Protected Shared Function CreateDelete(
	ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand

		' Delete ignores the affected count, so a code with no matching row raises no error.
		Dim strCommand As String = "DELETE FROM [Package]" & vbNewLine &
		 "WHERE [fldPackageCode] = @fldPackageCode"

		Dim scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

		With scCommand.Parameters
			.Add("@fldPackageCode", SqlDbType.VarChar)
		End With

		Return scCommand
	End Function

	''' <summary>
	''' Each of the three flags adds its WHEN branch. Rows match when both codes are non-null and
	''' equal under the database default collation, or when both are NULL.
	''' </summary>
	Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean,
	ByVal astrPartitionFields As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

		Dim strCommand As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine &
			"MERGE INTO [Package] AS d" & vbNewLine &
			"USING [#Source] AS s" & vbNewLine &
			"ON (((d.[fldPackageCode] IS NOT NULL AND s.[fldPackageCode] IS NOT NULL AND d.[fldPackageCode] COLLATE DATABASE_DEFAULT = s.[fldPackageCode] COLLATE DATABASE_DEFAULT) OR (d.[fldPackageCode] IS NULL AND s.[fldPackageCode] IS NULL)))" & vbNewLine

		' Optional extra equality terms appended to the ON condition; BulkMerge and BulkMergeAsync
		' both pass Nothing.
		If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
			strCommand &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(
			Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbNewLine
		End If

		If blnInsert Then
			strCommand &= "WHEN NOT MATCHED BY TARGET" & vbNewLine &
				"    THEN INSERT ([fldPackageCode], [fldPackageDescription], [fldPackageButtonSet], [fldPackageActive], [fldPackageTare])" & vbNewLine &
				"    VALUES (s.[fldPackageCode], s.[fldPackageDescription], s.[fldPackageButtonSet], s.[fldPackageActive], s.[fldPackageTare])" & vbNewLine
		End If

		' With partition fields, the delete is limited to target rows whose fields equal @-named
		' parameters, which the caller must add to the command. Without them, every unmatched
		' target row is deleted.
		If blnDelete Then
			If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
				strCommand &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(
				Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbNewLine
			Else
				strCommand &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine
			End If

			strCommand &= "    THEN DELETE" & vbNewLine
		End If

		If blnUpdate Then
			' The unqualified flag column exists only in the source, so only rows uploaded with
			' the dirty flag are updated; the key column is never written.
			strCommand &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine
			strCommand &= "    THEN UPDATE SET d.[fldPackageDescription] = s.[fldPackageDescription], d.[fldPackageButtonSet] = s.[fldPackageButtonSet], d.[fldPackageActive] = s.[fldPackageActive], d.[fldPackageTare] = s.[fldPackageTare]" & vbNewLine
		End If

		' Each action row goes into @Output with its source row index, which is NULL for deletes
		' that have no source row. The final SELECT returns those rows for ProcessMerge to count.
		strCommand &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine & "SELECT * FROM @Output"

		Return New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
	End Function

	''' <summary>
	''' Removes each [Package] row whose code matches a [#Source] code, under the same collation and
	''' NULL rules as the merge; a target row is deleted once even if its code was uploaded twice.
	''' </summary>
	Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand

		Dim strCommand As String = "DELETE d" & vbNewLine &
			"FROM [Package] d" & vbNewLine &
			"INNER JOIN [#Source] s ON (((d.[fldPackageCode] IS NOT NULL AND s.[fldPackageCode] IS NOT NULL AND d.[fldPackageCode] COLLATE DATABASE_DEFAULT = s.[fldPackageCode] COLLATE DATABASE_DEFAULT) OR (d.[fldPackageCode] IS NULL AND s.[fldPackageCode] IS NULL)))"

		Return New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
	End Function

	''' <summary>
	''' Doubles closing brackets before wrapping. Example: a]b becomes [a]]b].
	''' </summary>
	Protected Shared Function EscapeSqlName(ByVal strName As String) As String

		Return "[" & strName.Replace("]", "]]") & "]"
	End Function


	''' <summary>
	''' Positions of this class's five fields in an arbitrary reader, used by the ordinal
	''' constructor.
	''' </summary>
	Public NotInheritable Class Ordinals
		Public FieldfldPackageCode As Integer
		Public FieldfldPackageDescription As Integer
		Public FieldfldPackageButtonSet As Integer
		Public FieldfldPackageActive As Integer
		Public FieldfldPackageTare As Integer

		''' <summary>
		''' Names are compared lower-cased, so lookup ignores case; IndexOf gives -1 for a missing
		''' column and the first position when a name repeats. Example: columns Id,
		''' PkgFldPackageCode with prefix Pkg give FieldfldPackageCode 1 and -1 for the other four.
		''' </summary>
		Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)

			Dim lstFields As New List(Of String)

			For i = 0 To drReader.FieldCount - 1
				lstFields.Add(drReader.GetName(i).ToLower())
			Next

			FieldfldPackageCode = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPackageCode").ToLower())
			FieldfldPackageDescription = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPackageDescription").ToLower())
			FieldfldPackageButtonSet = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPackageButtonSet").ToLower())
			FieldfldPackageActive = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPackageActive").ToLower())
			FieldfldPackageTare = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "fldPackageTare").ToLower())
		End Sub
	End Class

	''' <summary>
	''' Same as GetCount, with the scalar read awaited.
	''' </summary>
	Public Shared Async Function GetCountAsync(
	ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Integer)

		Using scCommand As SqlClient.SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return CInt(Await LoadFromScalarAsync(scCommand))
		End Using
	End Function

	Public Shared Async Function LoadAllAsync(
	ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of List(Of DbPcsPackage))

		Using scCommand As SqlClient.SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return Await LoadFromCommandListAsync(scCommand)
		End Using
	End Function

	Public Shared Async Function LoadByIDAsync(ByVal strfldPackageCode As String,
	ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of DbPcsPackage)

		Using scCommand As SqlClient.SqlCommand = CreateSelect({"[fldPackageCode] = @fldPackageCode"},
		 {CreateParam("@fldPackageCode", SqlDbType.VarChar, strfldPackageCode)}, Nothing, scConnection, stTransaction)
			Return Await LoadFromCommandAsync(scCommand)
		End Using
	End Function

	''' <summary>
	''' Same branch and flag rules as Save; flags clear only after the awaited command completes.
	''' </summary>
	Public Async Function SaveAsync(
	ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task

		If m_blnIsNew Then
			Using scCommand As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(scCommand)
				Await scCommand.ExecuteNonQueryAsync()
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		ElseIf m_blnIsDirty Then
			Using scCommand As SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)
				SetParamsUpdate(scCommand)
				Await scCommand.ExecuteNonQueryAsync()
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		End If
	End Function

	Public Async Function DeleteAsync(
	ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task

		If Not m_blnIsNew Then
			Using scCommand As SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)
				Await scCommand.ExecuteNonQueryAsync()
			End Using
		End If
	End Function

	''' <summary>
	''' Same filtering as the synchronous Save: only new or dirty records reach the merge.
	''' </summary>
	Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsPackage), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)

		Dim lnkRecords As LinkedList(Of DbPcsPackage) = New LinkedList(Of DbPcsPackage)

		For Each oRecord In lstRecords
			If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then lnkRecords.AddLast(oRecord)
		Next

		Return Await BulkMergeAsync(lnkRecords.ToArray(), True, True, False, scConnection, stTransaction)
	End Function

	''' <summary>
	''' Like Sync, this deletes every table row whose code is not in the list.
	''' </summary>
	Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsPackage), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
		Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
	End Function

	Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsPackage), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
		Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
	End Function


	''' <summary>
	''' Same order and cleanup rule as BulkMerge; the drop in Finally runs through the synchronous
	''' DropSourceTempTable.
	''' </summary>
	Protected Shared Async Function BulkMergeAsync(ByVal atRecords As DbPcsPackage(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)

		Dim oResult As Changes
		Dim oException As Exception = Nothing

		Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

		Try
			Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

			Using oCommand As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				oResult = Await ProcessMergeAsync(atRecords, oCommand, scConnection, stTransaction)
			End Using
		Catch ex As Exception
			oException = ex
		Finally
			If oException Is Nothing OrElse stTransaction Is Nothing Then
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try

		If oException IsNot Nothing Then Throw oException

		For Each o In atRecords
			o.m_blnIsNew = False
			o.m_blnIsDirty = False
		Next

		Return oResult
	End Function

	''' <summary>
	''' Mirrors BulkDelete with awaited create, copy and delete; cleanup also drops synchronously.
	''' </summary>
	Protected Shared Async Function BulkDeleteAsync(ByVal atRecords As DbPcsPackage(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Integer)

		Dim intResult As Integer
		Dim oException As Exception = Nothing

		Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

		Try
			Using oTable As DataTable = CreateBulkDeleteTable()
				Dim oRow As DataRow

				For Each o In atRecords
					oRow = oTable.NewRow()
					o.SetRowDelete(oRow)
					oTable.Rows.Add(oRow)
				Next

				Using oBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)

					oBulkCopy.DestinationTableName = "#Source"

					For Each oColumn As DataColumn In oTable.Columns
						oBulkCopy.ColumnMappings.Add(
							New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
					Next

					Await oBulkCopy.WriteToServerAsync(oTable)
				End Using
			End Using

			Using oCommand As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
				intResult = Await oCommand.ExecuteNonQueryAsync()
			End Using
		Catch ex As Exception
			oException = ex
		Finally
			If oException Is Nothing OrElse stTransaction Is Nothing Then
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try

		If oException IsNot Nothing Then Throw oException

		Return intResult
	End Function

	''' <summary>
	''' Same counting as ProcessMerge, with awaited execution and reads.
	''' </summary>
	Protected Shared Async Function ProcessMergeAsync(ByVal atRecords As DbPcsPackage(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)

		Dim intInserted As Integer, intUpdated As Integer, intDeleted As Integer

		Using oReader As SqlDataReader = Await scMerge.ExecuteReaderAsync()

			Try
				While Await oReader.ReadAsync()

					Select Case CStr(oReader(0)).ToLowerInvariant()
						Case "insert"
							intInserted += 1

						Case "update"
							intUpdated += 1

						Case "delete"
							intDeleted += 1
					End Select
				End While
			Finally
				oReader.Close()
			End Try
		End Using

		Return New Changes(intInserted, intUpdated, intDeleted)
	End Function

	''' <summary>
	''' Same table layout and name mapping as UploadMergeRecordsToTemp, with the copy awaited.
	''' </summary>
	Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords As DbPcsPackage(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task

		Using oTable As DataTable = CreateBulkMergeTable()

			Dim oRow As DataRow

			For Each o In atRecords
				oRow = oTable.NewRow()
				o.SetRowMerge(oRow)
				oTable.Rows.Add(oRow)
			Next

			Using oBulkCopy As New SqlBulkCopy(
				scConnection, SqlBulkCopyOptions.Default, stTransaction)

				oBulkCopy.DestinationTableName = "#Source"

				For Each oColumn As DataColumn In oTable.Columns
					oBulkCopy.ColumnMappings.Add(
						New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
				Next

				Await oBulkCopy.WriteToServerAsync(oTable)
			End Using
		End Using
	End Function

	''' <summary>
	''' Same text as CreateMergeSourceTempTable; both must stay in step with CreateBulkMergeTable.
	''' </summary>
	Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task

		Dim strCommand As String = "CREATE TABLE [#Source] ([fldPackageCode] VARCHAR(MAX), [fldPackageDescription] VARCHAR(MAX), [fldPackageButtonSet] SMALLINT, [fldPackageActive] BIT, [fldPackageTare] MONEY, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

		Using oCommand As New SqlCommand(strCommand, scConnection, stTransaction)
			oCommand.CommandTimeout = SQLTIMEOUT
			Await oCommand.ExecuteNonQueryAsync()
		End Using
	End Function

	''' <summary>
	''' Same key-only table as CreateDeleteSourceTempTable.
	''' </summary>
	Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task

		Dim strCommand As String = "CREATE TABLE [#Source] ([fldPackageCode] VARCHAR(MAX))"

		Using oCommand As New SqlCommand(strCommand, scConnection, stTransaction)
			oCommand.CommandTimeout = SQLTIMEOUT
			Await oCommand.ExecuteNonQueryAsync()
		End Using
	End Function

	''' <summary>
	''' Awaited form of DropSourceTempTable.
	''' </summary>
	Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task

		Dim strCommand As String = "DROP TABLE [#Source]"

		Using oCommand As New SqlCommand(strCommand, scConnection, stTransaction)
			oCommand.CommandTimeout = SQLTIMEOUT
			Await oCommand.ExecuteNonQueryAsync()
		End Using
	End Function

	''' <summary>
	''' Awaited ExecuteScalar, returning the raw first value.
	''' </summary>
	Protected Shared Async Function LoadFromScalarAsync(
	ByVal scCommand As SqlClient.SqlCommand) As Task(Of Object)

		Return Await scCommand.ExecuteScalarAsync()
	End Function

	''' <summary>
	''' Returns Nothing when the command yields no row.
	''' </summary>
	Protected Shared Async Function LoadFromCommandAsync(
	ByVal scCommand As SqlClient.SqlCommand) As Task(Of DbPcsPackage)

		Dim oRecord As DbPcsPackage = Nothing

		Using drReader As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync()
			Try
				If Await drReader.ReadAsync() Then oRecord = New DbPcsPackage(drReader)
			Finally
				drReader.Close()
			End Try
		End Using

		Return oRecord
	End Function

	''' <summary>
	''' Same positional reading as LoadFromCommandList, with rows read asynchronously.
	''' </summary>
	Protected Shared Async Function LoadFromCommandListAsync(
	ByVal scCommand As SqlClient.SqlCommand) As Task(Of List(Of DbPcsPackage))

		Dim lstRecords As New List(Of DbPcsPackage)

		Using drReader As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync()
			Try
				While Await drReader.ReadAsync()
					lstRecords.Add(New DbPcsPackage(drReader))
				End While
			Finally
				drReader.Close()
			End Try
		End Using

		Return lstRecords
	End Function

End Class
