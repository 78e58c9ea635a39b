' Loads rows of the ProductType table into a caller's DataSet, always into a DataTable named
' ProductType, through shared overloads that differ in how the SELECT is filtered, sorted and
' connected. Each overload builds its SQL text, adds an optional WHERE clause and an optional
' ORDER BY text, then runs it through a data adapter. The WHERE clause comes from SqlParameter
' names or from an exact ID match, and the ORDER BY text is first passed through
' ValidateOrderByClause. The first group opens and disposes its own connection from
' g_strConnectionString, while the second group runs on a connection the caller supplies and
' leaves its lifetime to the caller. Identifier quoting switches between backticks and square
' brackets on the MYSQL compilation constant, and each public overload reports failures to a
' TraceObject before rethrowing.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbProductType

	#Region "Methods - Private - Validation"
	''' <summary>
	''' Returns the text to append after ORDER BY: the caller's text unchanged when it matches
	''' g_strOrderByListPattern, otherwise it throws an ArgumentException. Callers invoke it inside
	''' their Try blocks, so that ArgumentException reaches their own callers wrapped in an
	''' ApplicationException, with the ArgumentException as InnerException. Example: "" returns
	''' fldProductTypeID, so a FillSort call with no sort text orders by ID.
	''' </summary>
	Private Shared Function ValidateOrderByClause(ByVal strOrderBy As String) As String
		' Null, empty or whitespace-only input skips the pattern check and falls back to the ID column.
		If String.IsNullOrWhiteSpace(strOrderBy) Then
			' Left unquoted, which both the bracket and the backtick dialects accept for this
			' plain name.
			Return "fldProductTypeID"
		End If
		' Regex.IsMatch succeeds if the pattern matches anywhere in the text, so how much of the
		' clause is constrained depends on the anchors in g_strOrderByListPattern. Text that
		' passes is concatenated into the SQL exactly as given.
		If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
			Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy, "strOrderBy")
		End If
		Return strOrderBy
	End Function
	#End Region

	#Region "Methods - Public - Fill DataSet"
	''' <summary>
	''' Loads every row with the six listed columns and no WHERE or ORDER BY, so row order is
	''' whatever the server returns. It opens and disposes its own connection within the call.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
		' Created outside the Try so it is disposed only after the catch blocks have reported to
		' it, whether the call succeeds or fails.
		Using trcObject As New modPerformance.TraceObject()
			Try

				Dim strSQL As String
				Dim strConnection As String

#If MYSQL Then
				' Compiled only when MYSQL is defined; backticks are MySQL identifier quotes,
				' whereas the Else text uses SQL Server brackets. Keep both strings listing the
				' same columns in the same order.
				strSQL = "SELECT `fldProductTypeID`, `fldProductTypeDescription`, `fldProductTypeActive`, `fldProductTypeOrder`, `fldProductTypeIsSubOp`, `ProductExoGroupID` FROM `ProductType`"
#Else
				strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
#End If

				' The Using disposes the connection even when Open or Fill throws. If
				' g_strConnectionString does not describe a reachable server, Open fails and the
				' error is wrapped by the general catch below.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						' Measured in seconds; it replaces the SqlCommand default of 30.
						scCommand.CommandTimeout = 60

#If MYSQL Then
						Using sdaDataAdapter As New MySqlDataAdapter(scCommand)
