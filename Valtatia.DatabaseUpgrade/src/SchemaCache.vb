' Reads a snapshot of the database's user tables, columns, nonclustered indexes, foreign keys and
' primary keys so later code can consult it without further queries. The constructor runs the
' loaders in turn on the caller's connection and transaction, so the snapshot reflects schema
' changes already made in that transaction. Every lookup is keyed by the lowercased table name, so
' callers must lowercase the name they look up. A table with no entries yields an empty sequence
' rather than an error.
Imports System.Data.SqlClient

Friend Class SchemaCache
	Public ReadOnly TableNames As List(Of String)
	Public ReadOnly ColumnsByTableLower As Lookup(Of String, Column)
	Public ReadOnly IndexesByTableLower As Lookup(Of String, modDatabase.IndexDesc)
	Public ReadOnly ForeignKeysByTableLower As Lookup(Of String, ForeignKey)
	Public ReadOnly PrimaryKeyByTableLower As Lookup(Of String, PKConstraint)

	''' <summary>
	''' The connection must be open. If a local transaction is active on it, that same transaction
	''' must be passed, or the commands refuse to execute.
	''' </summary>
	Public Sub New(scConnection As SqlConnection, stTransaction As SqlTransaction)
		TableNames = GetListOfTables(scConnection, stTransaction)
		ColumnsByTableLower = Column.LoadAllForDatabase(scConnection, stTransaction)
		IndexesByTableLower = GetIndexes(scConnection, stTransaction)
		ForeignKeysByTableLower = ForeignKey.LoadAllForDatabase(scConnection, stTransaction)
		PrimaryKeyByTableLower = PKConstraint.LoadAllForDatabase(scConnection, stTransaction)
	End Sub

	''' <summary>
	''' One primary key, with its column names in key order.
	''' </summary>
	Public Class PKConstraint
		Public ReadOnly Property TableName As String
		Public ReadOnly Property Name As String
		Public ReadOnly Property Columns As List(Of String)

		Public Sub New(strTableName As String, strName As String)
			_Columns = New List(Of String)
			_TableName = strTableName
			_Name = strName
		End Sub

		''' <summary>
		''' Only tables in the dbo schema are read.
		''' </summary>
		Public Shared Function LoadAllForDatabase(scConnection As SqlConnection, stTransaction As SqlTransaction) As Lookup(Of String, PKConstraint)
			Dim objList As New List(Of PKConstraint)
			Dim strSQL As String = "SELECT tc.[TABLE_NAME], tc.[CONSTRAINT_NAME], ccu.[COLUMN_NAME]" & vbNewLine _
					& "FROM information_schema.table_constraints tc" & vbNewLine _
					& "INNER JOIN information_schema.key_column_usage ccu ON ccu.[CONSTRAINT_NAME] = tc.[CONSTRAINT_NAME] AND ccu.[TABLE_NAME] = tc.[TABLE_NAME] AND ccu.[TABLE_SCHEMA] = tc.[TABLE_SCHEMA]" & vbNewLine _
					& "WHERE tc.[CONSTRAINT_TYPE] = 'PRIMARY KEY' AND tc.[TABLE_SCHEMA] = 'dbo'" & vbNewLine _
					& "ORDER BY tc.[TABLE_NAME], ccu.[ORDINAL_POSITION]"
			Dim obj As PKConstraint = Nothing
			Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				scCommand.CommandTimeout = BUILD_COMMAND_TIMEOUT
				Using drReader As SqlDataReader = scCommand.ExecuteReader()
					Do While drReader.Read()
						' Rows arrive sorted by table and then by key position, so consecutive
						' rows with the same table name belong to one key, and a new object starts
						' only when the name changes. For example, rows (Orders, PK_Orders, Id)
						' and (Orders, PK_Orders, Line) give one entry with columns Id, Line.
						If obj Is Nothing OrElse obj.TableName <> drReader(0) Then
							obj = New PKConstraint(drReader(0), drReader(1))
							objList.Add(obj)
						End If
						obj.Columns.Add(drReader(2))
					Loop
					drReader.Close()
				End Using
			End Using

			Return objList.ToLookup(Function(x) x.TableName.ToLower())
		End Function
	End Class

	''' <summary>
	''' One column of one index, identified by object id and index id.
	''' </summary>
	Public Class IdxCol
		Public ReadOnly Property TableID As Long
		Public ReadOnly Property IndexID As Long
		Public ReadOnly Property Name As String

		Private Sub New(drReader As SqlDataReader)
			_TableID = drReader(0)
			_IndexID = drReader(1)
			_Name = drReader(2)
		End Sub

		''' <summary>
		''' Returns one row per index column across every object, sorted only by key position.
		''' Columns of different indexes are therefore interleaved, and callers must group them by
		''' TableID and IndexID themselves.
		''' </summary>
		Public Shared Function Load(scConnection As SqlConnection, stTransaction As SqlTransaction) As List(Of IdxCol)
			Dim objList As New List(Of IdxCol)
			Dim strSQL As String = "SELECT c.[object_id], ic.[index_id], c.[name]" & vbNewLine _
					& "FROM sys.columns c" & vbNewLine _
					& "INNER JOIN sys.index_columns ic ON ic.[object_id] = c.[object_id] AND ic.[column_id] = c.[column_id]" & vbNewLine _
					& "ORDER BY ic.[key_ordinal]"
			Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
				Using drReader As SqlDataReader = scCommand.ExecuteReader()
					Do While drReader.Read()
						objList.Add(New IdxCol(drReader))
					Loop
					drReader.Close()
				End Using
			End Using

			Return objList
		End Function
	End Class

	''' <summary>
	''' Names of user tables (xtype 'U'), sorted, without their schema.
	''' </summary>
	Private Shared Function GetListOfTables(scConnection As SqlConnection, stTransaction As SqlTransaction) As List(Of String)
		Dim objList As New List(Of String)
		Dim strSQL As String = "SELECT [name] FROM [sysobjects] WHERE [xtype]='U' ORDER BY [name]"
		Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
			scCommand.CommandTimeout = BUILD_COMMAND_TIMEOUT
			Using drReader As SqlDataReader = scCommand.ExecuteReader()
				Do While drReader.Read()
					objList.Add(drReader(0))
				Loop
				drReader.Close()
			End Using
		End Using

		Return objList
	End Function

	''' <summary>
	''' Builds the index descriptions in two passes: first the index headers, then their key columns
	''' attached to the matching header.
	''' </summary>
	Private Shared Function GetIndexes(scConnection As SqlConnection, stTransaction As SqlTransaction) As Lookup(Of String, modDatabase.IndexDesc)
		Dim objList As New List(Of modDatabase.IndexDesc)

		' Keeps only nonclustered (type 2) indexes on user tables that are not primary keys. An
		' index_id of 0 is a heap, not an index.
		Dim strSQL As String = "SELECT t.[name], t.[object_id], i.[index_id], i.[name], i.is_unique" & _
			vbNewLine & "FROM sys.objects t" & _
			vbNewLine & "INNER JOIN sys.indexes i ON i.[object_id] = t.[object_id]" & _
			vbNewLine & "WHERE t.[is_ms_shipped] <> 1" & _
			vbNewLine & "AND i.[index_id] > 0" & _
			vbNewLine & "AND i.[is_primary_key] = 0" & _
			vbNewLine & "AND t.[type] = 'U'" & _
			vbNewLine & "AND i.[type] = 2" & _
			vbNewLine & "ORDER BY i.[index_id]"
		Dim objIndexDesc As modDatabase.IndexDesc = Nothing
		Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
			scCommand.CommandTimeout = BUILD_COMMAND_TIMEOUT
			Using drReader As SqlDataReader = scCommand.ExecuteReader()
				Do While drReader.Read()
					objList.Add(New modDatabase.IndexDesc() With {
						.TableName = drReader(0),
						.TableID = drReader(1),
						.IndexID = drReader(2),
						.Name = drReader(3),
						.IsUnique = drReader(4)
						})
				Loop
				drReader.Close()
			End Using
		End Using

		' Included columns are left out, so Columns holds key columns only, in key order within
		' each index.
		strSQL = "SELECT c.[object_id], ic.[index_id], c.[name]" & _
			vbNewLine & "FROM sys.columns c" & _
			vbNewLine & "INNER JOIN sys.index_columns ic ON ic.[column_id] = c.[column_id] AND ic.[object_id] = c.[object_id]" & _
			vbNewLine & "WHERE ic.[is_included_column] = 0" & _
			vbNewLine & "ORDER BY c.[object_id], ic.[key_ordinal]"
		Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
			scCommand.CommandTimeout = BUILD_COMMAND_TIMEOUT
			Using drReader As SqlDataReader = scCommand.ExecuteReader()
				Do While drReader.Read()
					' The last matched header is reused while consecutive rows share its table and
					' index id; otherwise the list is searched. Rows are sorted by table and key
					' position rather than by index, so indexes of one table alternate. For
					' example, rows (100,2,a), (100,3,c), (100,2,b) switch headers on each row,
					' yet they still give index 2 the columns a, b and index 3 the column c.
					If objIndexDesc Is Nothing OrElse objIndexDesc.TableID <> drReader(0) OrElse objIndexDesc.IndexID <> drReader(1) Then
						objIndexDesc = Nothing
						For Each objIndexDescPart In objList
							If objIndexDescPart.TableID = drReader(0) AndAlso objIndexDescPart.IndexID = drReader(1) Then
								objIndexDesc = objIndexDescPart
								Exit For
							End If
						Next
					End If

					' Columns of indexes filtered out above, such as clustered or primary key
					' indexes, find no header and are dropped.
					If objIndexDesc IsNot Nothing Then
						objIndexDesc.Columns.Add(drReader(2))
					End If
				Loop
				drReader.Close()
			End Using
		End Using

		Return objList.ToLookup(Function(x) x.TableName.ToLower())
	End Function
End Class
