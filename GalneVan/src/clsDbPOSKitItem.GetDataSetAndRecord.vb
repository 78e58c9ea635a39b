' Reads rows of the POSKitItem table, either into a clsDsPOSKitItem dataset or as a single
' clsDrPOSKitItem row. Every method starts from the same column list and SELECT. Depending on the
' overload, it then adds a WHERE clause built from the names of the SqlParameters passed in,
' compared with equality or, in the Like variants, with LIKE for string values. It may also append
' an ORDER BY from caller text before filling through a SqlDataAdapter. The dataset methods open
' their own connection from g_strConnectionString, while the row methods run on a connection
' supplied by the caller. Each call runs inside a modPerformance.TraceObject scope that is told of
' any exception before it propagates.
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPOSKitItem

	#Region "Strongly-typed resultset functions"

	''' <summary>
	''' Returns a strongly-typed DataSet.
	''' </summary>
	''' <param name="strOrderBy">Columns to sort by. Do not include ORDER BY in text.</param>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPOSKitItem

		' The Using scope spans the query, both catch blocks and the Return, so the trace object
		' is disposed only after the result or the exception leaves the method.
		Using objPerformanceTrace As New modPerformance.TraceObject

			' Assigned only inside the Try; because every catch block throws, Return is reached
			' only after Fill has run, so Nothing is never returned here.
			Dim dsExisting As clsDsPOSKitItem

			Try
				' The sort text is appended as given and must be a bare column list such as
				' "[ProductCode], [POSKitItemQty] DESC"; an empty string leaves "ORDER BY " with
				' nothing after it, which SQL Server rejects and which reaches the caller wrapped
				' by the general catch below.
				Dim strSql As String = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], " & _
					 "[ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], " & _
					 "[POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]" & _
					 " ORDER BY " & strOrderBy

				' Each call opens its own connection from the shared connection string, so nothing
				' is held open between calls.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						' Five seconds: a query that runs longer fails with a SqlException, which
						' the general catch wraps like any other error.
						scCommand.CommandTimeout = 5
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsExisting = New clsDsPOSKitItem
							' Rows go into the dataset table named POSKitItem; the adapter creates
							' a table of that name if the dataset has none.
							sdaAdapter.Fill(dsExisting, "POSKitItem")
						End Using
					End Using
					' End Using disposes the connection too, so it is released even when Open or
					' Fill throws before this line.
					scConnection.Close()
				End Using
			Catch exABT As Threading.ThreadAbortException
				' Caught ahead of the general handler so a thread abort is reported and rethrown
				' unchanged rather than wrapped in an ApplicationException.
				objPerformanceTrace.Exception(exABT)
				Throw
			Catch exExists As Exception
				objPerformanceTrace.Exception(exExists)
				' The original exception is kept as InnerException, and its message is appended to
				' the method prefix so the cause shows in the text.
				Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: Error retrieving data from table ""POSKitItem"": " & exExists.Message, exExists)
			End Try

			Return dsExisting
		End Using

	End Function

	''' <summary>
	''' Returns a strongly-typed DataSet.
	''' </summary>
	''' <param name="aspParams">Array of parameter for the query.</param>
	Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsPOSKitItem

		Using objPerformanceTrace As New modPerformance.TraceObject

			Dim dsExisting As clsDsPOSKitItem

			Try
				' Collects one predicate per parameter; they are joined with AND, so a row must
				' match every parameter passed.
				Dim sWhere As List(Of String) = New List(Of String)
				Dim strSql As String = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], " & _
					 "[ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], " & _
					 "[POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

				For Each aspParam As SqlParameter In aspParams
					' This exception is raised inside the Try, so the general catch wraps it
					' again, e.g. "clsDbPOSKitItem.GetDataSet: Error retrieving data from table
					' "POSKitItem": Parameter name missing leading '@'. Parameter: POSKitID".
					If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

					' The column name is the parameter name with '@' trimmed from both ends, so
					' "@POSKitID" yields "[POSKitID] = @POSKitID"; parameter names must therefore
					' match column names exactly.
					sWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
				Next

				' With no parameters no WHERE is added and the whole table is returned; with
				' "@POSKitID" and "@ProductCode" the query ends " WHERE [POSKitID] = @POSKitID AND
				' [ProductCode] = @ProductCode".
				If sWhere.Count > 0 Then strSql += " WHERE " & Join(sWhere.ToArray, " AND ")

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 5
						' The same parameter objects that named the predicates are attached here,
						' so every placeholder in the WHERE text has a value.
						scCommand.Parameters.AddRange(aspParams)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsExisting = New clsDsPOSKitItem
							sdaAdapter.Fill(dsExisting, "POSKitItem")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exABT As Threading.ThreadAbortException
				objPerformanceTrace.Exception(exABT)
				Throw
			Catch exExists As Exception
				objPerformanceTrace.Exception(exExists)
				Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: Error retrieving data from table ""POSKitItem"": " & exExists.Message, exExists)
			End Try

			Return dsExisting
		End Using

	End Function

	''' <summary>
	''' Returns a strongly-typed DataSet.
	''' </summary>
	''' <param name="strOrderBy">Columns to sort by.</param> ''' <param name="aspParams">Array of parameter for the query.</param>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPOSKitItem

		Using objPerformanceTrace As New modPerformance.TraceObject

			Dim dsExisting As clsDsPOSKitItem

			Try
				' Builds the WHERE clause the same way as GetDataSet(ParamArray); only the ORDER
				' BY step below is added.
				Dim sWhere As List(Of String) = New List(Of String)
				Dim strSql As String = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], " & _
					 "[ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], " & _
					 "[POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

				For Each aspParam As SqlParameter In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

					sWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
				Next

				If sWhere.Count > 0 Then strSql += " WHERE " & Join(sWhere.ToArray, " AND ")
				' ORDER BY must come after WHERE in SQL, so it is appended last; with no
				' parameters the query is the whole table sorted, e.g. "... FROM [POSKitItem]
				' ORDER BY [ProductCode]".
				strSql += " ORDER BY " & strOrderBy

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 5
						scCommand.Parameters.AddRange(aspParams)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsExisting = New clsDsPOSKitItem
							sdaAdapter.Fill(dsExisting, "POSKitItem")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exABT As Threading.ThreadAbortException
				objPerformanceTrace.Exception(exABT)
				Throw
			Catch exExists As Exception
				objPerformanceTrace.Exception(exExists)
				Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: Error retrieving data from table ""POSKitItem"": " & exExists.Message, exExists)
			End Try

			Return dsExisting
		End Using

	End Function

	''' <summary>
	''' Returns a strongly-typed DataSet with list of records using LIKE.
	''' </summary>
	''' <param name="aspParams">Array of parameter for the query.</param>
	Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsPOSKitItem

		Using objPerformanceTrace As New modPerformance.TraceObject

			Dim dsExisting As clsDsPOSKitItem

			Try
				' Same build as GetDataSet(ParamArray), except that string-valued parameters are
				' compared with LIKE instead of equality.
				Dim sWhere As List(Of String) = New List(Of String)
				Dim strSql As String = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], " & _
					 "[ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], " & _
					 "[POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

				For Each aspParam As SqlParameter In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

					' Only a Value of type String switches to LIKE; numbers, Guids, DBNull and
					' Nothing fall to equality. No wildcard is added here, so the caller puts % or
					' _ into the value: "AB%" for @ProductCode gives "[ProductCode] LIKE
					' @ProductCode" and matches codes starting with AB.
					If TypeOf aspParam.Value Is String Then
						sWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
					Else
						sWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
					End If
				Next

				' Mixed parameters combine freely, e.g. a Guid @POSKitID and a string @ProductCode
				' give "[POSKitID] = @POSKitID AND [ProductCode] LIKE @ProductCode".
				If sWhere.Count > 0 Then strSql += " WHERE " & Join(sWhere.ToArray, " AND ")

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 5
						scCommand.Parameters.AddRange(aspParams)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsExisting = New clsDsPOSKitItem
							sdaAdapter.Fill(dsExisting, "POSKitItem")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exABT As Threading.ThreadAbortException
				objPerformanceTrace.Exception(exABT)
				Throw
			Catch exExists As Exception
				objPerformanceTrace.Exception(exExists)
				Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: Error retrieving data from table ""POSKitItem"": " & exExists.Message, exExists)
			End Try

			Return dsExisting
		End Using

	End Function

	''' <summary>
	''' Returns a strongly-typed DataSet with list of records using LIKE.
	''' </summary>
	''' <param name="strOrderBy">Columns to sort by.</param> ''' <param name="aspParams">Array of parameter for the query.</param>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPOSKitItem

		Using objPerformanceTrace As New modPerformance.TraceObject

			Dim dsExisting As clsDsPOSKitItem

			Try
				' Combines the LIKE predicate rules of GetDataSetLike with the trailing ORDER BY
				' of the sorted overloads.
				Dim sWhere As List(Of String) = New List(Of String)
				Dim strSql As String = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], " & _
					 "[ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], " & _
					 "[POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

				For Each aspParam As SqlParameter In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

					If TypeOf aspParam.Value Is String Then
						sWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
					Else
						sWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
					End If
				Next

				If sWhere.Count > 0 Then strSql += " WHERE " & Join(sWhere.ToArray, " AND ")
				' Appended after the WHERE clause, or straight after the table name when no
				' parameters were given.
				strSql += " ORDER BY " & strOrderBy

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 5
						scCommand.Parameters.AddRange(aspParams)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsExisting = New clsDsPOSKitItem
							sdaAdapter.Fill(dsExisting, "POSKitItem")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exABT As Threading.ThreadAbortException
				objPerformanceTrace.Exception(exABT)
				Throw
			Catch exExists As Exception
				objPerformanceTrace.Exception(exExists)
				Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: Error retrieving data from table ""POSKitItem"": " & exExists.Message, exExists)
			End Try

			Return dsExisting
		End Using

	End Function

	''' <summary>
	''' Returns a strongly-typed DataSet with a single record.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal guidPOSKitItemID As Guid) As clsDsPOSKitItem

		Using objPerformanceTrace As New modPerformance.TraceObject

			Dim dsExisting As clsDsPOSKitItem

			Try
				' Filters on the key column only; the dataset holds the matching row, or an empty
				' POSKitItem table when no row has that ID.
				Dim strSql As String = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], " & _
					 "[ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], " & _
					 "[POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem] WHERE [POSKitItemID] = @POSKitItemID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 5
						' AddWithValue infers the parameter type from the Guid argument, so no
						' explicit SqlDbType is set.
						scCommand.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsExisting = New clsDsPOSKitItem
							sdaAdapter.Fill(dsExisting, "POSKitItem")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exABT As Threading.ThreadAbortException
				objPerformanceTrace.Exception(exABT)
				Throw
			Catch exExists As Exception
				objPerformanceTrace.Exception(exExists)
				Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: Error retrieving data from table ""POSKitItem"": " & exExists.Message, exExists)
			End Try

			Return dsExisting
		End Using

	End Function

	''' <summary>
	''' Returns a strongly-typed DataSet with a single record.
	''' </summary>
	''' <param name="strOrderBy">Columns to sort by.</param> ''' <param name="guidPOSKitItemID">POSKitItemID primary key.</param>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidPOSKitItemID As Guid) As clsDsPOSKitItem

		Using objPerformanceTrace As New modPerformance.TraceObject

			Dim dsExisting As clsDsPOSKitItem

			Try
				' The sort applies only to rows that share the given POSKitItemID, and the sort
				' text is appended after the key filter exactly as passed.
				Dim strSql As String = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], " & _
					 "[ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], " & _
					 "[POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem] WHERE [POSKitItemID] = @POSKitItemID" & _
					 " ORDER BY " & strOrderBy

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 5
						scCommand.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsExisting = New clsDsPOSKitItem
							sdaAdapter.Fill(dsExisting, "POSKitItem")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exABT As Threading.ThreadAbortException
				objPerformanceTrace.Exception(exABT)
				Throw
			Catch exExists As Exception
				objPerformanceTrace.Exception(exExists)
				Throw New ApplicationException("clsDbPOSKitItem.GetDataSet: Error retrieving data from table ""POSKitItem"": " & exExists.Message, exExists)
			End Try

			Return dsExisting
		End Using

	End Function

	#End Region

#Region "Shortcut functions"

	''' <summary>
	''' Returns a strongly-typed DataSet with a single record.
	''' </summary>
	''' <param name="guidPOSKitItemID">POSKitItemID primary key.</param>
	Friend Shared Function GetRecord(ByVal guidPOSKitItemID As Guid) As clsDsPOSKitItem

		Using objPerformanceTrace As New modPerformance.TraceObject

			Dim dsExisting As clsDsPOSKitItem

			Try
				' Runs the same query as GetDataSet(Guid); only the method name in the error
				' message differs.
				Dim strSql As String = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], " & _
					 "[ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], " & _
					 "[POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem] WHERE [POSKitItemID] = @POSKitItemID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 5
						scCommand.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsExisting = New clsDsPOSKitItem
							sdaAdapter.Fill(dsExisting, "POSKitItem")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exABT As Threading.ThreadAbortException
				objPerformanceTrace.Exception(exABT)
				Throw
			Catch exExists As Exception
				objPerformanceTrace.Exception(exExists)
				' The prefix names GetRecord, which tells failures here apart from the GetDataSet
				' overloads in the wrapped message.
				Throw New ApplicationException("clsDbPOSKitItem.GetRecord: Error retrieving data from table ""POSKitItem"": " & exExists.Message, exExists)
			End Try

			Return dsExisting
		End Using

	End Function

	''' <summary>
	''' Returns a strongly-typed DataSet.
	''' </summary>
	''' <param name="aspParams">Array of parameter for the query.</param>
	Friend Shared Function GetRecord(ParamArray aspParams() As SqlParameter) As clsDsPOSKitItem

		Using objPerformanceTrace As New modPerformance.TraceObject

			Dim dsExisting As clsDsPOSKitItem

			Try
				' Same WHERE construction as GetDataSet(ParamArray): equality on each parameter's
				' column, joined with AND, or no WHERE when no parameters are passed.
				Dim sWhere As List(Of String) = New List(Of String)
				Dim strSql As String = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], " & _
					 "[ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], " & _
					 "[POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

				For Each aspParam As SqlParameter In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

					sWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
				Next

				If sWhere.Count > 0 Then strSql += " WHERE " & Join(sWhere.ToArray, " AND ")

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 5
						scCommand.Parameters.AddRange(aspParams)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsExisting = New clsDsPOSKitItem
							sdaAdapter.Fill(dsExisting, "POSKitItem")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exABT As Threading.ThreadAbortException
				objPerformanceTrace.Exception(exABT)
				Throw
			Catch exExists As Exception
				objPerformanceTrace.Exception(exExists)
				Throw New ApplicationException("clsDbPOSKitItem.GetRecord: Error retrieving data from table ""POSKitItem"": " & exExists.Message, exExists)
			End Try

			Return dsExisting
		End Using

	End Function

	''' <summary>
	''' Returns a strongly-typed DataSet using LIKE.
	''' </summary>
	''' <param name="aspParams">Array of parameter for the query.</param>
	Friend Shared Function GetRecordLike(ParamArray aspParams() As SqlParameter) As clsDsPOSKitItem

		Using objPerformanceTrace As New modPerformance.TraceObject

			Dim dsExisting As clsDsPOSKitItem

			Try
				Dim sWhere As List(Of String) = New List(Of String)
				Dim strSql As String = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], " & _
					 "[ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], " & _
					 "[POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

				For Each aspParam As SqlParameter In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

					' String values use LIKE and all others use equality, as in GetDataSetLike;
					' any wildcards must already be in the value.
					If TypeOf aspParam.Value Is String Then
						sWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
					Else
						sWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
					End If
				Next

				If sWhere.Count > 0 Then strSql += " WHERE " & Join(sWhere.ToArray, " AND ")

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 5
						scCommand.Parameters.AddRange(aspParams)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsExisting = New clsDsPOSKitItem
							sdaAdapter.Fill(dsExisting, "POSKitItem")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exABT As Threading.ThreadAbortException
				objPerformanceTrace.Exception(exABT)
				Throw
			Catch exExists As Exception
				objPerformanceTrace.Exception(exExists)
				Throw New ApplicationException("clsDbPOSKitItem.GetRecord: Error retrieving data from table ""POSKitItem"": " & exExists.Message, exExists)
			End Try

			Return dsExisting
		End Using

	End Function

#End Region

	#Region "Strongly-typed Row functions"

	''' <summary>
	''' Returns a strongly-typed Row.
	''' </summary>
	''' <param name="scConnection">Connection transaction.</param>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDbPOSKitItem.clsDrPOSKitItem

		Using objPerformanceTrace As New modPerformance.TraceObject

			' Starts as Nothing so that a query returning no rows yields Nothing rather than an
			' exception.
			Dim drExisting As clsDrPOSKitItem = Nothing

			Try
				Dim strSql As String = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], " & _
					 "[ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], " & _
					 "[POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

				' Uses the caller's connection and neither opens nor closes it here;
				' SqlDataAdapter.Fill opens a closed connection for the fill and closes it again,
				' and leaves an open one open.
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 5

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Using dtExisting As New clsDtPOSKitItem
							' Fills a standalone typed table rather than a dataset, so the row is
							' typed as clsDrPOSKitItem without a dataset lookup.
							sdaAdapter.Fill(dtExisting)

							' With no WHERE and no ORDER BY, the row taken is whichever one the
							' server returns first, and the other rows are discarded.
							If dtExisting.Rows.Count > 0 Then
								drExisting = CType(dtExisting.Rows(0), clsDrPOSKitItem)
							End If
						End Using
					End Using
				End Using
			Catch exABT As Threading.ThreadAbortException
				objPerformanceTrace.Exception(exABT)
				Throw
			Catch exExists As Exception
				objPerformanceTrace.Exception(exExists)
				' Wrapped the same way as the dataset methods, with the original exception kept as
				' InnerException.
				Throw New ApplicationException("clsDbPOSKitItem.GetDataRow: Error retrieving data from table ""POSKitItem"": " & exExists.Message, exExists)
			End Try

			Return drExisting
		End Using

	End Function

	''' <summary>
	''' Returns a strongly-typed Row.
	''' </summary>
	''' <param name="scConnection">Connection transaction.</param> 
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDbPOSKitItem.clsDrPOSKitItem

		Using objPerformanceTrace As New modPerformance.TraceObject

			Dim drExisting As clsDrPOSKitItem = Nothing

			Try
				' Same WHERE construction as GetDataSet(ParamArray), but the query runs on the
				' caller's connection instead of a new one.
				Dim sWhere As List(Of String) = New List(Of String)
				Dim strSql As String = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], " & _
					 "[ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], " & _
					 "[POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

				For Each aspParam As SqlParameter In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

					sWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
				Next

				If sWhere.Count > 0 Then strSql += " WHERE " & Join(sWhere.ToArray, " AND ")

				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 5
					' The parameter objects whose names built the WHERE text are attached here, so
					' each placeholder has a value.
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Using dtExisting As New clsDtPOSKitItem
							sdaAdapter.Fill(dtExisting)

							If dtExisting.Rows.Count > 0 Then
								' Only the first matching row is returned; when several rows match
								' and no ORDER BY is given, the server decides which one comes
								' first.
								drExisting = CType(dtExisting.Rows(0), clsDrPOSKitItem)
							End If
						End Using
					End Using
				End Using
			Catch exABT As Threading.ThreadAbortException
				objPerformanceTrace.Exception(exABT)
				Throw
			Catch exExists As Exception
				objPerformanceTrace.Exception(exExists)
				Throw New ApplicationException("clsDbPOSKitItem.GetDataRow: Error retrieving data from table ""POSKitItem"": " & exExists.Message, exExists)
			End Try

			' Nothing when no row matched; callers must test for it before reading fields.
			Return drExisting
		End Using

	End Function


	#End Region


End Class
