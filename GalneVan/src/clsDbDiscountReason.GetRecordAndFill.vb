Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbDiscountReason

	''' <summary>
	''' SELECT based on a primary key that returns a data set (shortcut for GetRecord()).
	''' </summary>
	''' <param name="lngfldDiscountResonID">Primary key field.</param>
	Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldDiscountResonID As Long) As clsDsDiscountReason
		' Kept identical to GetRecord by primary key. A change to the query or column list belongs
		' in both. stTransaction must be the connection's pending transaction, or Nothing when the
		' connection has none.
		Using otiTracer As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] WHERE [fldDiscountResonID] = @fldDiscountResonID"
				Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					' Sixty seconds, twice the SqlCommand default of 30. Every query in this class
					' uses the same limit.
					sqlCommand.CommandTimeout = 60
					sqlCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
					Using sdaDataAdapter As New SqlDataAdapter(sqlCommand)
						Dim dsDataSet As New clsDsDiscountReason
						' Fill opens a closed connection and closes it again, but leaves an open
						' one open. An ID with no match returns a new data set whose
						' DiscountReason table has zero rows.
						sdaDataAdapter.Fill(dsDataSet, "DiscountReason")
						Return dsDataSet
					End Using
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				' ThreadAbortException is rethrown unwrapped so callers still see its type. The
				' runtime re-raises it at the end of the catch in any case.
				otiTracer.Exception(exThreadAbort)
				Throw

			Catch Exp As Exception
				' Every other failure is wrapped, including the '@' name check and a rejected sort
				' clause. Callers therefore get ApplicationException, with the original in
				' InnerException.
				otiTracer.Exception(Exp)
				Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & Exp.Message, Exp)
			End Try
		End Using
	End Function

	''' <summary>
	''' Same as GetDataSet().
	''' </summary>
	''' <param name="lngfldDiscountResonID">Primary key field.</param>
	Friend Shared Function GetRecord(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldDiscountResonID As Long) As clsDsDiscountReason
		' Same query and behaviour as GetDataSet by primary key.
		Using otiTracer As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] WHERE [fldDiscountResonID] = @fldDiscountResonID"
				Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					sqlCommand.CommandTimeout = 60
					sqlCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
					Using sdaDataAdapter As New SqlDataAdapter(sqlCommand)
						Dim dsDataSet As New clsDsDiscountReason
						sdaDataAdapter.Fill(dsDataSet, "DiscountReason")
						Return dsDataSet
					End Using
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				otiTracer.Exception(exThreadAbort)
				Throw

			Catch Exp As Exception
				otiTracer.Exception(Exp)
				Throw New ApplicationException("clsDbDiscountReason.GetRecord: Error retrieving data from table ""DiscountReason"": " & Exp.Message, Exp)
			End Try
		End Using
	End Function

	''' <summary>
	''' SELECT based on an arbitrary filter that returns a data set.
	''' </summary>
	''' <param name="aspParams">Parameters named after the fields to filter on.</param>
	''' <remarks>
	''' Example: GetRecord(scConnection, stTransaction, New SqlParameter("@fldDescription", SqlDbType.NVarChar, 100, "Search String"), New SqlParameter("@fldAmount", SqlDbType.Bit, 1, True))
	''' </remarks>
	Friend Shared Function GetRecord(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsDiscountReason
		Using otiTracer As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Dim pspParam As SqlParameter
				Dim lstConditions As New List(Of String)

				strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

				' The column name is the parameter name with '@' trimmed from both ends. For
				' example "@fldDiscountResonActive" gives "[fldDiscountResonActive] =
				' @fldDiscountResonActive". Only the leading '@' is checked.
				For Each pspParam In aspParams
					If Not pspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)
					' A Nothing or DBNull value matches no rows, since "= NULL" is never true with
					' ANSI_NULLS on.
					lstConditions.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)
				Next

				' All conditions are joined with AND. With no parameters there is no WHERE clause,
				' and every row is returned.
				If lstConditions.Count > 0 Then
					strSQL &= " WHERE " & String.Join(" AND ", lstConditions.ToArray)
				End If

				Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					sqlCommand.CommandTimeout = 60
					' The text refers to each parameter by its own ParameterName, so the SQL and
					' the parameter collection always agree on names.
					sqlCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(sqlCommand)
						Dim dsDataSet As New clsDsDiscountReason
						sdaDataAdapter.Fill(dsDataSet, "DiscountReason")
						Return dsDataSet
					End Using
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				otiTracer.Exception(exThreadAbort)
				Throw

			Catch Exp As Exception
				otiTracer.Exception(Exp)
				Throw New ApplicationException("clsDbDiscountReason.GetRecord: Error retrieving data from table ""DiscountReason"": " & Exp.Message, Exp)
			End Try
		End Using
	End Function

	''' <summary>
	''' SELECT based on an arbitrary filter that returns a data set.
	''' All string fields will be compared using 'LIKE'.
	''' </summary>
	''' <param name="aspParams">Parameters named after the fields to filter on.</param>
	''' <remarks>
	''' Example: GetRecordLike(scConnection, stTransaction, New SqlParameter("@fldDescription", "Find this string inside description."))
	''' </remarks>
	Friend Shared Function GetRecordLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDsDiscountReason
		Using otiTracer As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Dim pspParam As SqlParameter
				Dim lstConditions As New List(Of String)

				strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

				For Each pspParam In aspParams
					If Not pspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)
					' This tests the .NET type of Value, not SqlDbType. A SqlString, a char array
					' or DBNull falls through to "=".
					If TypeOf pspParam.Value Is String Then
						' The value is used as-is, so the caller supplies any wildcards. For
						' example "%card%" matches the text anywhere in the column, while "card"
						' matches only the whole value. Case sensitivity follows the column's
						' collation.
						lstConditions.Add("[" & pspParam.ParameterName.Trim("@"c) & "] LIKE " & pspParam.ParameterName)
					Else
						lstConditions.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)
					End If
				Next

				If lstConditions.Count > 0 Then
					strSQL &= " WHERE " & String.Join(" AND ", lstConditions.ToArray)
				End If

				Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					sqlCommand.CommandTimeout = 60
					sqlCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(sqlCommand)
						Dim dsDataSet As New clsDsDiscountReason
						sdaDataAdapter.Fill(dsDataSet, "DiscountReason")
						Return dsDataSet
					End Using
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				otiTracer.Exception(exThreadAbort)
				Throw

			Catch Exp As Exception
				otiTracer.Exception(Exp)
				Throw New ApplicationException("clsDbDiscountReason.GetRecord: Error retrieving data from table ""DiscountReason"": " & Exp.Message, Exp)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns all DiscountReason records.
	''' </summary>
	''' <param name="dsDataSet">Data set to add the records to.</param>
	Friend Overloads Shared Sub Fill(dsDataSet As DataSet)
		Using otiTracer As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
				' Opens its own connection from g_strConnectionString. It therefore cannot take
				' part in a transaction the caller holds on another connection.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, scConnection)
						sqlCommand.CommandTimeout = 60
						Using sdaDataAdapter As New SqlDataAdapter(sqlCommand)
							' Rows are added to the caller's data set, and the DiscountReason
							' table is created if missing. If that table has a primary key, rows
							' with an existing key are refreshed. Without a key, repeated fills
							' append duplicates.
							sdaDataAdapter.Fill(dsDataSet, "DiscountReason")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				otiTracer.Exception(exThreadAbort)
				Throw

			Catch Exp As Exception
				otiTracer.Exception(Exp)
				Throw New ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & Exp.Message, Exp)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Returns all DiscountReason records. Allows sorting based on a string.
	''' </summary>
	''' <param name="dsDataSet">Data set to add the records to.</param>
	''' <param name="strOrderBy">Raw SQL of the parameter to order results by.</param>
	Friend Overloads Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String)
		Using otiTracer As New modPerformance.TraceObject()
			Try
				' The sort text is validated before concatenation because it cannot be passed as a
				' parameter. An ArgumentException from it reaches the caller wrapped in
				' ApplicationException.
				Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] ORDER BY " & SafeOrderBy(strOrderBy)
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, scConnection)
						sqlCommand.CommandTimeout = 60
						Using sdaDataAdapter As New SqlDataAdapter(sqlCommand)
							sdaDataAdapter.Fill(dsDataSet, "DiscountReason")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				otiTracer.Exception(exThreadAbort)
				Throw

			Catch Exp As Exception
				otiTracer.Exception(Exp)
				Throw New ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & Exp.Message, Exp)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Returns DiscountReason records based on an arbitrary filter.
	''' </summary>
	''' <param name="dsDataSet">Data set to add the records to.</param>
	''' <param name="aspParams">Parameters named after the fields to filter on.</param>
	''' <remarks>
	''' Example: Fill(dsDataSet, New SqlParameter("@fldDescription", SqlDbType.NVarChar, 100, "Search String"), New SqlParameter("@fldAmount", SqlDbType.Bit, 1, True))
	''' </remarks>
	Friend Overloads Shared Sub Fill(dsDataSet As DataSet, ParamArray aspParams() As SqlParameter)
		Using otiTracer As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Dim pspParam As SqlParameter
				Dim lstConditions As New List(Of String)

				strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

				For Each pspParam In aspParams
					If Not pspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)
					' Same name-to-column rule as GetRecord. "@fldX" filters on column [fldX].
					lstConditions.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)
				Next

				If lstConditions.Count > 0 Then
					strSQL &= " WHERE " & String.Join(" AND ", lstConditions.ToArray)
				End If

				' Built after the WHERE clause so the '@' check fails before any connection is
				' opened.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, scConnection)
						sqlCommand.CommandTimeout = 60
						sqlCommand.Parameters.AddRange(aspParams)
						Using sdaDataAdapter As New SqlDataAdapter(sqlCommand)
							sdaDataAdapter.Fill(dsDataSet, "DiscountReason")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				otiTracer.Exception(exThreadAbort)
				Throw

			Catch Exp As Exception
				otiTracer.Exception(Exp)
				Throw New ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & Exp.Message, Exp)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Returns DiscountReason records based on an arbitrary filter. Allows sorting based on a string.
	''' </summary>
	''' <param name="dsDataSet">Data set to add the records to.</param>
	''' <param name="strOrderBy">Raw SQL of the parameter to order results by.</param>
	''' <param name="aspParams">Parameters named after the fields to filter on.</param>
	''' <remarks>
	''' Example: FillSort(dsDataSet, strOrderBy, New SqlParameter("@fldDescription", SqlDbType.NVarChar, 100, "Search String"), New SqlParameter("@fldAmount", SqlDbType.Bit, 1, True))
	''' </remarks>
	Friend Overloads Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams() As SqlParameter)
		Using otiTracer As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Dim pspParam As SqlParameter
				Dim lstConditions As New List(Of String)

				strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

				For Each pspParam In aspParams
					If Not pspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)
					lstConditions.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)
				Next

				If lstConditions.Count > 0 Then
					strSQL &= " WHERE " & String.Join(" AND ", lstConditions.ToArray)
				End If

				' ORDER BY must come after WHERE, so this is appended only once all conditions are
				' in place.
				strSQL &= " ORDER BY " & SafeOrderBy(strOrderBy)

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, scConnection)
						sqlCommand.CommandTimeout = 60
						sqlCommand.Parameters.AddRange(aspParams)
						Using sdaDataAdapter As New SqlDataAdapter(sqlCommand)
							sdaDataAdapter.Fill(dsDataSet, "DiscountReason")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				otiTracer.Exception(exThreadAbort)
				Throw

			Catch Exp As Exception
				otiTracer.Exception(Exp)
				Throw New ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & Exp.Message, Exp)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Returns DiscountReason records based on an arbitrary filter.
	''' All string fields will be compared using 'LIKE'.
	''' </summary>
	''' <param name="dsDataSet">Data set to add the records to.</param>
	''' <param name="aspParams">Parameters named after the fields to filter on.</param>
	''' <remarks>
	''' Example: FillLike(dsDataSet, New SqlParameter("@fldDescription", "Find this string inside description."))
	''' </remarks>
	Friend Overloads Shared Sub FillLike(dsDataSet As DataSet, ParamArray aspParams() As SqlParameter)
		Using otiTracer As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Dim pspParam As SqlParameter
				Dim lstConditions As New List(Of String)

				strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

				For Each pspParam In aspParams
					If Not pspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)
					If TypeOf pspParam.Value Is String Then
						' LIKE applies only to String values. The caller adds the % or _
						' wildcards.
						lstConditions.Add("[" & pspParam.ParameterName.Trim("@"c) & "] LIKE " & pspParam.ParameterName)
					Else
						lstConditions.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)
					End If
				Next

				If lstConditions.Count > 0 Then
					strSQL &= " WHERE " & String.Join(" AND ", lstConditions.ToArray)
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, scConnection)
						sqlCommand.CommandTimeout = 60
						sqlCommand.Parameters.AddRange(aspParams)
						Using sdaDataAdapter As New SqlDataAdapter(sqlCommand)
							sdaDataAdapter.Fill(dsDataSet, "DiscountReason")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				otiTracer.Exception(exThreadAbort)
				Throw

			Catch Exp As Exception
				otiTracer.Exception(Exp)
				Throw New ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & Exp.Message, Exp)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Returns DiscountReason records based on an arbitrary filter.
	''' All string fields will be compared using 'LIKE'. Allows sorting based on a string.
	''' </summary>
	''' <param name="dsDataSet">Data set to add the records to.</param>
	''' <param name="strOrderBy">Raw SQL of the parameter to order results by.</param>
	''' <param name="aspParams">Parameters named after the fields to filter on.</param>
	''' <remarks>
	''' Example: FillLikeSort(dsDataSet, strOrderBy, New SqlParameter("@fldDescription", "Find this string inside description."))
	''' </remarks>
	Friend Overloads Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams() As SqlParameter)
		Using otiTracer As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Dim pspParam As SqlParameter
				Dim lstConditions As New List(Of String)

				strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

				For Each pspParam In aspParams
					If Not pspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)
					If TypeOf pspParam.Value Is String Then
						lstConditions.Add("[" & pspParam.ParameterName.Trim("@"c) & "] LIKE " & pspParam.ParameterName)
					Else
						lstConditions.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)
					End If
				Next

				If lstConditions.Count > 0 Then
					strSQL &= " WHERE " & String.Join(" AND ", lstConditions.ToArray)
				End If

				strSQL &= " ORDER BY " & SafeOrderBy(strOrderBy)

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, scConnection)
						sqlCommand.CommandTimeout = 60
						sqlCommand.Parameters.AddRange(aspParams)
						Using sdaDataAdapter As New SqlDataAdapter(sqlCommand)
							sdaDataAdapter.Fill(dsDataSet, "DiscountReason")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				otiTracer.Exception(exThreadAbort)
				Throw

			Catch Exp As Exception
				otiTracer.Exception(Exp)
				Throw New ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & Exp.Message, Exp)
			End Try
		End Using
	End Sub

	''' <summary>
	''' SELECT based on a primary key.
	''' Data is added to the existing data set. It does not remove anything.
	''' </summary>
	''' <param name="dsDataSet">Data set to add the records to.</param>
	''' <param name="lngfldDiscountResonID">Primary key field.</param>
	Friend Overloads Shared Sub Fill(dsDataSet As DataSet, lngfldDiscountResonID As Long)
		Using otiTracer As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] WHERE [fldDiscountResonID] = @fldDiscountResonID"
				' Data is added to the existing data set. See the Fill notes above on primary keys
				' and duplicates.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, scConnection)
						sqlCommand.CommandTimeout = 60
						sqlCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
						Using sdaDataAdapter As New SqlDataAdapter(sqlCommand)
							sdaDataAdapter.Fill(dsDataSet, "DiscountReason")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				otiTracer.Exception(exThreadAbort)
				Throw

			Catch Exp As Exception
				otiTracer.Exception(Exp)
				Throw New ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & Exp.Message, Exp)
			End Try
		End Using
	End Sub

	''' <summary>
	''' SELECT based on a primary key that fills a data set. Allows sorting based on a string.
	''' </summary>
	''' <param name="strOrderBy">Raw SQL of the parameter to order results by.</param>
	''' <param name="lngfldDiscountResonID">Primary key field.</param>
	Friend Overloads Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, lngfldDiscountResonID As Long)
		Using otiTracer As New modPerformance.TraceObject()
			Try
				' Sort text is validated the same way as in the other sorted overloads.
				Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] WHERE [fldDiscountResonID] = @fldDiscountResonID ORDER BY " & SafeOrderBy(strOrderBy)
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, scConnection)
						sqlCommand.CommandTimeout = 60
						sqlCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
						Using sdaDataAdapter As New SqlDataAdapter(sqlCommand)
							sdaDataAdapter.Fill(dsDataSet, "DiscountReason")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				otiTracer.Exception(exThreadAbort)
				Throw

			Catch Exp As Exception
				otiTracer.Exception(Exp)
				Throw New ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & Exp.Message, Exp)
			End Try
		End Using
	End Sub

#Region "Use supplied connection"

	''' <summary>
	''' Returns all DiscountReason records.
	''' </summary>
	''' <param name="dsDataSet">Data set to add the records to.</param>
	Friend Overloads Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection)
		' The caller owns scConnection. It is not opened, closed or disposed here beyond what
		' SqlDataAdapter.Fill does. No transaction is set on these commands, so the connection
		' must not have a pending transaction, or SqlClient throws InvalidOperationException.
		Using otiTracer As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
				Using sqlCommand As New SqlCommand(strSQL, scConnection)
					sqlCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlDataAdapter(sqlCommand)
						sdaDataAdapter.Fill(dsDataSet, "DiscountReason")
					End Using
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				otiTracer.Exception(exThreadAbort)
				Throw

			Catch Exp As Exception
				otiTracer.Exception(Exp)
				Throw New ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & Exp.Message, Exp)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Returns all DiscountReason records. Allows sorting based on field name.
	''' </summary>
	''' <param name="dsDataSet">Data set to add records to.</param>
	''' <param name="strOrderBy">Raw SQL of parameters to order by.</param>
	Friend Overloads Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection)
		Using otiTracer As New modPerformance.TraceObject()
			Try
				' The validated clause is appended directly to the SQL text.
				Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] ORDER BY " & SafeOrderBy(strOrderBy)
				Using sqlCommand As New SqlCommand(strSQL, scConnection)
					sqlCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlDataAdapter(sqlCommand)
						sdaDataAdapter.Fill(dsDataSet, "DiscountReason")
					End Using
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				otiTracer.Exception(exThreadAbort)
				Throw

			Catch Exp As Exception
				otiTracer.Exception(Exp)
				Throw New ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & Exp.Message, Exp)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Returns DiscountReason records based on an arbitrary filter.
	''' </summary>
	''' <param name="dsDataSet">Data set to add the records to.</param>
	''' <param name="aspParams">Parameters named after the fields to filter on.</param>
	''' <remarks>
	''' Example: Fill(dsDataSet, scConnection, New SqlParameter("@fldDescription", SqlDbType.NVarChar, 100, "Search String"), New SqlParameter("@fldAmount", SqlDbType.Bit, 1, True))
	''' </remarks>
	Friend Overloads Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
		Using otiTracer As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				Dim pspParam As SqlParameter
				Dim lstConditions As New List(Of String)

				strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

				For Each pspParam In aspParams
					If Not pspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)
					' Same filter rules as the global-connection Fill. Names map to columns,
					' conditions are joined with AND, and with no parameters all rows are
					' returned.
					lstConditions.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)
				Next

				If lstConditions.Count > 0 Then
					strSQL &= " WHERE " & String.Join(" AND ", lstConditions.ToArray)
				End If

				Using sqlCommand As New SqlCommand(strSQL, scConnection)
					sqlCommand.CommandTimeout = 60
					sqlCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(sqlCommand)
						sdaDataAdapter.Fill(dsDataSet, "DiscountReason")
					End Using
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				otiTracer.Exception(exThreadAbort)
				Throw

			Catch Exp As Exception
				otiTracer.Exception(Exp)
				Throw New ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & Exp.Message, Exp)
			End Try
		End Using
	End Sub

#End Region

	''' <summary>
	''' Accepts a sort clause only if it is a comma-separated list of (optionally qualified) column names with an optional ASC or DESC.
	''' </summary>
	Private Shared Function SafeOrderBy(strOrderBy As String) As String
		' Null, empty or whitespace input falls back to ordering by the primary key.
		If String.IsNullOrWhiteSpace(strOrderBy) Then Return "[fldDiscountResonID]"
		' Each comma-separated part is checked on its own. An empty part, such as from a trailing
		' comma, fails because a name needs at least one word character.
		For Each strPart As String In strOrderBy.Split(","c)
			' Each part allows an optional qualifier and a dot, then a column name, each
			' optionally in brackets, then an optional ASC or DESC. "fldDiscountResonDescription
			' DESC, [fldDiscountResonID]" passes. "LEN(fldDiscountResonDescription)" fails because
			' parentheses are not word characters. Names containing spaces fail even when
			' bracketed. Unicode letters and digits are accepted as word characters.
			If Not Regex.IsMatch(strPart, "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?\s*$", RegexOptions.IgnoreCase) Then
				Throw New ArgumentException("Invalid sort order: " & strOrderBy)
			End If
		Next
		Return strOrderBy
	End Function

End Class