#Else
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
#End If
							' Adds rows to the DataTable named ProductType in dsDataSet, creating
							' it with the result's columns if absent. Calling again on the same
							' DataSet appends rows, or refreshes matching rows if the table has a
							' primary key, so clear the table first when only a fresh result is
							' wanted.
							sdaDataAdapter.Fill(dsDataSet, "ProductType")
						End Using
					End Using
					' An explicit close before the Using disposal; Dispose would also close the
					' connection.
					scConnection.Close()
				End Using

			Catch thrEx As Threading.ThreadAbortException
				' Thread aborts are caught first so they are recorded and rethrown with a bare
				' Throw, keeping their type and stack instead of being wrapped by the general
				' handler.
				trcObject.Exception(thrEx)
				Throw
			Catch excError As Exception
				trcObject.Exception(excError)
				' Any other failure is rethrown as ApplicationException, with the table name and
				' original message in its text and the original as InnerException. This covers
				' connection, SQL, adapter and validation errors, so callers looking for a
				' SqlException must inspect InnerException.
				Throw New ApplicationException("clsDbProductType.Fill: " & _
					"Error retrieving data from table ""ProductType"": " & _
					excError.Message, excError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Runs the same query as the parameterless Fill with an ORDER BY appended. The sort text is
	''' checked before any SQL is built or a connection opened, so a rejected clause never reaches
	''' the server. Example: "fldProductTypeOrder, fldProductTypeDescription" yields ... FROM
	''' [ProductType] ORDER BY fldProductTypeOrder, fldProductTypeDescription, provided the pattern
	''' accepts it.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
		Using trcObject As New modPerformance.TraceObject()
			Try

				Dim strSQL As String
				Dim strConnection As String

				' Reassigning the argument turns Nothing or blank into fldProductTypeID, so the
				' ORDER BY clause below is never empty.
				strOrderBy = ValidateOrderByClause(strOrderBy)

#If MYSQL Then
				strSQL = "SELECT `fldProductTypeID`, `fldProductTypeDescription`, `fldProductTypeActive`, `fldProductTypeOrder`, `fldProductTypeIsSubOp`, `ProductExoGroupID` FROM `ProductType` ORDER BY " & strOrderBy
#Else
				strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] ORDER BY " & strOrderBy
#End If

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60

#If MYSQL Then
						Using sdaDataAdapter As New MySqlDataAdapter(scCommand)
#Else
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
#End If
							sdaDataAdapter.Fill(dsDataSet, "ProductType")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch thrEx As Threading.ThreadAbortException
				trcObject.Exception(thrEx)
				Throw
			Catch excError As Exception
				trcObject.Exception(excError)
				Throw New ApplicationException("clsDbProductType.Fill: " & _
					"Error retrieving data from table ""ProductType"": " & _
					excError.Message, excError)
			End Try
		End Using
	End Sub


	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
		Using trcObject As New modPerformance.TraceObject()
			Try

				Dim strSQL As String
				Dim strConnection As String
				' Holds one condition per parameter, in argument order.
				Dim astrSQL As New List(Of String)

#If MYSQL Then
				strSQL = "SELECT `fldProductTypeID`, `fldProductTypeDescription`, `fldProductTypeActive`, `fldProductTypeOrder`, `fldProductTypeIsSubOp`, `ProductExoGroupID` FROM `ProductType`"
#Else
				strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
#End If
				' Omitting the ParamArray argument gives an empty array and an unfiltered query.
				' Passing Nothing explicitly makes this For Each throw, and that error is wrapped
				' by the general catch.
				For Each objParam As SqlParameter In aspParams
					' The name serves both as the placeholder text and, with the @ removed, as the
					' column name, so it is checked here before any connection opens. The
					' ApplicationException thrown here is itself rewrapped by the general catch.
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
#If MYSQL Then
					' Trim removes @ from both ends, so @fldProductTypeOrder becomes
					' fldProductTypeOrder. The remainder must be an exact column of ProductType or
					' the server rejects the query.
					astrSQL.Add("`" & objParam.ParameterName.Trim("@"c) & "` = " & objParam.ParameterName)
#Else
					astrSQL.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
#End If
				Next
				' Joining an empty list would leave a dangling WHERE, so the clause is appended
				' only when at least one condition exists.
				If astrSQL.Count > 0 Then
					strSQL &= " WHERE " & Join(astrSQL.ToArray, " AND ")
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						' Attaches the caller's own parameter objects to this command, so their
						' types, sizes and values are exactly what the server receives.
						scCommand.Parameters.AddRange(aspParams)
#If MYSQL Then
						Using sdaDataAdapter As New MySqlDataAdapter(scCommand)
