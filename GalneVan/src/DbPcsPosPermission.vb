''' <summary>
''' Maps one row of the PosPermissions SQL Server table to an object that raises change
''' notifications and tracks whether it is new or modified. Instances are created empty with a fresh
''' Guid, or filled from a SqlDataReader either by fixed column positions or by an Ordinals lookup.
''' Single records are written with parameterised INSERT, UPDATE or DELETE commands chosen from the
''' new and dirty flags. Lists are written in bulk: rows are copied into a connection-scoped #Source
''' temp table, a generated MERGE or joined DELETE applies them, and the temp table is then dropped.
''' Each operation exists in a blocking form and an Async form with the same steps.
''' </summary>
Public Class DbPcsPosPermission

	Implements System.ComponentModel.INotifyPropertyChanged

	Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' CommandTimeout counts seconds, so 30 allows 30 seconds per command.
	''' </summary>
	Public Const SQLTIMEOUT As Integer = 30
	''' <summary>
	''' Name of the extra temp-table and DataTable column that carries each record's dirty flag into
	''' the bulk MERGE. Only rows with this bit set to 1 take the MERGE's update branch.
	''' </summary>
	Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"
	''' <summary>
	''' Primary key of the row, matched in UPDATE, DELETE and both bulk joins.
	''' </summary>
	Private m_gPosPermissionID As Guid
	Private m_gPrivilegeID As Guid
	Private m_strPermissionName As String
	Private m_blnPermissionGranted As Boolean
	''' <summary>
	''' Nullable because the column allows NULL: Nothing is written as DBNull.Value and DBNull is
	''' read back as Nothing.
	''' </summary>
	Private m_intPermissionMode As Integer?

	''' <summary>
	''' True only for objects built by the parameterless constructor, until a save or bulk merge
	''' succeeds. It decides INSERT over UPDATE in Save and makes Delete do nothing.
	''' </summary>
	Private m_blnIsNew As Boolean
	''' <summary>
	''' Set by every setter except the key's, and cleared after a successful write. Save issues an
	''' UPDATE only when this is True, and SetRowMerge copies it into the modified flag column.
	''' </summary>
	Private m_blnIsDirty As Boolean

	''' <summary>
	''' Bracket-quoted column names, in the same order CreateSelect lists them and the reader
	''' constructor reads them.
	''' </summary>
	Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[PosPermissionID]", "[PrivilegeID]", "[PermissionName]", "[PermissionGranted]", "[PermissionMode]"}

	Public Property PosPermissionID As Guid
		Get
			Return m_gPosPermissionID
		End Get
		Set(value As Guid)
			If Not Object.Equals(m_gPosPermissionID, value) Then
				m_gPosPermissionID = value
				RaisePropertyChanged("PosPermissionID")
			End If
		End Set
	End Property

	Public Property PrivilegeID As Guid
		Get
			Return m_gPrivilegeID
		End Get
		Set(value As Guid)
			If Not Object.Equals(m_gPrivilegeID, value) Then
				m_gPrivilegeID = value
				m_blnIsDirty = True
				RaisePropertyChanged("PrivilegeID")
			End If
		End Set
	End Property

	Public Property PermissionName As [String]
		Get
			Return m_strPermissionName
		End Get
		Set(value As [String])
			If Not Object.Equals(m_strPermissionName, value) Then
				m_strPermissionName = value
				m_blnIsDirty = True
				RaisePropertyChanged("PermissionName")
			End If
		End Set
	End Property

	Public Property PermissionGranted As Boolean
		Get
			Return m_blnPermissionGranted
		End Get
		Set(value As Boolean)
			If Not Object.Equals(m_blnPermissionGranted, value) Then
				m_blnPermissionGranted = value
				m_blnIsDirty = True
				RaisePropertyChanged("PermissionGranted")
			End If
		End Set
	End Property

	Public Property PermissionMode As Integer?
		Get
			Return m_intPermissionMode
		End Get
		Set(value As Integer?)
			If Not Object.Equals(m_intPermissionMode, value) Then
				m_intPermissionMode = value
				m_blnIsDirty = True
				RaisePropertyChanged("PermissionMode")
			End If
		End Set
	End Property

	''' <summary>
	''' A new key is generated on the client, so the record has its final ID before any INSERT.
	''' m_blnIsDirty stays False, but m_blnIsNew alone makes Save insert it.
	''' </summary>
	Public Sub New()
		m_gPosPermissionID = System.Guid.NewGuid()
		m_blnIsNew = True
	End Sub

	''' <summary>
	''' Reads columns 0 to 4 by position, so the reader must return them in CreateSelect's order:
	''' PosPermissionID, PrivilegeID, PermissionName, PermissionGranted, PermissionMode. Both flags
	''' stay False, so a loaded record is treated as existing and clean.
	''' </summary>
	Protected Sub New(drReader As SqlClient.SqlDataReader)
		m_gPosPermissionID = DirectCast(drReader(0), Guid)
		m_gPrivilegeID = DirectCast(drReader(1), Guid)
		' CStr of a DBNull value throws, so a NULL PermissionName cannot be loaded through this
		' constructor.
		m_strPermissionName = CStr(drReader(2))
		m_blnPermissionGranted = CBool(drReader(3))
		m_intPermissionMode = If(drReader.IsDBNull(4) = False, New Int32?(CInt(drReader(4))), New Int32?())
	End Sub

	''' <summary>
	''' For readers whose columns are in any order or partly missing. An ordinal of -1 skips that
	''' field and leaves its default, for example Guid.Empty for the key, so such a record would
	''' later save against that default ID.
	''' </summary>
	Public Sub New(drReader As SqlClient.SqlDataReader, oOrdinals As Ordinals)
		If oOrdinals.FieldPosPermissionID > -1 Then m_gPosPermissionID = DirectCast(drReader(oOrdinals.FieldPosPermissionID), Guid)
		If oOrdinals.FieldPrivilegeID > -1 Then m_gPrivilegeID = DirectCast(drReader(oOrdinals.FieldPrivilegeID), Guid)
		If oOrdinals.FieldPermissionName > -1 Then m_strPermissionName = CStr(drReader(oOrdinals.FieldPermissionName))
		If oOrdinals.FieldPermissionGranted > -1 Then m_blnPermissionGranted = CBool(drReader(oOrdinals.FieldPermissionGranted))
		If oOrdinals.FieldPermissionMode > -1 Then m_intPermissionMode = If(drReader.IsDBNull(oOrdinals.FieldPermissionMode) = False, New Int32?(CInt(drReader(oOrdinals.FieldPermissionMode))), New Int32?())
	End Sub

	''' <summary>
	''' Called by each setter only after the field already holds the new value, so handlers reading
	''' the property see the updated value.
	''' </summary>
	Protected Sub RaisePropertyChanged(strPropertyName As String)
		RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(strPropertyName))
	End Sub

	''' <summary>
	''' Parameters are filled by index, so the order must match the Parameters.Add calls in
	''' CreateInsert. Index 4 becomes DBNull.Value when the mode is Nothing so that SQL stores NULL.
	''' </summary>
	Protected Sub SetParamsInsert(scCommand As SqlClient.SqlCommand)
		scCommand.Parameters(0).Value = m_gPosPermissionID
		scCommand.Parameters(1).Value = m_gPrivilegeID
		scCommand.Parameters(2).Value = m_strPermissionName
		scCommand.Parameters(3).Value = m_blnPermissionGranted
		scCommand.Parameters(4).Value = If(m_intPermissionMode Is Nothing = False, DirectCast(m_intPermissionMode, Object), DBNull.Value)
	End Sub

	Protected Sub SetParamsUpdate(scCommand As SqlClient.SqlCommand)
		scCommand.Parameters(0).Value = m_gPosPermissionID
		scCommand.Parameters(1).Value = m_gPrivilegeID
		scCommand.Parameters(2).Value = m_strPermissionName
		scCommand.Parameters(3).Value = m_blnPermissionGranted
		scCommand.Parameters(4).Value = If(m_intPermissionMode Is Nothing = False, DirectCast(m_intPermissionMode, Object), DBNull.Value)
	End Sub

	Protected Sub SetParamsDelete(scCommand As SqlClient.SqlCommand)
		scCommand.Parameters(0).Value = m_gPosPermissionID
	End Sub

	''' <summary>
	''' Column indexes follow CreateBulkMergeTable: 0 to 4 are the data fields and 5 is the modified
	''' flag. The temp table's identity column is not part of the DataTable, so the server numbers
	''' each row itself.
	''' </summary>
	Protected Sub SetRowMerge(drRow As DataRow)
		drRow(0) = m_gPosPermissionID
		drRow(1) = m_gPrivilegeID
		drRow(2) = m_strPermissionName
		drRow(3) = m_blnPermissionGranted
		drRow(4) = If(m_intPermissionMode Is Nothing = False, DirectCast(m_intPermissionMode, Object), DBNull.Value)
		drRow(5) = m_blnIsDirty
	End Sub

	Protected Sub SetRowDelete(drRow As DataRow)
		drRow(0) = m_gPosPermissionID
	End Sub

	''' <summary>
	''' COUNT(*) returns an int, so the Object from ExecuteScalar converts directly with CInt.
	''' </summary>
	Public Shared Function GetCount(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Int32
		Using scCommand As SqlClient.SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return CInt(LoadFromScalar(scCommand))
		End Using
	End Function

	''' <summary>
	''' No filter, sort or limit is given, so every row is returned in whatever order the server
	''' chooses.
	''' </summary>
	Public Shared Function LoadAll(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As List(Of DbPcsPosPermission)
		Using scCommand As SqlClient.SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return DbPcsPosPermission.LoadFromCommandList(scCommand)
		End Using
	End Function

	''' <summary>
	''' LoadFromCommand reads at most the first row and returns Nothing when no row has this key.
	''' </summary>
	Public Shared Function LoadByID(gPosPermissionID As Guid, scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As DbPcsPosPermission
		Using scCommand As SqlClient.SqlCommand = CreateSelect(New [String]() {"[PosPermissionID] = @PosPermissionID"}, New SqlClient.SqlParameter() {CreateParam("@PosPermissionID", SqlDbType.UniqueIdentifier, gPosPermissionID)}, Nothing, scConnection, stTransaction)
			Return DbPcsPosPermission.LoadFromCommand(scCommand)
		End Using
	End Function

	''' <summary>
	''' New records are inserted whether or not any property changed. Existing records are updated
	''' only when dirty, and a clean existing record sends nothing. The flags are cleared only after
	''' ExecuteNonQuery returns, so if it throws the same call can be retried.
	''' </summary>
	Public Sub Save(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing)
		If m_blnIsNew Then
			Using scCommand As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(scCommand)
				scCommand.ExecuteNonQuery()
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		ElseIf m_blnIsDirty Then
			Using scCommand As SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)
				SetParamsUpdate(scCommand)
				scCommand.ExecuteNonQuery()
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		End If
	End Sub

	''' <summary>
	''' A new record is skipped because it was never written. The flags are not changed after the
	''' delete.
	''' </summary>
	Public Sub Delete(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing)
		If m_blnIsNew = False Then
			Using scCommand As SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)
				scCommand.ExecuteNonQuery()
			End Using
		End If
	End Sub

	''' <summary>
	''' Only new or dirty records are sent, and delete is off. For example, of 10 records with 2 new
	''' and 1 dirty, 3 rows go to #Source. The result is 2 inserts and 1 update if the two new IDs
	''' are not already in the table.
	''' </summary>
	Public Shared Function Save(lstRecords As List(Of DbPcsPosPermission), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
		Dim lstChangedRecords As LinkedList(Of DbPcsPosPermission) = New LinkedList(Of DbPcsPosPermission)()
		For Each oRecord As DbPcsPosPermission In lstRecords
			If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then
				lstChangedRecords.AddLast(oRecord)
			End If
		Next

		Return BulkMerge(lstChangedRecords.ToArray(), True, True, False, scConnection, stTransaction)
	End Function

	''' <summary>
	''' All records are sent with delete enabled and no partition fields, so every table row whose
	''' key is absent from the list is deleted. An empty list therefore deletes every row in
	''' PosPermissions. Unmodified existing records match but produce no update and are not counted.
	''' </summary>
	Public Shared Function Sync(lstRecords As List(Of DbPcsPosPermission), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
		Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
	End Function

	''' <summary>
	''' Returns the number of table rows removed, which can be less than the list size when some
	''' keys are not present.
	''' </summary>
	Public Shared Function Delete(lstRecords As List(Of DbPcsPosPermission), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
		Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
	End Function
	
	''' <summary>
	''' The temp table is created before the Try, so a failure there propagates directly with
	''' nothing to drop. Any later exception is held so the cleanup in Finally can run first and it
	''' can then be rethrown. Flags are cleared on every record only after the whole merge has
	''' succeeded.
	''' </summary>
	Protected Shared Function BulkMerge(atRecords() As DbPcsPosPermission, blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Changes
		Dim oCaughtException As Exception = Nothing
		Dim oChanges As Changes

		CreateMergeSourceTempTable(scConnection, stTransaction)
		Try
			UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

			Using scMerge As SqlClient.SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				oChanges = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
			End Using
		Catch ex As Exception
			oCaughtException = ex
		Finally
			' With no transaction, #Source is dropped even after a failure, so the connection can
			' run another bulk call. Inside a transaction, a failure leaves the table to be
			' removed by the caller's rollback; until that happens, the next CREATE TABLE
			' [#Source] on the connection fails.
			If oCaughtException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
		End Try

		If oCaughtException IsNot Nothing Then Throw oCaughtException

		For Each oRecord As DbPcsPosPermission In atRecords
			oRecord.m_blnIsNew = False
			oRecord.m_blnIsDirty = False
		Next

		Return oChanges
	End Function

	''' <summary>
	''' Uses the same create, copy, execute and drop sequence as BulkMerge, with a one-column temp
	''' table that holds only keys.
	''' </summary>
	Protected Shared Function BulkDelete(atRecords() As DbPcsPosPermission, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Integer
		Dim intRecordsDeleted As Integer
		Dim oCaughtException As Exception = Nothing
		
		CreateDeleteSourceTempTable(scConnection, stTransaction)
		Try
			Using dtBulkDelete As DataTable = CreateBulkDeleteTable()
				Dim drRow As DataRow

				For Each oRecord As DbPcsPosPermission In atRecords
					drRow = dtBulkDelete.NewRow()
					oRecord.SetRowDelete(drRow)
					dtBulkDelete.Rows.Add(drRow)
				Next

				' The bulk copy joins the caller's transaction, so rows copied into #Source are
				' rolled back with it.
				Using scBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
					scBulkCopy.DestinationTableName = "#Source"
					For Each dcColumn As DataColumn In dtBulkDelete.Columns
						' Columns are mapped by name rather than position, so the copy does not
						' depend on the DataTable's column order matching the temp table.
						scBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
					Next

					scBulkCopy.WriteToServer(dtBulkDelete)
				End Using
			End Using
			Using scDelete As SqlClient.SqlCommand = CreateBulkDelete(scConnection, stTransaction)
				intRecordsDeleted = scDelete.ExecuteNonQuery()
			End Using
		Catch ex As Exception
			oCaughtException = ex
		Finally
			If oCaughtException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
		End Try

		If oCaughtException IsNot Nothing Then Throw oCaughtException

		Return intRecordsDeleted
	End Function

	''' <summary>
	''' Each row of the MERGE output is one affected target row. Column 0 holds the $action text,
	''' which is lowercased before counting. For example, output rows INSERT, INSERT, UPDATE give
	''' Changes(2, 1, 0) with a Total of 3.
	''' </summary>
	Protected Shared Function ProcessMerge(atRecords() As DbPcsPosPermission, scMerge As SqlClient.SqlCommand, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Changes
		Dim intInserted, intUpdated, intDeleted As Integer

		Using drReader As SqlClient.SqlDataReader = scMerge.ExecuteReader()
			Try
				 While drReader.Read()
 					Select Case CStr(drReader(0)).ToLowerInvariant()
						Case "insert"
							intInserted += 1
						Case "update"
							intUpdated += 1
						Case "delete"
							intDeleted += 1
 					End Select
				End While
			Finally
				drReader.Close()
			End Try
		End Using

		Return New Changes(intInserted, intUpdated, intDeleted)
	End Function

	Protected Shared Sub UploadMergeRecordsToTemp(atRecords() As DbPcsPosPermission, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)

		Using dtBulkMerge As DataTable = CreateBulkMergeTable()
			Dim drRow As DataRow

			For Each oRecord As DbPcsPosPermission In atRecords
				drRow = dtBulkMerge.NewRow()
				oRecord.SetRowMerge(drRow)
				dtBulkMerge.Rows.Add(drRow)
			Next

			' Mapping by name matters here because #Source has an extra __RecordIndex__ identity
			' column. Positional mapping would shift the modified flag into the wrong column.
			Using scBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
				scBulkCopy.DestinationTableName = "#Source"
				For Each dcColumn As DataColumn In dtBulkMerge.Columns
					scBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
				Next

				scBulkCopy.WriteToServer(dtBulkMerge)
			End Using
		End Using
	End Sub

	''' <summary>
	''' [__RecordIndex__] is IDENTITY(0, 1), so rows are numbered 0, 1, 2 in upload order and the
	''' MERGE outputs that number beside each action. The modified flag is NOT NULL, so every
	''' uploaded row must carry a Boolean.
	''' </summary>
	Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
		Dim strCommand As String = "CREATE TABLE [#Source] ([PosPermissionID] UNIQUEIDENTIFIER, [PrivilegeID] UNIQUEIDENTIFIER, [PermissionName] VARCHAR(MAX), [PermissionGranted] BIT, [PermissionMode] INT, [__RecordIndex__] BIGINT IDENTITY(0, 1), " & 
				 EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " BIT NOT NULL)"

		Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub

	''' <summary>
	''' A single-key staging table. Because it shares the name #Source with the merge table, only
	''' one bulk operation at a time can use a connection.
	''' </summary>
	Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
		Dim strCommand As String = "CREATE TABLE [#Source] ([PosPermissionID] UNIQUEIDENTIFIER)"

		Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub

	''' <summary>
	''' The same command removes either version of #Source, since both use that one name.
	''' </summary>
	Protected Shared Sub DropSourceTempTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)
		Dim strCommand As String = "DROP TABLE [#Source]"

		Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub

	''' <summary>
	''' Column names must match the temp table's names for the name-based bulk copy mappings to
	''' resolve. The table name passed here has no effect on the copy destination, which is set
	''' separately to #Source.
	''' </summary>
	Protected Shared Function CreateBulkMergeTable() As DataTable
		Dim dtBulkMerge As New DataTable("PosPermissions")

		dtBulkMerge.Columns.Add("PosPermissionID", GetType(Guid))
		dtBulkMerge.Columns.Add("PrivilegeID", GetType(Guid))
		dtBulkMerge.Columns.Add("PermissionName", GetType([String]))
		dtBulkMerge.Columns.Add("PermissionGranted", GetType(Boolean))
		dtBulkMerge.Columns.Add("PermissionMode", GetType(Int32))
		dtBulkMerge.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))

		Return dtBulkMerge
	End Function

	Protected Shared Function CreateBulkDeleteTable() As DataTable
		Dim dtBulkDelete As New DataTable("PosPermissions")

		dtBulkDelete.Columns.Add("PosPermissionID", GetType(Guid))

		Return dtBulkDelete
	End Function

	Protected Shared Function LoadFromScalar(scCommand As SqlClient.SqlCommand) As Object
		Return scCommand.ExecuteScalar()
	End Function

	''' <summary>
	''' Reads at most one row, so if several rows match the command, the rest are ignored. Nothing
	''' is returned when the result is empty.
	''' </summary>
	Protected Shared Function LoadFromCommand(scCommand As SqlClient.SqlCommand) As DbPcsPosPermission
		Using drReader As SqlClient.SqlDataReader = scCommand.ExecuteReader()
			Try
					If drReader.Read() Then
						Return New DbPcsPosPermission(drReader)
					End If
			Finally
				drReader.Close()
			End Try
		End Using

		Return Nothing
	End Function

	''' <summary>
	''' Each row goes through the positional constructor, so the command must select the five
	''' columns in CreateSelect's order.
	''' </summary>
	Protected Shared Function LoadFromCommandList(scCommand As SqlClient.SqlCommand) As List(Of DbPcsPosPermission)
		Dim lstReturn As New List(Of DbPcsPosPermission)()

		Using drReader As SqlClient.SqlDataReader = scCommand.ExecuteReader()
			Try
				While drReader.Read()
					lstReturn.Add(New DbPcsPosPermission(drReader))
				End While
			Finally
				drReader.Close()
			End Try
		End Using

		Return lstReturn
	End Function

	Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlClient.SqlParameter
		Dim pmtReturn As New SqlClient.SqlParameter(strName, sdtType)
		pmtReturn.Value = objValue

		Return pmtReturn
	End Function

	''' <summary>
	''' Each entry of astrWhere is raw SQL text wrapped in parentheses and joined with AND. For
	''' example, {"a = 1", "b = 2"} becomes WHERE (a = 1) on one line and AND (b = 2) on the next.
	''' Values therefore belong in aspParams, not in the text.
	''' </summary>
	Protected Shared Function CreateCount(astrWhere() As String, aspParams() As SqlClient.SqlParameter, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim scReturn As SqlClient.SqlCommand
		Dim strCommand As String

		strCommand = "SELECT COUNT(*)" & vbNewLine &
					 "FROM [PosPermissions]"

		If astrWhere Is Nothing = False AndAlso astrWhere.Length > 0 Then
			strCommand = strCommand & vbNewLine &
						 "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
		End If

		scReturn = New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
		scReturn.CommandTimeout = SQLTIMEOUT
		If aspParams Is Nothing = False AndAlso aspParams.Length > 0 Then scReturn.Parameters.AddRange(aspParams)

		Return scReturn
	End Function

	Protected Shared Function CreateSelect(astrWhere() As String, aspParams() As SqlClient.SqlParameter, astrSort() As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
	End Function

	''' <summary>
	''' A negative intLimit omits TOP; 5 gives SELECT TOP (5); 0 gives TOP (0), which returns no
	''' rows. Where clauses are joined as in CreateCount, and sort entries are raw ORDER BY terms
	''' joined with commas.
	''' </summary>
	Protected Shared Function CreateSelect(astrWhere() As String, aspParams() As SqlClient.SqlParameter, astrSort() As String, intLimit As Integer, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim scReturn As SqlClient.SqlCommand
		Dim strCommand As String

		If intLimit < 0 Then
			strCommand = "SELECT "
		Else
			strCommand = "SELECT TOP (" & intLimit & ") "
		End If

		' This column order is what the positional reader constructor depends on.
		strCommand = strCommand & "[PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted], [PermissionMode]" & vbNewLine &
							   "FROM [PosPermissions]"

		If astrWhere Is Nothing = False AndAlso astrWhere.Length > 0 Then
			strCommand = strCommand & vbNewLine &
						 "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
		End If

		If astrSort Is Nothing = False AndAlso astrSort.Length > 0 Then
			strCommand = strCommand & vbNewLine &
						 "ORDER BY " & String.Join(", ", astrSort)
		End If

		scReturn = New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
		scReturn.CommandTimeout = SQLTIMEOUT
		If aspParams Is Nothing = False AndAlso aspParams.Length > 0 Then scReturn.Parameters.AddRange(aspParams)

		Return scReturn
	End Function

	''' <summary>
	''' Parameters are created without values and filled by index in SetParamsInsert, so their order
	''' here is part of that contract.
	''' </summary>
	Protected Shared Function CreateInsert(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim strCommand As String = "INSERT INTO [PosPermissions] ([PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted], [PermissionMode])" & vbNewLine &
								   "VALUES (@PosPermissionID, @PrivilegeID, @PermissionName, @PermissionGranted, @PermissionMode)"
		Dim scReturn As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)

		scReturn.CommandTimeout = SQLTIMEOUT
		scReturn.Parameters.Add("@PosPermissionID", SqlDbType.UniqueIdentifier)
		scReturn.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier)
		scReturn.Parameters.Add("@PermissionName", SqlDbType.VarChar)
		scReturn.Parameters.Add("@PermissionGranted", SqlDbType.Bit)
		scReturn.Parameters.Add("@PermissionMode", SqlDbType.Int)

		Return scReturn
	End Function

	''' <summary>
	''' Every data column is overwritten from the object, not only the ones that changed.
	''' </summary>
	Protected Shared Function CreateUpdate(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim strCommand As String = "UPDATE [PosPermissions]" & vbNewLine &
								   "SET [PrivilegeID] = @PrivilegeID, [PermissionName] = @PermissionName, [PermissionGranted] = @PermissionGranted, [PermissionMode] = @PermissionMode" & vbNewLine &
								   "WHERE ([PosPermissionID] = @PosPermissionID)"
		Dim scReturn As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)

		scReturn.CommandTimeout = SQLTIMEOUT
		scReturn.Parameters.Add("@PosPermissionID", SqlDbType.UniqueIdentifier)
		scReturn.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier)
		scReturn.Parameters.Add("@PermissionName", SqlDbType.VarChar)
		scReturn.Parameters.Add("@PermissionGranted", SqlDbType.Bit)
		scReturn.Parameters.Add("@PermissionMode", SqlDbType.Int)

		Return scReturn
	End Function

	Protected Shared Function CreateDelete(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim strCommand As String = "DELETE FROM [PosPermissions]" & vbNewLine &
								   "WHERE [PosPermissionID] = @PosPermissionID"
		Dim scReturn As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)

		scReturn.CommandTimeout = SQLTIMEOUT
		scReturn.Parameters.Add("@PosPermissionID", SqlDbType.UniqueIdentifier)

		Return scReturn
	End Function

	''' <summary>
	''' The ON clause also matches two NULL keys to each other. Partition fields, when given, add
	''' equality conditions to the match and restrict the delete branch to target rows where each
	''' field equals a parameter named after it. The command is returned with no parameters, so a
	''' caller passing partition fields must add them. The bulk methods always pass Nothing.
	''' </summary>
	Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields() As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim strCommand As [String]
		Dim scReturn As SqlClient.SqlCommand

		strCommand = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine &
					 "MERGE INTO [PosPermissions] AS d" & vbNewLine &
					 "USING [#Source] AS s" & vbNewLine &
					 "ON (((d.[PosPermissionID] IS NOT NULL AND s.[PosPermissionID] IS NOT NULL AND d.[PosPermissionID] = s.[PosPermissionID]) OR (d.[PosPermissionID] IS NULL AND s.[PosPermissionID] IS NULL)))" & vbNewLine

		If astrPartitionFields Is Nothing = False AndAlso astrPartitionFields.Length > 0 Then
			strCommand = strCommand & "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbNewLine
		End If

		If blnInsert Then
			strCommand = strCommand & "WHEN NOT MATCHED BY TARGET" & vbNewLine &
						 "    THEN INSERT ([PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted], [PermissionMode])" & vbNewLine &
						 "    VALUES (s.[PosPermissionID], s.[PrivilegeID], s.[PermissionName], s.[PermissionGranted], s.[PermissionMode])" & vbNewLine
		End If

		' Without partition fields, NOT MATCHED BY SOURCE covers every target row whose key is
		' missing from #Source, which is how Sync removes rows absent from its list.
		If blnDelete Then
			If astrPartitionFields Is Nothing = False AndAlso astrPartitionFields.Length > 0 Then
				strCommand = strCommand & "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField As String) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbNewLine
			Else
				strCommand = strCommand & "WHEN NOT MATCHED BY SOURCE" & vbNewLine
			End If
			strCommand = strCommand & "    THEN DELETE" & vbNewLine
		End If

		' Matched rows whose modified flag is 0 satisfy no WHEN clause, so they are left unchanged
		' and emit no output row.
		If blnUpdate Then
			strCommand = strCommand & "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine &
									  "    THEN UPDATE SET d.[PrivilegeID] = s.[PrivilegeID], d.[PermissionName] = s.[PermissionName], d.[PermissionGranted] = s.[PermissionGranted], d.[PermissionMode] = s.[PermissionMode]" & vbNewLine
		End If

		' The output is captured into the @Output table variable and then returned by the final
		' SELECT, which is the result set ProcessMerge reads. Each row is the action text plus the
		' source row's __RecordIndex__; a deleted target row has no source row, so its index is
		' NULL.
		strCommand = strCommand & "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine &
								  "SELECT * FROM @Output"

		scReturn = New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
		scReturn.CommandTimeout = SQLTIMEOUT

		Return scReturn
	End Function

	''' <summary>
	''' The join uses the same key test as the MERGE, including its NULL-to-NULL match, and
	''' ExecuteNonQuery returns the number of target rows deleted.
	''' </summary>
	Protected Shared Function CreateBulkDelete(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
		Dim strCommand As [String]
		Dim scReturn As SqlClient.SqlCommand

		strCommand = "DELETE d" & vbNewLine &
					 "FROM [PosPermissions] d" & vbNewLine &
					 "INNER JOIN [#Source] s ON (((d.[PosPermissionID] IS NOT NULL AND s.[PosPermissionID] IS NOT NULL AND d.[PosPermissionID] = s.[PosPermissionID]) OR (d.[PosPermissionID] IS NULL AND s.[PosPermissionID] IS NULL)))"

		scReturn = New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
		scReturn.CommandTimeout = SQLTIMEOUT

		Return scReturn
	End Function

	''' <summary>
	''' Wraps a name in brackets and doubles any closing bracket inside it. For example, a]b becomes
	''' [a]]b].
	''' </summary>
	Protected Shared Function EscapeSqlName(ByVal strName As String) As String
		Return "[" & strName.Replace("]", "]]") & "]"
	End Function

	Public Shared Function LoadByPrivilegeID(gPrivilegeID As Guid, scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As List(Of DbPcsPosPermission)
		Using scCommand As SqlClient.SqlCommand = CreateSelect(New [String]() {"[PrivilegeID] = @PrivilegeID"}, New SqlClient.SqlParameter() {CreateParam("@PrivilegeID", SqlDbType.UniqueIdentifier, gPrivilegeID)}, Nothing, scConnection, stTransaction)
			Return DbPcsPosPermission.LoadFromCommandList(scCommand)
		End Using
	End Function

	''' <summary>
	''' Resolves each field's position in an arbitrary reader by column name, so the ordinal-based
	''' constructor can read result sets that are joined, reordered or aliased.
	''' </summary>
	Public NotInheritable Class Ordinals

		Public FieldPosPermissionID As Integer
		Public FieldPrivilegeID As Integer
		Public FieldPermissionName As Integer
		Public FieldPermissionGranted As Integer
		Public FieldPermissionMode As Integer

		''' <summary>
		''' Names are lowercased on both sides, so matching ignores case. With the prefix "p_", the
		''' lookup for the key column is "p_pospermissionid". IndexOf returns the first match, or -1
		''' when the column is absent, which makes the constructor skip that field.
		''' </summary>
		Public Sub New(drReader As SqlClient.SqlDataReader, Optional strFieldPrefix As String = Nothing)
			Dim lstColumns As List(Of String) = New List(Of String)

			For intOrdinal As Integer = 0 To drReader.FieldCount - 1
				lstColumns.Add(drReader.GetName(intOrdinal).ToLower())
			Next

			FieldPosPermissionID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "PosPermissionID").ToLower())
			FieldPrivilegeID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "PrivilegeID").ToLower())
			FieldPermissionName = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "PermissionName").ToLower())
			FieldPermissionGranted = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "PermissionGranted").ToLower())
			FieldPermissionMode = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "PermissionMode").ToLower())
		End Sub

	End Class


	''' <summary>
	''' Action counts from one bulk merge. Total is computed once in the constructor, so changing a
	''' field later does not update it.
	''' </summary>
	Public Structure Changes

		Public Total As Integer
		Public Inserted As Integer
		Public Updated As Integer
		Public Deleted As Integer

		''' <summary>
		''' For example, New Changes(2, 1, 0) gives Total 3.
		''' </summary>
		Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
			Total = intInserted + intUpdated + intDeleted
			Inserted = intInserted
			Updated = intUpdated
			Deleted = intDeleted
		End Sub

	End Structure

	''' <summary>
	''' Builds the same COUNT command as GetCount and awaits the scalar.
	''' </summary>
	Public Shared Async Function GetCountAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Int32)

		Using scCommand As SqlClient.SqlCommand = DbPcsPosPermission.CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return CInt(Await DbPcsPosPermission.LoadFromScalarAsync(scCommand))
		End Using
	End Function

	Public Shared Async Function LoadAllAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosPermission))

		Using scCommand As SqlClient.SqlCommand = DbPcsPosPermission.CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return Await DbPcsPosPermission.LoadFromCommandListAsync(scCommand)
		End Using
	End Function

	Public Shared Async Function LoadByIDAsync(gPosPermissionID As Guid, scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of DbPcsPosPermission)

		Using scCommand As SqlClient.SqlCommand = DbPcsPosPermission.CreateSelect(New [String]() {"[PosPermissionID] = @PosPermissionID"}, New SqlClient.SqlParameter() {CreateParam("@PosPermissionID", SqlDbType.UniqueIdentifier, gPosPermissionID)}, Nothing, scConnection, stTransaction)
			Return Await DbPcsPosPermission.LoadFromCommandAsync(scCommand)
		End Using
	End Function

	''' <summary>
	''' Follows the same insert-or-update choice and flag clearing as Save, with the command
	''' awaited.
	''' </summary>
	Public Async Function SaveAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task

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

	''' <summary>
	''' As in Delete, a new record is skipped and the flags are left as they are.
	''' </summary>
	Public Async Function DeleteAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task

		If m_blnIsNew = False Then
			Using scCommand As SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)
				Await scCommand.ExecuteNonQueryAsync()
			End Using
		End If
	End Function

	''' <summary>
	''' Filters to new or dirty records exactly as the blocking Save overload does before merging.
	''' </summary>
	Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsPosPermission), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Changes)

		Dim lstChangedRecords As LinkedList(Of DbPcsPosPermission) = New LinkedList(Of DbPcsPosPermission)
		For Each oRecord As DbPcsPosPermission In lstRecords
			If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then
				lstChangedRecords.AddLast(oRecord)
			End If
		Next

		Return Await BulkMergeAsync(lstChangedRecords.ToArray(), True, True, False, scConnection, stTransaction)
	End Function

	''' <summary>
	''' Has the same delete-all-absent effect as Sync, including emptying the table when the list is
	''' empty.
	''' </summary>
	Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsPosPermission), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Changes)

		Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
	End Function

	Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsPosPermission), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Integer)

		Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
	End Function

	''' <summary>
	''' Mirrors BulkMerge step for step. The cleanup in Finally uses the blocking drop, because
	''' Await is not used inside Finally here.
	''' </summary>
	Protected Shared Async Function BulkMergeAsync(atRecords() As DbPcsPosPermission, blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task(Of Changes)
		Dim oCaughtException As Exception = Nothing
		Dim oChanges As Changes

		Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
		Try
			Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

			Using scMerge As SqlClient.SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				oChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
			End Using
		Catch ex As Exception
			oCaughtException = ex
		Finally
			If oCaughtException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
		End Try

		If oCaughtException IsNot Nothing Then Throw oCaughtException

		For Each oRecord As DbPcsPosPermission In atRecords
			oRecord.m_blnIsNew = False
			oRecord.m_blnIsDirty = False
		Next

		Return oChanges
	End Function

	''' <summary>
	''' Mirrors BulkDelete, with the table creation, bulk copy and delete awaited.
	''' </summary>
	Protected Shared Async Function BulkDeleteAsync(atRecords() As DbPcsPosPermission, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task(Of Integer)
		Dim intRecordsDeleted As Integer
		Dim oCaughtException As Exception = Nothing

		Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
		Try
			Using dtBulkDelete As DataTable = CreateBulkDeleteTable()
				Dim drRow As DataRow

				For Each oRecord As DbPcsPosPermission In atRecords
					drRow = dtBulkDelete.NewRow()
					oRecord.SetRowDelete(drRow)
					dtBulkDelete.Rows.Add(drRow)
				Next

				Using scBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
					scBulkCopy.DestinationTableName = "#Source"
					For Each dcColumn As DataColumn In dtBulkDelete.Columns
						scBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
					Next

					Await scBulkCopy.WriteToServerAsync(dtBulkDelete)
				End Using
			End Using
			Using scDelete As SqlClient.SqlCommand = CreateBulkDelete(scConnection, stTransaction)
				intRecordsDeleted = Await scDelete.ExecuteNonQueryAsync()
			End Using
		Catch ex As Exception
			oCaughtException = ex
		Finally
			If oCaughtException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
		End Try

		If oCaughtException IsNot Nothing Then Throw oCaughtException

		Return intRecordsDeleted
	End Function

	''' <summary>
	''' Counts the output actions the same way ProcessMerge does, reading rows asynchronously.
	''' </summary>
	Protected Shared Async Function ProcessMergeAsync(atRecords() As DbPcsPosPermission, scMerge As SqlClient.SqlCommand, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task(Of Changes)
		Dim intInserted, intUpdated, intDeleted As Integer

		Using drReader As SqlClient.SqlDataReader = Await scMerge.ExecuteReaderAsync()
			Try
				 While Await drReader.ReadAsync()
 					Select Case CStr(drReader(0)).ToLowerInvariant()
						Case "insert"
							intInserted += 1
						Case "update"
							intUpdated += 1
						Case "delete"
							intDeleted += 1
 					End Select
				End While
			Finally
				drReader.Close()
			End Try
		End Using

		Return New Changes(intInserted, intUpdated, intDeleted)
	End Function

	''' <summary>
	''' Builds the same DataTable and name-based column mappings as UploadMergeRecordsToTemp before
	''' the awaited copy.
	''' </summary>
	Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords() As DbPcsPosPermission, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task

		Using dtBulkMerge As DataTable = CreateBulkMergeTable()
			Dim drRow As DataRow

			For Each oRecord As DbPcsPosPermission In atRecords
				drRow = dtBulkMerge.NewRow()
				oRecord.SetRowMerge(drRow)
				dtBulkMerge.Rows.Add(drRow)
			Next

			Using scBulkCopy As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
				scBulkCopy.DestinationTableName = "#Source"
				For Each dcColumn As DataColumn In dtBulkMerge.Columns
					scBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
				Next

				Await scBulkCopy.WriteToServerAsync(dtBulkMerge)
			End Using
		End Using
	End Function

	''' <summary>
	''' Uses the same schema as CreateMergeSourceTempTable; both must be kept identical for the
	''' shared bulk copy and MERGE text to work.
	''' </summary>
	Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task
		Dim strCommand As String = "CREATE TABLE [#Source] ([PosPermissionID] UNIQUEIDENTIFIER, [PrivilegeID] UNIQUEIDENTIFIER, [PermissionName] VARCHAR(MAX), [PermissionGranted] BIT, [PermissionMode] INT, [__RecordIndex__] BIGINT IDENTITY(0, 1), " & 
				 EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " BIT NOT NULL)"

		Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using
	End Function

	Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task
		Dim strCommand As String = "CREATE TABLE [#Source] ([PosPermissionID] UNIQUEIDENTIFIER)"

		Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using
	End Function

	''' <summary>
	''' Drops #Source asynchronously; the async bulk paths shown call the blocking
	''' DropSourceTempTable in their Finally blocks instead.
	''' </summary>
	Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task
		Dim strCommand As String = "DROP TABLE [#Source]"

		Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using
	End Function

	Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlClient.SqlCommand) As Task(Of Object)
		Return Await scCommand.ExecuteScalarAsync()
	End Function

	''' <summary>
	''' Reads only the first row and returns Nothing when there is none, as LoadFromCommand does.
	''' </summary>
	Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlClient.SqlCommand) As Task(Of DbPcsPosPermission)

		Using drReader As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync()
			Try
					If Await drReader.ReadAsync() Then
						Return New DbPcsPosPermission(drReader)
					End If
			Finally
				drReader.Close()
			End Try
		End Using

		Return Nothing
	End Function

	Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlClient.SqlCommand) As Task(Of List(Of DbPcsPosPermission))
		Dim lstReturn As New List(Of DbPcsPosPermission)()

		Using drReader As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync()
			Try
				While Await drReader.ReadAsync()
					lstReturn.Add(New DbPcsPosPermission(drReader))
				End While
			Finally
				drReader.Close()
			End Try
		End Using

		Return lstReturn
	End Function

	''' <summary>
	''' Returns every permission row for one privilege, in no guaranteed order. The list is empty
	''' when none match.
	''' </summary>
	Public Shared Async Function LoadByPrivilegeIDAsync(gPrivilegeID As Guid, scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosPermission))

		Using scCommand As SqlClient.SqlCommand = DbPcsPosPermission.CreateSelect(New [String]() {"[PrivilegeID] = @PrivilegeID"}, New SqlClient.SqlParameter() {CreateParam("@PrivilegeID", SqlDbType.UniqueIdentifier, gPrivilegeID)}, Nothing, scConnection, stTransaction)
			Return Await DbPcsPosPermission.LoadFromCommandListAsync(scCommand)
		End Using
	End Function

End Class
