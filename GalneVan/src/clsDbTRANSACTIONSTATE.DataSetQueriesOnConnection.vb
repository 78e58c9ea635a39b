' Reads rows of the TRANSACTIONSTATE table over a SqlConnection supplied by the caller and returns
' them in a typed clsDtTRANSACTIONSTATE DataTable or a clsDsTRANSACTIONSTATE DataSet. Every
' function selects the same three columns and differs only in how it builds the WHERE and ORDER BY
' clauses. The "Like" variants turn string-valued parameters into LIKE tests. The other parameter
' variants always test for equality. The ID variants filter on fldTransactionStateID alone. All of
' them share one pattern: build the SQL, run it through a SqlDataAdapter with a 5-second timeout,
' and either rethrow a thread abort unchanged or wrap any other failure in an
' ApplicationException.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbTRANSACTIONSTATE

#Region " DataTable-Like Retrieval Functions "

	''' <summary>
	''' Builds a filtered SELECT from the caller's parameters, one condition per parameter, and
	''' fills a new typed DataTable. Each parameter name, minus its '@', must be a column of
	''' TRANSACTIONSTATE. Passing no parameters returns every row.
	''' </summary>
	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtTRANSACTIONSTATE
		Using zz As New TraceObject
			Try
				Dim strSelect As String
				' Collects one condition per parameter. The conditions are later joined with AND,
				' so a row must satisfy all of them.
				Dim saWhere As List(Of String) = New List(Of String)
				strSelect = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"
				For Each spParam As SqlParameter In aspParams
					' This check runs inside the Try, so the ApplicationException it throws is
					' caught by the general handler below and rethrown wrapped, with the "Error
					' retrieving data" prefix added in front of this message.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' The test is on the runtime type of Value, not on SqlDbType. A string value
					' selects LIKE, so the caller's own wildcards apply. Any other type, such as
					' Int64 or Boolean, falls through to an exact comparison.
					If TypeOf (spParam.Value) Is String Then
						' Trim strips '@' from both ends of the name to get the column. For
						' example, "@fldTransactionStateDescription" with value "Pend%" yields
						' "[fldTransactionStateDescription] LIKE @fldTransactionStateDescription",
						' which matches descriptions starting with "Pend".
						saWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						' Non-string values compare with "=". For example,
						' "@fldTransactionStateActive" set to True yields
						' "[fldTransactionStateActive] = @fldTransactionStateActive".
						saWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				' With an empty ParamArray the list stays empty and no WHERE is appended, so the
				' query reads the whole table.
				If saWhere.Count > 0 Then
					strSelect &= " WHERE " & Join(saWhere.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSelect, scConnection)
					' The timeout is in seconds. A query that runs longer fails and reaches the
					' general handler as a wrapped exception.
					scCommand.CommandTimeout = 5
					' The caller's own SqlParameter objects are attached unchanged. Their names
					' must match the placeholders written into the WHERE text above, or SQL Server
					' reports an undeclared variable.
					scCommand.Parameters.AddRange(aspParams)

					Using daAdapter As New SqlDataAdapter(scCommand)
						Dim dtTable As New clsDtTRANSACTIONSTATE()
						' Fill opens the connection if it is closed and closes it again
						' afterwards. A connection that was already open is left open, so it can
						' be shared with other calls.
						daAdapter.Fill(dtTable)
						Return dtTable
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				zz.Exception(ex)
				' A bare Throw rethrows the thread abort with its original stack, so the abort is
				' never disguised as a data error.
				Throw
			Catch ex As Exception
				zz.Exception(ex)
				' Every other failure, including the missing-'@' check above, is rethrown as an
				' ApplicationException. The original exception is kept as InnerException, and its
				' message is appended.
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Same WHERE building as GetDataTableLike, with an ORDER BY added after the filter. strOrderBy
	''' must be non-empty, because ORDER BY is always appended.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtTRANSACTIONSTATE
		Using zz As New TraceObject
			Try
				Dim strSelect As String
                Dim saWhere As List(Of String) = New List(Of String)
                strSelect = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf (spParam.Value) Is String Then
						saWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						saWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				If saWhere.Count > 0 Then
					strSelect &= " WHERE " & Join(saWhere.ToArray, " AND ")
				End If
				' strOrderBy is inserted verbatim, so it must be valid SQL sort text such as
				' "[fldTransactionStateDescription] DESC". An empty string leaves a bare "ORDER
				' BY", which fails with a syntax error and is wrapped below.
				strSelect &= " ORDER BY " & strOrderBy

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddRange(aspParams)

					Using daAdapter As New SqlDataAdapter(scCommand)
						Dim dtTable As New clsDtTRANSACTIONSTATE()
						daAdapter.Fill(dtTable)
						Return dtTable
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				zz.Exception(ex)
				Throw
			Catch ex As Exception
				zz.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function