#Else
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
#End If
							sdaDataAdapter.Fill(dsDataSet, "ProductType")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch thrEx As Threading.ThreadAbortException
				trcObject.Exception(thrEx)
				Throw
			Catch excError As Exception
				trcObject.Exception(excError)
				Throw New ApplicationException("clsDbProductType.Fill: " & _
					"Error retrieving data from table ""ProductType"": " & _
					excError.Message, excError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Combines the equality filter of the ParamArray Fill with a validated ORDER BY. The ORDER BY
	''' is appended after the WHERE so the statement keeps its SELECT ... WHERE ... ORDER BY order.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
		Using trcObject As New modPerformance.TraceObject()
			Try

				Dim strSQL As String
				Dim strConnection As String
				Dim astrSQL As New List(Of String)

				' Validation runs before the parameter loop, so a bad sort clause is reported
				' first even when a parameter name is also malformed.
				strOrderBy = ValidateOrderByClause(strOrderBy)

#If MYSQL Then
				strSQL = "SELECT `fldProductTypeID`, `fldProductTypeDescription`, `fldProductTypeActive`, `fldProductTypeOrder`, `fldProductTypeIsSubOp`, `ProductExoGroupID` FROM `ProductType`"
#Else
				strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
#End If
				For Each objParam As SqlParameter In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
#If MYSQL Then
					astrSQL.Add("`" & objParam.ParameterName.Trim("@"c) & "` = " & objParam.ParameterName)
#Else
					astrSQL.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
#End If
				Next
				If astrSQL.Count > 0 Then
					strSQL &= " WHERE " & Join(astrSQL.ToArray, " AND ")
				End If
				' Appended last and unconditionally; ValidateOrderByClause never returns blank
				' text, so this clause always names something to sort by.
				strSQL &= " ORDER BY " & strOrderBy
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
#If MYSQL Then
						Using sdaDataAdapter As New MySqlDataAdapter(scCommand)
#Else
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
#End If
							sdaDataAdapter.Fill(dsDataSet, "ProductType")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch thrEx As Threading.ThreadAbortException
				trcObject.Exception(thrEx)
				Throw
			Catch excError As Exception
				trcObject.Exception(excError)
				Throw New ApplicationException("clsDbProductType.Fill: " & _
					"Error retrieving data from table ""ProductType"": " & _
					excError.Message, excError)
			End Try
		End Using
	End Sub

	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
		Using trcObject As New modPerformance.TraceObject()
			Try

				Dim strSQL As String
				Dim strConnection As String
				Dim astrSQL As New List(Of String)

#If MYSQL Then
				strSQL = "SELECT `fldProductTypeID`, `fldProductTypeDescription`, `fldProductTypeActive`, `fldProductTypeOrder`, `fldProductTypeIsSubOp`, `ProductExoGroupID` FROM `ProductType`"
#Else
				strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
#End If
				For Each objParam As SqlParameter In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
					' The choice depends on the runtime type of Value, not on SqlDbType. A
					' DBNull.Value is not a String, so it gets =, which matches no rows under SQL
					' Server's default ANSI_NULLS setting.
					If TypeOf objParam.Value Is String Then
#If MYSQL Then
						astrSQL.Add("`" & objParam.ParameterName.Trim("@"c) & "` LIKE " & objParam.ParameterName)
#Else
						astrSQL.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
#End If
					Else
#If MYSQL Then
						astrSQL.Add("`" & objParam.ParameterName.Trim("@"c) & "` = " & objParam.ParameterName)
#Else
						astrSQL.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
#End If
					End If
				Next
				If astrSQL.Count > 0 Then
					strSQL &= " WHERE " & Join(astrSQL.ToArray, " AND ")
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
#If MYSQL Then
						Using sdaDataAdapter As New MySqlDataAdapter(scCommand)
#Else
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
#End If
							sdaDataAdapter.Fill(dsDataSet, "ProductType")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch thrEx As Threading.ThreadAbortException
				trcObject.Exception(thrEx)
				Throw
			Catch excError As Exception
				trcObject.Exception(excError)
				Throw New ApplicationException("clsDbProductType.Fill: " & _
					"Error retrieving data from table ""ProductType"": " & _
					excError.Message, excError)
			End Try
		End Using
	End Sub

	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
		Using trcObject As New modPerformance.TraceObject()
			Try

				Dim strSQL As String
				Dim strConnection As String
				Dim astrSQL As New List(Of String)

				strOrderBy = ValidateOrderByClause(strOrderBy)

#If MYSQL Then
				strSQL = "SELECT `fldProductTypeID`, `fldProductTypeDescription`, `fldProductTypeActive`, `fldProductTypeOrder`, `fldProductTypeIsSubOp`, `ProductExoGroupID` FROM `ProductType`"
#Else
				strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
#End If
				For Each objParam As SqlParameter In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
					' Uses the same type test as FillLike; a number passed as text, such as "5",
					' is a String and therefore gets LIKE, not =.
					If TypeOf objParam.Value Is String Then
#If MYSQL Then
						astrSQL.Add("`" & objParam.ParameterName.Trim("@"c) & "` LIKE " & objParam.ParameterName)
#Else
						astrSQL.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
#End If
					Else
#If MYSQL Then
						astrSQL.Add("`" & objParam.ParameterName.Trim("@"c) & "` = " & objParam.ParameterName)
#Else
						astrSQL.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
#End If
					End If
				Next
				If astrSQL.Count > 0 Then
					strSQL &= " WHERE " & Join(astrSQL.ToArray, " AND ")
				End If
				strSQL &= " ORDER BY " & strOrderBy
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
#If MYSQL Then
						Using sdaDataAdapter As New MySqlDataAdapter(scCommand)
#Else
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
#End If
							sdaDataAdapter.Fill(dsDataSet, "ProductType")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch thrEx As Threading.ThreadAbortException
				trcObject.Exception(thrEx)
				Throw
			Catch excError As Exception
				trcObject.Exception(excError)
				Throw New ApplicationException("clsDbProductType.Fill: " & _
					"Error retrieving data from table ""ProductType"": " & _
					excError.Message, excError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Loads the rows whose fldProductTypeID equals the argument. An ID with no row adds no rows,
	''' but Fill still creates the ProductType table if the DataSet lacks it.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal intfldProductTypeID As Integer)
		Using trcObject As New modPerformance.TraceObject()
			Try

				Dim strSQL As String
				Dim strConnection As String

