Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosMarkdownBarcodes
#Region " GetRecord Functions "
	''' =====================================================================================================
	''' <summary>
	'''		Returns a typed DataSet for table "PosMarkdownBarcodes"
	''' </summary>
	''' <param name="aspParams">SqlParameter array of search parameters</param>
	''' <returns>clsDsPosMarkdownBarcodes</returns>
	''' <remarks></remarks>
	''' =====================================================================================================
	Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosMarkdownBarcodes

		Using objPerformance As New TraceObject

			Dim dsRecordSet As clsDsPosMarkdownBarcodes	' DataSet to be returned

			Try
				Dim strSQL As String								' SQL string
				Dim oParam As SqlParameter							' Reference to a SqlParameter in the array
				' With no parameters the list stays empty, no WHERE clause is added and every row
				' of the table is returned. Passing Nothing instead of an empty ParamArray fails
				' in the loop below with NullReferenceException, which is then wrapped like any
				' other error.
				Dim alWhere As New List(Of String)					' List to hold the WHERE parameters
				strSQL = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"

				' Build a WHERE clause
				For Each oParam In aspParams
					' Checked before any SQL is built. The exception thrown here falls into the
					' general Catch below, so the caller receives it wrapped in a second
					' ApplicationException whose message begins with the method name.
					If oParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					' The column name is the parameter name with every leading and trailing '@'
					' trimmed, so each parameter must be named after its column. For example,
					' "@Barcode" becomes "[Barcode] = @Barcode". Several parameters are joined
					' with AND, so a row must match all of them.
					alWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
				Next

				' Do we have a filter clause ?
				If alWhere.Count > 0 Then
					'	Yes, Append the filter clauses to the SQL query string
					strSQL &= " WHERE " & String.Join(" AND ", alWhere.ToArray)
				End If

				' Open a connection to SQL server
				Using cnSqlConnection As New SqlConnection(g_strConnectionString)
					' This overload opens and owns its own connection, built from
					' g_strConnectionString. Every other function in this class uses the
					' connection the caller passes in.
					cnSqlConnection.Open()

					' Open a SqlCommand and SqlDataAdapter
					Using cmSqlCommand As New SqlCommand(strSQL, cnSqlConnection), adpSqlAdapter As New SqlDataAdapter(cmSqlCommand)
						' The timeout is in seconds, twice the ADO.NET default of 30.
						cmSqlCommand.CommandTimeout = 60
						' A SqlParameter can belong to only one parameter collection at a time.
						' Reusing the same parameter objects in a second call throws
						' ArgumentException, so callers must create new parameters for every call.
						cmSqlCommand.Parameters.AddRange(aspParams)
						dsRecordSet = New clsDsPosMarkdownBarcodes
						' The table name decides which table in the DataSet receives the rows. If
						' the DataSet holds no table of that name, Fill adds a new one.
						adpSqlAdapter.Fill(dsRecordSet, "PosMarkdownBarcodes")
					End Using

					cnSqlConnection.Close()

				End Using

			Catch exThread As System.Threading.ThreadAbortException
				' A thread abort is logged and rethrown unchanged rather than wrapped, so callers
				' still see a ThreadAbortException.
				objPerformance.Exception(exThread)	' Log the exception and datetime it occurred in the call stack
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)	' Log the exception and datetime it occurred in the call stack
				' Every other failure is wrapped with the original kept as InnerException, so the
				' SqlException details and stack trace remain available to the caller.
				Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetRecord: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
			End Try

			' This line is reached only when the Try block completed, because both Catch blocks
			' rethrow. dsRecordSet is therefore always assigned here.
			Return dsRecordSet

		End Using

	End Function


	''' =====================================================================================================
	''' <summary>
	'''		Returns a typed DataSet for table "PosMarkdownBarcodes". Uses "LIKE" clauses.
	''' </summary>
	''' <param name="aspParams">SqlParameter array of search parameters</param>
	''' <returns>clsDsPosMarkdownBarcodes</returns>
	''' <remarks></remarks>
	''' =====================================================================================================
	Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosMarkdownBarcodes

		Using objPerformance As New TraceObject

			Dim dsRecordSet As clsDsPosMarkdownBarcodes	' DataSet to be returned

			Try
				Dim strSQL As String								' SQL string
				Dim oParam As SqlParameter							' Reference to a SqlParameter in the array
				Dim alWhere As New List(Of String)					' List to hold the WHERE parameters
				strSQL = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"

				' Build a WHERE clause
				For Each oParam In aspParams
					' The same rule as GetRecord applies: a name without a leading '@' stops the
					' query and reaches the caller wrapped in ApplicationException.
					If oParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					' String values are matched with LIKE, and the caller supplies any wildcards.
					' For example, "@Barcode" with value "123%" finds every barcode starting with
					' 123, while "123" without wildcards behaves like an exact match. Any other
					' value type, including DBNull and Nothing, is compared with "=".
					If TypeOf (oParam.Value) Is String Then
						alWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
					Else
						alWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
					End If
				Next

				' Do we have a filter clause ?
				If alWhere.Count > 0 Then
					'	Yes, Append the filter clauses to the SQL query string
					strSQL &= " WHERE " & String.Join(" AND ", alWhere.ToArray)
				End If

				' Open a connection to SQL server
				Using cnSqlConnection As New SqlConnection(g_strConnectionString)
					' Like GetRecord, this function opens its own connection from
					' g_strConnectionString.
					cnSqlConnection.Open()

					' Open a SqlCommand and SqlDataAdapter
					Using cmSqlCommand As New SqlCommand(strSQL, cnSqlConnection), adpSqlAdapter As New SqlDataAdapter(cmSqlCommand)
						cmSqlCommand.CommandTimeout = 60
						' As in GetRecord, these parameter objects now belong to this command and
						' cannot be passed to another call.
						cmSqlCommand.Parameters.AddRange(aspParams)
						dsRecordSet = New clsDsPosMarkdownBarcodes
						adpSqlAdapter.Fill(dsRecordSet, "PosMarkdownBarcodes")
					End Using

					cnSqlConnection.Close()

				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)	' Log the exception and datetime it occurred in the call stack
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)	' Log the exception and datetime it occurred in the call stack
				Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetRecord: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
			End Try

			' This line is reached only when the Try block completed; both Catch blocks rethrow.
			Return dsRecordSet

		End Using

	End Function