#End Region

#Region " DataTable Retrieval Functions "

	''' <summary>
	''' Returns the rows whose fldTransactionStateID equals the given value in a typed DataTable. An
	''' ID with no match gives an empty table rather than an error.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal lngfldTransactionStateID As Int64) As clsDtTRANSACTIONSTATE
		Using zz As New TraceObject
			Try
				Dim strSelect As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE] WHERE [fldTransactionStateID] = @fldTransactionStateID"

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 5
					' AddWithValue infers the SQL type from the Int64 argument, so the ID is sent
					' as a bigint parameter.
					scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

					Using daAdapter As New SqlDataAdapter(scCommand)
						Dim dtTable As New clsDtTRANSACTIONSTATE()
						daAdapter.Fill(dtTable)
						Return dtTable
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				zz.Exception(ex)
				Throw
			Catch ex As Exception
				zz.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function


	''' <summary>
	''' Same single-ID filter as GetDataTable, followed by the caller's ORDER BY text. The sort only
	''' changes the order when several rows share the ID.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldTransactionStateID As Int64) As clsDtTRANSACTIONSTATE
		Using zz As New TraceObject
			Try
				Dim strSelect As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE] WHERE [fldTransactionStateID] = @fldTransactionStateID ORDER BY " & strOrderBy

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

					Using daAdapter As New SqlDataAdapter(scCommand)
						Dim dtTable As New clsDtTRANSACTIONSTATE()
						daAdapter.Fill(dtTable)
						Return dtTable
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				zz.Exception(ex)
				Throw
			Catch ex As Exception
				zz.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function

#End Region

