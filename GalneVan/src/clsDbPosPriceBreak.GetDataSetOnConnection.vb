Option Explicit On
Option Infer Off

Imports System.Data
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPriceBreak

	''' <summary>
	''' Matches a record based on the like operator.
	''' SELECT * FROM [PosPriceBreak] WHERE [@ParameterName] LIKE @Value
	''' </summary>
	''' <param name="scConnection">A SqlConnection with which to perform the query.</param>
	''' <param name="aspParams">An array of SqlParameter() consisting of @ParameterName, @Value pairs.</param>
	''' <returns>A clsDsPosPriceBreak object.</returns>
	<DebuggerStepThrough()>
	Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPriceBreak
		' The trace scope stays open until the function exits, including when an exception is
		' rethrown.
		Using oTrace As New TraceObject
			Dim oReturn As clsDsPosPriceBreak
			Try
				Dim strSQL As String
				Dim lstWhereClauses As New List(Of String)
				Dim oWhere As SqlParameter

				'Create SQL statement
				strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

				For Each oWhere In aspParams
					' The same name is used twice: trimmed of "@" it becomes the column, and
					' untrimmed it is the placeholder matched against the parameter. Without the
					' leading "@", the placeholder would not bind.
					If Not oWhere.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oWhere.ParameterName)
					Else
						' String values are compared with LIKE, so % and _ inside the value act as
						' wildcards; any other type is compared with =. For example, @Name =
						' "Rose%" gives [Name] LIKE @Name and matches every name starting with
						' Rose, while @Active = True gives [Active] = @Active. A DBNull value also
						' takes the = branch, and with ANSI_NULLS on, = NULL matches no rows.
						If TypeOf oWhere.Value Is String Then
							' "@Name" becomes the column [Name]. Trim also strips trailing "@"
							' characters, not only the leading one.
							lstWhereClauses.Add("[" & oWhere.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oWhere.ParameterName)
						Else
							lstWhereClauses.Add("[" & oWhere.ParameterName.Trim(New Char() {"@"c}) & "] = " & oWhere.ParameterName)
						End If
					End If
				Next
				' When no parameters are passed, the ParamArray is an empty array and no WHERE
				' clause is added, so every row in the table is returned.
				If lstWhereClauses.Count > 0 Then
					' All conditions are joined with AND. For example, @Name and @Active give
					' "WHERE [Name] LIKE @Name AND [Active] = @Active".
					strSQL += " WHERE " & Join(lstWhereClauses.ToArray(), " AND ")
				End If

				'Fill dataset
				Using scCommand As New SqlCommand(strSQL, scConnection)
					' This gives 60 seconds instead of the 30-second default before the query is
					' cancelled with a timeout error.
					scCommand.CommandTimeout = 60
					' Each SqlParameter can belong to only one command's parameter collection at a
					' time, so callers must pass new parameter objects on every call rather than
					' reusing ones already added to another command.
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						oReturn = New clsDsPosPriceBreak
						' Rows go into the dataset table named PosPriceBreak. Any other name would
						' make Fill add a new untyped table, leaving the typed table empty.
						sdaAdapter.Fill(oReturn, "PosPriceBreak")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				' A thread abort is traced and rethrown unchanged rather than wrapped, so callers
				' still see a ThreadAbortException. This catch must stay ahead of the general
				' Exception catch, or that catch would take it first.
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				' Every other failure, including a missing "@" raised above, is wrapped in an
				' ApplicationException. The original is kept as the inner exception and its
				' message is appended.
				Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
			End Try
			' This is reached only when the Try block completes, because every failure path
			' throws, so oReturn is always assigned here.
			Return oReturn
		End Using
	End Function

	''' <summary>
	''' Matches a record based on the like operator.
	''' SELECT * FROM [PosPriceBreak] WHERE [@ParameterName] LIKE @Value
	''' </summary>
	''' <param name="strOrderBy">The ORDER BY part of the SQL statement.</param>
	''' <param name="scConnection">A SqlConnection with which to perform the query.</param>
	''' <param name="aspParams">An array of SqlParameter() consisting of @ParameterName, @Value pairs.</param>
	''' <returns>A clsDsPosPriceBreak object.</returns>
	<DebuggerStepThrough()>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPriceBreak
		Using oTrace As New TraceObject
			Dim oReturn As clsDsPosPriceBreak
			Try
				Dim strSQL As String
				Dim lstWhereClauses As New List(Of String)
				Dim oWhere As SqlParameter

				'Create SQL statement
				strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

				' Uses the same matching rule as GetDataSetLike: strings use LIKE, and all other
				' values use =.
				For Each oWhere In aspParams
					If Not oWhere.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oWhere.ParameterName)
					Else
						' Here % and _ in a string value are treated as wildcards.
						If TypeOf oWhere.Value Is String Then
							lstWhereClauses.Add("[" & oWhere.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oWhere.ParameterName)
						Else
							lstWhereClauses.Add("[" & oWhere.ParameterName.Trim(New Char() {"@"c}) & "] = " & oWhere.ParameterName)
						End If
					End If
				Next
				If lstWhereClauses.Count > 0 Then
					strSQL += " WHERE " & Join(lstWhereClauses.ToArray(), " AND ")
				End If
				' strOrderBy is appended as SQL text, not as a parameter, so it must be a valid
				' column list such as "[Name] ASC, [StartDate] DESC".
				strSQL += " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'Fill dataset
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						oReturn = New clsDsPosPriceBreak
						sdaAdapter.Fill(oReturn, "PosPriceBreak")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
			End Try
			Return oReturn
		End Using
	End Function

	''' <summary>
	''' Gets a clsDsPosPriceBreak.
	''' SELECT * FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID
	''' </summary>
	''' <param name="scConnection">A SqlConnection with which to perform the query.</param>
	''' <param name="guidPriceBreakID">The key to lookup the data with.</param>
	''' <returns>A clsDsPosPriceBreak object.</returns>
	<DebuggerStepThrough()>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal guidPriceBreakID As Guid) As clsDsPosPriceBreak
		Using oTrace As New TraceObject
			Dim oReturn As clsDsPosPriceBreak
			Try
				Dim strSQL As String

				'Create SQL statement
				strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID"

				'Fill dataset
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					' AddWithValue infers uniqueidentifier from the Guid type. Guid.Empty is sent
					' as a normal value, not as NULL.
					scCommand.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						oReturn = New clsDsPosPriceBreak
						sdaAdapter.Fill(oReturn, "PosPriceBreak")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
			End Try
			Return oReturn
		End Using
	End Function

	''' <summary>
	''' Gets a clsDsPosPriceBreak.
	''' SELECT * FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID
	''' </summary>
	''' <param name="strOrderBy">The ORDER BY part of the SQL statement.</param>
	''' <param name="scConnection">A SqlConnection with which to perform the query.</param>
	''' <param name="guidPriceBreakID">The key to lookup the data with.</param>
	''' <returns>A clsDsPosPriceBreak object.</returns>
	<DebuggerStepThrough()>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidPriceBreakID As Guid) As clsDsPosPriceBreak
		Using oTrace As New TraceObject
			Dim oReturn As clsDsPosPriceBreak
			Try
				Dim strSQL As String

				'Create SQL statement
				strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'Fill dataset
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						oReturn = New clsDsPosPriceBreak
						sdaAdapter.Fill(oReturn, "PosPriceBreak")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreak.GetDataSet: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
			End Try
			Return oReturn
		End Using
	End Function

	''' <summary>
	''' Gets a single row in a clsDsPosPriceBreak.
	''' SELECT * FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID
	''' </summary>
	''' <param name="scConnection">A SqlConnection with which to perform the query.</param>
	''' <param name="guidPriceBreakID">The key to lookup the data with.</param>
	''' <returns>A clsDsPosPriceBreak object.</returns>
	<DebuggerStepThrough()>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal guidPriceBreakID As Guid) As clsDsPosPriceBreak
		' Fills the whole dataset, which is the same result as GetDataSet for this key.
		Using oTrace As New TraceObject
			Dim oReturn As clsDsPosPriceBreak
			Try
				Dim strSQL As String

				'Create SQL statement
				strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID"

				'Fill dataset
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						oReturn = New clsDsPosPriceBreak
						sdaAdapter.Fill(oReturn, "PosPriceBreak")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreak.GetRecord: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
			End Try
			Return oReturn
		End Using
	End Function

	''' <summary>
	''' Gets a single row in a clsDsPosPriceBreak.
	''' SELECT * FROM [PosPriceBreak] WHERE [@ParameterName] = @Value
	''' </summary>
	''' <param name="scConnection">A SqlConnection with which to perform the query.</param>
	''' <param name="aspParams">An array of SqlParameter() consisting of @ParameterName, @Value pairs.</param>
	''' <returns>A clsDsPosPriceBreak object.</returns>
	<DebuggerStepThrough()>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPriceBreak
		Using oTrace As New TraceObject
			Dim oReturn As clsDsPosPriceBreak
			Try
				Dim strSQL As String
				Dim lstWhereClauses As New List(Of String)
				Dim oWhere As SqlParameter

				'Create SQL statement
				strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

				For Each oWhere In aspParams
					If Not oWhere.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oWhere.ParameterName)
					Else
						' This overload always uses =, even for strings, so "Rose%" matches only
						' the literal text Rose%, unlike the Like variants.
						lstWhereClauses.Add("[" & oWhere.ParameterName.Trim(New Char() {"@"c}) & "] = " & oWhere.ParameterName)
					End If
				Next
				If lstWhereClauses.Count > 0 Then
					strSQL += " WHERE " & Join(lstWhereClauses.ToArray(), " AND ")
				End If

				'Fill dataset
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						oReturn = New clsDsPosPriceBreak
						sdaAdapter.Fill(oReturn, "PosPriceBreak")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreak.GetRecord: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
			End Try
			Return oReturn
		End Using
	End Function

	''' <summary>
	''' Gets a single row in a clsDsPosPriceBreak.
	''' SELECT * FROM [PosPriceBreak] WHERE [@ParameterName] LIKE @Value
	''' </summary>
	''' <param name="scConnection">A SqlConnection with which to perform the query.</param>
	''' <param name="aspParams">An array of SqlParameter() consisting of @ParameterName, @Value pairs.</param>
	''' <returns>A clsDsPosPriceBreak object.</returns>
	<DebuggerStepThrough()>
	Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPriceBreak
		Using oTrace As New TraceObject
			Dim oReturn As clsDsPosPriceBreak
			Try
				Dim strSQL As String
				Dim lstWhereClauses As New List(Of String)
				Dim oWhere As SqlParameter

				'Create SQL statement
				strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

				' Even though this is named as a single record lookup, every matching row is
				' filled into the dataset.
				For Each oWhere In aspParams
					If Not oWhere.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oWhere.ParameterName)
					Else
						' Here % and _ in a string value are treated as wildcards.
						If TypeOf oWhere.Value Is String Then
							lstWhereClauses.Add("[" & oWhere.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oWhere.ParameterName)
						Else
							lstWhereClauses.Add("[" & oWhere.ParameterName.Trim(New Char() {"@"c}) & "] = " & oWhere.ParameterName)
						End If
					End If
				Next
				If lstWhereClauses.Count > 0 Then
					strSQL += " WHERE " & Join(lstWhereClauses.ToArray(), " AND ")
				End If

				'Fill dataset
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						oReturn = New clsDsPosPriceBreak
						sdaAdapter.Fill(oReturn, "PosPriceBreak")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreak.GetRecord: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
			End Try
			Return oReturn
		End Using
	End Function

	''' <summary>
	''' Returns a clsDrPosPriceBreak populated according to an SQL result set.
	''' SELECT * FROM [PosPriceBreak] 
	''' </summary>
	''' <param name="scConnection">A SqlConnection with which to perform the query.</param>
	''' <param name="stTransaction">A SqlTransaction with which to perform the query.</param>
	''' <returns>A clsDrPosPriceBreak object.</returns>
	<DebuggerStepThrough()>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDrPosPriceBreak
		Using oTrace As New TraceObject
			' Starting at Nothing is what makes an empty result return Nothing instead of failing.
			Dim drReturn As clsDrPosPriceBreak = Nothing
			Try
				Dim strSQL As String

				'Create SQL statement
				strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

				'Fill datatable
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Using dtPosPriceBreak As New clsDtPosPriceBreak
							sdaAdapter.Fill(dtPosPriceBreak)
							' Only the first row is returned, and Nothing when no row matches.
							' This query has no ORDER BY, so SQL Server does not fix which row
							' comes first.
							If dtPosPriceBreak.Rows.Count > 0 Then
								drReturn = dtPosPriceBreak.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreak.GetDataRow: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
			End Try
			Return drReturn
		End Using
	End Function

	''' <summary>
	''' Returns a clsDrPosPriceBreak populated according to an SQL result set.
	''' SELECT * FROM [PosPriceBreak] WHERE [@ParameterName] = @Value
	''' </summary>
	''' <param name="scConnection">A SqlConnection with which to perform the query.</param>
	''' <param name="stTransaction">A SqlTransaction with which to perform the query.</param>
	''' <param name="aspParams">An array of SqlParameter() consisting of @ParameterName, @Value pairs.</param>
	''' <returns>A clsDrPosPriceBreak object.</returns>
	<DebuggerStepThrough()>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosPriceBreak
		Using oTrace As New TraceObject
			Dim drReturn As clsDrPosPriceBreak = Nothing
			Try
				Dim strSQL As String
				Dim lstWhereClauses As New List(Of String)
				Dim oWhere As SqlParameter

				'Create SQL statement
				strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

				For Each oWhere In aspParams
					If Not oWhere.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oWhere.ParameterName)
					Else
						' This overload always uses =, including for string values, so % and _ are
						' matched literally.
						lstWhereClauses.Add("[" & oWhere.ParameterName.Trim(New Char() {"@"c}) & "] = " & oWhere.ParameterName)
					End If
				Next
				If lstWhereClauses.Count > 0 Then
					strSQL += " WHERE " & Join(lstWhereClauses.ToArray(), " AND ")
				End If

				'Fill datatable
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Using dtPosPriceBreak As New clsDtPosPriceBreak
							sdaAdapter.Fill(dtPosPriceBreak)
							' When several rows match, the query has no ORDER BY, so which row
							' comes back first is not fixed.
							If dtPosPriceBreak.Rows.Count > 0 Then
								drReturn = dtPosPriceBreak.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreak.GetDataRow: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
			End Try
			Return drReturn
		End Using
	End Function

	''' <summary>
	''' Returns a clsDrPosPriceBreak populated according to an SQL result set.
	''' SELECT * FROM [PosPriceBreak] WHERE [@ParameterName] LIKE @Value
	''' </summary>
	''' <param name="scConnection">A SqlConnection with which to perform the query.</param>
	''' <param name="stTransaction">A SqlTransaction with which to perform the query.</param>
	''' <param name="aspParams">An array of SqlParameter() consisting of @ParameterName, @Value pairs.</param>
	''' <returns>A clsDrPosPriceBreak object.</returns>
	<DebuggerStepThrough()>
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosPriceBreak
		Using oTrace As New TraceObject
			Dim drReturn As clsDrPosPriceBreak = Nothing
			Try
				Dim strSQL As String
				Dim lstWhereClauses As New List(Of String)
				Dim oWhere As SqlParameter

				'Create SQL statement
				strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

				' Matching rows are filtered by these conditions, but only the first one is
				' returned below.
				For Each oWhere In aspParams
					If Not oWhere.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oWhere.ParameterName)
					Else
						If TypeOf oWhere.Value Is String Then
							' Here % and _ in a string value are treated as wildcards.
							lstWhereClauses.Add("[" & oWhere.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oWhere.ParameterName)
						Else
							lstWhereClauses.Add("[" & oWhere.ParameterName.Trim(New Char() {"@"c}) & "] = " & oWhere.ParameterName)
						End If
					End If
				Next
				If lstWhereClauses.Count > 0 Then
					strSQL += " WHERE " & Join(lstWhereClauses.ToArray(), " AND ")
				End If

				'Fill datatable
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Using dtPosPriceBreak As New clsDtPosPriceBreak
							sdaAdapter.Fill(dtPosPriceBreak)
							' With no ORDER BY, the returned row is whichever one SQL Server reads
							' first.
							If dtPosPriceBreak.Rows.Count > 0 Then
								drReturn = dtPosPriceBreak.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreak.GetDataRow: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
			End Try
			Return drReturn
		End Using
	End Function

	''' <summary>
	''' Gets a single row in a clsDtPosPriceBreak.
	''' SELECT * FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID
	''' </summary>
	''' <param name="scConnection">A SqlConnection with which to perform the query.</param>
	''' <param name="stTransaction">A SqlTransaction with which to perform the query.</param>
	''' <param name="guidPriceBreakID">The key to lookup the data with.</param>
	''' <returns>A clsDrPosPriceBreak object.</returns>
	<DebuggerStepThrough()>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPriceBreakID As Guid) As clsDrPosPriceBreak
		Using oTrace As New TraceObject
			Dim drReturn As clsDrPosPriceBreak = Nothing
			Try
				Dim strSQL As String

				'Create SQL statement
				strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID"

				'Fill datatable
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Using dtPosPriceBreak As New clsDtPosPriceBreak
							sdaAdapter.Fill(dtPosPriceBreak)
							' When no row has this key, the function returns Nothing.
							If dtPosPriceBreak.Rows.Count > 0 Then
								drReturn = dtPosPriceBreak.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreak.GetDataRow: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
			End Try
			Return drReturn
		End Using
	End Function

	''' <summary>
	''' Returns a clsDtPosPriceBreak populated according to an SQL result set.
	''' SELECT * FROM [PosPriceBreak]
	''' </summary>
	''' <param name="scConnection">A SqlConnection with which to perform the query.</param>
	''' <param name="stTransaction">A SqlTransaction with which to perform the query.</param>
	''' <returns>A clsDtPosPriceBreak object</returns>
	<DebuggerStepThrough()>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPosPriceBreak
		Using oTrace As New TraceObject
			Dim dtReturn As clsDtPosPriceBreak
			Try
				Dim strSQL As String

				'Create SQL statement
				strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak]"

				'Fill datatable
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						' Fill adds its rows to this new, empty typed table, so the result holds
						' only this query's rows.
						dtReturn = New clsDtPosPriceBreak
						sdaAdapter.Fill(dtReturn)
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
			End Try
			Return dtReturn
		End Using
	End Function

	''' <summary>
	''' Returns a clsDtPosPriceBreak populated according to an SQL result set.
	''' SELECT * FROM [PosPriceBreak]
	''' </summary>
	''' <param name="strOrderBy">The ORDER BY part of the SQL statement.</param>
	''' <param name="scConnection">A SqlConnection with which to perform the query.</param>
	''' <param name="stTransaction">A SqlTransaction with which to perform the query.</param>
	''' <returns>A clsDtPosPriceBreak object</returns>
	<DebuggerStepThrough()>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPosPriceBreak
		Using oTrace As New TraceObject
			Dim dtReturn As clsDtPosPriceBreak
			Try
				Dim strSQL As String

				'Create SQL statement
				strSQL = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], [EndDate], [AvailableDays], [Active] FROM [PosPriceBreak] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'Fill datatable
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dtReturn = New clsDtPosPriceBreak
						sdaAdapter.Fill(dtReturn)
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex)
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreak.GetDataTable: Error retrieving data from table ""PosPriceBreak"": " & ex.Message, ex)
			End Try
			Return dtReturn
		End Using
	End Function

End Class
