' Maps rows of the [SaleDemographic] SQL Server table to change-tracked objects, and moves them
' between the database and memory in both blocking and Task-based forms. Readers build instances
' either by fixed column position or through an Ordinals lookup. Property setters mark records
' dirty, so Save chooses between an INSERT, an UPDATE or nothing. Bulk operations stage records in
' a session temp table named #Source with SqlBulkCopy, then run one MERGE or joined DELETE against
' it, so the table must be created before the upload and dropped afterwards on the same
' connection. The MERGE output is read back row by row to copy generated IDs onto the in-memory
' records and to count inserts, updates and deletes.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class DbPcsSaleDemographic
	Implements INotifyPropertyChanged

	''' <summary>
	''' CommandTimeout is in seconds, so 30 allows 30 seconds per command.
	''' </summary>
	Public Const SQLTIMEOUT As Integer = 30
	''' <summary>
	''' Name of the extra bit column shared by the staging DataTable, the #Source temp table and the
	''' MERGE's WHEN MATCHED test. It carries each record's dirty flag, so matched rows whose flag
	''' is 0 are not rewritten.
	''' </summary>
	Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged


	Private m_intSaleDemographicID As Integer
	Private m_lngSaleID As Long
	Private m_blnIsGroup As Boolean
	Private m_strGender As String
	Private m_strAge As String

	''' <summary>
	''' True only for instances made by the parameterless constructor; reader-built instances start
	''' False. Save inserts while this is set, and Delete sends nothing while it is set, because the
	''' row is not in the table yet.
	''' </summary>
	Private m_blnIsNew As Boolean
	''' <summary>
	''' Set by the SaleID, IsGroup, Gender and Age setters when the value actually changes, and
	''' cleared by successful saves and merges.
	''' </summary>
	Private m_blnIsDirty As Boolean

	''' <summary>
	''' Bracketed column names in the same order the positional constructor reads columns 0 to 4.
	''' </summary>
	Public Shared ReadOnly EscapedSelectFields As String() = {"[SaleDemographicID]", "[SaleID]", "[IsGroup]", "[Gender]", "[Age]"}


	' Constructors
	Protected Sub New(drReader As SqlDataReader)
		' Reads by position, so the reader's columns must come in the order CreateSelect emits
		' them: ID, SaleID, IsGroup, Gender, Age. Instances built here start neither new nor
		' dirty.
		m_intSaleDemographicID = CInt(drReader(0))
		m_lngSaleID = CLng(drReader(1))
		m_blnIsGroup = CBool(drReader(2))
		m_strGender = CStr(drReader(3))
		m_strAge = CStr(drReader(4))
	End Sub
	''' <summary>
	''' Reads by looked-up ordinal, so a reader with other or extra columns, such as a join, can be
	''' used. A field whose ordinal is -1 was not found, and its member keeps its default value.
	''' </summary>
	Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
		If oOrdinals.FieldSaleDemographicID > -1 Then
			m_intSaleDemographicID = CInt(drReader(oOrdinals.FieldSaleDemographicID))
		End If
		If oOrdinals.FieldSaleID > -1 Then
			m_lngSaleID = CLng(drReader(oOrdinals.FieldSaleID))
		End If
		If oOrdinals.FieldIsGroup > -1 Then
			m_blnIsGroup = CBool(drReader(oOrdinals.FieldIsGroup))
		End If
		If oOrdinals.FieldGender > -1 Then
			m_strGender = CStr(drReader(oOrdinals.FieldGender))
		End If
		If oOrdinals.FieldAge > -1 Then
			m_strAge = CStr(drReader(oOrdinals.FieldAge))
		End If
	End Sub
	Public Sub New()
		' Marks the instance as not yet stored, so the first Save inserts it rather than updating.
		m_blnIsNew = True
	End Sub


	' Properties
	Public Property SaleDemographicID As Integer
		Get
			Return m_intSaleDemographicID
		End Get
		Set(value As Integer)
			' Raises PropertyChanged but does not set the dirty flag, so Save and ProcessMerge can
			' store the generated ID through this property without queuing an UPDATE.
			If Not Object.Equals(m_intSaleDemographicID, value) Then
				m_intSaleDemographicID = value
				RaisePropertyChanged("SaleDemographicID")
			End If
		End Set
	End Property
	Public Property SaleID As Long
		Get
			Return m_lngSaleID
		End Get
		Set(value As Long)
			' Object.Equals compares the boxed values. The setter marks dirty and raises the event
			' only when the value differs, so assigning the same SaleID leaves a clean record
			' clean.
			If Not Object.Equals(m_lngSaleID, value) Then
				m_lngSaleID = value
				m_blnIsDirty = True
				RaisePropertyChanged("SaleID")
			End If
		End Set
	End Property
	Public Property IsGroup As Boolean
		Get
			Return m_blnIsGroup
		End Get
		Set(value As Boolean)
			If Not Object.Equals(m_blnIsGroup, value) Then
				m_blnIsGroup = value
				m_blnIsDirty = True
				RaisePropertyChanged("IsGroup")
			End If
		End Set
	End Property
	Public Property Gender As String
		Get
			Return m_strGender
		End Get
		Set(value As String)
			' For strings Object.Equals compares contents, and Nothing equals only Nothing, so
			' changing Nothing to an empty string counts as a change and marks the record dirty.
			If Not Object.Equals(m_strGender, value) Then
				m_strGender = value
				m_blnIsDirty = True
				RaisePropertyChanged("Gender")
			End If
		End Set
	End Property
	Public Property Age As String
		Get
			Return m_strAge
		End Get
		Set(value As String)
			If Not Object.Equals(m_strAge, value) Then
				m_strAge = value
				m_blnIsDirty = True
				RaisePropertyChanged("Age")
			End If
		End Set
	End Property


	' Event Generator (NotifyPropertyChanged)
	Protected Sub RaisePropertyChanged(strPropertyName As String)
		' The sender is this instance, and the argument carries the property name that
		' data-binding listeners match on.
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
	End Sub


	' Setting values to database
	Protected Sub SetParamsInsert(scCommand As SqlCommand)
		' Parameter positions must match the Add order in CreateInsert: SaleID, IsGroup, Gender,
		' Age. The ID is left out because the insert reads it back from the table.
		scCommand.Parameters(0).Value = m_lngSaleID
		scCommand.Parameters(1).Value = m_blnIsGroup
		scCommand.Parameters(2).Value = m_strGender
		scCommand.Parameters(3).Value = m_strAge
	End Sub
	Protected Sub SetParamsUpdate(scCommand As SqlCommand)
		' Positions follow CreateUpdate, where @SaleDemographicID is added first, before the four
		' data columns.
		scCommand.Parameters(0).Value = m_intSaleDemographicID
		scCommand.Parameters(1).Value = m_lngSaleID
		scCommand.Parameters(2).Value = m_blnIsGroup
		scCommand.Parameters(3).Value = m_strGender
		scCommand.Parameters(4).Value = m_strAge
	End Sub
	Protected Sub SetParamsDelete(scCommand As SqlCommand)
		scCommand.Parameters(0).Value = m_intSaleDemographicID
	End Sub
	Protected Sub SetRowMerge(drRow As DataRow)
		' Column positions follow CreateBulkMergeTable. Index 5 is the modified-flag column, so
		' the MERGE updates this row only when the record is dirty. A new record carries ID 0 here
		' rather than NULL.
		drRow(0) = m_intSaleDemographicID
		drRow(1) = m_lngSaleID
		drRow(2) = m_blnIsGroup
		drRow(3) = m_strGender
		drRow(4) = m_strAge
		drRow(5) = m_blnIsDirty
	End Sub
	Protected Sub SetRowDelete(drRow As DataRow)
		' Fills the single ID column of the CreateBulkDeleteTable layout.
		drRow(0) = m_intSaleDemographicID
	End Sub


	' Shared loaders
	Public Shared Function GetCount(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
		' With no filter and no parameters the command is SELECT COUNT(*) over the whole table,
		' and the scalar result is cast to Integer.
		Using scCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return CInt(LoadFromScalar(scCommand))
		End Using
	End Function
	Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsSaleDemographic)
		' Unfiltered and unsorted select, so the row order is up to the server. Rows are built
		' with the positional constructor.
		Using scCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return LoadFromCommandList(scCommand)
		End Using
	End Function
	Public Shared Function LoadByID(intSaleDemographicID As Integer, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsSaleDemographic
		' Returns Nothing through LoadFromCommand when no row has this ID.
		Using scCommand = CreateSelect({"[SaleDemographicID] = @SaleDemographicID"}, {CreateParam("@SaleDemographicID", SqlDbType.Int, intSaleDemographicID)}, Nothing, scConnection, stTransaction)
			Return LoadFromCommand(scCommand)
		End Using
	End Function


	' Instance Save
	Public Sub Save(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
		' A new record takes the insert path even if it is also dirty. Otherwise only a dirty
		' record is written, and a clean one costs no round trip.
		If m_blnIsNew Then
			Using scCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(scCommand)
				Using drReader = scCommand.ExecuteReader()
					Try
						If drReader.Read() Then
							' The insert command's final SELECT returns the generated ID as its
							' only column. Writing it through the property raises PropertyChanged
							' for the ID.
							SaleDemographicID = CInt(drReader(0))
						End If
					Finally
						drReader.Close()
					End Try
				End Using
				' Flags are cleared only after the reader is done, so an exception from the insert
				' leaves the record still marked new.
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		ElseIf m_blnIsDirty Then
			Using scCommand = CreateUpdate(scConnection, stTransaction)
				SetParamsUpdate(scCommand)
				' The affected-row count is discarded, and the flags below are cleared whether or
				' not a row matched the ID.
				scCommand.ExecuteNonQuery()
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		End If
	End Sub


	' Instance Delete
	Public Sub Delete(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
		' A record never stored has no row to remove, so no command is sent. The flags are left as
		' they were in both cases.
		If Not m_blnIsNew Then
			Using scCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)
				scCommand.ExecuteNonQuery()
			End Using
		End If
	End Sub


	' Structure to return stats on changes
	Public Structure Changes
		Public Total As Integer
		Public Inserted As Integer
		Public Updated As Integer
		Public Deleted As Integer
		Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
			' Total is the sum of the other three, computed once here and not kept in step if a
			' field is changed later.
			Total = intInserted + intUpdated + intDeleted
			Inserted = intInserted
			Updated = intUpdated
			Deleted = intDeleted
		End Sub
	End Structure
	' Shared Save from List
	Public Shared Function Save(lstRecords As List(Of DbPcsSaleDemographic), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
		Dim lstModified As New LinkedList(Of DbPcsSaleDemographic)

		' Only new or dirty records are sent, so clean ones never reach the temp table or the
		' MERGE.
		For Each tRecord In lstRecords
			If tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty Then
				lstModified.AddLast(tRecord)
			End If
		Next

		' Insert and update are enabled and delete is not, so table rows missing from the list
		' stay. An empty list still creates and drops #Source and returns all-zero counts.
		Return BulkMerge(lstModified.ToArray(), True, True, False, scConnection, stTransaction)
	End Function
	Public Shared Function Sync(lstRecords As List(Of DbPcsSaleDemographic), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
		' Delete is enabled with no partition fields, so every table row whose ID is absent from
		' the list is removed; the list has to be the complete set of rows the table should hold.
		' Unchanged records are sent but not updated, because their modified flag is 0.
		Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
	End Function
	Public Shared Function Delete(lstRecords As List(Of DbPcsSaleDemographic), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
		' Returns the server's affected-row count from the joined DELETE, not the list length; IDs
		' with no matching row add nothing.
		Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
	End Function

	''' <summary>
	''' The steps run in a fixed order on one connection: create #Source, upload, MERGE, drop.
	''' Exceptions are caught and rethrown after the Finally block, so the drop decision can run
	''' first.
	''' </summary>
	Protected Shared Function BulkMerge(atRecords As DbPcsSaleDemographic(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
		Dim oErr As Exception = Nothing

		' Created outside the Try, so if creation fails the exception propagates at once and no
		' drop is attempted.
		CreateMergeSourceTempTable(scConnection, stTransaction)
		Try
			UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

			Using scMerge = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				' Assigning to the function name sets the return value while the Using still
				' disposes the command.
				BulkMerge = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
			End Using
		Catch ex As Exception
			oErr = ex
		Finally
			' On success, or when there is no transaction, the temp table is dropped. On failure
			' inside a transaction the drop is skipped, so no further command is sent on that
			' transaction before the exception is rethrown.
			If oErr Is Nothing OrElse stTransaction Is Nothing Then
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try

		If Not oErr Is Nothing Then
			Throw oErr
		End If

		' Flags are cleared only after a successful merge, for every record passed, including the
		' unchanged ones that Sync sends.
		For Each oRecord In atRecords
			oRecord.m_blnIsNew = False
			oRecord.m_blnIsDirty = False
		Next
	End Function
	Protected Shared Function BulkDelete(atRecords As DbPcsSaleDemographic(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Integer
		Dim oErr As Exception = Nothing

		' Same create, upload, execute and drop sequence as BulkMerge, with a one-column #Source
		' that holds only IDs.
		CreateDeleteSourceTempTable(scConnection, stTransaction)
		Try
			Using tbl = CreateBulkDeleteTable()
				Dim drRow As DataRow

				For Each tRecord In atRecords
					drRow = tbl.NewRow()

					tRecord.SetRowDelete(drRow)
					tbl.Rows.Add(drRow)
				Next

				Using sbc As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
					sbc.DestinationTableName = "#Source"
					For Each dc As DataColumn In tbl.Columns
						' Mapping by name means the DataTable column order does not have to match
						' the temp table's.
						sbc.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dc.ColumnName, dc.ColumnName))
					Next
					sbc.WriteToServer(tbl)
				End Using
			End Using

			Using scDelete = CreateBulkDelete(scConnection, stTransaction)
				' ExecuteNonQuery returns the number of table rows the joined DELETE removed.
				BulkDelete = scDelete.ExecuteNonQuery()
			End Using
		Catch ex As Exception
			oErr = ex
		Finally
			If oErr Is Nothing OrElse stTransaction Is Nothing Then
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try

		If Not oErr Is Nothing Then
			Throw oErr
		End If
	End Function
	Protected Shared Function ProcessMerge(atRecords As DbPcsSaleDemographic(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
		' Each output row holds the target ID from INSERTED, the MERGE action text and the source
		' row's __RecordIndex__, read at positions 0, 1 and 2.
		Dim intInserted As Integer, intUpdated As Integer, intDeleted As Integer

		Using drResults = scMerge.ExecuteReader()
			Try
				While drResults.Read()
					' __RecordIndex__ is NULL for deletes, which have no source row, so only
					' inserted and updated rows map back. The mapping relies on the identity
					' starting at 0 and on the rows being uploaded in array order. Example: the
					' third record uploaded gets index 2 and receives the ID from its output row.
					If Not drResults.IsDBNull(2) Then
						atRecords(CInt(drResults(2))).SaleDemographicID = CInt(drResults(0))
					End If

					' $action yields INSERT, UPDATE or DELETE, and lowering it makes the match
					' ignore case. Example: two new records and one dirty one give Changes(2, 1,
					' 0) with Total 3.
					Select Case CStr(drResults(1)).ToLowerInvariant()
						Case "insert" : intInserted = intInserted + 1
						Case "update" : intUpdated = intUpdated + 1
						Case "delete" : intDeleted = intDeleted + 1
					End Select
				End While
			Finally
				drResults.Close()
			End Try
		End Using

		Return New Changes(intInserted, intUpdated, intDeleted)
	End Function
	Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsSaleDemographic(), scConnection As SqlConnection, stTransaction As SqlTransaction)
		' Builds the staging rows in array order, which is the order __RecordIndex__ values are
		' expected to follow in #Source.
		Using tbl = CreateBulkMergeTable()
			Dim drRow As DataRow

			For Each tRecord In atRecords
				drRow = tbl.NewRow()

				tRecord.SetRowMerge(drRow)
				tbl.Rows.Add(drRow)
			Next

			Using sbc As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
				sbc.DestinationTableName = "#Source"
				For Each dc As DataColumn In tbl.Columns
					' __RecordIndex__ has no DataTable column and no mapping, so the server fills
					' it from its identity.
					sbc.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dc.ColumnName, dc.ColumnName))
				Next
				sbc.WriteToServer(tbl)
			End Using
		End Using
	End Sub

	' Shared temp table helper functions
	Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
		' Column types mirror the SELECT list. __RecordIndex__ is an identity starting at 0 with
		' step 1, and the modified flag is NOT NULL, so every uploaded row must carry it. A single
		' '#' makes the table local to this connection's session, so a second create on the same
		' session fails while an earlier #Source still exists.
		Dim strCommand =
"CREATE TABLE [#Source] ([SaleDemographicID] INT, [SaleID] BIGINT, [IsGroup] BIT, [Gender] NVARCHAR(MAX), [Age] NVARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] BIT NOT NULL)"

		Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub
	Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
		Dim strCommand =
"CREATE TABLE [#Source] ([SaleDemographicID] INT)"

		Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub
	Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
		' Runs on the caller's transaction and must use the connection that created the table,
		' because #Source is session-local.
		Using scCommand As New SqlCommand("DROP TABLE [#Source]", scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub
	Protected Shared Function CreateBulkMergeTable() As DataTable
		' Column names equal the #Source column names, so the name-based bulk-copy mappings line
		' up. The DataTable's own name plays no part in the copy.
		Dim tbl As New DataTable("SaleDemographic")
		tbl.Columns.Add("SaleDemographicID", GetType(Integer))
		tbl.Columns.Add("SaleID", GetType(Long))
		tbl.Columns.Add("IsGroup", GetType(Boolean))
		tbl.Columns.Add("Gender", GetType(String))
		tbl.Columns.Add("Age", GetType(String))
		tbl.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
		Return tbl
	End Function
	Protected Shared Function CreateBulkDeleteTable() As DataTable
		Dim tbl As New DataTable("SaleDemographic")
		tbl.Columns.Add("SaleDemographicID", GetType(Integer))
		Return tbl
	End Function

	' Shared create command functions
	Protected Shared Function LoadFromScalar(scCommand As SqlCommand) As Object
		' Returns the first column of the first row, or Nothing when the result has no rows.
		Return scCommand.ExecuteScalar()
	End Function
	Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsSaleDemographic
		Using drReader = scCommand.ExecuteReader()
			Try
				' Only the first row is read, and any further rows are ignored. Returning inside
				' the Try still runs the Finally that closes the reader.
				If drReader.Read() Then
					Return New DbPcsSaleDemographic(drReader)
				End If
			Finally
				drReader.Close()
			End Try
		End Using

		Return Nothing
	End Function
	Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsSaleDemographic)
		Dim lstRecords As New List(Of DbPcsSaleDemographic)

		Using drReader = scCommand.ExecuteReader()
			Try
				While drReader.Read()
					' Every row goes through the positional constructor, so the command's select
					' list must keep CreateSelect's column order.
					lstRecords.Add(New DbPcsSaleDemographic(drReader))
				End While
			Finally
				drReader.Close()
			End Try
		End Using

		Return lstRecords
	End Function
	Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlParameter
		' The SQL type is set explicitly instead of being inferred from the value.
		Return New SqlParameter(strName, sdtType) With {.Value = objValue}
	End Function
	Protected Shared Function CreateCount(astrWhere As String(), aspParams As SqlParameter(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		Dim strCommand As String

		strCommand = "SELECT COUNT(*)" & vbNewLine _
			& "FROM [SaleDemographic]"
		' Conditions are wrapped in parentheses and joined with AND. Example: {"a = 1", "b = 2"}
		' yields WHERE (a = 1), a newline, then AND (b = 2). Conditions go in as raw SQL text, and
		' values reach the server only through aspParams.
		If Not astrWhere Is Nothing AndAlso astrWhere.Length > 0 Then
			strCommand = strCommand & vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
		End If

		Dim scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
		scCommand.CommandTimeout = SQLTIMEOUT

		If Not aspParams Is Nothing AndAlso aspParams.Length > 0 Then
			scCommand.Parameters.AddRange(aspParams)
		End If

		Return scCommand
	End Function
	Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		' A limit of -1 means no TOP clause.
		Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
	End Function
	Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), intLimit As Integer, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		Dim strCommand As String

		' Any negative limit leaves out TOP, while zero or more adds it. Example: a limit of 10
		' gives SELECT TOP (10) followed by the five columns.
		If intLimit < 0 Then
			strCommand = "SELECT "
		Else
			strCommand = "SELECT TOP (" & intLimit & ") "
		End If

		strCommand = strCommand & "[SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age]" & vbNewLine _
			& "FROM [SaleDemographic]"
		If Not astrWhere Is Nothing AndAlso astrWhere.Length > 0 Then
			strCommand = strCommand & vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
		End If
		If Not astrSort Is Nothing AndAlso astrSort.Length > 0 Then
			' Sort terms are raw SQL joined with commas. Without them SQL Server does not promise
			' any row order.
			strCommand = strCommand & vbNewLine & "ORDER BY " & String.Join(", ", astrSort)
		End If

		Dim scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
		scCommand.CommandTimeout = SQLTIMEOUT

		If Not aspParams Is Nothing AndAlso aspParams.Length > 0 Then
			scCommand.Parameters.AddRange(aspParams)
		End If

		Return scCommand
	End Function
	Protected Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		Dim strCommand As String

		' OUTPUT INTO a table variable, followed by a SELECT from it, returns the generated ID as
		' a result set, which Save reads as column 0.
		strCommand =
"DECLARE @Output TABLE([SaleDemographicID] INT);
INSERT INTO [SaleDemographic] ([SaleID], [IsGroup], [Gender], [Age])
OUTPUT INSERTED.[SaleDemographicID] INTO @Output
VALUES (@SaleID, @IsGroup, @Gender, @Age);
SELECT * FROM @Output"

		Dim scCommand As New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
		' Parameters are added without values, in the order SetParamsInsert fills them by index.
		scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt)
		scCommand.Parameters.Add("@IsGroup", SqlDbType.Bit)
		scCommand.Parameters.Add("@Gender", SqlDbType.NVarChar)
		scCommand.Parameters.Add("@Age", SqlDbType.NVarChar)
		Return scCommand
	End Function
	Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		Dim strCommand As String

		strCommand =
"UPDATE [SaleDemographic]
SET [SaleID] = @SaleID, [IsGroup] = @IsGroup, [Gender] = @Gender, [Age] = @Age
WHERE ([SaleDemographicID] = @SaleDemographicID)"

		Dim scCommand As New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
		' The ID parameter is added first, matching index 0 in SetParamsUpdate.
		scCommand.Parameters.Add("@SaleDemographicID", SqlDbType.Int)
		scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt)
		scCommand.Parameters.Add("@IsGroup", SqlDbType.Bit)
		scCommand.Parameters.Add("@Gender", SqlDbType.NVarChar)
		scCommand.Parameters.Add("@Age", SqlDbType.NVarChar)
		Return scCommand
	End Function
	Protected Shared Function CreateDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		Dim strCommand As String

		strCommand =
"DELETE FROM [SaleDemographic]
WHERE [SaleDemographicID] = @SaleDemographicID"

		Dim scCommand As New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
		scCommand.Parameters.Add("@SaleDemographicID", SqlDbType.Int)
		Return scCommand
	End Function

	Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		Dim strCommand As String

		' The ON test treats two NULL IDs as equal, as well as two equal IDs. Staged records
		' always carry an integer ID, 0 for new ones, so a new record is inserted unless a table
		' row has ID 0.
		strCommand =
"DECLARE @Output TABLE([SaleDemographicID] INT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);
MERGE INTO [SaleDemographic] AS d
USING [#Source] AS s
ON (((d.[SaleDemographicID] IS NOT NULL AND s.[SaleDemographicID] IS NOT NULL AND d.[SaleDemographicID] = s.[SaleDemographicID]) OR (d.[SaleDemographicID] IS NULL AND s.[SaleDemographicID] IS NULL)))" & vbNewLine
		' Partition fields narrow the match to rows equal on each named column, with names
		' bracket-escaped. The callers in this class always pass Nothing.
		If Not astrPartitionFields Is Nothing AndAlso astrPartitionFields.Length > 0 Then
			strCommand = strCommand & "AND (" & String.Join(") AND (", (From strField As String In astrPartitionFields Select "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbNewLine
		End If
		If blnInsert Then
			strCommand = strCommand &
"WHEN NOT MATCHED BY TARGET" & vbNewLine _
& "    THEN INSERT ([SaleID], [IsGroup], [Gender], [Age])" & vbNewLine _
& "    VALUES (s.[SaleID], s.[IsGroup], s.[Gender], s.[Age])" & vbNewLine
		End If
		If blnDelete Then
			If Not astrPartitionFields Is Nothing AndAlso astrPartitionFields.Length > 0 Then
				' With partition fields, deletion is limited to table rows whose fields equal
				' parameters named @ plus the field name. The caller has to add these parameters
				' to the returned command.
				strCommand = strCommand & "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", (From strField As String In astrPartitionFields Select "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbNewLine
			Else
				' Without partition fields, any table row with no match in #Source is deleted.
				strCommand = strCommand & "WHEN NOT MATCHED BY SOURCE" & vbNewLine
			End If
			strCommand = strCommand & "    THEN DELETE" & vbNewLine
		End If
		If blnUpdate Then
			' An update needs the modified flag set, so matched but clean rows produce no output
			' row and are not counted.
			strCommand = strCommand &
"WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine _
& "    THEN UPDATE SET d.[SaleID] = s.[SaleID], d.[IsGroup] = s.[IsGroup], d.[Gender] = s.[Gender], d.[Age] = s.[Age]" & vbNewLine
		End If
		' For deletes, INSERTED's ID and the source index are both NULL, and only $action is
		' filled; ProcessMerge depends on this column order.
		strCommand = strCommand &
"OUTPUT INSERTED.[SaleDemographicID], $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine _
& "SELECT * FROM @Output"

		Return New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
	End Function
	Protected Shared Function CreateBulkDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		Dim strCommand As String

		' Deletes each table row whose ID appears in #Source, using the same NULL-tolerant match
		' as the MERGE.
		strCommand =
"DELETE d
FROM [SaleDemographic] d
INNER JOIN [#Source] s ON (((d.[SaleDemographicID] IS NOT NULL AND s.[SaleDemographicID] IS NOT NULL AND d.[SaleDemographicID] = s.[SaleDemographicID]) OR (d.[SaleDemographicID] IS NULL AND s.[SaleDemographicID] IS NULL)))"


		Return New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
	End Function

	Protected Shared Function EscapeSqlName(strName As String) As String
		' Doubling ] keeps a name inside its brackets. Example: a]b becomes [a]]b].
		Return "[" & strName.Replace("]", "]]") & "]"
	End Function


	''' <summary>
	''' Resolves each field's column position by name once per reader, for the constructor overload
	''' that takes Ordinals.
	''' </summary>
	Public NotInheritable Class Ordinals
		Public FieldSaleDemographicID As Integer
		Public FieldSaleID As Integer
		Public FieldIsGroup As Integer
		Public FieldGender As Integer
		Public FieldAge As Integer
		Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
			Dim lstFields As New List(Of String)

			For i = 0 To drReader.FieldCount - 1
				' Names are lower-cased on both sides, so matching ignores case. IndexOf returns
				' the leftmost match when names repeat, and -1 when a name is absent.
				lstFields.Add(drReader.GetName(i).ToLower())
			Next
			' An optional prefix picks columns from aliased joins. Example: the prefix sd_ looks
			' for sd_saledemographicid; with no prefix the lookup is saledemographicid.
			FieldSaleDemographicID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "SaleDemographicID").ToLower())
			FieldSaleID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "SaleID").ToLower())
			FieldIsGroup = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "IsGroup").ToLower())
			FieldGender = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Gender").ToLower())
			FieldAge = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "Age").ToLower())
		End Sub
	End Class


	' Shared filtered loaders

	Public Shared Function LoadAllBySaleID(lngSaleID As Long, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsSaleDemographic)
		' Filters on SaleID through a BigInt parameter, and returns an empty list when the sale
		' has no rows.
		Using scCommand = CreateSelect({"[SaleID] = @SaleID"}, {CreateParam("@SaleID", SqlDbType.BigInt, lngSaleID)}, Nothing, scConnection, stTransaction)
			Return LoadFromCommandList(scCommand)
		End Using
	End Function


	' ADO.NET UTILITIES
	'  TASKS
	Public Shared Async Function GetCountAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
		' Task-based twin of GetCount; the command is disposed after the awaited scalar returns.
		Using scCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return CInt(Await LoadFromScalarAsync(scCommand))
		End Using
	End Function
	Public Shared Async Function LoadAllAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsSaleDemographic))
		Using scCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return Await LoadFromCommandListAsync(scCommand)
		End Using
	End Function
	Public Shared Async Function LoadByIDAsync(intSaleDemographicID As Integer, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsSaleDemographic)
		Using scCommand = CreateSelect({"[SaleDemographicID] = @SaleDemographicID"}, {CreateParam("@SaleDemographicID", SqlDbType.Int, intSaleDemographicID)}, Nothing, scConnection, stTransaction)
			Return Await LoadFromCommandAsync(scCommand)
		End Using
	End Function
	Public Async Function SaveAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
		' Same insert-or-update decision and flag handling as Save, with each database call
		' awaited.
		If m_blnIsNew Then
			Using scCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(scCommand)
				Using drReader = Await scCommand.ExecuteReaderAsync()
					Try
						If Await drReader.ReadAsync() Then
							SaleDemographicID = CInt(drReader(0))
						End If
					Finally
						drReader.Close()
					End Try
				End Using
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		ElseIf m_blnIsDirty Then
			Using scCommand = CreateUpdate(scConnection, stTransaction)
				SetParamsUpdate(scCommand)
				Await scCommand.ExecuteNonQueryAsync()
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		End If
	End Function
	Public Async Function DeleteAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
		' Same rule as Delete: a record that was never stored sends nothing.
		If Not m_blnIsNew Then
			Using scCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)
				Await scCommand.ExecuteNonQueryAsync()
			End Using
		End If
	End Function
	Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsSaleDemographic), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
		Dim lstModified As New LinkedList(Of DbPcsSaleDemographic)

		For Each tRecord In lstRecords
			' Same filter as the blocking Save: only new or dirty records reach the merge.
			If tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty Then
				lstModified.AddLast(tRecord)
			End If
		Next

		Return Await BulkMergeAsync(lstModified.ToArray(), True, True, False, scConnection, stTransaction)
	End Function
	Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsSaleDemographic), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
		' Same full-table sync as Sync, so table rows absent from the list are deleted.
		Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
	End Function
	Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsSaleDemographic), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
		Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
	End Function

	Protected Shared Async Function BulkMergeAsync(atRecords As DbPcsSaleDemographic(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
		Dim oErr As Exception = Nothing
		Dim oChanges As Changes

		' Mirrors BulkMerge; the result is held in a local because it is returned only after the
		' flags are reset.
		Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
		Try
			Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

			Using scMerge = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				oChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
			End Using
		Catch ex As Exception
			oErr = ex
		Finally
			If oErr Is Nothing OrElse stTransaction Is Nothing Then
				' The drop here uses the blocking DropSourceTempTable, under the same
				' success-or-no-transaction rule.
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try

		If Not oErr Is Nothing Then
			Throw oErr
		End If

		For Each oRecord In atRecords
			oRecord.m_blnIsNew = False
			oRecord.m_blnIsDirty = False
		Next

		Return oChanges
	End Function
	Protected Shared Async Function BulkDeleteAsync(atRecords As DbPcsSaleDemographic(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Integer)
		Dim oErr As Exception = Nothing

		' Same sequence as BulkDelete, with the create, bulk copy and delete awaited.
		Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
		Try
			Using tbl = CreateBulkDeleteTable()
				Dim drRow As DataRow

				For Each tRecord In atRecords
					drRow = tbl.NewRow()

					tRecord.SetRowDelete(drRow)
					tbl.Rows.Add(drRow)
				Next

				Using sbc As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
					sbc.DestinationTableName = "#Source"
					For Each dc As DataColumn In tbl.Columns
						sbc.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dc.ColumnName, dc.ColumnName))
					Next
					Await sbc.WriteToServerAsync(tbl)
				End Using
			End Using

			Using scDelete = CreateBulkDelete(scConnection, stTransaction)
				Dim rows = Await scDelete.ExecuteNonQueryAsync()
				' Returning here still runs the Finally, which drops #Source before the count
				' reaches the caller.
				Return rows
			End Using
		Catch ex As Exception
			oErr = ex
		Finally
			If oErr Is Nothing OrElse stTransaction Is Nothing Then
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try

		If Not oErr Is Nothing Then
			Throw oErr
		End If
	End Function
	Protected Shared Async Function ProcessMergeAsync(atRecords As DbPcsSaleDemographic(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
		Dim intInserted As Integer, intUpdated As Integer, intDeleted As Integer

		Using drResults = Await scMerge.ExecuteReaderAsync()
			Try
				While Await drResults.ReadAsync()
					If Not drResults.IsDBNull(2) Then
						' Same index mapping as ProcessMerge: the output's record index is the
						' record's array position.
						atRecords(CInt(drResults(2))).SaleDemographicID = CInt(drResults(0))
					End If

					Select Case CStr(drResults(1)).ToLowerInvariant()
						Case "insert" : intInserted = intInserted + 1
						Case "update" : intUpdated = intUpdated + 1
						Case "delete" : intDeleted = intDeleted + 1
					End Select
				End While
			Finally
				drResults.Close()
			End Try
		End Using

		Return New Changes(intInserted, intUpdated, intDeleted)
	End Function
	Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords As DbPcsSaleDemographic(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
		' Same staging as UploadMergeRecordsToTemp, with the bulk copy awaited.
		Using tbl = CreateBulkMergeTable()
			Dim drRow As DataRow

			For Each tRecord In atRecords
				drRow = tbl.NewRow()

				tRecord.SetRowMerge(drRow)
				tbl.Rows.Add(drRow)
			Next

			Using sbc As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
				sbc.DestinationTableName = "#Source"
				For Each dc As DataColumn In tbl.Columns
					sbc.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dc.ColumnName, dc.ColumnName))
				Next
				Await sbc.WriteToServerAsync(tbl)
			End Using
		End Using
	End Function

	' Shared temp table helper functions
	Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
		' Must match the CreateMergeSourceTempTable definition, because both feed the same merge
		' command built by CreateBulkMerge.
		Dim strCommand =
"CREATE TABLE [#Source] ([SaleDemographicID] INT, [SaleID] BIGINT, [IsGroup] BIT, [Gender] NVARCHAR(MAX), [Age] NVARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] BIT NOT NULL)"

		Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using
	End Function
	Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
		Dim strCommand =
"CREATE TABLE [#Source] ([SaleDemographicID] INT)"

		Using scCommand As New SqlCommand(strCommand, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using
	End Function
	Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
		' Awaited form of the drop, with the same session-local rule for #Source.
		Using scCommand As New SqlCommand("DROP TABLE [#Source]", scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using
	End Function

	' Shared loader functions
	Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlCommand) As Task(Of Object)
		' Yields the first column of the first row, or Nothing when there are no rows.
		Return Await scCommand.ExecuteScalarAsync()
	End Function
	Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlCommand) As Task(Of DbPcsSaleDemographic)
		Using drReader = Await scCommand.ExecuteReaderAsync()
			Try
				' Only the first row is used; the Finally closes the reader even when returning
				' early.
				If Await drReader.ReadAsync() Then
					Return New DbPcsSaleDemographic(drReader)
				End If
			Finally
				drReader.Close()
			End Try
		End Using

		Return Nothing
	End Function
	Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlCommand) As Task(Of List(Of DbPcsSaleDemographic))
		Dim lstRecords As New List(Of DbPcsSaleDemographic)

		Using drReader = Await scCommand.ExecuteReaderAsync()
			Try
				While Await drReader.ReadAsync()
					' Each row goes through the positional constructor, so the select list must
					' keep CreateSelect's column order.
					lstRecords.Add(New DbPcsSaleDemographic(drReader))
				End While
			Finally
				drReader.Close()
			End Try
		End Using

		Return lstRecords
	End Function
End Class
