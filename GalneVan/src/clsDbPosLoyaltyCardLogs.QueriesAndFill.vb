Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosLoyaltyCardLogs

#Region " Class member retrieval methods "

	#Region " Get Dataset "

		''' <summary>
		''' Retrieves a <see cref="clsDsPosLoyaltyCardLogs" /> instance.
		''' </summary>
		''' <param name="scConnection">A <see cref="SqlConnection" /> instance.</param>
		''' <param name="stTransaction">A <see cref="SqlTransaction" /> instance.</param>
		''' <param name="guidCardLogID">The primary key value.</param>
		''' <returns>A <see cref="clsDsPosLoyaltyCardLogs" /> instance.</returns>
		Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidCardLogID As Guid) As clsDsPosLoyaltyCardLogs
			Using tmTrace As New TraceObject
				Try

					' Initialise our fields
					Dim strSQL As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs] WHERE [CardLogID] = @CardLogID"

					' Create our command
					Using mscCommand As New SqlCommand(strSQL, scConnection, stTransaction)
						' Sixty seconds is twice the SqlCommand default of thirty, and every query
						' in this class uses the same limit.
						mscCommand.CommandTimeout = 60
						' The Guid is sent as a uniqueidentifier parameter. stTransaction may be
						' Nothing when the connection has no pending transaction. Otherwise it
						' must be that connection's own transaction, or the command throws.
						mscCommand.Parameters.AddWithValue("@CardLogID", guidCardLogID)

						Using madpAdapter As New SqlDataAdapter(mscCommand)

							' Initialise the return value
							GetDataSet = New clsDsPosLoyaltyCardLogs()

							' Fill the dataset
							madpAdapter.Fill(GetDataSet, "PosLoyaltyCardLogs")

						End Using
					End Using

				Catch ex As Threading.ThreadAbortException
					' ThreadAbortException is caught first so that it is traced and rethrown as
					' is, instead of being wrapped like the errors below.
					tmTrace.Exception(ex)
					Throw

				Catch ex As Exception
					tmTrace.Exception(ex)
					' Every other failure, including a rejected parameter name or sort clause, is
					' traced and wrapped. The original exception is kept as InnerException and its
					' message is appended after the table name.
					Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

				End Try
			End Using
		End Function

	#End Region


	#Region " Get Record "

		''' <summary>
		''' Retrieves a <see cref="clsDsPosLoyaltyCardLogs" /> instance.
		''' </summary>
		''' <param name="scConnection">A <see cref="SqlConnection" /> instance.</param>
		''' <param name="stTransaction">A <see cref="SqlTransaction" /> instance.</param>
		''' <param name="guidCardLogID">The primary key value.</param>
		''' <returns>A <see cref="clsDsPosLoyaltyCardLogs" /> instance.</returns>
		Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidCardLogID As Guid) As clsDsPosLoyaltyCardLogs
			' This runs the same key query as GetDataSet and returns the same kind of result, with
			' a new data set on each call.
			Using tmTrace As New TraceObject
				Try

					' Initialise our fields
					Dim strSQL As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs] WHERE [CardLogID] = @CardLogID"

					' Create our command
					Using mscCommand As New SqlCommand(strSQL, scConnection, stTransaction)
						mscCommand.CommandTimeout = 60
						mscCommand.Parameters.AddWithValue("@CardLogID", guidCardLogID)

						Using madpAdapter As New SqlDataAdapter(mscCommand)

							' Initialise the return value
							GetRecord = New clsDsPosLoyaltyCardLogs()

							' Fill the dataset
							madpAdapter.Fill(GetRecord, "PosLoyaltyCardLogs")

						End Using
					End Using

				Catch ex As Threading.ThreadAbortException
					tmTrace.Exception(ex)
					Throw

				Catch ex As Exception
					tmTrace.Exception(ex)
					Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetRecord: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

				End Try
			End Using
		End Function

		''' <summary>
		''' Retrieves a <see cref="clsDsPosLoyaltyCardLogs" /> instance.
		''' </summary>
		''' <param name="scConnection">A <see cref="SqlConnection" /> instance.</param>
		''' <param name="stTransaction">A <see cref="SqlTransaction" /> instance.</param>
		''' <param name="aspParams">The sql parameters to retrieve records by.</param>
		''' <returns>A <see cref="clsDsPosLoyaltyCardLogs" /> instance.</returns>
		Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCardLogs
			' This is an exact-match filter built from the caller's parameters. Each parameter
			' name selects the column it is compared with.
			Using tmTrace As New TraceObject
				Try

					' With no parameters this list stays empty, so no WHERE clause is added and
					' every row in the table is returned. Several parameters are joined with AND,
					' so a row must match all of them.
					Dim lstrWhereClauses As New List(Of String)
					Dim strSQL As String
					Dim sprmParam As SqlParameter

					' Initialise our fields
					strSQL = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"

					' Build the where clauses
					For Each sprmParam In aspParams
						' This check runs before the name is used, because a name without '@' is
						' not a valid placeholder and would also go into the SQL text unchanged.
						If Not sprmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmParam.ParameterName)
						' The parameter name without its '@' becomes the column name, so every
						' name must match a column of PosLoyaltyCardLogs. For example, "@CardID"
						' gives "[CardID] = @CardID". Trim strips every leading and trailing '@',
						' and any ']' is doubled so it stays inside the brackets.
						lstrWhereClauses.Add("[" & sprmParam.ParameterName.Trim(New Char() {"@"c}).Replace("]", "]]") & "] = " & sprmParam.ParameterName)
					Next

					' Add the WHERE clause
					If lstrWhereClauses.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")

					' Create our command
					Using mscCommand As New SqlCommand(strSQL, scConnection, stTransaction)
						mscCommand.CommandTimeout = 60
						' These are the caller's own SqlParameter objects, not copies. If one is
						' already held by another command's collection, AddRange throws, so each
						' call needs its own parameters.
						mscCommand.Parameters.AddRange(aspParams)

						Using madpAdapter As New SqlDataAdapter(mscCommand)

							' Initialise the return value
							GetRecord = New clsDsPosLoyaltyCardLogs()

							' Fill the dataset
							madpAdapter.Fill(GetRecord, "PosLoyaltyCardLogs")

						End Using
					End Using

				Catch ex As Threading.ThreadAbortException
					tmTrace.Exception(ex)
					Throw

				Catch ex As Exception
					tmTrace.Exception(ex)
					Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetRecord: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

				End Try
			End Using
		End Function

		''' <summary>
		''' This method creates and fills a <see cref="clsDsPosLoyaltyCardLogs" /> object.
		''' </summary>
		''' <param name="scConnection">A <see cref="SqlConnection" /> instance.</param>
		''' <param name="stTransaction">A <see cref="SqlTransaction" /> instance.</param>
		''' <param name="aspParams">The sql parameters to retrieve records by.</param>
		''' <returns>A <see cref="clsDsPosLoyaltyCardLogs" /> instance.</returns>
		''' <remarks>This method should be used when retrieving one or more records.</remarks>
		Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCardLogs
			' This works like the parameter overload of GetRecord, except that String values are
			' matched with LIKE.
			Using tmTrace As New TraceObject
				Try

					Dim lstrWhereClauses As New List(Of String)
					Dim strSQL As String
					Dim sprmParam As SqlParameter

					' Initialise our fields
					strSQL = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"

					' Build the where clauses
					For Each sprmParam In aspParams
						If Not sprmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmParam.ParameterName)
						' Only a String value is compared with LIKE, so '%', '_' and '[' in it act
						' as pattern characters. For example, "A%" matches every value that starts
						' with A. Any other value, including Nothing or DBNull, is compared with
						' '='.
						If TypeOf sprmParam.Value Is String Then
							lstrWhereClauses.Add("[" & sprmParam.ParameterName.Trim(New Char() {"@"c}).Replace("]", "]]") & "] LIKE " & sprmParam.ParameterName)
						Else
							lstrWhereClauses.Add("[" & sprmParam.ParameterName.Trim(New Char() {"@"c}).Replace("]", "]]") & "] = " & sprmParam.ParameterName)
						End If
					Next

					' Add the WHERE clause
					If lstrWhereClauses.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")

					' Create our command
					Using mscCommand As New SqlCommand(strSQL, scConnection, stTransaction)
						mscCommand.CommandTimeout = 60
						' As in GetRecord, the same SqlParameter objects move into this command
						' and cannot sit in another command's collection at the same time.
						mscCommand.Parameters.AddRange(aspParams)

						Using madpAdapter As New SqlDataAdapter(mscCommand)

							' Initialise the return value
							GetRecordLike = New clsDsPosLoyaltyCardLogs()

							' Fill the dataset
							madpAdapter.Fill(GetRecordLike, "PosLoyaltyCardLogs")

						End Using
					End Using

				Catch ex As Threading.ThreadAbortException
					tmTrace.Exception(ex)
					Throw

				Catch ex As Exception
					tmTrace.Exception(ex)
					Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetRecord: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

				End Try
			End Using
		End Function

	#End Region


#End Region


#Region " Fill DataSet Methods (Friend) "

	#Region " Non-Parameterised "

		''' <summary>
		''' Fills an existing <see cref="DataSet" /> with <see cref="clsDsPosLoyaltyCardLogs" /> records.
		''' </summary>
		''' <param name="dsDataSet">A <see cref="DataSet" /> instance.</param>
		Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
			Using tmTrace As New TraceObject
				Try

					' Initialise our fields
					Dim strSQL As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"

					' This method opens its own connection from g_strConnectionString, so the read
					' never joins a caller's transaction. End Using closes the connection even
					' when Fill throws.
					Using mcnConnection As New SqlConnection(g_strConnectionString)
						mcnConnection.Open()

						' Create our command
						Using mscCommand As New SqlCommand(strSQL, mcnConnection)
							mscCommand.CommandTimeout = 60

							' Rows go into the table named PosLoyaltyCardLogs, which Fill creates
							' if the data set lacks it. When that table has a primary key, a row
							' already present is refreshed rather than added again. Without a key,
							' repeated calls duplicate rows.
							Using madpAdapter As New SqlDataAdapter(mscCommand)

								' Fill the dataset
								madpAdapter.Fill(dsDataSet, "PosLoyaltyCardLogs")

							End Using
						End Using

						mcnConnection.Close()
					End Using

				Catch ex As Threading.ThreadAbortException
					tmTrace.Exception(ex)
					Throw

				Catch ex As Exception
					tmTrace.Exception(ex)
					Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

				End Try
			End Using
		End Sub

		''' <summary>
		''' Fills an existing <see cref="DataSet" /> with <see cref="clsDsPosLoyaltyCardLogs" /> records.
		''' </summary>
		''' <param name="dsDataSet">A <see cref="DataSet" /> instance.</param>
		''' <param name="strOrderBy">A string containing the column name to sort by.</param>
		Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
			' The sort text is checked before any connection is opened and before it is joined to
			' the SQL. Only word characters, brackets, whitespace, commas and dots pass, and an
			' empty or Nothing value fails and comes back as an ApplicationException.
			Using tmTrace As New TraceObject
				Try

					' Only allow column names, brackets, commas and sort directions in the ORDER BY clause
					If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)

					' Initialise our fields
					Dim strSQL As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs] ORDER BY " & strOrderBy

					Using mcnConnection As New SqlConnection(g_strConnectionString)
						mcnConnection.Open()

						' Create our command
						Using mscCommand As New SqlCommand(strSQL, mcnConnection)
							mscCommand.CommandTimeout = 60

							Using madpAdapter As New SqlDataAdapter(mscCommand)

								' Fill the dataset
								madpAdapter.Fill(dsDataSet, "PosLoyaltyCardLogs")

							End Using
						End Using

						mcnConnection.Close()
					End Using

				Catch ex As Threading.ThreadAbortException
					tmTrace.Exception(ex)
					Throw

				Catch ex As Exception
					tmTrace.Exception(ex)
					Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

				End Try
			End Using
		End Sub

	#End Region


	#Region " Parameterised (Direct) "

		''' <summary>
		''' Fills an existing <see cref="clsDsPosLoyaltyCardLogs" /> with records that match the specified filter criteria.
		''' </summary>
		''' <param name="dsDataSet">A <see cref="DataSet" /> instance.</param>
		''' <param name="aspParams">An array of <see cref="SqlParameter" /> objects.</param>
		Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
			' The where clauses are built as in GetRecord, but the query runs on a connection
			' opened and closed here, so no caller transaction applies.
			Using tmTrace As New TraceObject
				Try

					Dim lstrWhereClauses As New List(Of String)
					Dim strSQL As String
					Dim sprmParam As SqlParameter

					' Initialise our fields
					strSQL = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"

					' Build the where clauses
					For Each sprmParam In aspParams
						If Not sprmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmParam.ParameterName)
						lstrWhereClauses.Add("[" & sprmParam.ParameterName.Trim(New Char() {"@"c}).Replace("]", "]]") & "] = " & sprmParam.ParameterName)
					Next

					' Add the WHERE clause
					If lstrWhereClauses.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")

					Using mcnConnection As New SqlConnection(g_strConnectionString)
						mcnConnection.Open()

						' Create our command
						Using mscCommand As New SqlCommand(strSQL, mcnConnection)
							mscCommand.CommandTimeout = 60
							' These parameters join this command's collection, so the same
							' instances cannot be passed to another command while this one holds
							' them.
							mscCommand.Parameters.AddRange(aspParams)

							Using madpAdapter As New SqlDataAdapter(mscCommand)

								' Fill the dataset
								madpAdapter.Fill(dsDataSet, "PosLoyaltyCardLogs")

							End Using
						End Using

						mcnConnection.Close()
					End Using

				Catch ex As Threading.ThreadAbortException
					tmTrace.Exception(ex)
					Throw

				Catch ex As Exception
					tmTrace.Exception(ex)
					Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

				End Try
			End Using
		End Sub

		''' <summary>
		''' Fills an existing <see cref="clsDsPosLoyaltyCardLogs" /> with records that match the specified filter criteria.
		''' </summary>
		''' <param name="dsDataSet">A <see cref="DataSet" /> instance.</param>
		''' <param name="aspParams">An array of <see cref="SqlParameter" /> objects.</param>
		''' <param name="strOrderBy">A string containing the column name to sort by.</param>
		Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
			' The WHERE clause is built before the ORDER BY is appended. The sort text is checked
			' only after the parameter names have been checked.
			Using tmTrace As New TraceObject
				Try

					Dim lstrWhereClauses As New List(Of String)
					Dim strSQL As String
					Dim sprmParam As SqlParameter

					' Initialise our fields
					strSQL = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"

					' Build the where clauses
					For Each sprmParam In aspParams
						If Not sprmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmParam.ParameterName)
						lstrWhereClauses.Add("[" & sprmParam.ParameterName.Trim(New Char() {"@"c}).Replace("]", "]]") & "] = " & sprmParam.ParameterName)
					Next

					' Add the WHERE clause
					If lstrWhereClauses.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")

					' Add the ORDER BY clause
					If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
					' strOrderBy has passed the check above. It may hold only word characters,
					' brackets, whitespace, commas and dots, so "[CardLogTimestamp] DESC,
					' [CardID]" is accepted and anything with a quote, semicolon or parenthesis is
					' rejected. An empty string fails too, so a sort is always required. Because
					' the check runs before the connection is opened, a rejected clause never
					' opens one.
					strSQL &= " ORDER BY " & strOrderBy

					Using mcnConnection As New SqlConnection(g_strConnectionString)
						mcnConnection.Open()

						' Create our command
						Using mscCommand As New SqlCommand(strSQL, mcnConnection)
							mscCommand.CommandTimeout = 60
							mscCommand.Parameters.AddRange(aspParams)

							Using madpAdapter As New SqlDataAdapter(mscCommand)

								' Fill the dataset
								madpAdapter.Fill(dsDataSet, "PosLoyaltyCardLogs")

							End Using
						End Using

						mcnConnection.Close()
					End Using

				Catch ex As Threading.ThreadAbortException
					tmTrace.Exception(ex)
					Throw

				Catch ex As Exception
					tmTrace.Exception(ex)
					Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

				End Try
			End Using
		End Sub

	#End Region


	#Region " Parameterised (LIKE) "

		''' <summary>
		''' Fills an existing <see cref="clsDsPosLoyaltyCardLogs" /> with records that match the specified filter criteria.
		''' </summary>
		''' <param name="dsDataSet">A <see cref="DataSet" /> instance.</param>
		''' <param name="aspParams">An array of <see cref="SqlParameter" /> objects.</param>
		Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
			' This is the own-connection form of GetRecordLike, and the rows are added to the
			' caller's data set.
			Using tmTrace As New TraceObject
				Try

					Dim lstrWhereClauses As New List(Of String)
					Dim strSQL As String
					Dim sprmParam As SqlParameter

					' Initialise our fields
					strSQL = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"

					' Build the where clauses
					For Each sprmParam In aspParams
						If Not sprmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmParam.ParameterName)
						' As in GetRecordLike, a String value is compared with LIKE and its
						' pattern characters apply, while every other value uses '='.
						If TypeOf sprmParam.Value Is String Then
							lstrWhereClauses.Add("[" & sprmParam.ParameterName.Trim(New Char() {"@"c}).Replace("]", "]]") & "] LIKE " & sprmParam.ParameterName)
						Else
							lstrWhereClauses.Add("[" & sprmParam.ParameterName.Trim(New Char() {"@"c}).Replace("]", "]]") & "] = " & sprmParam.ParameterName)
						End If
					Next

					' Add the WHERE clause
					If lstrWhereClauses.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")

					Using mcnConnection As New SqlConnection(g_strConnectionString)
						mcnConnection.Open()

						' Create our command
						Using mscCommand As New SqlCommand(strSQL, mcnConnection)
							mscCommand.CommandTimeout = 60
							mscCommand.Parameters.AddRange(aspParams)

							Using madpAdapter As New SqlDataAdapter(mscCommand)

								' Fill the dataset
								madpAdapter.Fill(dsDataSet, "PosLoyaltyCardLogs")

							End Using
						End Using

						mcnConnection.Close()
					End Using

				Catch ex As Threading.ThreadAbortException
					tmTrace.Exception(ex)
					Throw

				Catch ex As Exception
					tmTrace.Exception(ex)
					Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

				End Try
			End Using
		End Sub

		''' <summary>
		''' Fills an existing <see cref="clsDsPosLoyaltyCardLogs" /> with records that match the specified filter criteria.
		''' </summary>
		''' <param name="dsDataSet">A <see cref="DataSet" /> instance.</param>
		''' <param name="aspParams">An array of <see cref="SqlParameter" /> objects.</param>
		''' <param name="strOrderBy">A string containing the column name to sort by.</param>
		Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
			Using tmTrace As New TraceObject
				Try

					Dim lstrWhereClauses As New List(Of String)
					Dim strSQL As String
					Dim sprmParam As SqlParameter

					' Initialise our fields
					strSQL = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"

					' Build the where clauses
					For Each sprmParam In aspParams
						If Not sprmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmParam.ParameterName)
						If TypeOf sprmParam.Value Is String Then
							lstrWhereClauses.Add("[" & sprmParam.ParameterName.Trim(New Char() {"@"c}).Replace("]", "]]") & "] LIKE " & sprmParam.ParameterName)
						Else
							lstrWhereClauses.Add("[" & sprmParam.ParameterName.Trim(New Char() {"@"c}).Replace("]", "]]") & "] = " & sprmParam.ParameterName)
						End If
					Next

					' Add the WHERE clause
					If lstrWhereClauses.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhereClauses.ToArray, " AND ")

					' Add the ORDER BY clause
					If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
					' The same ORDER BY check as FillSort applies, after the LIKE and '=' clauses
					' have been built.
					strSQL &= " ORDER BY " & strOrderBy

					Using mcnConnection As New SqlConnection(g_strConnectionString)
						mcnConnection.Open()

						' Create our command
						Using mscCommand As New SqlCommand(strSQL, mcnConnection)
							mscCommand.CommandTimeout = 60
							mscCommand.Parameters.AddRange(aspParams)

							Using madpAdapter As New SqlDataAdapter(mscCommand)

								' Fill the dataset
								madpAdapter.Fill(dsDataSet, "PosLoyaltyCardLogs")

							End Using
						End Using

						mcnConnection.Close()
					End Using

				Catch ex As Threading.ThreadAbortException
					tmTrace.Exception(ex)
					Throw

				Catch ex As Exception
					tmTrace.Exception(ex)
					Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

				End Try
			End Using
		End Sub

	#End Region


	#Region " Get Record By ID "

		''' <summary>
		''' Fills an existing <see cref="clsDsPosLoyaltyCardLogs" /> with records that match the field criteria.
		''' </summary>
		''' <param name="dsDataSet">A <see cref="DataSet" /> instance.</param>
		''' <param name="guidCardLogID">The primary key value.</param>
		Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidCardLogID As Guid)
			' At most the row with this key is added to the data set. No other rows already in it
			' are removed.
			Using tmTrace As New TraceObject
				Try

					' Initialise our fields
					Dim strSQL As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs] WHERE [CardLogID] = @CardLogID"

					Using mcnConnection As New SqlConnection(g_strConnectionString)
						mcnConnection.Open()

						' Create our command
						Using mscCommand As New SqlCommand(strSQL, mcnConnection)
							mscCommand.CommandTimeout = 60
							mscCommand.Parameters.AddWithValue("@CardLogID", guidCardLogID)

							Using madpAdapter As New SqlDataAdapter(mscCommand)

								' Fill the dataset
								madpAdapter.Fill(dsDataSet, "PosLoyaltyCardLogs")

							End Using
						End Using

						mcnConnection.Close()
					End Using

				Catch ex As Threading.ThreadAbortException
					tmTrace.Exception(ex)
					Throw

				Catch ex As Exception
					tmTrace.Exception(ex)
					Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

				End Try
			End Using
		End Sub

		''' <summary>
		''' Fills an existing <see cref="DataSet" /> with a <see cref="clsDsPosLoyaltyCardLogs" /> with records that match the field criteria.
		''' </summary>
		''' <param name="dsDataSet">A <see cref="DataSet" /> instance.</param>
		''' <param name="strOrderBy">A string containing the column name to sort by.</param>
		''' <param name="guidCardLogID">The primary key value.</param>
		Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal guidCardLogID As Guid)
			' The result holds one key, but strOrderBy is still checked and must not be empty.
			Using tmTrace As New TraceObject
				Try

					' Only allow column names, brackets, commas and sort directions in the ORDER BY clause
					If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)

					' Initialise our fields
					Dim strSQL As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs] WHERE [CardLogID] = @CardLogID ORDER BY " & strOrderBy

					Using mcnConnection As New SqlConnection(g_strConnectionString)
						mcnConnection.Open()

						' Create our command
						Using mscCommand As New SqlCommand(strSQL, mcnConnection)
							mscCommand.CommandTimeout = 60
							mscCommand.Parameters.AddWithValue("@CardLogID", guidCardLogID)

							Using madpAdapter As New SqlDataAdapter(mscCommand)

								' Fill the dataset
								madpAdapter.Fill(dsDataSet, "PosLoyaltyCardLogs")

							End Using
						End Using

						mcnConnection.Close()
					End Using

				Catch ex As Threading.ThreadAbortException
					tmTrace.Exception(ex)
					Throw

				Catch ex As Exception
					tmTrace.Exception(ex)
					Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

				End Try
			End Using
		End Sub

	#End Region


	#Region " Fill with SqlConnection "

		''' <summary>
		''' Fills an existing <see cref="DataSet" /> with <see cref="clsDsPosLoyaltyCardLogs" /> records.
		''' </summary>
		''' <param name="dsDataSet">A <see cref="DataSet" /> instance.</param>
		''' <param name="scConnection">A <see cref="SqlConnection" /> instance.</param>
		Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
			' The caller owns scConnection, and it is neither opened nor closed here.
			' SqlDataAdapter.Fill opens a closed connection and closes it again afterwards, but
			' leaves an already open one open. No transaction is set on the command, so a
			' connection with a pending local transaction makes the command throw.
			Using tmTrace As New TraceObject
				Try

					' Initialise our fields
					Dim strSQL As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"

					' Create our command
					Using mscCommand As New SqlCommand(strSQL, scConnection)
						mscCommand.CommandTimeout = 60

						Using madpAdapter As New SqlDataAdapter(mscCommand)

							' Fill the dataset
							madpAdapter.Fill(dsDataSet, "PosLoyaltyCardLogs")

						End Using
					End Using

				Catch ex As Threading.ThreadAbortException
					tmTrace.Exception(ex)
					Throw

				Catch ex As Exception
					tmTrace.Exception(ex)
					Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

				End Try
			End Using
		End Sub

		''' <summary>
		''' Fills an existing <see cref="DataSet" /> with <see cref="clsDsPosLoyaltyCardLogs" /> records.
		''' </summary>
		''' <param name="dsDataSet">A <see cref="DataSet" /> instance.</param>
		''' <param name="strOrderBy">A string containing the column name to sort by.</param>
		''' <param name="scConnection">A <see cref="SqlConnection" /> instance.</param>
		Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
			' The same caller-connection rules apply as in Fill above, and the ORDER BY text is
			' checked before the SQL is built.
			Using tmTrace As New TraceObject
				Try

					' Only allow column names, brackets, commas and sort directions in the ORDER BY clause
					If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)

					' Initialise our fields
					Dim strSQL As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs] ORDER BY " & strOrderBy

					' Create our command
					Using mscCommand As New SqlCommand(strSQL, scConnection)
						mscCommand.CommandTimeout = 60

						Using madpAdapter As New SqlDataAdapter(mscCommand)

							' Fill the dataset
							madpAdapter.Fill(dsDataSet, "PosLoyaltyCardLogs")

						End Using
					End Using

				Catch ex As Threading.ThreadAbortException
					tmTrace.Exception(ex)
					Throw

				Catch ex As Exception
					tmTrace.Exception(ex)
					Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Fill: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

				End Try
			End Using
		End Sub

	#End Region

#End Region

End Class
