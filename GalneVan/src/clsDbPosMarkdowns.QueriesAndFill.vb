' Reads rows of the PosMarkdowns table, always selecting the same five columns, into the typed
' clsDtPosMarkdowns table or clsDsPosMarkdowns data set, or into a caller-supplied DataSet. The
' GetDataTable, GetDataSet and GetRecord overloads run on the caller's SqlConnection and
' SqlTransaction, so the caller controls connection lifetime and transaction scope. The Fill
' overloads instead open and close their own connection from g_strConnectionString, with no
' transaction. Filters come from SqlParameter objects whose names double as column names, and sort
' text goes after ORDER BY. Every method wraps its work in a modPerformance.TraceObject, reports
' failures through it and rethrows them.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosMarkdowns

	#Region "Get DataTable"

	''' <summary>
	''' Returns the single-ID result as the typed clsDtPosMarkdowns DataTable rather than a DataSet.
	''' Only rows whose POSMarkdownID equals intPOSMarkdownID are returned, in the order given by
	''' strOrderBy.
	''' </summary>
	Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, intPOSMarkdownID As Integer) As clsDtPosMarkdowns
		Using Perf As New modPerformance.TraceObject()
			Try
				' SQL Server needs an expression after ORDER BY, so an empty or Nothing strOrderBy
				' falls back to "(SELECT NULL)". That keeps the statement valid but imposes no
				' particular row order.
				Dim strSQL As String = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					' AddWithValue infers the SQL type from the Integer argument, so the ID is
					' sent as an int parameter rather than spliced into the SQL text.
					cmCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)

					Using daDataAdapter As New SqlDataAdapter(cmCommand)
						Dim dtDataTable As New clsDtPosMarkdowns()
						' Filling the typed table directly, without a DataSet, lets the adapter
						' load rows into the clsDtPosMarkdowns columns; an ID with no match yields
						' an empty table, not Nothing.
						daDataAdapter.Fill(dtDataTable)
						Return dtDataTable
					End Using
				End Using
			Catch e1 As Threading.ThreadAbortException
				' Thread aborts are logged and rethrown unchanged so they are not wrapped as
				' ApplicationException below.
				Perf.Exception(e1)
				Throw
			Catch e2 As Exception
				Perf.Exception(e2)
				' Every other failure is logged and rethrown as an ApplicationException that keeps
				' the original as InnerException, so callers see one exception type with the root
				' cause attached.
				Throw New ApplicationException("clsDbPosMarkdowns.GetDataTable: Error retrieving data from table ""PosMarkdowns"": " & e2.Message, e2)
			End Try
		End Using
	End Function

	#End Region

	#Region "Get DataSet"

	''' <summary>
	''' Unfiltered, unsorted read of every row of PosMarkdowns into a new typed data set.
	''' </summary>
	Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsPosMarkdowns
		Using Perf As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"

				Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60

					Using daDataAdapter As New SqlDataAdapter(cmCommand)
						Dim dsDataSet As New clsDsPosMarkdowns()
						' Passing "PosMarkdowns" as the source table name makes the adapter fill
						' the data set's table of that name, creating it if the data set has none.
						daDataAdapter.Fill(dsDataSet, "PosMarkdowns")
						Return dsDataSet
					End Using
				End Using
			Catch e1 As Threading.ThreadAbortException
				Perf.Exception(e1)
				Throw
			Catch e2 As Exception
				Perf.Exception(e2)
				Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving data from table ""PosMarkdowns"": " & e2.Message, e2)
			End Try
		End Using
	End Function

	''' <summary>
	''' Same query as the unfiltered GetDataSet, but with rows sorted by strOrderBy. An empty value
	''' again gives "(SELECT NULL)" and no set order.
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsPosMarkdowns
		Using Perf As New modPerformance.TraceObject()
			Try
				' strOrderBy is placed into the SQL as raw text after ORDER BY.
				Dim strSQL As String = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60

					Using daDataAdapter As New SqlDataAdapter(cmCommand)
						Dim dsDataSet As New clsDsPosMarkdowns()
						daDataAdapter.Fill(dsDataSet, "PosMarkdowns")
						Return dsDataSet
					End Using
				End Using
			Catch e1 As Threading.ThreadAbortException
				Perf.Exception(e1)
				Throw
			Catch e2 As Exception
				Perf.Exception(e2)
				Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving data from table ""PosMarkdowns"": " & e2.Message, e2)
			End Try
		End Using
	End Function

	''' <summary>
	''' Builds an equality filter from the parameters: each parameter name, minus the "@", is taken
	''' as a column name. Conditions are joined with AND, so a row must match all of them. Passing
	''' no parameters returns the whole table.
	''' </summary>
	Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsPosMarkdowns
		Using Perf As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim lstWhere As New List(Of String)

				strSQL = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"
				For Each spParam In aspParams
					' This throw happens inside the Try, so the caller actually receives it
					' wrapped once more by the generic catch below.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' For example, a parameter named "@POSMarkdownType" becomes "[POSMarkdownType]
					' = @POSMarkdownType". Trim removes "@" from both ends of the name, and the
					' brackets let the name be used as a column identifier.
					lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				' With an empty ParamArray the list stays empty and no WHERE is added, so every
				' row is read.
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
				End If

				Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					' The same parameter objects whose names built the WHERE text are attached
					' here, so their values bind to the placeholders by name.
					cmCommand.Parameters.AddRange(aspParams)

					Using daDataAdapter As New SqlDataAdapter(cmCommand)
						Dim dsDataSet As New clsDsPosMarkdowns()
						daDataAdapter.Fill(dsDataSet, "PosMarkdowns")
						Return dsDataSet
					End Using
				End Using
			Catch e1 As Threading.ThreadAbortException
				Perf.Exception(e1)
				Throw
			Catch e2 As Exception
				Perf.Exception(e2)
				Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving data from table ""PosMarkdowns"": " & e2.Message, e2)
			End Try
		End Using
	End Function

	''' <summary>
	''' Combines the AND equality filter of the parameter overload with a caller-chosen sort; the
	''' WHERE clause is built first because ORDER BY must follow it in the statement.
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsPosMarkdowns
		Using Perf As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim lstWhere As New List(Of String)

				strSQL = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
				End If
				' Appended only after the optional WHERE, so with two parameters the text reads
				' "... WHERE [A] = @A AND [B] = @B ORDER BY ...", or "... ORDER BY (SELECT NULL)"
				' when no sort is given.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)

					Using daDataAdapter As New SqlDataAdapter(cmCommand)
						Dim dsDataSet As New clsDsPosMarkdowns()
						daDataAdapter.Fill(dsDataSet, "PosMarkdowns")
						Return dsDataSet
					End Using
				End Using
			Catch e1 As Threading.ThreadAbortException
				Perf.Exception(e1)
				Throw
			Catch e2 As Exception
				Perf.Exception(e2)
				Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving data from table ""PosMarkdowns"": " & e2.Message, e2)
			End Try
		End Using
	End Function

	''' <summary>
	''' Variant of the parameter filter that uses LIKE for string-valued parameters and equality for
	''' all others. Wildcards such as % must already be inside the string value, since none are
	''' added here.
	''' </summary>
	Friend Shared Function GetDataSetLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsPosMarkdowns
		Using Perf As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim lstWhere As New List(Of String)

				strSQL = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' The choice depends on the runtime type of Value. A String such as "Half%"
					' gives "[POSMarkdownName] LIKE @POSMarkdownName", while an Integer, Boolean,
					' DBNull or Nothing value gives "=".
					If TypeOf spParam.Value Is String Then
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
				End If

				Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)

					Using daDataAdapter As New SqlDataAdapter(cmCommand)
						Dim dsDataSet As New clsDsPosMarkdowns()
						daDataAdapter.Fill(dsDataSet, "PosMarkdowns")
						Return dsDataSet
					End Using
				End Using
			Catch e1 As Threading.ThreadAbortException
				Perf.Exception(e1)
				Throw
			Catch e2 As Exception
				Perf.Exception(e2)
				Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving data from table ""PosMarkdowns"": " & e2.Message, e2)
			End Try
		End Using
	End Function

	''' <summary>
	''' Same LIKE/equality filtering as GetDataSetLike, followed by the same ORDER BY handling as
	''' the other sort methods.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsPosMarkdowns
		Using Perf As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim lstWhere As New List(Of String)

				strSQL = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf spParam.Value Is String Then
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
				End If
				' Placed after the WHERE clause; an empty strOrderBy still yields a valid
				' statement through "(SELECT NULL)".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)

					Using daDataAdapter As New SqlDataAdapter(cmCommand)
						Dim dsDataSet As New clsDsPosMarkdowns()
						daDataAdapter.Fill(dsDataSet, "PosMarkdowns")
						Return dsDataSet
					End Using
				End Using
			Catch e1 As Threading.ThreadAbortException
				Perf.Exception(e1)
				Throw
			Catch e2 As Exception
				Perf.Exception(e2)
				Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving data from table ""PosMarkdowns"": " & e2.Message, e2)
			End Try
		End Using
	End Function

	#End Region

	#Region "Get Record"

	''' <summary>
	''' Loads the rows matching one POSMarkdownID into a typed data set; an ID with no match gives a
	''' data set whose PosMarkdowns table has no rows.
	''' </summary>
	Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, intPOSMarkdownID As Integer) As clsDsPosMarkdowns
		Using Perf As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID"

				Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)

					Using daDataAdapter As New SqlDataAdapter(cmCommand)
						Dim dsDataSet As New clsDsPosMarkdowns()
						daDataAdapter.Fill(dsDataSet, "PosMarkdowns")
						Return dsDataSet
					End Using
				End Using
			Catch e1 As Threading.ThreadAbortException
				Perf.Exception(e1)
				Throw
			Catch e2 As Exception
				Perf.Exception(e2)
				Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving data from table ""PosMarkdowns"": " & e2.Message, e2)
			End Try
		End Using
	End Function

	''' <summary>
	''' Runs the same SQL as the ID overload of GetDataSet and returns the same shape of result;
	''' only the method name in its error message differs.
	''' </summary>
	Friend Shared Function GetRecord(scConnection As SqlConnection, stTransaction As SqlTransaction, intPOSMarkdownID As Integer) As clsDsPosMarkdowns
		Using Perf As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID"

				Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)

					Using daDataAdapter As New SqlDataAdapter(cmCommand)
						Dim dsDataSet As New clsDsPosMarkdowns()
						daDataAdapter.Fill(dsDataSet, "PosMarkdowns")
						Return dsDataSet
					End Using
				End Using
			Catch e1 As Threading.ThreadAbortException
				Perf.Exception(e1)
				Throw
			Catch e2 As Exception
				Perf.Exception(e2)
				Throw New ApplicationException("clsDbPosMarkdowns.GetRecord: Error retrieving data from table ""PosMarkdowns"": " & e2.Message, e2)
			End Try
		End Using
	End Function

	''' <summary>
	''' Same AND equality filtering as the parameter overload of GetDataSet. Nothing limits the
	''' result to one row, so several matches all come back.
	''' </summary>
	Friend Shared Function GetRecord(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsPosMarkdowns
		Using Perf As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim lstWhere As New List(Of String)

				strSQL = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
				End If

				Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)

					Using daDataAdapter As New SqlDataAdapter(cmCommand)
						Dim dsDataSet As New clsDsPosMarkdowns()
						daDataAdapter.Fill(dsDataSet, "PosMarkdowns")
						Return dsDataSet
					End Using
				End Using
			Catch e1 As Threading.ThreadAbortException
				Perf.Exception(e1)
				Throw
			Catch e2 As Exception
				Perf.Exception(e2)
				Throw New ApplicationException("clsDbPosMarkdowns.GetRecord: Error retrieving data from table ""PosMarkdowns"": " & e2.Message, e2)
			End Try
		End Using
	End Function

	''' <summary>
	''' Same LIKE-for-strings filtering as GetDataSetLike, with its errors reported under the
	''' GetRecord name.
	''' </summary>
	Friend Shared Function GetRecordLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsPosMarkdowns
		Using Perf As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim lstWhere As New List(Of String)

				strSQL = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf spParam.Value Is String Then
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
				End If

				Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)

					Using daDataAdapter As New SqlDataAdapter(cmCommand)
						Dim dsDataSet As New clsDsPosMarkdowns()
						daDataAdapter.Fill(dsDataSet, "PosMarkdowns")
						Return dsDataSet
					End Using
				End Using
			Catch e1 As Threading.ThreadAbortException
				Perf.Exception(e1)
				Throw
			Catch e2 As Exception
				Perf.Exception(e2)
				Throw New ApplicationException("clsDbPosMarkdowns.GetRecord: Error retrieving data from table ""PosMarkdowns"": " & e2.Message, e2)
			End Try
		End Using
	End Function

	#End Region

	#Region "Fill"

	''' <summary>
	''' Fills the caller's DataSet rather than returning a new one, and manages its own connection
	''' instead of using one from the caller.
	''' </summary>
	Friend Shared Sub Fill(dsDataSet As DataSet)
		Using Perf As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"

				' The connection comes from the global g_strConnectionString and no transaction is
				' attached. The read therefore does not take part in any transaction the caller
				' has open elsewhere.
				Using cnConnection As New SqlConnection(g_strConnectionString)
					cnConnection.Open()
					Using cmCommand As New SqlCommand(strSQL, cnConnection)
						cmCommand.CommandTimeout = 60
						Using daDataAdapter As New SqlDataAdapter(cmCommand)
							' Rows go into the caller's table named "PosMarkdowns", which is
							' created if the DataSet lacks it; rows already in that table are not
							' cleared first.
							daDataAdapter.Fill(dsDataSet, "PosMarkdowns")
						End Using
					End Using
					' The explicit Close releases the connection as soon as the read ends; End
					' Using would also dispose it if an exception skipped this line.
					cnConnection.Close()
				End Using
			Catch e1 As Threading.ThreadAbortException
				Perf.Exception(e1)
				Throw
			Catch e2 As Exception
				Perf.Exception(e2)
				Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & e2.Message, e2)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Sorted form of Fill, with the same own-connection and fallback ORDER BY behaviour as the
	''' other sort methods.
	''' </summary>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String)
		Using Perf As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cnConnection As New SqlConnection(g_strConnectionString)
					cnConnection.Open()
					Using cmCommand As New SqlCommand(strSQL, cnConnection)
						cmCommand.CommandTimeout = 60
						Using daDataAdapter As New SqlDataAdapter(cmCommand)
							daDataAdapter.Fill(dsDataSet, "PosMarkdowns")
						End Using
					End Using
					cnConnection.Close()
				End Using
			Catch e1 As Threading.ThreadAbortException
				Perf.Exception(e1)
				Throw
			Catch e2 As Exception
				Perf.Exception(e2)
				Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & e2.Message, e2)
			End Try
		End Using
	End Sub

	Friend Shared Sub Fill(dsDataSet As DataSet, ParamArray aspParams() As SqlParameter)
		Using Perf As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim lstWhere As New List(Of String)

				strSQL = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
				End If

				Using cnConnection As New SqlConnection(g_strConnectionString)
					cnConnection.Open()
					Using cmCommand As New SqlCommand(strSQL, cnConnection)
						cmCommand.CommandTimeout = 60
						' The parameters are bound to this command only after the connection has
						' opened successfully; an invalid name has already failed above.
						cmCommand.Parameters.AddRange(aspParams)
						Using daDataAdapter As New SqlDataAdapter(cmCommand)
							daDataAdapter.Fill(dsDataSet, "PosMarkdowns")
						End Using
					End Using
					cnConnection.Close()
				End Using
			Catch e1 As Threading.ThreadAbortException
				Perf.Exception(e1)
				Throw
			Catch e2 As Exception
				Perf.Exception(e2)
				Throw New ApplicationException("clsDbPosMarkdowns.Fill: Error retrieving data from table ""PosMarkdowns"": " & e2.Message, e2)
			End Try
		End Using
	End Sub

	#End Region

End Class
