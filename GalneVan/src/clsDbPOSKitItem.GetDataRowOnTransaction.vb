' Reads rows of the POSKitItem table from SQL Server and returns them either as the typed dataset
' clsDsPOSKitItem or as a single typed row clsDrPOSKitItem. Every method takes the same path: open
' a modPerformance.TraceObject, build a SELECT over the same thirteen columns, optionally add a
' WHERE built from the caller's SqlParameter names and an ORDER BY taken verbatim, and run it with
' a five-second timeout through a SqlDataAdapter. The DataSet and GetRecord methods run on a bare
' connection. The GetDataRow family takes a SqlTransaction so the read can run inside a
' transaction the caller already holds. Any failure is passed to the trace object and rethrown
' wrapped in an ApplicationException, except a thread abort, which is rethrown unchanged.
Imports System.Data.SqlClient


Partial Public NotInheritable Class clsDbPOSKitItem
#Region " Data Access "

#Region " GetDataSet "
#Region " GetDataSet(String, SqlConnection, ParamArray SqlParameter())"
	''' 	<summary>
	''' 	Retrieves records from the database and fills a strongly-typed DataSet with SortBy
	''' 	</summary>
	Friend Shared Function GetDataSetSort(
				ByVal strOrderBy As String,
				ByVal scConnection As SqlConnection,
				ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKitItem
		' The trace object encloses the whole Try, so it is disposed on every way out of the
		' method: a normal return, a wrapped error or a thread abort.
		Using objPerformance As New modPerformance.TraceObject()
			' The '@' check below sits inside this Try, so its ApplicationException is caught by
			' the general handler and reaches the caller wrapped in a second ApplicationException
			' carrying the "clsDbPOSKitItem.GetDataSet:" prefix.
			Try
				'Build SQL
				Dim astrWhere As New List(Of String)	' Array for filter expressions
				' The same column list is repeated in every method of this class, so adding or
				' renaming a column means changing each copy.
				Dim strSQL As String = _
						"SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"	' Basic SELECT

				'Apply Filtering
				Dim paramAdd As SqlParameter
				' Each parameter becomes one test keyed by its own name, so a parameter name must
				' be a POSKitItem column name with '@' in front. Only the name goes into the SQL
				' text; the value stays bound. With an empty ParamArray no WHERE is added and
				' every row of the table is returned.
				For Each paramAdd In aspParams
					If paramAdd.ParameterName.StartsWith("@") = False Then	' Parameter name missing leading '@'
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramAdd.ParameterName)
					End If
					' Trim strips '@' from both ends of the name, so '@POSKitID' yields the column
					' [POSKitID] and the clause [POSKitID] = @POSKitID.
					astrWhere.Add("[" & paramAdd.ParameterName.Trim("@"c) & "] = " & paramAdd.ParameterName)	' No code between the square brackets
				Next
				' Clauses are joined with AND, so a row must satisfy every parameter; two
				' parameters give " WHERE [POSKitID] = @POSKitID AND [ProductGrade] =
				' @ProductGrade".
				If astrWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If  ' astrWhere.Count > 0

				'Apply Sorting
				strSQL &= " ORDER BY " & strOrderBy
				' strOrderBy was appended as raw SQL after the WHERE, so it must be a complete
				' ORDER BY list such as "[ProductCode] ASC". An empty string leaves a bare ORDER
				' BY, which the server rejects, and that error comes back wrapped.
				Using scmdSelect As New SqlCommand(strSQL, scConnection)
					' CommandTimeout is in seconds; a query running longer than five fails with a
					' SqlException, which the general handler wraps.
					scmdSelect.CommandTimeout = 5
					' The caller's own SqlParameter objects are attached here. ADO.NET lets a
					' parameter sit in only one collection at a time, so these objects cannot be
					' added to another command while still attached to this one.
					scmdSelect.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmdSelect)
						Dim dsData As New clsDsPOSKitItem()
						' Fill opens the connection itself if it is closed and closes it
						' afterwards, but leaves an already open connection open. Rows land in the
						' dataset table named POSKitItem; no matching rows gives an empty table,
						' not Nothing.
						sdaAdapter.Fill(dsData, "POSKitItem")
						Return dsData
					End Using  ' sdaAdapter
				End Using  ' scmdSelect
			Catch excError As Threading.ThreadAbortException
				' This handler must stay ahead of the general Exception handler, because handlers
				' are tried in order and the general one would otherwise wrap the abort.
				objPerformance.Exception(excError)
				Throw	' Immediately rethrow this special exception
			Catch excError As Exception
				objPerformance.Exception(excError)
				' The original exception is kept as InnerException, so the SqlException and its
				' stack stay reachable by callers.
				Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: Error retrieving data from " & _
						"table ""POSKitItem"": " & excError.Message, excError)
			End Try
		End Using
	End Function  ' GetDataSetSort

	''' <summary>
	''' Works like GetDataSetSort without an ORDER BY, but with pattern matching: a parameter whose
	''' Value is a String is compared with LIKE, and any other value with =. Row order is whatever
	''' the server returns.
	''' </summary>
	Friend Shared Function GetDataSetLike(
				ByVal scConnection As SqlConnection,
				ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKitItem
		Using objPerformance As New modPerformance.TraceObject()
			Try
				'Build SQL
				Dim astrWhere As New List(Of String)	' Array for filter expressions
				Dim strSQL As String = _
						"SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"	' Basic SELECT

				'Apply Filtering
				Dim paramAdd As SqlParameter
				For Each paramAdd In aspParams
					If paramAdd.ParameterName.StartsWith("@") = False Then	' Parameter name missing leading '@'
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramAdd.ParameterName)
					End If
					' The test looks at the runtime type of Value, so Nothing and DBNull.Value are
					' not String and take the = branch. For example, @ProductCode set to "AB%"
					' gives [ProductCode] LIKE @ProductCode, while a Guid in @POSKitID gives
					' [POSKitID] = @POSKitID.
					If TypeOf paramAdd.Value Is String Then
						astrWhere.Add("[" & paramAdd.ParameterName.Trim("@"c) & "] LIKE " & paramAdd.ParameterName)	' No code between the square brackets
					Else
						astrWhere.Add("[" & paramAdd.ParameterName.Trim("@"c) & "] = " & paramAdd.ParameterName)	' No code between the square brackets
					End If
				Next
				If astrWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If  ' astrWhere.Count > 0

				Using scmdSelect As New SqlCommand(strSQL, scConnection)
					scmdSelect.CommandTimeout = 5
					scmdSelect.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmdSelect)
						Dim dsData As New clsDsPOSKitItem()
						sdaAdapter.Fill(dsData, "POSKitItem")
						Return dsData
					End Using  ' sdaAdapter
				End Using  ' scmdSelect
			Catch excError As Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw	' Immediately rethrow this special exception
			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: Error retrieving data from " & _
						"table ""POSKitItem"": " & excError.Message, excError)
			End Try
		End Using
	End Function  ' GetDataSetLike

	''' <summary>
	''' Combines GetDataSetLike's LIKE/= filter with GetDataSetSort's verbatim ORDER BY.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(
				ByVal strOrderBy As String,
				ByVal scConnection As SqlConnection,
				ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKitItem
		Using objPerformance As New modPerformance.TraceObject()
			Try
				'Build SQL
				Dim astrWhere As New List(Of String)	' Array for filter expressions
				Dim strSQL As String = _
						"SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"	' Basic SELECT

				'Apply Filtering
				Dim paramAdd As SqlParameter
				For Each paramAdd In aspParams
					If paramAdd.ParameterName.StartsWith("@") = False Then	' Parameter name missing leading '@'
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramAdd.ParameterName)
					End If
					If TypeOf paramAdd.Value Is String Then
						astrWhere.Add("[" & paramAdd.ParameterName.Trim("@"c) & "] LIKE " & paramAdd.ParameterName)	' No code between the square brackets
					Else
						astrWhere.Add("[" & paramAdd.ParameterName.Trim("@"c) & "] = " & paramAdd.ParameterName)	' No code between the square brackets
					End If
				Next
				If astrWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If  ' astrWhere.Count > 0

				' The sort is appended whether or not a WHERE was built, so with no parameters the
				' whole table comes back in strOrderBy order.
				strSQL &= " ORDER BY " & strOrderBy
				Using scmdSelect As New SqlCommand(strSQL, scConnection)
					scmdSelect.CommandTimeout = 5
					scmdSelect.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmdSelect)
						Dim dsData As New clsDsPOSKitItem()
						sdaAdapter.Fill(dsData, "POSKitItem")
						Return dsData
					End Using  ' sdaAdapter
				End Using  ' scmdSelect
			Catch excError As Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw	' Immediately rethrow this special exception
			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: Error retrieving data from " & _
						"table ""POSKitItem"": " & excError.Message, excError)
			End Try
		End Using
	End Function  ' GetDataSetLikeSort
