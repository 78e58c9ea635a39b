' Reads rows of the POSKitItem table into the typed classes clsDrPOSKitItem, clsDtPOSKitItem and
' clsDsPOSKitItem. Every method builds one SELECT over the same thirteen columns. It optionally
' adds a WHERE clause built from the caller's SqlParameter names or from the POSKitItemID key, and
' optionally an ORDER BY taken from caller text. Each call opens its own SqlConnection from
' g_strConnectionString, runs the command with a five-second timeout through a SqlDataAdapter, and
' closes the connection before returning. Errors go to a TraceObject and are then rethrown as an
' ApplicationException with a class and method label, except thread aborts, which are rethrown
' unchanged.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPOSKitItem

#Region " Retrieve row functions "

	''' <summary>Retrieve a single data row from the database, optionally specifying the where clause.</summary>
	''' <param name="aspParams">Filter parameters.</param>
	''' <returns>clsDrPOSKitItem</returns>
	Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrPOSKitItem
		' objTrace spans the whole call, including the Return, so it is still in scope when either
		' Catch block hands it the exception.
		Using objTrace As New TraceObject
			Dim objRet As clsDrPOSKitItem = Nothing
			Try
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim astrFields As New List(Of String)

				' The column list and table are fixed and only the WHERE clause built below
				' varies. With no parameters the query returns every row, of which only the first
				' is kept.
				strSQL = String.Concat("SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified]", " FROM [POSKitItem]")

				' Add the parameters.
				For Each aspParam In aspParams
					' Each parameter name doubles as a column name, so it must start with '@'. The
					' exception thrown here is inside the Try, so the general Catch below wraps it
					' again and the caller sees it as the InnerException of a second
					' ApplicationException.
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", aspParam.ParameterName))
					End If
					' Trim removes '@' from both ends to get the column name, so '@ProductCode'
					' becomes '[ProductCode] = @ProductCode'. The name goes inside the brackets as
					' given, so it must name a POSKitItem column or the server rejects the query.
					astrFields.Add(String.Concat("[", aspParam.ParameterName.Trim(New Char() {"@"c}), "] = ", aspParam.ParameterName))
				Next

				' Conditions are joined with AND, so @POSKitID and @POSKitItemIsActive give '
				' WHERE [POSKitID] = @POSKitID AND [POSKitItemIsActive] = @POSKitItemIsActive'.
				' Nothing is appended for an empty ParamArray.
				If astrFields.Count > 0 Then strSQL = String.Concat(strSQL, " WHERE ", Join(astrFields.ToArray, " AND "))

				' A new connection is opened per call, so nothing is shared between calls. The
				' Using still disposes it if Fill throws before the explicit Close is reached.
				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()

					Using objCommand As New SqlCommand(strSQL, objConnection)
						' The limit is five seconds; a slower query raises a SqlException, which
						' the general Catch wraps like any other failure.
						objCommand.CommandTimeout = 5
						' The caller's own SqlParameter objects are attached to this command.
						' ADO.NET lets a parameter belong to only one command's collection at a
						' time, so callers should build new parameter objects for each call rather
						' than reusing them.
						objCommand.Parameters.AddRange(aspParams)

						Using objDataAdapter As New SqlDataAdapter(objCommand)
							Using objDataTable As New clsDtPOSKitItem
								objDataAdapter.Fill(objDataTable)
								' Only the first filled row is returned, and Nothing when none
								' match. Without ORDER BY, the server decides which of several
								' matches comes first. The DirectCast relies on clsDtPOSKitItem
								' creating its rows as clsDrPOSKitItem; otherwise an
								' InvalidCastException is wrapped below.
								If objDataTable.Rows.Count > 0 Then objRet = DirectCast(objDataTable.Rows(0), clsDrPOSKitItem)
							End Using
						End Using
					End Using

					' The connection is closed here once the adapter and command are done; the End
					' Using that follows disposes it as well.
					objConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				' Thread aborts are logged and rethrown as they are, so they are not turned into
				' an ApplicationException like the errors caught below.
				objTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				' Every other failure is logged and replaced by an ApplicationException whose
				' message ends with the original message and whose InnerException keeps the
				' original. This includes the '@' check above, a timeout and an unknown column.
				objTrace.Exception(ex)
				Throw New ApplicationException(String.Concat("clsDbPOSKitItem.GetDataRow: Error retrieving data from table ""POSKitItem"": ", ex.Message), ex)
			End Try
			' Reached only when no exception escaped; objRet is still Nothing if the query matched
			' no rows.
			Return objRet
		End Using
	End Function

	''' <summary>Retrieve a single data row from the database, optionally specifying the where clause.</summary>
	''' <param name="aspParams">Filter parameters. Uses LIKE for strings.</param>
	''' <returns>clsDrPOSKitItem</returns>
	Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrPOSKitItem
		' Works like the parameter form of GetDataRow, except that String values are compared with
		' LIKE and all other values with '='.
		Using objTrace As New TraceObject
			Dim objRet As clsDrPOSKitItem = Nothing
			Try
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim astrFields As New List(Of String)

				strSQL = String.Concat("SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified]", " FROM [POSKitItem]")

				' Add the parameters.
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", aspParam.ParameterName))
					End If
					' The test is on the runtime type of Value, so a DBNull, a Guid or a number
					' gets '='. A String with no wildcard matches much as '=' would, while 'AB%'
					' for @ProductCode matches every code starting with AB; wildcards must be in
					' the value itself.
					If TypeOf aspParam.Value Is String Then
						astrFields.Add(String.Concat("[", aspParam.ParameterName.Trim(New Char() {"@"c}), "] LIKE ", aspParam.ParameterName))
					Else
						astrFields.Add(String.Concat("[", aspParam.ParameterName.Trim(New Char() {"@"c}), "] = ", aspParam.ParameterName))
					End If
				Next

				' With '@ProductCode' = 'AB%' and '@POSKitID' = a Guid, this gives ' WHERE
				' [ProductCode] LIKE @ProductCode AND [POSKitID] = @POSKitID'.
				If astrFields.Count > 0 Then strSQL = String.Concat(strSQL, " WHERE ", Join(astrFields.ToArray, " AND "))

				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()

					Using objCommand As New SqlCommand(strSQL, objConnection)
						objCommand.CommandTimeout = 5
						objCommand.Parameters.AddRange(aspParams)

						Using objDataAdapter As New SqlDataAdapter(objCommand)
							Using objDataTable As New clsDtPOSKitItem
								objDataAdapter.Fill(objDataTable)
								' As in GetDataRow, only the first row is kept, so a broad LIKE
								' pattern can match many rows and only one of them comes back.
								If objDataTable.Rows.Count > 0 Then objRet = DirectCast(objDataTable.Rows(0), clsDrPOSKitItem)
							End Using
						End Using
					End Using

					objConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				objTrace.Exception(ex)
				Throw New ApplicationException(String.Concat("clsDbPOSKitItem.GetDataRow: Error retrieving data from table ""POSKitItem"": ", ex.Message), ex)
			End Try
			Return objRet
		End Using
	End Function

	''' <summary>Retrieve a single row data by primary key from the database.</summary>
	''' <param name="guidPOSKitItemID">Primary key value.</param>
	''' <returns>clsDrPOSKitItem</returns>
	Friend Shared Function GetDataRow(ByVal guidPOSKitItemID As Guid) As clsDrPOSKitItem
		Using objTrace As New TraceObject
			Dim objRet As clsDrPOSKitItem = Nothing
			Try
				' Key lookup: the SQL is a constant and the only value sent is the @POSKitItemID
				' parameter.
				Dim strSQL As String = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem] WHERE [POSKitItemID] = @POSKitItemID"

				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()

					Using objCommand As New SqlCommand(strSQL, objConnection)
						objCommand.CommandTimeout = 5
						' AddWithValue infers the SQL type from the Guid, so the key is sent as a
						' uniqueidentifier parameter rather than as text.
						objCommand.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)

						Using objDataAdapter As New SqlDataAdapter(objCommand)
							Using objDataTable As New clsDtPOSKitItem
								objDataAdapter.Fill(objDataTable)
								' Nothing is returned when no row has this key.
								If objDataTable.Rows.Count > 0 Then objRet = DirectCast(objDataTable.Rows(0), clsDrPOSKitItem)
							End Using
						End Using
					End Using

					objConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				objTrace.Exception(ex)
				Throw New ApplicationException(String.Concat("clsDbPOSKitItem.GetDataRow: Error retrieving data from table ""POSKitItem"": ", ex.Message), ex)
			End Try
			Return objRet
		End Using
	End Function

#End Region

#Region " Retrieve table functions "

	''' <summary>Retrieve a table of data rows from the database.</summary>
	''' <returns>clsDtPOSKitItem</returns>
	Friend Shared Function GetDataTable() As clsDtPOSKitItem
		Using objTrace As New TraceObject
			Dim objRet As clsDtPOSKitItem
			Try
				' This query has no filter and no sort, so it returns every row of POSKitItem in
				' whatever order the server produces.
				Dim strSQL As String = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

				Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
					objConnection.Open()

					Using objCommand As New SqlCommand(strSQL, objConnection)
						objCommand.CommandTimeout = 5

						Using objDataAdapter As New SqlClient.SqlDataAdapter(objCommand)
							' objRet is created inside the Using blocks but is not one of their
							' resources, so the filled table outlives the adapter and connection
							' and is handed to the caller.
							objRet = New clsDtPOSKitItem
							objDataAdapter.Fill(objRet)
						End Using
					End Using

					objConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				objTrace.Exception(ex)
				Throw New ApplicationException(String.Concat("clsDbPOSKitItem.GetDataTable: Error retrieving data from table ""POSKitItem"": ", ex.Message), ex)
			End Try
			' objRet has no initial value, but every Catch throws, so this line is reached only
			' after Fill has assigned it.
			Return objRet
		End Using
	End Function

	''' <summary>Retrieve a table of data rows from the database.</summary>
	''' <param name="strOrderBy">String sort clause.</param>
	''' <returns>clsDtPOSKitItem</returns>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPOSKitItem
		Using objTrace As New TraceObject
			Dim objRet As clsDtPOSKitItem
			Try
				' strOrderBy is appended to the SQL as text, not as a parameter, so it must be a
				' valid ORDER BY list such as '[ProductCode], [POSKitItemQty] DESC'. An empty or
				' Nothing value leaves a bare ORDER BY, which the server rejects.
				Dim strSQL As String = String.Concat("SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem] ORDER BY ", strOrderBy)

				Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
					objConnection.Open()

					Using objCommand As New SqlCommand(strSQL, objConnection)
						objCommand.CommandTimeout = 5

						Using objDataAdapter As New SqlClient.SqlDataAdapter(objCommand)
							objRet = New clsDtPOSKitItem
							objDataAdapter.Fill(objRet)
						End Using
					End Using

					objConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				objTrace.Exception(ex)
				Throw New ApplicationException(String.Concat("clsDbPOSKitItem.GetDataTable: Error retrieving data from table ""POSKitItem"": ", ex.Message), ex)
			End Try
			Return objRet
		End Using
	End Function

	''' <summary>Retrieve a table of data rows from the database.</summary>
	''' <param name="aspParams">Parameters to filter the table.</param>
	''' <remarks>Example: New SqlParameter("@ColumnName", Value)</remarks>
	''' <returns>clsDtPOSKitItem</returns>
	Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtPOSKitItem

		Using objTrace As New TraceObject
			Dim objRet As clsDtPOSKitItem
			Try
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim astrFields As New List(Of String)

				' The WHERE clause is built with equality only, as in GetDataRow, but here every
				' matching row is kept instead of just the first.
				strSQL = String.Concat("SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified]", " FROM [POSKitItem]")

				' Add the parameters.
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", aspParam.ParameterName))
					End If
					astrFields.Add(String.Concat("[", aspParam.ParameterName.Trim(New Char() {"@"c}), "] = ", aspParam.ParameterName))
				Next

				If astrFields.Count > 0 Then strSQL = String.Concat(strSQL, " WHERE ", Join(astrFields.ToArray, " AND "))

				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()

					Using objCommand As New SqlCommand(strSQL, objConnection)
						objCommand.CommandTimeout = 5
						objCommand.Parameters.AddRange(aspParams)

						Using objDataAdapter As New SqlDataAdapter(objCommand)
							objRet = New clsDtPOSKitItem
							objDataAdapter.Fill(objRet)
						End Using
					End Using

					objConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				objTrace.Exception(ex)
				Throw New ApplicationException(String.Concat("clsDbPOSKitItem.GetDataTable: Error retrieving data from table ""POSKitItem"": ", ex.Message), ex)
			End Try
			Return objRet
		End Using
	End Function

	''' <summary>Retrieve a table of data rows from the database.</summary>
	''' <param name="strOrderBy">String sort clause.</param>
	''' <param name="aspParams">Filter parameters.</param>
	''' <remarks>Example: New SqlParameter("@ColumnName", Value)</remarks>
	''' <returns>clsDtPOSKitItem</returns>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPOSKitItem

		Using objTrace As New TraceObject
			Dim objRet As clsDtPOSKitItem
			Try
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim astrFields As New List(Of String)

				strSQL = String.Concat("SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified]", " FROM [POSKitItem]")

				' Add the parameters.
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", aspParam.ParameterName))
					End If
					astrFields.Add(String.Concat("[", aspParam.ParameterName.Trim(New Char() {"@"c}), "] = ", aspParam.ParameterName))
				Next

				' No parameters leaves out the WHERE entirely while the ORDER BY below is still
				' added, so the call then sorts the whole table.
				If astrFields.Count > 0 Then strSQL = String.Concat(strSQL, " WHERE ", Join(astrFields.ToArray, " AND "))

				' ORDER BY must follow WHERE, so it is appended only after the filter text is
				' complete. @POSKitID with 'ProductCode' gives '... WHERE [POSKitID] = @POSKitID
				' ORDER BY ProductCode'.
				strSQL = String.Concat(strSQL, " ORDER BY ", strOrderBy)

				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()

					Using objCommand As New SqlCommand(strSQL, objConnection)
						objCommand.CommandTimeout = 5
						objCommand.Parameters.AddRange(aspParams)

						Using objDataAdapter As New SqlDataAdapter(objCommand)
							objRet = New clsDtPOSKitItem
							objDataAdapter.Fill(objRet)
						End Using
					End Using

					objConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				objTrace.Exception(ex)
				Throw New ApplicationException(String.Concat("clsDbPOSKitItem.GetDataTable: Error retrieving data from table ""POSKitItem"": ", ex.Message), ex)
			End Try
			Return objRet
		End Using
	End Function

	''' <summary>Retrieve a table of data rows from the database.</summary>
	''' <param name="aspParams">Parameters to filter the table. Uses LIKE for strings.</param>
	''' <remarks>Example: New SqlParameter("@ColumnName", Value)</remarks>
	''' <returns>clsDtPOSKitItem</returns>
	Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtPOSKitItem

		Using objTrace As New TraceObject
			Dim objRet As clsDtPOSKitItem
			Try
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim astrFields As New List(Of String)

				strSQL = String.Concat("SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified]", " FROM [POSKitItem]")

				' Add the parameters.
				For Each aspParam In aspParams
					' Same '@' rule as the other filters. The exception thrown here ends up as the
					' InnerException of the ApplicationException raised by the general Catch.
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", aspParam.ParameterName))
					End If
					' String values use LIKE and others use '=', as in GetDataRowLike. Unlike that
					' method, all matching rows are returned.
					If TypeOf aspParam.Value Is String Then
						astrFields.Add(String.Concat("[", aspParam.ParameterName.Trim(New Char() {"@"c}), "] LIKE ", aspParam.ParameterName))
					Else
						astrFields.Add(String.Concat("[", aspParam.ParameterName.Trim(New Char() {"@"c}), "] = ", aspParam.ParameterName))
					End If
				Next

				If astrFields.Count > 0 Then strSQL = String.Concat(strSQL, " WHERE ", Join(astrFields.ToArray, " AND "))

				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()

					Using objCommand As New SqlCommand(strSQL, objConnection)
						objCommand.CommandTimeout = 5
						objCommand.Parameters.AddRange(aspParams)

						Using objDataAdapter As New SqlDataAdapter(objCommand)
							objRet = New clsDtPOSKitItem
							objDataAdapter.Fill(objRet)
						End Using
					End Using

					objConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				objTrace.Exception(ex)
				Throw New ApplicationException(String.Concat("clsDbPOSKitItem.GetDataTable: Error retrieving data from table ""POSKitItem"": ", ex.Message), ex)
			End Try
			Return objRet
		End Using
	End Function

	''' <summary>Retrieve a table of data rows from the database.</summary>
	''' <param name="strOrderBy">String sort clause.</param>
	''' <param name="aspParams">Parameters to filter the table. Uses LIKE for strings.</param>
	''' <remarks>Example: New SqlParameter("@ColumnName", Value)</remarks>
	''' <returns>clsDtPOSKitItem</returns>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPOSKitItem

		Using objTrace As New TraceObject
			Dim objRet As clsDtPOSKitItem
			Try
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim astrFields As New List(Of String)

				strSQL = String.Concat("SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified]", " FROM [POSKitItem]")

				' Add the parameters.
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException(String.Concat("Parameter name missing leading '@'. Parameter: ", aspParam.ParameterName))
					End If
					If TypeOf aspParam.Value Is String Then
						astrFields.Add(String.Concat("[", aspParam.ParameterName.Trim(New Char() {"@"c}), "] LIKE ", aspParam.ParameterName))
					Else
						astrFields.Add(String.Concat("[", aspParam.ParameterName.Trim(New Char() {"@"c}), "] = ", aspParam.ParameterName))
					End If
				Next

				If astrFields.Count > 0 Then strSQL = String.Concat(strSQL, " WHERE ", Join(astrFields.ToArray, " AND "))

				' The sort text goes after the mixed LIKE and '=' filter, under the same rules for
				' strOrderBy as in GetDataTableSort.
				strSQL = String.Concat(strSQL, " ORDER BY ", strOrderBy)

				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()

					Using objCommand As New SqlCommand(strSQL, objConnection)
						objCommand.CommandTimeout = 5
						objCommand.Parameters.AddRange(aspParams)

						Using objDataAdapter As New SqlDataAdapter(objCommand)
							objRet = New clsDtPOSKitItem
							objDataAdapter.Fill(objRet)
						End Using
					End Using

					objConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				objTrace.Exception(ex)
				Throw New ApplicationException(String.Concat("clsDbPOSKitItem.GetDataTable: Error retrieving data from table ""POSKitItem"": ", ex.Message), ex)
			End Try
			Return objRet
		End Using
	End Function

	''' <summary>Retrieve a table of data rows from the database.</summary>
	''' <param name="guidPOSKitItemID">Primary key value.</param>
	''' <returns>clsDtPOSKitItem</returns>
	Friend Shared Function GetDataTable(ByVal guidPOSKitItemID As Guid) As clsDtPOSKitItem
		Using objTrace As New TraceObject
			Dim objRet As clsDtPOSKitItem
			Try
				' The key's rows are returned as a table rather than a single row, so a missing
				' key gives an empty table instead of Nothing.
				Dim strSQL As String = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem] WHERE [POSKitItemID] = @POSKitItemID"

				Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
					objConnection.Open()

					Using objCommand As New SqlCommand(strSQL, objConnection)
						objCommand.CommandTimeout = 5
						' The key is sent as a typed parameter, as in the single-row key lookup.
						objCommand.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)

						Using objDataAdapter As New SqlClient.SqlDataAdapter(objCommand)
							objRet = New clsDtPOSKitItem
							objDataAdapter.Fill(objRet)
						End Using
					End Using

					objConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				objTrace.Exception(ex)
				Throw New ApplicationException(String.Concat("clsDbPOSKitItem.GetDataTable: Error retrieving data from table ""POSKitItem"": ", ex.Message), ex)
			End Try
			Return objRet
		End Using
	End Function

	''' <summary>Retrieve a table of data rows from the database.</summary>
	''' <param name="strOrderBy">String sort clause.</param>
	''' <param name="guidPOSKitItemID">Primary key value.</param>
	''' <returns>clsDtPOSKitItem</returns>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal guidPOSKitItemID As Guid) As clsDtPOSKitItem
		Using objTrace As New TraceObject
			Dim objRet As clsDtPOSKitItem
			Try
				' The WHERE on POSKitItemID is already in the constant part ahead of ORDER BY.
				' strOrderBy follows as text, so it must be a valid sort list just as in the
				' single-argument GetDataTableSort.
				Dim strSQL As String = String.Concat("SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem] WHERE [POSKitItemID] = @POSKitItemID ORDER BY ", strOrderBy)

				Using objConnection As New SqlClient.SqlConnection(g_strConnectionString)
					objConnection.Open()

					Using objCommand As New SqlCommand(strSQL, objConnection)
						objCommand.CommandTimeout = 5
						objCommand.Parameters.AddWithValue("@POSKitItemID", guidPOSKitItemID)

						Using objDataAdapter As New SqlClient.SqlDataAdapter(objCommand)
							objRet = New clsDtPOSKitItem
							objDataAdapter.Fill(objRet)
						End Using
					End Using

					objConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				objTrace.Exception(ex)
				Throw New ApplicationException(String.Concat("clsDbPOSKitItem.GetDataTable: Error retrieving data from table ""POSKitItem"": ", ex.Message), ex)
			End Try
			Return objRet
		End Using
	End Function

#End Region

#Region " Retrieve dataset functions "

	''' <summary>Retrieve a dataset of data rows from the database.</summary>
	''' <returns>clsDsPOSKitItem</returns>
	Friend Shared Function GetDataSet() As clsDsPOSKitItem
		Using objTrace As New TraceObject
			Dim objRet As clsDsPOSKitItem
			Try
				' Same unfiltered query as the parameterless GetDataTable, but the rows are loaded
				' into a dataset instead of a lone table.
				Dim strSQL As String = "SELECT [POSKitItemID], [POSKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [POSKitItemQty], [POSKitItemTolerance], [POSKitItmeAllowInterchange], [POSKitItemIsActive], [POSKitItemCreated], [POSKitItemModified] FROM [POSKitItem]"

				Using objConnection As New SqlConnection(g_strConnectionString)
					objConnection.Open()

					Using objCommand As New SqlCommand(strSQL, objConnection)
						objCommand.CommandTimeout = 5

						Using objDataAdapter As New SqlDataAdapter(objCommand)
							objRet = New clsDsPOSKitItem
							' With a source table name, Fill puts the rows into the dataset table
							' named 'POSKitItem' and creates that table if the dataset has none by
							' that name. The name must match the typed dataset's table for the
							' rows to land in it.
							objDataAdapter.Fill(objRet, "POSKitItem")
						End Using
					End Using

					objConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				objTrace.Exception(ex)
				' Wrapped the same way as the other methods, labelled GetDataSet, with the
				' original exception kept as InnerException.
				Throw New ApplicationException(String.Concat("clsDbPOSKitItem.GetDataSet: Error retrieving data from table ""POSKitItem"": ", ex.Message), ex)
			End Try
			Return objRet
		End Using
	End Function

#End Region

End Class