#Region " DataSet Retrieval Functions "

	''' <summary>
	''' Reads the whole table, with no filter and no parameters, into a new typed DataSet.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsTRANSACTIONSTATE
		Using zz As New TraceObject
			Try
				Dim strSelect As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 5

					Using daAdapter As New SqlDataAdapter(scCommand)
						Dim dsDataSet As New clsDsTRANSACTIONSTATE()
						' The table name tells Fill which DataTable in the DataSet receives the
						' rows. If the DataSet has no table by that name, Fill creates one.
						daAdapter.Fill(dsDataSet, "TRANSACTIONSTATE")
						Return dsDataSet
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				zz.Exception(ex)
				Throw
			Catch ex As Exception
				zz.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function


	''' <summary>
	''' Whole-table read like GetDataSet, with the caller's sort text appended verbatim after ORDER
	''' BY.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsTRANSACTIONSTATE
		Using zz As New TraceObject
			Try
				Dim strSelect As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE] ORDER BY " & strOrderBy

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 5

					Using daAdapter As New SqlDataAdapter(scCommand)
						Dim dsDataSet As New clsDsTRANSACTIONSTATE()
						daAdapter.Fill(dsDataSet, "TRANSACTIONSTATE")
						Return dsDataSet
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				zz.Exception(ex)
				Throw
			Catch ex As Exception
				zz.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function


	''' <summary>
	''' Parameter overload of GetDataSet. Unlike the Like variants, every parameter becomes an exact
	''' "=" test, whatever the type of its value.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsTRANSACTIONSTATE
		Using zz As New TraceObject
			Try
				Dim strSelect As String
                Dim saWhere As List(Of String) = New List(Of String)
                strSelect = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Strings are compared with "=" here too, so a value such as "Pend%" matches
					' only that literal text, not a prefix.
					saWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next spParam
				If saWhere.Count > 0 Then
					strSelect &= " WHERE " & Join(saWhere.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddRange(aspParams)

					Using daAdapter As New SqlDataAdapter(scCommand)
						Dim dsDataSet As New clsDsTRANSACTIONSTATE()
						daAdapter.Fill(dsDataSet, "TRANSACTIONSTATE")
						Return dsDataSet
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				zz.Exception(ex)
				Throw
			Catch ex As Exception
				zz.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function


	''' <summary>
	''' Equality filter as in the parameter overload of GetDataSet, followed by the caller's ORDER
	''' BY text.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsTRANSACTIONSTATE
		Using zz As New TraceObject
			Try
				Dim strSelect As String
                Dim saWhere As List(Of String) = New List(Of String)
                strSelect = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					saWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next spParam
				If saWhere.Count > 0 Then
					strSelect &= " WHERE " & Join(saWhere.ToArray, " AND ")
				End If
				' Appended after the WHERE clause because SQL requires ORDER BY to come last.
				strSelect &= " ORDER BY " & strOrderBy

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddRange(aspParams)

					Using daAdapter As New SqlDataAdapter(scCommand)
						Dim dsDataSet As New clsDsTRANSACTIONSTATE()
						daAdapter.Fill(dsDataSet, "TRANSACTIONSTATE")
						Return dsDataSet
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				zz.Exception(ex)
				Throw
			Catch ex As Exception
				zz.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function

#End Region

#Region " DataSet-Like Retrieval Functions "

	''' <summary>
	''' DataSet counterpart of GetDataTableLike. String values produce LIKE tests and all other
	''' values produce "=" tests. The rows land in the table named TRANSACTIONSTATE.
	''' </summary>
	Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsTRANSACTIONSTATE
		Using zz As New TraceObject
			Try
				Dim strSelect As String
                Dim saWhere As List(Of String) = New List(Of String)
                strSelect = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Same type test as in GetDataTableLike, so a string value containing no
					' wildcard behaves like an exact match.
					If TypeOf (spParam.Value) Is String Then
						saWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						saWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				If saWhere.Count > 0 Then
					strSelect &= " WHERE " & Join(saWhere.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddRange(aspParams)

					Using daAdapter As New SqlDataAdapter(scCommand)
						Dim dsDataSet As New clsDsTRANSACTIONSTATE()
						daAdapter.Fill(dsDataSet, "TRANSACTIONSTATE")
						Return dsDataSet
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				zz.Exception(ex)
				Throw
			Catch ex As Exception
				zz.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function


	''' <summary>
	''' Combines GetDataSetLike's filter with the caller's sort text.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsTRANSACTIONSTATE
		Using zz As New TraceObject
			Try
				Dim strSelect As String
                Dim saWhere As List(Of String) = New List(Of String)
                strSelect = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf (spParam.Value) Is String Then
						saWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						saWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				If saWhere.Count > 0 Then
					strSelect &= " WHERE " & Join(saWhere.ToArray, " AND ")
				End If
				' Appended only after all LIKE and "=" conditions have been joined, so the sort
				' applies to the filtered rows.
				strSelect &= " ORDER BY " & strOrderBy

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddRange(aspParams)

					Using daAdapter As New SqlDataAdapter(scCommand)
						Dim dsDataSet As New clsDsTRANSACTIONSTATE()
						daAdapter.Fill(dsDataSet, "TRANSACTIONSTATE")
						Return dsDataSet
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				zz.Exception(ex)
				Throw
			Catch ex As Exception
				zz.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function

#End Region

#Region " Single-Record DataSet Retrieval Functions "

	''' <summary>
	''' Single-ID overload of GetDataSet. It produces the same query as GetDataTable but returns a
	''' DataSet.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal lngfldTransactionStateID As Int64) As clsDsTRANSACTIONSTATE
		Using zz As New TraceObject
			Try
				Dim strSelect As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE] WHERE [fldTransactionStateID] = @fldTransactionStateID"

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

					Using daAdapter As New SqlDataAdapter(scCommand)
						Dim dsDataSet As New clsDsTRANSACTIONSTATE()
						daAdapter.Fill(dsDataSet, "TRANSACTIONSTATE")
						Return dsDataSet
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				zz.Exception(ex)
				Throw
			Catch ex As Exception
				zz.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function


	''' <summary>
	''' Single-ID DataSet read with the caller's ORDER BY text appended to the filtered query.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldTransactionStateID As Int64) As clsDsTRANSACTIONSTATE
		Using zz As New TraceObject
			Try
				Dim strSelect As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE] WHERE [fldTransactionStateID] = @fldTransactionStateID ORDER BY " & strOrderBy

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

					Using daAdapter As New SqlDataAdapter(scCommand)
						Dim dsDataSet As New clsDsTRANSACTIONSTATE()
						daAdapter.Fill(dsDataSet, "TRANSACTIONSTATE")
						Return dsDataSet
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				zz.Exception(ex)
				Throw
			Catch ex As Exception
				zz.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function

