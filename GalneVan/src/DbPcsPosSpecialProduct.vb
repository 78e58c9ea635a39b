' Maps rows of the PosSpecialProducts table to objects and moves them between SQL Server and
' memory, with matching synchronous and asynchronous versions of each operation. Single records
' are read through generated SELECT commands and written with per-record INSERT, UPDATE or DELETE,
' chosen from the m_blnIsNew and m_blnIsDirty flags. Lists are written in bulk: rows are loaded
' into a DataTable, copied with SqlBulkCopy into a session temp table named #Source, and applied
' with one MERGE or DELETE join. The temp table is created and dropped on every bulk call. Because
' #Source is tied to the connection, two bulk calls must not overlap on the same connection.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class DbPcsPosSpecialProduct
	Implements System.ComponentModel.INotifyPropertyChanged

#Region "Properties"
	''' <summary>
	''' CommandTimeout is in seconds, so 30 allows 30 seconds per command. The
	''' SqlBulkCopy uploads do not use this constant and keep their own timeout.
	''' </summary>
	Public Const SQLTIMEOUT As Integer = 30
	''' <summary>
	''' This name appears in three places that must agree: as the DataTable column added by
	''' CreateBulkMergeTable, in the WHEN MATCHED test built by CreateBulkMerge, and as literal text
	''' inside the CREATE TABLE strings of both temp-table creators. Renaming it here alone breaks
	''' the bulk copy mapping.
	''' </summary>
	Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"
	
	Public Event PropertyChanged As Global.System.ComponentModel.PropertyChangedEventHandler Implements Global.System.ComponentModel.INotifyPropertyChanged.PropertyChanged
	
	Private m_gSpecialProductID As Guid
	Private m_gSpecialProductSpecialID As Guid
	Private m_strSpecialProductProductCode As String
	Private m_decSpecialProductQuantity As Decimal
	''' <summary>
	''' m_blnIsNew is set only by the parameterless constructor and means the row is not yet in the
	''' table. m_blnIsDirty is set by the property setters. Save and the bulk methods clear both
	''' flags after a successful write.
	''' </summary>
	Private m_blnIsNew As Boolean
	Private m_blnIsDirty As Boolean
	
	Public Property SpecialProductID As Guid
		Get
			Return m_gSpecialProductID
		End Get
		Set(p_val As Guid)
			' Object.Equals compares the boxed values, so assigning an equal value raises no
			' PropertyChanged event and leaves the dirty flag untouched.
			If Not Object.Equals(m_gSpecialProductID, p_val) Then
				m_gSpecialProductID = p_val
				RaisePropertyChanged("SpecialProductID")
			End If
		End Set
	End Property
	
	Public Property SpecialProductSpecialID As Guid
		Get
			Return m_gSpecialProductSpecialID
		End Get
		Set(p_val As Guid)
			If Not Object.Equals(m_gSpecialProductSpecialID, p_val) Then
				m_gSpecialProductSpecialID = p_val
				' Marking the record dirty here is what makes the instance Save issue an UPDATE.
				' It also puts 1 in the __MODIFIED__ column of a bulk merge, which is what lets
				' the WHEN MATCHED clause update the row.
				m_blnIsDirty = True
				RaisePropertyChanged("SpecialProductSpecialID")
			End If
		End Set
	End Property
	
	Public Property SpecialProductProductCode As String
		Get
			Return m_strSpecialProductProductCode
		End Get
		Set(p_val As String)
			If Not Object.Equals(m_strSpecialProductProductCode, p_val) Then
				m_strSpecialProductProductCode = p_val
				m_blnIsDirty = True
				RaisePropertyChanged("SpecialProductProductCode")
			End If
		End Set
	End Property
	
	Public Property SpecialProductQuantity As Decimal
		Get
			Return m_decSpecialProductQuantity
		End Get
		Set(p_val As Decimal)
			If Not Object.Equals(m_decSpecialProductQuantity, p_val) Then
				m_decSpecialProductQuantity = p_val
				m_blnIsDirty = True
				RaisePropertyChanged("SpecialProductQuantity")
			End If
		End Set
	End Property
	
	''' <summary>
	''' The array is declared with upper bound 3, so it holds four names. They are bracket-escaped
	''' and in the same order as the columns CreateSelect reads and the ordinals 0 to 3 that the
	''' protected reader constructor expects.
	''' </summary>
	Public Shared ReadOnly EscapedSelectFields As String() = New String(3) { _
		"[SpecialProductID]", _
		"[SpecialProductSpecialID]", _
		"[SpecialProductProductCode]", _
		"[SpecialProductQuantity]" _
	}
	
#End Region