#End Region

#Region " GetDataSet(String, SqlConnection, Guid)"
	''' 	<summary>
	''' 	Retrieves records from the database and fills a strongly-typed DataSet
	''' 	</summary>
	Friend Shared Function GetDataSet(
				ByVal scConnection As SqlConnection,
				ByVal guidPOSKitItemID As Guid) As clsDsPOSKitItem
		' Looks up rows by POSKitItemID. The Guid is bound directly rather than taken from a
		' ParamArray, so no name check is needed. An ID that matches nothing leaves the POSKitItem
		' table in the returned dataset empty.
		Using objPerformance As New modPerformance.TraceObject()
			Try
				'Build SQL
				Dim strSQL As String = _
						"SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem] WHERE " & _
						"[POSKitItemID] = @POSKitItemID"	' Basic SELECT

				Using scmdSelect As New SqlCommand(strSQL, scConnection)
					scmdSelect.CommandTimeout = 5
					' AddWithValue infers the SQL type from the Guid, so the value is sent as
					' uniqueidentifier.
					scmdSelect.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)
					Using sdaAdapter As New SqlDataAdapter(scmdSelect)
						Dim dsData As New clsDsPOSKitItem()
						sdaAdapter.Fill(dsData, "POSKitItem")
						Return dsData
					End Using  ' sdaAdapter
				End Using  ' scmdSelect
			Catch excError As Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw	' Immediately rethrow this special exception
			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: Error retrieving data from " & _
						"table ""POSKitItem"": " & excError.Message, excError)
			End Try
		End Using
	End Function  ' GetDataSet

	''' 	<summary>
	''' 	Retrieves records from the database and fills a strongly-typed DataSet with SortBy
	''' 	</summary>
	Friend Shared Function GetDataSetSort(
				ByVal strOrderBy As String,
				ByVal scConnection As SqlConnection,
				ByVal guidPOSKitItemID As Guid) As clsDsPOSKitItem
		' Runs the same ID lookup as GetDataSet(SqlConnection, Guid) with strOrderBy appended.
		' Since the filter is a single POSKitItemID, the ordering only changes the result if more
		' than one row carries that ID.
		Using objPerformance As New modPerformance.TraceObject()
			Try
				'Build SQL
				Dim strSQL As String = _
						"SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem] WHERE " & _
						"[POSKitItemID] = @POSKitItemID" & _
						" ORDER BY " & strOrderBy	' Basic SELECT

				Using scmdSelect As New SqlCommand(strSQL, scConnection)
					scmdSelect.CommandTimeout = 5
					scmdSelect.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)
					Using sdaAdapter As New SqlDataAdapter(scmdSelect)
						Dim dsData As New clsDsPOSKitItem()
						sdaAdapter.Fill(dsData, "POSKitItem")
						Return dsData
					End Using  ' sdaAdapter
				End Using  ' scmdSelect
			Catch excError As Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw	' Immediately rethrow this special exception
			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: Error retrieving data from " & _
						"table ""POSKitItem"": " & excError.Message, excError)
			End Try
		End Using
	End Function  ' GetDataSetSort
