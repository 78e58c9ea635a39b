''' <summary>
''' Maps rows of the PosCashAdjustments SQL Server table to objects and back, with change tracking
''' and both single-row and bulk persistence. Loads build instances from a data reader, either by
''' fixed column position or through an Ordinals lookup by name. Property setters mark an instance
''' dirty, and Save chooses INSERT or UPDATE from the new and dirty flags. The list methods stage
''' rows in a #Source temp table with SqlBulkCopy, then run one MERGE or joined DELETE against it,
''' so each bulk call must create, fill, use and drop #Source in that order on one connection and
''' transaction. Most database calls also have an Async twin that follows the same steps.
''' </summary>
Public Class DbPcsPosCashAdjustment
	Implements ComponentModel.INotifyPropertyChanged

	''' <summary>
	''' CommandTimeout is in seconds, so 30 allows 30 seconds per statement. Bulk
	''' copies use SqlBulkCopy's own timeout, and the shift total query keeps the 30 second default,
	''' so neither follows this value.
	''' </summary>
	Public Const SQLTIMEOUT As Integer = 30	' If all statements need a longer time to complete increase timeout here.

	''' <summary>
	''' Raised through RaisePropertyChanged only when a setter receives a value different from the
	''' stored one, with the property name as the argument.
	''' </summary>
	Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' Column that carries each row's dirty flag into #Source. The temp table SQL spells this name
	''' literally, and the MERGE update condition escapes this constant, so the DataTable column,
	''' the temp table and the MERGE must stay in step.
	''' </summary>
	Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

	#Region "Members"

	''' <summary>
	''' Key used by the WHERE of UPDATE and DELETE and by the match condition of both bulk
	''' statements.
	''' </summary>
	Private m_gPosCashAdjustmentID As Guid
	Private m_lngSalesShiftID As Long
	Private m_shtOperatorCode As Short
	Private m_shtOperatorCodeAuth As Short
	Private m_dPosCashAdjustmentTimestamp As Date
	Private m_decPosCashAdjustmentAmount As Decimal

	''' <summary>
	''' True only for objects made by the parameterless constructor, until an insert or bulk merge
	''' succeeds. Save uses it to choose INSERT over UPDATE, and Delete skips the database while it
	''' is set.
	''' </summary>
	Private m_blnIsNew As Boolean
	''' <summary>
	''' Set on a real change by every setter except the ID's, and cleared after a successful save.
	''' Objects loaded from a reader start clean, so Save on them does nothing until a property
	''' changes.
	''' </summary>
	Private m_blnIsDirty As Boolean

	#End Region

	''' <summary>
	''' Same six columns, in the same order, as the SELECT list in CreateSelect and the positions
	''' read by the protected reader constructor.
	''' </summary>
	Public Shared ReadOnly EscapedSelectFields As String() = {"[PosCashAdjustmentID]", "[SalesShiftID]", "[OperatorCode]", "[OperatorCodeAuth]", "[PosCashAdjustmentTimestamp]", "[PosCashAdjustmentAmount]"}

	#Region "Properties and Their Raise Property Change"

    Public Property PosCashAdjustmentID As Guid
        Get
            Return m_gPosCashAdjustmentID
        End Get
        Set (ByVal value As Guid)
            ' Object.Equals compares the boxed values, so assigning the current value raises no
            ' event. Unlike the other setters, this one leaves m_blnIsDirty unchanged, so changing
            ' only the ID of a stored record makes Save skip the update.
            If (Not Object.Equals(m_gPosCashAdjustmentID, value)) Then
                m_gPosCashAdjustmentID = value
                RaisePropertyChanged("PosCashAdjustmentID")
            End If
        End Set
    End Property

    Public Property SalesShiftID As Long
        Get
            Return m_lngSalesShiftID
        End Get
        Set (ByVal value As Long)
            ' Only an actual change marks the record dirty and raises PropertyChanged; each setter
            ' below follows the same pattern.
            If (Not Object.Equals(m_lngSalesShiftID, value)) Then
                m_lngSalesShiftID = value
                m_blnIsDirty = True
                RaisePropertyChanged("SalesShiftID")
            End If
        End Set
    End Property

    Public Property OperatorCode As Short
        Get
            Return m_shtOperatorCode
        End Get
        Set (ByVal value As Short)
            If (Not Object.Equals(m_shtOperatorCode, value)) Then
                m_shtOperatorCode = value
                m_blnIsDirty = True
                RaisePropertyChanged("OperatorCode")
            End If
        End Set
    End Property

    Public Property OperatorCodeAuth As Short
        Get
            Return m_shtOperatorCodeAuth
        End Get
        Set (ByVal value As Short)
            If (Not Object.Equals(m_shtOperatorCodeAuth, value)) Then
                m_shtOperatorCodeAuth = value
                m_blnIsDirty = True
                RaisePropertyChanged("OperatorCodeAuth")
            End If
        End Set
    End Property

    Public Property PosCashAdjustmentTimestamp As Date
        Get
            Return m_dPosCashAdjustmentTimestamp
        End Get
        Set (ByVal value As Date)
            If (Not Object.Equals(m_dPosCashAdjustmentTimestamp, value)) Then
                m_dPosCashAdjustmentTimestamp = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosCashAdjustmentTimestamp")
            End If
        End Set
    End Property

    Public Property PosCashAdjustmentAmount As Decimal
        Get
            Return m_decPosCashAdjustmentAmount
        End Get
        Set (ByVal value As Decimal)
            If (Not Object.Equals(m_decPosCashAdjustmentAmount, value)) Then
                m_decPosCashAdjustmentAmount = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosCashAdjustmentAmount")
            End If
        End Set
    End Property

	#End Region

	''' <summary>
	''' A fresh record gets a random key here, so its insert supplies the ID itself. The other
	''' fields keep their type defaults (zero, Date.MinValue) until they are set.
	''' </summary>
	Public Sub New()
		m_gPosCashAdjustmentID = Guid.NewGuid()

		m_blnIsNew = True
	End Sub

	''' <summary>
	''' Reads columns by position 0 to 5, so the reader's column order must match the SELECT built
	''' by CreateSelect. Each Item is converted implicitly, which fails on DBNull. The resulting
	''' record is neither new nor dirty.
	''' </summary>
	Protected Sub New(ByVal drReader As SqlClient.SqlDataReader)
		m_gPosCashAdjustmentID = drReader.Item(0)
		m_lngSalesShiftID = drReader.Item(1)
		m_shtOperatorCode = drReader.Item(2)
		m_shtOperatorCodeAuth = drReader.Item(3)
		m_dPosCashAdjustmentTimestamp = drReader.Item(4)
		m_decPosCashAdjustmentAmount = drReader.Item(5)

	End Sub

	''' <summary>
	''' Accepts a reader with any column order or extra columns. Each field is read only when
	''' Ordinals found its column; an index of -1 leaves that field at its type default. As with the
	''' positional constructor, the result is neither new nor dirty.
	''' </summary>
	Public Sub New(ByVal drReader As SqlClient.SqlDataReader, ByVal oOrdinals As Ordinals)
		If (oOrdinals.FieldPosCashAdjustmentID > -1) Then m_gPosCashAdjustmentID = drReader.Item(oOrdinals.FieldPosCashAdjustmentID)
		If (oOrdinals.FieldSalesShiftID > -1) Then m_lngSalesShiftID = drReader.Item(oOrdinals.FieldSalesShiftID)
		If (oOrdinals.FieldOperatorCode > -1) Then m_shtOperatorCode = drReader.Item(oOrdinals.FieldOperatorCode)
		If (oOrdinals.FieldOperatorCodeAuth > -1) Then m_shtOperatorCodeAuth = drReader.Item(oOrdinals.FieldOperatorCodeAuth)
		If (oOrdinals.FieldPosCashAdjustmentTimestamp > -1) Then m_dPosCashAdjustmentTimestamp = drReader.Item(oOrdinals.FieldPosCashAdjustmentTimestamp)
		If (oOrdinals.FieldPosCashAdjustmentAmount > -1) Then m_decPosCashAdjustmentAmount = drReader.Item(oOrdinals.FieldPosCashAdjustmentAmount)
	End Sub

	Protected Sub RaisePropertyChanged(strPropertyName As String)
		RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(strPropertyName))
	End Sub

	''' <summary>
	''' Fills parameters by index, so it relies on CreateInsert adding them in the order ID, shift,
	''' operator, authorising operator, timestamp, amount.
	''' </summary>
	Protected Sub SetParamsInsert(ByVal scCommand As SqlClient.SqlCommand)
		scCommand.Parameters(0).Value = m_gPosCashAdjustmentID
		scCommand.Parameters(1).Value = m_lngSalesShiftID
		scCommand.Parameters(2).Value = m_shtOperatorCode
		scCommand.Parameters(3).Value = m_shtOperatorCodeAuth
		scCommand.Parameters(4).Value = m_dPosCashAdjustmentTimestamp
		scCommand.Parameters(5).Value = m_decPosCashAdjustmentAmount

	End Sub

	''' <summary>
	''' Uses the same index order as CreateUpdate's parameter list; index 0 is the key that the
	''' WHERE clause matches.
	''' </summary>
	Protected Sub SetParamsUpdate(ByVal scCommand As SqlClient.SqlCommand)
		scCommand.Parameters(0).Value = m_gPosCashAdjustmentID
		scCommand.Parameters(1).Value = m_lngSalesShiftID
		scCommand.Parameters(2).Value = m_shtOperatorCode
		scCommand.Parameters(3).Value = m_shtOperatorCodeAuth
		scCommand.Parameters(4).Value = m_dPosCashAdjustmentTimestamp
		scCommand.Parameters(5).Value = m_decPosCashAdjustmentAmount

	End Sub

	''' <summary>
	''' Only the key parameter exists on the delete command.
	''' </summary>
	Protected Sub SetParamsDelete(ByVal scCommand As SqlClient.SqlCommand)
		scCommand.Parameters(0).Value = m_gPosCashAdjustmentID
	End Sub

	''' <summary>
	''' Writes into the column positions created by CreateBulkMergeTable. Position 6 is the modified
	''' flag, which the MERGE uses to decide whether a matched row is updated.
	''' </summary>
	Protected Sub SetRowMerge(ByVal drRow As DataRow)
		drRow(0) = m_gPosCashAdjustmentID
		drRow(1) = m_lngSalesShiftID
		drRow(2) = m_shtOperatorCode
		drRow(3) = m_shtOperatorCodeAuth
		drRow(4) = m_dPosCashAdjustmentTimestamp
		drRow(5) = m_decPosCashAdjustmentAmount

		drRow(6) = m_blnIsDirty
	End Sub

	''' <summary>
	''' Only the key is needed, since BulkDelete joins #Source to the table on the ID alone.
	''' </summary>
	Protected Sub SetRowDelete(ByVal drRow As DataRow)
		drRow(0) = m_gPosCashAdjustmentID
	End Sub

	''' <summary>
	''' Runs COUNT(*) over the whole table with no filter; the Object from ExecuteScalar is
	''' converted to Integer on return.
	''' </summary>
	Public Shared Function GetCount(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
		Using scCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return LoadFromScalar(scCommand)
		End Using
	End Function

	''' <summary>
	''' With no filter, sort or limit, every row is loaded into memory in whatever order the server
	''' returns.
	''' </summary>
	Public Shared Function LoadAll(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As List(Of DbPcsPosCashAdjustment)
		Using scCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return LoadFromCommandList(scCommand)
		End Using
	End Function

	''' <summary>
	''' Returns Nothing when no row has the given ID. The key is passed as a typed parameter rather
	''' than spliced into the SQL.
	''' </summary>
	Public Shared Function LoadByID(ByVal gPosCashAdjustmentID As Guid, ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As DbPcsPosCashAdjustment
		Using scCommand = CreateSelect({"[PosCashAdjustmentID] = @PosCashAdjustmentID"}, {CreateParam("@PosCashAdjustmentID", SqlDbType.UniqueIdentifier, gPosCashAdjustmentID)}, Nothing, scConnection, stTransaction)
			Return LoadFromCommand(scCommand)
		End Using
	End Function

	''' <summary>
	''' A new record is inserted whatever its dirty flag is; an existing one runs an UPDATE only
	''' when dirty. The flags are reset after ExecuteNonQuery returns. If it throws, they stay set
	''' and a retry repeats the same statement. An update that matches no row still clears them.
	''' </summary>
	Public Sub Save(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing)
		If (m_blnIsNew) Then
			Using scCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(scCommand)

				scCommand.ExecuteNonQuery()

				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		Else
			If (m_blnIsDirty) Then
				Using scCommand = CreateUpdate(scConnection, stTransaction)
					SetParamsUpdate(scCommand)

					scCommand.ExecuteNonQuery()

					m_blnIsNew = False
					m_blnIsDirty = False
				End Using
			End If
		End If
	End Sub

	''' <summary>
	''' A record that was never saved has no row, so nothing runs. The flags are left unchanged
	''' after the delete.
	''' </summary>
	Public Sub Delete(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing)
		If (Not m_blnIsNew) Then
			Using scCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)

				scCommand.ExecuteNonQuery()
			End Using
		End If
	End Sub

	''' <summary>
	''' Sends only new or dirty records and turns deletion off, so rows absent from the list stay
	''' untouched. Example: a list with one new, one dirty and one clean record uploads two rows and
	''' gives Inserted 1, Updated 1, Total 2 when the dirty record's row exists. An empty list still
	''' creates and drops #Source and returns all zeros.
	''' </summary>
	Public Shared Function Save(ByVal lstRecords As List(Of DbPcsPosCashAdjustment), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
		Dim lstSaveRecords As New LinkedList(Of DbPcsPosCashAdjustment)

		For Each oRecord In lstRecords
			If (oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty) Then
				lstSaveRecords.AddLast(oRecord)
			End If
		Next

		Return BulkMerge(lstSaveRecords.ToArray, True, True, False, scConnection, stTransaction)
	End Function

	''' <summary>
	''' Uploads every record and turns deletion on, so the table ends up holding exactly the list's
	''' keys. Example: with rows A, B and C stored and a list of dirty A plus new D, the result is
	''' Updated 1, Inserted 1, Deleted 2 (B and C), Total 4. Clean records match but are not
	''' rewritten, because their modified flag is 0. An empty list deletes every row.
	''' </summary>
	Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsPosCashAdjustment), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
		Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
	End Function

	''' <summary>
	''' Deletes the rows whose IDs appear in the list, whatever the records' flags are. Returns the
	''' number of rows removed, which is smaller than the list when some IDs have no row.
	''' </summary>
	Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsPosCashAdjustment), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
		Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)
	End Function

	''' <summary>
	''' Runs the staging steps in their required order: create #Source, bulk copy the rows, run the
	''' MERGE and count its output. Any exception is held so the drop can run first, and is then
	''' rethrown. Inside a transaction a failure skips the drop, leaving #Source for the
	''' transaction's rollback to undo. Without a transaction the drop always runs.
	''' </summary>
	Protected Shared Function BulkMerge(ByVal atRecords() As DbPcsPosCashAdjustment, ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Changes
		Dim atChanges As Changes
		Dim exUpload As Exception = Nothing

		' Create source temp table.
		CreateMergeSourceTempTable(scConnection, stTransaction)

		Try
			' Upload records to be merged.
			UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

			' Execute bulk merge command and get changes.
			Using scMerge = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				atChanges = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
			End Using
		Catch exTemp As Exception
			exUpload = exTemp
		Finally
			If (exUpload Is Nothing OrElse stTransaction Is Nothing) Then
				' Drop source temp table.
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try

		' Verify Upload.
		If (exUpload IsNot Nothing) Then Throw exUpload

		' Set all records to non-dirty.
		For Each oRecord In atRecords
			' Reached only after success. Every record passed in becomes not new and not dirty,
			' including clean ones in a Sync, so a later Save on them does nothing until they
			' change.
			oRecord.m_blnIsNew = False
			oRecord.m_blnIsDirty = False
		Next

		Return atChanges
	End Function

	''' <summary>
	''' Follows the same create, upload, execute, drop sequence as BulkMerge, but #Source holds only
	''' the ID column and the final statement is a DELETE joined to it.
	''' </summary>
	Protected Shared Function BulkDelete(ByVal atRecords() As DbPcsPosCashAdjustment, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Integer
		Dim intDeleted As Integer
		Dim exDelete As Exception = Nothing

		' Create source temp table.
		CreateDeleteSourceTempTable(scConnection, stTransaction)

		Try
			Using dtSource = CreateBulkDeleteTable()
				' Create record rows.
				For Each oRecord As DbPcsPosCashAdjustment In atRecords
					Dim drRow = dtSource.NewRow

					oRecord.SetRowDelete(drRow)

					dtSource.Rows.Add(drRow)
				Next

				' Upload record rows.
				Using scBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
					' Prepare bulk copy.
					scBulkCopy.DestinationTableName = "#Source"

					' Columns are mapped by name, so the DataTable's column names must equal those
					' of #Source.
					For Each oColumn As DataColumn In dtSource.Columns
						scBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
					Next

					' Upload records to source temp table.
					scBulkCopy.WriteToServer(dtSource)
				End Using
			End Using

			' Execute bulk delete command.
			Using scDelete = CreateBulkDelete(scConnection, stTransaction)
				' The count is the number of rows the joined DELETE affected.
				intDeleted = scDelete.ExecuteNonQuery
			End Using
		Catch exTemp As Exception
			exDelete = exTemp
		Finally
			' After a failure within a transaction, #Source is left for the rollback, as in
			' BulkMerge.
			If (exDelete Is Nothing OrElse stTransaction Is Nothing) Then
				' Drop source temp table.
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try

		' Rethrow Delete Exception if encountered.
		If (exDelete IsNot Nothing) Then Throw exDelete

		Return intDeleted
	End Function

	''' <summary>
	''' Each MERGE output row holds the $action text and the source row index. Only the action is
	''' read, lowercased and tallied; any other value is ignored. Example: output rows INSERT,
	''' UPDATE, INSERT give Changes(2, 1, 0) with Total 3. The record array plays no part in the
	''' count.
	''' </summary>
	Protected Shared Function ProcessMerge(ByVal atRecords() As DbPcsPosCashAdjustment, ByVal scMerge As SqlClient.SqlCommand, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Changes
		Dim intInserted As Integer
		Dim intUpdated As Integer
		Dim intDeleted As Integer

		' Execute bulk merge and process each row.
		Using drReader = scMerge.ExecuteReader
			Try
				Do While (drReader.Read)
					Select Case CStr(drReader(0)).ToLowerInvariant
						Case "insert"
							intInserted += 1
						Case "update"
							intUpdated += 1
						Case "delete"
							intDeleted += 1
					End Select
				Loop
			Finally
				drReader.Close()
			End Try
		End Using

		Return New Changes(intInserted, intUpdated, intDeleted)
	End Function

	''' <summary>
	''' Builds a DataTable from the records and bulk copies it into #Source, which must already
	''' exist on this connection and transaction.
	''' </summary>
	Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords() As DbPcsPosCashAdjustment, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
		Using dtSource = CreateBulkMergeTable()
			' Create record rows.
			For Each oRecord In atRecords
				Dim drRow = dtSource.NewRow

				oRecord.SetRowMerge(drRow)

				dtSource.Rows.Add(drRow)
			Next

			' Upload record rows.
			Using scBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
				' Prepare bulk copy.
				scBulkCopy.DestinationTableName = "#Source"

				' Because mapping is by name, the identity column __RecordIndex__ can stay out of
				' the DataTable. The server numbers the rows 0, 1, 2 and so on as they arrive.
				For Each oColumn As DataColumn In dtSource.Columns
					scBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
				Next

				' Upload records to source temp table.
				scBulkCopy.WriteToServer(dtSource)
			End Using
		End Using
	End Sub

	Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
		' The column types follow the parameter types of the single-row commands. __RecordIndex__
		' starts at 0 and rises by 1 per row. __MODIFIED__ rejects NULL, so every uploaded row
		' must carry the flag.
		Dim strSql As String = "CREATE TABLE [#Source] ([PosCashAdjustmentID] UNIQUEIDENTIFIER, [SalesShiftID] BIGINT, [OperatorCode] SMALLINT, [OperatorCodeAuth] SMALLINT, [PosCashAdjustmentTimestamp] DATETIME2(7), [PosCashAdjustmentAmount] DECIMAL(29,9), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

		Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub

	Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
		' Holds only the key column, matching CreateBulkDeleteTable.
		Dim strSql As String = "CREATE TABLE [#Source] ([PosCashAdjustmentID] UNIQUEIDENTIFIER)"

		Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub

	''' <summary>
	''' A name starting with # is a local temp table, visible only to this connection's session,
	''' which is why every bulk step must use the same connection.
	''' </summary>
	Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
		Dim strSql As String = "DROP TABLE [#Source]"

		Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub

	''' <summary>
	''' The column order here sets the indexes used by SetRowMerge, and the names must match #Source
	''' for the bulk copy mappings.
	''' </summary>
	Protected Shared Function CreateBulkMergeTable() As DataTable
		Dim dtSource As New DataTable("PosCashAdjustments")

		dtSource.Columns.Add("PosCashAdjustmentID", GetType(Guid))
		dtSource.Columns.Add("SalesShiftID", GetType(Long))
		dtSource.Columns.Add("OperatorCode", GetType(Short))
		dtSource.Columns.Add("OperatorCodeAuth", GetType(Short))
		dtSource.Columns.Add("PosCashAdjustmentTimestamp", GetType(DateTime))
		dtSource.Columns.Add("PosCashAdjustmentAmount", GetType(Decimal))

		dtSource.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))

		Return dtSource
	End Function

	Protected Shared Function CreateBulkDeleteTable() As DataTable
		Dim dtSource As New DataTable("PosCashAdjustments")

		dtSource.Columns.Add("PosCashAdjustmentID", GetType(Guid))

		Return dtSource
	End Function

	''' <summary>
	''' Returns the first column of the first row, or Nothing when the result set is empty.
	''' </summary>
	Protected Shared Function LoadFromScalar(ByVal scCommand As SqlClient.SqlCommand) As Object
		Return scCommand.ExecuteScalar()
	End Function

	''' <summary>
	''' Reads at most one row: further rows are ignored, and an empty result returns Nothing.
	''' Closing in Finally releases the reader even when the constructor throws on a DBNull.
	''' </summary>
	Protected Shared Function LoadFromCommand(ByVal scCommand As SqlClient.SqlCommand) As DbPcsPosCashAdjustment
		Using drReader = scCommand.ExecuteReader
			Try
				If (drReader.Read) Then
					Return New DbPcsPosCashAdjustment(drReader)
				End If
			Finally
				drReader.Close()
			End Try
		End Using

		Return Nothing
	End Function

	''' <summary>
	''' Builds one object per row with the positional constructor, so the command must select the
	''' six columns in CreateSelect's order.
	''' </summary>
	Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlClient.SqlCommand) As List(Of DbPcsPosCashAdjustment)
		Dim lstRecords As New List(Of DbPcsPosCashAdjustment)

		Using drReader = scCommand.ExecuteReader
			Try
				Do While (drReader.Read)
					lstRecords.Add(New DbPcsPosCashAdjustment(drReader))
				Loop
			Finally
				drReader.Close()
			End Try
		End Using

		Return lstRecords
	End Function

	''' <summary>
	''' Sets the SQL type explicitly rather than letting it be inferred from the value.
	''' </summary>
	Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter(strName, sdtType) With
		{
			.Value = objValue
		}
	End Function

	Protected Shared Function CreateCount(ByVal astrWhere() As String, ByVal aspParams() As SqlClient.SqlParameter, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim strSql As String

		' Build query.
		strSql = "SELECT COUNT(*)" & vbNewLine &
		"FROM [PosCashAdjustments]"

		If (astrWhere IsNot Nothing AndAlso astrWhere.Length > 0) Then
			strSql += vbNewLine & "WHERE (" & String.Join(")" & vbNewLine &
			"AND (", astrWhere) & ")"
		End If

		Dim cmdCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)

		cmdCommand.CommandTimeout = SQLTIMEOUT

		If (aspParams IsNot Nothing AndAlso aspParams.Length > 0) Then
			cmdCommand.Parameters.AddRange(aspParams)
		End If

		Return cmdCommand
	End Function

	''' <summary>
	''' Overload with no row limit; it passes -1.
	''' </summary>
	Protected Shared Function CreateSelect(ByVal astrWhere() As String, ByVal aspParams() As SqlClient.SqlParameter, ByVal astrSort() As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
	End Function

	''' <summary>
	''' A negative limit omits TOP, while zero or more adds TOP (n), so 0 returns no rows. Sort
	''' entries are joined with commas as given, so each may carry its own ASC or DESC.
	''' </summary>
	Protected Shared Function CreateSelect(ByVal astrWhere() As String, ByVal aspParams() As SqlClient.SqlParameter, ByVal astrSort() As String, ByVal intLimit As Integer, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim strSql As String

		' Build query.
		If (intLimit < 0) Then
			strSql = "SELECT "
		Else
			strSql = "SELECT TOP (" & intLimit & ") "
		End If

		strSql += "[PosCashAdjustmentID], [SalesShiftID], [OperatorCode], [OperatorCodeAuth], [PosCashAdjustmentTimestamp], [PosCashAdjustmentAmount]" & vbNewLine &
		"FROM [PosCashAdjustments]"

		If (astrWhere IsNot Nothing AndAlso astrWhere.Length > 0) Then
			strSql += vbNewLine & "WHERE (" & String.Join(")" & vbNewLine &
			"AND (", astrWhere) & ")"
		End If

		If (astrSort IsNot Nothing AndAlso astrSort.Length > 0) Then
			strSql += vbNewLine & "ORDER BY " & String.Join(", ", astrSort)
		End If

        Dim cmdCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)

		cmdCommand.CommandTimeout = SQLTIMEOUT

		If (aspParams IsNot Nothing AndAlso aspParams.Length > 0) Then
			cmdCommand.Parameters.AddRange(aspParams)
		End If

		Return cmdCommand
	End Function

	''' <summary>
	''' Parameters are created without values, in a fixed order that SetParamsInsert fills by index.
	''' Reordering these Add calls needs the same change there.
	''' </summary>
	Protected Shared Function CreateInsert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim strSql As String = "INSERT INTO [PosCashAdjustments] ([PosCashAdjustmentID], [SalesShiftID], [OperatorCode], [OperatorCodeAuth], [PosCashAdjustmentTimestamp], [PosCashAdjustmentAmount])" & vbNewLine &
		"VALUES (@PosCashAdjustmentID, @SalesShiftID, @OperatorCode, @OperatorCodeAuth, @PosCashAdjustmentTimestamp, @PosCashAdjustmentAmount)"
        Dim cmdCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }

        cmdCommand.Parameters.Add("@PosCashAdjustmentID", SqlDbType.UniqueIdentifier)
        cmdCommand.Parameters.Add("@SalesShiftID", SqlDbType.BigInt)
        cmdCommand.Parameters.Add("@OperatorCode", SqlDbType.SmallInt)
        cmdCommand.Parameters.Add("@OperatorCodeAuth", SqlDbType.SmallInt)
        cmdCommand.Parameters.Add("@PosCashAdjustmentTimestamp", SqlDbType.DateTime2)
        cmdCommand.Parameters.Add("@PosCashAdjustmentAmount", SqlDbType.Decimal)

		Return cmdCommand
	End Function

	''' <summary>
	''' The key appears only in the WHERE, so an update never changes a row's ID. The parameter
	''' order matches SetParamsUpdate.
	''' </summary>
	Protected Shared Function CreateUpdate(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim strSql As String = "UPDATE [PosCashAdjustments]" & vbNewLine &
		"SET [SalesShiftID] = @SalesShiftID, [OperatorCode] = @OperatorCode, [OperatorCodeAuth] = @OperatorCodeAuth, [PosCashAdjustmentTimestamp] = @PosCashAdjustmentTimestamp, [PosCashAdjustmentAmount] = @PosCashAdjustmentAmount" & vbNewLine &
		"WHERE ([PosCashAdjustmentID] = @PosCashAdjustmentID)"
        Dim cmdCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }

        cmdCommand.Parameters.Add("@PosCashAdjustmentID", SqlDbType.UniqueIdentifier)
        cmdCommand.Parameters.Add("@SalesShiftID", SqlDbType.BigInt)
        cmdCommand.Parameters.Add("@OperatorCode", SqlDbType.SmallInt)
        cmdCommand.Parameters.Add("@OperatorCodeAuth", SqlDbType.SmallInt)
        cmdCommand.Parameters.Add("@PosCashAdjustmentTimestamp", SqlDbType.DateTime2)
        cmdCommand.Parameters.Add("@PosCashAdjustmentAmount", SqlDbType.Decimal)

        Return cmdCommand
	End Function

	''' <summary>
	''' Has a single parameter, filled by SetParamsDelete.
	''' </summary>
	Protected Shared Function CreateDelete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim strSql As String = "DELETE FROM [PosCashAdjustments]" & vbNewLine &
		"WHERE [PosCashAdjustmentID] = @PosCashAdjustmentID"
        Dim cmdCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }

        cmdCommand.Parameters.Add("@PosCashAdjustmentID", SqlDbType.UniqueIdentifier)

		Return cmdCommand
	End Function

	Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields() As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim strSql As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine &
		"MERGE INTO [PosCashAdjustments] AS d" & vbNewLine &
		"USING [#Source] AS s" & vbNewLine &
		"ON (((d.[PosCashAdjustmentID] IS NOT NULL AND s.[PosCashAdjustmentID] IS NOT NULL AND d.[PosCashAdjustmentID] = s.[PosCashAdjustmentID]) OR (d.[PosCashAdjustmentID] IS NULL AND s.[PosCashAdjustmentID] IS NULL)))" & vbNewLine

		' Make Partitioned.
		If (astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0) Then
			' Partition fields narrow the match to rows that also agree on those columns. Example:
			' {"SalesShiftID"} appends AND (d.[SalesShiftID] = s.[SalesShiftID]).
			strSql += "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField)
																						Return "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)
																					End Function).ToArray) & ")" & vbNewLine
		End If

		If (blnInsert) Then
			' Insert.
			strSql += "WHEN NOT MATCHED BY TARGET" & vbNewLine
			strSql += "    THEN INSERT ([PosCashAdjustmentID], [SalesShiftID], [OperatorCode], [OperatorCodeAuth], [PosCashAdjustmentTimestamp], [PosCashAdjustmentAmount])" & vbNewLine
			strSql += "    VALUES (s.[PosCashAdjustmentID], s.[SalesShiftID], s.[OperatorCode], s.[OperatorCodeAuth], s.[PosCashAdjustmentTimestamp], s.[PosCashAdjustmentAmount])" & vbNewLine
		End If

		If (blnDelete) Then
			' Delete.
			If (astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0) Then
				' With partitions, deletion is limited to target rows whose partition columns
				' equal parameters named @ plus the raw field name, such as @SalesShiftID. This
				' method adds no such parameters, so a caller passing partitions must add them;
				' the calls in this class pass Nothing.
				strSql += "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField)
																													   Return "d." & EscapeSqlName(strField) & " = @" & strField
																												   End Function).ToArray) & ")" & vbNewLine
			Else
				strSql += "WHEN NOT MATCHED BY SOURCE" & vbNewLine
			End If

			strSql += "    THEN DELETE" & vbNewLine
		End If

		If (blnUpdate) Then
			' Update.
			strSql += "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine
			strSql += "    THEN UPDATE SET d.[SalesShiftID] = s.[SalesShiftID], d.[OperatorCode] = s.[OperatorCode], d.[OperatorCodeAuth] = s.[OperatorCodeAuth], d.[PosCashAdjustmentTimestamp] = s.[PosCashAdjustmentTimestamp], d.[PosCashAdjustmentAmount] = s.[PosCashAdjustmentAmount]" & vbNewLine
		End If

		' A deleted row has no source row, so its output row carries a NULL index.
		strSql += "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine
		strSql += "SELECT * FROM @Output"

        Dim cmdCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {
            .CommandTimeout = SQLTIMEOUT
        }

        Return cmdCommand
	End Function

	''' <summary>
	''' Removes target rows whose ID equals one in #Source, using the same NULL-matching rule as the
	''' MERGE.
	''' </summary>
	Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim strSql As String = "DELETE d" & vbNewLine &
		"FROM [PosCashAdjustments] d" & vbNewLine &
		"INNER JOIN [#Source] s ON (((d.[PosCashAdjustmentID] IS NOT NULL AND s.[PosCashAdjustmentID] IS NOT NULL AND d.[PosCashAdjustmentID] = s.[PosCashAdjustmentID]) OR (d.[PosCashAdjustmentID] IS NULL AND s.[PosCashAdjustmentID] IS NULL)))"
		Dim cmdCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {
			.CommandTimeout = SQLTIMEOUT
		}

		Return cmdCommand
	End Function

	''' <summary>
	''' Doubles any closing bracket so the name stays a single identifier; for example, a]b becomes
	''' [a]]b].
	''' </summary>
	Protected Shared Function EscapeSqlName(ByVal strName As String) As String
		Return "[" & strName.Replace("]", "]]") & "]"
	End Function

	''' <summary>
	''' SUM gives NULL when the shift has no rows, which arrives as DBNull, and the method then
	''' returns 0. A value that CDec can't convert also leaves the result at 0.
	''' </summary>
	Public Shared Function GetShiftCashAdjustmentTotal(ByVal lngShiftID As Long, ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Decimal
		Dim strSql As String = "SELECT SUM([PosCashAdjustmentAmount]) FROM [PosCashAdjustments] WHERE [SalesShiftID] = @SalesShiftID"
		Dim decTotal As Decimal
		Dim objValue As Object

		Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
			scCommand.Parameters.Add(CreateParam("@SalesShiftID", SqlDbType.Decimal, lngShiftID))

			objValue = scCommand.ExecuteScalar

			If (objValue IsNot Nothing AndAlso Not TypeOf objValue Is DBNull) Then
				Try
					decTotal = CDec(objValue)
				Catch
					' Do nothing...
				End Try
			End If
		End Using

		Return decTotal
	End Function

	''' <summary>
	''' Holds column positions found by name in a reader, for the ordinals constructor. A field is
	''' -1 when its column is absent.
	''' </summary>
	Public NotInheritable Class Ordinals
		Public FieldPosCashAdjustmentID As Integer
		Public FieldSalesShiftID As Integer
		Public FieldOperatorCode As Integer
		Public FieldOperatorCodeAuth As Integer
		Public FieldPosCashAdjustmentTimestamp As Integer
		Public FieldPosCashAdjustmentAmount As Integer

		''' <summary>
		''' Names are lowercased on both sides, so the match ignores case. An optional prefix goes
		''' before each expected name; for example, the prefix "a_" looks for "a_salesshiftid". When
		''' names repeat, IndexOf returns the first position.
		''' </summary>
		Public Sub New(ByVal drReader As SqlClient.SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
			Dim lstNames As New List(Of String)

			For intIndex As Integer = 0 To drReader.FieldCount - 1
				lstNames.Add(drReader.GetName(intIndex).ToLower())
			Next

			FieldPosCashAdjustmentID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "PosCashAdjustmentID").ToLower())
			FieldSalesShiftID = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "SalesShiftID").ToLower())
			FieldOperatorCode = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "OperatorCode").ToLower())
			FieldOperatorCodeAuth = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "OperatorCodeAuth").ToLower())
			FieldPosCashAdjustmentTimestamp = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "PosCashAdjustmentTimestamp").ToLower())
			FieldPosCashAdjustmentAmount = lstNames.IndexOf((If(strFieldPrefix, String.Empty) & "PosCashAdjustmentAmount").ToLower())
		End Sub
	End Class

	''' <summary>
	''' Counts of merge actions. Total is computed once in the constructor and doesn't follow later
	''' changes to the other fields. Example: New Changes(2, 1, 0) gives Total 3.
	''' </summary>
	Public Structure Changes
		Public Total As Integer
		Public Inserted As Integer
		Public Updated As Integer
		Public Deleted As Integer

		Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
			Total = intInserted + intUpdated + intDeleted
			Inserted = intInserted
			Updated = intUpdated
			Deleted = intDeleted
		End Sub
	End Structure

	''' <summary>
	''' Async counterpart of GetCount with the same SQL; the Object result is converted to Integer
	''' on return.
	''' </summary>
	Public Shared Async Function GetCountAsync(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Integer)
		Using scCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return Await LoadFromScalarAsync(scCommand)
		End Using
	End Function

	Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosCashAdjustment))
		Using scCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return Await LoadFromCommandListAsync(scCommand)
		End Using
	End Function

	''' <summary>
	''' Returns Nothing when no row has the ID, as LoadByID does.
	''' </summary>
	Public Shared Async Function LoadByIDAsync(ByVal gPosCashAdjustmentID As Guid, ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of DbPcsPosCashAdjustment)
		Using scCommand = CreateSelect({"[PosCashAdjustmentID] = @PosCashAdjustmentID"}, {CreateParam("@PosCashAdjustmentID", SqlDbType.UniqueIdentifier, gPosCashAdjustmentID)}, Nothing, scConnection, stTransaction)
			Return Await LoadFromCommandAsync(scCommand)
		End Using
	End Function

	''' <summary>
	''' Makes the same insert-or-update choice and flag reset as Save, with the database call
	''' awaited.
	''' </summary>
	Public Async Function SaveAsync(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task
		If (m_blnIsNew) Then
			Using scCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(scCommand)

				Await scCommand.ExecuteNonQueryAsync()

				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		Else
			If (m_blnIsDirty) Then
				Using scCommand = CreateUpdate(scConnection, stTransaction)
					SetParamsUpdate(scCommand)

					Await scCommand.ExecuteNonQueryAsync()

					m_blnIsNew = False
					m_blnIsDirty = False
				End Using
			End If
		End If
	End Function

	''' <summary>
	''' A record that was never saved is skipped, and the flags stay unchanged, as in Delete.
	''' </summary>
	Public Async Function DeleteAsync(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task
		If (Not m_blnIsNew) Then
			Using scCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)

				Await scCommand.ExecuteNonQueryAsync()
			End Using
		End If
	End Function

	''' <summary>
	''' Applies the same filtering as the shared Save before the awaited merge.
	''' </summary>
	Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsPosCashAdjustment), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Changes)
		Dim lstSaveRecords As New LinkedList(Of DbPcsPosCashAdjustment)

		For Each oRecord In lstRecords
			If (oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty) Then
				lstSaveRecords.AddLast(oRecord)
			End If
		Next

		Return Await BulkMergeAsync(lstSaveRecords.ToArray, True, True, False, scConnection, stTransaction)
	End Function

	''' <summary>
	''' Deletes everything not listed, as Sync does, so an empty list clears the table.
	''' </summary>
	Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsPosCashAdjustment), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Changes)
		Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
	End Function

	Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsPosCashAdjustment), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Integer)
		Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)
	End Function

	''' <summary>
	''' Visual Basic doesn't allow Await in a Finally block, and the drop there is the synchronous
	''' DropSourceTempTable on the same connection and transaction.
	''' </summary>
	Protected Shared Async Function BulkMergeAsync(ByVal atRecords() As DbPcsPosCashAdjustment, ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task(Of Changes)
		Dim atChanges As Changes
		Dim exUpload As Exception = Nothing

		' Create source temp table.
		Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

		Try
			' Upload records to be merged.
			Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

			' Execute bulk merge command and get changes.
			Using scMerge = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				atChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
			End Using
		Catch exTemp As Exception
			exUpload = exTemp
		Finally
			If (exUpload Is Nothing OrElse stTransaction Is Nothing) Then
				' Drop source temp table.
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try

		' Verify Upload.
		If (exUpload IsNot Nothing) Then Throw exUpload

		' Set all records to non-dirty.
		For Each oRecord In atRecords
			oRecord.m_blnIsNew = False
			oRecord.m_blnIsDirty = False
		Next

		Return atChanges
	End Function

	''' <summary>
	''' Mirrors BulkDelete with the upload and delete awaited. The Finally drop stays synchronous,
	''' as in BulkMergeAsync.
	''' </summary>
	Protected Shared Async Function BulkDeleteAsync(ByVal atRecords() As DbPcsPosCashAdjustment, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task(Of Integer)
		Dim intDeleted As Integer
		Dim exDelete As Exception = Nothing

		' Create source temp table.
		Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

		Try
			Using dtSource = CreateBulkDeleteTable()
				' Create record rows.
				For Each oRecord As DbPcsPosCashAdjustment In atRecords
					Dim drRow = dtSource.NewRow

					oRecord.SetRowDelete(drRow)

					dtSource.Rows.Add(drRow)
				Next

				' Upload record rows.
				Using scBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
					' Prepare bulk copy.
					scBulkCopy.DestinationTableName = "#Source"

					For Each oColumn As DataColumn In dtSource.Columns
						scBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
					Next

					' Upload records to source temp table.
					Await scBulkCopy.WriteToServerAsync(dtSource)
				End Using
			End Using

			' Execute bulk delete command.
			Using scDelete = CreateBulkDelete(scConnection, stTransaction)
				intDeleted = Await scDelete.ExecuteNonQueryAsync
			End Using
		Catch exTemp As Exception
			exDelete = exTemp
		Finally
			If (exDelete Is Nothing OrElse stTransaction Is Nothing) Then
				' Drop source temp table.
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try

		' Rethrow Delete Exception if encountered.
		If (exDelete IsNot Nothing) Then Throw exDelete

		Return intDeleted
	End Function

	''' <summary>
	''' Produces the same tally as ProcessMerge, reading the output rows asynchronously.
	''' </summary>
	Protected Shared Async Function ProcessMergeAsync(ByVal atRecords() As DbPcsPosCashAdjustment, ByVal scMerge As SqlClient.SqlCommand, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task(Of Changes)
		Dim intInserted As Integer
		Dim intUpdated As Integer
		Dim intDeleted As Integer

		' Execute bulk merge and process each row.
		Using drReader = Await scMerge.ExecuteReaderAsync
			Try
				Do While (Await drReader.ReadAsync)
					Select Case CStr(drReader(0)).ToLowerInvariant
						Case "insert"
							intInserted += 1
						Case "update"
							intUpdated += 1
						Case "delete"
							intDeleted += 1
					End Select
				Loop
			Finally
				drReader.Close()
			End Try
		End Using

		Return New Changes(intInserted, intUpdated, intDeleted)
	End Function

	''' <summary>
	''' Builds the same DataTable and name mapping as UploadMergeRecordsToTemp, with the bulk copy
	''' awaited.
	''' </summary>
	Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords() As DbPcsPosCashAdjustment, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task
		Using dtSource = CreateBulkMergeTable()
			' Create record rows.
			For Each oRecord In atRecords
				Dim drRow = dtSource.NewRow

				oRecord.SetRowMerge(drRow)

				dtSource.Rows.Add(drRow)
			Next

			' Upload record rows.
			Using scBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
				' Prepare bulk copy.
				scBulkCopy.DestinationTableName = "#Source"

				For Each oColumn As DataColumn In dtSource.Columns
					scBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
				Next

				' Upload records to source temp table.
				Await scBulkCopy.WriteToServerAsync(dtSource)
			End Using
		End Using
	End Function

	''' <summary>
	''' Uses the same #Source definition as CreateMergeSourceTempTable; the two strings must stay
	''' identical for synchronous and async merges to behave alike.
	''' </summary>
	Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task
		Dim strSql As String = "CREATE TABLE [#Source] ([PosCashAdjustmentID] UNIQUEIDENTIFIER, [SalesShiftID] BIGINT, [OperatorCode] SMALLINT, [OperatorCodeAuth] SMALLINT, [PosCashAdjustmentTimestamp] DATETIME2(7), [PosCashAdjustmentAmount] DECIMAL(29,9), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

		Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using
	End Function

	Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task
		Dim strSql As String = "CREATE TABLE [#Source] ([PosCashAdjustmentID] UNIQUEIDENTIFIER)"

		Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using
	End Function

	Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Task
		Dim strSql As String = "DROP TABLE [#Source]"

		Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using
	End Function

	''' <summary>
	''' Returns the first column of the first row, or Nothing for an empty result.
	''' </summary>
	Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlClient.SqlCommand) As Task(Of Object)
		Return Await scCommand.ExecuteScalarAsync()
	End Function

	''' <summary>
	''' Holds the record in a local and returns it after the reader is closed; the result is Nothing
	''' when no row was read.
	''' </summary>
	Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlClient.SqlCommand) As Task(Of DbPcsPosCashAdjustment)
		Dim oRecord As DbPcsPosCashAdjustment = Nothing

		Using drReader = Await scCommand.ExecuteReaderAsync
			Try
				If (Await drReader.ReadAsync) Then
					oRecord = New DbPcsPosCashAdjustment(drReader)
				End If
			Finally
				drReader.Close()
			End Try
		End Using

		Return oRecord
	End Function

	''' <summary>
	''' Async version of LoadFromCommandList, with the same column-order requirement.
	''' </summary>
	Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlClient.SqlCommand) As Task(Of List(Of DbPcsPosCashAdjustment))
		Dim lstRecords As New List(Of DbPcsPosCashAdjustment)

		Using drReader = Await scCommand.ExecuteReaderAsync
			Try
				Do While (Await drReader.ReadAsync)
					lstRecords.Add(New DbPcsPosCashAdjustment(drReader))
				Loop
			Finally
				drReader.Close()
			End Try
		End Using

		Return lstRecords
	End Function
End Class
