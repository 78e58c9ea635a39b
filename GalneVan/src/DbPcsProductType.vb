' Maps rows of the ProductType table to DbPcsProductType objects and back, with single-row and
' bulk load, save and delete in both blocking and Task-based forms. Data readers feed the
' constructors. One constructor reads columns by position in the fixed select order; the other
' reads them by name through Ordinals. Setters other than the ID's mark a record dirty, and the
' new and dirty flags decide whether Save inserts, updates or does nothing. Bulk calls create a
' #Source temp table on the connection, bulk-copy the records into it and run one MERGE or joined
' DELETE against it, then drop it. The MERGE output carries generated IDs and per-action counts
' back to the records.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Linq.Enumerable
Imports System.Collections.Generic

Partial Public Class DbPcsProductType

#Region " Properties "

		Implements INotifyPropertyChanged



	''' <summary>
	''' Raised by each setter only when the new value differs by Object.Equals, so it also fires
	''' when Save or a bulk merge writes a newly generated ID back into the record.
	''' </summary>
	Public Event PropertyChanged As PropertyChangedEventHandler _
		Implements INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' SqlCommand.CommandTimeout counts seconds, so 30 allows a command to run for 30 s
	''' before it times out.
	''' </summary>
	Public Const SQLTIMEOUT As Integer = 30

	''' <summary>
	''' Must equal the [__MODIFIED__] column created by CreateMergeSourceTempTable, because the bulk
	''' copy maps columns by name and the MERGE updates a matched row only where this flag is 1.
	''' </summary>
	Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"


	' Field Declarations
	
    	Private m_intfldProductTypeID As Integer
	Private m_strfldProductTypeDescription As String
	Private m_blnfldProductTypeActive As Boolean
	''' <summary>
	''' Nullable fields hold Nothing for NULL columns; the parameter and merge-row writers turn
	''' Nothing back into DBNull.Value.
	''' </summary>
	Private m_intfldProductTypeOrder As System.Nullable(Of Integer)
	Private m_blnfldProductTypeIsSubOp As System.Nullable(Of Boolean)
	Private m_intProductExoGroupID As System.Nullable(Of Integer)
	Private m_blnfldProductTypeIsRemoveFromBatch As System.Nullable(Of Boolean)
	
	' Change Tracking Flags
	Private m_blnIsNew As Boolean
    	''' <summary>
    	''' Set by every setter except fldProductTypeID's, so changing only the key does not make an
    	''' existing record dirty. Cleared after a successful Save, SaveAsync or bulk merge.
    	''' </summary>
    	Private m_blnIsDirty As Boolean

    	''' <summary>
    	''' Unlike the other setters this one leaves m_blnIsDirty untouched, so Save and
    	''' ProcessMerge can store a generated key without re-marking the record. UPDATE and DELETE
    	''' target the row by this key, so changing it on a loaded record points those statements at
    	''' another row.
    	''' </summary>
    	Public Property fldProductTypeID() As Integer
        	Get
            	Return m_intfldProductTypeID
		End Get
        	Set(ByVal Value As Integer)
            	If Not Object.Equals(m_intfldProductTypeID, Value) Then
                	m_intfldProductTypeID = Value
					RaisePropertyChanged("fldProductTypeID")
				End If
			End Set
	End Property

	Public Property fldProductTypeDescription() As String
        	Get
            	Return m_strfldProductTypeDescription
		End Get
        	Set(ByVal Value As String)
            	If Not Object.Equals(m_strfldProductTypeDescription, Value) Then
                	m_strfldProductTypeDescription = Value
				m_blnIsDirty = True
					RaisePropertyChanged("fldProductTypeDescription")
				End If
			End Set
	End Property

	Public Property fldProductTypeActive() As Boolean
        	Get
            	Return m_blnfldProductTypeActive
		End Get
        	Set(ByVal Value As Boolean)
            	If Not Object.Equals(m_blnfldProductTypeActive, Value) Then
                	m_blnfldProductTypeActive = Value
				m_blnIsDirty = True
					RaisePropertyChanged("fldProductTypeActive")
				End If
			End Set
	End Property

	Public Property fldProductTypeOrder() As System.Nullable(Of Integer)
        	Get
            	Return m_intfldProductTypeOrder
		End Get
        	Set(ByVal Value As System.Nullable(Of Integer))
            	' Object.Equals on two boxed empty Nullables compares Nothing with Nothing and
            	' returns True, so writing Nothing over Nothing raises no event and leaves the
            	' dirty flag as it was.
            	If Not Object.Equals(m_intfldProductTypeOrder, Value) Then
                	m_intfldProductTypeOrder = Value
				m_blnIsDirty = True
					RaisePropertyChanged("fldProductTypeOrder")
				End If
			End Set
	End Property

	Public Property fldProductTypeIsSubOp() As System.Nullable(Of Boolean)
        	Get
            	Return m_blnfldProductTypeIsSubOp
		End Get
        	Set(ByVal Value As System.Nullable(Of Boolean))
            	If Not Object.Equals(m_blnfldProductTypeIsSubOp, Value) Then
                	m_blnfldProductTypeIsSubOp = Value
				m_blnIsDirty = True
					RaisePropertyChanged("fldProductTypeIsSubOp")
				End If
			End Set
	End Property

	Public Property ProductExoGroupID() As System.Nullable(Of Integer)
        	Get
            	Return m_intProductExoGroupID
		End Get
        	Set(ByVal Value As System.Nullable(Of Integer))
            	If Not Object.Equals(m_intProductExoGroupID, Value) Then
                	m_intProductExoGroupID = Value
				m_blnIsDirty = True
					RaisePropertyChanged("ProductExoGroupID")
				End If
			End Set
	End Property

	Public Property fldProductTypeIsRemoveFromBatch() As System.Nullable(Of Boolean)
        	Get
            	Return m_blnfldProductTypeIsRemoveFromBatch
		End Get
        	Set(ByVal Value As System.Nullable(Of Boolean))
            	If Not Object.Equals(m_blnfldProductTypeIsRemoveFromBatch, Value) Then
                	m_blnfldProductTypeIsRemoveFromBatch = Value
				m_blnIsDirty = True
					RaisePropertyChanged("fldProductTypeIsRemoveFromBatch")
				End If
			End Set
	End Property

		' Property Declarations 

	Public ReadOnly Property IsNew() As Boolean
		Get
			' True only for objects built with the parameterless constructor, and only until a
			' save or bulk merge succeeds.
			Return m_blnIsNew
		End Get
	End Property