#End Region

#End Region

#Region " GetRecord "
	''' 	<summary>
	''' 	Retrieves single record from database
	''' 	</summary>
	Friend Shared Function GetRecord(
				ByVal scConnection As SqlConnection,
				ByVal guidPOSKitItemID As Guid) As clsDsPOSKitItem
		' Runs exactly the query of GetDataSet(SqlConnection, Guid) and returns a whole dataset
		' rather than one row; only the error prefix differs.
		Using objPerformance As New modPerformance.TraceObject()
			Try
				'Build SQL
				Dim strSQL As String = _
						"SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem] WHERE " & _
						"[POSKitItemID] = @POSKitItemID"	' Basic SELECT

				Using scmdSelect As New SqlCommand(strSQL, scConnection)
					scmdSelect.CommandTimeout = 5
					scmdSelect.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)
					Using sdaAdapter As New SqlDataAdapter(scmdSelect)
						Dim dsData As New clsDsPOSKitItem()
						sdaAdapter.Fill(dsData, "POSKitItem")
						Return dsData
					End Using  ' sdaAdapter
				End Using  ' scmdSelect
			Catch excError As Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw	' Immediately rethrow this special exception
			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbPOSKitItem.GetRecord: Error retrieving data from " & _
						"table ""POSKitItem"": " & excError.Message, excError)
			End Try
		End Using
	End Function  ' GetRecord

	''' <summary>
	''' Applies the same exact-match filtering as GetDataSetSort without sorting. The result holds
	''' every matching row, so a caller wanting a single record reads the first row of the
	''' POSKitItem table itself.
	''' </summary>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKitItem
		Using objPerformance As New modPerformance.TraceObject()
			Try
				'Build SQL
				Dim astrWhere As New List(Of String)	' Array for filter expressions
				Dim strSQL As String = _
						"SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"	' Basic SELECT

				'Apply Filtering
				Dim paramAdd As SqlParameter
				For Each paramAdd In aspParams
					If paramAdd.ParameterName.StartsWith("@") = False Then	' Parameter name missing leading '@'
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramAdd.ParameterName)
					End If
					astrWhere.Add("[" & paramAdd.ParameterName.Trim("@"c) & "] = " & paramAdd.ParameterName)	' No code between the square brackets
				Next
				If astrWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If  ' astrWhere.Count > 0

				Using scmdSelect As New SqlCommand(strSQL, scConnection)
					scmdSelect.CommandTimeout = 5
					scmdSelect.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmdSelect)
						Dim dsData As New clsDsPOSKitItem()
						sdaAdapter.Fill(dsData, "POSKitItem")
						Return dsData
					End Using  ' sdaAdapter
				End Using  ' scmdSelect
			Catch excError As Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw	' Immediately rethrow this special exception
			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbPOSKitItem.GetRecord: Error retrieving data from " & _
						"table ""POSKitItem"": " & excError.Message, excError)
			End Try
		End Using
	End Function  ' GetRecord

	''' <summary>
	''' Matches GetDataSetLike step for step, including the String-means-LIKE rule, and differs only
	''' in its error prefix.
	''' </summary>
	Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKitItem
		Using objPerformance As New modPerformance.TraceObject()
			Try
				'Build SQL
				Dim astrWhere As New List(Of String)	' Array for filter expressions
				Dim strSQL As String = _
						"SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"	' Basic SELECT

				'Apply Filtering
				Dim paramAdd As SqlParameter
				For Each paramAdd In aspParams
					If paramAdd.ParameterName.StartsWith("@") = False Then	' Parameter name missing leading '@'
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramAdd.ParameterName)
					End If
					If TypeOf paramAdd.Value Is String Then
						astrWhere.Add("[" & paramAdd.ParameterName.Trim("@"c) & "] LIKE " & paramAdd.ParameterName)	' No code between the square brackets
					Else
						astrWhere.Add("[" & paramAdd.ParameterName.Trim("@"c) & "] = " & paramAdd.ParameterName)	' No code between the square brackets
					End If
				Next
				If astrWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If  ' astrWhere.Count > 0

				Using scmdSelect As New SqlCommand(strSQL, scConnection)
					scmdSelect.CommandTimeout = 5
					scmdSelect.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmdSelect)
						Dim dsData As New clsDsPOSKitItem()
						sdaAdapter.Fill(dsData, "POSKitItem")
						Return dsData
					End Using  ' sdaAdapter
				End Using  ' scmdSelect
			Catch excError As Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw	' Immediately rethrow this special exception
			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbPOSKitItem.GetRecord: Error retrieving data from " & _
						"table ""POSKitItem"": " & excError.Message, excError)
			End Try
		End Using
	End Function  ' GetRecordLike
