' Reads rows of the PosMarkdowns table into the typed clsDsPosMarkdowns data set, a
' clsDtPosMarkdowns table or a single clsDrPosMarkdowns row, and every query selects the same five
' columns. Methods returning a data set open and close their own connection from
' g_strConnectionString. Methods taking a SqlConnection run on the caller's connection and never
' open, close or dispose it themselves. Criteria come either as one ID or as SqlParameter objects
' whose names double as column names, AND-ed into a WHERE clause, and the Like variants compare
' string values with LIKE. Every method traces failures through TraceObject and rethrows them
' wrapped in ApplicationException, except thread aborts, which pass through unchanged.
Imports System.Data.SqlClient


Partial Public NotInheritable Class clsDbPosMarkdowns

#Region "Get Data Set"

	''' <summary>
	''' Builds one criterion per parameter and then appends the ORDER BY, so the WHERE clause always
	''' comes before the sort, as SQL requires. With no parameters the query returns every row in
	''' the requested order.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosMarkdowns

		Using oTrace As New TraceObject
			Dim dsPosMarkdowns As clsDsPosMarkdowns
			Try
				Dim strSql As String
				' Holds one comparison per parameter; an empty list means no WHERE clause is
				' added.
				Dim aCriteria As New List(Of String)

				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], " &
						 "[POSMarkdownEnabled] FROM [PosMarkdowns]"

				' Each parameter name, minus its '@', is used as the column name. For example,
				' @POSMarkdownName = "Sale%" and @POSMarkdownEnabled = True give [POSMarkdownName]
				' LIKE @POSMarkdownName AND [POSMarkdownEnabled] = @POSMarkdownEnabled. The name
				' goes into the SQL text verbatim, so it must match a real column or the server
				' rejects the query.
				For Each spParam As SqlParameter In aspParams
					' The check runs inside Try, so the ApplicationException it raises is caught
					' below and becomes the inner exception of the retrieval error. It fires
					' before any connection is opened.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
										   "Parameter: " & spParam.ParameterName)
					End If
					' Only values typed as String get LIKE, and any wildcards such as % must
					' already be in the value because none are added here. Numbers, Booleans,
					' DBNull and a Nothing value all fall through to equality.
					If TypeOf spParam.Value Is String Then
						' Trim strips '@' from both ends of the name, not just the leading one.
						aCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aCriteria.Count > 0 Then
					' Joining with " AND " means every criterion must hold; these parameters
					' cannot express OR.
					strSql &= " WHERE " & Join(aCriteria.ToArray, " AND ")
				End If

				' strOrderBy is inserted into the SQL text as it stands, not as a parameter, so it
				' must be a complete ORDER BY list such as "[POSMarkdownName]".
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


				' The connection is opened here and disposed at End Using, so the data set is
				' fully filled and disconnected before it is returned.
				Using osqlConnection As New SqlConnection(g_strConnectionString)
					osqlConnection.Open()
					Using oSqlCommand As New SqlCommand(strSql, osqlConnection)
						' The timeout is 60 seconds, double the SqlCommand default of 30.
						oSqlCommand.CommandTimeout = 60
						' AddRange attaches the caller's own SqlParameter objects to this command,
						' and SqlClient lets a parameter belong to only one command's collection
						' at a time.
						oSqlCommand.Parameters.AddRange(aspParams)

						Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
							dsPosMarkdowns = New clsDsPosMarkdowns
							' Naming the source table "PosMarkdowns" makes Fill load rows into the
							' typed data set's table of that name, mapping columns by name,
							' instead of adding a new generic table.
							oSqlDataAdapter.Fill(dsPosMarkdowns, "PosMarkdowns")
						End Using
					End Using
					' When an exception occurs this Close is skipped, and the Using block closes
					' the connection while disposing it.
					osqlConnection.Close()
				End Using
			Catch exp As Threading.ThreadAbortException
				oTrace.Exception(exp)
				Throw
			Catch exp As Exception
				oTrace.Exception(exp)
				' The wrapper keeps the original exception as InnerException and copies its
				' message into its own.
				Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving data from table " &
								   """PosMarkdowns"": " & exp.Message, exp)
			End Try
			' This line is reached only when Fill succeeded, so the variable is assigned. A query
			' that matches nothing yields an empty table, not Nothing.
			Return dsPosMarkdowns
		End Using

	End Function


	''' <summary>
	''' Fetches the rows whose POSMarkdownID equals the given ID through a fixed query with one
	''' parameter, on a connection it opens and closes itself. An ID with no row returns a data set
	''' whose PosMarkdowns table is empty.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal intPOSMarkdownID As Integer) As clsDsPosMarkdowns

		Using oTrace As New TraceObject
			Dim dsPosMarkdowns As clsDsPosMarkdowns
			Try
#Disable Warning IDE0017 ' Simplify object initialization
				Dim strSql As String
#Enable Warning IDE0017 ' Simplify object initialization

				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], " &
						 "[POSMarkdownEnabled] FROM [PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID"

				Using osqlConnection As New SqlConnection(g_strConnectionString)
					osqlConnection.Open()
					Using oSqlCommand As New SqlCommand(strSql, osqlConnection)
						oSqlCommand.CommandTimeout = 60
						' AddWithValue infers the SQL type from the Integer argument, so
						' @POSMarkdownID is sent as int.
						oSqlCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)

						Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
							dsPosMarkdowns = New clsDsPosMarkdowns
							oSqlDataAdapter.Fill(dsPosMarkdowns, "PosMarkdowns")
						End Using
					End Using
					osqlConnection.Close()
				End Using
			Catch exp As Threading.ThreadAbortException
				oTrace.Exception(exp)
				Throw
			Catch exp As Exception
				oTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving data from table " &
								   """PosMarkdowns"": " & exp.Message, exp)
			End Try
			Return dsPosMarkdowns
		End Using

	End Function

	''' <summary>
	''' Performs the same ID lookup as GetDataSet, with the caller's ORDER BY text appended. The
	''' sort only changes the order among rows sharing that ID.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal intPOSMarkdownID As Integer) As clsDsPosMarkdowns

		Using oTrace As New TraceObject
			Dim dsPosMarkdowns As clsDsPosMarkdowns
			Try
#Disable Warning IDE0017 ' Simplify object initialization
				Dim strSql As String
#Enable Warning IDE0017 ' Simplify object initialization

				' ORDER BY needs an expression, so (SELECT NULL) is used when no sort is given.
				' This keeps the statement valid while imposing no particular order.
				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], " &
						 "[POSMarkdownEnabled] FROM [PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using osqlConnection As New SqlConnection(g_strConnectionString)
					osqlConnection.Open()
					Using oSqlCommand As New SqlCommand(strSql, osqlConnection)
						oSqlCommand.CommandTimeout = 60
						oSqlCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)

						Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
							dsPosMarkdowns = New clsDsPosMarkdowns
							oSqlDataAdapter.Fill(dsPosMarkdowns, "PosMarkdowns")
						End Using
					End Using
					osqlConnection.Close()
				End Using
			Catch exp As Threading.ThreadAbortException
				oTrace.Exception(exp)
				Throw
			Catch exp As Exception
				oTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving data from table " &
								   """PosMarkdowns"": " & exp.Message, exp)
			End Try
			Return dsPosMarkdowns
		End Using

	End Function

	''' <summary>
	''' Runs the same query and parameter as GetDataSet(Integer) and returns the same kind of
	''' result; only the error text differs.
	''' </summary>
	Friend Shared Function GetRecord(ByVal intPOSMarkdownID As Integer) As clsDsPosMarkdowns

		Using oTrace As New TraceObject
			Dim dsPosMarkdowns As clsDsPosMarkdowns
			Try
#Disable Warning IDE0017 ' Simplify object initialization
				Dim strSql As String
#Enable Warning IDE0017 ' Simplify object initialization

				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], " &
						 "[POSMarkdownEnabled] FROM [PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID"

				Using osqlConnection As New SqlConnection(g_strConnectionString)
					osqlConnection.Open()
					Using oSqlCommand As New SqlCommand(strSql, osqlConnection)
						oSqlCommand.CommandTimeout = 60
						oSqlCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)

						Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
							dsPosMarkdowns = New clsDsPosMarkdowns
							oSqlDataAdapter.Fill(dsPosMarkdowns, "PosMarkdowns")
						End Using
					End Using
					osqlConnection.Close()
				End Using
			Catch exp As Threading.ThreadAbortException
				oTrace.Exception(exp)
				Throw
			Catch exp As Exception
				oTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosMarkdowns.GetRecord: Error retrieving data from table " &
								   """PosMarkdowns"": " & exp.Message, exp)
			End Try
			Return dsPosMarkdowns
		End Using

	End Function

	''' <summary>
	''' Filters by equality on every parameter, strings included, so "Sale%" matches only a name
	''' that is literally Sale%. With no parameters it returns every row.
	''' </summary>
	Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosMarkdowns

		Using oTrace As New TraceObject
			Dim dsPosMarkdowns As clsDsPosMarkdowns
			Try
				Dim strSql As String
				Dim aCriteria As New List(Of String)

				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], " &
						 "[POSMarkdownEnabled] FROM [PosMarkdowns]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
										   "Parameter: " & spParam.ParameterName)
					End If
					' Unlike the Like variants, this loop makes no type test.
					aCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aCriteria.Count > 0 Then
					strSql &= " WHERE " & Join(aCriteria.ToArray, " AND ")
				End If

				Using osqlConnection As New SqlConnection(g_strConnectionString)
					osqlConnection.Open()
					Using oSqlCommand As New SqlCommand(strSql, osqlConnection)
						oSqlCommand.CommandTimeout = 60
						oSqlCommand.Parameters.AddRange(aspParams)

						Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
							dsPosMarkdowns = New clsDsPosMarkdowns
							oSqlDataAdapter.Fill(dsPosMarkdowns, "PosMarkdowns")
						End Using
					End Using
					osqlConnection.Close()
				End Using
			Catch exp As Threading.ThreadAbortException
				oTrace.Exception(exp)
				Throw
			Catch exp As Exception
				oTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosMarkdowns.GetRecord: Error retrieving data from table " &
								   """PosMarkdowns"": " & exp.Message, exp)
			End Try
			Return dsPosMarkdowns
		End Using

	End Function
	''' <summary>
	''' Builds criteria the same way as GetDataSetLikeSort but adds no ORDER BY, so rows come back
	''' in whatever order the server picks.
	''' </summary>
	Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosMarkdowns

		Using oTrace As New TraceObject
			Dim dsPosMarkdowns As clsDsPosMarkdowns
			Try
				Dim strSql As String
				Dim aCriteria As New List(Of String)

				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], " &
						 "[POSMarkdownEnabled] FROM [PosMarkdowns]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
										   "Parameter: " & spParam.ParameterName)
					End If
					If TypeOf spParam.Value Is String Then
						aCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aCriteria.Count > 0 Then
					strSql &= " WHERE " & Join(aCriteria.ToArray, " AND ")
				End If

				Using osqlConnection As New SqlConnection(g_strConnectionString)
					osqlConnection.Open()
					Using oSqlCommand As New SqlCommand(strSql, osqlConnection)
						oSqlCommand.CommandTimeout = 60
						oSqlCommand.Parameters.AddRange(aspParams)

						Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
							dsPosMarkdowns = New clsDsPosMarkdowns
							oSqlDataAdapter.Fill(dsPosMarkdowns, "PosMarkdowns")
						End Using
					End Using
					osqlConnection.Close()
				End Using
			Catch exp As Threading.ThreadAbortException
				oTrace.Exception(exp)
				Throw
			Catch exp As Exception
				oTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosMarkdowns.GetRecord: Error retrieving data from table " &
								   """PosMarkdowns"": " & exp.Message, exp)
			End Try
			Return dsPosMarkdowns
		End Using

	End Function

#End Region
#Region "Get Data Row"

	''' <summary>
	''' Returns the first data row from the "PosMarkdowns" table
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrPosMarkdowns

		Using oTrace As New TraceObject
			' Starts as Nothing so that an empty result returns Nothing rather than an unassigned
			' variable.
			Dim drPosMarkdowns As clsDrPosMarkdowns = Nothing
			Try
				Dim strSql As String
				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], " &
						 "[POSMarkdownEnabled] FROM [PosMarkdowns]"

				' The command runs on the caller's connection, and nothing here opens or closes
				' it. If the connection arrives closed, SqlDataAdapter.Fill opens it for the query
				' and closes it again.
				Using oSqlCommand As New SqlCommand(strSql, scConnection)
					oSqlCommand.CommandTimeout = 60

					Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
						Using dtPosMarkdowns As New clsDtPosMarkdowns
							' Every row of the table is read into memory, even though only one is
							' kept.
							oSqlDataAdapter.Fill(dtPosMarkdowns)
							' With no ORDER BY, the server decides which row comes first. An empty
							' table leaves the result as Nothing, so callers must test for it.
							If dtPosMarkdowns.Rows.Count > 0 Then drPosMarkdowns = CType(dtPosMarkdowns.Rows(0), clsDrPosMarkdowns)
						End Using
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				oTrace.Exception(exp)
				Throw
			Catch exp As Exception
				oTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosMarkdowns.GetDataRow: Error retrieving data from table " &
								   """PosMarkdowns"": " & exp.Message, exp)
			End Try
			Return drPosMarkdowns
		End Using

	End Function

	''' <summary>
	''' Returns the first data row from the "PosMarkdowns" table matching the specified criteria
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosMarkdowns

		' Applies equality on every parameter, as GetRecord(ParamArray) does, but on the caller's
		' connection, and returns the first matching row or Nothing.
		Using oTrace As New TraceObject
			Dim drPosMarkdowns As clsDrPosMarkdowns = Nothing
			Try
				Dim strSql As String
				Dim aCriteria As New List(Of String)

				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], " &
						 "[POSMarkdownEnabled] FROM [PosMarkdowns]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
										   "Parameter: " & spParam.ParameterName)
					End If
					aCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aCriteria.Count > 0 Then
					strSql &= " WHERE " & Join(aCriteria.ToArray, " AND ")
				End If

				Using oSqlCommand As New SqlCommand(strSql, scConnection)
					oSqlCommand.CommandTimeout = 60
					oSqlCommand.Parameters.AddRange(aspParams)

					Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
						Using dtPosMarkdowns As New clsDtPosMarkdowns
							oSqlDataAdapter.Fill(dtPosMarkdowns)
							If dtPosMarkdowns.Rows.Count > 0 Then drPosMarkdowns = CType(dtPosMarkdowns.Rows(0), clsDrPosMarkdowns)
						End Using
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				oTrace.Exception(exp)
				Throw
			Catch exp As Exception
				oTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosMarkdowns.GetDataRow: Error retrieving data from table " &
								   """PosMarkdowns"": " & exp.Message, exp)
			End Try
			Return drPosMarkdowns
		End Using

	End Function
	''' <summary>
	''' Returns the first data row from the "PosMarkdowns" table matching the specified criteria
	''' </summary>
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosMarkdowns

		' String parameters match with LIKE and others with equality. When several rows match, the
		' one returned is whichever the server sends first, since no order is set.
		Using oTrace As New TraceObject
			Dim drPosMarkdowns As clsDrPosMarkdowns = Nothing
			Try
				Dim strSql As String
				Dim aCriteria As New List(Of String)

				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], " &
						 "[POSMarkdownEnabled] FROM [PosMarkdowns]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
										   "Parameter: " & spParam.ParameterName)
					End If
					If TypeOf spParam.Value Is String Then
						aCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aCriteria.Count > 0 Then
					strSql &= " WHERE " & Join(aCriteria.ToArray, " AND ")
				End If

				Using oSqlCommand As New SqlCommand(strSql, scConnection)
					oSqlCommand.CommandTimeout = 60
					oSqlCommand.Parameters.AddRange(aspParams)

					Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
						Using dtPosMarkdowns As New clsDtPosMarkdowns
							oSqlDataAdapter.Fill(dtPosMarkdowns)
							If dtPosMarkdowns.Rows.Count > 0 Then drPosMarkdowns = CType(dtPosMarkdowns.Rows(0), clsDrPosMarkdowns)
						End Using
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				oTrace.Exception(exp)
				Throw
			Catch exp As Exception
				oTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosMarkdowns.GetDataRow: Error retrieving data from table " &
								   """PosMarkdowns"": " & exp.Message, exp)
			End Try
			Return drPosMarkdowns
		End Using

	End Function

	''' <summary>
	''' Looks up a single ID on the caller's connection and returns Nothing when the ID is absent.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal intPOSMarkdownID As Integer) As clsDrPosMarkdowns

		Using oTrace As New TraceObject
			Dim drPosMarkdowns As clsDrPosMarkdowns = Nothing
			Try
				Dim strSql As String
				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], " &
						 "[POSMarkdownEnabled] FROM [PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID"

				Using oSqlCommand As New SqlCommand(strSql, scConnection)
					oSqlCommand.CommandTimeout = 60
					oSqlCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)

					Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
						Using dtPosMarkdowns As New clsDtPosMarkdowns
							oSqlDataAdapter.Fill(dtPosMarkdowns)
							' If several rows shared the ID, only the first one returned would be
							' kept.
							If dtPosMarkdowns.Rows.Count > 0 Then drPosMarkdowns = CType(dtPosMarkdowns.Rows(0), clsDrPosMarkdowns)
						End Using
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				oTrace.Exception(exp)
				Throw
			Catch exp As Exception
				oTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosMarkdowns.GetDataRow: Error retrieving data from table " &
								   """PosMarkdowns"": " & exp.Message, exp)
			End Try
			Return drPosMarkdowns
		End Using

	End Function

