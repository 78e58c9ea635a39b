' Reads rows of the ProductType table into typed ADO.NET containers: either a whole
' clsDsProductType data set or a single clsDrProductType row. Every method runs the same
' six-column SELECT. It then adds an optional WHERE clause built from the names of caller-supplied
' SqlParameter objects and, in the Sort variants, an ORDER BY, before a SqlDataAdapter fills the
' result. The data-set methods open their own connection from modGlobals.g_strConnectionString,
' while the GetDataRow methods run on a connection the caller passes in and return only the first
' row or Nothing. Each method wraps its work in a modPerformance.TraceObject, reports any
' exception to it and rethrows as ApplicationException, except ThreadAbortException, which is
' rethrown unchanged.
Imports System.Data.SqlClient

''' -----------------------------------------------------------------------------
''' <summary>
'''     A Data Access Object (DAO) class which provides a strongly-typed interface to
'''     retrieve rows from the "ProductType" SQL Table.
''' </summary>
''' -----------------------------------------------------------------------------
Partial Public NotInheritable Class clsDbProductType
	''' <summary>
	''' Returns every row of ProductType, sorted by the caller's ORDER BY text, with no filter
	''' applied.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsProductType
		' The TraceObject lives for the whole call, including the Return, and is handed every
		' exception before that exception leaves the method.
		Using objMethodBase As New modPerformance.TraceObject()
			Dim objDsProductType As clsDsProductType
			Try
				' strOrderBy is appended verbatim and must be a complete ORDER BY list, such
				' as "[fldProductTypeOrder], [fldProductTypeDescription]".
				Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using sqlConnection As New SqlConnection(modGlobals.g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						' Sixty seconds replaces the SqlCommand default of thirty seconds for
						' running the query.
						sqlCommand.CommandTimeout = 60
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							objDsProductType = New clsDsProductType()
							' Passing "ProductType" makes the adapter load the result into the
							' data set's table of that name rather than a default "Table", which
							' is where callers of the typed data set look for the rows.
							sqlDataAdapter.Fill(objDsProductType, "ProductType")
						End Using
					End Using
					sqlConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objMethodBase.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				objMethodBase.Exception(ex)
				' Any other failure is wrapped with the table name and the original message, and
				' the original exception stays reachable through InnerException.
				Throw New ApplicationException("clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
			End Try
			' Reached only when the Try completed and the data set was assigned; on any failure
			' control leaves through a Throw instead.
			Return objDsProductType
		End Using
	End Function
	''' <summary>
	''' Returns the rows whose columns equal the given parameter values; with no parameters the
	''' query has no WHERE clause and returns the whole table.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsProductType
		Using objMethodBase As New modPerformance.TraceObject()
			Dim objDsProductType As clsDsProductType
			Try
				Const CONST_SP As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
				Dim asQuery As New List(Of String)
				Dim strSQL As String = CONST_SP
				Dim sp As SqlParameter
				' Each parameter name doubles as the column name, so parameters
				' @fldProductTypeActive and @fldProductTypeIsSubOp give "WHERE
				' [fldProductTypeActive] = @fldProductTypeActive AND [fldProductTypeIsSubOp] =
				' @fldProductTypeIsSubOp".
				For Each sp In aspParams
					' A name without the leading '@' throws here, but because the throw sits
					' inside the Try it reaches the caller wrapped again in the general "Error
					' retrieving data" ApplicationException.
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					Else
						' Trim removes '@' from both ends of the name, so only the bare column
						' name goes inside the brackets.
						asQuery.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					End If
				Next
				' With zero parameters the list stays empty and the WHERE keyword is skipped,
				' keeping the statement valid.
				If asQuery.Count > 0 Then
					strSQL &= " WHERE " & Join(asQuery.ToArray(), " AND ")
				End If

				Using sqlConnection As New SqlConnection(modGlobals.g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 60
						' The caller's own SqlParameter objects are attached to this command;
						' ADO.NET lets a parameter belong to only one parameter collection at a
						' time, so an instance still held by another command makes AddRange throw.
						sqlCommand.Parameters.AddRange(aspParams)
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							objDsProductType = New clsDsProductType()
							sqlDataAdapter.Fill(objDsProductType, "ProductType")
						End Using
					End Using
					sqlConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objMethodBase.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				objMethodBase.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
			End Try
			Return objDsProductType
		End Using
	End Function
	''' <summary>
	''' Combines the equality filter of the ParamArray GetDataSet with a caller-supplied ORDER BY;
	''' the WHERE clause is built first so the ORDER BY lands at the end of the statement.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductType
		Using objMethodBase As New modPerformance.TraceObject()
			Dim objDsProductType As clsDsProductType
			Try
				Const CONST_SP As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
				Dim asQuery As New List(Of String)
				Dim strSQL As String = CONST_SP
				Dim sp As SqlParameter
				For Each sp In aspParams
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					Else
						asQuery.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					End If
				Next
				If asQuery.Count > 0 Then
					strSQL &= " WHERE " & Join(asQuery.ToArray(), " AND ")
				End If
				' strOrderBy is appended verbatim, as in the unfiltered GetDataSetSort, with
				' "(SELECT NULL)" used when it is empty.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using sqlConnection As New SqlConnection(modGlobals.g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 60
						sqlCommand.Parameters.AddRange(aspParams)
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							objDsProductType = New clsDsProductType()
							sqlDataAdapter.Fill(objDsProductType, "ProductType")
						End Using
					End Using
					sqlConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objMethodBase.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				objMethodBase.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
			End Try
			Return objDsProductType
		End Using
	End Function
	''' <summary>
	''' Works like the ParamArray GetDataSet, except that string-valued parameters are matched with
	''' LIKE, so the caller puts any wildcards into the value itself.
	''' </summary>
	Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsProductType
		Using objMethodBase As New modPerformance.TraceObject()
			Dim objDsProductType As clsDsProductType
			Try
				Const CONST_SP As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
				Dim asQuery As New List(Of String)
				Dim strSQL As String = CONST_SP
				Dim sp As SqlParameter
				For Each sp In aspParams
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					Else
						' The test is on the runtime type of Value: a String such as "Ser%" gives
						' "[fldProductTypeDescription] LIKE @fldProductTypeDescription" and
						' matches descriptions beginning with "Ser", while an Integer, Boolean,
						' Nothing or DBNull.Value falls through to "=".
						If TypeOf sp.Value Is String Then
							asQuery.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
						Else
							asQuery.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
						End If
					End If
				Next
				If asQuery.Count > 0 Then
					strSQL &= " WHERE " & Join(asQuery.ToArray(), " AND ")
				End If

				Using sqlConnection As New SqlConnection(modGlobals.g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 60
						sqlCommand.Parameters.AddRange(aspParams)
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							objDsProductType = New clsDsProductType()
							sqlDataAdapter.Fill(objDsProductType, "ProductType")
						End Using
					End Using
					sqlConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objMethodBase.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				objMethodBase.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
			End Try
			Return objDsProductType
		End Using
	End Function
	''' <summary>
	''' Applies the LIKE-or-equals filtering of GetDataSetLike, then the ORDER BY handling of
	''' GetDataSetSort.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductType
		Using objMethodBase As New modPerformance.TraceObject()
			Dim objDsProductType As clsDsProductType
			Try
				Const CONST_SP As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
				Dim asQuery As New List(Of String)
				Dim strSQL As String = CONST_SP
				Dim sp As SqlParameter
				For Each sp In aspParams
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					Else
						If TypeOf sp.Value Is String Then
							asQuery.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
						Else
							asQuery.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
						End If
					End If
				Next
				If asQuery.Count > 0 Then
					strSQL &= " WHERE " & Join(asQuery.ToArray(), " AND ")
				End If
				' Appended after the WHERE clause; an empty strOrderBy yields "ORDER BY (SELECT
				' NULL)".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using sqlConnection As New SqlConnection(modGlobals.g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 60
						sqlCommand.Parameters.AddRange(aspParams)
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							objDsProductType = New clsDsProductType()
							sqlDataAdapter.Fill(objDsProductType, "ProductType")
						End Using
					End Using
					sqlConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objMethodBase.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				objMethodBase.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
			End Try
			Return objDsProductType
		End Using
	End Function
	''' <summary>
	''' Returns a data set holding the rows whose fldProductTypeID equals the given value; when
	''' nothing matches, the data set holds no rows rather than being Nothing.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal intfldProductTypeID As Integer) As clsDsProductType
		Using objMethodBase As New modPerformance.TraceObject()
			Dim objDsProductType As clsDsProductType
			Try
				Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] WHERE [fldProductTypeID] = @fldProductTypeID"
				Using sqlConnection As New SqlConnection(modGlobals.g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 60
						' AddWithValue infers the SQL type from the Integer, so the ID is sent as
						' an int parameter; passing 7 matches rows with fldProductTypeID = 7.
						sqlCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							objDsProductType = New clsDsProductType()
							sqlDataAdapter.Fill(objDsProductType, "ProductType")
						End Using
					End Using
					sqlConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objMethodBase.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				objMethodBase.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
			End Try
			Return objDsProductType
		End Using
	End Function
	''' <summary>
	''' Performs the single-ID lookup of GetDataSet(Integer) with the same ORDER BY handling as the
	''' other Sort methods.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal intfldProductTypeID As Integer) As clsDsProductType
		Using objMethodBase As New modPerformance.TraceObject()
			Dim objDsProductType As clsDsProductType
			Try
				' Only the sort text is concatenated into the statement; the ID still travels as
				' the @fldProductTypeID parameter.
				Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] WHERE [fldProductTypeID] = @fldProductTypeID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using sqlConnection As New SqlConnection(modGlobals.g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 60
						sqlCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							objDsProductType = New clsDsProductType()
							sqlDataAdapter.Fill(objDsProductType, "ProductType")
						End Using
					End Using
					sqlConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objMethodBase.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				objMethodBase.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
			End Try
			Return objDsProductType
		End Using
	End Function
	''' <summary>
	''' Runs the same query with the same parameter as GetDataSet(Integer); only the method name in
	''' the error message differs.
	''' </summary>
	Friend Shared Function GetRecord(ByVal intfldProductTypeID As Integer) As clsDsProductType
		Using objMethodBase As New modPerformance.TraceObject()
			Dim objDsProductType As clsDsProductType
			Try
				Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] WHERE [fldProductTypeID] = @fldProductTypeID"
				Using sqlConnection As New SqlConnection(modGlobals.g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 60
						sqlCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							objDsProductType = New clsDsProductType()
							sqlDataAdapter.Fill(objDsProductType, "ProductType")
						End Using
					End Using
					sqlConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objMethodBase.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				objMethodBase.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetRecord: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
			End Try
			Return objDsProductType
		End Using
	End Function
	''' <summary>
	''' Uses the same equality-filter building as the ParamArray GetDataSet, reported under the
	''' GetRecord name on failure.
	''' </summary>
	Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsProductType
		Using objMethodBase As New modPerformance.TraceObject()
			Dim objDsProductType As clsDsProductType
			Try
				Const CONST_SP As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
				Dim asQuery As New List(Of String)
				Dim strSQL As String = CONST_SP
				Dim sp As SqlParameter
				For Each sp In aspParams
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					Else
						asQuery.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					End If
				Next
				If asQuery.Count > 0 Then
					strSQL &= " WHERE " & Join(asQuery.ToArray(), " AND ")
				End If

				Using sqlConnection As New SqlConnection(modGlobals.g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 60
						sqlCommand.Parameters.AddRange(aspParams)
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							objDsProductType = New clsDsProductType()
							sqlDataAdapter.Fill(objDsProductType, "ProductType")
						End Using
					End Using
					sqlConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objMethodBase.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				objMethodBase.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetRecord: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
			End Try
			Return objDsProductType
		End Using
	End Function
	''' <summary>
	''' Uses the same LIKE-or-equals filter as GetDataSetLike, reported under the GetRecord name on
	''' failure.
	''' </summary>
	Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsProductType
		Using objMethodBase As New modPerformance.TraceObject()
			Dim objDsProductType As clsDsProductType
			Try
				Const CONST_SP As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
				Dim asQuery As New List(Of String)
				Dim strSQL As String = CONST_SP
				Dim sp As SqlParameter
				For Each sp In aspParams
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					Else
						' A String value turns the test into LIKE, so a pattern such as "%Van%"
						' can match several rows, and all of them are returned in the data set.
						If TypeOf sp.Value Is String Then
							asQuery.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
						Else
							asQuery.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
						End If
					End If
				Next
				If asQuery.Count > 0 Then
					strSQL &= " WHERE " & Join(asQuery.ToArray(), " AND ")
				End If

				Using sqlConnection As New SqlConnection(modGlobals.g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 60
						sqlCommand.Parameters.AddRange(aspParams)
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							objDsProductType = New clsDsProductType()
							sqlDataAdapter.Fill(objDsProductType, "ProductType")
						End Using
					End Using
					sqlConnection.Close()
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objMethodBase.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				objMethodBase.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetRecord: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
			End Try
			Return objDsProductType
		End Using
	End Function
	''' <summary>
	''' Returns the first row of the unfiltered table read over the caller's connection, or Nothing
	''' when the table is empty; without an ORDER BY, which row comes first is up to the server.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrProductType
		Using objMethodBase As New modPerformance.TraceObject()
			Dim drProductType As clsDrProductType = Nothing
			Try
				Const CONST_SP As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
				' The command runs on the caller's connection, and this method never opens, closes
				' or disposes it, so ownership stays with the caller.
				Using sqlCommand As New SqlCommand(CONST_SP, scConnection)
					sqlCommand.CommandTimeout = 60
					Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
						Using dtProductType As New clsDtProductType()
							' Fill opens a closed connection for the duration of the fill and
							' closes it again, and leaves an open one open, so the caller's
							' connection ends in the state it started in.
							sqlDataAdapter.Fill(dtProductType)
							' Only row 0 is kept; any further rows read by the fill are dropped
							' along with the table.
							If dtProductType.Rows.Count > 0 Then
								' The cast succeeds only if clsDtProductType creates
								' clsDrProductType rows; otherwise the InvalidCastException is
								' wrapped by the general handler.
								drProductType = CType(dtProductType.Rows(0), clsDrProductType)
							End If
						End Using
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objMethodBase.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				objMethodBase.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataRow: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
			End Try
			' Nothing signals that no row was found, so callers must check the result before using
			' it.
			Return drProductType
		End Using
	End Function
	''' <summary>
	''' Builds the same equality WHERE clause as the ParamArray GetDataSet, but runs it on the
	''' caller's connection and returns just the first matching row or Nothing.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrProductType
		Using objMethodBase As New modPerformance.TraceObject()
			Dim drProductType As clsDrProductType = Nothing
			Try
				Const CONST_SP As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
				Dim asQuery As New List(Of String)
				Dim strSQL As String = CONST_SP
				Dim sp As SqlParameter
				For Each sp In aspParams
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					Else
						asQuery.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					End If
				Next
				If asQuery.Count > 0 Then
					strSQL &= " WHERE " & Join(asQuery.ToArray(), " AND ")
				End If

				Using sqlCommand As New SqlCommand(strSQL, scConnection)
					sqlCommand.CommandTimeout = 60
					' The parameters are attached after the SQL text is final; every generated
					' placeholder must have a parameter of the same name, which holds because both
					' come from the same array.
					sqlCommand.Parameters.AddRange(aspParams)
					Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
						Using dtProductType As New clsDtProductType()
							sqlDataAdapter.Fill(dtProductType)
							If dtProductType.Rows.Count > 0 Then
								drProductType = CType(dtProductType.Rows(0), clsDrProductType)
							End If
						End Using
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objMethodBase.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				objMethodBase.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataRow: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
			End Try
			Return drProductType
		End Using
	End Function
	''' <summary>
	''' First-row counterpart of GetDataSetLike: string values are matched with LIKE and all others
	''' with equality, all on the caller's connection.
	''' </summary>
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrProductType
		Using objMethodBase As New modPerformance.TraceObject()
			Dim drProductType As clsDrProductType = Nothing
			Try
				Const CONST_SP As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
				Dim asQuery As New List(Of String)
				Dim strSQL As String = CONST_SP
				Dim sp As SqlParameter
				For Each sp In aspParams
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					Else
						' A pattern value such as "%Van%" may match many rows, yet only the first
						' one the server returns reaches the caller.
						If TypeOf sp.Value Is String Then
							asQuery.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
						Else
							asQuery.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
						End If
					End If
				Next
				If asQuery.Count > 0 Then
					strSQL &= " WHERE " & Join(asQuery.ToArray(), " AND ")
				End If

				Using sqlCommand As New SqlCommand(strSQL, scConnection)
					sqlCommand.CommandTimeout = 60
					sqlCommand.Parameters.AddRange(aspParams)
					Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
						Using dtProductType As New clsDtProductType()
							sqlDataAdapter.Fill(dtProductType)
							' An empty result leaves drProductType at its initial Nothing.
							If dtProductType.Rows.Count > 0 Then
								drProductType = CType(dtProductType.Rows(0), clsDrProductType)
							End If
						End Using
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				objMethodBase.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				objMethodBase.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataRow: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
			End Try
			Return drProductType
		End Using
	End Function
End Class