#Region "Instance Constructors"
	''' <summary>
	''' A new record gets a fresh client-side Guid key and is flagged new, so the first Save inserts
	''' it. The other fields keep their defaults (Guid.Empty, Nothing, 0) until set.
	''' </summary>
	Public Sub New()
		m_gSpecialProductID = Guid.NewGuid()
		m_blnIsNew = True
	End Sub
	
	''' <summary>
	''' Reads by fixed position, so the reader's columns must arrive in the order CreateSelect
	''' emits. A DBNull in any column makes its CType throw. Both flags stay False, so the loaded
	''' record counts as existing and unchanged, and Save does nothing until a setter changes a
	''' value.
	''' </summary>
	Protected Sub New(drReader As SqlDataReader)
		m_gSpecialProductID = CType(drReader(0), Guid)
		m_gSpecialProductSpecialID = CType(drReader(1), Guid)
		m_strSpecialProductProductCode = CType(drReader(2), String)
		m_decSpecialProductQuantity = CType(drReader(3), Decimal)
	End Sub
	
	''' <summary>
	''' Each field is read only when its ordinal is not -1, meaning the column was found by
	''' Ordinals. Missing columns keep their default values. The flags are left False, so the record
	''' is treated as already stored.
	''' </summary>
	Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
		If oOrdinals.FieldSpecialProductID > -1 Then
			m_gSpecialProductID = CType(drReader(oOrdinals.FieldSpecialProductID), Guid)
		End If
		If oOrdinals.FieldSpecialProductSpecialID > -1 Then
			m_gSpecialProductSpecialID = CType(drReader(oOrdinals.FieldSpecialProductSpecialID), Guid)
		End If
		If oOrdinals.FieldSpecialProductProductCode > -1 Then
			m_strSpecialProductProductCode = CType(drReader(oOrdinals.FieldSpecialProductProductCode), String)
		End If
		If oOrdinals.FieldSpecialProductQuantity > -1 Then
			m_decSpecialProductQuantity = CType(drReader(oOrdinals.FieldSpecialProductQuantity), Decimal)
		End If
	End Sub
	
#End Region

#Region "Instance Methods"
	''' <summary>
	''' The instance is passed as the sender, and the event carries only the property name.
	''' </summary>
	Protected Sub RaisePropertyChanged(strPropertyName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
	End Sub
	
	Protected Sub SetParamsInsert(scCommand As SqlCommand)
		scCommand.Parameters(0).Value = m_gSpecialProductID
		scCommand.Parameters(1).Value = m_gSpecialProductSpecialID
		scCommand.Parameters(2).Value = m_strSpecialProductProductCode
		scCommand.Parameters(3).Value = m_decSpecialProductQuantity
	End Sub
	
	''' <summary>
	''' CreateUpdate adds its parameters in the same order as CreateInsert, so the index positions
	''' here line up the same way. Index 0 is the key used by the WHERE clause.
	''' </summary>
	Protected Sub SetParamsUpdate(scCommand As SqlCommand)
		scCommand.Parameters(0).Value = m_gSpecialProductID
		scCommand.Parameters(1).Value = m_gSpecialProductSpecialID
		scCommand.Parameters(2).Value = m_strSpecialProductProductCode
		scCommand.Parameters(3).Value = m_decSpecialProductQuantity
	End Sub
	
	Protected Sub SetParamsDelete(scCommand As SqlCommand)
		scCommand.Parameters(0).Value = m_gSpecialProductID
	End Sub
	
	''' <summary>
	''' Positions 0 to 4 must match the column order of CreateBulkMergeTable. Position 4 carries the
	''' dirty flag into __MODIFIED__, which is declared NOT NULL in #Source, so it must always be
	''' set.
	''' </summary>
	Protected Sub SetRowMerge(drRow As DataRow)
		drRow(0) = m_gSpecialProductID
		drRow(1) = m_gSpecialProductSpecialID
		drRow(2) = m_strSpecialProductProductCode
		drRow(3) = m_decSpecialProductQuantity
		drRow(4) = m_blnIsDirty
	End Sub
	
	''' <summary>
	''' Only the key is needed, because BulkDelete matches on SpecialProductID alone.
	''' </summary>
	Protected Sub SetRowDelete(drRow As DataRow)
		drRow(0) = m_gSpecialProductID
	End Sub
	
#End Region

#Region "Class Methods"
	''' <summary>
	''' No WHERE clause is passed, so the count covers the whole table. ExecuteScalar returns the
	''' COUNT(*) object, which CInt converts.
	''' </summary>
	Public Shared Function GetCount(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Int32
		Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return CInt(DbPcsPosSpecialProduct.LoadFromScalar(scCommand))
		End Using
	End Function
	
	Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosSpecialProduct)
		Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return DbPcsPosSpecialProduct.LoadFromCommandList(scCommand)
		End Using
	End Function
	
	''' <summary>
	''' The key travels as a typed UniqueIdentifier parameter instead of being spliced into the SQL
	''' text. Only the first row is read, and Nothing comes back when no row has this ID.
	''' </summary>
	Public Shared Function LoadByID(gSpecialProductID As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsPosSpecialProduct
		Using scCommand As SqlCommand = CreateSelect( _
			New String() { _
				"[SpecialProductID] = @SpecialProductID" _
			}, _
			New SqlParameter() { _
				CreateParam("@SpecialProductID", SqlDbType.UniqueIdentifier, gSpecialProductID) _
			}, _
			Nothing, _
			scConnection, stTransaction _
		)
			Return DbPcsPosSpecialProduct.LoadFromCommand(scCommand)
		End Using
	End Function
	
	''' <summary>
	''' A new record is always inserted, whether or not it is dirty. An existing record is updated
	''' only when dirty. When neither holds, no command is sent.
	''' </summary>
	Public Sub Save(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
		If m_blnIsNew Then
			Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(scCommand)
				scCommand.ExecuteNonQuery()
				
				' Clearing the flags after ExecuteNonQuery means a second Save with no changes in
				' between sends nothing. If the command throws, the flags stay as they were, so
				' the save can be retried.
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		ElseIf m_blnIsDirty Then
			Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
				SetParamsUpdate(scCommand)
				scCommand.ExecuteNonQuery()
				
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using
		End If
	End Sub
	
	''' <summary>
	''' A record still flagged new was never inserted, so no DELETE is sent for it. The flags are
	''' not changed by a delete.
	''' </summary>
	Public Sub Delete(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
		If Not m_blnIsNew Then
			Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)
				scCommand.ExecuteNonQuery()
			End Using
		End If
	End Sub
	
	''' <summary>
	''' Only new or dirty records are uploaded, and the merge runs with insert and update enabled
	''' and delete disabled. For example, a list of 5 with 2 new, 1 dirty and 2 untouched uploads 3
	''' rows, and a normal result is Inserted 2, Updated 1.
	''' </summary>
	Public Shared Function Save(lstRecords As List(Of DbPcsPosSpecialProduct), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsPosSpecialProduct.Changes
		Dim lstUpdates As New LinkedList(Of DbPcsPosSpecialProduct)()
		
		For Each tRecord As DbPcsPosSpecialProduct In lstRecords
			' A new record that was never modified carries __MODIFIED__ = 0. If its ID already
			' exists in the table, the merge matches it and skips the update, so it counts in no
			' category, yet BulkMerge still clears its flags.
			If tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty Then
				lstUpdates.AddLast(tRecord)
			End If
		Next tRecord
		
		Return DbPcsPosSpecialProduct.BulkMerge(lstUpdates.ToArray(), True, True, False, scConnection, stTransaction)
	End Function
	
	''' <summary>
	''' Every record is uploaded and the merge runs with delete enabled and no partition fields. Any
	''' row whose SpecialProductID is absent from lstRecords is therefore removed from the whole
	''' table, and an empty list deletes every row. Unmodified matches are left as they are.
	''' </summary>
	Public Shared Function Sync(lstRecords As List(Of DbPcsPosSpecialProduct), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsPosSpecialProduct.Changes
		Return DbPcsPosSpecialProduct.BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
	End Function
	
	''' <summary>
	''' Returns the number of table rows the DELETE join removed, which can be smaller than the list
	''' when some IDs are not in the table.
	''' </summary>
	Public Shared Function Delete(lstRecords As List(Of DbPcsPosSpecialProduct), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
		Return DbPcsPosSpecialProduct.BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
	End Function
	
	''' <summary>
	''' The steps must run in order: create #Source, bulk copy the rows, run the MERGE, then drop
	''' #Source. The record flags are reset only after the whole sequence succeeds, so a failure
	''' leaves every record marked for a retry.
	''' </summary>
	Protected Shared Function BulkMerge(atRecords As DbPcsPosSpecialProduct(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As DbPcsPosSpecialProduct.Changes
		Dim chgResult As DbPcsPosSpecialProduct.Changes
		Dim exError As Exception = Nothing
		
		' Create source temp table
		CreateMergeSourceTempTable(scConnection, stTransaction)
		
		' Make sure we remove the temporary table
		Try
			' Upload source data to temp table
			UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)
			
			' Perform merge operation
			Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				chgResult = DbPcsPosSpecialProduct.ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
			End Using
		Catch ex As Exception
			' Save any exception
			exError = ex
		Finally
			' #Source is dropped on success, or after a failure when no caller transaction was
			' given. After a failure inside a caller transaction the drop is skipped, and the
			' saved exception is thrown straight after.
			If exError Is Nothing OrElse stTransaction Is Nothing Then
				' Drop source temp table
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try
		
		' Rethrow exception
		If exError IsNot Nothing Then Throw exError
		
		' Update flags
		For Each tRecord As DbPcsPosSpecialProduct In atRecords
			' Every uploaded record is marked clean, including matched records the merge did not
			' update because their __MODIFIED__ was 0.
			tRecord.m_blnIsNew = False
			tRecord.m_blnIsDirty = False
		Next tRecord
		
		Return chgResult
	End Function
	
	''' <summary>
	''' Uses the same create, upload, run and drop pattern as BulkMerge, but with a one-column
	''' #Source that holds only IDs. No record flags are changed here.
	''' </summary>
	Protected Shared Function BulkDelete(atRecords As DbPcsPosSpecialProduct(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Integer
		Dim intResult As Integer
		Dim exError As Exception = Nothing
		
		' Create source temp table
		CreateDeleteSourceTempTable(scConnection, stTransaction)
		
		' Make sure we remove the temporary table
		Try
			' Upload source data to temp table
			Using dtSource As DataTable = CreateBulkDeleteTable()
				For Each tRecord As DbPcsPosSpecialProduct In atRecords
					Dim drRow As DataRow = dtSource.NewRow()
					tRecord.SetRowDelete(drRow)
					dtSource.Rows.Add(drRow)
				Next tRecord
				
				' Columns are mapped by name, so the DataTable column names must equal the #Source
				' column names exactly.
				Using blkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
					blkCopy.DestinationTableName = "#Source"
					
					For Each dcColumn As DataColumn In dtSource.Columns
						blkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
					Next dcColumn
					
					blkCopy.WriteToServer(dtSource)
				End Using
			End Using
			
			' Perform delete operation
			Using scMerge As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
				' ExecuteNonQuery returns the number of rows the DELETE join removed. This value
				' becomes the method's result.
				intResult = scMerge.ExecuteNonQuery()
			End Using
		Catch ex As Exception
			' Save any exception
			exError = ex
		Finally
			If exError Is Nothing OrElse stTransaction Is Nothing Then
				' Drop source temp table
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try
		
		' Rethrow exception
		If exError IsNot Nothing Then Throw exError
		
		Return intResult
	End Function
	
	''' <summary>
	''' Counts the rows of the OUTPUT table by action and returns them as a Changes value. Only
	''' column 0, the MERGE $action text, is read. For example, a result of INSERT, INSERT, UPDATE
	''' gives Inserted 2, Updated 1, Deleted 0 and Total 3.
	''' </summary>
	Protected Shared Function ProcessMerge(atRecords As DbPcsPosSpecialProduct(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As DbPcsPosSpecialProduct.Changes
		Dim intInserted As Integer, intUpdated As Integer, intDeleted As Integer
		
		' Process merge operation
		Using drChanges As SqlDataReader = scMerge.ExecuteReader()
			Try
				' Count changes by type
				While drChanges.Read()
					' MERGE reports $action as upper-case INSERT, UPDATE or DELETE, so the value
					' is lowered before it is compared with these cases. Any other text falls
					' through without being counted.
					Select Case CType(drChanges(0), String).ToLowerInvariant()
						Case "insert"
							intInserted += 1
							
						Case "update"
							intUpdated += 1
							
						Case "delete"
							intDeleted += 1
					End Select
				End While
			Finally
				drChanges.Close()
			End Try
		End Using
		
		' Return changes
		Return New DbPcsPosSpecialProduct.Changes(intInserted, intUpdated, intDeleted)
	End Function
	
	''' <summary>
	''' Builds one DataRow per record through SetRowMerge and bulk copies the rows into #Source by
	''' column name. __RecordIndex__ is not in the DataTable, so its identity column numbers the
	''' rows on the server.
	''' </summary>
	Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsPosSpecialProduct(), scConnection As SqlConnection, stTransaction As SqlTransaction)
		Using dtSource As DataTable = CreateBulkMergeTable()
			For Each tRecord As DbPcsPosSpecialProduct In atRecords
				Dim drRow As DataRow = dtSource.NewRow()
				tRecord.SetRowMerge(drRow)
				dtSource.Rows.Add(drRow)
			Next tRecord
			
			Using blkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
				blkCopy.DestinationTableName = "#Source"
				
				For Each dcColumn As DataColumn In dtSource.Columns
					blkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
				Next dcColumn
				
				blkCopy.WriteToServer(dtSource)
			End Using
		End Using
	End Sub
	
	Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
		' __RecordIndex__ numbers the uploaded rows from 0 in insert order, and the MERGE OUTPUT
		' clause reports it. DECIMAL(29,9) and VARCHAR(MAX) bound what the quantity and code
		' values can hold while they are staged.
		Dim strSql As String = "CREATE TABLE [#Source] ([SpecialProductID] UNIQUEIDENTIFIER, [SpecialProductSpecialID] UNIQUEIDENTIFIER, [SpecialProductProductCode] VARCHAR(MAX), [SpecialProductQuantity] DECIMAL(29,9), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
		Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = DbPcsPosSpecialProduct.SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub
	
	Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
		' The delete staging table needs only the key column that BulkDelete joins on.
		Dim strSql As String = "CREATE TABLE [#Source] ([SpecialProductID] UNIQUEIDENTIFIER)"
		Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = DbPcsPosSpecialProduct.SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub
	
	Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
		' #Source is a session temp table, so this drop must run on the same connection that
		' created it.
		Dim strSql As String = "DROP TABLE [#Source]"
		Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = DbPcsPosSpecialProduct.SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub
	
	''' <summary>
	''' Column order here sets the positions that SetRowMerge writes, and the column names drive the
	''' SqlBulkCopy mappings.
	''' </summary>
	Protected Shared Function CreateBulkMergeTable() As DataTable
		Dim dtChanges As New DataTable("PosSpecialProducts")
		dtChanges.Columns.Add("SpecialProductID", GetType(Guid))
		dtChanges.Columns.Add("SpecialProductSpecialID", GetType(Guid))
		dtChanges.Columns.Add("SpecialProductProductCode", GetType(String))
		dtChanges.Columns.Add("SpecialProductQuantity", GetType(Decimal))
		dtChanges.Columns.Add(DbPcsPosSpecialProduct.BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
		Return dtChanges
	End Function
	
	Protected Shared Function CreateBulkDeleteTable() As DataTable
		Dim dtChanges As New DataTable("PosSpecialProducts")
		dtChanges.Columns.Add("SpecialProductID", GetType(Guid))
		Return dtChanges
	End Function
	
	''' <summary>
	''' Returns the first column of the first row as an untyped object. Callers convert it, as
	''' GetCount does with CInt.
	''' </summary>
	Protected Shared Function LoadFromScalar(scCommand As SqlCommand) As Object
		Return scCommand.ExecuteScalar()
	End Function
	
	''' <summary>
	''' Reads at most one row into a record and ignores any further rows. When the result set is
	''' empty, Nothing is returned.
	''' </summary>
	Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsPosSpecialProduct
		Dim oRecord As DbPcsPosSpecialProduct = Nothing
		
		' Execute the reader and iterate through the returned rows
		Using drReader As SqlDataReader = scCommand.ExecuteReader()
			Try
				If drReader.Read() Then
					oRecord = New DbPcsPosSpecialProduct(drReader)
				End If
			Finally
				drReader.Close()
			End Try
		End Using
		
		Return oRecord
	End Function
	
	''' <summary>
	''' Builds one record per row through the positional constructor. An empty result gives an empty
	''' list, not Nothing.
	''' </summary>
	Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsPosSpecialProduct)
		Dim lstRecords As New List(Of DbPcsPosSpecialProduct)()
		
		' Execute the reader and iterate through the returned rows
		Using drReader As SqlDataReader = scCommand.ExecuteReader()
			Try
				Do While drReader.Read()
					lstRecords.Add(New DbPcsPosSpecialProduct(drReader))
				Loop
			Finally
				drReader.Close()
			End Try
		End Using
		
		Return lstRecords
	End Function
	
	''' <summary>
	''' Sets an explicit SqlDbType together with the value, so the type is not inferred from the
	''' object.
	''' </summary>
	Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlParameter
		Return New SqlParameter(strName, sdtType) With {.Value = objValue}
	End Function
	
	''' <summary>
	''' Where clauses are joined with AND and each is wrapped in parentheses, so OR inside one
	''' clause stays grouped. The clause text is inserted verbatim, so values have to come through
	''' aspParams.
	''' </summary>
	Protected Shared Function CreateCount(astrWhere As String(), aspParams As SqlParameter(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		Dim strSql As String = "SELECT COUNT(*)" & vbNewLine & "FROM [PosSpecialProducts]"
		
		If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
			' For example, {"A = 1", "B OR C"} produces WHERE (A = 1) then a new line, then AND (B
			' OR C).
			strSql &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
		End If
		
		Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction)
		scCommand.CommandTimeout = DbPcsPosSpecialProduct.SQLTIMEOUT
		If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)
		Return scCommand
	End Function
	
	Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
	End Function
	
	''' <summary>
	''' Any negative intLimit means no row cap. The sort strings are joined with commas after ORDER
	''' BY exactly as they are given.
	''' </summary>
	Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), intLimit As Integer, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		' For example, an intLimit of 10 gives SELECT TOP (10), and -1 gives a plain SELECT. A
		' limit of 0 is also used, which gives TOP (0) and returns no rows.
		Dim strSql As String = If(intLimit < 0, "SELECT ", "SELECT TOP (" & intLimit & ") ") & "[SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity]" & vbNewLine & "FROM [PosSpecialProducts]"
		
		If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
			strSql &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
		End If
		
		If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
			strSql &= vbNewLine & "ORDER BY " & String.Join(", ", astrSort)
		End If
		
		Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction)
		scCommand.CommandTimeout = DbPcsPosSpecialProduct.SQLTIMEOUT
		If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)
		Return scCommand
	End Function
	
	''' <summary>
	''' Parameters are created without values and in a fixed order. SetParamsInsert fills them by
	''' index, so reordering these Add calls would put values into the wrong columns.
	''' </summary>
	Protected Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		Dim strSql As String = "INSERT INTO [PosSpecialProducts] ([SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity])" & vbNewLine & "VALUES (@SpecialProductID, @SpecialProductSpecialID, @SpecialProductProductCode, @SpecialProductQuantity)"
		
		Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = DbPcsPosSpecialProduct.SQLTIMEOUT}
		scCommand.Parameters.Add("@SpecialProductID", SqlDbType.UniqueIdentifier)
		scCommand.Parameters.Add("@SpecialProductSpecialID", SqlDbType.UniqueIdentifier)
		scCommand.Parameters.Add("@SpecialProductProductCode", SqlDbType.VarChar)
		scCommand.Parameters.Add("@SpecialProductQuantity", SqlDbType.Decimal)
		Return scCommand
	End Function
	
	Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		' The key is only used in the WHERE clause, so the stored SpecialProductID itself is never
		' changed by this command.
		Dim strSql As String = "UPDATE [PosSpecialProducts]" & vbNewLine & "SET [SpecialProductSpecialID] = @SpecialProductSpecialID, [SpecialProductProductCode] = @SpecialProductProductCode, [SpecialProductQuantity] = @SpecialProductQuantity" & vbNewLine & "WHERE ([SpecialProductID] = @SpecialProductID)"
		
		Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = DbPcsPosSpecialProduct.SQLTIMEOUT}
		scCommand.Parameters.Add("@SpecialProductID", SqlDbType.UniqueIdentifier)
		scCommand.Parameters.Add("@SpecialProductSpecialID", SqlDbType.UniqueIdentifier)
		scCommand.Parameters.Add("@SpecialProductProductCode", SqlDbType.VarChar)
		scCommand.Parameters.Add("@SpecialProductQuantity", SqlDbType.Decimal)
		Return scCommand
	End Function
	
	Protected Shared Function CreateDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		Dim strSql As String = "DELETE FROM [PosSpecialProducts]" & vbNewLine & "WHERE [SpecialProductID] = @SpecialProductID"
		
		Dim scCommand As New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = DbPcsPosSpecialProduct.SQLTIMEOUT}
		scCommand.Parameters.Add("@SpecialProductID", SqlDbType.UniqueIdentifier)
		Return scCommand
	End Function
	
	''' <summary>
	''' Builds a MERGE from #Source into PosSpecialProducts. Each WHEN clause is added only when its
	''' flag is set, and the OUTPUT rows are collected in a table variable so that a single trailing
	''' SELECT returns them to the reader.
	''' </summary>
	Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		' The ON test also treats two NULL keys as equal. Since the source IDs come from Guid
		' fields, which cannot be Nothing, only real key equality matches rows from these records.
		Dim strSql As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine & "MERGE INTO [PosSpecialProducts] AS d" & vbNewLine & "USING [#Source] AS s" & vbNewLine & "ON (((d.[SpecialProductID] IS NOT NULL AND s.[SpecialProductID] IS NOT NULL AND d.[SpecialProductID] = s.[SpecialProductID]) OR (d.[SpecialProductID] IS NULL AND s.[SpecialProductID] IS NULL)))" & vbNewLine
		
		' Each partition field adds an extra equality between the target and source columns, and
		' every name passes through EscapeSqlName. The callers shown here pass Nothing, so this
		' branch is skipped for them.
		If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then strSql &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbNewLine
		
		If blnInsert Then
			strSql &= "WHEN NOT MATCHED BY TARGET" & vbNewLine
			strSql &= "    THEN INSERT ([SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity])" & vbNewLine
			strSql &= "    VALUES (s.[SpecialProductID], s.[SpecialProductSpecialID], s.[SpecialProductProductCode], s.[SpecialProductQuantity])" & vbNewLine
		End If
		
		' With partition fields, deletion is limited to target rows whose partition columns equal
		' @ parameters named after each field. This command adds no parameters, so a caller that
		' uses this path must add them itself.
		If blnDelete Then
			If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
				strSql &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbNewLine
			Else
				strSql &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine
			End If
			strSql &= "    THEN DELETE" & vbNewLine
		End If
		
		If blnUpdate Then
			' Matched rows are updated only when their uploaded __MODIFIED__ value is 1. Clean
			' matches produce no output row and so are not counted.
			strSql &= "WHEN MATCHED AND " & EscapeSqlName(DbPcsPosSpecialProduct.BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine
			strSql &= "    THEN UPDATE SET d.[SpecialProductSpecialID] = s.[SpecialProductSpecialID], d.[SpecialProductProductCode] = s.[SpecialProductProductCode], d.[SpecialProductQuantity] = s.[SpecialProductQuantity]" & vbNewLine
		End If
		
		' Each affected row contributes its action and source __RecordIndex__. Deleted target rows
		' have no source row, so their index is NULL.
		strSql &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine
		strSql &= "SELECT * FROM @Output"
		
		Return New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = DbPcsPosSpecialProduct.SQLTIMEOUT}
	End Function
	
	Protected Shared Function CreateBulkDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
		' Each table row whose key matches any staged ID is deleted, and NULL keys on both sides
		' also count as a match. Duplicate IDs in the list still delete each table row only once.
		Dim strSql As String = "DELETE d" & vbNewLine & "FROM [PosSpecialProducts] d" & vbNewLine & "INNER JOIN [#Source] s ON (((d.[SpecialProductID] IS NOT NULL AND s.[SpecialProductID] IS NOT NULL AND d.[SpecialProductID] = s.[SpecialProductID]) OR (d.[SpecialProductID] IS NULL AND s.[SpecialProductID] IS NULL)))"
		
		Return New SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = DbPcsPosSpecialProduct.SQLTIMEOUT}
	End Function
	
	''' <summary>
	''' Wraps the name in brackets and doubles any closing bracket inside it. For example, a]b
	''' becomes [a]]b].
	''' </summary>
	Protected Shared Function EscapeSqlName(strName As String) As String
		Return "[" & strName.Replace("]", "]]") & "]"
	End Function
	
#End Region

#Region "Helper Structures"
	''' <summary>
	''' Total is computed once, in the constructor. Changing a field afterwards does not update
	''' Total.
	''' </summary>
	Public Structure Changes
		Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
			Me.Total = intInserted + intUpdated + intDeleted
			Me.Inserted = intInserted
			Me.Updated = intUpdated
			Me.Deleted = intDeleted
		End Sub
		
		Public Total As Integer
		Public Inserted As Integer
		Public Updated As Integer
		Public Deleted As Integer
	End Structure
	
	''' <summary>
	''' Looks up each column's position by name without regard to case, using a lower-cased copy of
	''' the reader's names. A column that is not found gets -1, which the Ordinals constructor of
	''' the record then skips.
	''' </summary>
	Public NotInheritable Class Ordinals
		Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
			Dim lstFields As New List(Of String)()
			For iIndex As Integer = 0 To drReader.FieldCount - 1
				lstFields.Add(drReader.GetName(iIndex).ToLower())
			Next iIndex
			' The prefix is put in front of each base name before the lookup, and a Nothing prefix
			' counts as empty. For example, the prefix sp finds the column SPSpecialProductID.
			' When names repeat, IndexOf takes the first one.
			FieldSpecialProductID = lstFields.IndexOf(((If(strFieldPrefix, String.Empty)) & "SpecialProductID").ToLower())
			FieldSpecialProductSpecialID = lstFields.IndexOf(((If(strFieldPrefix, String.Empty)) & "SpecialProductSpecialID").ToLower())
			FieldSpecialProductProductCode = lstFields.IndexOf(((If(strFieldPrefix, String.Empty)) & "SpecialProductProductCode").ToLower())
			FieldSpecialProductQuantity = lstFields.IndexOf(((If(strFieldPrefix, String.Empty)) & "SpecialProductQuantity").ToLower())
		End Sub
		
		Public FieldSpecialProductID As Integer
		Public FieldSpecialProductSpecialID As Integer
		Public FieldSpecialProductProductCode As Integer
		Public FieldSpecialProductQuantity As Integer
	End Class
	
