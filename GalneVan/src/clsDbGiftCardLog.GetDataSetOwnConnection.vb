' Reads rows of the GiftCardLog table into either a typed table (clsDtGiftCardLog) or a typed data
' set (clsDsGiftCardLog). Every method follows the same path: it starts from one fixed column
' list, may add a WHERE clause built from SqlParameter names or a lookup by GiftCardLogID, and may
' add an ORDER BY. It then runs the query on a fresh connection from
' modGlobals.g_strConnectionString with a 60-second timeout and fills a new result object.
' Failures are reported to a modPerformance.TraceObject and rethrown wrapped in an
' ApplicationException. The only shared state is the connection string, and the methods need no
' particular call order.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbGiftCardLog

#Region "Filling methods"

	Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtGiftCardLog

		' The trace object is disposed when the function leaves, both after the return value is
		' set and when an exception escapes.
		Using objTrace As New modPerformance.TraceObject

			' Assigned only inside the Try block; every failure path rethrows, so the assignment
			' after End Try is reached only with a filled table.
			Dim objDT As clsDtGiftCardLog
			Try
				Dim strSQL As String
				Dim objParam As SqlParameter
				Dim aslParamPairs As New List(Of String)

				' The same column list is used by every method here, so the typed table receives
				' identical columns whatever the filter.
				strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

				For Each objParam In aspParams
					' Names are checked before any connection is opened. The ApplicationException
					' thrown here is caught by the general Catch below and wrapped again, so
					' callers see it as the inner exception.
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
					' Trim removes '@' from both ends of the name, so '@GiftCardID' yields the
					' bracketed column [GiftCardID], while the unchanged name remains the
					' placeholder the value is bound to.
					aslParamPairs.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
				Next

				' An empty parameter array adds no WHERE clause, so every row is selected.
				If aslParamPairs.Count > 0 Then
					strSQL &= " WHERE " & Join(aslParamPairs.ToArray, " AND ")
				End If

				' Each call opens its own connection and disposes it before returning, so the
				' returned table is disconnected and nothing is shared between calls.
				Using conDatabase As New SqlConnection(modGlobals.g_strConnectionString)
					conDatabase.Open()
					Using cmdSelect As New SqlCommand(strSQL, conDatabase)
						' Sixty seconds, double the SqlCommand default of 30.
						cmdSelect.CommandTimeout = 60
						' The caller's own SqlParameter objects are attached here. ADO.NET lets a
						' parameter belong to only one collection at a time, so build fresh
						' parameters for each call.
						cmdSelect.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlDataAdapter(cmdSelect)
							objDT = New clsDtGiftCardLog
							' Fill loads the result rows straight into the typed table; a query
							' with no matches yields an empty table, not Nothing.
							daAdapter.Fill(objDT)
						End Using
					End Using
					conDatabase.Close()
				End Using

			Catch thEx As Threading.ThreadAbortException
				objTrace.Exception(thEx)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' Any other failure, including the missing-'@' check above, is logged and
				' rewrapped with the table name and the original message, keeping the original as
				' InnerException.
				Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
			End Try

			GetDataTable = objDT

		End Using

	End Function

	''' <summary>
	''' Filters exactly as GetDataTable(ParamArray) does, then appends an ORDER BY built from
	''' strOrderBy.
	''' </summary>
	Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtGiftCardLog

		Using objTrace As New modPerformance.TraceObject

			Dim objDT As clsDtGiftCardLog
			Try
				Dim strSQL As String
				Dim objParam As SqlParameter
				Dim aslParamPairs As New List(Of String)

				strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

				For Each objParam In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
					aslParamPairs.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
				Next

				If aslParamPairs.Count > 0 Then
					strSQL &= " WHERE " & Join(aslParamPairs.ToArray, " AND ")
				End If

				' strOrderBy is appended as SQL text, not bound as a parameter, so it must be a
				' valid ORDER BY list such as "[TimestampUTC] DESC". When it is Nothing or empty,
				' ORDER BY (SELECT NULL) keeps the clause valid without imposing any row order.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using conDatabase As New SqlConnection(modGlobals.g_strConnectionString)
					conDatabase.Open()
					Using cmdSelect As New SqlCommand(strSQL, conDatabase)
						cmdSelect.CommandTimeout = 60
						cmdSelect.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlDataAdapter(cmdSelect)
							objDT = New clsDtGiftCardLog
							daAdapter.Fill(objDT)
						End Using
					End Using
					conDatabase.Close()
				End Using

			Catch thEx As Threading.ThreadAbortException
				objTrace.Exception(thEx)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
			End Try

			GetDataTableSort = objDT

		End Using

	End Function

	Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtGiftCardLog

		Using objTrace As New modPerformance.TraceObject

			Dim objDT As clsDtGiftCardLog
			Try
				Dim strSQL As String
				Dim objParam As SqlParameter
				Dim aslParamPairs As New List(Of String)

				strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

				For Each objParam In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
					' The test looks at the runtime type of Value. A parameter whose Value is
					' Nothing or DBNull.Value takes the equality branch, and comparing with NULL
					' by "=" matches no rows under SQL Server's default ANSI_NULLS setting.
					If TypeOf objParam.Value Is String Then
						aslParamPairs.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
					Else
						aslParamPairs.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
					End If
				Next

				If aslParamPairs.Count > 0 Then
					strSQL &= " WHERE " & Join(aslParamPairs.ToArray, " AND ")
				End If

				Using conDatabase As New SqlConnection(modGlobals.g_strConnectionString)
					conDatabase.Open()
					Using cmdSelect As New SqlCommand(strSQL, conDatabase)
						cmdSelect.CommandTimeout = 60
						cmdSelect.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlDataAdapter(cmdSelect)
							objDT = New clsDtGiftCardLog
							daAdapter.Fill(objDT)
						End Using
					End Using
					conDatabase.Close()
				End Using

			Catch thEx As Threading.ThreadAbortException
				objTrace.Exception(thEx)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
			End Try

			GetDataTableLike = objDT

		End Using

	End Function

	''' <summary>
	''' Combines the LIKE-for-strings filter of GetDataTableLike with the ORDER BY handling of
	''' GetDataTableSort.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtGiftCardLog

		Using objTrace As New modPerformance.TraceObject

			Dim objDT As clsDtGiftCardLog
			Try
				Dim strSQL As String
				Dim objParam As SqlParameter
				Dim aslParamPairs As New List(Of String)

				strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

				For Each objParam In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
					If TypeOf objParam.Value Is String Then
						aslParamPairs.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
					Else
						aslParamPairs.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
					End If
				Next

				If aslParamPairs.Count > 0 Then
					strSQL &= " WHERE " & Join(aslParamPairs.ToArray, " AND ")
				End If

				' Appended after any WHERE clause, as SQL requires; an empty strOrderBy again
				' falls back to (SELECT NULL).
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using conDatabase As New SqlConnection(modGlobals.g_strConnectionString)
					conDatabase.Open()
					Using cmdSelect As New SqlCommand(strSQL, conDatabase)
						cmdSelect.CommandTimeout = 60
						cmdSelect.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlDataAdapter(cmdSelect)
							objDT = New clsDtGiftCardLog
							daAdapter.Fill(objDT)
						End Using
					End Using
					conDatabase.Close()
				End Using

			Catch thEx As Threading.ThreadAbortException
				objTrace.Exception(thEx)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
			End Try

			GetDataTableLikeSort = objDT

		End Using

	End Function

	''' <summary>
	''' Looks rows up by GiftCardLogID through a fixed, parameterised WHERE clause, so no name
	''' checking is needed; a Guid that matches nothing leaves the table empty.
	''' </summary>
	Friend Shared Function GetDataTable(guidGiftCardLogID As System.Guid) As clsDtGiftCardLog

		Using objTrace As New modPerformance.TraceObject

			Dim objDT As clsDtGiftCardLog
			Try
				Dim strSQL As String
				strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog] WHERE [GiftCardLogID] = @GiftCardLogID"

				Using conDatabase As New SqlConnection(modGlobals.g_strConnectionString)
					conDatabase.Open()
					Using cmdSelect As New SqlCommand(strSQL, conDatabase)
						cmdSelect.CommandTimeout = 60
						' AddWithValue infers the SQL type from the Guid and binds it as a
						' uniqueidentifier.
						cmdSelect.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)
						Using daAdapter As New SqlDataAdapter(cmdSelect)
							objDT = New clsDtGiftCardLog
							daAdapter.Fill(objDT)
						End Using
					End Using
					conDatabase.Close()
				End Using

			Catch thEx As Threading.ThreadAbortException
				objTrace.Exception(thEx)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
			End Try

			GetDataTable = objDT

		End Using

	End Function

	''' <summary>
	''' The same lookup by GiftCardLogID, with strOrderBy appended verbatim or replaced by (SELECT
	''' NULL) when empty.
	''' </summary>
	Friend Shared Function GetDataTableSort(strOrderBy As String, guidGiftCardLogID As System.Guid) As clsDtGiftCardLog

		Using objTrace As New modPerformance.TraceObject

			Dim objDT As clsDtGiftCardLog
			Try
				Dim strSQL As String
				' The ORDER BY is part of the single query string, so strOrderBy must name columns
				' from the fixed column list or be empty.
				strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog] WHERE [GiftCardLogID] = @GiftCardLogID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using conDatabase As New SqlConnection(modGlobals.g_strConnectionString)
					conDatabase.Open()
					Using cmdSelect As New SqlCommand(strSQL, conDatabase)
						cmdSelect.CommandTimeout = 60
						cmdSelect.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)
						Using daAdapter As New SqlDataAdapter(cmdSelect)
							objDT = New clsDtGiftCardLog
							daAdapter.Fill(objDT)
						End Using
					End Using
					conDatabase.Close()
				End Using

			Catch thEx As Threading.ThreadAbortException
				objTrace.Exception(thEx)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
			End Try

			GetDataTableSort = objDT

		End Using

	End Function

	''' <summary>
	''' Loads every row into a new typed data set. Because it takes no parameters, a call to
	''' GetDataSet() with no arguments picks this overload over the ParamArray one.
	''' </summary>
	Friend Shared Function GetDataSet() As clsDsGiftCardLog

		Using objTrace As New modPerformance.TraceObject

			Dim objDS As clsDsGiftCardLog
			Try
				Dim strSQL As String
				strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

				Using conDatabase As New SqlConnection(modGlobals.g_strConnectionString)
					conDatabase.Open()
					Using cmdSelect As New SqlCommand(strSQL, conDatabase)
						cmdSelect.CommandTimeout = 60
						Using daAdapter As New SqlDataAdapter(cmdSelect)
							objDS = New clsDsGiftCardLog
							' Fill maps the results to the data set table named "GiftCardLog"; if
							' the typed data set has no table of that name, the adapter's default
							' schema handling adds one.
							daAdapter.Fill(objDS, "GiftCardLog")
						End Using
					End Using
					conDatabase.Close()
				End Using

			Catch thEx As Threading.ThreadAbortException
				objTrace.Exception(thEx)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
			End Try

			GetDataSet = objDS

		End Using

	End Function

	''' <summary>
	''' Loads the whole table into a typed data set, ordered by strOrderBy, which is inserted as SQL
	''' text.
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsGiftCardLog

		Using objTrace As New modPerformance.TraceObject

			Dim objDS As clsDsGiftCardLog
			Try
				Dim strSQL As String
				strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using conDatabase As New SqlConnection(modGlobals.g_strConnectionString)
					conDatabase.Open()
					Using cmdSelect As New SqlCommand(strSQL, conDatabase)
						cmdSelect.CommandTimeout = 60
						Using daAdapter As New SqlDataAdapter(cmdSelect)
							objDS = New clsDsGiftCardLog
							daAdapter.Fill(objDS, "GiftCardLog")
						End Using
					End Using
					conDatabase.Close()
				End Using

			Catch thEx As Threading.ThreadAbortException
				objTrace.Exception(thEx)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
			End Try

			GetDataSetSort = objDS

		End Using

	End Function

	''' <summary>
	''' The data set counterpart of GetDataTable(ParamArray), testing equality on every named column
	''' and joining the tests with AND. A call with no arguments resolves to the parameterless
	''' GetDataSet instead, which returns the same rows.
	''' </summary>
	Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsGiftCardLog

		Using objTrace As New modPerformance.TraceObject

			Dim objDS As clsDsGiftCardLog
			Try
				Dim strSQL As String
				Dim objParam As SqlParameter
				Dim aslParamPairs As New List(Of String)

				strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

				For Each objParam In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then
						' Thrown inside the Try block, so like every other failure it reaches the
						' caller wrapped with the "Error retrieving data" message.
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
					aslParamPairs.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
				Next

				If aslParamPairs.Count > 0 Then
					strSQL &= " WHERE " & Join(aslParamPairs.ToArray, " AND ")
				End If

				Using conDatabase As New SqlConnection(modGlobals.g_strConnectionString)
					conDatabase.Open()
					Using cmdSelect As New SqlCommand(strSQL, conDatabase)
						cmdSelect.CommandTimeout = 60
						cmdSelect.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlDataAdapter(cmdSelect)
							objDS = New clsDsGiftCardLog
							' Whatever the filter, the rows land in the data set table named
							' "GiftCardLog".
							daAdapter.Fill(objDS, "GiftCardLog")
						End Using
					End Using
					conDatabase.Close()
				End Using

			Catch thEx As Threading.ThreadAbortException
				objTrace.Exception(thEx)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
			End Try

			GetDataSet = objDS

		End Using

	End Function

	''' <summary>
	''' Equality filter as in GetDataSet(ParamArray), plus the verbatim ORDER BY with its (SELECT
	''' NULL) fallback.
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsGiftCardLog

		Using objTrace As New modPerformance.TraceObject

			Dim objDS As clsDsGiftCardLog
			Try
				Dim strSQL As String
				Dim objParam As SqlParameter
				Dim aslParamPairs As New List(Of String)

				strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

				For Each objParam In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
					aslParamPairs.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
				Next

				If aslParamPairs.Count > 0 Then
					strSQL &= " WHERE " & Join(aslParamPairs.ToArray, " AND ")
				End If

				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using conDatabase As New SqlConnection(modGlobals.g_strConnectionString)
					conDatabase.Open()
					Using cmdSelect As New SqlCommand(strSQL, conDatabase)
						cmdSelect.CommandTimeout = 60
						' The parameters whose names built the WHERE text are the same objects
						' bound here, so each placeholder in the query has a matching value.
						cmdSelect.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlDataAdapter(cmdSelect)
							objDS = New clsDsGiftCardLog
							daAdapter.Fill(objDS, "GiftCardLog")
						End Using
					End Using
					conDatabase.Close()
				End Using

			Catch thEx As Threading.ThreadAbortException
				objTrace.Exception(thEx)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
			End Try

			GetDataSetSort = objDS

		End Using

	End Function

	''' <summary>
	''' The data set version of GetDataTableLike: string values use LIKE with caller-supplied
	''' wildcards, and all other values use equality.
	''' </summary>
	Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsGiftCardLog

		Using objTrace As New modPerformance.TraceObject

			Dim objDS As clsDsGiftCardLog
			Try
				Dim strSQL As String
				Dim objParam As SqlParameter
				Dim aslParamPairs As New List(Of String)

				strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

				For Each objParam In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
					' String values become LIKE comparisons. For example, @SiteName = "%East"
					' together with @GiftCardID = 7 yields WHERE [SiteName] LIKE @SiteName AND
					' [GiftCardID] = @GiftCardID.
					If TypeOf objParam.Value Is String Then
						aslParamPairs.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
					Else
						aslParamPairs.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
					End If
				Next

				If aslParamPairs.Count > 0 Then
					strSQL &= " WHERE " & Join(aslParamPairs.ToArray, " AND ")
				End If

				Using conDatabase As New SqlConnection(modGlobals.g_strConnectionString)
					conDatabase.Open()
					Using cmdSelect As New SqlCommand(strSQL, conDatabase)
						cmdSelect.CommandTimeout = 60
						cmdSelect.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlDataAdapter(cmdSelect)
							objDS = New clsDsGiftCardLog
							daAdapter.Fill(objDS, "GiftCardLog")
						End Using
					End Using
					conDatabase.Close()
				End Using

			Catch thEx As Threading.ThreadAbortException
				objTrace.Exception(thEx)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
			End Try

			GetDataSetLike = objDS

		End Using

	End Function

	''' <summary>
	''' The most general data set query: the LIKE-for-strings filter followed by an ORDER BY.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsGiftCardLog

		Using objTrace As New modPerformance.TraceObject

			Dim objDS As clsDsGiftCardLog
			Try
				Dim strSQL As String
				Dim objParam As SqlParameter
				Dim aslParamPairs As New List(Of String)

				strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

				For Each objParam In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
					If TypeOf objParam.Value Is String Then
						aslParamPairs.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
					Else
						aslParamPairs.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
					End If
				Next

				If aslParamPairs.Count > 0 Then
					strSQL &= " WHERE " & Join(aslParamPairs.ToArray, " AND ")
				End If

				' The ORDER BY is added whether or not a WHERE clause was, so the query stays
				' valid when the parameter array is empty.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using conDatabase As New SqlConnection(modGlobals.g_strConnectionString)
					conDatabase.Open()
					Using cmdSelect As New SqlCommand(strSQL, conDatabase)
						cmdSelect.CommandTimeout = 60
						cmdSelect.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlDataAdapter(cmdSelect)
							objDS = New clsDsGiftCardLog
							daAdapter.Fill(objDS, "GiftCardLog")
						End Using
					End Using
					conDatabase.Close()
				End Using

			Catch thEx As Threading.ThreadAbortException
				objTrace.Exception(thEx)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
			End Try

			GetDataSetLikeSort = objDS

		End Using

	End Function

	''' <summary>
	''' The data set version of the lookup by GiftCardLogID: the Guid is bound as a parameter, and a
	''' value that matches nothing leaves the "GiftCardLog" table empty.
	''' </summary>
	Friend Shared Function GetDataSet(guidGiftCardLogID As System.Guid) As clsDsGiftCardLog

		Using objTrace As New modPerformance.TraceObject

			Dim objDS As clsDsGiftCardLog
			Try
				Dim strSQL As String
				strSQL = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog] WHERE [GiftCardLogID] = @GiftCardLogID"

				Using conDatabase As New SqlConnection(modGlobals.g_strConnectionString)
					conDatabase.Open()
					Using cmdSelect As New SqlCommand(strSQL, conDatabase)
						cmdSelect.CommandTimeout = 60
						cmdSelect.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)
						Using daAdapter As New SqlDataAdapter(cmdSelect)
							objDS = New clsDsGiftCardLog
							daAdapter.Fill(objDS, "GiftCardLog")
						End Using
					End Using
					conDatabase.Close()
				End Using

			Catch thEx As Threading.ThreadAbortException
				objTrace.Exception(thEx)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' As in the other data set methods, the wrapped message carries the table name and
				' the original error text, with the original kept as InnerException.
				Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
			End Try

			GetDataSet = objDS

		End Using

	End Function

#End Region

End Class