#End Region

#Region " GetDataRow "

	''' <summary>
	''' Reads the whole table with no WHERE and no ORDER BY and keeps the first row the server
	''' returns, so nothing in this code fixes which row that is. Returns Nothing when the table is
	''' empty.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDrPOSKitItem
		Using objPerformance As New modPerformance.TraceObject()
			Dim drData As clsDrPOSKitItem = Nothing

			Try
				'Build SQL
				Dim strSQL As String = _
						"SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"	' Basic SELECT

				' The transaction is set on the command because SqlCommand refuses to execute on a
				' connection with a pending local transaction unless that transaction is assigned
				' to it. The connection must be the one the transaction belongs to; passing
				' Nothing runs the read outside any transaction.
				Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					scmdSelect.CommandTimeout = 5
					Using sdaAdapter As New SqlDataAdapter(scmdSelect)
						Using dtData As New clsDtPOSKitItem()
							' Fill loads the typed table directly rather than a dataset, so the
							' rows are created as the table's typed row class and can be cast
							' below.
							sdaAdapter.Fill(dtData)
							' Only the first row is kept; any further matches are dropped without
							' notice.
							If dtData.Rows.Count > 0 Then
								drData = CType(dtData.Rows(0), clsDrPOSKitItem)
							End If
						End Using  ' dtData
					End Using  ' sdaAdapter
				End Using  ' scmdSelect
			Catch excError As Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw	' Immediately rethrow this special exception
			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbPOSKitItem.GetDataRow: Error retrieving data from " & _
						"table ""POSKitItem"": " & excError.Message, excError)
			End Try
			' Reached only when no exception escaped; drData is still Nothing if Fill produced no
			' rows.
			Return drData
		End Using
	End Function  ' GetDataRow

	''' <summary>
	''' Retrieves single record from database.
	''' </summary>
	Friend Shared Function GetDataRow( _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal ParamArray aspParams() As SqlParameter) As clsDrPOSKitItem
		' Transaction-aware form of the exact-match lookup. The WHERE is built as in
		' GetDataSetSort, and only the first matching row is returned, or Nothing if none match.
		' With no parameters it falls back to the first row of the whole table.
		Using objPerformance As New modPerformance.TraceObject()
			Dim drData As clsDrPOSKitItem = Nothing

			Try
				'Build SQL
				Dim astrWhere As New List(Of String)	' Array for filter expressions
				Dim strSQL As String = _
						"SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

				'Apply Filtering
				Dim paramAdd As SqlParameter
				For Each paramAdd In aspParams
					If paramAdd.ParameterName.StartsWith("@") = False Then	' Parameter name missing leading '@'
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramAdd.ParameterName)
					End If
					astrWhere.Add("[" & paramAdd.ParameterName.Trim("@"c) & "] = " & paramAdd.ParameterName)	' No code between the square brackets
				Next
				If astrWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If  ' astrWhere.Count > 0

				Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					scmdSelect.CommandTimeout = 5
					scmdSelect.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmdSelect)
						Using dtData As New clsDtPOSKitItem()
							sdaAdapter.Fill(dtData)
							If dtData.Rows.Count > 0 Then
								drData = CType(dtData.Rows(0), clsDrPOSKitItem)
							End If
						End Using  ' dtData
					End Using  ' sdaAdapter
				End Using  ' scmdSelect
			Catch excError As Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw	' Immediately rethrow this special exception
			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbPOSKitItem.GetDataRow: Error retrieving data from " & _
						"table ""POSKitItem"": " & excError.Message, excError)
			End Try
			Return drData
		End Using
	End Function  ' GetDataRow

	''' <summary>
	''' Retrieves a single record from database where any paramaters are like.
	''' </summary>
	Friend Shared Function GetDataRowLike( _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal ParamArray aspParams() As SqlParameter) As clsDrPOSKitItem
		' Like the parameter form of GetDataRow, but string values are matched with LIKE. A
		' pattern such as "AB%" can match several rows, and only the first one returned is kept,
		' with no ORDER BY to decide which.
		Using objPerformance As New modPerformance.TraceObject()
			Dim drData As clsDrPOSKitItem = Nothing

			Try
				'Build SQL
				Dim astrWhere As New List(Of String)	' Array for filter expressions
				Dim strSQL As String = _
						"SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

				'Apply Filtering
				Dim paramAdd As SqlParameter
				For Each paramAdd In aspParams
					If paramAdd.ParameterName.StartsWith("@") = False Then	' Parameter name missing leading '@'
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramAdd.ParameterName)
					End If
					' Same runtime type test as GetDataSetLike, so DBNull.Value and Nothing are
					' compared with = rather than LIKE.
					If TypeOf paramAdd.Value Is String Then
						astrWhere.Add("[" & paramAdd.ParameterName.Trim("@"c) & "] LIKE " & paramAdd.ParameterName)	' No code between the square brackets
					Else
						astrWhere.Add("[" & paramAdd.ParameterName.Trim("@"c) & "] = " & paramAdd.ParameterName)	' No code between the square brackets
					End If
				Next
				If astrWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If  ' astrWhere.Count > 0

				Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					scmdSelect.CommandTimeout = 5
					scmdSelect.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmdSelect)
						Using dtData As New clsDtPOSKitItem()
							sdaAdapter.Fill(dtData)
							If dtData.Rows.Count > 0 Then
								drData = CType(dtData.Rows(0), clsDrPOSKitItem)
							End If
						End Using  ' dtData
					End Using  ' sdaAdapter
				End Using  ' scmdSelect
			Catch excError As Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw	' Immediately rethrow this special exception
			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbPOSKitItem.GetDataRow: Error retrieving data from " & _
						"table ""POSKitItem"": " & excError.Message, excError)
			End Try
			Return drData
		End Using
	End Function  ' GetDataRowLike

	''' <summary>
	''' Retrieves single record from database.
	''' </summary>
	Friend Shared Function GetDataRow( _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal guidPOSKitItemID As Guid) As clsDrPOSKitItem
		' Fetches the row whose POSKitItemID equals the given Guid inside the caller's
		' transaction, so rows that transaction has written but not yet committed are visible.
		' Nothing means no row has that ID.
		Using objPerformance As New modPerformance.TraceObject()
			Dim drData As clsDrPOSKitItem = Nothing

			Try
				'Build SQL
				Dim strSQL As String = _
						"SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]" & _
						" WHERE [POSKitItemID] = @POSKitItemID"	' Basic SELECT

				Using scmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					scmdSelect.CommandTimeout = 5
					scmdSelect.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)
					Using sdaAdapter As New SqlDataAdapter(scmdSelect)
						Using dtData As New clsDtPOSKitItem()
							sdaAdapter.Fill(dtData)
							If dtData.Rows.Count > 0 Then
								drData = CType(dtData.Rows(0), clsDrPOSKitItem)
							End If
						End Using  ' dtData
					End Using  ' sdaAdapter
				End Using  ' scmdSelect
			Catch excError As Threading.ThreadAbortException
				objPerformance.Exception(excError)
				Throw	' Immediately rethrow this special exception
			Catch excError As Exception
				objPerformance.Exception(excError)
				Throw New ApplicationException("clsDbPOSKitItem.GetDataRow: Error retrieving data from " & _
						"table ""POSKitItem"": " & excError.Message, excError)
			End Try
			Return drData
		End Using
	End Function  ' GetDataRow


#End Region

#End Region


End Class  ' clsDbPOSKitItem
