' Reads rows of the PosSaleNotesTemplates table, with its SaleNotesTemplateID and
' SaleNotesTemplateText columns, into a typed DataTable or DataSet. Each call opens and disposes
' its own SqlConnection built from g_strConnectionString. The methods differ only in how they
' build the SELECT text: a fixed id placeholder, or a WHERE clause assembled from caller-supplied
' SqlParameter names using = or LIKE, optionally followed by an ORDER BY list. Every method runs
' inside a TraceObject scope and passes each exception to it before rethrowing. Calls share no
' state, so they need no particular order.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosSaleNotesTemplates

#Region "Public Select Methods"

	Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtPosSaleNotesTemplates

		' The trace scope covers the whole body, so it is disposed both on a normal return and
		' when an exception is rethrown.
		Using objTrace As New TraceObject()

			Try

				'# Build list of quoted parameter fields
				Dim aspqParams As New List(Of String)

				'# Build SELECT statement
				Dim strSQL As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"
				' Each parameter name, minus its '@', doubles as the column name. A parameter must
				' therefore be named after a column of PosSaleNotesTemplates, or the server
				' rejects the query and the general Catch wraps the error.
				For Each sp As SqlParameter In aspParams
					' This check sits inside the Try, so its exception reaches the general Catch
					' and comes back wrapped, with this method's error text in front of the
					' original message.
					If Not sp.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					' Trim strips every '@' from both ends, so "@SaleNotesTemplateID" becomes
					' "SaleNotesTemplateID" inside the brackets, while the placeholder after the
					' operator keeps its '@'.
					Dim strParamName As String = sp.ParameterName.Trim(New Char() {"@"c})
					' Only a String value gets LIKE, so the caller supplies any wildcards, as in
					' "Thank%". A value that is Nothing, DBNull or any non-String type falls
					' through to =.
					If TypeOf sp.Value Is String Then
						aspqParams.Add("[" & strParamName & "] LIKE " & sp.ParameterName)
					Else
						aspqParams.Add("[" & strParamName & "] = " & sp.ParameterName)
					End If
				Next
				' With no parameters the WHERE clause is left out and every row of the table is
				' returned.
				If aspqParams.Count > 0 Then _
					strSQL &= " WHERE " & Join(aspqParams.ToArray(), " AND ")
				' strOrderBy goes into the SQL text as given, not as a parameter. It must be a
				' valid ORDER BY list such as "[SaleNotesTemplateText] DESC".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'# Create connection
				Using objConnection As New SqlConnection(g_strConnectionString)

					'# Create command
					objConnection.Open()
					Using objCommand As New SqlCommand(strSQL, objConnection)

						'# Attempt query
						objCommand.CommandTimeout = 60
						' These parameters supply the values for the placeholders written into
						' strSQL above, bound by name, so each must keep the exact name used
						' there.
						objCommand.Parameters.AddRange(aspParams)
						Using objAdapter As New SqlDataAdapter(objCommand)
							Dim objData As New clsDtPosSaleNotesTemplates()
							' Fill runs the query on the already open connection and loads the
							' rows into the new typed table. An empty result still returns an
							' empty table, not Nothing.
							objAdapter.Fill(objData)
							' Returning from inside the Using blocks disposes the adapter, the
							' command and the connection on the way out.
							Return objData
						End Using

					End Using
					objConnection.Close()

				End Using

			Catch exThread As Threading.ThreadAbortException
				' ThreadAbortException is traced and rethrown as is, and Throw keeps its stack, so
				' an aborting thread is never turned into an ApplicationException.
				objTrace.Exception(exThread)
				Throw
			Catch exError As Exception
				' Every other failure, including the missing '@' check above, becomes an
				' ApplicationException whose message ends with the original message and whose
				' InnerException is the original exception.
				objTrace.Exception(exError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & exError.Message, exError)
			End Try

		End Using

	End Function

	''' <summary>
	''' Returns the rows whose SaleNotesTemplateID equals the given value in a typed table. An id
	''' with no match gives an empty table, not an error.
	''' </summary>
	Friend Shared Function GetDataTable(intSaleNotesTemplateID As Integer) As clsDtPosSaleNotesTemplates

		Using objTrace As New TraceObject()

			Try

				' The id is passed as a parameter, never spliced into the SQL text.
				Dim strSQL As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

				'# Create connection
				Using objConnection As New SqlConnection(g_strConnectionString)

					'# Create command
					objConnection.Open()
					Using objCommand As New SqlCommand(strSQL, objConnection)

						'# Attempt query
						objCommand.CommandTimeout = 60
						' AddWithValue with an Integer argument infers an int parameter type,
						' matching the placeholder in the WHERE clause.
						objCommand.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)
						Using objAdapter As New SqlDataAdapter(objCommand)
							Dim objData As New clsDtPosSaleNotesTemplates()
							objAdapter.Fill(objData)
							Return objData
						End Using

					End Using
					objConnection.Close()

				End Using

			Catch exThread As Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch exError As Exception
				objTrace.Exception(exError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & exError.Message, exError)
			End Try

		End Using

	End Function

	''' <summary>
	''' Works like the id lookup, with strOrderBy appended to the SQL unchanged. It must be a
	''' valid ORDER BY list.
	''' </summary>
	Friend Shared Function GetDataTableSort(strOrderBy As String, intSaleNotesTemplateID As Integer) As clsDtPosSaleNotesTemplates

		Using objTrace As New TraceObject()

			Try

				' A null or empty strOrderBy becomes ORDER BY (SELECT NULL), which SQL Server
				' accepts and which imposes no order. The clause therefore stays complete either
				' way.
				Dim strSQL As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'# Create connection
				Using objConnection As New SqlConnection(g_strConnectionString)

					'# Create command
					objConnection.Open()
					Using objCommand As New SqlCommand(strSQL, objConnection)

						'# Attempt query
						objCommand.CommandTimeout = 60
						objCommand.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)
						Using objAdapter As New SqlDataAdapter(objCommand)
							Dim objData As New clsDtPosSaleNotesTemplates()
							objAdapter.Fill(objData)
							Return objData
						End Using

					End Using
					objConnection.Close()

				End Using

			Catch exThread As Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch exError As Exception
				objTrace.Exception(exError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & exError.Message, exError)
			End Try

		End Using

	End Function

	''' <summary>
	''' Reads every row of the table, unfiltered and unsorted, into a new typed DataSet.
	''' </summary>
	Friend Shared Function GetDataSet() As clsDsPosSaleNotesTemplates

		Using objTrace As New TraceObject()

			Try

				Dim strSQL As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

				'# Create connection
				Using objConnection As New SqlConnection(g_strConnectionString)

					'# Create command
					objConnection.Open()
					' The command allows 60 seconds before timing out. A timeout surfaces as an
					' exception that the general Catch wraps like any other failure.
					Using objCommand As New SqlCommand(strSQL, objConnection)

						'# Attempt query
						objCommand.CommandTimeout = 60
						Using objAdapter As New SqlDataAdapter(objCommand)
							Dim objData As New clsDsPosSaleNotesTemplates()
							' Passing a table name makes Fill load into the DataSet table named
							' PosSaleNotesTemplates, adding one if the DataSet has none by that
							' name.
							objAdapter.Fill(objData, "PosSaleNotesTemplates")
							Return objData
						End Using

					End Using
					objConnection.Close()

				End Using

			Catch exThread As Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch exError As Exception
				objTrace.Exception(exError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & exError.Message, exError)
			End Try

		End Using

	End Function

	''' <summary>
	''' Reads all rows sorted by strOrderBy into a typed DataSet. Like the other sort overloads, it
	''' falls back to (SELECT NULL) when strOrderBy is null or empty.
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsPosSaleNotesTemplates

		Using objTrace As New TraceObject()

			Try

				Dim strSQL As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'# Create connection
				Using objConnection As New SqlConnection(g_strConnectionString)

					'# Create command
					objConnection.Open()
					Using objCommand As New SqlCommand(strSQL, objConnection)

						'# Attempt query
						objCommand.CommandTimeout = 60
						Using objAdapter As New SqlDataAdapter(objCommand)
							Dim objData As New clsDsPosSaleNotesTemplates()
							objAdapter.Fill(objData, "PosSaleNotesTemplates")
							Return objData
						End Using

					End Using
					objConnection.Close()

				End Using

			Catch exThread As Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch exError As Exception
				objTrace.Exception(exError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & exError.Message, exError)
			End Try

		End Using

	End Function

	Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsPosSaleNotesTemplates

		Using objTrace As New TraceObject()

			Try

				'# Build list of quoted parameter fields
				Dim aspqParams As New List(Of String)

				'# Build SELECT statement
				Dim strSQL As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"
				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					' Example: @SaleNotesTemplateID = 5 and @SaleNotesTemplateText = "Thanks"
					' yield WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID AND
					' [SaleNotesTemplateText] = @SaleNotesTemplateText.
					aspqParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
				Next
				If aspqParams.Count > 0 Then _
					strSQL &= " WHERE " & Join(aspqParams.ToArray(), " AND ")

				'# Create connection
				Using objConnection As New SqlConnection(g_strConnectionString)

					'# Create command
					objConnection.Open()
					Using objCommand As New SqlCommand(strSQL, objConnection)

						'# Attempt query
						objCommand.CommandTimeout = 60
						' Binding by name means the parameter order here does not have to match
						' the order of the conditions in the WHERE clause.
						objCommand.Parameters.AddRange(aspParams)
						Using objAdapter As New SqlDataAdapter(objCommand)
							Dim objData As New clsDsPosSaleNotesTemplates()
							objAdapter.Fill(objData, "PosSaleNotesTemplates")
							Return objData
						End Using

					End Using
					objConnection.Close()

				End Using

			Catch exThread As Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch exError As Exception
				objTrace.Exception(exError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & exError.Message, exError)
			End Try

		End Using

	End Function

	''' <summary>
	''' Combines the exact-match WHERE clause of the parameter overload of GetDataSet with the ORDER
	''' BY fallback of the sort overloads. The result goes into a typed DataSet.
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPosSaleNotesTemplates

		Using objTrace As New TraceObject()

			Try

				'# Build list of quoted parameter fields
				Dim aspqParams As New List(Of String)

				'# Build SELECT statement
				Dim strSQL As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"
				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					aspqParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
				Next
				If aspqParams.Count > 0 Then _
					strSQL &= " WHERE " & Join(aspqParams.ToArray(), " AND ")
				' ORDER BY is appended only after the WHERE clause is complete, because SQL
				' requires that clause order.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'# Create connection
				Using objConnection As New SqlConnection(g_strConnectionString)

					'# Create command
					objConnection.Open()
					Using objCommand As New SqlCommand(strSQL, objConnection)

						'# Attempt query
						objCommand.CommandTimeout = 60
						objCommand.Parameters.AddRange(aspParams)
						Using objAdapter As New SqlDataAdapter(objCommand)
							Dim objData As New clsDsPosSaleNotesTemplates()
							objAdapter.Fill(objData, "PosSaleNotesTemplates")
							Return objData
						End Using

					End Using
					objConnection.Close()

				End Using

			Catch exThread As Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch exError As Exception
				objTrace.Exception(exError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & exError.Message, exError)
			End Try

		End Using

	End Function

	''' <summary>
	''' Uses the same filter rules as GetDataTableLikeSort, with LIKE for String values and =
	''' otherwise. It has no ORDER BY and returns its rows in a DataSet.
	''' </summary>
	Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsPosSaleNotesTemplates

		Using objTrace As New TraceObject()

			Try

				'# Build list of quoted parameter fields
				Dim aspqParams As New List(Of String)

				'# Build SELECT statement
				Dim strSQL As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"
				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					Dim strParamName As String = sp.ParameterName.Trim(New Char() {"@"c})
					' A numeric value such as an Integer id still gets =, so one call can mix a
					' pattern on the text column with an exact id.
					If TypeOf sp.Value Is String Then
						aspqParams.Add("[" & strParamName & "] LIKE " & sp.ParameterName)
					Else
						aspqParams.Add("[" & strParamName & "] = " & sp.ParameterName)
					End If
				Next
				If aspqParams.Count > 0 Then _
					strSQL &= " WHERE " & Join(aspqParams.ToArray(), " AND ")

				'# Create connection
				Using objConnection As New SqlConnection(g_strConnectionString)

					'# Create command
					objConnection.Open()
					Using objCommand As New SqlCommand(strSQL, objConnection)

						'# Attempt query
						objCommand.CommandTimeout = 60
						objCommand.Parameters.AddRange(aspParams)
						Using objAdapter As New SqlDataAdapter(objCommand)
							Dim objData As New clsDsPosSaleNotesTemplates()
							objAdapter.Fill(objData, "PosSaleNotesTemplates")
							Return objData
						End Using

					End Using
					objConnection.Close()

				End Using

			Catch exThread As Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch exError As Exception
				objTrace.Exception(exError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & exError.Message, exError)
			End Try

		End Using

	End Function

	''' <summary>
	''' DataSet counterpart of GetDataTableLikeSort: it builds the WHERE clause and ORDER BY the
	''' same way, and loads the rows into the PosSaleNotesTemplates table of a new typed DataSet.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPosSaleNotesTemplates

		Using objTrace As New TraceObject()

			Try

				'# Build list of quoted parameter fields
				Dim aspqParams As New List(Of String)

				'# Build SELECT statement
				Dim strSQL As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"
				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					Dim strParamName As String = sp.ParameterName.Trim(New Char() {"@"c})
					If TypeOf sp.Value Is String Then
						aspqParams.Add("[" & strParamName & "] LIKE " & sp.ParameterName)
					Else
						aspqParams.Add("[" & strParamName & "] = " & sp.ParameterName)
					End If
				Next
				If aspqParams.Count > 0 Then _
					strSQL &= " WHERE " & Join(aspqParams.ToArray(), " AND ")
				' The sort is added after the LIKE and = conditions; with no parameters and an
				' empty strOrderBy the query reads all rows in no set order.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'# Create connection
				Using objConnection As New SqlConnection(g_strConnectionString)

					'# Create command
					objConnection.Open()
					Using objCommand As New SqlCommand(strSQL, objConnection)

						'# Attempt query
						objCommand.CommandTimeout = 60
						objCommand.Parameters.AddRange(aspParams)
						Using objAdapter As New SqlDataAdapter(objCommand)
							Dim objData As New clsDsPosSaleNotesTemplates()
							objAdapter.Fill(objData, "PosSaleNotesTemplates")
							Return objData
						End Using

					End Using
					objConnection.Close()

				End Using

			Catch exThread As Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch exError As Exception
				objTrace.Exception(exError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & exError.Message, exError)
			End Try

		End Using

	End Function

	''' <summary>
	''' Id lookup that returns a typed DataSet. Its SQL and parameter match those of
	''' GetDataTable(Integer) and GetRecord(Integer).
	''' </summary>
	Friend Shared Function GetDataSet(intSaleNotesTemplateID As Integer) As clsDsPosSaleNotesTemplates

		Using objTrace As New TraceObject()

			Try

				Dim strSQL As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

				'# Create connection
				Using objConnection As New SqlConnection(g_strConnectionString)

					'# Create command
					objConnection.Open()
					Using objCommand As New SqlCommand(strSQL, objConnection)

						'# Attempt query
						objCommand.CommandTimeout = 60
						objCommand.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)
						Using objAdapter As New SqlDataAdapter(objCommand)
							Dim objData As New clsDsPosSaleNotesTemplates()
							objAdapter.Fill(objData, "PosSaleNotesTemplates")
							Return objData
						End Using

					End Using
					objConnection.Close()

				End Using

			Catch exThread As Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch exError As Exception
				objTrace.Exception(exError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & exError.Message, exError)
			End Try

		End Using

	End Function

	''' <summary>
	''' Id lookup sorted by strOrderBy, which must be a valid ORDER BY list.
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String, intSaleNotesTemplateID As Integer) As clsDsPosSaleNotesTemplates

		Using objTrace As New TraceObject()

			Try

				' With a single id filter, strOrderBy affects the result only when several rows
				' share that id. An empty value falls back to (SELECT NULL).
				Dim strSQL As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'# Create connection
				Using objConnection As New SqlConnection(g_strConnectionString)

					'# Create command
					objConnection.Open()
					Using objCommand As New SqlCommand(strSQL, objConnection)

						'# Attempt query
						objCommand.CommandTimeout = 60
						objCommand.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)
						Using objAdapter As New SqlDataAdapter(objCommand)
							Dim objData As New clsDsPosSaleNotesTemplates()
							objAdapter.Fill(objData, "PosSaleNotesTemplates")
							Return objData
						End Using

					End Using
					objConnection.Close()

				End Using

			Catch exThread As Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch exError As Exception
				objTrace.Exception(exError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataSet: Error retrieving data from table ""PosSaleNotesTemplates"": " & exError.Message, exError)
			End Try

		End Using

	End Function

	''' <summary>
	''' Runs the same query as GetDataSet(Integer) and returns the same kind of DataSet. A missing
	''' id leaves its table empty rather than raising an error.
	''' </summary>
	Friend Shared Function GetRecord(intSaleNotesTemplateID As Integer) As clsDsPosSaleNotesTemplates

		Using objTrace As New TraceObject()

			Try

				Dim strSQL As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

				'# Create connection
				Using objConnection As New SqlConnection(g_strConnectionString)

					'# Create command
					objConnection.Open()
					Using objCommand As New SqlCommand(strSQL, objConnection)

						'# Attempt query
						objCommand.CommandTimeout = 60
						objCommand.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)
						Using objAdapter As New SqlDataAdapter(objCommand)
							Dim objData As New clsDsPosSaleNotesTemplates()
							objAdapter.Fill(objData, "PosSaleNotesTemplates")
							Return objData
						End Using

					End Using
					objConnection.Close()

				End Using

			Catch exThread As Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch exError As Exception
				objTrace.Exception(exError)
				' The wrapped message names GetRecord, which tells its failures apart from those
				' of the GetDataSet overloads.
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetRecord: Error retrieving data from table ""PosSaleNotesTemplates"": " & exError.Message, exError)
			End Try

		End Using

	End Function

	''' <summary>
	''' Builds the same exact-match WHERE clause as GetDataSet(ParamArray). With no parameters it
	''' returns every row, so the DataSet can hold any number of rows, not just one.
	''' </summary>
	Friend Shared Function GetRecord(ParamArray aspParams() As SqlParameter) As clsDsPosSaleNotesTemplates

		Using objTrace As New TraceObject()

			Try

				'# Build list of quoted parameter fields
				Dim aspqParams As New List(Of String)

				'# Build SELECT statement
				Dim strSQL As String = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"
				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					' Example: a single parameter @SaleNotesTemplateID = 7 produces WHERE
					' [SaleNotesTemplateID] = @SaleNotesTemplateID.
					aspqParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
				Next
				If aspqParams.Count > 0 Then _
					strSQL &= " WHERE " & Join(aspqParams.ToArray(), " AND ")

				'# Create connection
				Using objConnection As New SqlConnection(g_strConnectionString)

					'# Create command
					objConnection.Open()
					Using objCommand As New SqlCommand(strSQL, objConnection)

						'# Attempt query
						objCommand.CommandTimeout = 60
						' The parameter names must match the placeholders written into the WHERE
						' clause, since SqlClient binds them by name.
						objCommand.Parameters.AddRange(aspParams)
						Using objAdapter As New SqlDataAdapter(objCommand)
							Dim objData As New clsDsPosSaleNotesTemplates()
							objAdapter.Fill(objData, "PosSaleNotesTemplates")
							Return objData
						End Using

					End Using
					objConnection.Close()

				End Using

			Catch exThread As Threading.ThreadAbortException
				objTrace.Exception(exThread)
				Throw
			Catch exError As Exception
				objTrace.Exception(exError)
				' As in the other methods, the original exception stays available as
				' InnerException, and its message is appended to this text.
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetRecord: Error retrieving data from table ""PosSaleNotesTemplates"": " & exError.Message, exError)
			End Try

		End Using

	End Function

#End Region

End Class