#If MYSQL Then
				strSQL = "SELECT `fldProductTypeID`, `fldProductTypeDescription`, `fldProductTypeActive`, `fldProductTypeOrder`, `fldProductTypeIsSubOp`, `ProductExoGroupID` FROM `ProductType` WHERE `fldProductTypeID` = @fldProductTypeID"
#Else
				strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] WHERE [fldProductTypeID] = @fldProductTypeID"
#End If

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						' AddWithValue infers SqlDbType.Int from the Integer argument. The name
						' must stay identical to the @fldProductTypeID placeholder written into
						' the SQL above.
						scCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
#If MYSQL Then
						Using sdaDataAdapter As New MySqlDataAdapter(scCommand)
#Else
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
#End If
							sdaDataAdapter.Fill(dsDataSet, "ProductType")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch thrEx As Threading.ThreadAbortException
				trcObject.Exception(thrEx)
				Throw
			Catch excError As Exception
				trcObject.Exception(excError)
				Throw New ApplicationException("clsDbProductType.Fill: " & _
					"Error retrieving data from table ""ProductType"": " & _
					excError.Message, excError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Applies the same ID filter with a validated ORDER BY; the sort only matters if more than one
	''' row shares the ID.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal intfldProductTypeID As Integer)
		Using trcObject As New modPerformance.TraceObject()
			Try

				Dim strSQL As String
				Dim strConnection As String

				strOrderBy = ValidateOrderByClause(strOrderBy)

#If MYSQL Then
				strSQL = "SELECT `fldProductTypeID`, `fldProductTypeDescription`, `fldProductTypeActive`, `fldProductTypeOrder`, `fldProductTypeIsSubOp`, `ProductExoGroupID` FROM `ProductType` WHERE `fldProductTypeID` = @fldProductTypeID ORDER BY " & strOrderBy
#Else
				strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] WHERE [fldProductTypeID] = @fldProductTypeID ORDER BY " & strOrderBy
#End If

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
#If MYSQL Then
						Using sdaDataAdapter As New MySqlDataAdapter(scCommand)
#Else
						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
#End If
							sdaDataAdapter.Fill(dsDataSet, "ProductType")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch thrEx As Threading.ThreadAbortException
				trcObject.Exception(thrEx)
				Throw
			Catch excError As Exception
				trcObject.Exception(excError)
				Throw New ApplicationException("clsDbProductType.Fill: " & _
					"Error retrieving data from table ""ProductType"": " & _
					excError.Message, excError)
			End Try
		End Using
	End Sub
	#End Region

	#Region "Methods - Public - Fill DataSet - SqlConnection"
	''' <summary>
	''' Runs on the caller's connection and neither opens nor closes it. SqlDataAdapter opens a
	''' closed connection for the Fill and closes it afterwards, but leaves an already open one
	''' open, so callers can run several loads on one open connection.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
		Using trcObject As New modPerformance.TraceObject()
			Try

				Dim strSQL As String

#If MYSQL Then
				strSQL = "SELECT `fldProductTypeID`, `fldProductTypeDescription`, `fldProductTypeActive`, `fldProductTypeOrder`, `fldProductTypeIsSubOp`, `ProductExoGroupID` FROM `ProductType`"
#Else
				strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
#End If

				' No Transaction is assigned to the command. If the caller has begun a transaction
				' on this connection, SqlClient refuses to execute the command, and the error
				' arrives wrapped as ApplicationException.
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60

#If MYSQL Then
					Using sdaDataAdapter As New MySqlDataAdapter(scCommand)
#Else
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
#End If
						' Fills the same ProductType table as every other overload, so mixing
						' overloads on one DataSet accumulates rows in a single table.
						sdaDataAdapter.Fill(dsDataSet, "ProductType")
					End Using
				End Using

			Catch thrEx As Threading.ThreadAbortException
				trcObject.Exception(thrEx)
				Throw
			Catch excError As Exception
				trcObject.Exception(excError)
				Throw New ApplicationException("clsDbProductType.Fill: " & _
					"Error retrieving data from table ""ProductType"": " & _
					excError.Message, excError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Sorts all rows by a validated ORDER BY on the caller's connection. A rejected sort text
	''' throws before the command is created, so the connection's state is left as it was.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
		Using trcObject As New modPerformance.TraceObject()
			Try

				Dim strSQL As String

				strOrderBy = ValidateOrderByClause(strOrderBy)

#If MYSQL Then
				strSQL = "SELECT `fldProductTypeID`, `fldProductTypeDescription`, `fldProductTypeActive`, `fldProductTypeOrder`, `fldProductTypeIsSubOp`, `ProductExoGroupID` FROM `ProductType` ORDER BY " & strOrderBy
#Else
				strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] ORDER BY " & strOrderBy
