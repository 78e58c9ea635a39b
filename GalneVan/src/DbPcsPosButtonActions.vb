' Maps rows of the PosButtonActions SQL Server table to objects that track their own new and dirty
' state, and moves them to and from the database one at a time or in batches. Single-record reads
' build commands with CreateSelect and turn reader rows into objects through the constructors;
' single-record writes fill the parameters of the insert, update or delete commands in a fixed
' position order. Batch writes copy records into a #Source temp table with SqlBulkCopy, then run
' one MERGE or joined DELETE against it. The temp table must be created before the upload and
' dropped afterwards on the same connection. Every synchronous operation has an Async twin that
' follows the same order of calls.
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports Microsoft.VisualBasic
Imports System.Linq


''' <summary>
''' One instance stands for one row. The m_blnIsNew and m_blnIsDirty flags decide whether Save
''' inserts, updates or does nothing, and the batch methods clear them after a successful merge.
''' </summary>
Public Class DbPcsPosButtonActions
	Implements ComponentModel.INotifyPropertyChanged

	''' <summary>
	''' CommandTimeout is in seconds, so 30 allows 30 seconds per command.
	''' </summary>
	Public Const SQLTIMEOUT As Integer = 30

	''' <summary>
	''' Column name shared by the merge DataTable, the #Source temp table and the MERGE's WHEN
	''' MATCHED condition. All three must agree, or the bulk copy mapping or the update filter
	''' breaks.
	''' </summary>
	Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

	#Region " Properties "

		''' <summary>
		''' Primary key value. The public constructor fills it with a fresh Guid, so new objects can
		''' be inserted without the database assigning a key.
		''' </summary>
		Private m_gPosButtonActionID As Guid
		Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
		''' <summary>
		''' Unlike the other setters, this one raises PropertyChanged without setting m_blnIsDirty.
		''' Changing only the ID of a loaded record therefore does not make Save issue an update.
		''' </summary>
		Public Property PosButtonActionID() As Guid
			Get
				Return m_gPosButtonActionID
			End Get
			Set
				If Not Object.Equals(m_gPosButtonActionID, Value) Then
					m_gPosButtonActionID = Value
					RaisePropertyChanged("PosButtonActionID")
				End If
			End Set
		End Property
		Private m_strPosButtonAction As String
		''' <summary>
		''' Each data setter follows the same pattern. It compares with Object.Equals so assigning
		''' an equal value, including Nothing over Nothing, changes nothing. Otherwise it stores the
		''' value, marks the record dirty and raises PropertyChanged with the property's name.
		''' </summary>
		Public Property PosButtonAction() As String
			Get
				Return m_strPosButtonAction
			End Get
			Set
				If Not Object.Equals(m_strPosButtonAction, Value) Then
					m_strPosButtonAction = Value
					m_blnIsDirty = True
					RaisePropertyChanged("PosButtonAction")
				End If
			End Set
		End Property
		Private m_strPosButtonActionText As String
		Public Property PosButtonActionText() As String
			Get
				Return m_strPosButtonActionText
			End Get
			Set
				If Not Object.Equals(m_strPosButtonActionText, Value) Then
					m_strPosButtonActionText = Value
					m_blnIsDirty = True
					RaisePropertyChanged("PosButtonActionText")
				End If
			End Set
		End Property
		Private m_strPosButtonActionForeColor As String
		''' <summary>
		''' The four colour properties may hold Nothing. They are read from nullable columns and
		''' written back as DBNull when Nothing.
		''' </summary>
		Public Property PosButtonActionForeColor() As String
			Get
				Return m_strPosButtonActionForeColor
			End Get
			Set
				If Not Object.Equals(m_strPosButtonActionForeColor, Value) Then
					m_strPosButtonActionForeColor = Value
					m_blnIsDirty = True
					RaisePropertyChanged("PosButtonActionForeColor")
				End If
			End Set
		End Property
		Private m_strPosButtonActionBackColor As String
		Public Property PosButtonActionBackColor() As String
			Get
				Return m_strPosButtonActionBackColor
			End Get
			Set
				If Not Object.Equals(m_strPosButtonActionBackColor, Value) Then
					m_strPosButtonActionBackColor = Value
					m_blnIsDirty = True
					RaisePropertyChanged("PosButtonActionBackColor")
				End If
			End Set
		End Property
		Private m_strPosButtonActionHighlightForeColor As String
		Public Property PosButtonActionHighlightForeColor() As String
			Get
				Return m_strPosButtonActionHighlightForeColor
			End Get
			Set
				If Not Object.Equals(m_strPosButtonActionHighlightForeColor, Value) Then
					m_strPosButtonActionHighlightForeColor = Value
					m_blnIsDirty = True
					RaisePropertyChanged("PosButtonActionHighlightForeColor")
				End If
			End Set
		End Property
		Private m_strPosButtonActionHighlightBackColor As String
		Public Property PosButtonActionHighlightBackColor() As String
			Get
				Return m_strPosButtonActionHighlightBackColor
			End Get
			Set
				If Not Object.Equals(m_strPosButtonActionHighlightBackColor, Value) Then
					m_strPosButtonActionHighlightBackColor = Value
					m_blnIsDirty = True
					RaisePropertyChanged("PosButtonActionHighlightBackColor")
				End If
			End Set
		End Property
	#End Region 'Properties


	#Region " Construction "

		''' <summary>
		''' A record made here counts as new, so the first Save runs an INSERT rather than an
		''' UPDATE.
		''' </summary>
		Public Sub New()
			m_gPosButtonActionID = Guid.NewGuid()
			m_blnIsNew = True
		End Sub 'New

		''' <summary>
		''' Reads by fixed position, so it relies on the column order that CreateSelect emits: ID,
		''' action, text, then the four colours. The first three are read without a DBNull check.
		''' The flags stay False, so a loaded record is neither new nor dirty.
		''' </summary>
		Protected Sub New(ByVal drReader As SqlDataReader)
			m_gPosButtonActionID = drReader(0)
			m_strPosButtonAction = drReader(1)
			m_strPosButtonActionText = drReader(2)
			m_strPosButtonActionForeColor = If(drReader.IsDBNull(3), Nothing, drReader(3))
			m_strPosButtonActionBackColor = If(drReader.IsDBNull(4), Nothing, drReader(4))
			m_strPosButtonActionHighlightForeColor = If(drReader.IsDBNull(5), Nothing, drReader(5))
			m_strPosButtonActionHighlightBackColor = If(drReader.IsDBNull(6), Nothing, drReader(6))
		End Sub 'New

		''' <summary>
		''' Reads by the positions found in an Ordinals instance, which lets a record be built from
		''' a query with different column order or extra columns. A field whose ordinal is -1 was
		''' not found in the reader and keeps its default value.
		''' </summary>
		Public Sub New(ByVal drReader As SqlDataReader, ByVal oOrdinals As Ordinals)
			If oOrdinals.FieldPosButtonActionID > -1 Then
				m_gPosButtonActionID = drReader(oOrdinals.FieldPosButtonActionID)
			End If
			If oOrdinals.FieldPosButtonAction > -1 Then
				m_strPosButtonAction = drReader(oOrdinals.FieldPosButtonAction)
			End If
			If oOrdinals.FieldPosButtonActionText > -1 Then
				m_strPosButtonActionText = drReader(oOrdinals.FieldPosButtonActionText)
			End If
			If oOrdinals.FieldPosButtonActionForeColor > -1 Then
				m_strPosButtonActionForeColor = If(drReader.IsDBNull(oOrdinals.FieldPosButtonActionForeColor), Nothing, drReader(oOrdinals.FieldPosButtonActionForeColor))
			End If
			If oOrdinals.FieldPosButtonActionBackColor > -1 Then
				m_strPosButtonActionBackColor = If(drReader.IsDBNull(oOrdinals.FieldPosButtonActionBackColor), Nothing, drReader(oOrdinals.FieldPosButtonActionBackColor))
			End If
			If oOrdinals.FieldPosButtonActionHighlightForeColor > -1 Then
				m_strPosButtonActionHighlightForeColor = If(drReader.IsDBNull(oOrdinals.FieldPosButtonActionHighlightForeColor), Nothing, drReader(oOrdinals.FieldPosButtonActionHighlightForeColor))
			End If
			If oOrdinals.FieldPosButtonActionHighlightBackColor > -1 Then
				m_strPosButtonActionHighlightBackColor = If(drReader.IsDBNull(oOrdinals.FieldPosButtonActionHighlightBackColor), Nothing, drReader(oOrdinals.FieldPosButtonActionHighlightBackColor))
			End If
		End Sub 'New

	#End Region 'Construction


	#Region " Methods "

		''' <summary>
		''' Called by every data setter, after the field has been updated, so handlers that read the
		''' property see the new value.
		''' </summary>
		Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
			RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(strPropertyName))
		End Sub 'RaisePropertyChanged

		#Region " Save & Delete "

			Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)
				scCommand.Parameters(0).Value = m_gPosButtonActionID
				scCommand.Parameters(1).Value = m_strPosButtonAction
				scCommand.Parameters(2).Value = m_strPosButtonActionText
				' A colour that is Nothing becomes DBNull.Value, so the column receives SQL NULL.
				scCommand.Parameters(3).Value = If(m_strPosButtonActionForeColor Is Nothing, DBNull.Value, m_strPosButtonActionForeColor)
				scCommand.Parameters(4).Value = If(m_strPosButtonActionBackColor Is Nothing, DBNull.Value, m_strPosButtonActionBackColor)
				scCommand.Parameters(5).Value = If(m_strPosButtonActionHighlightForeColor Is Nothing, DBNull.Value, m_strPosButtonActionHighlightForeColor)
				scCommand.Parameters(6).Value = If(m_strPosButtonActionHighlightBackColor Is Nothing, DBNull.Value, m_strPosButtonActionHighlightBackColor)
			End Sub 'SetParamsInsert

			Protected Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
				scCommand.Parameters(0).Value = m_gPosButtonActionID
				scCommand.Parameters(1).Value = m_strPosButtonAction
				scCommand.Parameters(2).Value = m_strPosButtonActionText
				scCommand.Parameters(3).Value = If(m_strPosButtonActionForeColor Is Nothing, DBNull.Value, m_strPosButtonActionForeColor)
				scCommand.Parameters(4).Value = If(m_strPosButtonActionBackColor Is Nothing, DBNull.Value, m_strPosButtonActionBackColor)
				scCommand.Parameters(5).Value = If(m_strPosButtonActionHighlightForeColor Is Nothing, DBNull.Value, m_strPosButtonActionHighlightForeColor)
				scCommand.Parameters(6).Value = If(m_strPosButtonActionHighlightBackColor Is Nothing, DBNull.Value, m_strPosButtonActionHighlightBackColor)
			End Sub 'SetParamsUpdate

			Protected Sub SetParamsDelete(ByVal scCommand As SqlCommand)
				scCommand.Parameters(0).Value = m_gPosButtonActionID
			End Sub 'SetParamsDelete

		#End Region 'Save & Delete

		#Region " Bulk Save & Delete "

			''' <summary>
			''' Fills a row of the table from CreateBulkMergeTable by position. Columns 0 to 6 are
			''' the data and column 7 is the __MODIFIED__ flag.
			''' </summary>
			Protected Sub SetRowMerge(ByVal drRow As DataRow)
				drRow(0) = m_gPosButtonActionID
				drRow(1) = m_strPosButtonAction
				drRow(2) = m_strPosButtonActionText
				drRow(3) = If(m_strPosButtonActionForeColor Is Nothing, DBNull.Value, m_strPosButtonActionForeColor)
				drRow(4) = If(m_strPosButtonActionBackColor Is Nothing, DBNull.Value, m_strPosButtonActionBackColor)
				drRow(5) = If(m_strPosButtonActionHighlightForeColor Is Nothing, DBNull.Value, m_strPosButtonActionHighlightForeColor)
				drRow(6) = If(m_strPosButtonActionHighlightBackColor Is Nothing, DBNull.Value, m_strPosButtonActionHighlightBackColor)
				' The MERGE updates a matched row only when this flag is 1. In Sync, records that
				' were loaded and not edited upload with 0 and leave their database row untouched.
				drRow(7) = m_blnIsDirty
			End Sub 'SetRowMerge

			''' <summary>
			''' The delete table has only the key column, so only the ID is copied.
			''' </summary>
			Protected Sub SetRowDelete(ByVal drRow As DataRow)
				drRow(0) = m_gPosButtonActionID
			End Sub 'SetRowDelete

		#End Region 'Bulk Save & Delete

	#End Region 'Methods


	#Region " Data Access "

		#Region " IDbManager Interface "

			''' <summary>
			''' CreateCount with no filters gives SELECT COUNT(*) over the whole table. The Object
			''' from ExecuteScalar is converted implicitly to Integer.
			''' </summary>
			Public Shared Function GetCount(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
				Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
					Return LoadFromScalar(scCommand)
				End Using
			End Function 'GetCount

			''' <summary>
			''' Selects every row with no filter, order or TOP, so the list is empty when the table
			''' is.
			''' </summary>
			Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosButtonActions)
				Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
					Return LoadFromCommandList(scCommand)
				End Using
			End Function 'LoadAll

			''' <summary>
			''' Passes the ID as a typed UniqueIdentifier parameter rather than text in the SQL.
			''' Returns Nothing when no row matches, and only the first row if several do.
			''' </summary>
			Public Shared Function LoadByID(ByVal gPosButtonActionID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsPosButtonActions
				Using scCommand As SqlCommand = CreateSelect(New String() {"[PosButtonActionID] = @PosButtonActionID"}, New SqlParameter() {CreateParam("@PosButtonActionID", SqlDbType.UniqueIdentifier, gPosButtonActionID)}, Nothing, scConnection, stTransaction)
					Return LoadFromCommand(scCommand)
				End Using
			End Function 'LoadByID

			''' <summary>
			''' Chooses one statement. A new record is inserted, a loaded and dirty one is updated,
			''' and a clean one causes no database call. The flags are reset only after
			''' ExecuteNonQuery returns, so a failed statement leaves the record still new or dirty
			''' for a retry.
			''' </summary>
			Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
				If m_blnIsNew Then
					Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
						SetParamsInsert(scCommand)
						scCommand.ExecuteNonQuery()
						' From here on the record counts as existing, so later edits go through
						' CreateUpdate.
						m_blnIsNew = False
						m_blnIsDirty = False
					End Using
				ElseIf m_blnIsDirty Then
					' The update's WHERE matches on the current ID. If no row has that ID the
					' statement affects nothing and the flags are still cleared.
					Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
						SetParamsUpdate(scCommand)
						scCommand.ExecuteNonQuery()
						m_blnIsNew = False
						m_blnIsDirty = False
					End Using
				End If
			End Sub 'Save

			''' <summary>
			''' A record never saved has no row, so nothing is sent. The flags are left unchanged
			''' after the delete.
			''' </summary>
			Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
				If Not m_blnIsNew Then
					Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
						SetParamsDelete(scCommand)
						scCommand.ExecuteNonQuery()
					End Using
				End If
			End Sub 'Delete

			''' <summary>
			''' Sends only records that are new or dirty. Clean ones are filtered out before the
			''' upload, so the temp table and the MERGE see fewer rows. Deletion is off, so rows
			''' missing from the list stay in the table.
			''' </summary>
			Public Shared Function Save(ByVal lstRecords As List(Of DbPcsPosButtonActions), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
				Dim llDirtyRecords As LinkedList(Of DbPcsPosButtonActions) = New LinkedList(Of DbPcsPosButtonActions)

				For Each drRecord As DbPcsPosButtonActions In lstRecords
					' The bulk path does not tell new from dirty. The MERGE inserts when the ID is
					' absent from the table and updates when it is present.
					If drRecord.m_blnIsNew OrElse drRecord.m_blnIsDirty Then
						llDirtyRecords.AddLast(drRecord)
					End If
				Next drRecord

				' Insert and update are enabled and delete is disabled. With no partition fields,
				' the merge covers the whole table.
				Return BulkMerge(llDirtyRecords.ToArray(), True, True, False, scConnection, stTransaction)
			End Function 'Save

			''' <summary>
			''' Uploads every record, clean ones included, with deletion on. With no partition
			''' fields, any table row whose ID is not in lstRecords is deleted. An empty list
			''' therefore empties the table.
			''' </summary>
			Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsPosButtonActions), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
				Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
			End Function 'Sync

			''' <summary>
			''' Removes the rows whose IDs appear in the list, whatever the records' flags. The
			''' result is the affected-row count from the joined DELETE.
			''' </summary>
			Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsPosButtonActions), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
				Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
			End Function 'Delete

			''' <summary>
			''' The order is create #Source, bulk upload, MERGE, then drop. Any exception is held in
			''' exError so the drop can run first, then rethrown. Flags are cleared on every passed
			''' record only after the merge succeeded.
			''' </summary>
			Protected Shared Function BulkMerge(ByVal atRecords As DbPcsPosButtonActions(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
				Dim chResult As Changes
				Dim exError As Exception = Nothing

				' Runs before the Try. If creating the table fails, nothing is dropped and the
				' exception leaves directly.
				CreateMergeSourceTempTable(scConnection, stTransaction)

				Try
					UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

					Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
						chResult = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
					End Using
				Catch exErr As Exception
					exError = exErr
				Finally
					' The table is dropped after success, or after a failure outside a
					' transaction. On a failure inside a caller's transaction the drop is skipped
					' and #Source stays for that connection.
					If exError Is Nothing OrElse stTransaction Is Nothing Then
						DropSourceTempTable(scConnection, stTransaction)
					End If
				End Try

				' Rethrows after the drop, so callers see the original exception and the record
				' flags below are not touched.
				If exError IsNot Nothing Then
					Throw exError
				End If

				' Clears the flags on every uploaded record, including those whose row the MERGE
				' did not change.
				For Each drRecord As DbPcsPosButtonActions In atRecords
					drRecord.m_blnIsNew = False
					drRecord.m_blnIsDirty = False
				Next drRecord

				Return chResult
			End Function 'BulkMerge

			''' <summary>
			''' Same create, upload, act, drop sequence as BulkMerge, but #Source holds only IDs and
			''' the action is a DELETE joined to it.
			''' </summary>
			Protected Shared Function BulkDelete(ByVal atRecords As DbPcsPosButtonActions(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Integer
				Dim exError As Exception = Nothing

				' Creates the one-column form of #Source, which must match the single column from
				' CreateBulkDeleteTable.
				CreateDeleteSourceTempTable(scConnection, stTransaction)

				Try
					Using dtSource As DataTable = CreateBulkDeleteTable()
						Dim drRow As DataRow

						For Each drRecord As DbPcsPosButtonActions In atRecords
							drRow = dtSource.NewRow()
							drRecord.SetRowDelete(drRow)
							dtSource.Rows.Add(drRow)
						Next drRecord

						' Passing stTransaction enlists the copy in the caller's transaction, so
						' the uploaded IDs are visible to the later DELETE in that transaction.
						Using sbcCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.[Default], stTransaction)
							sbcCopy.DestinationTableName = "#Source"

							For Each dcColumn As DataColumn In dtSource.Columns
								sbcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
							Next dcColumn

							' One bulk write sends all rows. For an empty array, #Source stays
							' empty and the DELETE matches nothing.
							sbcCopy.WriteToServer(dtSource)
						End Using
					End Using

					Dim intResult As Integer

					Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
						' The count of table rows removed. Duplicate IDs in the input join the
						' same row, and a missing ID adds nothing.
						intResult = scDelete.ExecuteNonQuery()
					End Using

					Return intResult
				Catch exErr As Exception
					exError = exErr
				Finally
					' Same drop rule as BulkMerge: skipped only when an error happened inside a
					' caller-supplied transaction.
					If exError Is Nothing OrElse stTransaction Is Nothing Then
						DropSourceTempTable(scConnection, stTransaction)
					End If
				End Try

				If exError IsNot Nothing Then
					Throw exError
				End If
			End Function 'BulkDelete

			''' <summary>
			''' Counts the rows produced by the MERGE's OUTPUT clause. Each row's first column is
			''' the $action text. For example, reading INSERT, UPDATE, INSERT gives 2 inserted, 1
			''' updated and 0 deleted.
			''' </summary>
			Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsPosButtonActions(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
				Dim intInserted As Integer
				Dim intUpdated As Integer
				Dim intDeleted As Integer

				Using srResults As SqlDataReader = scMerge.ExecuteReader()
					Try
						While srResults.Read()
							' The value is lowercased before comparison, so the upper-case words
							' SQL Server emits match these cases. Any other value is ignored.
							Select Case CStr(srResults(0)).ToLowerInvariant()
								Case "insert" : intInserted += 1
								Case "update" : intUpdated += 1
								Case "delete" : intDeleted += 1
							End Select
						End While
					Finally
						srResults.Close()
					End Try
				End Using

				' The Changes constructor adds the three counts to form Total.
				Return New Changes(intInserted, intUpdated, intDeleted)
			End Function 'ProcessMerge

			''' <summary>
			''' Builds an in-memory table with one row per record, in array order, then streams it
			''' into #Source. The table's IDENTITY column numbers the rows 0, 1, 2 in that order.
			''' </summary>
			Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords As DbPcsPosButtonActions(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
				Using dtSource As DataTable = CreateBulkMergeTable()
					Dim drRow As DataRow

					For Each drRecord As DbPcsPosButtonActions In atRecords
						drRow = dtSource.NewRow()
						drRecord.SetRowMerge(drRow)
						dtSource.Rows.Add(drRow)
					Next drRecord

					Using sbcCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.[Default], stTransaction)
						sbcCopy.DestinationTableName = "#Source"

						' Maps each DataTable column to the #Source column of the same name.
						' __RecordIndex__ is not in the DataTable, so the server fills it from its
						' IDENTITY.
						For Each dcColumn As DataColumn In dtSource.Columns
							sbcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
						Next dcColumn

						sbcCopy.WriteToServer(dtSource)
					End Using
				End Using
			End Sub 'UploadMergeRecordsToTemp

			''' <summary>
			''' Data columns are VARCHAR(MAX), so no uploaded string is cut short. __RecordIndex__
			''' starts at 0 and steps by 1, and __MODIFIED__ is NOT NULL, so every uploaded row must
			''' carry the flag.
			''' </summary>
			Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
				Dim strCommand As String = "CREATE TABLE [#Source] (" & _
										"[PosButtonActionID] UNIQUEIDENTIFIER, " & _
										"[PosButtonAction] VARCHAR(MAX), " & _
										"[PosButtonActionText] VARCHAR(MAX), " & _
										"[PosButtonActionForeColor] VARCHAR(MAX), " & _
										"[PosButtonActionBackColor] VARCHAR(MAX), " & _
										"[PosButtonActionHighlightForeColor] VARCHAR(MAX), " & _
										"[PosButtonActionHighlightBackColor] VARCHAR(MAX), " & _
										"[__RecordIndex__] BIGINT IDENTITY(0, 1), " & _
										"[__MODIFIED__] BIT NOT NULL)"

				Using scCreate As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
					scCreate.CommandTimeout = SQLTIMEOUT
					scCreate.ExecuteNonQuery()
				End Using
			End Sub 'CreateMergeSourceTempTable

			''' <summary>
			''' The delete form of #Source. It shares the name with the merge form, so only one can
			''' exist per connection at a time.
			''' </summary>
			Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
				Dim strCommand As String = "CREATE TABLE [#Source] (" & _
										"[PosButtonActionID] UNIQUEIDENTIFIER)"

				Using scCreate As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
					scCreate.CommandTimeout = SQLTIMEOUT
					scCreate.ExecuteNonQuery()
				End Using
			End Sub 'CreateDeleteSourceTempTable

			''' <summary>
			''' The temp table lives on the connection, so this must run on the connection and
			''' transaction that created it.
			''' </summary>
			Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
				Dim strCommand As String = "DROP TABLE [#Source]"

				Using scDrop As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
					scDrop.CommandTimeout = SQLTIMEOUT
					scDrop.ExecuteNonQuery()
				End Using
			End Sub 'DropSourceTempTable

		#End Region 'IDbManager Interface

		#Region " Misc Functions "

			''' <summary>
			''' Column names must match #Source for the name-based bulk copy mapping, and column
			''' positions must match the indices used by SetRowMerge.
			''' </summary>
			Protected Shared Function CreateBulkMergeTable() As DataTable
				Dim dtTable As DataTable = New DataTable("PosButtonActions")
				dtTable.Columns.Add("PosButtonActionID", GetType(Guid))
				dtTable.Columns.Add("PosButtonAction", GetType(String))
				dtTable.Columns.Add("PosButtonActionText", GetType(String))
				dtTable.Columns.Add("PosButtonActionForeColor", GetType(String))
				dtTable.Columns.Add("PosButtonActionBackColor", GetType(String))
				dtTable.Columns.Add("PosButtonActionHighlightForeColor", GetType(String))
				dtTable.Columns.Add("PosButtonActionHighlightBackColor", GetType(String))
				' Stored as Boolean here and copied into the BIT column.
				dtTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
				Return dtTable
			End Function 'CreateBulkMergeTable

			Protected Shared Function CreateBulkDeleteTable() As DataTable
				Dim dtTable As DataTable = New DataTable("PosButtonActions")
				dtTable.Columns.Add("PosButtonActionID", GetType(Guid))
				Return dtTable
			End Function 'CreateBulkDeleteTable

			''' <summary>
			''' Returns the first column of the first row, or Nothing when there is no row. Callers
			''' convert the result.
			''' </summary>
			Protected Shared Function LoadFromScalar(ByVal scCommand As SqlCommand) As Object
				Return scCommand.ExecuteScalar()
			End Function 'LoadFromScalar

			''' <summary>
			''' Reads at most one row and builds the record with the positional constructor. The
			''' command must select columns in CreateSelect's order.
			''' </summary>
			Protected Shared Function LoadFromCommand(ByVal scCommand As SqlCommand) As DbPcsPosButtonActions
				Dim oObject As DbPcsPosButtonActions = Nothing

				Using drReader As SqlDataReader = scCommand.ExecuteReader()
					Try
						' When Read returns False, oObject stays Nothing and that is returned.
						If drReader.Read() Then
							oObject = New DbPcsPosButtonActions(drReader)
						End If
					Finally
						drReader.Close()
					End Try
				End Using

				Return oObject
			End Function 'LoadFromCommand

			''' <summary>
			''' Builds one record per row, in the order the reader returns them. An empty result
			''' gives an empty list, never Nothing.
			''' </summary>
			Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlCommand) As List(Of DbPcsPosButtonActions)
				Dim lstResults As List(Of DbPcsPosButtonActions) = New List(Of DbPcsPosButtonActions)

				Using drReader As SqlDataReader = scCommand.ExecuteReader()
					Try
						While drReader.Read()
							lstResults.Add(New DbPcsPosButtonActions(drReader))
						End While
					Finally
						drReader.Close()
					End Try
				End Using

				Return lstResults
			End Function 'LoadFromCommandList

			Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlParameter
				Return New SqlParameter(strName, sdtType) With {.Value = objValue}
			End Function 'CreateParam

			''' <summary>
			''' Shares the WHERE-building rule with CreateSelect. Parameters named in the fragments
			''' must arrive in aspParams.
			''' </summary>
			Protected Shared Function CreateCount(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
				Dim strCommand As String = "SELECT COUNT(*)" & vbCrLf & _
											"FROM [PosButtonActions]"
				' Each fragment is wrapped in parentheses and joined with AND. For example {"a =
				' 1", "b = 2"} gives WHERE (a = 1) then AND (b = 2) on the next line. Nothing or
				' an empty array adds no WHERE.
				If (astrWhere IsNot Nothing) AndAlso (astrWhere.Length > 0) Then strCommand &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
				Dim scCommand As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
				scCommand.CommandTimeout = SQLTIMEOUT
				If (aspParams IsNot Nothing) AndAlso (aspParams.Length > 0) Then scCommand.Parameters.AddRange(aspParams)
				Return scCommand
			End Function 'CreateCount

			Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
				Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
			End Function 'CreateSelect

			''' <summary>
			''' Fragments in astrWhere and astrSort are pasted into the SQL text as given. Only
			''' aspParams travel as parameters.
			''' </summary>
			Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal intLimit As Integer, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
				Dim strCommand As String
				' A negative limit means no TOP. For example 5 gives SELECT TOP (5), and 0 gives
				' TOP (0), which returns no rows.
				If intLimit < 0 Then
					strCommand = "SELECT "
				Else
					strCommand = "SELECT TOP (" & intLimit & ") "
				End If
				' This column order is the contract for the positional constructor and
				' LoadFromCommand.
				strCommand &= "[PosButtonActionID], [PosButtonAction], [PosButtonActionText], [PosButtonActionForeColor], [PosButtonActionBackColor], [PosButtonActionHighlightForeColor], [PosButtonActionHighlightBackColor]" & vbCrLf & _
											"FROM [PosButtonActions]"
				If (astrWhere IsNot Nothing) AndAlso (astrWhere.Length > 0) Then strCommand &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
				If (astrSort IsNot Nothing) AndAlso (astrSort.Length > 0) Then strCommand &= vbCrLf & "ORDER BY " & String.Join(", ", astrSort)
				Dim scCommand As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
				scCommand.CommandTimeout = SQLTIMEOUT
				If (aspParams IsNot Nothing) AndAlso (aspParams.Length > 0) Then scCommand.Parameters.AddRange(aspParams)
				Return scCommand
			End Function 'CreateSelect

			''' <summary>
			''' Parameters are added in the order that SetParamsInsert fills by index 0 to 6.
			''' </summary>
			Protected Shared Function CreateInsert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
				Dim strCommand As String = "INSERT INTO [PosButtonActions] ([PosButtonActionID], [PosButtonAction], [PosButtonActionText], [PosButtonActionForeColor], [PosButtonActionBackColor], [PosButtonActionHighlightForeColor], [PosButtonActionHighlightBackColor])" & vbCrLf & _
											"VALUES (@PosButtonActionID, @PosButtonAction, @PosButtonActionText, @PosButtonActionForeColor, @PosButtonActionBackColor, @PosButtonActionHighlightForeColor, @PosButtonActionHighlightBackColor)"
				Dim scCommand As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
				scCommand.Parameters.Add("@PosButtonActionID", SqlDbType.UniqueIdentifier)
				scCommand.Parameters.Add("@PosButtonAction", SqlDbType.VarChar)
				scCommand.Parameters.Add("@PosButtonActionText", SqlDbType.VarChar)
				scCommand.Parameters.Add("@PosButtonActionForeColor", SqlDbType.[Char])
				scCommand.Parameters.Add("@PosButtonActionBackColor", SqlDbType.[Char])
				scCommand.Parameters.Add("@PosButtonActionHighlightForeColor", SqlDbType.[Char])
				scCommand.Parameters.Add("@PosButtonActionHighlightBackColor", SqlDbType.[Char])
				Return scCommand
			End Function 'CreateInsert

			Protected Shared Function CreateUpdate(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
				Dim strCommand As String = "UPDATE [PosButtonActions]" & vbCrLf & _
											"SET [PosButtonAction] = @PosButtonAction, [PosButtonActionText] = @PosButtonActionText, [PosButtonActionForeColor] = @PosButtonActionForeColor, [PosButtonActionBackColor] = @PosButtonActionBackColor, [PosButtonActionHighlightForeColor] = @PosButtonActionHighlightForeColor, [PosButtonActionHighlightBackColor] = @PosButtonActionHighlightBackColor" & vbCrLf & _
											"WHERE ([PosButtonActionID] = @PosButtonActionID)"
				Dim scCommand As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
				scCommand.Parameters.Add("@PosButtonActionID", SqlDbType.UniqueIdentifier)
				scCommand.Parameters.Add("@PosButtonAction", SqlDbType.VarChar)
				scCommand.Parameters.Add("@PosButtonActionText", SqlDbType.VarChar)
				scCommand.Parameters.Add("@PosButtonActionForeColor", SqlDbType.[Char])
				scCommand.Parameters.Add("@PosButtonActionBackColor", SqlDbType.[Char])
				scCommand.Parameters.Add("@PosButtonActionHighlightForeColor", SqlDbType.[Char])
				scCommand.Parameters.Add("@PosButtonActionHighlightBackColor", SqlDbType.[Char])
				Return scCommand
			End Function 'CreateUpdate

			''' <summary>
			''' Deletes by key. Only parameter 0 exists, which SetParamsDelete fills.
			''' </summary>
			Protected Shared Function CreateDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
				Dim strCommand As String = "DELETE FROM [PosButtonActions]" & vbCrLf & _
											"WHERE [PosButtonActionID] = @PosButtonActionID"
				Dim scCommand As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
				scCommand.Parameters.Add("@PosButtonActionID", SqlDbType.UniqueIdentifier)
				Return scCommand
			End Function 'CreateDelete

			''' <summary>
			''' Builds a MERGE from #Source into the table. The flags choose which WHEN branches
			''' appear, and each changed row's action and source index are captured for
			''' ProcessMerge.
			''' </summary>
			Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
				Dim strCommand As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf & _
											"MERGE INTO [PosButtonActions] AS d" & vbCrLf & _
											"USING [#Source] AS s" & vbCrLf & _
											"ON (((d.[PosButtonActionID] IS NOT NULL AND s.[PosButtonActionID] IS NOT NULL AND d.[PosButtonActionID] = s.[PosButtonActionID]) OR (d.[PosButtonActionID] IS NULL AND s.[PosButtonActionID] IS NULL)))" & vbCrLf

				' Each partition field adds d.[F] = s.[F] to the ON condition, narrowing matches
				' to rows that agree on those fields. Names are bracket-escaped.
				If (astrPartitionFields IsNot Nothing) AndAlso (astrPartitionFields.Length > 0) Then
					strCommand &= "AND (" & String.Join(") AND (", astrPartitionFields.[Select](Function(strField As String) ("d." & EscapeSqlName(strField)) & (" = s." & EscapeSqlName(strField))).ToArray()) & ")" & vbCrLf
				End If

				' A source ID absent from the table becomes an insert of all seven columns.
				If blnInsert Then
					strCommand &= "WHEN NOT MATCHED BY TARGET" & vbCrLf
					strCommand &= "    THEN INSERT ([PosButtonActionID], [PosButtonAction], [PosButtonActionText], [PosButtonActionForeColor], [PosButtonActionBackColor], [PosButtonActionHighlightForeColor], [PosButtonActionHighlightBackColor])" & vbCrLf
					strCommand &= "    VALUES (s.[PosButtonActionID], s.[PosButtonAction], s.[PosButtonActionText], s.[PosButtonActionForeColor], s.[PosButtonActionBackColor], s.[PosButtonActionHighlightForeColor], s.[PosButtonActionHighlightBackColor])" & vbCrLf
				End If

				' Without partition fields, every table row missing from #Source is deleted.
				If blnDelete Then
					If (astrPartitionFields IsNot Nothing) AndAlso (astrPartitionFields.Length > 0) Then
						' The partitioned form restricts deletion to rows where d.[F] equals a
						' parameter @F. A caller using partition fields must add those parameters
						' to the returned command.
						strCommand &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.[Select](Function(strField As String) ("d." & EscapeSqlName(strField)) & (" = @" & strField)).ToArray()) & ")" & vbCrLf
					Else
						strCommand &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf
					End If
					strCommand &= "    THEN DELETE" & vbCrLf
				End If

				' Updates only matched rows whose source __MODIFIED__ is 1. The unqualified name
				' resolves to #Source, the only side with that column.
				If blnUpdate Then
					strCommand &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf
					strCommand &= "    THEN UPDATE SET d.[PosButtonAction] = s.[PosButtonAction], d.[PosButtonActionText] = s.[PosButtonActionText], d.[PosButtonActionForeColor] = s.[PosButtonActionForeColor], d.[PosButtonActionBackColor] = s.[PosButtonActionBackColor], d.[PosButtonActionHighlightForeColor] = s.[PosButtonActionHighlightForeColor], d.[PosButtonActionHighlightBackColor] = s.[PosButtonActionHighlightBackColor]" & vbCrLf
				End If

				' OUTPUT goes into the @Output table variable, and the final SELECT returns it as
				' the reader ProcessMerge walks. For deleted rows s.[__RecordIndex__] is NULL,
				' since there is no source row.
				strCommand &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
				strCommand &= "SELECT * FROM @Output"

				Return New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
			End Function 'CreateBulkMerge

			''' <summary>
			''' Deletes table rows whose ID equals one in #Source. The ON condition also pairs a
			''' NULL ID with a NULL ID.
			''' </summary>
			Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
				Dim strCommand As String = "DELETE d" & vbCrLf & _
											"FROM [PosButtonActions] d" & vbCrLf & _
											"INNER JOIN [#Source] s ON (((d.[PosButtonActionID] IS NOT NULL AND s.[PosButtonActionID] IS NOT NULL AND d.[PosButtonActionID] = s.[PosButtonActionID]) OR (d.[PosButtonActionID] IS NULL AND s.[PosButtonActionID] IS NULL)))"

				Return New SqlCommand(strCommand, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
			End Function 'CreateBulkDelete

			''' <summary>
			''' Wraps a name in brackets and doubles any closing bracket. For example a]b becomes
			''' [a]]b].
			''' </summary>
			Protected Shared Function EscapeSqlName(ByVal strName As String) As String
				Return "[" & strName.Replace("]", "]]") & "]"
			End Function 'EscapeSqlName

		#End Region 'Misc Functions

	#End Region 'Data Access


	#Region " Instance Members "

		''' <summary>
		''' True only for objects made by the public parameterless constructor, until a successful
		''' Save or bulk merge.
		''' </summary>
		Private m_blnIsNew As Boolean
		''' <summary>
		''' Set by the data setters and cleared by Save or a bulk merge. It picks UPDATE in Save and
		''' feeds the __MODIFIED__ column in bulk uploads.
		''' </summary>
		Private m_blnIsDirty As Boolean

		''' <summary>
		''' The same seven bracketed columns, in the same order, that CreateSelect emits.
		''' </summary>
		Public Shared ReadOnly EscapedSelectFields As String() = New String() { _
				  "[PosButtonActionID]" _
				, "[PosButtonAction]" _
				, "[PosButtonActionText]" _
				, "[PosButtonActionForeColor]" _
				, "[PosButtonActionBackColor]" _
				, "[PosButtonActionHighlightForeColor]" _
				, "[PosButtonActionHighlightBackColor]"}

		''' <summary>
		''' Holds the reader position of each column, or -1 when absent, for the ordinal-based
		''' constructor.
		''' </summary>
		Public NotInheritable Class Ordinals
			Public FieldPosButtonActionID As Integer
			Public FieldPosButtonAction As Integer
			Public FieldPosButtonActionText As Integer
			Public FieldPosButtonActionForeColor As Integer
			Public FieldPosButtonActionBackColor As Integer
			Public FieldPosButtonActionHighlightForeColor As Integer
			Public FieldPosButtonActionHighlightBackColor As Integer

			''' <summary>
			''' Builds the lookup once per reader, so many rows can be read without repeated name
			''' searches.
			''' </summary>
			Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
				Dim lstFields As List(Of String) = New List(Of String)()

				For I As Integer = 0 To drReader.FieldCount - 1
					' Names are lowercased here and when searched, so matching ignores case.
					lstFields.Add(drReader.GetName(I).ToLower())
				Next I

				' IndexOf needs an exact, whole-name match, so PosButtonAction does not match
				' PosButtonActionText. With prefix b_ and a column named B_PosButtonActionID at
				' position 3, this field becomes 3. With no match it becomes -1.
				FieldPosButtonActionID = lstFields.IndexOf(((If(strFieldPrefix, String.Empty)) & "PosButtonActionID").ToLower())
				FieldPosButtonAction = lstFields.IndexOf(((If(strFieldPrefix, String.Empty)) & "PosButtonAction").ToLower())
				FieldPosButtonActionText = lstFields.IndexOf(((If(strFieldPrefix, String.Empty)) & "PosButtonActionText").ToLower())
				FieldPosButtonActionForeColor = lstFields.IndexOf(((If(strFieldPrefix, String.Empty)) & "PosButtonActionForeColor").ToLower())
				FieldPosButtonActionBackColor = lstFields.IndexOf(((If(strFieldPrefix, String.Empty)) & "PosButtonActionBackColor").ToLower())
				FieldPosButtonActionHighlightForeColor = lstFields.IndexOf(((If(strFieldPrefix, String.Empty)) & "PosButtonActionHighlightForeColor").ToLower())
				FieldPosButtonActionHighlightBackColor = lstFields.IndexOf(((If(strFieldPrefix, String.Empty)) & "PosButtonActionHighlightBackColor").ToLower())
			End Sub 'New
		End Class 'Ordinals

		''' <summary>
		''' Summary of one bulk merge, built from the OUTPUT rows.
		''' </summary>
		Public Structure Changes
			Public Total As Integer
			Public Inserted As Integer
			Public Updated As Integer
			Public Deleted As Integer

			Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
				' For example 2 inserts, 1 update and 4 deletes give Total 7.
				Total = intInserted + intUpdated + intDeleted
				Inserted = intInserted
				Updated = intUpdated
				Deleted = intDeleted
			End Sub 'New
		End Structure 'Changes

		#Region " IAsyncDbManager Interface "

			''' <summary>
			''' CInt converts the boxed result of COUNT(*) explicitly.
			''' </summary>
			Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
				Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
					Return CInt(Await LoadFromScalarAsync(scCommand))
				End Using
			End Function 'GetCountAsync

			Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosButtonActions))
				Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
					Return Await LoadFromCommandListAsync(scCommand)
				End Using
			End Function 'LoadAllAsync

			Public Shared Async Function LoadByIDAsync(ByVal gPosButtonActionID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosButtonActions)
				Using scCommand As SqlCommand = CreateSelect(New String() {"[PosButtonActionID] = @PosButtonActionID"}, New SqlParameter() {CreateParam("@PosButtonActionID", SqlDbType.UniqueIdentifier, gPosButtonActionID)}, Nothing, scConnection, stTransaction)
					Return Await LoadFromCommandAsync(scCommand)
				End Using
			End Function 'LoadByIDAsync

			''' <summary>
			''' Same new, dirty or clean decision as Save. The flags change only after the awaited
			''' statement finishes without error.
			''' </summary>
			Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
				If m_blnIsNew Then
					Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
						SetParamsInsert(scCommand)
						Await scCommand.ExecuteNonQueryAsync()
						m_blnIsNew = False
						m_blnIsDirty = False
					End Using
				ElseIf m_blnIsDirty Then
					Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
						SetParamsUpdate(scCommand)
						Await scCommand.ExecuteNonQueryAsync()
						m_blnIsNew = False
						m_blnIsDirty = False
					End Using
				End If
			End Function 'SaveAsync

			Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
				If Not m_blnIsNew Then
					Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
						SetParamsDelete(scCommand)
						Await scCommand.ExecuteNonQueryAsync()
					End Using
				End If
			End Function 'DeleteAsync

			''' <summary>
			''' Same filtering as the synchronous Save. Only new or dirty records go to the merge,
			''' with deletion off.
			''' </summary>
			Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsPosButtonActions), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
				Dim llDirtyRecords As LinkedList(Of DbPcsPosButtonActions) = New LinkedList(Of DbPcsPosButtonActions)()

				For Each drRecord As DbPcsPosButtonActions In lstRecords
					If drRecord.m_blnIsNew OrElse drRecord.m_blnIsDirty Then
						llDirtyRecords.AddLast(drRecord)
					End If
				Next drRecord

				Return Await BulkMergeAsync(llDirtyRecords.ToArray(), True, True, False, scConnection, stTransaction)
			End Function 'SaveAsync

			Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsPosButtonActions), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
				Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
			End Function 'SyncAsync

			Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsPosButtonActions), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
				Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
			End Function 'DeleteAsync

			''' <summary>
			''' Same sequence and error handling as BulkMerge, with the create, upload and merge
			''' steps awaited.
			''' </summary>
			Protected Shared Async Function BulkMergeAsync(ByVal atRecords As DbPcsPosButtonActions(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
				Dim exError As Exception = Nothing
				Dim chResult As Changes

				Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

				Try
					Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

					Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
						chResult = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
					End Using
				Catch exErr As Exception
					exError = exErr
				Finally
					' VB does not allow Await inside Finally, so the synchronous
					' DropSourceTempTable is used here and in BulkDeleteAsync.
					If exError Is Nothing OrElse stTransaction Is Nothing Then
						DropSourceTempTable(scConnection, stTransaction)
					End If
				End Try

				If exError IsNot Nothing Then
					Throw exError
				End If

				For Each drRecord As DbPcsPosButtonActions In atRecords
					drRecord.m_blnIsNew = False
					drRecord.m_blnIsDirty = False
				Next drRecord

				Return chResult
			End Function 'BulkMergeAsync

			Protected Shared Async Function BulkDeleteAsync(ByVal atRecords As DbPcsPosButtonActions(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Integer)
				Dim exError As Exception = Nothing

				Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

				Try
					Using dtSource As DataTable = CreateBulkDeleteTable()
						Dim drRow As DataRow

						For Each drRecord As DbPcsPosButtonActions In atRecords
							drRow = dtSource.NewRow()
							drRecord.SetRowDelete(drRow)
							dtSource.Rows.Add(drRow)
						Next drRecord

						Using sbcCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.[Default], stTransaction)
							sbcCopy.DestinationTableName = "#Source"

							For Each dcColumn As DataColumn In dtSource.Columns
								sbcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
							Next dcColumn

							Await sbcCopy.WriteToServerAsync(dtSource)
						End Using
					End Using

					Dim intResult As Integer

					Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
						intResult = Await scDelete.ExecuteNonQueryAsync()
					End Using

					Return intResult
				Catch exErr As Exception
					exError = exErr
				Finally
					If exError Is Nothing OrElse stTransaction Is Nothing Then
						DropSourceTempTable(scConnection, stTransaction)
					End If
				End Try

				If exError IsNot Nothing Then
					Throw exError
				End If
			End Function 'BulkDeleteAsync

			Protected Shared Async Function ProcessMergeAsync(ByVal atRecords As DbPcsPosButtonActions(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
				Dim intInserted As Integer
				Dim intUpdated As Integer
				Dim intDeleted As Integer

				' Reads the OUTPUT rows asynchronously and counts them the same way as
				' ProcessMerge.
				Using srResults As SqlDataReader = Await scMerge.ExecuteReaderAsync()
					Try
						While Await srResults.ReadAsync()
							Select Case CStr(srResults(0)).ToLowerInvariant()
								Case "insert" : intInserted += 1
								Case "update" : intUpdated += 1
								Case "delete" : intDeleted += 1
							End Select
						End While
					Finally
						srResults.Close()
					End Try
				End Using

				Return New Changes(intInserted, intUpdated, intDeleted)
			End Function 'ProcessMergeAsync

			''' <summary>
			''' Same row build and name-based column mapping as UploadMergeRecordsToTemp, with the
			''' bulk write awaited.
			''' </summary>
			Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords As DbPcsPosButtonActions(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
				Using dtSource As DataTable = CreateBulkMergeTable()
					Dim drRow As DataRow

					For Each drRecord As DbPcsPosButtonActions In atRecords
						drRow = dtSource.NewRow()
						drRecord.SetRowMerge(drRow)
						dtSource.Rows.Add(drRow)
					Next drRecord

					Using sbcCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.[Default], stTransaction)
						sbcCopy.DestinationTableName = "#Source"

						For Each dcColumn As DataColumn In dtSource.Columns
							sbcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
						Next dcColumn

						Await sbcCopy.WriteToServerAsync(dtSource)
					End Using
				End Using
			End Function 'UploadMergeRecordsToTempAsync

			''' <summary>
			''' Must produce the same #Source shape as CreateMergeSourceTempTable, since the same
			''' DataTable and MERGE text are used with it.
			''' </summary>
			Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
				Dim strCommand As String = "CREATE TABLE [#Source] (" & _
										"[PosButtonActionID] UNIQUEIDENTIFIER, " & _
										"[PosButtonAction] VARCHAR(MAX), " & _
										"[PosButtonActionText] VARCHAR(MAX), " & _
										"[PosButtonActionForeColor] VARCHAR(MAX), " & _
										"[PosButtonActionBackColor] VARCHAR(MAX), " & _
										"[PosButtonActionHighlightForeColor] VARCHAR(MAX), " & _
										"[PosButtonActionHighlightBackColor] VARCHAR(MAX), " & _
										"[__RecordIndex__] BIGINT IDENTITY(0, 1), " & _
										"[__MODIFIED__] BIT NOT NULL)"

				Using scCreate As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
					scCreate.CommandTimeout = SQLTIMEOUT
					Await scCreate.ExecuteNonQueryAsync()
				End Using
			End Function 'CreateMergeSourceTempTableAsync

			Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
				Dim strCommand As String = "CREATE TABLE [#Source] (" & _
										"[PosButtonActionID] UNIQUEIDENTIFIER)"

				Using scCreate As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
					scCreate.CommandTimeout = SQLTIMEOUT
					Await scCreate.ExecuteNonQueryAsync()
				End Using
			End Function 'CreateDeleteSourceTempTableAsync

			Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
				Dim strCommand As String = "DROP TABLE [#Source]"

				Using scDrop As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
					scDrop.CommandTimeout = SQLTIMEOUT
					Await scDrop.ExecuteNonQueryAsync()
				End Using
			End Function 'DropSourceTempTableAsync

		#End Region 'IAsyncDbManager Interface

		#Region " Async Command Methods "

			''' <summary>
			''' Awaits the first column of the first row, or Nothing when there is no row.
			''' </summary>
			Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlCommand) As Task(Of Object)
				Return Await scCommand.ExecuteScalarAsync()
			End Function 'LoadFromScalarAsync

			''' <summary>
			''' Returns Nothing when the query yields no row. Otherwise it builds the record from
			''' the first row using the positional constructor.
			''' </summary>
			Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlCommand) As Task(Of DbPcsPosButtonActions)
				Dim oObject As DbPcsPosButtonActions = Nothing

				Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
					Try
						If Await drReader.ReadAsync() Then
							oObject = New DbPcsPosButtonActions(drReader)
						End If
					Finally
						drReader.Close()
					End Try
				End Using

				Return oObject
			End Function 'LoadFromCommandAsync

			''' <summary>
			''' Awaits each Read and adds one record per row. It returns an empty list for an empty
			''' result.
			''' </summary>
			Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlCommand) As Task(Of List(Of DbPcsPosButtonActions))
				Dim lstResults As List(Of DbPcsPosButtonActions) = New List(Of DbPcsPosButtonActions)()

				Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
					Try
						While Await drReader.ReadAsync()
							lstResults.Add(New DbPcsPosButtonActions(drReader))
						End While
					Finally
						drReader.Close()
					End Try
				End Using

				Return lstResults
			End Function 'LoadFromCommandListAsync

		#End Region 'Async Command Methods

	#End Region 'Instance Members

End Class 'DbPcsPosButtonActions
