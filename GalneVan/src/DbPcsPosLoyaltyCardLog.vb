' Maps rows of the PosLoyaltyCardLogs table to objects and back, with single-row reads and writes
' plus set-based bulk writes that go through a session temp table. Each instance carries two
' flags: new, set only by the parameterless constructor, and dirty, set by any setter except
' CardLogID's. Save and the shared Save use these flags to choose between insert, update or
' nothing, and the bulk paths clear both after success. Bulk merge and bulk delete follow a fixed
' order: create [#Source], bulk copy the records into it, run one MERGE or joined DELETE against
' it, then drop it. Each Async member mirrors a synchronous one, and database calls run on the
' caller's open connection and optional transaction.
Imports System.Data.SqlClient
Imports System.ComponentModel

Public Class DbPcsPosLoyaltyCardLog
	Implements INotifyPropertyChanged

	'------------------------------------------------------------------------------
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' CommandTimeout is in seconds, so 30 is 30 seconds. Every SqlCommand built in this class
	''' uses it.
	''' </summary>
	Public Const SQLTIMEOUT As Integer = 30				'timeout value for all the sql commands
	''' <summary>
	''' Names the flag column used in three places that must agree: the DataTable column from
	''' CreateBulkMergeTable, the NOT NULL BIT column written out in the CREATE TABLE text, and the
	''' WHEN MATCHED test in CreateBulkMerge. Renaming it here leaves the CREATE TABLE literal
	''' unchanged.
	''' </summary>
	Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

	''' <summary>
	''' Record key. The parameterless constructor fills it with a fresh Guid, and every single-row
	''' update, single-row delete and bulk match locates the row by it.
	''' </summary>
	Private m_gCardLogID As Guid
	Private m_gCardID As Guid
	''' <summary>
	''' Sent as DateTime2 by the single-row commands and stored as DATETIME2(7) in the merge temp
	''' table.
	''' </summary>
	Private m_dCardLogTimestamp As Date
	''' <summary>
	''' The nullable fields below are written as DBNull.Value when empty and read back as Nothing
	''' when the column is NULL.
	''' </summary>
	Private m_lngSaleID As Long?
	Private m_decCardLogDollarsEarned As Decimal?
	Private m_lngCardLogPointsEarned As Long?
	Private m_decCardLogDollarsRedeemed As Decimal?
	Private m_lngCardLogPointsRedeemed As Long?
	''' <summary>
	''' True only for objects built by New(). While it is set, Save inserts and Delete does nothing.
	''' A successful insert, update or bulk merge clears it, and objects read from a reader start
	''' with it False.
	''' </summary>
	Private m_blnIsNew As Boolean
	''' <summary>
	''' Set by the setters when a value changes. It decides whether Save runs an UPDATE, and it is
	''' copied into the __MODIFIED__ column so that the bulk MERGE updates only dirty matched rows.
	''' </summary>
	Private m_blnIsDirty As Boolean

	''' <summary>
	''' Same column order as the SELECT list in CreateSelect and the index-based reads in the
	''' protected reader constructor.
	''' </summary>
	Public Shared ReadOnly EscapedSelectFields() As String = {"[CardLogID]", "[CardID]", "[CardLogTimestamp]", "[SaleID]", "[CardLogDollarsEarned]", "[CardLogPointsEarned]", "[CardLogDollarsRedeemed]", "[CardLogPointsRedeemed]"}

	Public Property CardLogID As Guid
		Get
			Return Me.m_gCardLogID
		End Get
		Set(value As Guid)
			' Object.Equals compares boxed values, so assigning the current value raises no event.
			' This setter does not touch m_blnIsDirty, and CreateUpdate uses CardLogID only in its
			' WHERE clause.
			If Not Object.Equals(Me.m_gCardLogID, value) Then
				Me.m_gCardLogID = value
				RaisePropertyChanged("CardLogID")
			End If
		End Set
	End Property

	Public Property CardID As Guid
		Get
			Return Me.m_gCardID
		End Get
		Set(value As Guid)
			If Not Object.Equals(Me.m_gCardID, value) Then
				Me.m_gCardID = value
				Me.m_blnIsDirty = True
				RaisePropertyChanged("CardID")
			End If
		End Set
	End Property

	Public Property CardLogTimestamp As Date
		Get
			Return Me.m_dCardLogTimestamp
		End Get
		Set(value As Date)
			If Not Object.Equals(Me.m_dCardLogTimestamp, value) Then
				Me.m_dCardLogTimestamp = value
				Me.m_blnIsDirty = True
				RaisePropertyChanged("CardLogTimestamp")
			End If
		End Set
	End Property

	Public Property SaleID As Long?
		Get
			Return Me.m_lngSaleID
		End Get
		Set(value As Long?)
			' With boxed Long? values, two empty values compare equal, but an empty value and 0 do
			' not. So Nothing to 0 marks the record dirty, while Nothing to Nothing does not.
			If Not Object.Equals(Me.m_lngSaleID, value) Then
				Me.m_lngSaleID = value
				Me.m_blnIsDirty = True
				RaisePropertyChanged("SaleID")
			End If
		End Set
	End Property

	Public Property CardLogDollarsEarned As Decimal?
		Get
			Return Me.m_decCardLogDollarsEarned
		End Get
		Set(value As Decimal?)
			If Not Object.Equals(Me.m_decCardLogDollarsEarned, value) Then
				Me.m_decCardLogDollarsEarned = value
				Me.m_blnIsDirty = True
				RaisePropertyChanged("CardLogDollarsEarned")
			End If
		End Set
	End Property

	Public Property CardLogPointsEarned As Long?
		Get
			Return Me.m_lngCardLogPointsEarned
		End Get
		Set(value As Long?)
			If Not Object.Equals(Me.m_lngCardLogPointsEarned, value) Then
				Me.m_lngCardLogPointsEarned = value
				Me.m_blnIsDirty = True
				RaisePropertyChanged("CardLogPointsEarned")
			End If
		End Set
	End Property

	Public Property CardLogDollarsRedeemed As Decimal?
		Get
			Return Me.m_decCardLogDollarsRedeemed
		End Get
		Set(value As Decimal?)
			If Not Object.Equals(Me.m_decCardLogDollarsRedeemed, value) Then
				Me.m_decCardLogDollarsRedeemed = value
				Me.m_blnIsDirty = True
				RaisePropertyChanged("CardLogDollarsRedeemed")
			End If
		End Set
	End Property

	Public Property CardLogPointsRedeemed As Long?
		Get
			Return Me.m_lngCardLogPointsRedeemed
		End Get
		Set(value As Long?)
			If Not Object.Equals(Me.m_lngCardLogPointsRedeemed, value) Then
				Me.m_lngCardLogPointsRedeemed = value
				Me.m_blnIsDirty = True
				RaisePropertyChanged("CardLogPointsRedeemed")
			End If
		End Set
	End Property

	'------------------------------------------------------------------------------
	Public Sub New()
		' The key is generated on the client, so it is known before the INSERT and can be matched
		' by CardLogID in a bulk merge.
		Me.m_gCardLogID = System.Guid.NewGuid()
		' Marks the object for INSERT on the next Save. m_blnIsDirty stays False until a setter
		' changes a value.
		Me.m_blnIsNew = True

	End Sub

	''' <summary>
	''' Reads by position, so the reader's columns must follow the order CreateSelect emits: 0 is
	''' CardLogID and 7 is CardLogPointsRedeemed. Columns 0 to 2 are cast without a DBNull check, so
	''' a NULL in one of them raises InvalidCastException. Both flags stay False, so the object
	''' counts as an existing, unchanged row.
	''' </summary>
	Protected Sub New(drReader As SqlDataReader)
		Me.m_gCardLogID = CType(drReader(0), Guid)
		Me.m_gCardID = CType(drReader(1), Guid)
		Me.m_dCardLogTimestamp = CDate(drReader(2))
		' CType(Nothing, Long?) keeps both branches of If typed Long?, so a NULL column becomes an
		' empty nullable; a bare Nothing would convert to 0 and be stored as a value.
		Me.m_lngSaleID = If(Not drReader.IsDBNull(3), CLng(drReader(3)), CType(Nothing, Long?))
		Me.m_decCardLogDollarsEarned = If(Not drReader.IsDBNull(4), CDec(drReader(4)), CType(Nothing, Decimal?))
		Me.m_lngCardLogPointsEarned = If(Not drReader.IsDBNull(5), CLng(drReader(5)), CType(Nothing, Long?))
		Me.m_decCardLogDollarsRedeemed = If(Not drReader.IsDBNull(6), CDec(drReader(6)), CType(Nothing, Decimal?))
		Me.m_lngCardLogPointsRedeemed = If(Not drReader.IsDBNull(7), CLng(drReader(7)), CType(Nothing, Long?))

	End Sub

	''' <summary>
	''' For readers whose columns may be in any order or missing; the positions come from an
	''' Ordinals built once per reader. An ordinal of -1 skips that field and leaves its default: an
	''' empty Guid, Date.MinValue, or Nothing for the nullables. Both flags stay False.
	''' </summary>
	Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
		If (oOrdinals.FieldCardLogID > -1) Then Me.m_gCardLogID = CType(drReader(oOrdinals.FieldCardLogID), Guid)
		If (oOrdinals.FieldCardID > -1) Then Me.m_gCardID = CType(drReader(oOrdinals.FieldCardID), Guid)
		If (oOrdinals.FieldCardLogTimestamp > -1) Then Me.m_dCardLogTimestamp = CDate(drReader(oOrdinals.FieldCardLogTimestamp))
		If (oOrdinals.FieldSaleID > -1) Then Me.m_lngSaleID = If(Not drReader.IsDBNull(oOrdinals.FieldSaleID), CLng(drReader(oOrdinals.FieldSaleID)), CType(Nothing, Long?))
		If (oOrdinals.FieldCardLogDollarsEarned > -1) Then Me.m_decCardLogDollarsEarned = If(Not drReader.IsDBNull(oOrdinals.FieldCardLogDollarsEarned), CDec(drReader(oOrdinals.FieldCardLogDollarsEarned)), CType(Nothing, Decimal?))
		If (oOrdinals.FieldCardLogPointsEarned > -1) Then Me.m_lngCardLogPointsEarned = If(Not drReader.IsDBNull(oOrdinals.FieldCardLogPointsEarned), CLng(drReader(oOrdinals.FieldCardLogPointsEarned)), CType(Nothing, Long?))
		If (oOrdinals.FieldCardLogDollarsRedeemed > -1) Then Me.m_decCardLogDollarsRedeemed = If(Not drReader.IsDBNull(oOrdinals.FieldCardLogDollarsRedeemed), CDec(drReader(oOrdinals.FieldCardLogDollarsRedeemed)), CType(Nothing, Decimal?))
		If (oOrdinals.FieldCardLogPointsRedeemed > -1) Then Me.m_lngCardLogPointsRedeemed = If(Not drReader.IsDBNull(oOrdinals.FieldCardLogPointsRedeemed), CLng(drReader(oOrdinals.FieldCardLogPointsRedeemed)), CType(Nothing, Long?))

	End Sub

	''' <summary>
	''' Each setter calls this after storing the field, so a handler that reads the property sees
	''' the new value.
	''' </summary>
	Protected Sub RaisePropertyChanged(strPropertyName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
	End Sub

	'------------------------------------------------------------------------------
	Protected Sub SetParamsInsert(scCommand As SqlCommand)
		' Values are set by parameter index, so this order must match the Add order in
		' CreateInsert. CObj gives both branches of If the type Object, so an empty nullable can
		' be sent as DBNull.Value.
		scCommand.Parameters(0).Value = Me.m_gCardLogID
		scCommand.Parameters(1).Value = Me.m_gCardID
		scCommand.Parameters(2).Value = Me.m_dCardLogTimestamp
		scCommand.Parameters(3).Value = If(Me.m_lngSaleID.HasValue, CObj(Me.m_lngSaleID.Value), DBNull.Value)
		scCommand.Parameters(4).Value = If(Me.m_decCardLogDollarsEarned.HasValue, CObj(Me.m_decCardLogDollarsEarned.Value), DBNull.Value)
		scCommand.Parameters(5).Value = If(Me.m_lngCardLogPointsEarned.HasValue, CObj(Me.m_lngCardLogPointsEarned.Value), DBNull.Value)
		scCommand.Parameters(6).Value = If(Me.m_decCardLogDollarsRedeemed.HasValue, CObj(Me.m_decCardLogDollarsRedeemed.Value), DBNull.Value)
		scCommand.Parameters(7).Value = If(Me.m_lngCardLogPointsRedeemed.HasValue, CObj(Me.m_lngCardLogPointsRedeemed.Value), DBNull.Value)

	End Sub

	Protected Sub SetParamsUpdate(scCommand As SqlCommand)
		' Index 0 is @CardLogID, which CreateUpdate uses only in its WHERE clause. The other
		' indices fill the SET list in the order CreateUpdate adds them.
		scCommand.Parameters(0).Value = Me.m_gCardLogID
		scCommand.Parameters(1).Value = Me.m_gCardID
		scCommand.Parameters(2).Value = Me.m_dCardLogTimestamp
		scCommand.Parameters(3).Value = If(Me.m_lngSaleID.HasValue, CObj(Me.m_lngSaleID.Value), DBNull.Value)
		scCommand.Parameters(4).Value = If(Me.m_decCardLogDollarsEarned.HasValue, CObj(Me.m_decCardLogDollarsEarned.Value), DBNull.Value)
		scCommand.Parameters(5).Value = If(Me.m_lngCardLogPointsEarned.HasValue, CObj(Me.m_lngCardLogPointsEarned.Value), DBNull.Value)
		scCommand.Parameters(6).Value = If(Me.m_decCardLogDollarsRedeemed.HasValue, CObj(Me.m_decCardLogDollarsRedeemed.Value), DBNull.Value)
		scCommand.Parameters(7).Value = If(Me.m_lngCardLogPointsRedeemed.HasValue, CObj(Me.m_lngCardLogPointsRedeemed.Value), DBNull.Value)

	End Sub

	Protected Sub SetParamsDelete(scCommand As SqlCommand)
		' Only the key is needed, matching the single parameter that CreateDelete adds.
		scCommand.Parameters(0).Value = Me.m_gCardLogID

	End Sub

	'------------------------------------------------------------------------------
	Protected Sub SetRowMerge(drRow As DataRow)
		' Fills a CreateBulkMergeTable row by column index 0 to 8. Index 8 is __MODIFIED__, taken
		' from m_blnIsDirty. A new record whose key is not in the table is inserted whatever this
		' flag says. A new record whose key already exists is updated only if a setter ran after
		' construction.
		drRow(0) = Me.m_gCardLogID
		drRow(1) = Me.m_gCardID
		drRow(2) = Me.m_dCardLogTimestamp
		drRow(3) = If(Me.m_lngSaleID.HasValue, CObj(Me.m_lngSaleID.Value), DBNull.Value)
		drRow(4) = If(Me.m_decCardLogDollarsEarned.HasValue, CObj(Me.m_decCardLogDollarsEarned.Value), DBNull.Value)
		drRow(5) = If(Me.m_lngCardLogPointsEarned.HasValue, CObj(Me.m_lngCardLogPointsEarned.Value), DBNull.Value)
		drRow(6) = If(Me.m_decCardLogDollarsRedeemed.HasValue, CObj(Me.m_decCardLogDollarsRedeemed.Value), DBNull.Value)
		drRow(7) = If(Me.m_lngCardLogPointsRedeemed.HasValue, CObj(Me.m_lngCardLogPointsRedeemed.Value), DBNull.Value)
		drRow(8) = Me.m_blnIsDirty

	End Sub

	Protected Sub SetRowDelete(drRow As DataRow)
		' Fills the single CardLogID column of a CreateBulkDeleteTable row.
		drRow(0) = Me.m_gCardLogID

	End Sub

	'------------------------------------------------------------------------------
	Public Shared Function GetCount(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
		' Runs SELECT COUNT(*) over the whole table with no filter. COUNT(*) yields an int, so
		' CInt only unboxes it.
		Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return CInt(LoadFromScalar(scCommand))
		End Using

	End Function

	Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosLoyaltyCardLog)
		' Unfiltered, unsorted SELECT of every row, returned in reader order. An empty table gives
		' an empty list, not Nothing.
		Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return LoadFromCommandList(scCommand)
		End Using

	End Function

	Public Shared Function LoadByID(gCardLogID As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsPosLoyaltyCardLog
		' Filters on CardLogID through a typed UniqueIdentifier parameter. LoadFromCommand reads
		' only the first row and returns Nothing when no row matches.
		Using scCommand As SqlCommand = CreateSelect({"[CardLogID] = @CardLogID"}, {CreateParam("@CardLogID", SqlDbType.UniqueIdentifier, gCardLogID)}, Nothing, scConnection, stTransaction)
			Return LoadFromCommand(scCommand)
		End Using

	End Function

	Public Sub Save(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
		' A new object is INSERTed, a loaded dirty object is UPDATEd, and a clean loaded object
		' causes no database call. The flags are cleared only after ExecuteNonQuery returns, so a
		' failing command leaves them set and a retry repeats the same statement. The affected-row
		' count is ignored, so an UPDATE that matches no row raises nothing here.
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
				scCommand.ExecuteNonQuery()
				Me.m_blnIsNew = False
				Me.m_blnIsDirty = False
			End Using
		End If

	End Sub

	Public Sub Delete(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
		' Objects never inserted are skipped. After the DELETE, both flags keep their values.
		If Not Me.m_blnIsNew Then
			Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)
				scCommand.ExecuteNonQuery()
			End Using
		End If

	End Sub

	''' <summary>
	''' Passes only new or dirty records to BulkMerge, with insert and update on and delete off, so
	''' table rows missing from the list are kept. Example: records A (new), B (loaded, dirty) and C
	''' (loaded, clean) upload only A and B; if A's key is absent and B's present, the result is
	''' Inserted 1, Updated 1, Deleted 0. An empty selection still creates and drops the temp table
	''' and returns zeros.
	''' </summary>
	Public Shared Function Save(lstRecords As List(Of DbPcsPosLoyaltyCardLog), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
		Dim oRecord As DbPcsPosLoyaltyCardLog
		Dim lstDirty As New LinkedList(Of DbPcsPosLoyaltyCardLog)
		For Each oRecord In lstRecords
			If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then
				lstDirty.AddLast(oRecord)
			End If
		Next
		Return BulkMerge(lstDirty.ToArray, True, True, False, scConnection, stTransaction)

	End Function

	''' <summary>
	''' Uploads every record with delete on, so table rows whose CardLogID is not in the list are
	''' deleted; an empty list deletes every row. Matched rows are updated only if they were dirty.
	''' Example: A (new), B (dirty) and C (clean) against a table holding B, C and D give Inserted
	''' 1, Updated 1, Deleted 1, Total 3.
	''' </summary>
	Public Shared Function Sync(lstRecords As List(Of DbPcsPosLoyaltyCardLog), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
		Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)

	End Function

	Public Shared Function Delete(lstRecords As List(Of DbPcsPosLoyaltyCardLog), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
		' Deletes the table rows whose CardLogID matches any record in the list, whatever each
		' record's flags are. Returns the number of rows the DELETE removed; records whose key is
		' not in the table add nothing. The records' flags are not changed.
		Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)

	End Function

	'------------------------------------------------------------------------------
	Protected Shared Function BulkMerge(atRecords() As DbPcsPosLoyaltyCardLog, blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As DbPcsPosLoyaltyCardLog.Changes
		' The temp table is created before the Try, so a failure there propagates at once and no
		' drop is attempted. [#Source] belongs to the session, so the upload, the merge and the
		' drop must all use this one connection, and the CREATE fails if a #Source already exists
		' on it.
		Dim oChanges As DbPcsPosLoyaltyCardLog.Changes
		Dim exError As Exception = Nothing

		'create the source temp table
		CreateMergeSourceTempTable(scConnection, stTransaction)

		Try
			'bulk copy app records to the temp table
			UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

			'run the bulk merge
			Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				' The counts come from the MERGE OUTPUT rows, one for each target row that was
				' inserted, updated or deleted.
				oChanges = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)

			End Using

		Catch ex As Exception
			' Holding the exception lets Finally decide about the drop. It runs after success, or
			' whenever no transaction is used. It is skipped after an error inside a transaction,
			' where rolling back that transaction also removes a table created in it.
			exError = ex
		Finally
			'drop the source temp table if there is no error (otherwise leave it there
			'for the error investigation)
			If (exError Is Nothing) OrElse (stTransaction Is Nothing) Then DropSourceTempTable(scConnection, stTransaction)
		End Try

		'rethrow the captured exception if there was one
		If (Not exError Is Nothing) Then Throw exError

		'set the new/dirty flags on each record
		For Each oRecord As DbPcsPosLoyaltyCardLog In atRecords
			' Flags are cleared for every uploaded record only after the merge succeeded,
			' including the clean records that Sync passes. After a failure they keep their
			' values, so the same call can be repeated.
			oRecord.m_blnIsNew = False
			oRecord.m_blnIsDirty = False

		Next

		Return oChanges

	End Function

	''' <summary>
	''' Same create, upload, run and drop sequence as BulkMerge. Here the temp table holds only
	''' CardLogID, and the final statement is a DELETE joined to it.
	''' </summary>
	Protected Shared Function BulkDelete(atRecords() As DbPcsPosLoyaltyCardLog, scConnection As SqlConnection, stTransaction As SqlTransaction) As Integer
		Dim exError As Exception = Nothing
		Dim intOutput As Integer
		Dim drRow As DataRow
		Dim enmColumns As System.Collections.IEnumerator = Nothing

		'create the source temp table
		CreateDeleteSourceTempTable(scConnection, stTransaction)

		Try
			Using tblSource As DataTable = CreateBulkDeleteTable()
				'fill the source temp table with records
				For Each oRecord As DbPcsPosLoyaltyCardLog In atRecords
					drRow = tblSource.NewRow
					' Each record contributes its key whatever its flags are, including objects
					' that were never inserted.
					oRecord.SetRowDelete(drRow)
					tblSource.Rows.Add(drRow)

				Next

				'bulk copy app records to the temp table
				Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
					' The local temp table name resolves to the one created just before on this
					' connection, which the bulk copy can see only because it shares the
					' connection and transaction.
					scBulkCopy.DestinationTableName = "#Source"
					'add column mappings to allow control over the structure of the source table,
					'by making this routine more resilient to changes in the underlying table
					Try
						' Mapping each DataTable column to the same-named temp-table column makes
						' the copy match columns by name instead of by ordinal.
						enmColumns = tblSource.Columns.GetEnumerator
						While enmColumns.MoveNext
							Dim colSource As DataColumn = CType(enmColumns.Current, DataColumn)
							scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(colSource.ColumnName, colSource.ColumnName))

						End While

					Finally
						If TypeOf enmColumns Is IDisposable Then TryCast(enmColumns, IDisposable).Dispose()
					End Try
					scBulkCopy.WriteToServer(tblSource)

				End Using

			End Using

			'run the bulk delete
			Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
				' ExecuteNonQuery returns the number of rows the DELETE removed, which becomes the
				' function result.
				intOutput = scDelete.ExecuteNonQuery
				'Note: the command object is disposed here since the updated count is the return value

			End Using

		Catch ex As Exception
			exError = ex
		Finally
			'drop the source temp table if there is no error (otherwise leave it there
			'for the error investigation)
			If (exError Is Nothing) OrElse (stTransaction Is Nothing) Then DropSourceTempTable(scConnection, stTransaction)
		End Try

		'rethrow the captured exception if there was one
		If (Not exError Is Nothing) Then Throw exError

		Return intOutput

	End Function

	''' <summary>
	''' Each OUTPUT row's first column holds the MERGE $action text. Lowercasing it with the
	''' invariant culture makes the match independent of case and culture, and any other value is
	''' ignored. The second column, the source __RecordIndex__, is not read. Example: rows INSERT,
	''' UPDATE, UPDATE give Changes(1, 2, 0) with Total 3.
	''' </summary>
	Protected Shared Function ProcessMerge(atRecords() As DbPcsPosLoyaltyCardLog, scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As DbPcsPosLoyaltyCardLog.Changes
		Dim intInserted As Integer
		Dim intUpdated As Integer
		Dim intDeleted As Integer

		'read the results and count the changes
		Using drStatus As SqlDataReader = scMerge.ExecuteReader
			Try
				While drStatus.Read
					Select Case CStr(drStatus(0)).ToLowerInvariant
						Case "insert"
							intInserted += 1
						Case "update"
							intUpdated += 1
						Case "delete"
							intDeleted += 1
						Case Else
							'should not get here but if we do, then ignore it
					End Select

				End While

			Finally
				' The reader is closed before the Using disposes it, so the batch has finished
				' when the counts are returned.
				drStatus.Close()
			End Try

		End Using

		Return New DbPcsPosLoyaltyCardLog.Changes(intInserted, intUpdated, intDeleted)

	End Function

	''' <summary>
	''' Builds the rows in memory in array order, then sends them in a single SqlBulkCopy inside the
	''' caller's transaction.
	''' </summary>
	Protected Shared Sub UploadMergeRecordsToTemp(atRecords() As DbPcsPosLoyaltyCardLog, scConnection As SqlConnection, stTransaction As SqlTransaction)
		Dim drRow As DataRow
		Dim enmColumns As System.Collections.IEnumerator = Nothing

		Using tblSource As DataTable = CreateBulkMergeTable()
			'fill the source temp table with app records
			For Each oRecord As DbPcsPosLoyaltyCardLog In atRecords
				drRow = tblSource.NewRow
				oRecord.SetRowMerge(drRow)
				tblSource.Rows.Add(drRow)

			Next

			'bulk copy app records to the temp table
			Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
				scBulkCopy.DestinationTableName = "#Source"
				'add column mappings to allow control over the structure of the source table,
				'by making this routine more resilient to changes in the underlying table
				Try
					enmColumns = tblSource.Columns.GetEnumerator
					While enmColumns.MoveNext
						Dim colSource As DataColumn = CType(enmColumns.Current, DataColumn)
						' Because only DataTable columns are mapped, the [__RecordIndex__]
						' identity column is left out of the copy and the server numbers the rows
						' itself.
						scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(colSource.ColumnName, colSource.ColumnName))

					End While

				Finally
					If TypeOf enmColumns Is IDisposable Then TryCast(enmColumns, IDisposable).Dispose()
				End Try
				' Sends all rows at once. A row whose values do not fit the temp-table column
				' types makes this call throw, and the caller then takes its error path.
				scBulkCopy.WriteToServer(tblSource)

			End Using

		End Using

	End Sub

	Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
		' The column names must stay equal to those in CreateBulkMergeTable, because the copy maps
		' by name. [__RecordIndex__] IDENTITY(0, 1) numbers the uploaded rows 0, 1, 2 and is
		' returned by the MERGE OUTPUT clause. [__MODIFIED__] is NOT NULL, so every uploaded row
		' must carry a flag.
		Dim strCreate As String = "CREATE TABLE [#Source] ([CardLogID] UNIQUEIDENTIFIER, [CardID] UNIQUEIDENTIFIER, [CardLogTimestamp] DATETIME2(7), [SaleID] BIGINT, [CardLogDollarsEarned] DECIMAL(29,9), [CardLogPointsEarned] BIGINT, [CardLogDollarsRedeemed] DECIMAL(29,9), [CardLogPointsRedeemed] BIGINT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

		Using scCommand As New SqlCommand(strCreate, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()

		End Using

	End Sub

	Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
		' Holds only the key, matching the one column of CreateBulkDeleteTable.
		Dim strCreate As String = "CREATE TABLE [#Source] ([CardLogID] UNIQUEIDENTIFIER)"

		Using scCommand As New SqlCommand(strCreate, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()

		End Using

	End Sub

	Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
		' Called from the Finally blocks of the bulk paths, both synchronous and asynchronous. It
		' throws if [#Source] does not exist on this connection.
		Dim strDrop As String = "DROP TABLE [#Source]"

		Using scCommand As New SqlCommand(strDrop, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()

		End Using

	End Sub

	Protected Shared Function CreateBulkMergeTable() As DataTable
		' Column names must equal the [#Source] names, because the bulk copy maps by name. The
		' Guid, Date, Long, Decimal and Boolean types line up with UNIQUEIDENTIFIER, DATETIME2,
		' BIGINT, DECIMAL and BIT. The order matters as well, because SetRowMerge writes by index
		' 0 to 8.
		Dim tblOutput As New DataTable("PosLoyaltyCardLogs")
		tblOutput.Columns.Add("CardLogID", GetType(Guid))
		tblOutput.Columns.Add("CardID", GetType(Guid))
		tblOutput.Columns.Add("CardLogTimestamp", GetType(Date))
		tblOutput.Columns.Add("SaleID", GetType(Long))
		tblOutput.Columns.Add("CardLogDollarsEarned", GetType(Decimal))
		tblOutput.Columns.Add("CardLogPointsEarned", GetType(Long))
		tblOutput.Columns.Add("CardLogDollarsRedeemed", GetType(Decimal))
		tblOutput.Columns.Add("CardLogPointsRedeemed", GetType(Long))
		tblOutput.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
		Return tblOutput
	End Function

	Protected Shared Function CreateBulkDeleteTable() As DataTable
		' A single CardLogID column, filled by SetRowDelete.
		Dim tblOutput As New DataTable("PosLoyaltyCardLogs")
		tblOutput.Columns.Add("CardLogID", GetType(Guid))
		Return tblOutput
	End Function

	'------------------------------------------------------------------------------
	Protected Shared Function LoadFromScalar(scCommand As SqlCommand) As Object
		' Returns the first column of the first row, or Nothing when the query yields no rows.
		Return scCommand.ExecuteScalar()

	End Function

	''' <summary>
	''' Reads at most one row with the positional constructor, so the command must select columns in
	''' CreateSelect's order. Further rows are ignored, and no row gives Nothing.
	''' </summary>
	Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsPosLoyaltyCardLog
		Using drReader As SqlDataReader = scCommand.ExecuteReader()
			Try
				' The constructor copies every value out of the reader before Finally closes it.
				Return If(drReader.Read, New DbPcsPosLoyaltyCardLog(drReader), Nothing)

			Finally
				drReader.Close()
			End Try

		End Using

	End Function

	''' <summary>
	''' Builds one object per row in reader order with the positional constructor. The same
	''' column-order rule as LoadFromCommand applies.
	''' </summary>
	Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsPosLoyaltyCardLog)
		Dim lstRecords As New List(Of DbPcsPosLoyaltyCardLog)

		Using drReader As SqlDataReader = scCommand.ExecuteReader()
			Try
				While drReader.Read
					lstRecords.Add(New DbPcsPosLoyaltyCardLog(drReader))

				End While

			Finally
				drReader.Close()
			End Try

		End Using

		Return lstRecords

	End Function

	Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlParameter
		' The value is set in the initializer, so the parameter is ready to pass to CreateSelect
		' or CreateCount.
		Return New SqlParameter(strName, sdtType) With {.Value = objValue}

	End Function

	'------------------------------------------------------------------------------
	Protected Shared Function CreateCount(astrWhere() As String, aspParams() As SqlParameter, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		' Each WHERE fragment is wrapped in parentheses and ANDed, so {"A = 1", "B = 2"} becomes
		' WHERE (A = 1) AND (B = 2) over two lines; Nothing or an empty array adds no WHERE.
		' Fragments go in as SQL text, and their values are bound through aspParams, whose names
		' must appear in the fragments.
		Dim strSelect As String = "SELECT COUNT(*)" & ControlChars.NewLine & "FROM [PosLoyaltyCardLogs]"
		If Not astrWhere Is Nothing AndAlso astrWhere.Length > 0 Then strSelect &= ControlChars.NewLine & "WHERE (" & String.Join(")" & ControlChars.NewLine & "AND (", astrWhere) & ")"

		Dim scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
		scCommand.CommandTimeout = SQLTIMEOUT
		If Not aspParams Is Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)
		Return scCommand

	End Function

	Protected Shared Function CreateSelect(astrWhere() As String, aspParams() As SqlParameter, astrSort() As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		' Overload without a row limit; -1 selects the branch that adds no TOP.
		Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)

	End Function

	''' <summary>
	''' A negative intLimit means no limit. A value of 0 or more emits TOP (n), so 0 returns no rows
	''' and 5 returns at most five. Sort fragments are joined with commas after ORDER BY; without
	''' them the server decides the row order.
	''' </summary>
	Protected Shared Function CreateSelect(astrWhere() As String, aspParams() As SqlParameter, astrSort() As String, intLimit As Integer, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		Dim strSelect As String
		If intLimit < 0 Then
			strSelect = "SELECT "
		Else
			strSelect = "SELECT TOP (" & intLimit & ") "
		End If
		' This column order is the one the positional constructor reads by index.
		strSelect &= "[CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed]" & ControlChars.NewLine & "FROM [PosLoyaltyCardLogs]"
		If Not astrWhere Is Nothing AndAlso astrWhere.Length > 0 Then strSelect &= ControlChars.NewLine & "WHERE (" & String.Join(")" & ControlChars.NewLine & "AND (", astrWhere) & ")"
		If Not astrSort Is Nothing AndAlso astrSort.Length > 0 Then strSelect &= ControlChars.NewLine & "ORDER BY " & String.Join(", ", astrSort)

		Dim scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
		scCommand.CommandTimeout = SQLTIMEOUT
		If Not aspParams Is Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)
		Return scCommand

	End Function

	Protected Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		' Parameters are added without values at positions 0 to 7, and SetParamsInsert fills them
		' by the same indices.
		Dim strInsert As String = "INSERT INTO [PosLoyaltyCardLogs] ([CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed])" & ControlChars.NewLine & "VALUES (@CardLogID, @CardID, @CardLogTimestamp, @SaleID, @CardLogDollarsEarned, @CardLogPointsEarned, @CardLogDollarsRedeemed, @CardLogPointsRedeemed)"

		Dim scCommand As New SqlCommand(strInsert, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
		scCommand.Parameters.Add("@CardLogID", SqlDbType.UniqueIdentifier)
		scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier)
		scCommand.Parameters.Add("@CardLogTimestamp", SqlDbType.DateTime2)
		scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt)
		scCommand.Parameters.Add("@CardLogDollarsEarned", SqlDbType.Decimal)
		scCommand.Parameters.Add("@CardLogPointsEarned", SqlDbType.BigInt)
		scCommand.Parameters.Add("@CardLogDollarsRedeemed", SqlDbType.Decimal)
		scCommand.Parameters.Add("@CardLogPointsRedeemed", SqlDbType.BigInt)
		Return scCommand

	End Function

	Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		' CardLogID appears only in the WHERE clause, so an update never changes the key. The
		' parameter order matches the indices used by SetParamsUpdate.
		Dim strUpdate As String = "UPDATE [PosLoyaltyCardLogs]" & ControlChars.NewLine & "SET [CardID] = @CardID, [CardLogTimestamp] = @CardLogTimestamp, [SaleID] = @SaleID, [CardLogDollarsEarned] = @CardLogDollarsEarned, [CardLogPointsEarned] = @CardLogPointsEarned, [CardLogDollarsRedeemed] = @CardLogDollarsRedeemed, [CardLogPointsRedeemed] = @CardLogPointsRedeemed" & ControlChars.NewLine & "WHERE ([CardLogID] = @CardLogID)"

		Dim scCommand As New SqlCommand(strUpdate, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
		scCommand.Parameters.Add("@CardLogID", SqlDbType.UniqueIdentifier)
		scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier)
		scCommand.Parameters.Add("@CardLogTimestamp", SqlDbType.DateTime2)
		scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt)
		scCommand.Parameters.Add("@CardLogDollarsEarned", SqlDbType.Decimal)
		scCommand.Parameters.Add("@CardLogPointsEarned", SqlDbType.BigInt)
		scCommand.Parameters.Add("@CardLogDollarsRedeemed", SqlDbType.Decimal)
		scCommand.Parameters.Add("@CardLogPointsRedeemed", SqlDbType.BigInt)
		Return scCommand

	End Function

	Protected Shared Function CreateDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		' The single @CardLogID parameter is filled by SetParamsDelete at index 0.
		Dim strDelete As String = "DELETE FROM [PosLoyaltyCardLogs]" & ControlChars.NewLine & "WHERE [CardLogID] = @CardLogID"

		Dim scCommand As New SqlCommand(strDelete, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
		scCommand.Parameters.Add("@CardLogID", SqlDbType.UniqueIdentifier)
		Return scCommand

	End Function

	''' <summary>
	''' Builds one batch: a table variable that collects the OUTPUT rows, the MERGE from [#Source]
	''' into PosLoyaltyCardLogs, and a final SELECT that returns the collected rows. The three flags
	''' add or omit the INSERT, DELETE and UPDATE branches. BulkMerge and BulkMergeAsync both pass
	''' Nothing for astrPartitionFields, so rows are matched on CardLogID alone.
	''' </summary>
	Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields() As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		Dim strMerge As String
		strMerge = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & ControlChars.NewLine
		strMerge = strMerge & "MERGE INTO [PosLoyaltyCardLogs] AS d" & ControlChars.NewLine
		strMerge = strMerge & "USING [#Source] AS s" & ControlChars.NewLine
		' Equal keys match, and a NULL key in the source also matches a NULL key in the target,
		' which a plain = comparison would not do.
		strMerge = strMerge & "ON (((d.[CardLogID] IS NOT NULL AND s.[CardLogID] IS NOT NULL AND d.[CardLogID] = s.[CardLogID]) OR (d.[CardLogID] IS NULL AND s.[CardLogID] IS NULL)))" & ControlChars.NewLine

		If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
			' Each partition field name is bracket-escaped and added to ON as a target-to-source
			' equality, so only rows in the same partition can match.
			strMerge = strMerge & "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray) & ")" & ControlChars.NewLine
		End If

		If blnInsert Then
			strMerge = strMerge & "WHEN NOT MATCHED BY TARGET" & ControlChars.NewLine
			strMerge = strMerge & "    THEN INSERT ([CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed])" & ControlChars.NewLine
			strMerge = strMerge & "    VALUES (s.[CardLogID], s.[CardID], s.[CardLogTimestamp], s.[SaleID], s.[CardLogDollarsEarned], s.[CardLogPointsEarned], s.[CardLogDollarsRedeemed], s.[CardLogPointsRedeemed])" & ControlChars.NewLine

		End If

		If blnDelete Then
			If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
				' With partition fields, deletion is limited to target rows whose fields equal
				' parameters named @ plus the field name. The caller must add those parameters to
				' the command.
				strMerge = strMerge & "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray) & ")" & ControlChars.NewLine
			Else
				' Without partition fields, every target row whose key is absent from [#Source] is
				' deleted, so an empty source removes all rows.
				strMerge = strMerge & "WHEN NOT MATCHED BY SOURCE" & ControlChars.NewLine
			End If

			strMerge = strMerge & "    THEN DELETE" & ControlChars.NewLine

		End If

		If blnUpdate Then
			' Matched rows are updated only when the uploaded __MODIFIED__ bit is 1. Clean matched
			' rows produce no OUTPUT row and are not counted. The key is never in the SET list.
			strMerge = strMerge & "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & ControlChars.NewLine
			strMerge = strMerge & "    THEN UPDATE SET d.[CardID] = s.[CardID], d.[CardLogTimestamp] = s.[CardLogTimestamp], d.[SaleID] = s.[SaleID], d.[CardLogDollarsEarned] = s.[CardLogDollarsEarned], d.[CardLogPointsEarned] = s.[CardLogPointsEarned], d.[CardLogDollarsRedeemed] = s.[CardLogDollarsRedeemed], d.[CardLogPointsRedeemed] = s.[CardLogPointsRedeemed]" & ControlChars.NewLine

		End If

		' $action gives INSERT, UPDATE or DELETE for each affected row. s.[__RecordIndex__] is
		' NULL for DELETE rows, which have no source row. The rows go into the table variable, and
		' the following SELECT returns them to ProcessMerge's reader.
		strMerge = strMerge & "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & ControlChars.NewLine
		strMerge = strMerge & "SELECT * FROM @Output"

		Return New SqlCommand(strMerge, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

	End Function

	Protected Shared Function CreateBulkDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		' The inner join on the key deletes only target rows whose key is in [#Source]. Source
		' keys missing from the table do nothing and are not counted.
		Dim strDelete As String = "DELETE d" & ControlChars.NewLine & "FROM [PosLoyaltyCardLogs] d" & ControlChars.NewLine & "INNER JOIN [#Source] s ON (((d.[CardLogID] IS NOT NULL AND s.[CardLogID] IS NOT NULL AND d.[CardLogID] = s.[CardLogID]) OR (d.[CardLogID] IS NULL AND s.[CardLogID] IS NULL)))"

		Return New SqlCommand(strDelete, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

	End Function

	'------------------------------------------------------------------------------
	Protected Shared Function EscapeSqlName(strName As String) As String
		' Doubling each closing bracket keeps the name a single quoted identifier; for example,
		' a]b becomes [a]]b].
		Return "[" & strName.Replace("]", "]]") & "]"

	End Function

	'------------------------------------------------------------------------------
	Public NotInheritable Class Ordinals
		Public FieldCardLogID As Integer
		Public FieldCardID As Integer
		Public FieldCardLogTimestamp As Integer
		Public FieldSaleID As Integer
		Public FieldCardLogDollarsEarned As Integer
		Public FieldCardLogPointsEarned As Integer
		Public FieldCardLogDollarsRedeemed As Integer
		Public FieldCardLogPointsRedeemed As Integer

		Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
			Dim lstColumns As New List(Of String)
			For intColumn As Integer = 0 To drReader.FieldCount - 1
				' Names are stored in lower case, and the lookups below lowercase their targets
				' too, so matching ignores case.
				lstColumns.Add(drReader.GetName(intColumn).ToLower)
			Next

			' The optional prefix is put before the field name and then lowered. For example,
			' prefix "L_" finds a column named l_cardlogid. If two columns share a name, IndexOf
			' returns the first.
			FieldCardLogID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "CardLogID").ToLower)
			FieldCardID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "CardID").ToLower)
			FieldCardLogTimestamp = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "CardLogTimestamp").ToLower)
			FieldSaleID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "SaleID").ToLower)
			FieldCardLogDollarsEarned = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "CardLogDollarsEarned").ToLower)
			FieldCardLogPointsEarned = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "CardLogPointsEarned").ToLower)
			FieldCardLogDollarsRedeemed = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "CardLogDollarsRedeemed").ToLower)
			FieldCardLogPointsRedeemed = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "CardLogPointsRedeemed").ToLower)

		End Sub

	End Class

	''' <summary>
	''' Counts of each action from a bulk merge.
	''' </summary>
	Public Structure Changes
		Public Total As Integer
		Public Inserted As Integer
		Public Updated As Integer
		Public Deleted As Integer

		Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
			' Total is fixed here as the sum of the three counts, so Changes(2, 1, 0) has Total 3.
			' Assigning the public fields later does not update it.
			Total = intInserted + intUpdated + intDeleted
			Inserted = intInserted
			Updated = intUpdated
			Deleted = intDeleted

		End Sub

	End Structure

	'------------------------------------------------------------------------------
	Public Shared Async Function GetCountAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
		' Same query as GetCount. The command is disposed only after the awaited scalar has
		' returned.
		Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return CInt(Await LoadFromScalarAsync(scCommand))
		End Using

	End Function

	Public Shared Async Function LoadAllAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosLoyaltyCardLog))
		' Same unfiltered select as LoadAll, read with awaited calls.
		Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return Await LoadFromCommandListAsync(scCommand)
		End Using

	End Function

	Public Shared Async Function LoadByIDAsync(gCardLogID As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosLoyaltyCardLog)
		' Same CardLogID filter as LoadByID. Only the first row is read, and no match gives
		' Nothing.
		Using scCommand As SqlCommand = CreateSelect({"[CardLogID] = @CardLogID"}, {CreateParam("@CardLogID", SqlDbType.UniqueIdentifier, gCardLogID)}, Nothing, scConnection, stTransaction)
			Return Await LoadFromCommandAsync(scCommand)
		End Using

	End Function

	Public Async Function SaveAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
		' Makes the same choice as Save. The flags are cleared only after the awaited command
		' completes, so a fault leaves them set.
		If Me.m_blnIsNew Then
			Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(scCommand)
				Await scCommand.ExecuteNonQueryAsync
				Me.m_blnIsNew = False
				Me.m_blnIsDirty = False
			End Using
		ElseIf Me.m_blnIsDirty Then
			Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
				SetParamsUpdate(scCommand)
				Await scCommand.ExecuteNonQueryAsync
				Me.m_blnIsNew = False
				Me.m_blnIsDirty = False
			End Using
		End If

	End Function

	Public Async Function DeleteAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
		' Like Delete, skips objects never inserted and leaves the flags as they are.
		If Not Me.m_blnIsNew Then
			Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)
				Await scCommand.ExecuteNonQueryAsync
			End Using
		End If

	End Function

	''' <summary>
	''' Uses the same new-or-dirty filter as Save and keeps table rows that are missing from the
	''' list.
	''' </summary>
	Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsPosLoyaltyCardLog), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
		Dim oRecord As DbPcsPosLoyaltyCardLog
		Dim lstDirty As New LinkedList(Of DbPcsPosLoyaltyCardLog)
		For Each oRecord In lstRecords
			If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then
				lstDirty.AddLast(oRecord)
			End If
		Next
		Return Await BulkMergeAsync(lstDirty.ToArray, True, True, False, scConnection, stTransaction)

	End Function

	Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsPosLoyaltyCardLog), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
		' Like Sync, it deletes table rows whose key is not in the list, and an empty list deletes
		' every row.
		Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)

	End Function

	Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsPosLoyaltyCardLog), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
		' Returns the number of rows the joined DELETE removed, as BulkDelete does.
		Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)

	End Function

	'------------------------------------------------------------------------------
	Protected Shared Async Function BulkMergeAsync(atRecords() As DbPcsPosLoyaltyCardLog, blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of DbPcsPosLoyaltyCardLog.Changes)
		Dim oChanges As DbPcsPosLoyaltyCardLog.Changes
		Dim exError As Exception = Nothing

		'create the source temp table
		Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

		Try
			'bulk copy app records to the temp table
			Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

			'run the bulk merge
			Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				oChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)

			End Using

		Catch ex As Exception
			' As in BulkMerge, the drop is skipped only when an error occurs and a transaction is
			' in use.
			exError = ex
		Finally
			'drop the source temp table if there is no error (otherwise leave it there
			'for the error investigation)
			If (exError Is Nothing) OrElse (stTransaction Is Nothing) Then DropSourceTempTable(scConnection, stTransaction)
		End Try

		'rethrow the captured exception if there was one
		If (Not exError Is Nothing) Then Throw exError

		'set the new/dirty flags on each record
		For Each oRecord As DbPcsPosLoyaltyCardLog In atRecords
			' Flags are cleared only after the awaited merge and the cleanup have both succeeded.
			oRecord.m_blnIsNew = False
			oRecord.m_blnIsDirty = False

		Next

		Return oChanges

	End Function

	''' <summary>
	''' Follows the same steps as BulkDelete with awaited calls. The drop in Finally is synchronous
	''' for the same reason as in BulkMergeAsync.
	''' </summary>
	Protected Shared Async Function BulkDeleteAsync(atRecords() As DbPcsPosLoyaltyCardLog, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Integer)
		Dim exError As Exception = Nothing
		Dim intOutput As Integer
		Dim drRow As DataRow
		Dim enmColumns As System.Collections.IEnumerator = Nothing

		'create the source temp table
		Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

		Try
			Using tblSource As DataTable = CreateBulkDeleteTable()
				'fill the source temp table with records
				For Each oRecord As DbPcsPosLoyaltyCardLog In atRecords
					drRow = tblSource.NewRow
					oRecord.SetRowDelete(drRow)
					tblSource.Rows.Add(drRow)

				Next

				'bulk copy app records to the temp table
				Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
					scBulkCopy.DestinationTableName = "#Source"
					'add column mappings to allow control over the structure of the source table,
					'by making this routine more resilient to changes in the underlying table
					Try
						enmColumns = tblSource.Columns.GetEnumerator
						While enmColumns.MoveNext
							Dim colSource As DataColumn = CType(enmColumns.Current, DataColumn)
							scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(colSource.ColumnName, colSource.ColumnName))

						End While

					Finally
						If TypeOf enmColumns Is IDisposable Then TryCast(enmColumns, IDisposable).Dispose()
					End Try
					' The awaited copy must finish before the DELETE below runs against [#Source].
					Await scBulkCopy.WriteToServerAsync(tblSource)

				End Using

			End Using

			'run the bulk delete
			Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
				' The awaited affected-row count becomes the result.
				intOutput = Await scDelete.ExecuteNonQueryAsync
				'Note: the command object is disposed here since the updated count is the return value

			End Using

		Catch ex As Exception
			exError = ex
		Finally
			'drop the source temp table if there is no error (otherwise leave it there
			'for the error investigation)
			If (exError Is Nothing) OrElse (stTransaction Is Nothing) Then DropSourceTempTable(scConnection, stTransaction)
		End Try

		'rethrow the captured exception if there was one
		If (Not exError Is Nothing) Then Throw exError

		Return intOutput

	End Function

	''' <summary>
	''' Counts the $action values in the same way as ProcessMerge, reading the OUTPUT rows with
	''' awaited calls.
	''' </summary>
	Protected Shared Async Function ProcessMergeAsync(atRecords() As DbPcsPosLoyaltyCardLog, scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of DbPcsPosLoyaltyCardLog.Changes)
		Dim intInserted As Integer
		Dim intUpdated As Integer
		Dim intDeleted As Integer

		'read the results and count the changes
		Using drStatus As SqlDataReader = Await scMerge.ExecuteReaderAsync
			Try
				While Await drStatus.ReadAsync
					Select Case CStr(drStatus(0)).ToLowerInvariant
						Case "insert"
							intInserted += 1
						Case "update"
							intUpdated += 1
						Case "delete"
							intDeleted += 1
						Case Else
							'should not get here but if we do, then ignore it
					End Select

				End While

			Finally
				drStatus.Close()
			End Try

		End Using

		Return New DbPcsPosLoyaltyCardLog.Changes(intInserted, intUpdated, intDeleted)

	End Function

	''' <summary>
	''' Builds the same in-memory rows as UploadMergeRecordsToTemp and copies them with
	''' WriteToServerAsync.
	''' </summary>
	Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords() As DbPcsPosLoyaltyCardLog, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
		Dim drRow As DataRow
		Dim enmColumns As System.Collections.IEnumerator = Nothing

		Using tblSource As DataTable = CreateBulkMergeTable()
			'fill the source temp table with app records
			For Each oRecord As DbPcsPosLoyaltyCardLog In atRecords
				drRow = tblSource.NewRow
				oRecord.SetRowMerge(drRow)
				tblSource.Rows.Add(drRow)

			Next

			'bulk copy app records to the temp table
			Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
				scBulkCopy.DestinationTableName = "#Source"
				'add column mappings to allow control over the structure of the source table,
				'by making this routine more resilient to changes in the underlying table
				Try
					enmColumns = tblSource.Columns.GetEnumerator
					While enmColumns.MoveNext
						Dim colSource As DataColumn = CType(enmColumns.Current, DataColumn)
						scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(colSource.ColumnName, colSource.ColumnName))

					End While

				Finally
					If TypeOf enmColumns Is IDisposable Then TryCast(enmColumns, IDisposable).Dispose()
				End Try
				Await scBulkCopy.WriteToServerAsync(tblSource)

			End Using

		End Using

	End Function

	Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
		' This text must stay identical to the synchronous CREATE TABLE and in step with
		' CreateBulkMergeTable's column names.
		Dim strCreate As String = "CREATE TABLE [#Source] ([CardLogID] UNIQUEIDENTIFIER, [CardID] UNIQUEIDENTIFIER, [CardLogTimestamp] DATETIME2(7), [SaleID] BIGINT, [CardLogDollarsEarned] DECIMAL(29,9), [CardLogPointsEarned] BIGINT, [CardLogDollarsRedeemed] DECIMAL(29,9), [CardLogPointsRedeemed] BIGINT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

		Using scCommand As New SqlCommand(strCreate, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync

		End Using

	End Function

	Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
		' Same single-key table as CreateDeleteSourceTempTable.
		Dim strCreate As String = "CREATE TABLE [#Source] ([CardLogID] UNIQUEIDENTIFIER)"

		Using scCommand As New SqlCommand(strCreate, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync

		End Using

	End Function

	Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
		' Runs the same DROP statement and timeout as DropSourceTempTable.
		Dim strDrop As String = "DROP TABLE [#Source]"

		Using scCommand As New SqlCommand(strDrop, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync

		End Using

	End Function

	'------------------------------------------------------------------------------
	Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlCommand) As Task(Of Object)
		' Returns Nothing when the query yields no rows, as LoadFromScalar does.
		Return Await scCommand.ExecuteScalarAsync

	End Function

	Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlCommand) As Task(Of DbPcsPosLoyaltyCardLog)
		' Like LoadFromCommand, reads at most one row with the positional constructor.
		Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
			Try
				Return If(Await drReader.ReadAsync, New DbPcsPosLoyaltyCardLog(drReader), Nothing)

			Finally
				drReader.Close()
			End Try

		End Using

	End Function

	''' <summary>
	''' Builds one object per row in reader order, using the same column-order rule as the other
	''' loaders.
	''' </summary>
	Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlCommand) As Task(Of List(Of DbPcsPosLoyaltyCardLog))
		Dim lstRecords As New List(Of DbPcsPosLoyaltyCardLog)

		Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
			Try
				While Await drReader.ReadAsync
					lstRecords.Add(New DbPcsPosLoyaltyCardLog(drReader))

				End While

			Finally
				drReader.Close()
			End Try

		End Using

		Return lstRecords

	End Function

End Class