#End Region

#Region " Class Interface "

	''' <summary>
	''' Lists the columns in the order the positional reader constructor reads ordinals 0 to 6, so
	''' any query built from it can be loaded with LoadFromCommand. New String(6) gives an upper
	''' bound of 6, which means seven elements.
	''' </summary>
	Public Shared ReadOnly EscapedSelectFields As String() = New String(6) {"[fldProductTypeID]", "[fldProductTypeDescription]", "[fldProductTypeActive]", "[fldProductTypeOrder]", "[fldProductTypeIsSubOp]", "[ProductExoGroupID]", "[fldProductTypeIsRemoveFromBatch]"}
		

	''' <summary>
	''' Only this constructor marks a record new, so Save inserts it. The reader constructors leave
	''' m_blnIsNew False because their rows already exist. The ID stays 0 until an insert returns
	''' the generated value.
	''' </summary>
	Public Sub New()

		m_blnIsNew = True

	End Sub 'New

	''' <summary>
	''' Reads columns by position 0 to 6, so the query must select them in CreateSelect order. The
	''' ID, description and active columns are assigned without an IsDBNull check. The four nullable
	''' columns map DBNull to an empty Nullable.
	''' </summary>
	Protected Sub New(ByVal drReader As SqlDataReader)
		' Field Initialisations 
		m_intfldProductTypeID = drReader(0)
			m_strfldProductTypeDescription = drReader(1)
			m_blnfldProductTypeActive = drReader(2)
			m_intfldProductTypeOrder = If(drReader.IsDBNull(3), New System.Nullable(Of Integer)(), CInt(drReader(3)))
			m_blnfldProductTypeIsSubOp = If(drReader.IsDBNull(4), New System.Nullable(Of Boolean)(), CBool(drReader(4)))
			m_intProductExoGroupID = If(drReader.IsDBNull(5), New System.Nullable(Of Integer)(), CInt(drReader(5)))
			m_blnfldProductTypeIsRemoveFromBatch = If(drReader.IsDBNull(6), New System.Nullable(Of Boolean)(), CBool(drReader(6)))
			
	End Sub 'New

	''' <summary>
	''' Uses ordinals resolved by column name, so the query may have any column order or extra
	''' columns. A field whose ordinal is -1 (column absent) keeps its default of 0, Nothing or
	''' False. The record is not marked new.
	''' </summary>
	Public Sub New(ByVal drReader As SqlDataReader, ByVal oOrdinals As DbPcsProductType.Ordinals)
		'Field Initialisations 
		If oOrdinals.FieldfldProductTypeID > -1 Then
			m_intfldProductTypeID = drReader(oOrdinals.FieldfldProductTypeID)
		End If

		If oOrdinals.FieldfldProductTypeDescription > -1 Then
			m_strfldProductTypeDescription = drReader(oOrdinals.FieldfldProductTypeDescription)
		End If

		If oOrdinals.FieldfldProductTypeActive > -1 Then
			m_blnfldProductTypeActive = drReader(oOrdinals.FieldfldProductTypeActive)
		End If

		If oOrdinals.FieldfldProductTypeOrder > -1 Then
			m_intfldProductTypeOrder = If(drReader.IsDBNull(oOrdinals.FieldfldProductTypeOrder), New System.Nullable(Of Integer)(), CInt(drReader(oOrdinals.FieldfldProductTypeOrder)))
		End If

		If oOrdinals.FieldfldProductTypeIsSubOp > -1 Then
			m_blnfldProductTypeIsSubOp = If(drReader.IsDBNull(oOrdinals.FieldfldProductTypeIsSubOp), New System.Nullable(Of Boolean)(), CBool(drReader(oOrdinals.FieldfldProductTypeIsSubOp)))
		End If

		If oOrdinals.FieldProductExoGroupID > -1 Then
			m_intProductExoGroupID = If(drReader.IsDBNull(oOrdinals.FieldProductExoGroupID), New System.Nullable(Of Integer)(), CInt(drReader(oOrdinals.FieldProductExoGroupID)))
		End If

		If oOrdinals.FieldfldProductTypeIsRemoveFromBatch > -1 Then
			m_blnfldProductTypeIsRemoveFromBatch = If(drReader.IsDBNull(oOrdinals.FieldfldProductTypeIsRemoveFromBatch), New System.Nullable(Of Boolean)(), CBool(drReader(oOrdinals.FieldfldProductTypeIsRemoveFromBatch)))
		End If

	End Sub 'New

	''' <summary>
	''' The event is raised synchronously on the calling thread, carrying the property name exactly
	''' as each setter spells it.
	''' </summary>
	Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
		
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))

	End Sub
	''' <summary>
	''' Fills parameters by index, so this order must match the Parameters.Add order in
	''' CreateInsert. The ID is left out because the table generates it. If(nullable, DBNull.Value)
	''' sends DBNull when the Nullable has no value.
	''' </summary>
	Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)
		
		scCommand.Parameters(0).Value = m_strfldProductTypeDescription
		scCommand.Parameters(1).Value = m_blnfldProductTypeActive
		scCommand.Parameters(2).Value = If(m_intfldProductTypeOrder, DBNull.Value)
		scCommand.Parameters(3).Value = If(m_blnfldProductTypeIsSubOp, DBNull.Value)
		scCommand.Parameters(4).Value = If(m_intProductExoGroupID, DBNull.Value)
		scCommand.Parameters(5).Value = If(m_blnfldProductTypeIsRemoveFromBatch, DBNull.Value)
		
	End Sub

	Protected Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
		
		scCommand.Parameters(0).Value = m_intfldProductTypeID
		scCommand.Parameters(1).Value = m_strfldProductTypeDescription
		scCommand.Parameters(2).Value = m_blnfldProductTypeActive
		scCommand.Parameters(3).Value = If(m_intfldProductTypeOrder, DBNull.Value)
		scCommand.Parameters(4).Value = If(m_blnfldProductTypeIsSubOp, DBNull.Value)
		scCommand.Parameters(5).Value = If(m_intProductExoGroupID, DBNull.Value)
		scCommand.Parameters(6).Value = If(m_blnfldProductTypeIsRemoveFromBatch, DBNull.Value)
		
	End Sub

	Protected Sub SetParamsDelete(ByVal scCommand As SqlCommand)
		
		scCommand.Parameters(0).Value = m_intfldProductTypeID
		
	End Sub

	''' <summary>
	''' Writes indexes 0 to 7 in CreateBulkMergeTable column order, with index 7 the modified flag.
	''' #Source's __RecordIndex__ has no column in the DataTable, so the server numbers the rows
	''' itself. A new record carries ID 0 unless it was set, and matches only a table row with that
	''' same ID.
	''' </summary>
	Protected Sub SetRowMerge(ByVal drRow As DataRow)
		
		drRow(0) = m_intfldProductTypeID
		drRow(1) = m_strfldProductTypeDescription
		drRow(2) = m_blnfldProductTypeActive
		drRow(3) = If(m_intfldProductTypeOrder, DBNull.Value)
		drRow(4) = If(m_blnfldProductTypeIsSubOp, DBNull.Value)
		drRow(5) = If(m_intProductExoGroupID, DBNull.Value)
		drRow(6) = If(m_blnfldProductTypeIsRemoveFromBatch, DBNull.Value)
		drRow(7) = m_blnIsDirty
		
	End Sub

	Protected Sub SetRowDelete(ByVal drRow As DataRow)
		
		drRow(0) = m_intfldProductTypeID
		
	End Sub

	Public Shared Function GetCount(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
		'Returns the number of ProductType records as an Integer
		Using scCount As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			' COUNT(*) returns an Int32 boxed as Object, which CType unboxes directly.
			Return CType(LoadFromScalar(scCount), Integer)
		End Using

	End Function

	Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Collections.Generic.List(Of DbPcsProductType)
		'Returns ALL records without a WHERE clause and thus brings back a full table. Use with caution ;) 
		Using scSelect As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return LoadFromCommandList(scSelect)
		End Using

	End Function

		''' <summary>
		''' The ID travels as a typed Int parameter rather than text in the WHERE string. Returns
		''' Nothing when no row has that ID.
		''' </summary>
		Public Shared Function LoadByID(ByVal intfldProductTypeID As Integer, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsProductType
			Using scSelect As SqlCommand = CreateSelect(New String() {"[fldProductTypeID] = @fldProductTypeID"}, New SqlParameter() {CreateParam("@fldProductTypeID", SqlDbType.Int, intfldProductTypeID)}, Nothing, scConnection, stTransaction)
				Return LoadFromCommand(scSelect)
				
			End Using
		End Function


		''' <summary>
		''' Inserts a new record and reads the generated ID from CreateInsert's one-row result.
		''' Updates an existing record only if it is dirty, so an unchanged loaded record causes no
		''' database call. Flags are reset only after the command completes without throwing, so a
		''' failed save leaves the record new or dirty for a retry.
		''' </summary>
		Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)

		If m_blnIsNew Then
			
			Using scInsert As SqlCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(scInsert)
				Using drReader As SqlDataReader = scInsert.ExecuteReader()

					'-------------------------------------------------------
					' Set Identity property if table has an identity key:
					'-------------------------------------------------------
					Try
						If drReader.Read() Then 
							' Assigning through the property raises PropertyChanged for the ID
							' without setting the dirty flag.
							fldProductTypeID = CType(drReader(0), Integer)
						End If
					Finally
						drReader.Close()
					End Try

				End Using
				'-------------------------------------------------------
				' Set change tracking members:
				'-------------------------------------------------------
				m_blnIsNew = False
				m_blnIsDirty = False
				
			End Using
			
		Else
			
			If m_blnIsDirty Then
				
				Using scUpdate As SqlCommand = CreateUpdate(scConnection, stTransaction)
					SetParamsUpdate(scUpdate)
					scUpdate.ExecuteNonQuery()
					'-------------------------------------------------------
					' Set change tracking members:
					'-------------------------------------------------------
					m_blnIsNew = False
					m_blnIsDirty = False
					
				End Using
			End If
		End If
	End Sub

	''' <summary>
	''' A record that was never saved is skipped because no row exists for it. Otherwise one DELETE
	''' by key runs, and it affects zero rows if the key is gone.
	''' </summary>
	Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)

		If Not m_blnIsNew Then
			
			Using scDelete As SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scDelete)
				scDelete.ExecuteNonQuery()				
			End Using
		End If
	End Sub

	''' <summary>
	''' Uploads only new or dirty records and runs the MERGE with deletion off, so table rows
	''' missing from the list stay. Example: 10 records with 2 new and 3 edited upload 5 rows and
	''' return Inserted 2, Updated 3, Total 5, provided the edited IDs still exist.
	''' </summary>
	Public Shared Function Save(ByVal lstRecords As System.Collections.Generic.List(Of DbPcsProductType), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
		Dim ltChanges As New LinkedList(Of DbPcsProductType)

		For Each drItem As DbPcsProductType In lstRecords
			If drItem.m_blnIsNew OrElse drItem.m_blnIsDirty Then
				ltChanges.AddLast(drItem)
			End If
		Next

		Return BulkMerge(ltChanges.ToArray(), True, True, False, scConnection, stTransaction)
	End Function

    	''' <summary>
    	''' Unchanged records are uploaded too, with flag 0. They match their rows, which keeps
    	''' those rows from the delete branch, but they are not updated. An empty list therefore
    	''' leaves every table row unmatched by source, and all rows are deleted.
    	''' </summary>
    	Public Shared Function Sync(ByVal lstRecords As System.Collections.Generic.List(Of DbPcsProductType), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
		'-------------------------------------------------------------------------
        	' Performs Insert/Update/Delete (upsert) on records in the list based on 
		' presence of the associated record in the database as well as the state 
		' of their change tracking flag (m_blnIsDirty). Note that this will 
		' delete records in the datagbase that do not have an associated unique
		' record in the list. Be sure to use the appropriate flag when saving to
		' ensure that you don't inadvertently update your database.
        	'-------------------------------------------------------------------------
        	Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
        
    	End Function

	Public Shared Function Delete(ByVal lstRecords As System.Collections.Generic.List(Of DbPcsProductType), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
		'-------------------------------------------------------------------------
		' Deletes all records in the list from the database based on
		' presence of primary key (DbPcsProductType.fldProductTypeID) value in
		' the list.
		'
		' Returns number of records deleted.
		'-------------------------------------------------------------------------
		
		Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
		
	End Function

#End Region

#Region " Async Interface "

	''' <summary>
	''' Same query as GetCount; CInt converts the boxed scalar once the awaited result arrives.
	''' </summary>
	Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
		Using scCount As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
			Return CInt(Await LoadFromScalarAsync(scCount))
		End Using
	End Function

	Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsProductType))
		Using scSelect As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
			Return Await LoadFromCommandListAsync(scSelect)
		End Using
	End Function

	Public Shared Async Function LoadByIDAsync(ByVal intfldProductTypeID As Integer, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsProductType)
		Using scSelect As SqlCommand = CreateSelect(New String() {"[fldProductTypeID] = @fldProductTypeID"}, New SqlParameter() {CreateParam("@fldProductTypeID", SqlDbType.Int, intfldProductTypeID)}, Nothing, scConnection, stTransaction)
			Return Await LoadFromCommandAsync(scSelect)
		End Using
	End Function

	''' <summary>
	''' Follows Save step for step. The flags change only after the awaited command completes, so a
	''' faulted task leaves the record new or dirty.
	''' </summary>
	Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task

		If m_blnIsNew Then

			Using scInsert As SqlCommand = CreateInsert(scConnection, stTransaction)
				SetParamsInsert(scInsert)
				Using drReader As SqlDataReader = Await scInsert.ExecuteReaderAsync()
					Try
						If Await drReader.ReadAsync() Then
							fldProductTypeID = CType(drReader(0), Integer)
						End If
					Finally
						drReader.Close()
					End Try
				End Using
				m_blnIsNew = False
				m_blnIsDirty = False
			End Using

		Else

			If m_blnIsDirty Then
				Using scUpdate As SqlCommand = CreateUpdate(scConnection, stTransaction)
					SetParamsUpdate(scUpdate)
					Await scUpdate.ExecuteNonQueryAsync()
					m_blnIsNew = False
					m_blnIsDirty = False
				End Using
			End If
		End If
	End Function

	Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task

		If Not m_blnIsNew Then
			Using scDelete As SqlCommand = CreateDelete(scConnection, stTransaction)
				SetParamsDelete(scDelete)
				Await scDelete.ExecuteNonQueryAsync()
			End Using
		End If
	End Function

	''' <summary>
	''' Uses the same new-or-dirty filter as the blocking Save(list). Only the filtered records have
	''' their flags cleared once the merge succeeds.
	''' </summary>
	Public Shared Async Function SaveAsync(ByVal lstRecords As System.Collections.Generic.List(Of DbPcsProductType), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
		Dim ltChanges As New LinkedList(Of DbPcsProductType)

		For Each drItem As DbPcsProductType In lstRecords
			If drItem.m_blnIsNew OrElse drItem.m_blnIsDirty Then
				ltChanges.AddLast(drItem)
			End If
		Next

		Return Await BulkMergeAsync(ltChanges.ToArray(), True, True, False, scConnection, stTransaction)
	End Function

	Public Shared Async Function SyncAsync(ByVal lstRecords As System.Collections.Generic.List(Of DbPcsProductType), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
		Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
	End Function

	Public Shared Async Function DeleteAsync(ByVal lstRecords As System.Collections.Generic.List(Of DbPcsProductType), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
		Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
	End Function

#End Region

#Region " Helper Methods "

	''' <summary>
	''' Resolves each column's ordinal once per reader, so many rows can then be built by name.
	''' Names are compared in lower case. With strFieldPrefix pt_ the ID lookup searches for
	''' pt_fldproducttypeid. A missing column gives -1 from IndexOf, and with duplicate names the
	''' first one wins.
	''' </summary>
	Public NotInheritable Class Ordinals

		Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)

			Dim lstFields As New Generic.List(Of String)
			Dim intFieldIndex As Integer

			For intFieldIndex = 0 To drReader.FieldCount - 1
				lstFields.Add(drReader.GetName(intFieldIndex).ToLower)
			Next

			FieldfldProductTypeID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) + "fldProductTypeID").ToLower)
			FieldfldProductTypeDescription = lstFields.IndexOf((If(strFieldPrefix, String.Empty) + "fldProductTypeDescription").ToLower)
			FieldfldProductTypeActive = lstFields.IndexOf((If(strFieldPrefix, String.Empty) + "fldProductTypeActive").ToLower)
			FieldfldProductTypeOrder = lstFields.IndexOf((If(strFieldPrefix, String.Empty) + "fldProductTypeOrder").ToLower)
			FieldfldProductTypeIsSubOp = lstFields.IndexOf((If(strFieldPrefix, String.Empty) + "fldProductTypeIsSubOp").ToLower)
			FieldProductExoGroupID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) + "ProductExoGroupID").ToLower)
			FieldfldProductTypeIsRemoveFromBatch = lstFields.IndexOf((If(strFieldPrefix, String.Empty) + "fldProductTypeIsRemoveFromBatch").ToLower)

		End Sub

		Public FieldfldProductTypeID As Integer
		Public FieldfldProductTypeDescription As Integer
		Public FieldfldProductTypeActive As Integer
		Public FieldfldProductTypeOrder As Integer
		Public FieldfldProductTypeIsSubOp As Integer
		Public FieldProductExoGroupID As Integer
		Public FieldfldProductTypeIsRemoveFromBatch As Integer

	End Class

	''' <summary>
	''' Counts from one MERGE. The constructor fixes Total as the sum, so 2 inserts, 3 updates and 1
	''' delete give Total 6. A default-initialised value has all four fields at 0.
	''' </summary>
	Public Structure Changes
		Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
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
	''' The steps must run in order: the temp table must exist before the upload, and the upload
	''' must finish before the MERGE reads it. Any exception is held so the Finally block can decide
	''' on the drop, then thrown again. Record flags are cleared only when nothing failed.
	''' </summary>
	Protected Shared Function BulkMerge(ByVal atRecords As DbPcsProductType(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
		Dim chChanges As Changes
		Dim exError As Exception = Nothing

		CreateMergeSourceTempTable(scConnection, stTransaction)

		Try
			UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

			Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				chChanges = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
			End Using
		Catch ex As Exception
			exError = ex
		Finally
			' The drop runs on success, or whenever no caller transaction was given. After a
			' failure inside a transaction it is skipped, and #Source stays on the connection
			' until that transaction rolls back or the session ends. Until then no other bulk call
			' on that connection can create #Source.
			If exError Is Nothing OrElse stTransaction Is Nothing Then
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try

		If exError IsNot Nothing Then
			Throw exError
		End If

		' Every uploaded record is marked saved, including those the MERGE matched but did not
		' change.
		For Each drItem As DbPcsProductType In atRecords
			drItem.m_blnIsNew = False
			drItem.m_blnIsDirty = False
		Next

		Return chChanges
	End Function

	''' <summary>
	''' Uploads only the keys into a one-column #Source and deletes each ProductType row whose ID
	''' joins to one. The result is the affected-row count, so a duplicate ID in the list counts
	''' once and an ID not in the table counts zero. The records' flags are not changed.
	''' </summary>
	Protected Shared Function BulkDelete(ByVal atRecords As DbPcsProductType(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Integer
		Dim intDeleted As Integer
		Dim drRow As DataRow
		Dim exError As Exception = Nothing

		CreateDeleteSourceTempTable(scConnection, stTransaction)

		Try
			Using dtDelete As DataTable = CreateBulkDeleteTable()
				For Each drItem As DbPcsProductType In atRecords
					drRow = dtDelete.NewRow()
					drItem.SetRowDelete(drRow)
					dtDelete.Rows.Add(drRow)
				Next

				' The bulk copy uses the same connection and transaction as the temp table,
				' because a #Source table is visible only to the session that created it.
				Using sbcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
					sbcCopy.DestinationTableName = "#Source"
					For Each dcColumn As DataColumn In dtDelete.Columns
						sbcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
					Next
					sbcCopy.WriteToServer(dtDelete)
				End Using
			End Using

			Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
				intDeleted = scDelete.ExecuteNonQuery()
			End Using
		Catch ex As Exception
			exError = ex
		Finally
			If exError Is Nothing OrElse stTransaction Is Nothing Then
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try

		If exError IsNot Nothing Then
			Throw exError
		End If

		Return intDeleted
	End Function

	Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsProductType(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
		Dim intInserted As Integer
		Dim intUpdated As Integer
		Dim intDeleted As Integer

		Using drReader As SqlDataReader = scMerge.ExecuteReader()
			Try
				While drReader.Read()
					' A deleted row has no source row, so its index is NULL and nothing is written
					' back. An updated row writes back its existing ID, which raises no event
					' because the value is unchanged.
					If Not drReader.IsDBNull(2) Then
						atRecords(CInt(drReader(2))).fldProductTypeID = CInt(drReader(0))
					End If

					' $action yields INSERT, UPDATE or DELETE. Lowercasing makes the match
					' case-independent, and any other text is not counted.
					Select Case CStr(drReader(1)).ToLowerInvariant()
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
	''' Builds one in-memory table from all records through SetRowMerge and sends it in a single
	''' bulk copy. Mapping by column name lets #Source keep its extra __RecordIndex__ column. An
	''' empty array uploads an empty table.
	''' </summary>
	Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords As DbPcsProductType(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		Dim drRow As DataRow

		Using dtMerge As DataTable = CreateBulkMergeTable()
			For Each drItem As DbPcsProductType In atRecords
				drRow = dtMerge.NewRow()
				drItem.SetRowMerge(drRow)
				dtMerge.Rows.Add(drRow)
			Next

			Using sbcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
				sbcCopy.DestinationTableName = "#Source"
				For Each dcColumn As DataColumn In dtMerge.Columns
					sbcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
				Next
				sbcCopy.WriteToServer(dtMerge)
			End Using
		End Using
	End Sub

	Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		' Creates the session-scoped #Source with one nullable column per table field, an identity
		' __RecordIndex__ starting at 0 and a NOT NULL modified flag. The names must match
		' CreateBulkMergeTable for the by-name mapping.
		Dim strStatement As String = "CREATE TABLE [#Source] ([fldProductTypeID] INT, [fldProductTypeDescription] VARCHAR(MAX), [fldProductTypeActive] BIT, [fldProductTypeOrder] INT, [fldProductTypeIsSubOp] BIT, [ProductExoGroupID] INT, [fldProductTypeIsRemoveFromBatch] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

		Using scCommand As New SqlCommand(strStatement, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub

	Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		' A key-only variant for BulkDelete. It uses the same #Source name, so it and the merge
		' table cannot exist together on one connection.
		Dim strStatement As String = "CREATE TABLE [#Source] ([fldProductTypeID] INT)"

		Using scCommand As New SqlCommand(strStatement, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub

	Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		' Both bulk paths rely on this drop to free the #Source name for the next bulk call on the
		' same connection.
		Dim strStatement As String = "DROP TABLE [#Source]"

		Using scCommand As New SqlCommand(strStatement, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			scCommand.ExecuteNonQuery()
		End Using
	End Sub

	''' <summary>
	''' SetRowMerge writes by index, so column order matters; the bulk-copy mapping matches by name,
	''' so names matter.
	''' </summary>
	Protected Shared Function CreateBulkMergeTable() As DataTable
		Dim dtTable As New DataTable("ProductType")

		dtTable.Columns.Add("fldProductTypeID", GetType(Integer))
		dtTable.Columns.Add("fldProductTypeDescription", GetType(String))
		dtTable.Columns.Add("fldProductTypeActive", GetType(Boolean))
		dtTable.Columns.Add("fldProductTypeOrder", GetType(Integer))
		dtTable.Columns.Add("fldProductTypeIsSubOp", GetType(Boolean))
		dtTable.Columns.Add("ProductExoGroupID", GetType(Integer))
		dtTable.Columns.Add("fldProductTypeIsRemoveFromBatch", GetType(Boolean))
		dtTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))

		Return dtTable
	End Function

	Protected Shared Function CreateBulkDeleteTable() As DataTable
		Dim dtTable As New DataTable("ProductType")

		dtTable.Columns.Add("fldProductTypeID", GetType(Integer))

		Return dtTable
	End Function

	Protected Shared Function LoadFromScalar(ByVal scCommand As SqlCommand) As Object
		Return scCommand.ExecuteScalar()
	End Function

	''' <summary>
	''' Builds a record from the first row only, through the positional constructor; any further
	''' rows are ignored. Returns Nothing when the result set is empty.
	''' </summary>
	Protected Shared Function LoadFromCommand(ByVal scCommand As SqlCommand) As DbPcsProductType
		Dim dbRecord As DbPcsProductType = Nothing

		Using drReader As SqlDataReader = scCommand.ExecuteReader()
			Try
				If drReader.Read() Then
					dbRecord = New DbPcsProductType(drReader)
				End If
			Finally
				drReader.Close()
			End Try
		End Using

		Return dbRecord
	End Function

	''' <summary>
	''' Returns an empty list, not Nothing, when no rows match.
	''' </summary>
	Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlCommand) As List(Of DbPcsProductType)
		Dim lstRecords As New List(Of DbPcsProductType)

		Using drReader As SqlDataReader = scCommand.ExecuteReader()
			Try
				While drReader.Read()
					lstRecords.Add(New DbPcsProductType(drReader))
				End While
			Finally
				drReader.Close()
			End Try
		End Using

		Return lstRecords
	End Function

	Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlParameter
		Return New SqlParameter(strName, sdtType) With {.Value = objValue}
	End Function

	Protected Shared Function CreateCount(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		Dim strStatement As String = "SELECT COUNT(*)" + vbCrLf + "FROM [ProductType]"

		If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
			strStatement = strStatement + vbCrLf + "WHERE (" + String.Join(")" + vbCrLf + "AND (", astrWhere) + ")"
		End If

		Dim scCommand As New SqlCommand(strStatement, scConnection, stTransaction)
		scCommand.CommandTimeout = SQLTIMEOUT

		If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
			scCommand.Parameters.AddRange(aspParams)
		End If

		Return scCommand
	End Function

	Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
	End Function

	''' <summary>
	''' A negative limit leaves out TOP; intLimit 5 gives SELECT TOP (5). Each where fragment is
	''' wrapped in parentheses and joined with AND, and sort fragments are joined with commas after
	''' ORDER BY. The select list keeps the order the positional constructor expects.
	''' </summary>
	Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal intLimit As Integer, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		Dim strStatement As String

		If intLimit < 0 Then
			strStatement = "SELECT "
		Else
			strStatement = "SELECT TOP (" + CStr(intLimit) + ") "
		End If

		strStatement += "[fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID], [fldProductTypeIsRemoveFromBatch]" + vbCrLf + "FROM [ProductType]"

		If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
			strStatement = strStatement + vbCrLf + "WHERE (" + String.Join(")" + vbCrLf + "AND (", astrWhere) + ")"
		End If

		If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
			strStatement = strStatement + vbCrLf + "ORDER BY " + String.Join(", ", astrSort)
		End If

		Dim scCommand As New SqlCommand(strStatement, scConnection, stTransaction)
		scCommand.CommandTimeout = SQLTIMEOUT

		If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then
			scCommand.Parameters.AddRange(aspParams)
		End If

		Return scCommand
	End Function

	Protected Shared Function CreateInsert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		' The INSERT writes the generated key into a table variable, and the closing SELECT
		' returns it as a one-row result for Save to read. Parameters are added in the order
		' SetParamsInsert fills them by index.
		Dim strStatement As String = "DECLARE @Output TABLE([fldProductTypeID] INT);" + vbCrLf +
									 "INSERT INTO [ProductType] ([fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID], [fldProductTypeIsRemoveFromBatch])" + vbCrLf +
									 "OUTPUT INSERTED.[fldProductTypeID] INTO @Output" + vbCrLf +
									 "VALUES (@fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp, @ProductExoGroupID, @fldProductTypeIsRemoveFromBatch);" + vbCrLf +
									 "SELECT * FROM @Output"

		Dim scCommand As New SqlCommand(strStatement, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
		scCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar)
		scCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit)
		scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int)
		scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit)
		scCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int)
		scCommand.Parameters.Add("@fldProductTypeIsRemoveFromBatch", SqlDbType.Bit)

		Return scCommand
	End Function

	Protected Shared Function CreateUpdate(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		' The key parameter is added first so SetParamsUpdate can set it at index 0. Every non-key
		' column is overwritten, whether or not it changed.
		Dim strStatement As String = "UPDATE [ProductType]" + vbCrLf +
									 "SET [fldProductTypeDescription] = @fldProductTypeDescription, [fldProductTypeActive] = @fldProductTypeActive, [fldProductTypeOrder] = @fldProductTypeOrder, [fldProductTypeIsSubOp] = @fldProductTypeIsSubOp, [ProductExoGroupID] = @ProductExoGroupID, [fldProductTypeIsRemoveFromBatch] = @fldProductTypeIsRemoveFromBatch" + vbCrLf +
									 "WHERE ([fldProductTypeID] = @fldProductTypeID)"

		Dim scCommand As New SqlCommand(strStatement, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
		scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int)
		scCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar)
		scCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit)
		scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int)
		scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit)
		scCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int)
		scCommand.Parameters.Add("@fldProductTypeIsRemoveFromBatch", SqlDbType.Bit)

		Return scCommand
	End Function

	Protected Shared Function CreateDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		Dim strStatement As String = "DELETE FROM [ProductType]" + vbCrLf +
									 "WHERE [fldProductTypeID] = @fldProductTypeID"

		Dim scCommand As New SqlCommand(strStatement, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
		scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int)

		Return scCommand
	End Function

	Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		' A source row matches a table row when both IDs are equal, or when both are NULL. Each
		' flag adds one clause. blnInsert inserts unmatched source rows and lets the table assign
		' the ID. blnDelete removes table rows absent from #Source. blnUpdate overwrites matched
		' rows whose modified flag is 1. ProcessMerge reads the OUTPUT row that each action
		' produces.
		Dim strStatement As String = "DECLARE @Output TABLE([fldProductTypeID] INT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" + vbCrLf +
									 "MERGE INTO [ProductType] AS d" + vbCrLf +
									 "USING [#Source] AS s" + vbCrLf +
									 "ON (((d.[fldProductTypeID] IS NOT NULL AND s.[fldProductTypeID] IS NOT NULL AND d.[fldProductTypeID] = s.[fldProductTypeID]) OR (d.[fldProductTypeID] IS NULL AND s.[fldProductTypeID] IS NULL)))" + vbCrLf

		' Partition fields narrow the match. A field X appends AND (d.[X] = s.[X]) to the ON
		' condition. The bulk methods here pass Nothing.
		If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
			strStatement = strStatement + "AND (" + String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." + EscapeSqlName(strField) + " = s." + EscapeSqlName(strField)).ToArray()) + ")" + vbCrLf
		End If

		If blnInsert Then
			strStatement += "WHEN NOT MATCHED BY TARGET" + vbCrLf
			strStatement += "    THEN INSERT ([fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID], [fldProductTypeIsRemoveFromBatch])" + vbCrLf
			strStatement += "    VALUES (s.[fldProductTypeDescription], s.[fldProductTypeActive], s.[fldProductTypeOrder], s.[fldProductTypeIsSubOp], s.[ProductExoGroupID], s.[fldProductTypeIsRemoveFromBatch])" + vbCrLf
		End If

		If blnDelete Then
			If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
				' With partitions, deletion is limited to table rows whose field equals a
				' parameter named @ plus the field name. The caller must add those parameters to
				' the returned command.
				strStatement = strStatement + "WHEN NOT MATCHED BY SOURCE AND (" + String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." + EscapeSqlName(strField) + " = @" + strField).ToArray()) + ")" + vbCrLf
			Else
				strStatement += "WHEN NOT MATCHED BY SOURCE" + vbCrLf
			End If
			strStatement += "    THEN DELETE" + vbCrLf
		End If

		If blnUpdate Then
			' EscapeSqlName gives an unqualified [__MODIFIED__]. Only #Source has that column, so
			' it resolves to the source row's flag.
			strStatement = strStatement + "WHEN MATCHED AND " + EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) + " = 1" + vbCrLf
			strStatement += "    THEN UPDATE SET d.[fldProductTypeDescription] = s.[fldProductTypeDescription], d.[fldProductTypeActive] = s.[fldProductTypeActive], d.[fldProductTypeOrder] = s.[fldProductTypeOrder], d.[fldProductTypeIsSubOp] = s.[fldProductTypeIsSubOp], d.[ProductExoGroupID] = s.[ProductExoGroupID], d.[fldProductTypeIsRemoveFromBatch] = s.[fldProductTypeIsRemoveFromBatch]" + vbCrLf
		End If

		strStatement += "OUTPUT INSERTED.[fldProductTypeID], $action, s.[__RecordIndex__] INTO @Output;" + vbCrLf
		strStatement += "SELECT * FROM @Output"

		Return New SqlCommand(strStatement, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
	End Function

	Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
		Dim strStatement As String = "DELETE d" + vbCrLf +
									 "FROM [ProductType] d" + vbCrLf +
									 "INNER JOIN [#Source] s ON (((d.[fldProductTypeID] IS NOT NULL AND s.[fldProductTypeID] IS NOT NULL AND d.[fldProductTypeID] = s.[fldProductTypeID]) OR (d.[fldProductTypeID] IS NULL AND s.[fldProductTypeID] IS NULL)))"

		Return New SqlCommand(strStatement, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
	End Function

    	Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        ' Wraps the name in brackets and doubles each closing bracket, so a]b becomes [a]]b].
        Return "[" + strName.Replace("]", "]]") + "]"
    	End Function

#End Region

#Region " Async Helper Methods "

	''' <summary>
	''' Same steps, order and error handling as BulkMerge, with the create, upload and merge
	''' awaited. The final drop runs synchronously inside Finally.
	''' </summary>
	Protected Shared Async Function BulkMergeAsync(ByVal atRecords As DbPcsProductType(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
		Dim chChanges As Changes
		Dim exError As Exception = Nothing

		Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

		Try
			Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

			Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
				chChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
			End Using
		Catch ex As Exception
			exError = ex
		Finally
			If exError Is Nothing OrElse stTransaction Is Nothing Then
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try

		If exError IsNot Nothing Then
			Throw exError
		End If

		For Each drItem As DbPcsProductType In atRecords
			drItem.m_blnIsNew = False
			drItem.m_blnIsDirty = False
		Next

		Return chChanges
	End Function

	''' <summary>
	''' Async form of BulkDelete, following the same drop rule and returning the same affected-row
	''' count.
	''' </summary>
	Protected Shared Async Function BulkDeleteAsync(ByVal atRecords As DbPcsProductType(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Integer)
		Dim intDeleted As Integer
		Dim drRow As DataRow
		Dim exError As Exception = Nothing

		Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

		Try
			Using dtDelete As DataTable = CreateBulkDeleteTable()
				For Each drItem As DbPcsProductType In atRecords
					drRow = dtDelete.NewRow()
					drItem.SetRowDelete(drRow)
					dtDelete.Rows.Add(drRow)
				Next

				Using sbcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
					sbcCopy.DestinationTableName = "#Source"
					For Each dcColumn As DataColumn In dtDelete.Columns
						sbcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
					Next
					Await sbcCopy.WriteToServerAsync(dtDelete)
				End Using
			End Using

			Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
				intDeleted = Await scDelete.ExecuteNonQueryAsync()
			End Using
		Catch ex As Exception
			exError = ex
		Finally
			If exError Is Nothing OrElse stTransaction Is Nothing Then
				DropSourceTempTable(scConnection, stTransaction)
			End If
		End Try

		If exError IsNot Nothing Then
			Throw exError
		End If

		Return intDeleted
	End Function

	Protected Shared Async Function ProcessMergeAsync(ByVal atRecords As DbPcsProductType(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
		Dim intInserted As Integer
		Dim intUpdated As Integer
		Dim intDeleted As Integer

		Using drReader As SqlDataReader = Await scMerge.ExecuteReaderAsync()
			Try
				While Await drReader.ReadAsync()
					If Not drReader.IsDBNull(2) Then
						atRecords(CInt(drReader(2))).fldProductTypeID = CInt(drReader(0))
					End If

					Select Case CStr(drReader(1)).ToLowerInvariant()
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

	Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords As DbPcsProductType(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
		Using dtMerge As DataTable = CreateBulkMergeTable()
			Dim drRow As DataRow

			For Each drItem As DbPcsProductType In atRecords
				drRow = dtMerge.NewRow()
				drItem.SetRowMerge(drRow)
				dtMerge.Rows.Add(drRow)
			Next

			Using sbcCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
				sbcCopy.DestinationTableName = "#Source"
				For Each dcColumn As DataColumn In dtMerge.Columns
					sbcCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
				Next
				Await sbcCopy.WriteToServerAsync(dtMerge)
			End Using
		End Using
	End Function

	Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
		Dim strStatement As String = "CREATE TABLE [#Source] ([fldProductTypeID] INT, [fldProductTypeDescription] VARCHAR(MAX), [fldProductTypeActive] BIT, [fldProductTypeOrder] INT, [fldProductTypeIsSubOp] BIT, [ProductExoGroupID] INT, [fldProductTypeIsRemoveFromBatch] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

		Using scCommand As New SqlCommand(strStatement, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using
	End Function

	Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
		Dim strStatement As String = "CREATE TABLE [#Source] ([fldProductTypeID] INT)"

		Using scCommand As New SqlCommand(strStatement, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using
	End Function

	Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
		Dim strStatement As String = "DROP TABLE [#Source]"

		Using scCommand As New SqlCommand(strStatement, scConnection, stTransaction)
			scCommand.CommandTimeout = SQLTIMEOUT
			Await scCommand.ExecuteNonQueryAsync()
		End Using
	End Function

	Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlCommand) As Task(Of Object)
		Return Await scCommand.ExecuteScalarAsync()
	End Function

	Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlCommand) As Task(Of DbPcsProductType)
		Dim dbRecord As DbPcsProductType = Nothing

		Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
			Try
				If Await drReader.ReadAsync() Then
					dbRecord = New DbPcsProductType(drReader)
				End If
			Finally
				drReader.Close()
			End Try
		End Using

		Return dbRecord
	End Function

	Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlCommand) As Task(Of List(Of DbPcsProductType))
		Dim lstRecords As New List(Of DbPcsProductType)

		Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
			Try
				While Await drReader.ReadAsync()
					lstRecords.Add(New DbPcsProductType(drReader))
				End While
			Finally
				drReader.Close()
			End Try
		End Using

		Return lstRecords
	End Function

#End Region

End Class
