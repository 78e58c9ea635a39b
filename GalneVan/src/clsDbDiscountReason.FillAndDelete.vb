Option Strict On
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbDiscountReason

	''' <summary>
	''' Fill dataset with records from table 'DiscountReason' sorted by column.
	''' </summary>
	''' <param name="dsDataSet">Dataset to be populated with table data.</param>
	''' <param name="strOrderBy">Sort order for records (col [ASC|DESC],...). Cannot be zero length.</param>
	''' <param name="scConnection">Connection to be used to retrieve data. Must be open.</param>
	''' <remarks></remarks>
	Friend Overloads Shared Sub FillSort( _
	 ByVal dsDataSet As DataSet, _
	 ByVal strOrderBy As String, _
	 ByVal scConnection As SqlConnection, _
	 ByVal ParamArray aspParams() As SqlParameter)
		' Equality criteria on an open connection with no transaction, ANDed together and then
		' sorted. The TraceObject is disposed on every exit path, including rethrows.
		Using p_TraceObject As New TraceObject

			Try

				' *** Load current values from db.
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim lstrCriteria As New List(Of String)

				' *** Build SQL command with named parameters for criteria.
				strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

				' *** Build up criteria clause using supplied parameters.
				' ** All parameters are concatenated using AND.
				For Each aspParam In aspParams
					' This check runs before any SQL is sent. The ApplicationException it throws
					' is caught by the general handler below and wrapped again, so callers see it
					' as the inner exception.
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					' The parameter name without its '@' becomes the column name, so every name
					' must match a column. For example, "@fldDiscountResonActive" yields
					' "[fldDiscountResonActive] = @fldDiscountResonActive". Trim strips every
					' leading and trailing '@', so "@@x" also maps to column [x].
					lstrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
				Next

				' *** Only add WHERE clause if there are parameters, otherwise all records are returned.
				If lstrCriteria.Count > 0 Then strSQL &= " WHERE " & Join(lstrCriteria.ToArray(), " AND ")
				' strOrderBy is appended verbatim after the criteria.
				' Example value:
				' "fldDiscountResonDescription DESC".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' *** Retrieve matching rows.
				Using scmSelect As New SqlCommand(strSQL, scConnection)
					' Sixty seconds, double the SqlCommand default of 30.
					scmSelect.CommandTimeout = 60
					' A SqlParameter can belong to only one parameter collection at a time, and
					' disposing the command does not release it. Callers therefore pass new
					' SqlParameter objects on each call rather than reusing ones from an earlier
					' call.
					scmSelect.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmSelect)
						' Fill adds rows to any existing "DiscountReason" table in the dataset
						' rather than replacing it. Repeated calls therefore accumulate rows,
						' unless that table has a primary key, in which case matching rows are
						' refreshed.
						sdaAdapter.Fill(dsDataSet, "DiscountReason")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				' ThreadAbortException is logged and rethrown unchanged so an abort is never
				' turned into an ApplicationException. This handler must stay ahead of the general
				' one, which would otherwise catch it first.
				p_TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				' Any other failure, including the parameter-name check, is logged and wrapped
				' with the table name. The original exception is kept as InnerException.
				p_TraceObject.Exception(ex)
				Throw New System.ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
			End Try

		End Using
	End Sub	' FillSort

	''' <summary>
	''' Fill dataset with records from table 'DiscountReason' using 'LIKE' for strings.
	''' </summary>
	''' <param name="dsDataSet">Dataset to be populated with table data.</param>
	''' <param name="scConnection">Connection to be used to retrieve data. Must be open.</param>
	''' <remarks></remarks>
	Friend Overloads Shared Sub FillLike( _
	 ByVal dsDataSet As DataSet, _
	 ByVal scConnection As SqlConnection, _
	 ByVal ParamArray aspParams() As SqlParameter)
		' Same criteria building as the transaction-free FillSort, but with LIKE for string values
		' and no ORDER BY, so row order is whatever SQL Server returns.
		Using p_TraceObject As New TraceObject

			Try
				' *** Load current values from db.
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim lstrCriteria As New List(Of String)

				' *** Build SQL command with named parameters for criteria.
				strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

				' *** Build up criteria clause using supplied parameters.
				' ** All parameters are concatenated using AND.
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					' Only a String value switches to LIKE, and the caller supplies any wildcards.
					' A value of "Staff%" matches descriptions starting with "Staff", while a
					' value without wildcards behaves like equality. Nothing, DBNull, numbers and
					' booleans all take the "=" branch.
					If TypeOf (aspParam.Value) Is String Then
						lstrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
					Else
						lstrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
					End If
				Next

				' *** Only add WHERE clause if there are parameters, otherwise all records are returned.
				If lstrCriteria.Count > 0 Then strSQL &= " WHERE " & Join(lstrCriteria.ToArray(), " AND ")

				' *** Retrieve matching rows.
				Using scmSelect As New SqlCommand(strSQL, scConnection)
					scmSelect.CommandTimeout = 60
					' Each parameter appears once in the SQL text and once in the collection, so
					' names in the command always line up with the values supplied.
					scmSelect.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmSelect)
						sdaAdapter.Fill(dsDataSet, "DiscountReason")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				p_TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				p_TraceObject.Exception(ex)
				Throw New System.ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using

	End Sub	' FillLike

	''' <summary>
	''' Fill dataset with records from table 'DiscountReason' using 'LIKE' for strings. 
	''' </summary>
	''' <param name="dsDataSet">Dataset to be populated with table data.</param>
	''' <param name="strOrderBy">Sort order for records (col [ASC|DESC],...). Cannot be zero length.</param>
	''' <param name="scConnection">Connection to be used to retrieve data. Must be open.</param>
	''' <remarks></remarks>
	Friend Overloads Shared Sub FillLikeSort( _
	 ByVal dsDataSet As DataSet, _
	 ByVal strOrderBy As String, _
	 ByVal scConnection As SqlConnection, _
	 ByVal ParamArray aspParams() As SqlParameter)
		' LIKE criteria for string values plus the caller's sort.
		Using p_TraceObject As New TraceObject

			Try
				' *** Load current values from db.
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim lstrCriteria As New List(Of String)

				' *** Build SQL command with named parameters for criteria.
				strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

				' *** Build up criteria clause using supplied parameters.
				' ** All parameters are concatenated using AND.
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					If TypeOf (aspParam.Value) Is String Then
						lstrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
					Else
						lstrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
					End If
				Next

				' *** Only add WHERE clause if there are parameters, otherwise all records are returned.
				If lstrCriteria.Count > 0 Then strSQL &= " WHERE " & Join(lstrCriteria.ToArray(), " AND ")
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' *** Retrieve matching rows.
				Using scmSelect As New SqlCommand(strSQL, scConnection)
					scmSelect.CommandTimeout = 60
					scmSelect.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmSelect)
						sdaAdapter.Fill(dsDataSet, "DiscountReason")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				p_TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				p_TraceObject.Exception(ex)
				Throw New System.ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using

	End Sub	' FillLikeSort


	''' <summary>
	''' Fill dataset with records from table 'DiscountReason'.
	''' </summary>
	''' <param name="dsDataSet">Dataset to be populated with table data.</param>
	''' <param name="scConnection">Connection to be used to retrieve data. Must be open.</param>
	''' <param name="lngfldDiscountResonID">Specifies record key value.</param>
	''' <remarks></remarks>
	Friend Overloads Shared Sub Fill( _
	 ByVal dsDataSet As DataSet, _
	 ByVal scConnection As SqlConnection, _
	 ByVal lngfldDiscountResonID As Long)

		' Loads the single row for one key on an open connection without a transaction.
		Using p_TraceObject As New TraceObject

			Try

				' *** Load current values from db.
				Dim strSQL As String

				' *** Build SQL command with named parameter for the key.
				strSQL = _
				 "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
				 "FROM [DiscountReason] " & _
				 "WHERE [fldDiscountResonID] = @fldDiscountResonID"

				' *** Retrieve matching rows.
				Using scmSelect As New SqlCommand(strSQL, scConnection)
					scmSelect.CommandTimeout = 60
					' AddWithValue with a Long infers bigint, so the key is compared as a 64-bit
					' integer. A key with no matching row adds no rows and raises no error.
					scmSelect.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
					Using sdaAdapter As New SqlDataAdapter(scmSelect)
						sdaAdapter.Fill(dsDataSet, "DiscountReason")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				p_TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				p_TraceObject.Exception(ex)
				Throw New System.ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub	' Fill

	''' <summary>
	''' Fill dataset with records from table 'DiscountReason' sorted by column.
	''' </summary>
	''' <param name="dsDataSet">Dataset to be populated with table data.</param>
	''' <param name="strOrderBy">Sort order for records (col [ASC|DESC],...). Cannot be zero length.</param>
	''' <param name="scConnection">Connection to be used to retrieve data. Must be open.</param>
	''' <param name="lngfldDiscountResonID">Specifies record key value.</param>
	''' <remarks></remarks>
	Friend Overloads Shared Sub FillSort( _
	 ByVal dsDataSet As DataSet, _
	 ByVal strOrderBy As String, _
	 ByVal scConnection As SqlConnection, _
	 ByVal lngfldDiscountResonID As Long)
		' Same key query as the key-only Fill, with strOrderBy appended after the WHERE clause.
		Using p_TraceObject As New TraceObject

			Try

				' *** Load current values from db.
				Dim strSQL As String

				' *** Build SQL command with named parameter for the key.
				strSQL = _
				 "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
				 "FROM [DiscountReason] " & _
				 "WHERE [fldDiscountResonID] = @fldDiscountResonID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' *** Retrieve matching rows.
				Using scmSelect As New SqlCommand(strSQL, scConnection)
					scmSelect.CommandTimeout = 60
					scmSelect.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
					Using sdaAdapter As New SqlDataAdapter(scmSelect)
						sdaAdapter.Fill(dsDataSet, "DiscountReason")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				p_TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				p_TraceObject.Exception(ex)
				Throw New System.ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub	' FillSort

	''' <summary>
	''' Fill dataset with all records from table 'DiscountReason'.
	''' </summary>
	''' <param name="dsDataSet">Dataset to be populated with table data.</param>
	''' <param name="scConnection">Connection to be used to retrieve data. Must be open.</param>
	''' <param name="stTransaction">Transaction to be used to retrieve data.</param>
	''' <remarks></remarks>
	Friend Overloads Shared Sub Fill( _
	 ByVal dsDataSet As DataSet, _
	 ByVal scConnection As SqlConnection, _
	 ByVal stTransaction As SqlTransaction)
		' Loads every row, running inside the caller's transaction.
		Using p_TraceObject As New TraceObject

			Try

				' *** Load current values from db.
				Dim strSQL As String

				' *** Build SQL command.
				strSQL = _
				 "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
				 "FROM [DiscountReason]"

				' *** Retrieve matching rows.
				Using scmSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					' The transaction is attached to the command because SqlClient refuses to run
					' a command on a connection with a pending local transaction unless the
					' command is enlisted in it. stTransaction must belong to scConnection.
					scmSelect.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scmSelect)
						sdaAdapter.Fill(dsDataSet, "DiscountReason")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				p_TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				p_TraceObject.Exception(ex)
				Throw New System.ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub	' Fill

	''' <summary>
	''' Fill dataset with all records from table 'DiscountReason'.
	''' </summary>
	''' <param name="dsDataSet">Dataset to be populated with table data.</param>
	''' <param name="strOrderBy">Sort order for records (col [ASC|DESC],...). Cannot be zero length.</param>
	''' <param name="scConnection">Connection to be used to retrieve data. Must be open.</param>
	''' <param name="stTransaction">Transaction to be used to retrieve data.</param>
	''' <remarks></remarks>
	Friend Overloads Shared Sub FillSort( _
	 ByVal dsDataSet As DataSet, _
	 ByVal strOrderBy As String, _
	 ByVal scConnection As SqlConnection, _
	 ByVal stTransaction As SqlTransaction)
		' All rows inside the caller's transaction, sorted by strOrderBy. There is no WHERE
		' clause, so the sort text follows the table name directly.
		Using p_TraceObject As New TraceObject

			Try

				' *** Load current values from db.
				Dim strSQL As String

				' *** Build SQL command.
				strSQL = _
				 "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
				 "FROM [DiscountReason] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' *** Retrieve matching rows.
				Using scmSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					scmSelect.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scmSelect)
						sdaAdapter.Fill(dsDataSet, "DiscountReason")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				p_TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				p_TraceObject.Exception(ex)
				Throw New System.ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub	' FillSort

	''' <summary>
	''' Fill dataset with records from table 'DiscountReason' using ADO.NET parameters.
	''' </summary>
	''' <param name="dsDataSet">Dataset to be populated with table data.</param>
	''' <param name="scConnection">Connection to be used to retrieve data. Must be open.</param>
	''' <param name="stTransaction">Transaction to be used to retrieve data.</param>
	''' <param name="aspParams">Parameters to be used to query table. Cannot be empty.</param>
	''' <remarks></remarks>
	Friend Overloads Shared Sub Fill( _
	 ByVal dsDataSet As DataSet, _
	 ByVal scConnection As SqlConnection, _
	 ByVal stTransaction As SqlTransaction, _
	 ByVal ParamArray aspParams() As SqlParameter)
		' Equality criteria inside the caller's transaction. With no parameters the query returns
		' every row.
		Using p_TraceObject As New TraceObject

			Try

				' *** Load current values from db.
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim lstrCriteria As New List(Of String)

				' *** Build SQL command with named parameters for criteria.
				strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

				' *** Build up criteria clause using supplied parameters.
				' ** All parameters are concatenated using AND.
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					lstrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
				Next

				' *** Only add WHERE clause if there are parameters, otherwise all records are returned.
				If lstrCriteria.Count > 0 Then strSQL &= " WHERE " & Join(lstrCriteria.ToArray(), " AND ")

				' *** Retrieve matching rows.
				Using scmSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					scmSelect.CommandTimeout = 60
					' These parameter objects stay attached to this command's collection after the
					' call, so the same objects cannot be passed to another command.
					scmSelect.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmSelect)
						sdaAdapter.Fill(dsDataSet, "DiscountReason")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				p_TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				p_TraceObject.Exception(ex)
				Throw New System.ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using

	End Sub	' Fill

	''' <summary>
	''' Fill dataset with records from table 'DiscountReason' sorted by column.
	''' </summary>
	''' <param name="dsDataSet">Dataset to be populated with table data.</param>
	''' <param name="strOrderBy">Sort order for records (col [ASC|DESC],...). Cannot be zero length.</param>
	''' <param name="scConnection">Connection to be used to retrieve data. Must be open.</param>
	''' <param name="stTransaction">Transaction to be used to retrieve data.</param>
	''' <param name="aspParams">Parameters to be used to query table. Cannot be empty.</param>
	''' <remarks></remarks>
	Friend Overloads Shared Sub FillSort( _
	 ByVal dsDataSet As DataSet, _
	 ByVal strOrderBy As String, _
	 ByVal scConnection As SqlConnection, _
	 ByVal stTransaction As SqlTransaction, _
	 ByVal ParamArray aspParams() As SqlParameter)
		' Equality criteria plus sort inside the caller's transaction. The ORDER BY is added after
		' the WHERE clause, because SQL Server requires that order.
		Using p_TraceObject As New TraceObject

			Try

				' *** Load current values from db.
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim lstrCriteria As New List(Of String)

				' *** Build SQL command with named parameters for criteria.
				strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

				' *** Build up criteria clause using supplied parameters.
				' ** All parameters are concatenated using AND.
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					lstrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
				Next

				' *** Only add WHERE clause if there are parameters, otherwise all records are returned.
				If lstrCriteria.Count > 0 Then strSQL &= " WHERE " & Join(lstrCriteria.ToArray(), " AND ")
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' *** Retrieve matching rows.
				Using scmSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					scmSelect.CommandTimeout = 60
					scmSelect.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmSelect)
						sdaAdapter.Fill(dsDataSet, "DiscountReason")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				p_TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				p_TraceObject.Exception(ex)
				Throw New System.ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using

	End Sub	' FillSort

	''' <summary>
	''' Fill dataset with records from table 'DiscountReason' using 'LIKE' for strings.
	''' </summary>
	''' <param name="dsDataSet">Dataset to be populated with table data.</param>
	''' <param name="scConnection">Connection to be used to retrieve data. Must be open.</param>
	''' <param name="stTransaction">Transaction to be used to retrieve data.</param>
	''' <param name="aspParams">Parameters to be used to query table. Cannot be empty.</param>
	''' <remarks></remarks>
	Friend Overloads Shared Sub FillLike( _
	 ByVal dsDataSet As DataSet, _
	 ByVal scConnection As SqlConnection, _
	 ByVal stTransaction As SqlTransaction, _
	 ByVal ParamArray aspParams() As SqlParameter)
		' LIKE for string values inside the caller's transaction, with no ORDER BY.
		Using p_TraceObject As New TraceObject

			Try
				' *** Load current values from db.
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim lstrCriteria As New List(Of String)

				' *** Build SQL command with named parameters for criteria.
				strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

				' *** Build up criteria clause using supplied parameters.
				' ** All parameters are concatenated using AND.
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					If TypeOf (aspParam.Value) Is String Then
						lstrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
					Else
						lstrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
					End If
				Next

				' *** Only add WHERE clause if there are parameters, otherwise all records are returned.
				If lstrCriteria.Count > 0 Then strSQL &= " WHERE " & Join(lstrCriteria.ToArray(), " AND ")

				' *** Retrieve matching rows.
				Using scmSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					scmSelect.CommandTimeout = 60
					scmSelect.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmSelect)
						sdaAdapter.Fill(dsDataSet, "DiscountReason")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				p_TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				p_TraceObject.Exception(ex)
				Throw New System.ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using

	End Sub	' FillLike

	''' <summary>
	''' Fill dataset with records from table 'DiscountReason' using 'LIKE' for strings. Sort by column.
	''' </summary>
	''' <param name="dsDataSet">Dataset to be populated with table data.</param>
	''' <param name="strOrderBy">Sort order for records (col [ASC|DESC],...). Cannot be zero length.</param>
	''' <param name="scConnection">Connection to be used to retrieve data. Must be open.</param>
	''' <param name="stTransaction">Transaction to be used to retrieve data.</param>
	''' <param name="aspParams">Parameters to be used to query table. Cannot be empty.</param>
	''' <remarks></remarks>
	Friend Overloads Shared Sub FillLikeSort( _
	 ByVal dsDataSet As DataSet, _
	 ByVal strOrderBy As String, _
	 ByVal scConnection As SqlConnection, _
	 ByVal stTransaction As SqlTransaction, _
	 ByVal ParamArray aspParams() As SqlParameter)
		' LIKE for string values plus sort, inside the caller's transaction.
		Using p_TraceObject As New TraceObject

			Try
				' *** Load current values from db.
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim lstrCriteria As New List(Of String)

				' *** Build SQL command with named parameters for criteria.
				strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

				' *** Build up criteria clause using supplied parameters.
				' ** All parameters are concatenated using AND.
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					If TypeOf (aspParam.Value) Is String Then
						lstrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
					Else
						lstrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
					End If
				Next

				' *** Only add WHERE clause if there are parameters, otherwise all records are returned.
				If lstrCriteria.Count > 0 Then strSQL &= " WHERE " & Join(lstrCriteria.ToArray(), " AND ")
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' *** Retrieve matching rows.
				Using scmSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					scmSelect.CommandTimeout = 60
					scmSelect.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scmSelect)
						sdaAdapter.Fill(dsDataSet, "DiscountReason")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				p_TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				p_TraceObject.Exception(ex)
				Throw New System.ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using

	End Sub	' FillLikeSort

	''' <summary>
	''' Fill dataset with records from table 'DiscountReason'.
	''' </summary>
	''' <param name="dsDataSet">Dataset to be populated with table data.</param>
	''' <param name="scConnection">Connection to be used to retrieve data. Must be open.</param>
	''' <param name="stTransaction">Transaction to be used to retrieve data.</param>
	''' <param name="lngfldDiscountResonID">Specifies record key value.</param>
	''' <remarks></remarks>
	Friend Overloads Shared Sub Fill( _
	 ByVal dsDataSet As DataSet, _
	 ByVal scConnection As SqlConnection, _
	 ByVal stTransaction As SqlTransaction, _
	 ByVal lngfldDiscountResonID As Long)
		' Key lookup inside the caller's transaction. It sees that transaction's uncommitted
		' changes to this row.
		Using p_TraceObject As New TraceObject

			Try

				' *** Load current values from db.
				Dim strSQL As String

				' *** Build SQL command with named parameter for the key.
				strSQL = _
				 "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
				 "FROM [DiscountReason] " & _
				 "WHERE [fldDiscountResonID] = @fldDiscountResonID"

				' *** Retrieve matching rows.
				Using scmSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					scmSelect.CommandTimeout = 60
					scmSelect.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
					Using sdaAdapter As New SqlDataAdapter(scmSelect)
						sdaAdapter.Fill(dsDataSet, "DiscountReason")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				p_TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				p_TraceObject.Exception(ex)
				Throw New System.ApplicationException("clsDbDiscountReason.Fill: Error retrieving data from table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub	' Fill

	''' <summary>
	''' Delete specified record from table 'DiscountReason'.
	''' </summary>
	''' <param name="lngfldDiscountResonID">Specifies row to be deleted.</param>
	''' <remarks></remarks>
	Friend Shared Sub Delete( _
	 ByVal lngfldDiscountResonID As Long)
		' Opens its own connection from g_strConnectionString, separate from any transaction the
		' caller holds. The delete therefore commits on its own and cannot be rolled back with the
		' caller's work.
		Using p_TraceObject As New TraceObject

			Try
				' *** Build SQL command.
				Dim strSQL As String
				strSQL = _
				 "DELETE FROM [DiscountReason] " & _
				 "WHERE [fldDiscountResonID] = @fldDiscountResonID"

				' *** Get db connection.
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					' *** Delete matching row.
					Using scmDelete As New SqlClient.SqlCommand(strSQL, scConnection)
						scmDelete.CommandTimeout = 60
						scmDelete.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
						' The affected-row count is ignored, so deleting a key that does not exist
						' completes without error.
						scmDelete.ExecuteNonQuery()
					End Using

					' End Using would also close the connection, so this explicit Close only makes
					' the release point visible.
					scConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				p_TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				p_TraceObject.Exception(ex)
				Throw New System.ApplicationException("clsDbDiscountReason.Delete: Error deleting data from table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using

	End Sub	' Delete

	''' <summary>
	''' Delete specified record(s) from table 'DiscountReason'.
	''' </summary>
	''' <param name="aspParams">Specifies row to be deleted.</param>
	''' <remarks></remarks>
	Friend Shared Sub Delete( _
	 ByVal ParamArray aspParams() As SqlParameter)
		Using p_TraceObject As New TraceObject

			Try

				' *** Define locals.
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim lstrCriteria As New List(Of String)

				' *** Build SQL command.
				strSQL = _
				 "DELETE FROM [DiscountReason]"

				' *** Get db connection.
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					' The connection is opened before the parameter names are checked, so a bad
					' name still opens a connection, which End Using then releases.
					scConnection.Open()

					' *** Build up criteria clause using supplied parameters.
					' ** All parameters are concatenated using AND.
					For Each aspParam In aspParams
						' A name without '@' throws here before any DELETE runs, so no rows are
						' removed.
						If Not aspParam.ParameterName.StartsWith("@") Then
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
						End If
						lstrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
					Next

					' *** Only add WHERE clause if there are parameters, otherwise all records are deleted.
					If lstrCriteria.Count > 0 Then strSQL &= " WHERE " & Join(lstrCriteria.ToArray(), " AND ")

					' *** Delete matching rows.
					Using scmDelete As New SqlCommand(strSQL, scConnection)
						scmDelete.CommandTimeout = 60
						scmDelete.Parameters.AddRange(aspParams)
						' The affected-row count is ignored, so criteria that match nothing are
						' not an error.
						scmDelete.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				p_TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				p_TraceObject.Exception(ex)
				Throw New System.ApplicationException("clsDbDiscountReason.Delete: Error deleting data from table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub	' Delete

	''' <summary>
	''' Delete specified record from table 'DiscountReason'.
	''' </summary>
	''' <param name="scConnection">Connection to be used to delete data. Must be open.</param>
	''' <param name="lngfldDiscountResonID">Specifies row to be deleted.</param>
	''' <remarks></remarks>
	Friend Shared Sub Delete( _
	 ByVal scConnection As SqlClient.SqlConnection, _
	 ByVal lngfldDiscountResonID As Long)
		' Uses the caller's connection, which must be open and is left open. The command carries
		' no transaction, so SqlClient throws if the connection has a pending local transaction.
		Using p_TraceObject As New TraceObject

			Try

				' *** Build SQL command.
				Dim strSQL As String
				strSQL = _
				 "DELETE FROM [DiscountReason] " & _
				 "WHERE [fldDiscountResonID] = @fldDiscountResonID"

				' *** Delete matching row.
				Using scmDelete As New SqlCommand(strSQL, scConnection)
					scmDelete.CommandTimeout = 60
					scmDelete.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
					' Deleting a key that does not exist completes without error.
					scmDelete.ExecuteNonQuery()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				p_TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				p_TraceObject.Exception(ex)
				Throw New System.ApplicationException("clsDbDiscountReason.Delete: Error deleting data from table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub	' Delete


	''' <summary>
	''' Delete specified record(s) from table 'DiscountReason'.
	''' </summary>
	''' <param name="scConnection">Connection to be used to delete data. Must be open.</param>
	''' <param name="aspParams">Specifies row(s) to be deleted.</param>
	''' <remarks></remarks>
	Friend Shared Sub Delete( _
	 ByVal scConnection As SqlClient.SqlConnection, _
	 ByVal ParamArray aspParams() As SqlParameter)
		' Criteria delete on the caller's open connection, which is left open. Like the key delete
		' above, it cannot run on a connection with a pending local transaction.
		Using p_TraceObject As New TraceObject

			Try
				' *** Define locals.
				Dim strSQL As String
				Dim aspParam As SqlParameter
				Dim lstrCriteria As New List(Of String)

				' *** Build SQL command.
				strSQL = _
				 "DELETE FROM [DiscountReason]"

				' *** Build up criteria clause using supplied parameters.
				' ** All parameters are concatenated using AND.
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					' Each criterion becomes an exact "=" match. Strings are never compared with
					' LIKE here, so wildcard characters in a value are matched literally.
					lstrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
				Next

				' *** Only add WHERE clause if there are parameters, otherwise all records are deleted.
				If lstrCriteria.Count > 0 Then strSQL &= " WHERE " & Join(lstrCriteria.ToArray(), " AND ")

				' *** Delete matching rows.
				Using scmDelete As New SqlCommand(strSQL, scConnection)
					scmDelete.CommandTimeout = 60
					scmDelete.Parameters.AddRange(aspParams)
					scmDelete.ExecuteNonQuery()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				p_TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				p_TraceObject.Exception(ex)
				Throw New System.ApplicationException("clsDbDiscountReason.Delete: Error deleting data from table ""DiscountReason"": " & ex.Message, ex)
			End Try
		End Using
	End Sub	' Delete

End Class	' clsDbDiscountReason