#End Region

#Region " Retrieving A Single Record Using DataSet "

	''' <summary>
	''' Runs the same ID query as the single-ID GetDataSet and differs only in the text of its error
	''' message. The number of returned rows is not checked, so an unmatched ID gives an empty
	''' table.
	''' </summary>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal lngfldTransactionStateID As Int64) As clsDsTRANSACTIONSTATE
		Using zz As New TraceObject
			Try
				Dim strSelect As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE] WHERE [fldTransactionStateID] = @fldTransactionStateID"

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

					Using daAdapter As New SqlDataAdapter(scCommand)
						Dim dsDataSet As New clsDsTRANSACTIONSTATE()
						daAdapter.Fill(dsDataSet, "TRANSACTIONSTATE")
						' The Using blocks dispose the adapter and command as the function
						' returns. The filled DataSet holds no link to them and stays usable.
						Return dsDataSet
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				zz.Exception(ex)
				Throw
			Catch ex As Exception
				zz.Exception(ex)
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetRecord: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function


	''' <summary>
	''' Parameter form of GetRecord, building equality-only conditions exactly as the parameter
	''' overload of GetDataSet does. With no parameters it returns the whole table.
	''' </summary>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsTRANSACTIONSTATE
		Using zz As New TraceObject
			Try
				Dim strSelect As String
                Dim saWhere As List(Of String) = New List(Of String)
                strSelect = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Each '@name' becomes "[name] = @name". Two parameters are therefore joined
					' as, for example, "[fldTransactionStateID] = @fldTransactionStateID AND
					' [fldTransactionStateActive] = @fldTransactionStateActive".
					saWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next spParam
				If saWhere.Count > 0 Then
					strSelect &= " WHERE " & Join(saWhere.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddRange(aspParams)

					Using daAdapter As New SqlDataAdapter(scCommand)
						Dim dsDataSet As New clsDsTRANSACTIONSTATE()
						daAdapter.Fill(dsDataSet, "TRANSACTIONSTATE")
						Return dsDataSet
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				zz.Exception(ex)
				Throw
			Catch ex As Exception
				zz.Exception(ex)
				' The message is prefixed with "GetRecord" so that failures here can be told apart
				' from the GetDataSet paths, which run identical SQL.
				Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetRecord: Error retrieving data from table ""TRANSACTIONSTATE"": " & ex.Message, ex)
			End Try
		End Using
	End Function

#End Region

End Class
