Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbPosPriceBreakQuantity

	''' <summary>
	''' Retrieves at most one row by primary key on a connection that is opened here and closed
	''' again before returning. An unknown key adds no rows and raises no error.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidPriceBreakQuantityID As Guid)
		Using LogPerf As New GalneVan.modPerformance.TraceObject
			Try
				Dim strSelectCmd As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"
				Using scDbConn As New SqlConnection(g_strConnectionString)
					scDbConn.Open()
					Using scCommand As New SqlCommand(strSelectCmd, scDbConn)
						' This allows 60 seconds instead of the 30-second default. A query running
						' longer raises SqlException, which is wrapped below.
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							' Fill appends rows to an existing "PosPriceBreakQuantity" table in
							' the data set. Unless that table has a primary key, calling this
							' twice with the same data set leaves duplicate rows.
							sdaDataAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")
						End Using
					End Using
					scDbConn.Close()
				End Using
			Catch oExcept As System.Threading.ThreadAbortException
				LogPerf.Exception(oExcept)
				Throw

			Catch oExcept As Exception
				LogPerf.Exception(oExcept)
				' Every other failure is logged and rethrown wrapped, with the original kept as
				' InnerException. This includes the parameter-name check in the filtered
				' overloads.
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & oExcept.Message, oExcept)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Retrieves rows from the PosPriceBreakQuantity table ordered by a specified SQL-valid ordering.
	''' </summary>
	''' <param name="dsDataSet">Untyped data set to be filled with table data.</param>
	''' <param name="strOrderBy">SQL-valid ordering field names (SQL syntax follows ORDER BY clause).</param>
	''' <param name="guidPriceBreakQuantityID">Primary key.</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal guidPriceBreakQuantityID As Guid)
		Using LogPerf As New GalneVan.modPerformance.TraceObject
			Try
				' A key filter returns at most one row, so the ordering has no visible effect.
				' strOrderBy must still be valid SQL for the query to run.
				Dim strSelectCmd As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scDbConn As New SqlConnection(g_strConnectionString)
					scDbConn.Open()
					Using scCommand As New SqlCommand(strSelectCmd, scDbConn)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							sdaDataAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")
						End Using
					End Using
					' Close runs only when Fill succeeds. On failure, leaving the Using block
					' still closes the connection before the exception reaches the handlers.
					scDbConn.Close()
				End Using
			Catch oExcept As System.Threading.ThreadAbortException
				LogPerf.Exception(oExcept)
				Throw

			Catch oExcept As Exception
				LogPerf.Exception(oExcept)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & oExcept.Message, oExcept)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Retrieves rows from the PosPriceBreakQuantity table.
	''' </summary>
	''' <param name="dsDataSet">Untyped data set to be filled with table data.</param>
	''' <param name="scConnection">An alread opened SqlConnection instance.</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
		Using LogPerf As New GalneVan.modPerformance.TraceObject
			Try
				Dim strSelectCmd As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				' The connection is used as given. It must already be open, it is not closed here,
				' and it must not have a pending transaction (use the overloads taking a
				' SqlTransaction for that).
				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")
					End Using
				End Using

			Catch oExcept As System.Threading.ThreadAbortException
				LogPerf.Exception(oExcept)
				Throw

			Catch oExcept As Exception
				LogPerf.Exception(oExcept)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & oExcept.Message, oExcept)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Retrieves rows from the PosPriceBreakQuantity table ordered by a specified SQL-valid ordering.
	''' </summary>
	''' <param name="dsDataSet">Untyped data set to be filled with table data.</param>
	''' <param name="strOrderBy">SQL-valid ordering field names (SQL syntax follows ORDER BY clause).</param>
	''' <param name="scConnection">An alread opened SqlConnection instance.</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
		Using LogPerf As New GalneVan.modPerformance.TraceObject
			Try
				' Without a WHERE clause every row comes back in the given order. strOrderBy goes
				' in verbatim after ORDER BY and must name columns of this table, or the query
				' fails when it executes.
				Dim strSelectCmd As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")
					End Using
				End Using

			Catch oExcept As System.Threading.ThreadAbortException
				LogPerf.Exception(oExcept)
				Throw

			Catch oExcept As Exception
				LogPerf.Exception(oExcept)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & oExcept.Message, oExcept)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Retrieves rows from the PosPriceBreakQuantity table filtered according to selected WHERE clause parameters.
	''' </summary>
	''' <param name="dsDataSet">Untyped data set to be filled with table data.</param>
	''' <param name="scConnection">An alread opened SqlConnection instance.</param>
	''' <param name="aspParams">Dynamic array of SqlParameters. Parameter names correspond to table field names, and data types must match. Parameter names are prefixed by a leading @ character, but are otherwise identical to the table field names.</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())
		Using LogPerf As New GalneVan.modPerformance.TraceObject
			Try
				Dim asWhere As New List(Of String)
				Dim strSelectCmd As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				For Each spParam As SqlParameter In aspParams
					' Column names are derived from parameter names, so the leading '@' is
					' required before it is stripped. For example, "@PriceBreakID" becomes
					' "[PriceBreakID] = @PriceBreakID". A name that is not a column of this table
					' makes the server reject the query, and that failure surfaces as the wrapped
					' ApplicationException below.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				' With an empty parameter array no WHERE clause is added and every row is
				' returned. Conditions are joined with AND, so all must match. For example, two
				' parameters give "WHERE [PriceBreakID] = @PriceBreakID AND [Active] = @Active". A
				' duplicated name repeats the condition and adds the same variable twice, which
				' the server rejects.
				If asWhere.Count > 0 Then strSelectCmd &= " WHERE " & Join(asWhere.ToArray, " AND ")

				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60
					' The caller's SqlParameter objects are attached to this command as they are.
					' SqlParameterCollection refuses a parameter that is already held by another
					' collection, so each call needs its own parameter instances.
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")
					End Using
				End Using

			Catch oExcept As System.Threading.ThreadAbortException
				LogPerf.Exception(oExcept)
				Throw

			Catch oExcept As Exception
				LogPerf.Exception(oExcept)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & oExcept.Message, oExcept)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Retrieves rows from the PosPriceBreakQuantity table filtered according to selected WHERE clause parameters and ordered by a specified SQL-valid ordering.
	''' </summary>
	''' <param name="dsDataSet">Untyped data set to be filled with table data.</param>
	''' <param name="scConnection">An alread opened SqlConnection instance.</param>
	''' <param name="strOrderBy">SQL-valid ordering field names (SQL syntax follows ORDER BY clause).</param>
	''' <param name="aspParams">Dynamic array of SqlParameters. Parameter names correspond to table field names, and data types must match. Parameter names are prefixed by a leading @ character, but are otherwise identical to the table field names.</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())
		Using LogPerf As New GalneVan.modPerformance.TraceObject
			Try
				Dim asWhere As New List(Of String)
				Dim strSelectCmd As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If asWhere.Count > 0 Then strSelectCmd &= " WHERE " & Join(asWhere.ToArray, " AND ")
				' ORDER BY has to follow the WHERE clause, so it is appended only after the
				' conditions. strOrderBy is inserted verbatim, so an invalid value fails
				' when the command executes and is wrapped below.
				strSelectCmd &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")
					End Using
				End Using

			Catch oExcept As System.Threading.ThreadAbortException
				LogPerf.Exception(oExcept)
				Throw

			Catch oExcept As Exception
				LogPerf.Exception(oExcept)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & oExcept.Message, oExcept)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Retrieves rows from the PosPriceBreakQuantity table filtered according to selected WHERE clause parameters using the LIKE operator. Specified parameters are expected to be strings
	''' </summary>
	''' <param name="dsDataSet">Untyped data set to be filled with table data.</param>
	''' <param name="scConnection">An alread opened SqlConnection instance.</param>
	''' <param name="aspParams">Dynamic array of SqlParameters. Parameter names correspond to table field names, and data types must match for potential exact values and use LIKE operator if SqlParameter is defined as string. Parameter names are prefixed by a leading @ character, but are otherwise identical to the table field names.</param>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())
		Using LogPerf As New GalneVan.modPerformance.TraceObject
			Try
				Dim asWhere As New List(Of String)
				Dim strSelectCmd As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' The choice between LIKE and = follows the runtime type of Value, not
					' SqlDbType. Only a String value gets LIKE, and the caller must supply any %
					' or _ wildcards; a string without them matches exactly. A DBNull value gets
					' "= @Name", which matches no rows under the default ANSI_NULLS setting.
					If TypeOf (spParam.Value) Is String Then
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If asWhere.Count > 0 Then strSelectCmd &= " WHERE " & Join(asWhere.ToArray, " AND ")

				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")
					End Using
				End Using

			Catch oExcept As System.Threading.ThreadAbortException
				LogPerf.Exception(oExcept)
				Throw

			Catch oExcept As Exception
				LogPerf.Exception(oExcept)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & oExcept.Message, oExcept)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Retrieves rows from the PosPriceBreakQuantity table filtered according to selected WHERE clause parameters using the LIKE operator and ordered by a specified SQL-valid ordering. Specified parameters are expected to be strings
	''' </summary>
	''' <param name="dsDataSet">Untyped data set to be filled with table data.</param>
	''' <param name="scConnection">An alread opened SqlConnection instance.</param>
	''' <param name="strOrderBy">SQL-valid ordering field names (SQL syntax follows ORDER BY clause).</param>
	''' <param name="aspParams">Dynamic array of SqlParameters. Parameter names correspond to table field names, and data types must match for potential exact values and use LIKE operator if SqlParameter is defined as string. Parameter names are prefixed by a leading @ character, but are otherwise identical to the table field names.</param>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())
		Using LogPerf As New GalneVan.modPerformance.TraceObject
			Try
				Dim asWhere As New List(Of String)
				Dim strSelectCmd As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Mixed parameters are allowed. For example, a String "@PriceBreakID" value
					' and a Boolean "@Active" value give "[PriceBreakID] LIKE @PriceBreakID AND
					' [Active] = @Active".
					If TypeOf (spParam.Value) Is String Then
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If asWhere.Count > 0 Then strSelectCmd &= " WHERE " & Join(asWhere.ToArray, " AND ")
				' Ordering is appended last so it follows any WHERE clause. With no parameters,
				' the statement is a plain ordered select of the whole table.
				strSelectCmd &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")
					End Using
				End Using

			Catch oExcept As System.Threading.ThreadAbortException
				LogPerf.Exception(oExcept)
				Throw

			Catch oExcept As Exception
				LogPerf.Exception(oExcept)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & oExcept.Message, oExcept)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Retrieves rows from the PosPriceBreakQuantity table.
	''' </summary>
	''' <param name="dsDataSet">Untyped data set to be filled with table data.</param>
	''' <param name="scConnection">An alread opened SqlConnection instance.</param>
	''' <param name="guidPriceBreakQuantityID">Primary key.</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal guidPriceBreakQuantityID As Guid)
		Using LogPerf As New GalneVan.modPerformance.TraceObject
			Try
				Dim strSelectCmd As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"

				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60
					' Unlike the Guid overload that opens its own connection, this one runs on the
					' caller's open connection and leaves it open afterwards.
					scCommand.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")
					End Using
				End Using

			Catch oExcept As System.Threading.ThreadAbortException
				LogPerf.Exception(oExcept)
				Throw

			Catch oExcept As Exception
				LogPerf.Exception(oExcept)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & oExcept.Message, oExcept)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Retrieves rows from the PosPriceBreakQuantity table ordered by a specified SQL-valid ordering.
	''' </summary>
	''' <param name="dsDataSet">Untyped data set to be filled with table data.</param>
	''' <param name="strOrderBy">SQL-valid ordering field names (SQL syntax follows ORDER BY clause).</param>
	''' <param name="scConnection">An alread opened SqlConnection instance.</param>
	''' <param name="guidPriceBreakQuantityID">Primary key.</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidPriceBreakQuantityID As Guid)
		Using LogPerf As New GalneVan.modPerformance.TraceObject
			Try
				Dim strSelectCmd As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")
					End Using
				End Using

			Catch oExcept As System.Threading.ThreadAbortException
				LogPerf.Exception(oExcept)
				Throw

			Catch oExcept As Exception
				LogPerf.Exception(oExcept)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & oExcept.Message, oExcept)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Retrieves rows from the PosPriceBreakQuantity table.
	''' </summary>
	''' <param name="dsDataSet">Untyped data set to be filled with table data.</param>
	''' <param name="scConnection">An alread opened SqlConnection instance.</param>
	''' <param name="stTransaction">Pending local transaction.</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		Using LogPerf As New GalneVan.modPerformance.TraceObject
			Try
				Dim strSelectCmd As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				' A connection with a pending transaction requires every command on it to carry
				' that transaction, or SqlCommand throws InvalidOperationException. That is why
				' these overloads accept the transaction alongside the connection.
				Using scCommand As New SqlCommand(strSelectCmd, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")
					End Using
				End Using

			Catch oExcept As System.Threading.ThreadAbortException
				LogPerf.Exception(oExcept)
				Throw

			Catch oExcept As Exception
				LogPerf.Exception(oExcept)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & oExcept.Message, oExcept)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Retrieves rows from the PosPriceBreakQuantity table ordered by a specified SQL-valid ordering.
	''' </summary>
	''' <param name="dsDataSet">Untyped data set to be filled with table data.</param>
	''' <param name="strOrderBy">SQL-valid ordering field names (SQL syntax follows ORDER BY clause).</param>
	''' <param name="scConnection">An alread opened SqlConnection instance.</param>
	''' <param name="stTransaction">Pending local transaction.</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		Using LogPerf As New GalneVan.modPerformance.TraceObject
			Try
				Dim strSelectCmd As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Ordering over the whole table runs inside the caller's transaction, so it sees
				' that transaction's uncommitted changes.
				Using scCommand As New SqlCommand(strSelectCmd, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")
					End Using
				End Using

			Catch oExcept As System.Threading.ThreadAbortException
				LogPerf.Exception(oExcept)
				Throw

			Catch oExcept As Exception
				LogPerf.Exception(oExcept)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & oExcept.Message, oExcept)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Retrieves rows from the PosPriceBreakQuantity table filtered according to selected WHERE clause parameters.
	''' </summary>
	''' <param name="dsDataSet">Untyped data set to be filled with table data.</param>
	''' <param name="scConnection">An alread opened SqlConnection instance.</param>
	''' <param name="stTransaction">Pending local transaction.</param>
	''' <param name="aspParams">Dynamic array of SqlParameters. Parameter names correspond to table field names, and data types must match. Parameter names are prefixed by a leading @ character, but are otherwise identical to the table field names.</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
		Using LogPerf As New GalneVan.modPerformance.TraceObject
			Try
				Dim asWhere As New List(Of String)
				Dim strSelectCmd As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If asWhere.Count > 0 Then strSelectCmd &= " WHERE " & Join(asWhere.ToArray, " AND ")

				' The transaction must be the one pending on scConnection; a different or
				' completed transaction makes SqlCommand refuse to execute.
				Using scCommand As New SqlCommand(strSelectCmd, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")
					End Using
				End Using

			Catch oExcept As System.Threading.ThreadAbortException
				LogPerf.Exception(oExcept)
				Throw

			Catch oExcept As Exception
				LogPerf.Exception(oExcept)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & oExcept.Message, oExcept)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Retrieves rows from the PosPriceBreakQuantity table filtered according to selected WHERE clause parameters and ordered by a specified SQL-valid ordering.
	''' </summary>
	''' <param name="dsDataSet">Untyped data set to be filled with table data.</param>
	''' <param name="strOrderBy">SQL-valid ordering field names (SQL syntax follows ORDER BY clause).</param>
	''' <param name="scConnection">An alread opened SqlConnection instance.</param>
	''' <param name="stTransaction">Pending local transaction.</param>
	''' <param name="aspParams">Dynamic array of SqlParameters. Parameter names correspond to table field names, and data types must match. Parameter names are prefixed by a leading @ character, but are otherwise identical to the table field names.</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
		Using LogPerf As New GalneVan.modPerformance.TraceObject
			Try
				Dim asWhere As New List(Of String)
				Dim strSelectCmd As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If asWhere.Count > 0 Then strSelectCmd &= " WHERE " & Join(asWhere.ToArray, " AND ")
				strSelectCmd &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlCommand(strSelectCmd, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' As in the non-transaction overloads, these parameter instances become owned
					' by this command's collection and cannot be passed to another call.
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")
					End Using
				End Using

			Catch oExcept As System.Threading.ThreadAbortException
				LogPerf.Exception(oExcept)
				Throw

			Catch oExcept As Exception
				LogPerf.Exception(oExcept)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & oExcept.Message, oExcept)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Retrieves rows from the PosPriceBreakQuantity table filtered according to selected WHERE clause parameters using the LIKE operator. Specified parameters are expected to be strings
	''' </summary>
	''' <param name="dsDataSet">Untyped data set to be filled with table data.</param>
	''' <param name="scConnection">An alread opened SqlConnection instance.</param>
	''' <param name="stTransaction">Pending local transaction.</param>
	''' <param name="aspParams">Dynamic array of SqlParameters. Parameter names correspond to table field names, and data types must match for potential exact values and use LIKE operator if SqlParameter is defined as string. Parameter names are prefixed by a leading @ character, but are otherwise identical to the table field names.</param>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
		Using LogPerf As New GalneVan.modPerformance.TraceObject
			Try
				Dim asWhere As New List(Of String)
				Dim strSelectCmd As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Same rule as the FillLike overload without a transaction: only a String
					' Value produces LIKE, and any other type, including numbers and Guids, is
					' compared with =.
					If TypeOf (spParam.Value) Is String Then
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If asWhere.Count > 0 Then strSelectCmd &= " WHERE " & Join(asWhere.ToArray, " AND ")

				Using scCommand As New SqlCommand(strSelectCmd, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosPriceBreakQuantity")
					End Using
				End Using

			Catch oExcept As System.Threading.ThreadAbortException
				LogPerf.Exception(oExcept)
				Throw

			Catch oExcept As Exception
				LogPerf.Exception(oExcept)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.Fill: Error retrieving data from table ""PosPriceBreakQuantity"": " & oExcept.Message, oExcept)
			End Try
		End Using
	End Sub

End Class