#End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60

#If MYSQL Then
					Using sdaDataAdapter As New MySqlDataAdapter(scCommand)
#Else
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
#End If
						sdaDataAdapter.Fill(dsDataSet, "ProductType")
					End Using
				End Using

			Catch thrEx As Threading.ThreadAbortException
				trcObject.Exception(thrEx)
				Throw
			Catch excError As Exception
				trcObject.Exception(excError)
				Throw New ApplicationException("clsDbProductType.Fill: " & _
					"Error retrieving data from table ""ProductType"": " & _
					excError.Message, excError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Builds the equality filter from parameter names, as in the self-connecting overload, but
	''' runs it on the caller's connection, whose open or closed state is preserved by the adapter.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using trcObject As New modPerformance.TraceObject()
			Try

				Dim strSQL As String
				Dim astrSQL As New List(Of String)

#If MYSQL Then
				strSQL = "SELECT `fldProductTypeID`, `fldProductTypeDescription`, `fldProductTypeActive`, `fldProductTypeOrder`, `fldProductTypeIsSubOp`, `ProductExoGroupID` FROM `ProductType`"
#Else
				strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
#End If
				For Each objParam As SqlParameter In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
#If MYSQL Then
					astrSQL.Add("`" & objParam.ParameterName.Trim("@"c) & "` = " & objParam.ParameterName)
#Else
					astrSQL.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
#End If
				Next
				If astrSQL.Count > 0 Then
					strSQL &= " WHERE " & Join(astrSQL.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
#If MYSQL Then
					Using sdaDataAdapter As New MySqlDataAdapter(scCommand)
#Else
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
#End If
						sdaDataAdapter.Fill(dsDataSet, "ProductType")
					End Using
				End Using

			Catch thrEx As Threading.ThreadAbortException
				trcObject.Exception(thrEx)
				Throw
			Catch excError As Exception
				trcObject.Exception(excError)
				Throw New ApplicationException("clsDbProductType.Fill: " & _
					"Error retrieving data from table ""ProductType"": " & _
					excError.Message, excError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Applies the equality filter and a validated ORDER BY on the caller's connection. The
	''' statement is assembled in the same order as the self-connecting FillSort, so both produce
	''' identical SQL for identical arguments.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using trcObject As New modPerformance.TraceObject()
			Try

				Dim strSQL As String
				Dim astrSQL As New List(Of String)

				strOrderBy = ValidateOrderByClause(strOrderBy)

#If MYSQL Then
				strSQL = "SELECT `fldProductTypeID`, `fldProductTypeDescription`, `fldProductTypeActive`, `fldProductTypeOrder`, `fldProductTypeIsSubOp`, `ProductExoGroupID` FROM `ProductType`"
#Else
				strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
#End If
				For Each objParam As SqlParameter In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
#If MYSQL Then
					astrSQL.Add("`" & objParam.ParameterName.Trim("@"c) & "` = " & objParam.ParameterName)
#Else
					astrSQL.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
#End If
				Next
				If astrSQL.Count > 0 Then
					strSQL &= " WHERE " & Join(astrSQL.ToArray, " AND ")
				End If
				strSQL &= " ORDER BY " & strOrderBy

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
#If MYSQL Then
					Using sdaDataAdapter As New MySqlDataAdapter(scCommand)
#Else
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
#End If
						sdaDataAdapter.Fill(dsDataSet, "ProductType")
					End Using
				End Using

			Catch thrEx As Threading.ThreadAbortException
				trcObject.Exception(thrEx)
				Throw
			Catch excError As Exception
				trcObject.Exception(excError)
				Throw New ApplicationException("clsDbProductType.Fill: " & _
					"Error retrieving data from table ""ProductType"": " & _
					excError.Message, excError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Applies the LIKE/= filter of FillLike on the caller's connection. Wildcards still have to be
	''' supplied inside the string values themselves.
	''' </summary>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using trcObject As New modPerformance.TraceObject()
			Try

				Dim strSQL As String
				Dim astrSQL As New List(Of String)

#If MYSQL Then
				strSQL = "SELECT `fldProductTypeID`, `fldProductTypeDescription`, `fldProductTypeActive`, `fldProductTypeOrder`, `fldProductTypeIsSubOp`, `ProductExoGroupID` FROM `ProductType`"
#Else
				strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
#End If
				For Each objParam As SqlParameter In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
					' String values get LIKE; integers, booleans and other non-string values get
					' =.
					If TypeOf objParam.Value Is String Then
#If MYSQL Then
						astrSQL.Add("`" & objParam.ParameterName.Trim("@"c) & "` LIKE " & objParam.ParameterName)
#Else
						astrSQL.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
#End If
					Else
#If MYSQL Then
						astrSQL.Add("`" & objParam.ParameterName.Trim("@"c) & "` = " & objParam.ParameterName)
#Else
						astrSQL.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
#End If
					End If
				Next
				If astrSQL.Count > 0 Then
					strSQL &= " WHERE " & Join(astrSQL.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
#If MYSQL Then
					Using sdaDataAdapter As New MySqlDataAdapter(scCommand)
#Else
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
#End If
						sdaDataAdapter.Fill(dsDataSet, "ProductType")
					End Using
				End Using

			Catch thrEx As Threading.ThreadAbortException
				trcObject.Exception(thrEx)
				Throw
			Catch excError As Exception
				trcObject.Exception(excError)
				Throw New ApplicationException("clsDbProductType.Fill: " & _
					"Error retrieving data from table ""ProductType"": " & _
					excError.Message, excError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Applies the LIKE/= filter plus a validated ORDER BY on the caller's connection. The sort
	''' text is checked before the command exists, and the conditions are joined with AND exactly as
	''' in FillLikeSort above.
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using trcObject As New modPerformance.TraceObject()
			Try

				Dim strSQL As String
				Dim astrSQL As New List(Of String)

				strOrderBy = ValidateOrderByClause(strOrderBy)

#If MYSQL Then
				strSQL = "SELECT `fldProductTypeID`, `fldProductTypeDescription`, `fldProductTypeActive`, `fldProductTypeOrder`, `fldProductTypeIsSubOp`, `ProductExoGroupID` FROM `ProductType`"
#Else
				strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
#End If
				For Each objParam As SqlParameter In aspParams
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
					If TypeOf objParam.Value Is String Then
#If MYSQL Then
						astrSQL.Add("`" & objParam.ParameterName.Trim("@"c) & "` LIKE " & objParam.ParameterName)
#Else
						astrSQL.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
#End If
					Else
#If MYSQL Then
						astrSQL.Add("`" & objParam.ParameterName.Trim("@"c) & "` = " & objParam.ParameterName)
#Else
						astrSQL.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
#End If
					End If
				Next
				If astrSQL.Count > 0 Then
					strSQL &= " WHERE " & Join(astrSQL.ToArray, " AND ")
				End If
				' Follows the WHERE clause, or the FROM clause directly when no parameters were
				' given.
				strSQL &= " ORDER BY " & strOrderBy

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
#If MYSQL Then
					Using sdaDataAdapter As New MySqlDataAdapter(scCommand)
#Else
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
#End If
						sdaDataAdapter.Fill(dsDataSet, "ProductType")
					End Using
				End Using

			Catch thrEx As Threading.ThreadAbortException
				trcObject.Exception(thrEx)
				Throw
			Catch excError As Exception
				trcObject.Exception(excError)
				Throw New ApplicationException("clsDbProductType.Fill: " & _
					"Error retrieving data from table ""ProductType"": " & _
					excError.Message, excError)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Applies the same single-ID filter as the self-connecting ID overload, run on the caller's
	''' connection without a transaction being attached to the command.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal intfldProductTypeID As Integer)
		Using trcObject As New modPerformance.TraceObject()
			Try

				Dim strSQL As String

#If MYSQL Then
				strSQL = "SELECT `fldProductTypeID`, `fldProductTypeDescription`, `fldProductTypeActive`, `fldProductTypeOrder`, `fldProductTypeIsSubOp`, `ProductExoGroupID` FROM `ProductType` WHERE `fldProductTypeID` = @fldProductTypeID"
#Else
				strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] WHERE [fldProductTypeID] = @fldProductTypeID"
#End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					' The placeholder name must match the @fldProductTypeID text in the SQL, and
					' the Integer argument again makes the inferred type SqlDbType.Int.
					scCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
#If MYSQL Then
					Using sdaDataAdapter As New MySqlDataAdapter(scCommand)
#Else
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
#End If
						sdaDataAdapter.Fill(dsDataSet, "ProductType")
					End Using
				End Using

			Catch thrEx As Threading.ThreadAbortException
				trcObject.Exception(thrEx)
				Throw
			Catch excError As Exception
				trcObject.Exception(excError)
				Throw New ApplicationException("clsDbProductType.Fill: " & _
					"Error retrieving data from table ""ProductType"": " & _
					excError.Message, excError)
			End Try
		End Using
	End Sub

	#End Region

End Class
