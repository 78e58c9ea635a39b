Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosSaleNotesTemplates

#Region "Table Maintenance methods"

#Region "Single record methods"

#Region "Get Single Record Methods"

	''' <summary>
	''' Return records from PosSaleNotesTemplates table as a DataSet
	''' with default command timeout of 60 seconds.
	''' </summary>
	''' <param name="aspParams">
	''' Array of SqlParameter objects containing field names and values.
	''' </param>
	''' <returns>
	''' clsDsPosSaleNotesTemplates dataset containing the matching rows.
	''' </returns>
	''' <remarks>
	''' Each parameter name must match the target database table field name, 
	''' contain a valid value, and be preceded by "@".
	''' There is no check whether field name is valid, or whether or not it is the primary key field.
	''' Null values are not permitted.
	''' String parameters combine with a LIKE operator, all others with an "=" operator (equals).
	''' </remarks>
	Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsPosSaleNotesTemplates
		' The trace object wraps the whole body, Return included, so it is disposed on every exit
		' path, whether the call returns or throws.
		Using tcMonitor As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim ds As clsDsPosSaleNotesTemplates
			Try
				Dim strSelectCmd As String
				Dim astrWhereConds As New System.Collections.Generic.List(Of String)
				Dim spParam As System.Data.SqlClient.SqlParameter

				' SELECT Statement
				strSelectCmd = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"
				' WHERE clause
				For Each spParam In aspParams
					' The name serves both as the column name and as the placeholder, so it must
					' start with "@". This throw sits inside the Try, so the caller receives it
					' wrapped in a second ApplicationException by the general catch below.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Only String values get LIKE; a numeric or DBNull value falls to "=". A
					' string holding % or _ acts as a pattern, while one without wildcards behaves
					' like an equality test under the column's collation.
					If TypeOf (spParam.Value) Is String Then
						' Use LIKE to do a pattern match
						astrWhereConds.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						' Trim strips "@" from both ends to form the bracketed column name, e.g.
						' "@SaleNotesTemplateID" gives "[SaleNotesTemplateID] =
						' @SaleNotesTemplateID".
						astrWhereConds.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next
				' With no parameters no WHERE clause is added and every row is returned.
				If astrWhereConds.Count > 0 Then
					' Conditions are joined with AND, so a row must satisfy all of them; two
					' parameters give "... WHERE [A] LIKE @A AND [B] = @B".
					strSelectCmd &= " WHERE " & Join(astrWhereConds.ToArray, " AND ")
				End If

				' Define ADO.NET objects
				' Db connection and data adapter can be shared
				' Db command should not be shared across multiple table subs,
				' as it is disposed in each sub via the Using statement.
				Using scConnection As New SqlConnection(g_strConnectionString)
					' Unlike the other methods, this one opens its own connection from
					' g_strConnectionString rather than taking the caller's.
					scConnection.Open()

					' Create command for data adaptor
					Using scCommand As New SqlCommand(strSelectCmd, scConnection)
						' CommandTimeout is in seconds; a query running longer than 60 raises a
						' SqlException, which the general catch wraps.
						scCommand.CommandTimeout = 60
						' The caller's SqlParameter objects themselves are added, not copies.
						' ADO.NET lets a parameter belong to only one command's collection, so
						' build fresh parameters for each call.
						scCommand.Parameters.AddRange(aspParams)

						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							' Load the data table
							ds = New clsDsPosSaleNotesTemplates
							' Rows go into the dataset table named "PosSaleNotesTemplates"; Fill
							' creates that table if the dataset has none by that name. With no
							' match the dataset is returned empty, not Nothing.
							sdaDataAdapter.Fill(ds, "PosSaleNotesTemplates")
						End Using ' sdaDataAdapter
					End Using ' scCommand
					scConnection.Close()
				End Using ' scConnection
			Catch xcpError As System.Threading.ThreadAbortException
				tcMonitor.Exception(xcpError)
				Throw ' ...to close the connection with the "Using..." statement
			Catch xcpError As Exception
				' Every other error is logged, then wrapped with the original kept as
				' InnerException, so callers see only ApplicationException.
				tcMonitor.Exception(xcpError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetRecord: Error retrieving data from table ""PosSaleNotesTemplates"": " & xcpError.Message, xcpError)
			End Try
			' ds is always assigned here, since every failure path above throws.
			Return ds
		End Using
	End Function

	''' <summary>
	''' Return single record row from PosSaleNotesTemplates table as a DataRow
	''' with default command timeout of 60 seconds.
	''' </summary>
	''' <param name="scConnection">
	''' Open SqlConnection object.
	''' </param>
	''' <returns>
	''' DataRow containing requested data, Nothing if no row is found.
	''' </returns>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDbPosSaleNotesTemplates.clsDrPosSaleNotesTemplates
		Using tcMonitor As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim drRecord As clsDbPosSaleNotesTemplates.clsDrPosSaleNotesTemplates = Nothing
			Try
				Dim strSelectCmd As String

				' SELECT Statement
				strSelectCmd = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

				' Create command for data adaptor
				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						' Load the data table
						Using dtTable As New clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
							' If the connection is closed, Fill opens it and closes it again
							' afterward; an open connection is left open.
							sdaDataAdapter.Fill(dtTable)
							' With no WHERE or ORDER BY, the server may return rows in any order,
							' so which row comes back is not fixed.
							If dtTable.Rows.Count > 0 Then
								' Only the first row is kept; any further rows are dropped. The
								' row keeps its Table reference, and disposing the table at End
								' Using does not remove its rows.
								drRecord = dtTable.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch xcpError As System.Threading.ThreadAbortException
				tcMonitor.Exception(xcpError)
				Throw
			Catch xcpError As Exception
				tcMonitor.Exception(xcpError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataRow: Error retrieving data from table ""PosSaleNotesTemplates"": " & xcpError.Message, xcpError)
			End Try
			' Nothing means no row was found; callers must test for it before reading fields.
			Return drRecord

		End Using
	End Function

	''' <summary>
	''' Return single record row from PosSaleNotesTemplates table as a DataRow
	''' with default command timeout of 60 seconds.
	''' </summary>
	''' <param name="scConnection">
	''' Open SqlConnection object.
	''' </param>
	''' <param name="aspParams">
	''' Array of SqlParameter objects containing field names and values.
	''' </param>
	''' <returns>
	''' DataRow containing requested data, Nothing if no row is found.
	''' </returns>
	''' <remarks>
	''' Each parameter name must match the target database table field name, 
	''' contain a valid value, and be preceded by "@".
	''' There is no check whether field name is valid, or whether or not it is the primary key field.
	''' Null values are not permitted.
	''' All parameters will combine with an "=" operator (equals).
	''' Use GetDataRowLike instead to do String LIKE comparisons.
	''' </remarks>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
			ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) _
			As clsDbPosSaleNotesTemplates.clsDrPosSaleNotesTemplates
		Using tcMonitor As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim drRecord As clsDbPosSaleNotesTemplates.clsDrPosSaleNotesTemplates = Nothing
			Try
				Dim strSelectCmd As String
				Dim astrWhereConds As New System.Collections.Generic.List(Of String)
				Dim spParam As System.Data.SqlClient.SqlParameter

				' SELECT Statement
				strSelectCmd = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"
				' WHERE clause
				For Each spParam In aspParams
					' Same rule as in GetRecordLike: the name must start with "@", and this throw
					' is wrapped by the general catch below.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Use =
					astrWhereConds.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next
				' No parameters means no WHERE, so this then behaves like the overload without
				' parameters and returns whichever row the server sends first.
				If astrWhereConds.Count > 0 Then
					strSelectCmd &= " WHERE " & Join(astrWhereConds.ToArray, " AND ")
				End If

				' Create command for data adaptor
				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60
					' As in GetRecordLike, the caller's parameter objects are attached to this
					' command, so fresh ones are needed for each call.
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						' Load the data table
						Using dtTable As New clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
							sdaDataAdapter.Fill(dtTable)
							' When several rows meet the conditions, only the first is returned,
							' and without ORDER BY which one is not fixed.
							If dtTable.Rows.Count > 0 Then
								drRecord = dtTable.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch xcpError As System.Threading.ThreadAbortException
				tcMonitor.Exception(xcpError)
				Throw
			Catch xcpError As Exception
				tcMonitor.Exception(xcpError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataRow: Error retrieving data from table ""PosSaleNotesTemplates"": " & xcpError.Message, xcpError)
			End Try
			Return drRecord

		End Using
	End Function

	''' <summary>
	''' Return single record row from PosSaleNotesTemplates table as a DataRow
	''' with default command timeout of 60 seconds.
	''' </summary>
	''' <param name="scConnection">
	''' Open SqlConnection object.
	''' </param>
	''' <param name="aspParams">
	''' Array of SqlParameter objects containing field names and values.
	''' </param>
	''' <returns>
	''' DataRow containing requested data, Nothing if no row is found.
	''' </returns>
	''' <remarks>
	''' Each parameter name must match the target database table field name, 
	''' contain a valid value, and be preceded by "@".
	''' There is no check whether field name is valid, or whether or not it is the primary key field.
	''' Null values are not permitted.
	''' String parameters combine with a LIKE operator, all others with an "=" operator (equals).
	''' </remarks>
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, _
			ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) _
			As clsDbPosSaleNotesTemplates.clsDrPosSaleNotesTemplates
		Using tcMonitor As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim drRecord As clsDbPosSaleNotesTemplates.clsDrPosSaleNotesTemplates = Nothing
			Try
				Dim strSelectCmd As String
				Dim astrWhereConds As New System.Collections.Generic.List(Of String)
				Dim spParam As System.Data.SqlClient.SqlParameter

				' SELECT Statement
				strSelectCmd = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"
				' WHERE clause
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' String values become LIKE patterns here, so a value containing % or _ can
					' match many rows, of which only the first is returned.
					If TypeOf (spParam.Value) Is String Then
						' Use LIKE to do a pattern match
						astrWhereConds.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						astrWhereConds.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next
				If astrWhereConds.Count > 0 Then
					strSelectCmd &= " WHERE " & Join(astrWhereConds.ToArray, " AND ")
				End If

				' Create command for data adaptor
				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						' Load the data table
						Using dtTable As New clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
							sdaDataAdapter.Fill(dtTable)
							If dtTable.Rows.Count > 0 Then
								drRecord = dtTable.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch xcpError As System.Threading.ThreadAbortException
				tcMonitor.Exception(xcpError)
				Throw
			Catch xcpError As Exception
				tcMonitor.Exception(xcpError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataRow: Error retrieving data from table ""PosSaleNotesTemplates"": " & xcpError.Message, xcpError)
			End Try
			Return drRecord

		End Using
	End Function

	''' <summary>
	''' Return single record row from PosSaleNotesTemplates table as a DataRow
	''' with default command timeout of 60 seconds.
	''' </summary>
	''' <param name="scConnection">
	''' Open SqlConnection object.
	''' </param>
	''' <param name="intSaleNotesTemplateID">
	''' SaleNotesTemplateID key ID value.
	''' </param>
	''' <returns>
	''' DataRow containing requested data, Nothing if no row is found.
	''' </returns>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
			ByVal intSaleNotesTemplateID As Integer) _
			As clsDbPosSaleNotesTemplates.clsDrPosSaleNotesTemplates
		Using tcMonitor As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim drRecord As clsDbPosSaleNotesTemplates.clsDrPosSaleNotesTemplates = Nothing
			Try
				Dim strSelectCmd As String

				' SELECT Statement
				strSelectCmd = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

				' Create command for data adaptor
				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60
					' AddWithValue infers SqlDbType.Int from the Integer argument.
					scCommand.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						' Load the data table
						Using dtTable As New clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
							sdaDataAdapter.Fill(dtTable)
							' Zero rows means the ID is absent, and Nothing is returned.
							If dtTable.Rows.Count > 0 Then
								drRecord = dtTable.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch xcpError As System.Threading.ThreadAbortException
				tcMonitor.Exception(xcpError)
				Throw
			Catch xcpError As Exception
				tcMonitor.Exception(xcpError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataRow: Error retrieving data from table ""PosSaleNotesTemplates"": " & xcpError.Message, xcpError)
			End Try
			Return drRecord

		End Using
	End Function

#End Region

#End Region


#Region "Multiple Record Methods"

	''' <summary>
	''' Checks that an ORDER BY clause holds only field names,
	''' optionally followed by ASC or DESC, separated by commas.
	''' </summary>
	Private Shared Function IsValidOrderBy4(ByVal strOrderBy As String) As Boolean
		' A field is a word or a bracketed word, optionally qualified once with a dot, with
		' optional ASC or DESC. "[SaleNotesTemplateText] DESC, SaleNotesTemplateID" passes;
		' parentheses, quotes, semicolons or spaces inside a bracketed name fail. A bare number
		' also matches \w+, and SQL Server reads it as a column position.
		Const strField As String = "\s*(\[\w+\]|\w+)(\.(\[\w+\]|\w+))?(\s+(ASC|DESC))?\s*"
		' Nothing and the empty string both fail, since at least one word character is required.
		' IgnoreCase also accepts "asc" or "Desc", and the anchors make the whole string match,
		' not just a part of it.
		Return strOrderBy IsNot Nothing AndAlso _
			Regex.IsMatch(strOrderBy, "^" & strField & "(," & strField & ")*$", RegexOptions.IgnoreCase)
	End Function

	''' <summary>
	''' Return all records from PosSaleNotesTemplates table as a DataTable
	''' with default command timeout of 60 seconds.
	''' </summary>
	''' <param name="scConnection">
	''' Open SqlConnection object.
	''' </param>
	''' <returns>
	''' clsDtPosSaleNotesTemplates DataTable containing all records.
	''' </returns>
	''' <remarks>
	''' All rows are returned.
	''' </remarks>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
		Using tcMonitor As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim dt As clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
			Try
				Dim strSelectCmd As String

				' SELECT Statement
				strSelectCmd = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

				' Create command for data adaptor
				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						' Load the data table
						dt = New clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
						' An empty table, not Nothing, is returned when the table holds no rows.
						sdaDataAdapter.Fill(dt)
					End Using
				End Using
			Catch xcpError As System.Threading.ThreadAbortException
				tcMonitor.Exception(xcpError)
				Throw
			Catch xcpError As Exception
				tcMonitor.Exception(xcpError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & xcpError.Message, xcpError)
			End Try
			Return dt
		End Using
	End Function

	''' <summary>
	''' Return all records from PosSaleNotesTemplates table as a DataTable
	''' with default command timeout of 60 seconds.
	''' </summary>
	''' <param name="strOrderBy">
	''' String containing field names with optional ASC or DESC clauses.
	''' </param>
	''' <param name="scConnection">
	''' Open SqlConnection object.
	''' </param>
	''' <returns>
	''' clsDtPosSaleNotesTemplates DataTable containing selected records.
	''' </returns>
	''' <remarks>
	''' All rows are returned.
	''' </remarks>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
		Using tcMonitor As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim dt As clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
			Try
				Dim strSelectCmd As String

				' Validation runs before the statement is built; a failure throws inside the Try
				' and reaches the caller wrapped by the general catch.
				If Not IsValidOrderBy4(strOrderBy) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)

				' SELECT Statement
				strSelectCmd = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] ORDER BY " & strOrderBy

				' Create command for data adaptor
				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						' Load the data table
						dt = New clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
						sdaDataAdapter.Fill(dt)
					End Using
				End Using
			Catch xcpError As System.Threading.ThreadAbortException
				tcMonitor.Exception(xcpError)
				Throw
			Catch xcpError As Exception
				tcMonitor.Exception(xcpError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & xcpError.Message, xcpError)
			End Try
			Return dt

		End Using
	End Function


	''' <summary>
	''' Return all records from PosSaleNotesTemplates table as a DataTable
	''' with default command timeout of 60 seconds.
	''' </summary>
	''' <param name="scConnection">
	''' Open SqlConnection object.
	''' </param>
	''' <param name="aspParams">
	''' Array of SqlParameter objects containing field names and values.
	''' </param>
	''' <returns>
	''' clsDtPosSaleNotesTemplates DataTable containing all records and
	''' columns that match names for each passed parameter.
	''' </returns>
	''' <remarks>
	''' Each parameter name must match the target database table field name, 
	''' contain a valid value, and be preceded by "@".
	''' There is no check whether field name is valid, or whether or not it is the primary key field.
	''' Null values are not permitted.
	''' All parameters will combine with an "=" operator (equals).
	''' Use GetDataTableLike instead to do String LIKE comparisons.
	''' </remarks>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
			ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
		Using tcMonitor As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim dt As clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
			Try
				Dim strSelectCmd As String
				Dim astrWhereConds As New System.Collections.Generic.List(Of String)
				Dim spParam As System.Data.SqlClient.SqlParameter

				' Build SELECT statement
				strSelectCmd = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

				' Build WHERE clause
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Use =
					astrWhereConds.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next
				' With no parameters this returns every row, like the overload without parameters.
				If astrWhereConds.Count > 0 Then
					strSelectCmd &= " WHERE " & Join(astrWhereConds.ToArray, " AND ")
				End If

				' Create command for data adaptor
				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60

					' Add parameters
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						' Load the data table
						dt = New clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
						sdaDataAdapter.Fill(dt)
					End Using
				End Using
			Catch xcpError As System.Threading.ThreadAbortException
				tcMonitor.Exception(xcpError)
				Throw
			Catch xcpError As Exception
				tcMonitor.Exception(xcpError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & xcpError.Message, xcpError)
			End Try
			Return dt

		End Using
	End Function

	''' <summary>
	''' Return all records from PosSaleNotesTemplates table as a DataTable
	''' with default command timeout of 60 seconds.
	''' </summary>
	''' <param name="strOrderBy">
	''' String containing field names with optional ASC or DESC clauses.
	''' </param>
	''' <param name="scConnection">
	''' Open SqlConnection object.
	''' </param>
	''' <param name="aspParams">
	''' Array of SqlParameter objects containing field names and values.
	''' </param>
	''' <returns>
	''' clsDtPosSaleNotesTemplates DataTable containing all records and
	''' columns that match names for each passed parameter.
	''' </returns>
	''' <remarks>
	''' Each parameter name must match the target database table field name, 
	''' contain a valid value, and be preceded by "@".
	''' There is no check whether field name is valid, or whether or not it is the primary key field.
	''' Null values are not permitted.
	''' All parameters will combine with an "=" operator (equals).
	''' Use GetDataTableLikeSort instead to do String LIKE comparisons.
	''' </remarks>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
			ByVal scConnection As SqlConnection, _
			ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) _
			As clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
		Using tcMonitor As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim dt As clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
			Try
				Dim strSelectCmd As String
				Dim astrWhereConds As New System.Collections.Generic.List(Of String)
				Dim spParam As System.Data.SqlClient.SqlParameter

				' Build SELECT statement
				strSelectCmd = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

				' Build WHERE clause
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Use =
					astrWhereConds.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next
				If astrWhereConds.Count > 0 Then
					strSelectCmd &= " WHERE " & Join(astrWhereConds.ToArray, " AND ")
				End If
				' The ORDER BY is appended after the WHERE clause, as SQL requires; this check
				' runs only after every parameter name has passed, so a bad name is reported
				' first.
				If Not IsValidOrderBy4(strOrderBy) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
				strSelectCmd &= " ORDER BY " & strOrderBy

				' Create command for data adaptor
				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60

					' Add parameters
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						' Load the data table
						dt = New clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
						sdaDataAdapter.Fill(dt)
					End Using
				End Using
			Catch xcpError As System.Threading.ThreadAbortException
				tcMonitor.Exception(xcpError)
				Throw
			Catch xcpError As Exception
				tcMonitor.Exception(xcpError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & xcpError.Message, xcpError)
			End Try
			Return dt

		End Using
	End Function

	''' <summary>
	''' Return all records from PosSaleNotesTemplates table as a DataTable
	''' with default command timeout of 60 seconds.
	''' </summary>
	''' <param name="scConnection">
	''' Open SqlConnection object.
	''' </param>
	''' <param name="aspParams">
	''' Array of SqlParameter objects containing field names and values.
	''' </param>
	''' <returns>
	''' clsDtPosSaleNotesTemplates DataTable containing all records and
	''' columns that match names for each passed parameter.
	''' </returns>
	''' <remarks>
	''' Each parameter name must match the target database table field name, 
	''' contain a valid value, and be preceded by "@".
	''' There is no check whether field name is valid, or whether or not it is the primary key field.
	''' Null values are not permitted.
	''' String parameters combine with a LIKE operator, all others with an "=" operator (equals).
	''' </remarks>
	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, _
			ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
		Using tcMonitor As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim dt As clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
			Try
				Dim strSelectCmd As String
				Dim astrWhereConds As New System.Collections.Generic.List(Of String)
				Dim spParam As System.Data.SqlClient.SqlParameter

				' Build SELECT statement
				strSelectCmd = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

				' Build WHERE clause
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Same LIKE and "=" split as in GetRecordLike: String values match as
					' patterns, all others by equality.
					If TypeOf (spParam.Value) Is String Then
						' Use LIKE to do a pattern match
						astrWhereConds.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						astrWhereConds.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next
				If astrWhereConds.Count > 0 Then
					strSelectCmd &= " WHERE " & Join(astrWhereConds.ToArray, " AND ")
				End If

				' Create command for data adaptor
				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60

					' Add parameters
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						' Load the data table
						dt = New clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
						sdaDataAdapter.Fill(dt)
					End Using
				End Using
			Catch xcpError As System.Threading.ThreadAbortException
				tcMonitor.Exception(xcpError)
				Throw
			Catch xcpError As Exception
				tcMonitor.Exception(xcpError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & xcpError.Message, xcpError)
			End Try
			Return dt

		End Using
	End Function

	''' <summary>
	''' Return all records from PosSaleNotesTemplates table as a DataTable
	''' with default command timeout of 60 seconds.
	''' </summary>
	''' <param name="strOrderBy">
	''' String containing field names with optional ASC or DESC clauses.
	''' </param>
	''' <param name="scConnection">
	''' Open SqlConnection object.
	''' </param>
	''' <param name="aspParams">
	''' Array of SqlParameter objects containing field names and values.
	''' </param>
	''' <returns>
	''' clsDtPosSaleNotesTemplates DataTable containing all records and
	''' columns that match names for each passed parameter.
	''' </returns>
	''' <remarks>
	''' Each parameter name must match the target database table field name, 
	''' contain a valid value, and be preceded by "@".
	''' There is no check whether field name is valid, or whether or not it is the primary key field.
	''' Null values are not permitted.
	''' String parameters combine with a LIKE operator, all others with an "=" operator (equals).
	''' </remarks>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
			ByVal scConnection As SqlConnection, _
			ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) _
			As clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
		Using tcMonitor As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim dt As clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
			Try
				Dim strSelectCmd As String
				Dim astrWhereConds As New System.Collections.Generic.List(Of String)
				Dim spParam As System.Data.SqlClient.SqlParameter

				' Build SELECT statement
				strSelectCmd = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates]"

				' Build WHERE clause
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Same LIKE and "=" split as in GetRecordLike; the sort is then applied to the
					' pattern-matched rows.
					If TypeOf (spParam.Value) Is String Then
						' Use LIKE to do a pattern match
						astrWhereConds.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						astrWhereConds.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next
				If astrWhereConds.Count > 0 Then
					strSelectCmd &= " WHERE " & Join(astrWhereConds.ToArray, " AND ")
				End If
				' Nothing or an empty sort string fails here, so this overload always requires an
				' ORDER BY.
				If Not IsValidOrderBy4(strOrderBy) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
				strSelectCmd &= " ORDER BY " & strOrderBy

				' Create command for data adaptor
				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60

					' Add parameters
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						' Load the data table
						dt = New clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
						sdaDataAdapter.Fill(dt)
					End Using
				End Using
			Catch xcpError As System.Threading.ThreadAbortException
				tcMonitor.Exception(xcpError)
				Throw
			Catch xcpError As Exception
				tcMonitor.Exception(xcpError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & xcpError.Message, xcpError)
			End Try
			Return dt

		End Using
	End Function

	''' <summary>
	''' Return all records from PosSaleNotesTemplates table
	''' as a clsDtPosSaleNotesTemplates DataTable
	''' with default command timeout of 60 seconds.
	''' </summary>
	''' <param name="scConnection">
	''' Open SqlConnection object.
	''' </param>
	''' <param name="intSaleNotesTemplateID">
	''' SaleNotesTemplateID key ID value.
	''' </param>
	''' <returns>
	''' clsDtPosSaleNotesTemplates DataTable containing selected records.
	''' </returns>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
			ByVal intSaleNotesTemplateID As Integer) As clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
		Using tcMonitor As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim dt As clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
			Try
				Dim strSelectCmd As String

				' SELECT Statement
				strSelectCmd = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID"

				' Create command for data adaptor
				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60
					' Add parameters
					scCommand.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						' Load the data table
						dt = New clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
						' With the key filter the table holds only the rows with that ID, and is
						' empty if there are none.
						sdaDataAdapter.Fill(dt)
					End Using
				End Using
			Catch xcpError As System.Threading.ThreadAbortException
				tcMonitor.Exception(xcpError)
				Throw
			Catch xcpError As Exception
				tcMonitor.Exception(xcpError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & xcpError.Message, xcpError)
			End Try
			Return dt

		End Using
	End Function

	''' <summary>
	''' Return all records from PosSaleNotesTemplates table as a DataTable
	''' with default command timeout of 60 seconds.
	''' </summary>
	''' <param name="strOrderBy">
	''' String containing field names with optional ASC or DESC clauses.
	''' </param>
	''' <param name="scConnection">
	''' Open SqlConnection object.
	''' </param>
	''' <param name="intSaleNotesTemplateID">
	''' SaleNotesTemplateID key ID value.
	''' </param>
	''' <returns>
	''' clsDtPosSaleNotesTemplates DataTable containing selected records.
	''' </returns>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
			ByVal scConnection As SqlConnection, _
			ByVal intSaleNotesTemplateID As Integer) _
			As clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
		Using tcMonitor As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim dt As clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
			Try
				Dim strSelectCmd As String

				' Checked before the statement is built, as in the other sort overloads; the sort
				' only orders the rows that carry the given ID.
				If Not IsValidOrderBy4(strOrderBy) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)

				' SELECT Statement
				strSelectCmd = "SELECT [SaleNotesTemplateID], [SaleNotesTemplateText] FROM [PosSaleNotesTemplates] WHERE [SaleNotesTemplateID] = @SaleNotesTemplateID ORDER BY " & strOrderBy

				' Create command for data adaptor
				Using scCommand As New SqlCommand(strSelectCmd, scConnection)
					scCommand.CommandTimeout = 60
					' Add parameters
					scCommand.Parameters.AddWithValue("@SaleNotesTemplateID", intSaleNotesTemplateID)

					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						' Load the data table
						dt = New clsDbPosSaleNotesTemplates.clsDtPosSaleNotesTemplates
						sdaDataAdapter.Fill(dt)
					End Using
				End Using
			Catch xcpError As System.Threading.ThreadAbortException
				tcMonitor.Exception(xcpError)
				Throw
			Catch xcpError As Exception
				tcMonitor.Exception(xcpError)
				Throw New ApplicationException("clsDbPosSaleNotesTemplates.GetDataTable: Error retrieving data from table ""PosSaleNotesTemplates"": " & xcpError.Message, xcpError)
			End Try
			Return dt

		End Using
	End Function

#End Region

#End Region

End Class