#End Region
#Region "Get Data Table"

	''' <summary>
	''' Reads the whole table, unsorted, on the caller's connection into a new typed table, which is
	''' not disposed here and passes to the caller.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPosMarkdowns

		Using oTrace As New TraceObject
			Dim dtPosMarkdowns As clsDtPosMarkdowns
			Try
				Dim strSql As String
				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], " &
						 "[POSMarkdownEnabled] FROM [PosMarkdowns]"

				Using oSqlCommand As New SqlCommand(strSql, scConnection)
					oSqlCommand.CommandTimeout = 60

					Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
						dtPosMarkdowns = New clsDtPosMarkdowns
						' Fill targets a DataTable rather than a DataSet, so no source table name
						' is needed.
						oSqlDataAdapter.Fill(dtPosMarkdowns)
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				oTrace.Exception(exp)
				Throw
			Catch exp As Exception
				oTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosMarkdowns.GetDataTable: Error retrieving data from table " &
								   """PosMarkdowns"": " & exp.Message, exp)
			End Try
			Return dtPosMarkdowns
		End Using

	End Function

	''' <summary>
	''' The sort text comes first and the connection second, the reverse of the other
	''' connection-taking methods, which lead with the connection. An empty or Nothing sort falls
	''' back to ORDER BY (SELECT NULL), which keeps the statement valid.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtPosMarkdowns

		Using oTrace As New TraceObject
			Dim dtPosMarkdowns As clsDtPosMarkdowns
			Try
				Dim strSql As String
				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], " &
						 "[POSMarkdownEnabled] FROM [PosMarkdowns] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using oSqlCommand As New SqlCommand(strSql, scConnection)
					oSqlCommand.CommandTimeout = 60

					Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
						dtPosMarkdowns = New clsDtPosMarkdowns
						oSqlDataAdapter.Fill(dtPosMarkdowns)
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				oTrace.Exception(exp)
				Throw
			Catch exp As Exception
				oTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosMarkdowns.GetDataTable: Error retrieving data from table " &
								   """PosMarkdowns"": " & exp.Message, exp)
			End Try
			Return dtPosMarkdowns
		End Using

	End Function

	''' <summary>
	''' Returns all matching rows using equality only, so a string containing % is compared
	''' literally. With no parameters it returns the whole table, as GetDataTable(SqlConnection)
	''' does.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosMarkdowns

		Using oTrace As New TraceObject
			Dim dtPosMarkdowns As clsDtPosMarkdowns
			Try
				Dim strSql As String
				Dim aCriteria As New List(Of String)

				strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], " &
						 "[POSMarkdownEnabled] FROM [PosMarkdowns]"

				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
										   "Parameter: " & spParam.ParameterName)
					End If
					aCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aCriteria.Count > 0 Then
					strSql &= " WHERE " & Join(aCriteria.ToArray, " AND ")
				End If

				Using oSqlCommand As New SqlCommand(strSql, scConnection)
					oSqlCommand.CommandTimeout = 60
					' The names in the WHERE text and in this collection are the same strings,
					' which is how SqlClient binds each value to its placeholder.
					oSqlCommand.Parameters.AddRange(aspParams)

					Using oSqlDataAdapter As New SqlDataAdapter(oSqlCommand)
						dtPosMarkdowns = New clsDtPosMarkdowns
						oSqlDataAdapter.Fill(dtPosMarkdowns)
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				oTrace.Exception(exp)
				Throw
			Catch exp As Exception
				oTrace.Exception(exp)
				Throw New ApplicationException("clsDbPosMarkdowns.GetDataTable: Error retrieving data from table " &
								   """PosMarkdowns"": " & exp.Message, exp)
			End Try
			Return dtPosMarkdowns
		End Using

	End Function

#End Region

End Class
