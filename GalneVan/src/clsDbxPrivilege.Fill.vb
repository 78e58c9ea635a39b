' Reads rows of the xPrivilege table into a DataSet, always into a table named "xPrivilege",
' through overloads that differ in where the connection comes from and how rows are filtered and
' sorted. Each builds one SELECT of the same eight columns. It can add a WHERE clause built from
' the names of the SqlParameter objects passed in, or a PrivilegeID match, and an ORDER BY checked
' by CheckedOrderBy. Overloads without a connection argument open their own from the shared
' g_strConnectionString; the others use the caller's connection and, where given, its transaction.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbxPrivilege
	#Region "Private Methods"
	#Region "Fill"
	#Region "FillLike"
	''' <summary>
	''' Fills a dataset with a list of clsDbxPrivilege records.
	''' </summary>
	''' <param name="dsDataSet">Target dataset</param>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ParamArray aspParams As SqlParameter())
		' The TraceObject lives for the whole call, so its Exception method can record a failure
		' from any step, including building the SQL text, before the exception leaves the method.
		Using ttTrace As New TraceObject
			Try
				Dim strSQL As String
				' lstWhere collects one condition per parameter, in the order the parameters were
				' passed, which is the order they appear in the WHERE clause.
				Dim lstWhere As New List(Of String)
				Dim spParam As SqlParameter

				' The column list is fixed and is the same in every query here, so every overload
				' gives the "xPrivilege" table the same columns.
				strSQL = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], " & _
				 "[AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] " & _
				 "FROM [xPrivilege]"
				' Each parameter's name serves as both column and placeholder, so a parameter
				' named "@AccessID" yields a condition on the column AccessID. An empty parameter
				' list leaves lstWhere empty, so no WHERE is added and every row is read.
				For Each spParam In aspParams
					' The name must start with '@' because it is placed verbatim in the SQL as the
					' placeholder. The check runs before any connection is opened, and the
					' ApplicationException it throws is caught below and wrapped again.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' A String value selects LIKE, so % and _ in the value act as wildcards. For
					' example, "@AccessDescription" set to "Adm%" yields "[AccessDescription] LIKE
					' @AccessDescription" and matches descriptions starting with Adm. Any other
					' value, including Nothing, gives an equality test.
					If (TypeOf spParam.Value Is String) Then
						' Trim removes '@' from both ends of the name, so "@AccessDescription"
						' becomes the bracketed column [AccessDescription].
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				' Conditions are joined with AND, so a row must meet all of them. For example,
				' "@AccessID" and "@AccessIsActive" give " WHERE [AccessID] = @AccessID AND
				' [AccessIsActive] = @AccessIsActive".
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
				End If

				' This overload owns its connection. It is made from the shared
				' g_strConnectionString and disposed by the Using block even when the fill throws.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						' CommandTimeout is in seconds. A query running past 60 seconds ends with
						' a timeout error, which the handler below wraps.
						scCommand.CommandTimeout = 60
						' The same parameter objects that produced the WHERE text are attached
						' here, so the names in the SQL and in the collection always agree. A
						' SqlParameter can belong to only one parameter collection, so callers
						' need new parameter objects for each call.
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							' Rows go into the dataset's "xPrivilege" table, which the adapter
							' creates on first use. Rows already in that table are kept.
							sdaAdapter.Fill(dsDataSet, "xPrivilege")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				' A thread abort is traced and rethrown as it is, so the general handler that
				' follows does not wrap it.
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				' Every other failure becomes an ApplicationException. This includes the
				' parameter-name check above. Its message names the table, and its InnerException
				' keeps the original error. The text says "Fill" even for the Like and Sort
				' variants.
				Throw New ApplicationException("clsDbxPrivilege.Fill: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	'''     Fills a dataset with a list of clsDbxPrivilege records with sorting.
	''' </summary>
	''' <param name="dsDataSet">Target dataset</param>
	''' <param name="strOrderBy">Comma-separated list of column names to sort on</param>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ParamArray aspParams As SqlParameter())
		' Builds the same filtered query as the FillLike above and then appends a sort clause. The
		' ORDER BY is added unconditionally, so strOrderBy must always be a valid sort list.
		Using ttTrace As New TraceObject
			Try
				Dim strSQL As String
				Dim lstWhere As New List(Of String)
				Dim spParam As SqlParameter

				strSQL = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], " & _
				 "[AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] " & _
				 "FROM [xPrivilege]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If (TypeOf spParam.Value Is String) Then
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
				End If
				' CheckedOrderBy runs before the connection opens, so an empty, Nothing or
				' malformed sort string fails without contacting the server. Its ArgumentException
				' reaches the caller wrapped in the ApplicationException below.
				strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)

				' A fresh connection is made for each call, opened here and released by the Using
				' block, so nothing from it outlives the method.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							sdaAdapter.Fill(dsDataSet, "xPrivilege")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Fill: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	#End Region

	#Region "Fill By Primary Key"
	''' <summary>
	'''     Fills a dataset with the clsDbxPrivilege record for the passed parameters.
	''' </summary>
	''' <param name="dsDataSet">Target dataset</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidPrivilegeID As System.Guid)
		' Filters on PrivilegeID alone. The result holds only rows whose key equals
		' guidPrivilegeID and is simply empty when none does; no exception marks a missing key.
		Using ttTrace As New TraceObject
			Try
				Dim strSQL As String

				strSQL = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], " & _
				 "[AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] " & _
				 "FROM [xPrivilege] " & _
				 "WHERE [PrivilegeID] = @PrivilegeID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						' AddWithValue infers the type from the Guid, so the value is sent as a
						' uniqueidentifier rather than as text.
						scCommand.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							sdaAdapter.Fill(dsDataSet, "xPrivilege")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Fill: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	'''     Fills a dataset with the clsDbxPrivilege record for the passed parameters.
	''' </summary>
	''' <param name="dsDataSet">Target dataset</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal guidPrivilegeID As System.Guid)
		Using ttTrace As New TraceObject
			Try
				Dim strSQL As String

				' The sort string is validated while the SQL text is built, so a bad strOrderBy
				' fails the key lookup even though the filter alone would have succeeded.
				strSQL = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], " & _
				 "[AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] " & _
				 "FROM [xPrivilege] " & _
				 "WHERE [PrivilegeID] = @PrivilegeID " & _
				 "ORDER BY " & CheckedOrderBy(strOrderBy)

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							sdaAdapter.Fill(dsDataSet, "xPrivilege")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Fill: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	#End Region


	#Region "Fill with Sql Connection"
	''' <summary>
	''' Fills a dataset with a list of clsDbxPrivilege records.
	''' </summary>
	''' <param name="dsDataSet">Target dataset</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
		' Uses the caller's connection and neither opens, closes nor disposes it.
		' SqlDataAdapter.Fill opens a closed connection for the fill and closes it again, and it
		' leaves an already open connection open. With no filter, the whole table is read.
		Using ttTrace As New TraceObject
			Try
				Dim strSQL As String

				strSQL = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], " & _
				 "[AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] " & _
				 "FROM [xPrivilege]"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "xPrivilege")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Fill: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	'''     Fills a dataset with a list of clsDbxPrivilege records with sorting.
	''' </summary>
	''' <param name="dsDataSet">Target dataset</param>
	''' <param name="strOrderBy">Comma-separated list of column names to sort on</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
		' A whole-table read on the caller's connection, sorted by the checked strOrderBy.
		' Connection handling is the same as in the unsorted overload above.
		Using ttTrace As New TraceObject
			Try
				Dim strSQL As String

				strSQL = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], " & _
				 "[AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] " & _
				 "FROM [xPrivilege]"
				strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "xPrivilege")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Fill: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	'''     Fills a dataset with a parameterized list of clsDbxPrivilege records.
	''' </summary>
	''' <param name="dsDataSet">Target dataset</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
		' The equality-only counterpart of FillLike on a caller's connection: every parameter
		' becomes an "=" test, whatever the type of its value.
		Using ttTrace As New TraceObject
			Try
				Dim strSQL As String
				Dim lstWhere As New List(Of String)
				Dim spParam As SqlParameter

				strSQL = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], " & _
				 "[AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] " & _
				 "FROM [xPrivilege]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Unlike in the Like overloads, a String value is compared with "=", so "Adm%"
					' matches only the literal text Adm% and not a prefix.
					lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next spParam
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "xPrivilege")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Fill: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	'''     Fills a dataset with a parameterized list of clsDbxPrivilege records with sorting.
	''' </summary>
	''' <param name="dsDataSet">Target dataset</param>
	''' <param name="strOrderBy">Comma-separated list of column names to sort on</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
		' Combines the equality filter from the parameters with a checked ORDER BY, run on the
		' caller's connection.
		Using ttTrace As New TraceObject
			Try
				Dim strSQL As String
				Dim lstWhere As New List(Of String)
				Dim spParam As SqlParameter

				strSQL = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], " & _
				 "[AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] " & _
				 "FROM [xPrivilege]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next spParam
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
				End If
				' The sort goes after the WHERE clause, as SQL requires. With no parameters, the
				' query becomes a plain sorted read of all rows.
				strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "xPrivilege")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Fill: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	'''     Fills a dataset with a parameterized list of clsDbxPrivilege records.
	''' </summary>
	''' <param name="dsDataSet">Target dataset</param>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
		' Applies the same LIKE-or-equality filtering as the first FillLike, but on the caller's
		' connection instead of one built from g_strConnectionString.
		Using ttTrace As New TraceObject
			Try
				Dim strSQL As String
				Dim lstWhere As New List(Of String)
				Dim spParam As SqlParameter

				strSQL = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], " & _
				 "[AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] " & _
				 "FROM [xPrivilege]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If (TypeOf spParam.Value Is String) Then
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "xPrivilege")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Fill: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	'''     Fills a dataset with a parameterized list of clsDbxPrivilege records with sorting.
	''' </summary>
	''' <param name="dsDataSet">Target dataset</param>
	''' <param name="strOrderBy">Comma-separated list of column names to sort on</param>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ParamArray aspParams As SqlParameter())
		' A LIKE-or-equality filter plus a checked sort on the caller's connection. As in every
		' sorted overload, strOrderBy cannot be omitted.
		Using ttTrace As New TraceObject
			Try
				Dim strSQL As String
				Dim lstWhere As New List(Of String)
				Dim spParam As SqlParameter

				strSQL = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], " & _
				 "[AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] " & _
				 "FROM [xPrivilege]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If (TypeOf spParam.Value Is String) Then
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
				End If
				' The checked text is appended unchanged. For example, "AccessDescription,
				' [AccessID] DESC" follows the filter word for word.
				strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "xPrivilege")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Fill: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	#End Region

	#Region "Fill By Primary Key with Sql Connection"
	''' <summary>
	'''     Fills a dataset with the clsDbxPrivilege record for the passed parameters.
	''' </summary>
	''' <param name="dsDataSet">Target dataset</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal guidPrivilegeID As System.Guid)
		' Key lookup on the caller's connection. As in the other connection overloads, a closed
		' connection is opened and closed again by the adapter.
		Using ttTrace As New TraceObject
			Try
				Dim strSQL As String

				strSQL = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], " & _
				 "[AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] " & _
				 "FROM [xPrivilege] " & _
				 "WHERE [PrivilegeID] = @PrivilegeID"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "xPrivilege")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Fill: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	'''     Fills a dataset with the clsDbxPrivilege record for the passed parameters.
	''' </summary>
	''' <param name="dsDataSet">Target dataset</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidPrivilegeID As System.Guid)
		' Key lookup with a sort on the caller's connection. A malformed strOrderBy fails the call
		' before the command is created.
		Using ttTrace As New TraceObject
			Try
				Dim strSQL As String

				strSQL = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], " & _
				 "[AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] " & _
				 "FROM [xPrivilege] " & _
				 "WHERE [PrivilegeID] = @PrivilegeID " & _
				 "ORDER BY " & CheckedOrderBy(strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "xPrivilege")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Fill: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	#End Region


	#Region "Fill with Sql Transaction"
	''' <summary>
	''' Fills a dataset with a list of clsDbxPrivilege records.
	''' </summary>
	''' <param name="dsDataSet">Target dataset</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		' Runs inside the caller's transaction. The command is enlisted in stTransaction, which
		' SqlClient requires while the connection has a pending local transaction, so the read
		' sees that transaction's own uncommitted changes. The connection must already be open and
		' must be the one the transaction belongs to.
		Using ttTrace As New TraceObject
			Try
				Dim strSQL As String

				strSQL = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], " & _
				 "[AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] " & _
				 "FROM [xPrivilege]"

				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "xPrivilege")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Fill: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	'''     Fills a dataset with a list of clsDbxPrivilege records with sorting.
	''' </summary>
	''' <param name="dsDataSet">Target dataset</param>
	''' <param name="strOrderBy">Comma-separated list of column names to sort on</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		' A whole-table sorted read within the caller's transaction. The sort string is validated
		' before the command is created.
		Using ttTrace As New TraceObject
			Try
				Dim strSQL As String

				strSQL = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], " & _
				 "[AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] " & _
				 "FROM [xPrivilege]"
				strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "xPrivilege")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Fill: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	'''     Fills a dataset with a parameterized list of clsDbxPrivilege records.
	''' </summary>
	''' <param name="dsDataSet">Target dataset</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter())
		' Equality filter built from the parameters, read within the caller's transaction. String
		' values are matched exactly, not as LIKE patterns.
		Using ttTrace As New TraceObject
			Try
				Dim strSQL As String
				Dim lstWhere As New List(Of String)
				Dim spParam As SqlParameter

				strSQL = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], " & _
				 "[AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] " & _
				 "FROM [xPrivilege]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next spParam
				If lstWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
				End If

				' The command carries stTransaction here, as in the other transaction overloads.
				' Its parameters are the same objects whose names produced the WHERE text.
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "xPrivilege")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				ttTrace.Exception(ex)
				Throw
			Catch ex As Exception
				ttTrace.Exception(ex)
				Throw New ApplicationException("clsDbxPrivilege.Fill: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	#End Region

	''' <summary>
	'''     Accepts only a comma-separated list of column names, each optionally followed by ASC or DESC.
	''' </summary>
	''' <param name="strOrderBy">Comma-separated list of column names to sort on</param>
	Private Shared Function CheckedOrderBy(ByVal strOrderBy As String) As String
		' One sort term is a bracketed name (any characters except ']') or a run of word
		' characters. It may be qualified by further dotted parts and may end with whitespace and
		' ASC or DESC. For example, "[AccessID] DESC" and "dbo.AccessDescription" both match.
		Dim strColumn As String = "(\[[^\]]+\]|\w+)(\.(\[[^\]]+\]|\w+))*(\s+(ASC|DESC))?"
		' The pattern is anchored at both ends and needs at least one term, with commas and
		' optional spaces between terms. IgnoreCase lets "asc" and "Desc" pass. "" fails, and so
		' does "AccessID;" because ';' fits no term. The Nothing test comes first, so
		' Regex.IsMatch never receives Nothing. Names are not checked against xPrivilege, so an
		' unknown column passes here and fails at the server.
		If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*" & strColumn & "\s*(,\s*" & strColumn & "\s*)*$", RegexOptions.IgnoreCase) Then
			' The message includes the rejected text, so it shows up inside the wrapping
			' ApplicationException's InnerException.
			Throw New ArgumentException("Invalid sort order: " & strOrderBy)
		End If
		' The string is returned exactly as given, spacing and case included, not rebuilt from the
		' matched parts.
		Return strOrderBy
	End Function

	#End Region

	#End Region

End Class
