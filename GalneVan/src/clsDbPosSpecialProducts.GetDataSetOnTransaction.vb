' Reads rows of the PosSpecialProducts table over a connection and transaction the caller
' supplies, and returns them either as a clsDtPosSpecialProducts table or as a
' clsDsPosSpecialProducts dataset. In the ParamArray overloads, each SqlParameter name becomes a
' column condition, and the conditions are joined with AND into a WHERE clause. The Like overloads
' use LIKE for string values and = for everything else, while the Guid overloads filter on
' SpecialProductID alone. The Sort overloads check the ORDER BY text against the shared
' g_strOrderByListPattern before appending it. Every method runs inside a
' modPerformance.TraceObject scope, hands failures to it, and rethrows them wrapped in
' ApplicationException, except thread aborts, which pass through unchanged.
Option Explicit On
Option Strict On
Option Infer Off

Imports System
Imports System.Text.RegularExpressions
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic


Partial Public NotInheritable Class clsDbPosSpecialProducts
#Region "Methods - PosSpecialProducts"

#Region "Get Data Tables"
	''' <summary>
	''' Reads rows using equality filters, returning every row when no parameters are passed. Each
	''' parameter name without its @ is pasted into the SQL as a bracketed column name, so it must
	''' be a column of PosSpecialProducts. An unknown name fails at execution with a SqlException,
	''' which the handler below wraps.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecialProducts
		' Because of the Using scope, the trace object is disposed on every exit path, including
		' the Return inside the Try and any exception.
		Using objPerformance As New modPerformance.TraceObject
			Try
				'retrieve records based on specified paramter values (if any provided)
				Dim strCommand As String
				' Holds one condition per parameter. They are joined with AND, so a row is
				' returned only if it meets every supplied filter.
				Dim asWhere As New List(Of String)
				strCommand = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"
				For Each spParam As SqlParameter In aspParams
					' This check runs before any SQL is sent, so a single bad name aborts the
					' whole call. The ApplicationException is then caught by the general handler
					' below and becomes the InnerException of a second ApplicationException.
					If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' For example, a parameter named @SpecialProductSpecialID yields
					' "[SpecialProductSpecialID] = @SpecialProductSpecialID". The value never
					' enters the command text; it travels separately as the parameter.
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				' With @SpecialProductSpecialID and @SpecialProductQuantity, the command ends
				' "WHERE [SpecialProductSpecialID] = @SpecialProductSpecialID AND
				' [SpecialProductQuantity] = @SpecialProductQuantity". With no parameters, no
				' WHERE is added and the whole table is read.
				If asWhere.Count > 0 Then strCommand &= " WHERE " & Join(asWhere.ToArray, " AND ")

				'instantiate command object
				Using cmdSelect As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
					' The constructor above binds the command to stTransaction, so it runs inside
					' the caller's transaction and sees that transaction's uncommitted changes.
					' SqlClient rejects a command that omits the transaction while its connection
					' has a pending local one. The sixty-second timeout doubles SqlCommand's
					' default of 30.
					cmdSelect.CommandTimeout = 60

					'add passed-in parameters (if any)
					cmdSelect.Parameters.AddRange(aspParams)

					'instantiate data adapter and populate table
					Using adSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
						' AddRange above attached the caller's SqlParameter objects to this
						' command's collection. Adding those same objects to another command later
						' makes SqlClient throw ArgumentException, so each call needs fresh
						' parameter objects.
						Dim tblSelect As New clsDtPosSpecialProducts
						' Fill opens a closed connection and closes it again afterwards, and it
						' leaves an already open connection open, which is the normal case when a
						' transaction is given. No ORDER BY is sent here, so row order is not
						' guaranteed.
						adSelect.Fill(tblSelect)

						'return result
						Return tblSelect
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				' A thread abort is reported and rethrown as is, so the ApplicationException
				' wrapper below does not hide it.
				objPerformance.Exception(ex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				' Every other failure is wrapped with the original message appended and kept as
				' InnerException, so callers catch ApplicationException and look there for the
				' underlying SqlException.
				Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Filters like GetDataTable, then adds an ORDER BY built from strOrderBy. The sort text goes
	''' into the SQL verbatim, so it is limited only by what g_strOrderByListPattern accepts, and
	''' any column it names must exist in PosSpecialProducts or execution fails.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecialProducts
		Using objPerformance As New modPerformance.TraceObject
			Try
				'retrieve records based on specified paramter values (if any provided)
				Dim strCommand As String
				Dim asWhere As New List(Of String)
				strCommand = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				' T-SQL requires WHERE to come before ORDER BY, so this append has to stay ahead
				' of the sort append below.
				If asWhere.Count > 0 Then strCommand &= " WHERE " & Join(asWhere.ToArray, " AND ")
				' Only word characters, brackets, whitespace, commas and dots pass. So
				' "[SpecialProductQuantity] DESC, SpecialProductID" is accepted, while quotes,
				' parentheses, semicolons and dashes are rejected.
				' Nothing makes Regex.IsMatch throw, and that exception is
				' wrapped below.
				If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
				' For example, "SpecialProductQuantity DESC" produces "... ORDER BY
				' SpecialProductQuantity DESC". If an empty string gets past the pattern check,
				' ORDER BY (SELECT NULL) is emitted instead; this is valid T-SQL that sorts by a
				' constant and so imposes no order.
				strCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'instantiate command object
				Using cmdSelect As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60

					'add passed-in parameters (if any)
					cmdSelect.Parameters.AddRange(aspParams)

					'instantiate data adapter and populate table
					Using adSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
						Dim tblSelect As New clsDtPosSpecialProducts
						adSelect.Fill(tblSelect)

						'return result
						Return tblSelect
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objPerformance.Exception(ex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecialProducts
		Using objPerformance As New modPerformance.TraceObject
			Try
				'retrieve records based on specified paramter values (if any provided)
				Dim strCommand As String
				Dim asWhere As New List(Of String)
				strCommand = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Value decides, not SqlDbType. A parameter typed NVarChar whose Value is
					' Nothing or DBNull is not a String, so it falls to the = branch, as do Guid
					' and Integer values.
					If TypeOf spParam.Value Is String Then
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If asWhere.Count > 0 Then strCommand &= " WHERE " & Join(asWhere.ToArray, " AND ")

				'instantiate command object
				Using cmdSelect As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60

					'add passed-in parameters (if any)
					cmdSelect.Parameters.AddRange(aspParams)

					'instantiate data adapter and populate table
					Using adSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
						Dim tblSelect As New clsDtPosSpecialProducts
						adSelect.Fill(tblSelect)

						'return result
						Return tblSelect
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objPerformance.Exception(ex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Combines the LIKE filtering of GetDataTableLike with the sorting of GetDataTableSort. The
	''' sort expression is validated only after every parameter name has passed its check.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSpecialProducts
		Using objPerformance As New modPerformance.TraceObject
			Try
				'retrieve records based on specified paramter values (if any provided)
				Dim strCommand As String
				Dim asWhere As New List(Of String)
				strCommand = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If asWhere.Count > 0 Then strCommand &= " WHERE " & Join(asWhere.ToArray, " AND ")
				' A rejected sort expression throws before the command object is created, so
				' nothing reaches the server. The general handler then wraps this
				' ApplicationException as well.
				If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
				strCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'instantiate command object
				Using cmdSelect As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
					' As in the other overloads, the command joins stTransaction and gets a
					' sixty-second limit.
					cmdSelect.CommandTimeout = 60

					'add passed-in parameters (if any)
					cmdSelect.Parameters.AddRange(aspParams)

					'instantiate data adapter and populate table
					Using adSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
						Dim tblSelect As New clsDtPosSpecialProducts
						' The string parameters were bound as LIKE patterns above, so any % in
						' their values acts as a wildcard when this executes.
						adSelect.Fill(tblSelect)

						'return result
						Return tblSelect
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objPerformance.Exception(ex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Function
#End Region

#Region "GetDataTable Based Properties"
	''' <summary>
	''' Looks up rows by SpecialProductID. When a Guid is passed, VB chooses this overload over the
	''' ParamArray one. The returned table holds the matching rows and is empty when none match.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidSpecialProductID As Guid) As clsDtPosSpecialProducts
		Using objPerformance As New modPerformance.TraceObject
			Try
				'define sql select command and parameters
				Dim strCommand As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts] WHERE [SpecialProductID] = @SpecialProductID"

				'instantiate command object
				Using cmdSelect As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
					' The SQL text is fixed and AddWithValue below infers UniqueIdentifier from
					' the Guid, so no explicit SqlDbType is needed. The parameter is created here,
					' so no caller parameter object is ever attached to this command.
					cmdSelect.CommandTimeout = 60

					'add passed-in parameters
					cmdSelect.Parameters.AddWithValue("@SpecialProductID", guidSpecialProductID)

					'instantiate data adapter and populate table
					Using adSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
						Dim tblSelect As New clsDtPosSpecialProducts
						' Fill loads the matching rows, or none, into the typed table created just
						' above.
						adSelect.Fill(tblSelect)

						'return result
						Return tblSelect
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objPerformance.Exception(ex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Validates the sort text before building any SQL, then appends it after the key filter. The
	''' order only matters when more than one row shares the same SpecialProductID.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidSpecialProductID As Guid) As clsDtPosSpecialProducts
		Using objPerformance As New modPerformance.TraceObject
			Try
				If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)

				'define sql select command and parameters
				Dim strCommand As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts] WHERE [SpecialProductID] = @SpecialProductID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'instantiate command object
				Using cmdSelect As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60

					'add passed-in parameters
					cmdSelect.Parameters.AddWithValue("@SpecialProductID", guidSpecialProductID)

					'instantiate data adapter and populate table
					Using adSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
						Dim tblSelect As New clsDtPosSpecialProducts
						' Rows arrive in the requested order; with an empty sort expression that
						' passed the check, the order is unspecified.
						adSelect.Fill(tblSelect)

						'return result
						Return tblSelect
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objPerformance.Exception(ex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecialProducts.GetDataTable: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Function
#End Region

#Region "Get DataSet"
	''' <summary>
	''' Reads the whole table into a typed dataset. A call that passes only a connection and a
	''' transaction resolves to this overload, because VB prefers it to expanding the ParamArray
	''' overload with an empty array.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPosSpecialProducts
		Using objPerformance As New modPerformance.TraceObject
			Try
				'define sql select command
				Dim strCommand As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"

				'instantiate command object
				Using cmdSelect As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60

					'instantiate data adapter and populate table
					Using adSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
						Dim dsSelect As New clsDsPosSpecialProducts
						' Fill puts the rows into the dataset table named PosSpecialProducts,
						' creating that table if the dataset lacks it. The name must therefore
						' match the typed dataset's table for its typed accessors to see the rows.
						adSelect.Fill(dsSelect, "PosSpecialProducts")

						'return result
						Return dsSelect
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objPerformance.Exception(ex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Reads the whole table in sorted order. The pattern check comes first, so an invalid
	''' expression fails before any command exists.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPosSpecialProducts
		Using objPerformance As New modPerformance.TraceObject
			Try
				If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)

				'define sql select command
				Dim strCommand As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'instantiate command object
				Using cmdSelect As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60

					'instantiate data adapter and populate table
					Using adSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
						Dim dsSelect As New clsDsPosSpecialProducts
						' Same table-name mapping as GetDataSet: the rows land in the
						' PosSpecialProducts table of the new dataset.
						adSelect.Fill(dsSelect, "PosSpecialProducts")

						'return result
						Return dsSelect
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objPerformance.Exception(ex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Dataset counterpart of the equality-filtered GetDataTable. The WHERE text is built the same
	''' way, and the caller's parameter objects become attached to this command.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecialProducts
		Using objPerformance As New modPerformance.TraceObject
			Try
				'retrieve records based on specified paramter values (if any provided)
				Dim strCommand As String
				Dim asWhere As New List(Of String)
				strCommand = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				' Zero parameters leave the SELECT unfiltered, which returns the same rows as the
				' two-argument GetDataSet.
				If asWhere.Count > 0 Then strCommand &= " WHERE " & Join(asWhere.ToArray, " AND ")

				'instantiate command object
				Using cmdSelect As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60

					'add passed-in parameters (if any)
					cmdSelect.Parameters.AddRange(aspParams)

					'instantiate data adapter and populate table
					Using adSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
						Dim dsSelect As New clsDsPosSpecialProducts
						adSelect.Fill(dsSelect, "PosSpecialProducts")

						'return result
						Return dsSelect
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objPerformance.Exception(ex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Dataset counterpart of GetDataTableSort. Filters are joined with AND first, then the
	''' validated sort expression, or (SELECT NULL), is appended.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecialProducts
		Using objPerformance As New modPerformance.TraceObject
			Try
				'retrieve records based on specified paramter values (if any provided)
				Dim strCommand As String
				Dim asWhere As New List(Of String)
				strCommand = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If asWhere.Count > 0 Then strCommand &= " WHERE " & Join(asWhere.ToArray, " AND ")
				' The validation runs after the WHERE text is built, but before the command exists
				' or anything is sent.
				If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
				strCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'instantiate command object
				Using cmdSelect As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60

					'add passed-in parameters (if any)
					cmdSelect.Parameters.AddRange(aspParams)

					'instantiate data adapter and populate table
					Using adSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
						Dim dsSelect As New clsDsPosSpecialProducts
						adSelect.Fill(dsSelect, "PosSpecialProducts")

						'return result
						Return dsSelect
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objPerformance.Exception(ex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Dataset counterpart of GetDataTableLike. Each parameter chooses LIKE or = from the runtime
	''' type of its Value.
	''' </summary>
	Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecialProducts
		Using objPerformance As New modPerformance.TraceObject
			Try
				'retrieve records based on specified paramter values (if any provided)
				Dim strCommand As String
				Dim asWhere As New List(Of String)
				strCommand = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' For example, "%X" passed as @SpecialProductProductCode selects codes ending
					' in X, while an Integer value for @SpecialProductQuantity produces an exact =
					' match.
					If TypeOf spParam.Value Is String Then
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If asWhere.Count > 0 Then strCommand &= " WHERE " & Join(asWhere.ToArray, " AND ")

				'instantiate command object
				Using cmdSelect As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60

					'add passed-in parameters (if any)
					cmdSelect.Parameters.AddRange(aspParams)

					'instantiate data adapter and populate table
					Using adSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
						Dim dsSelect As New clsDsPosSpecialProducts
						adSelect.Fill(dsSelect, "PosSpecialProducts")

						'return result
						Return dsSelect
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objPerformance.Exception(ex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Dataset counterpart of GetDataTableLikeSort: LIKE for String values, = for others, then the
	''' validated ORDER BY.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSpecialProducts
		Using objPerformance As New modPerformance.TraceObject
			Try
				'retrieve records based on specified paramter values (if any provided)
				Dim strCommand As String
				Dim asWhere As New List(Of String)
				strCommand = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If asWhere.Count > 0 Then strCommand &= " WHERE " & Join(asWhere.ToArray, " AND ")
				' Any failure here is reported under the GetDataSet name in the wrapped message.
				If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
				strCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'instantiate command object
				Using cmdSelect As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60

					'add passed-in parameters (if any)
					cmdSelect.Parameters.AddRange(aspParams)

					'instantiate data adapter and populate table
					Using adSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
						Dim dsSelect As New clsDsPosSpecialProducts
						adSelect.Fill(dsSelect, "PosSpecialProducts")

						'return result
						Return dsSelect
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objPerformance.Exception(ex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Function


	''' <summary>
	''' Dataset form of the single-key Guid lookup. The command text never changes, and only the
	''' parameter value differs between calls.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidSpecialProductID As Guid) As clsDsPosSpecialProducts
		Using objPerformance As New modPerformance.TraceObject
			Try
				'define sql select command
				Dim strCommand As String = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts] WHERE [SpecialProductID] = @SpecialProductID"

				'instantiate command object
				Using cmdSelect As SqlCommand = New SqlCommand(strCommand, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60

					'add passed-in parameters
					cmdSelect.Parameters.AddWithValue("@SpecialProductID", guidSpecialProductID)

					'instantiate data adapter and populate table
					Using adSelect As SqlDataAdapter = New SqlDataAdapter(cmdSelect)
						Dim dsSelect As New clsDsPosSpecialProducts
						' The resulting PosSpecialProducts table holds the matching rows, or none
						' when the ID is absent.
						adSelect.Fill(dsSelect, "PosSpecialProducts")

						'return result
						Return dsSelect
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objPerformance.Exception(ex)
				Throw
			Catch ex As Exception
				objPerformance.Exception(ex)
				' As in every method here, the original exception stays available as
				' InnerException of the ApplicationException thrown.
				Throw New ApplicationException("clsDbPosSpecialProducts.GetDataSet: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Function

#End Region

#End Region

End Class