#End Region

#Region "structure async methods"
	''' <summary>
	''' Each method in this region follows the same flow and flag rules as its synchronous twin,
	''' awaiting the ADO.NET calls in place of blocking on them.
	''' </summary>
	Public Shared Async Function GetCountAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Int32)
		Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return CInt(Await DbPcsPosSpecialProduct.LoadFromScalarAsync(scCommand))
		End Using
	End Function
	
	Public Shared Async Function LoadAllAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosSpecialProduct))
		Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return Await DbPcsPosSpecialProduct.LoadFromCommandListAsync(scCommand)
		End Using
	End Function
	
	Public Shared Async Function LoadByIDAsync(gSpecialProductID As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosSpecialProduct)
		Using scCommand As SqlCommand = CreateSelect( _
			New String() { _
				"[SpecialProductID] = @SpecialProductID" _
			}, _
			New SqlParameter() { _
				CreateParam("@SpecialProductID", SqlDbType.UniqueIdentifier, gSpecialProductID) _
			}, _
			Nothing, _
			scConnection, stTransaction _
		)
			Return Await DbPcsPosSpecialProduct.LoadFromCommandAsync(scCommand)
		End Using
	End Function
	
	''' <summary>
	''' As in Save, the flags are cleared only after the awaited command completes without throwing.
	''' </summary>
	Public Async Function SaveAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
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
	End Function
	
	Public Async Function DeleteAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
		If Not m_blnIsNew Then
			Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scCommand)
				Await scCommand.ExecuteNonQueryAsync()
			End Using
		End If
	End Function
	
	''' <summary>
	''' Filters new and dirty records exactly as the synchronous list Save does before the merge.
	''' </summary>
	Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsPosSpecialProduct), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosSpecialProduct.Changes)
		Dim lstUpdates As New LinkedList(Of DbPcsPosSpecialProduct)()
		
		For Each tRecord As DbPcsPosSpecialProduct In lstRecords
			If tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty Then
				lstUpdates.AddLast(tRecord)
			End If
		Next tRecord
		
		Return Await DbPcsPosSpecialProduct.BulkMergeAsync(lstUpdates.ToArray(), True, True, False, scConnection, stTransaction)
	End Function
	
	''' <summary>
	''' As with Sync, rows whose keys are missing from lstRecords are deleted from the whole table.
	''' </summary>
	Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsPosSpecialProduct), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosSpecialProduct.Changes)
		Return Await DbPcsPosSpecialProduct.BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
	End Function
	
	Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsPosSpecialProduct), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
		Return Await DbPcsPosSpecialProduct.BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
	End Function
	
	''' <summary>
	''' Uses the same create, upload, merge and drop order and the same flag reset as BulkMerge. The
	''' drop in the Finally block runs synchronously, because Await cannot be used there.
	''' </summary>
	Protected Shared Async Function BulkMergeAsync(atRecords As DbPcsPosSpecialProduct(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of DbPcsPosSpecialProduct.Changes)
		Dim chgResult As DbPcsPosSpecialProduct.Changes
		Dim exError As Exception = Nothing
		
		' Create source temp table
		Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
		
		' Make sure we remove the temporary table
		Try
			' Upload source data to temp table
			Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)
			
			' Perform merge operation
			Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				chgResult = Await DbPcsPosSpecialProduct.ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
			End Using
		Catch ex As Exception
			' Save any exception
			exError = ex
		Finally
			' The drop follows the same rule as in BulkMerge: it is skipped only after a failure
			' inside a caller transaction.
			If exError Is Nothing OrElse stTransaction Is Nothing Then
				' Drop source temp table
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try
		
		' Rethrow exception
		If exError IsNot Nothing Then Throw exError
		
		' Update flags
		For Each tRecord As DbPcsPosSpecialProduct In atRecords
			tRecord.m_blnIsNew = False
			tRecord.m_blnIsDirty = False
		Next tRecord
		
		Return chgResult
	End Function
	
	''' <summary>
	''' Stages the IDs in #Source and deletes with the same join as BulkDelete. It returns the
	''' number of rows removed.
	''' </summary>
	Protected Shared Async Function BulkDeleteAsync(atRecords As DbPcsPosSpecialProduct(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Integer)
		Dim intResult As Integer
		Dim exError As Exception = Nothing
		
		' Create source temp table
		Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
		
		' Make sure we remove the temporary table
		Try
			' Upload source data to temp table
			Using dtSource As DataTable = CreateBulkDeleteTable()
				For Each tRecord As DbPcsPosSpecialProduct In atRecords
					Dim drRow As DataRow = dtSource.NewRow()
					tRecord.SetRowDelete(drRow)
					dtSource.Rows.Add(drRow)
				Next tRecord
				
				Using blkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
					blkCopy.DestinationTableName = "#Source"
					
					For Each dcColumn As DataColumn In dtSource.Columns
						blkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
					Next dcColumn
					
					Await blkCopy.WriteToServerAsync(dtSource)
				End Using
			End Using
			
			' Perform delete operation
			Using scMerge As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
				intResult = Await scMerge.ExecuteNonQueryAsync()
			End Using
		Catch ex As Exception
			' Save any exception
			exError = ex
		Finally
			If exError Is Nothing OrElse stTransaction Is Nothing Then
				' Drop source temp table
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try
		
		' Rethrow exception
		If exError IsNot Nothing Then Throw exError
		
		Return intResult
	End Function
	
	''' <summary>
	''' Counts the OUTPUT rows by action, as ProcessMerge does, while reading them asynchronously.
	''' </summary>
	Protected Shared Async Function ProcessMergeAsync(atRecords As DbPcsPosSpecialProduct(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of DbPcsPosSpecialProduct.Changes)
		Dim intInserted As Integer, intUpdated As Integer, intDeleted As Integer
		
		' Process merge operation
		Using drChanges As SqlDataReader = Await scMerge.ExecuteReaderAsync()
			Try
				' Count changes by type
				Do While Await drChanges.ReadAsync()
					Select Case CType(drChanges(0), String).ToLowerInvariant()
						Case "insert"
							intInserted += 1
							
						Case "update"
							intUpdated += 1
							
						Case "delete"
							intDeleted += 1
					End Select
				Loop
			Finally
				drChanges.Close()
			End Try
		End Using
		
		' Return changes
		Return New DbPcsPosSpecialProduct.Changes(intInserted, intUpdated, intDeleted)
	End Function
	
	''' <summary>
	''' Fills the DataTable through SetRowMerge and bulk copies it into #Source with awaited writes.
	''' #Source must already exist on this connection.
	''' </summary>
	Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords As DbPcsPosSpecialProduct(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
		Using dtSource As DataTable = CreateBulkMergeTable()
			For Each tRecord As DbPcsPosSpecialProduct In atRecords
				Dim drRow As DataRow = dtSource.NewRow()
				tRecord.SetRowMerge(drRow)
				dtSource.Rows.Add(drRow)
			Next tRecord
			
			Using blkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
				blkCopy.DestinationTableName = "#Source"
				
				For Each dcColumn As DataColumn In dtSource.Columns
					blkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
				Next dcColumn
				
				Await blkCopy.WriteToServerAsync(dtSource)
			End Using
		End Using
	End Function
	
	''' <summary>
	''' Creates the same staging schema as CreateMergeSourceTempTable, so any change to one CREATE
	''' TABLE string has to be made in both.
	''' </summary>
	Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
		Dim strSql As String = "CREATE TABLE [#Source] ([SpecialProductID] UNIQUEIDENTIFIER, [SpecialProductSpecialID] UNIQUEIDENTIFIER, [SpecialProductProductCode] VARCHAR(MAX), [SpecialProductQuantity] DECIMAL(29,9), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
		Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = DbPcsPosSpecialProduct.SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using
	End Function
	
	Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
		Dim strSql As String = "CREATE TABLE [#Source] ([SpecialProductID] UNIQUEIDENTIFIER)"
		Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = DbPcsPosSpecialProduct.SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using
	End Function
	
	''' <summary>
	''' Drops #Source asynchronously. It must run on the connection that created the table.
	''' </summary>
	Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
		Dim strSql As String = "DROP TABLE [#Source]"
		Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
			scCommand.CommandTimeout = DbPcsPosSpecialProduct.SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using
	End Function
	
	Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlCommand) As Task(Of Object)
		Return Await scCommand.ExecuteScalarAsync()
	End Function
	
	''' <summary>
	''' Reads at most one row asynchronously and returns Nothing when the query finds none.
	''' </summary>
	Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlCommand) As Task(Of DbPcsPosSpecialProduct)
		Dim oRecord As DbPcsPosSpecialProduct = Nothing
		
		' Execute the reader and iterate through the returned rows
		Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
			Try
				If Await drReader.ReadAsync() Then
					oRecord = New DbPcsPosSpecialProduct(drReader)
				End If
			Finally
				drReader.Close()
			End Try
		End Using
		
		Return oRecord
	End Function
	
	''' <summary>
	''' Builds one record per row through the positional constructor, so the column order must match
	''' what CreateSelect emits.
	''' </summary>
	Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlCommand) As Task(Of List(Of DbPcsPosSpecialProduct))
		Dim lstRecords As New List(Of DbPcsPosSpecialProduct)()
		
		' Execute the reader and iterate through the returned rows
		Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
			Try
				Do While Await drReader.ReadAsync()
					lstRecords.Add(New DbPcsPosSpecialProduct(drReader))
				Loop
			Finally
				drReader.Close()
			End Try
		End Using
		
		Return lstRecords
	End Function
	
#End Region

End Class
