Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosLoyaltyCards

#Region " Fill methods "

	''' <summary>
	''' Checks that a sort expression only consists of column names with an optional ASC or DESC.
	''' </summary>
	''' <param name="strOrderBy">Sort expression</param>
	''' <returns>The sort expression</returns>
	''' <remarks></remarks>
	Private Shared Function ValidateOrderBy(ByVal strOrderBy As String) As String
		' Accepts one or more comma-separated column names. Each name may be in brackets, may have
		' one dotted prefix, and may be followed by ASC or DESC in any letter case. For example
		' "CardNumber DESC, [CustomerID]" and "[PosLoyaltyCards].[CardBalance] asc" pass. A blank
		' string, a function call or arithmetic fails, because each item must be word characters
		' and spaces only. Nothing also throws, so every sorting overload needs a real sort
		' expression.
		If (strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*\[?\w+\]?(\.\[?\w+\]?)?(\s+(ASC|DESC))?(\s*,\s*\[?\w+\]?(\.\[?\w+\]?)?(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase)) Then
			Throw New ArgumentException("Invalid sort order: " + strOrderBy)
		End If
		' The expression is returned unchanged, so its spaces and letter case reach the server as
		' given.
		Return strOrderBy
	End Function

	''' <summary>
	''' Fills the PosLoyaltyCards table based on the specified criteria, sorted by the specified columns.
	''' </summary>
	''' <param name="dsDataSet">Data set into which to fill the table</param>
	''' <param name="strOrderBy">Columns by which to sort the rows</param>
	''' <param name="aspParams">Search criteria used to fill the table.
	''' NOTE: If the value is a string, then it will be assigned using LIKE instead of equals so that wildcards can be
	''' used to select a subset of strings.</param>
	''' <remarks></remarks>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
		' This overload opens and closes its own connection from g_strConnectionString, so it
		' never takes part in a caller's transaction and each call pays for its own open.
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject()
			Try
				Dim strConnection As String
				Dim strSelect As String
				Dim aliasFields As New List(Of String)
				Dim sspParam As SqlParameter

				strConnection = g_strConnectionString
				'	PosLoyaltyCards
				strSelect = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

				' 	Add the search criteria
				For Each sspParam In aspParams
					' The name serves as the placeholder and, without its '@', as the column name,
					' so a name lacking '@' is rejected here. The throw is caught below and
					' reaches the caller wrapped in ApplicationException.
					If (Not sspParam.ParameterName.StartsWith("@")) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + sspParam.ParameterName)
					End If

					' Special case for strings so that wildcards can be used to select subsets of values
					If (TypeOf (sspParam.Value) Is String) Then
						' Example: "@CardNumber" with the value "1234%" gives "[CardNumber] LIKE
						' @CardNumber" and matches every card number starting with 1234. Trim
						' strips every '@' at either end of the name, and the rest must be a
						' column of PosLoyaltyCards. '%', '_' and '[' in the value act as
						' wildcards, so the caller must escape them to match them literally.
						aliasFields.Add("[" + sspParam.ParameterName.Trim(New Char() {"@"c}) + "] LIKE " + sspParam.ParameterName)
					Else
						' Only String values take LIKE. Numbers, Guids, Booleans, dates, and
						' Nothing or DBNull values are all compared with "=".
						aliasFields.Add("[" + sspParam.ParameterName.Trim(New Char() {"@"c}) + "] = " + sspParam.ParameterName)
					End If
				Next

				' With no parameters no WHERE clause is added and every row of the table is read.
				If (aliasFields.Count > 0) Then
					' Every criterion must hold at once; these parameters cannot express OR
					' between columns.
					strSelect += " WHERE " + Join(aliasFields.ToArray(), " AND ")
				End If
				' The sort expression is checked after the criteria, so a parameter missing '@' is
				' reported first. Either error is raised before any connection is opened.
				strSelect += " ORDER BY " + ValidateOrderBy(strOrderBy)

				Using scConnection As New SqlConnection(strConnection)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSelect, scConnection)
						' Sixty seconds rather than the default thirty, applied to running the
						' query only, not to opening the connection.
						scCommand.CommandTimeout = 60
						' A SqlParameter can belong to only one parameter collection, and
						' disposing the command does not remove it from this one. Callers must
						' pass new parameter objects on each call rather than reuse those from an
						' earlier call.
						scCommand.Parameters.AddRange(aspParams)
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							' Fill adds rows to any existing "PosLoyaltyCards" table in the data
							' set rather than replacing it. If that table has a primary key, rows
							' with a matching key are updated in place; without one, repeated
							' calls add the same rows again.
							sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyCards")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThread As Threading.ThreadAbortException
				perf.Exception(exThread)
				' Do not log thread aborted exception. It is normal behavior when exiting an application.

				Throw	' Immediately rethrow.  Do not pass go, do not collect $200.
			Catch e As Exception
				perf.Exception(e)

				' Every other failure reaches the caller as ApplicationException with the original
				' as InnerException. This includes the '@' check and an invalid sort expression,
				' so callers cannot catch ArgumentException or SqlException directly. The message
				' names Fill for every overload.
				Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " + e.Message, e)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the the PosLoyaltyCards table with data.
	''' </summary>
	''' <param name="dsDataSet">Data set into which to fill the table</param>
	''' <param name="guidCardID">key field used to select the correct row</param>
	''' <remarks></remarks>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidCardID As System.Guid)
		' A card id with no matching row adds no rows and raises no error, so callers must check
		' the row count themselves.
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject()
			Try
				Dim strConnection As String
				Dim strSelect As String

				strConnection = g_strConnectionString
				'	PosLoyaltyCards
				strSelect = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] WHERE [CardID] = @CardID"

				Using scConnection As New SqlConnection(strConnection)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSelect, scConnection)
						scCommand.CommandTimeout = 60
						' Passing a Guid makes AddWithValue send the parameter as
						' uniqueidentifier.
						scCommand.Parameters.AddWithValue("@CardID", guidCardID)
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyCards")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThread As Threading.ThreadAbortException
				perf.Exception(exThread)
				' Do not log thread aborted exception. It is normal behavior when exiting an application.

				Throw	' Immediately rethrow.  Do not pass go, do not collect $200.
			Catch e As Exception
				perf.Exception(e)

				Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " + e.Message, e)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the the PosLoyaltyCards table with data, sorted by the specified columns.
	''' </summary>
	''' <param name="dsDataSet">Data set into which to fill the table</param>
	''' <param name="strOrderBy">Columns by which to sort the rows</param>
	''' <param name="guidCardID">key field used to select the correct row</param>
	''' <remarks></remarks>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal guidCardID As System.Guid)
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject()
			Try
				Dim strConnection As String
				Dim strSelect As String

				strConnection = g_strConnectionString
				'	PosLoyaltyCards
				strSelect = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] WHERE [CardID] = @CardID ORDER BY " + ValidateOrderBy(strOrderBy)

				Using scConnection As New SqlConnection(strConnection)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSelect, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@CardID", guidCardID)
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyCards")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThread As Threading.ThreadAbortException
				perf.Exception(exThread)
				' Do not log thread aborted exception. It is normal behavior when exiting an application.

				Throw	' Immediately rethrow.  Do not pass go, do not collect $200.
			Catch e As Exception
				perf.Exception(e)

				Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " + e.Message, e)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the PosLoyaltyCards table with all rows, using an open connection.
	''' </summary>
	''' <param name="dsDataSet">Data set into which to fill the table</param>
	''' <param name="scConnection">Open connection to the database</param>
	''' <remarks></remarks>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
		' The caller owns the connection, and it is never closed here. If it is closed,
		' SqlDataAdapter.Fill opens it for this call and closes it again afterwards. If a
		' transaction is pending on it, use the overloads taking a SqlTransaction: SqlCommand
		' refuses to run on such a connection unless that transaction is assigned to the command.
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject()
			Try
				Dim strSelect As String

				'	PosLoyaltyCards
				strSelect = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyCards")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				perf.Exception(exThread)
				' Do not log thread aborted exception. It is normal behavior when exiting an application.

				Throw	' Immediately rethrow.  Do not pass go, do not collect $200.
			Catch e As Exception
				perf.Exception(e)

				Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " + e.Message, e)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the PosLoyaltyCards table with all rows sorted by the specified columns, using an open connection.
	''' </summary>
	''' <param name="dsDataSet">Data set into which to fill the table</param>
	''' <param name="strOrderBy">Columns by which to sort the rows</param>
	''' <param name="scConnection">Open connection to the database</param>
	''' <remarks></remarks>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
		' The sort expression is checked while the SELECT text is built, so an invalid one throws
		' before any command is created.
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject()
			Try
				Dim strSelect As String

				'	PosLoyaltyCards
				strSelect = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] ORDER BY " + ValidateOrderBy(strOrderBy)

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyCards")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				perf.Exception(exThread)
				' Do not log thread aborted exception. It is normal behavior when exiting an application.

				Throw	' Immediately rethrow.  Do not pass go, do not collect $200.
			Catch e As Exception
				perf.Exception(e)

				Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " + e.Message, e)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the PosLoyaltyCards table based on the specified criteria, using an open connection.
	''' </summary>
	''' <param name="dsDataSet">Data set into which to fill the table</param>
	''' <param name="scConnection">Open connection to the database</param>
	''' <param name="aspParams">Search criteria used to fill the table.</param>
	''' <remarks></remarks>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject()
			Try
				Dim strSelect As String
				Dim aliasFields As New List(Of String)
				Dim sspParam As SqlParameter

				'	PosLoyaltyCards
				strSelect = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

				' 	Add the search criteria
				For Each sspParam In aspParams
					If (Not sspParam.ParameterName.StartsWith("@")) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + sspParam.ParameterName)
					End If

					' Unlike FillLike, strings are compared with "=", so '%' and '_' in a value
					' are matched literally.
					aliasFields.Add("[" + sspParam.ParameterName.Trim(New Char() {"@"c}) + "] = " + sspParam.ParameterName)
				Next

				If (aliasFields.Count > 0) Then
					strSelect += " WHERE " + Join(aliasFields.ToArray(), " AND ")
				End If

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyCards")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				perf.Exception(exThread)
				' Do not log thread aborted exception. It is normal behavior when exiting an application.

				Throw	' Immediately rethrow.  Do not pass go, do not collect $200.
			Catch e As Exception
				perf.Exception(e)

				Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " + e.Message, e)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the PosLoyaltyCards table based on the specified criteria, sorted by the specified columns, using an open connection.
	''' </summary>
	''' <param name="dsDataSet">Data set into which to fill the table</param>
	''' <param name="strOrderBy">Columns by which to sort the rows</param>
	''' <param name="scConnection">Open connection to the database</param>
	''' <param name="aspParams">Search criteria used to fill the table.</param>
	''' <remarks></remarks>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject()
			Try
				Dim strSelect As String
				Dim aliasFields As New List(Of String)
				Dim sspParam As SqlParameter

				'	PosLoyaltyCards
				strSelect = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

				' 	Add the search criteria
				For Each sspParam In aspParams
					If (Not sspParam.ParameterName.StartsWith("@")) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + sspParam.ParameterName)
					End If

					aliasFields.Add("[" + sspParam.ParameterName.Trim(New Char() {"@"c}) + "] = " + sspParam.ParameterName)
				Next

				If (aliasFields.Count > 0) Then
					strSelect += " WHERE " + Join(aliasFields.ToArray(), " AND ")
				End If
				strSelect += " ORDER BY " + ValidateOrderBy(strOrderBy)

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyCards")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				perf.Exception(exThread)
				' Do not log thread aborted exception. It is normal behavior when exiting an application.

				Throw	' Immediately rethrow.  Do not pass go, do not collect $200.
			Catch e As Exception
				perf.Exception(e)

				Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " + e.Message, e)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the PosLoyaltyCards table based on the specified criteria, using an open connection.
	''' </summary>
	''' <param name="dsDataSet">Data set into which to fill the table</param>
	''' <param name="scConnection">Open connection to the database</param>
	''' <param name="aspParams">Search criteria used to fill the table.
	''' NOTE: If the value is a string, then it will be assigned using LIKE instead of equals so that wildcards can be
	''' used to select a subset of strings.</param>
	''' <remarks></remarks>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject()
			Try
				Dim strSelect As String
				Dim aliasFields As New List(Of String)
				Dim sspParam As SqlParameter

				'	PosLoyaltyCards
				strSelect = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

				' 	Add the search criteria
				For Each sspParam In aspParams
					If (Not sspParam.ParameterName.StartsWith("@")) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + sspParam.ParameterName)
					End If

					' Special case for strings so that wildcards can be used to select subsets of values
					If (TypeOf (sspParam.Value) Is String) Then
						aliasFields.Add("[" + sspParam.ParameterName.Trim(New Char() {"@"c}) + "] LIKE " + sspParam.ParameterName)
					Else
						aliasFields.Add("[" + sspParam.ParameterName.Trim(New Char() {"@"c}) + "] = " + sspParam.ParameterName)
					End If
				Next

				If (aliasFields.Count > 0) Then
					strSelect += " WHERE " + Join(aliasFields.ToArray(), " AND ")
				End If

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyCards")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				perf.Exception(exThread)
				' Do not log thread aborted exception. It is normal behavior when exiting an application.

				Throw	' Immediately rethrow.  Do not pass go, do not collect $200.
			Catch e As Exception
				perf.Exception(e)

				Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " + e.Message, e)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the PosLoyaltyCards table based on the specified criteria, sorted by the specified columns, using an open connection.
	''' </summary>
	''' <param name="dsDataSet">Data set into which to fill the table</param>
	''' <param name="strOrderBy">Columns by which to sort the rows</param>
	''' <param name="scConnection">Open connection to the database</param>
	''' <param name="aspParams">Search criteria used to fill the table.
	''' NOTE: If the value is a string, then it will be assigned using LIKE instead of equals so that wildcards can be
	''' used to select a subset of strings.</param>
	''' <remarks></remarks>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject()
			Try
				Dim strSelect As String
				Dim aliasFields As New List(Of String)
				Dim sspParam As SqlParameter

				'	PosLoyaltyCards
				strSelect = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

				' 	Add the search criteria
				For Each sspParam In aspParams
					If (Not sspParam.ParameterName.StartsWith("@")) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + sspParam.ParameterName)
					End If

					' Special case for strings so that wildcards can be used to select subsets of values
					If (TypeOf (sspParam.Value) Is String) Then
						aliasFields.Add("[" + sspParam.ParameterName.Trim(New Char() {"@"c}) + "] LIKE " + sspParam.ParameterName)
					Else
						aliasFields.Add("[" + sspParam.ParameterName.Trim(New Char() {"@"c}) + "] = " + sspParam.ParameterName)
					End If
				Next

				If (aliasFields.Count > 0) Then
					strSelect += " WHERE " + Join(aliasFields.ToArray(), " AND ")
				End If
				strSelect += " ORDER BY " + ValidateOrderBy(strOrderBy)

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyCards")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				perf.Exception(exThread)
				' Do not log thread aborted exception. It is normal behavior when exiting an application.

				Throw	' Immediately rethrow.  Do not pass go, do not collect $200.
			Catch e As Exception
				perf.Exception(e)

				Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " + e.Message, e)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the the PosLoyaltyCards table with data, using an open connection.
	''' </summary>
	''' <param name="dsDataSet">Data set into which to fill the table</param>
	''' <param name="scConnection">Open connection to the database</param>
	''' <param name="guidCardID">key field used to select the correct row</param>
	''' <remarks></remarks>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal guidCardID As System.Guid)
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject()
			Try
				Dim strSelect As String

				'	PosLoyaltyCards
				strSelect = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] WHERE [CardID] = @CardID"

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@CardID", guidCardID)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyCards")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				perf.Exception(exThread)
				' Do not log thread aborted exception. It is normal behavior when exiting an application.

				Throw	' Immediately rethrow.  Do not pass go, do not collect $200.
			Catch e As Exception
				perf.Exception(e)

				Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " + e.Message, e)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the the PosLoyaltyCards table with data, sorted by the specified columns, using an open connection.
	''' </summary>
	''' <param name="dsDataSet">Data set into which to fill the table</param>
	''' <param name="strOrderBy">Columns by which to sort the rows</param>
	''' <param name="scConnection">Open connection to the database</param>
	''' <param name="guidCardID">key field used to select the correct row</param>
	''' <remarks></remarks>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidCardID As System.Guid)
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject()
			Try
				Dim strSelect As String

				'	PosLoyaltyCards
				strSelect = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] WHERE [CardID] = @CardID ORDER BY " + ValidateOrderBy(strOrderBy)

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@CardID", guidCardID)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyCards")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				perf.Exception(exThread)
				' Do not log thread aborted exception. It is normal behavior when exiting an application.

				Throw	' Immediately rethrow.  Do not pass go, do not collect $200.
			Catch e As Exception
				perf.Exception(e)

				Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " + e.Message, e)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the PosLoyaltyCards table with all rows, within a transaction.
	''' </summary>
	''' <param name="dsDataSet">Data set into which to fill the table</param>
	''' <param name="scConnection">Open connection to the database</param>
	''' <param name="stTransaction">Transaction in which to read the data</param>
	''' <remarks></remarks>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject()
			Try
				Dim strSelect As String

				'	PosLoyaltyCards
				strSelect = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

				' The transaction must belong to scConnection. Reading inside it lets the query
				' see rows this transaction has changed but not yet committed.
				Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyCards")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				perf.Exception(exThread)
				' Do not log thread aborted exception. It is normal behavior when exiting an application.

				Throw	' Immediately rethrow.  Do not pass go, do not collect $200.
			Catch e As Exception
				perf.Exception(e)

				Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " + e.Message, e)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the PosLoyaltyCards table with all rows sorted by the specified columns, within a transaction.
	''' </summary>
	''' <param name="dsDataSet">Data set into which to fill the table</param>
	''' <param name="strOrderBy">Columns by which to sort the rows</param>
	''' <param name="scConnection">Open connection to the database</param>
	''' <param name="stTransaction">Transaction in which to read the data</param>
	''' <remarks></remarks>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject()
			Try
				Dim strSelect As String

				'	PosLoyaltyCards
				strSelect = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] ORDER BY " + ValidateOrderBy(strOrderBy)

				Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyCards")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				perf.Exception(exThread)
				' Do not log thread aborted exception. It is normal behavior when exiting an application.

				Throw	' Immediately rethrow.  Do not pass go, do not collect $200.
			Catch e As Exception
				perf.Exception(e)

				Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " + e.Message, e)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the PosLoyaltyCards table based on the specified criteria, within a transaction.
	''' </summary>
	''' <param name="dsDataSet">Data set into which to fill the table</param>
	''' <param name="scConnection">Open connection to the database</param>
	''' <param name="stTransaction">Transaction in which to read the data</param>
	''' <param name="aspParams">Search criteria used to fill the table.</param>
	''' <remarks></remarks>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject()
			Try
				Dim strSelect As String
				Dim aliasFields As New List(Of String)
				Dim sspParam As SqlParameter

				'	PosLoyaltyCards
				strSelect = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

				' 	Add the search criteria
				For Each sspParam In aspParams
					If (Not sspParam.ParameterName.StartsWith("@")) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + sspParam.ParameterName)
					End If

					aliasFields.Add("[" + sspParam.ParameterName.Trim(New Char() {"@"c}) + "] = " + sspParam.ParameterName)
				Next

				If (aliasFields.Count > 0) Then
					strSelect += " WHERE " + Join(aliasFields.ToArray(), " AND ")
				End If

				Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyCards")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				perf.Exception(exThread)
				' Do not log thread aborted exception. It is normal behavior when exiting an application.

				Throw	' Immediately rethrow.  Do not pass go, do not collect $200.
			Catch e As Exception
				perf.Exception(e)

				Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " + e.Message, e)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills the PosLoyaltyCards table based on the specified criteria, sorted by the specified columns, within a transaction.
	''' </summary>
	''' <param name="dsDataSet">Data set into which to fill the table</param>
	''' <param name="strOrderBy">Columns by which to sort the rows</param>
	''' <param name="scConnection">Open connection to the database</param>
	''' <param name="stTransaction">Transaction in which to read the data</param>
	''' <param name="aspParams">Search criteria used to fill the table.</param>
	''' <remarks></remarks>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		Using perf As modPerformance.TraceObject = New modPerformance.TraceObject()
			Try
				Dim strSelect As String
				Dim aliasFields As New List(Of String)
				Dim sspParam As SqlParameter

				'	PosLoyaltyCards
				strSelect = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

				' 	Add the search criteria
				For Each sspParam In aspParams
					If (Not sspParam.ParameterName.StartsWith("@")) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + sspParam.ParameterName)
					End If

					aliasFields.Add("[" + sspParam.ParameterName.Trim(New Char() {"@"c}) + "] = " + sspParam.ParameterName)
				Next

				If (aliasFields.Count > 0) Then
					strSelect += " WHERE " + Join(aliasFields.ToArray(), " AND ")
				End If
				strSelect += " ORDER BY " + ValidateOrderBy(strOrderBy)

				Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						sdaDataAdapter.Fill(dsDataSet, "PosLoyaltyCards")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				perf.Exception(exThread)
				' Do not log thread aborted exception. It is normal behavior when exiting an application.

				Throw	' Immediately rethrow.  Do not pass go, do not collect $200.
			Catch e As Exception
				perf.Exception(e)

				Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " + e.Message, e)
			End Try
		End Using
	End Sub

#End Region
End Class