#End Region

#Region " GetDataRow Functions "

	''' =====================================================================================================
	''' <summary>
	'''		Returns a single record from the "PosMarkdownBarcodes" table as a Data Row
	''' </summary>
	''' <param name="scConnection">Connected SqlConnection</param>
	''' <returns>clsDrPosMarkdownBarcodes</returns>
	''' <remarks></remarks>
	''' =====================================================================================================
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrPosMarkdownBarcodes
		' This overload runs an unfiltered, unsorted SELECT and keeps only the first row. Without
		' ORDER BY, SQL Server does not guarantee which row comes first. Nothing is returned when
		' the table is empty.
		Using objPerformance As New TraceObject
			Dim drRow As clsDrPosMarkdownBarcodes = Nothing

			Try
				' Build a simple SQL query string : SELECT, FROM
				Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"

				' Open a SqlCommand and SqlDataAdapter
				Using cmSqlCommand As New SqlCommand(strSQL, scConnection), adpSqlAdapter As New SqlDataAdapter(cmSqlCommand)
					' The timeout is in seconds, twice the ADO.NET default of 30.
					cmSqlCommand.CommandTimeout = 60

					' Create a table and fill it
					Using tblPosMarkdownBarcodes As New clsDtPosMarkdownBarcodes
						' Fill opens scConnection if it is closed and closes it again afterwards.
						' A connection that was already open is left open.
						adpSqlAdapter.Fill(tblPosMarkdownBarcodes)

						' Retrieve a single row
						If tblPosMarkdownBarcodes.Rows.Count > 0 Then drRow = DirectCast(tblPosMarkdownBarcodes.Rows(0), clsDrPosMarkdownBarcodes)
					End Using
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)	' Log the exception and datetime it occurred in the call stack
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)	' Log the exception and datetime it occurred in the call stack
				Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataRow: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
			End Try

			Return drRow
		End Using
	End Function


	''' =====================================================================================================
	''' <summary>
	'''		Returns a single record from the "PosMarkdownBarcodes" table as a Data Row
	''' </summary>
	''' <param name="scConnection">Connected SqlConnection</param>
	''' <param name="aspParams">SqlParameter array of search parameters</param>
	''' <returns>clsDrPosMarkdownBarcodes</returns>
	''' <remarks></remarks>
	''' =====================================================================================================
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosMarkdownBarcodes
		Using objPerformance As New TraceObject
			Dim drRow As clsDrPosMarkdownBarcodes = Nothing

			Try
				Dim strSQL As String								' SQL string
				Dim oParam As SqlParameter							' Reference to a SqlParameter in the array
				Dim alWhere As New List(Of String)					' List to hold the WHERE parameters

				' Build a simple SQL query string : SELECT, FROM
				strSQL = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"

				' Build a WHERE clause
				For Each oParam In aspParams
					If oParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					' Equality only. Each parameter must be named "@" plus its column name, as in
					' GetRecord.
					alWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
				Next

				' Do we have a filter clause ?
				If alWhere.Count > 0 Then
					'	Yes, Append the filter clauses to the SQL query string
					strSQL &= " WHERE " & String.Join(" AND ", alWhere.ToArray)
				End If

				' Open a SqlCommand and SqlDataAdapter
				Using cmSqlCommand As New SqlCommand(strSQL, scConnection), adpSqlAdapter As New SqlDataAdapter(cmSqlCommand)
					cmSqlCommand.CommandTimeout = 60
					' These parameter objects now belong to this command and cannot be reused in
					' another call.
					cmSqlCommand.Parameters.AddRange(aspParams)

					' Create a table and fill it
					Using tblPosMarkdownBarcodes As New clsDtPosMarkdownBarcodes
						' All matching rows are loaded but only the first is returned. Because
						' there is no ORDER BY, the row chosen among several matches is not
						' defined. Nothing is returned when no row matches.
						adpSqlAdapter.Fill(tblPosMarkdownBarcodes)

						' Retrieve a single row
						If tblPosMarkdownBarcodes.Rows.Count > 0 Then drRow = DirectCast(tblPosMarkdownBarcodes.Rows(0), clsDrPosMarkdownBarcodes)
					End Using
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)	' Log the exception and datetime it occurred in the call stack
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)	' Log the exception and datetime it occurred in the call stack
				Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataRow: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
			End Try

			Return drRow
		End Using
	End Function


	''' =====================================================================================================
	''' <summary>
	'''		Returns a single record from the "PosMarkdownBarcodes" table as a Data Row. Uses "LIKE" clauses.
	''' </summary>
	''' <param name="scConnection">Connected SqlConnection</param>
	''' <param name="aspParams">SqlParameter array of search parameters</param>
	''' <returns>clsDrPosMarkdownBarcodes</returns>
	''' <remarks></remarks>
	''' =====================================================================================================
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosMarkdownBarcodes
		Using objPerformance As New TraceObject
			Dim drRow As clsDrPosMarkdownBarcodes = Nothing

			Try
				Dim strSQL As String								' SQL string
				Dim oParam As SqlParameter							' Reference to a SqlParameter in the array
				Dim alWhere As New List(Of String)					' List to hold the WHERE parameters

				' Build a simple SQL query string : SELECT, FROM
				strSQL = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"

				' Build a WHERE clause
				For Each oParam In aspParams
					If oParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					If TypeOf (oParam.Value) Is String Then
						' A LIKE pattern that matches several barcodes still yields only one row,
						' and which one is not defined without ORDER BY.
						alWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
					Else
						alWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
					End If
				Next

				' Do we have a filter clause ?
				If alWhere.Count > 0 Then
					'	Yes, Append the filter clauses to the SQL query string
					strSQL &= " WHERE " & String.Join(" AND ", alWhere.ToArray)
				End If

				' Open a SqlCommand and SqlDataAdapter
				Using cmSqlCommand As New SqlCommand(strSQL, scConnection), adpSqlAdapter As New SqlDataAdapter(cmSqlCommand)
					cmSqlCommand.CommandTimeout = 60
					' These parameter objects now belong to this command and cannot be reused in
					' another call.
					cmSqlCommand.Parameters.AddRange(aspParams)

					' Create a table and fill it
					Using tblPosMarkdownBarcodes As New clsDtPosMarkdownBarcodes
						' Fill opens scConnection if needed and restores its original open or
						' closed state afterwards.
						adpSqlAdapter.Fill(tblPosMarkdownBarcodes)

						' Retrieve a single row
						If tblPosMarkdownBarcodes.Rows.Count > 0 Then drRow = DirectCast(tblPosMarkdownBarcodes.Rows(0), clsDrPosMarkdownBarcodes)
					End Using
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)	' Log the exception and datetime it occurred in the call stack
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)	' Log the exception and datetime it occurred in the call stack
				Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataRow: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
			End Try

			Return drRow
		End Using
	End Function

	''' =====================================================================================================
	''' <summary>
	'''		Returns a single record from the "PosMarkdownBarcodes" table as a Data Row
	''' </summary>
	''' <param name="scConnection">Connected SqlConnection</param>
	''' <param name="intID">Value for [ID] field</param>
	''' <returns>clsDrPosMarkdownBarcodes</returns>
	''' <remarks></remarks>
	''' =====================================================================================================
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal intID As Int32) As clsDrPosMarkdownBarcodes
		Using objPerformance As New TraceObject
			Dim drRow As clsDrPosMarkdownBarcodes = Nothing

			Try
				' Build a simple SQL query string : SELECT, FROM, WHERE
				Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] WHERE [ID] = @ID"

				' Open a SqlCommand and SqlDataAdapter
				Using cmSqlCommand As New SqlCommand(strSQL, scConnection), adpSqlAdapter As New SqlDataAdapter(cmSqlCommand)
					cmSqlCommand.CommandTimeout = 60
					' AddWithValue infers SqlDbType.Int from the Int32 argument.
					cmSqlCommand.Parameters.AddWithValue("@ID", intID)

					' Create a table and fill it
					Using tblPosMarkdownBarcodes As New clsDtPosMarkdownBarcodes
						' Nothing is returned when no row has this ID.
						adpSqlAdapter.Fill(tblPosMarkdownBarcodes)

						' Retrieve a single row
						If tblPosMarkdownBarcodes.Rows.Count > 0 Then drRow = DirectCast(tblPosMarkdownBarcodes.Rows(0), clsDrPosMarkdownBarcodes)
					End Using
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)	' Log the exception and datetime it occurred in the call stack
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)	' Log the exception and datetime it occurred in the call stack
				Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataRow: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
			End Try

			Return drRow
		End Using
	End Function
#End Region

#Region " GetDataTable Functions "

	''' =====================================================================================================
	''' <summary>
	'''		Returns a typed DataTable for "PosMarkdownBarcodes" table
	''' </summary>
	''' <param name="scConnection">Connected SqlConnection</param>
	''' <returns>clsDtPosMarkdownBarcodes</returns>
	''' <remarks></remarks>
	''' =====================================================================================================
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPosMarkdownBarcodes

		Using objPerformance As New TraceObject

			Dim tblPosMarkdownBarcodes As clsDtPosMarkdownBarcodes	' DataTable to be returned

			Try
				' Build a simple SQL query string
				Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"

				' Open a SqlCommand and SqlDataAdapter
				Using cmSqlCommand As New SqlCommand(strSQL, scConnection), adpSqlAdapter As New SqlDataAdapter(cmSqlCommand)
					cmSqlCommand.CommandTimeout = 60
					tblPosMarkdownBarcodes = New clsDtPosMarkdownBarcodes
					' An empty table, never Nothing, is returned when PosMarkdownBarcodes has no
					' rows. Fill leaves scConnection in the state it found it.
					adpSqlAdapter.Fill(tblPosMarkdownBarcodes)
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)	' Log the exception and datetime it occurred in the call stack
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)	' Log the exception and datetime it occurred in the call stack
				Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
			End Try

			Return tblPosMarkdownBarcodes

		End Using

	End Function


	''' =====================================================================================================
	''' <summary>
	'''		Returns a typed DataTable for "PosMarkdownBarcodes" table, sorted by strOrderBy
	''' </summary>
	''' <param name="strOrderBy">SQL ORDER BY clause</param>
	''' <param name="scConnection">Connected SqlConnection</param>
	''' <returns>clsDtPosMarkdownBarcodes</returns>
	''' <remarks></remarks>
	''' =====================================================================================================
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtPosMarkdownBarcodes

		Using objPerformance As New TraceObject

			Dim tblPosMarkdownBarcodes As clsDtPosMarkdownBarcodes	' DataTable to be returned

			Try
				' Build a simple SQL query string
				Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Open a SqlCommand and SqlDataAdapter
				Using cmSqlCommand As New SqlCommand(strSQL, scConnection), adpSqlAdapter As New SqlDataAdapter(cmSqlCommand)
					cmSqlCommand.CommandTimeout = 60
					tblPosMarkdownBarcodes = New clsDtPosMarkdownBarcodes
					adpSqlAdapter.Fill(tblPosMarkdownBarcodes)
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)	' Log the exception and datetime it occurred in the call stack
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)	' Log the exception and datetime it occurred in the call stack
				Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
			End Try

			Return tblPosMarkdownBarcodes

		End Using

	End Function


	''' =====================================================================================================
	''' <summary>
	'''		Returns a typed DataTable for "PosMarkdownBarcodes" table
	''' </summary>
	''' <param name="aspParams">SqlParameter array of search parameters</param>
	''' <param name="scConnection">Connected SqlConnection</param>
	''' <returns>clsDtPosMarkdownBarcodes</returns>
	''' <remarks></remarks>
	''' =====================================================================================================
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosMarkdownBarcodes

		Using objPerformance As New TraceObject

			Dim tblPosMarkdownBarcodes As clsDtPosMarkdownBarcodes		' DataTable to be returned

			Try
				Dim strSQL As String								' SQL string
				Dim oParam As SqlParameter							' Reference to a SqlParameter in the array
				Dim alWhere As New List(Of String)					' List to hold the WHERE parameters

				' Build a simple SQL query string : SELECT, FROM
				strSQL = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"

				' Build a WHERE clause
				For Each oParam In aspParams
					If oParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					' The column is the parameter name without '@', compared with "=". No
					' parameters means no WHERE clause and all rows are returned.
					alWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
				Next

				' Do we have a filter clause ?
				If alWhere.Count > 0 Then
					'	Yes, Append the filter clauses to the SQL query string
					strSQL &= " WHERE " & String.Join(" AND ", alWhere.ToArray)
				End If

				' Open a SqlCommand and SqlDataAdapter
				Using cmSqlCommand As New SqlCommand(strSQL, scConnection), adpSqlAdapter As New SqlDataAdapter(cmSqlCommand)
					cmSqlCommand.CommandTimeout = 60
					' These parameter objects now belong to this command and cannot be reused in
					' another call.
					cmSqlCommand.Parameters.AddRange(aspParams)

					tblPosMarkdownBarcodes = New clsDtPosMarkdownBarcodes
					' An empty table, not Nothing, is returned when no row matches.
					adpSqlAdapter.Fill(tblPosMarkdownBarcodes)
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)	' Log the exception and datetime it occurred in the call stack
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)	' Log the exception and datetime it occurred in the call stack
				Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
			End Try

			Return tblPosMarkdownBarcodes

		End Using

	End Function


	''' =====================================================================================================
	''' <summary>
	'''		Returns a typed DataTable for "PosMarkdownBarcodes" table, sorted by strOrderBy
	''' </summary>
	''' <param name="strOrderBy">SQL ORDER BY clause</param>
	''' <param name="aspParams">SqlParameter array of search parameters</param>
	''' <param name="scConnection">Connected SqlConnection</param>
	''' <returns>clsDtPosMarkdownBarcodes</returns>
	''' <remarks></remarks>
	''' =====================================================================================================
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosMarkdownBarcodes

		Using objPerformance As New TraceObject

			Dim tblPosMarkdownBarcodes As clsDtPosMarkdownBarcodes		' DataTable to be returned

			Try
				' ORDER BY is appended after the WHERE clause, as SQL syntax requires.
				Dim strSQL As String								' SQL string
				Dim oParam As SqlParameter							' Reference to a SqlParameter in the array
				Dim alWhere As New List(Of String)					' List to hold the WHERE parameters

				' Build a simple SQL query string : SELECT, FROM
				strSQL = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"

				' Build a WHERE clause
				For Each oParam In aspParams
					If oParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					' Each parameter must be named "@" plus its column name; the filter uses
					' equality only.
					alWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
				Next

				' Do we have a filter clause ?
				If alWhere.Count > 0 Then
					'	Yes, Append the filter clauses to the SQL query string
					strSQL &= " WHERE " & String.Join(" AND ", alWhere.ToArray)
				End If

				' Add a sort order
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Open a SqlCommand and SqlDataAdapter
				Using cmSqlCommand As New SqlCommand(strSQL, scConnection), adpSqlAdapter As New SqlDataAdapter(cmSqlCommand)
					cmSqlCommand.CommandTimeout = 60
					' These parameter objects now belong to this command and cannot be reused in
					' another call.
					cmSqlCommand.Parameters.AddRange(aspParams)

					tblPosMarkdownBarcodes = New clsDtPosMarkdownBarcodes
					adpSqlAdapter.Fill(tblPosMarkdownBarcodes)
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)	' Log the exception and datetime it occurred in the call stack
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)	' Log the exception and datetime it occurred in the call stack
				Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
			End Try

			Return tblPosMarkdownBarcodes

		End Using

	End Function

	''' =====================================================================================================
	''' <summary>
	'''		Returns a typed DataTable for "PosMarkdownBarcodes" table. Uses "LIKE" clauses.
	''' </summary>
	''' <param name="aspParams">SqlParameter array of search parameters</param>
	''' <param name="scConnection">Connected SqlConnection</param>
	''' <returns>clsDtPosMarkdownBarcodes</returns>
	''' <remarks></remarks>
	''' =====================================================================================================
	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosMarkdownBarcodes

		Using objPerformance As New TraceObject

			Dim tblPosMarkdownBarcodes As clsDtPosMarkdownBarcodes		' DataTable to be returned

			Try
				Dim strSQL As String								' SQL string
				Dim oParam As SqlParameter							' Reference to a SqlParameter in the array
				Dim alWhere As New List(Of String)					' List to hold the WHERE parameters

				' Build a simple SQL query string : SELECT, FROM
				strSQL = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"

				' Build a WHERE clause
				For Each oParam In aspParams
					If oParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					' Only String values use LIKE with caller-supplied wildcards. Numbers,
					' booleans such as the Enabled flag, and DBNull are compared with "=".
					If TypeOf (oParam.Value) Is String Then
						alWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
					Else
						alWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
					End If
				Next

				' Do we have a filter clause ?
				If alWhere.Count > 0 Then
					'	Yes, Append the filter clauses to the SQL query string
					strSQL &= " WHERE " & String.Join(" AND ", alWhere.ToArray)
				End If

				' Open a SqlCommand and SqlDataAdapter
				Using cmSqlCommand As New SqlCommand(strSQL, scConnection), adpSqlAdapter As New SqlDataAdapter(cmSqlCommand)
					cmSqlCommand.CommandTimeout = 60
					' These parameter objects now belong to this command and cannot be reused in
					' another call.
					cmSqlCommand.Parameters.AddRange(aspParams)

					tblPosMarkdownBarcodes = New clsDtPosMarkdownBarcodes
					' An empty table, not Nothing, is returned when no row matches the patterns.
					adpSqlAdapter.Fill(tblPosMarkdownBarcodes)
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)	' Log the exception and datetime it occurred in the call stack
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)	' Log the exception and datetime it occurred in the call stack
				Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
			End Try

			Return tblPosMarkdownBarcodes

		End Using

	End Function


	''' =====================================================================================================
	''' <summary>
	'''		Returns a typed DataTable for "PosMarkdownBarcodes" table, sorted by strOrderBy. Uses "LIKE" clauses.
	''' </summary>
	''' <param name="strOrderBy">SQL ORDER BY clause</param>
	''' <param name="aspParams">SqlParameter array of search parameters</param>
	''' <param name="scConnection">Connected SqlConnection</param>
	''' <returns>clsDtPosMarkdownBarcodes</returns>
	''' <remarks></remarks>
	''' =====================================================================================================
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosMarkdownBarcodes

		Using objPerformance As New TraceObject

			Dim tblPosMarkdownBarcodes As clsDtPosMarkdownBarcodes		' DataTable to be returned

			Try
				' This function combines the LIKE filter of GetDataTableLike with the verbatim
				' ORDER BY of GetDataTableSort. The WHERE clause must come first, and strOrderBy
				' must be a valid ORDER BY list.
				Dim strSQL As String								' SQL string
				Dim oParam As SqlParameter							' Reference to a SqlParameter in the array
				Dim alWhere As New List(Of String)					' List to hold the WHERE parameters

				' Build a simple SQL query string : SELECT, FROM
				strSQL = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes]"

				' Build a WHERE clause
				For Each oParam In aspParams
					If oParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					' String values use LIKE, so "%" and "_" in the value act as wildcards. Other
					' value types use "=".
					If TypeOf (oParam.Value) Is String Then
						alWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
					Else
						alWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
					End If
				Next

				' Do we have a filter clause ?
				If alWhere.Count > 0 Then
					'	Yes, Append the filter clauses to the SQL query string
					strSQL &= " WHERE " & String.Join(" AND ", alWhere.ToArray)
				End If

				' Add a sort order
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Open a SqlCommand and SqlDataAdapter
				Using cmSqlCommand As New SqlCommand(strSQL, scConnection), adpSqlAdapter As New SqlDataAdapter(cmSqlCommand)
					cmSqlCommand.CommandTimeout = 60
					' These parameter objects now belong to this command and cannot be reused in
					' another call.
					cmSqlCommand.Parameters.AddRange(aspParams)

					tblPosMarkdownBarcodes = New clsDtPosMarkdownBarcodes
					adpSqlAdapter.Fill(tblPosMarkdownBarcodes)
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)	' Log the exception and datetime it occurred in the call stack
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)	' Log the exception and datetime it occurred in the call stack
				Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
			End Try

			Return tblPosMarkdownBarcodes

		End Using

	End Function


	''' =====================================================================================================
	''' <summary>
	'''		Returns a typed DataTable for "PosMarkdownBarcodes" table
	''' </summary>
	''' <param name="scConnection">Connected SqlConnection</param>
	''' <param name="intID">Value for [ID] field</param>
	''' <returns>clsDtPosMarkdownBarcodes</returns>
	''' <remarks></remarks>
	''' =====================================================================================================
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal intID As Int32) As clsDtPosMarkdownBarcodes

		Using objPerformance As New TraceObject

			Dim tblPosMarkdownBarcodes As clsDtPosMarkdownBarcodes	' DataTable to be returned

			Try
				' Build a simple SQL query string
				Dim strSQL As String = "SELECT [ID], [Barcode], [Amount], [Enabled] FROM [PosMarkdownBarcodes] WHERE [ID] = @ID"

				' Open a SqlCommand and SqlDataAdapter
				Using cmSqlCommand As New SqlCommand(strSQL, scConnection), adpSqlAdapter As New SqlDataAdapter(cmSqlCommand)
					cmSqlCommand.CommandTimeout = 60
					' AddWithValue infers SqlDbType.Int from the Int32 argument.
					cmSqlCommand.Parameters.AddWithValue("@ID", intID)

					tblPosMarkdownBarcodes = New clsDtPosMarkdownBarcodes
					' The result is a table rather than a single row. It is empty, not Nothing,
					' when no row has this ID.
					adpSqlAdapter.Fill(tblPosMarkdownBarcodes)
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				objPerformance.Exception(exThread)	' Log the exception and datetime it occurred in the call stack
				Throw

			Catch ex As Exception
				objPerformance.Exception(ex)	' Log the exception and datetime it occurred in the call stack
				Throw New ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
			End Try

			Return tblPosMarkdownBarcodes

		End Using

	End Function
#End Region

End Class
