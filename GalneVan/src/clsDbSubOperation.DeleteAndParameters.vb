Imports System.Data.SqlClient

#Region "Database"
Partial Public NotInheritable Class clsDbSubOperation

	''' <summary>
	''' Retrieves all rows from the table "SubOperation" in the database. 
	''' Optionally filtered by matching on any of the columns which accept wildcards (uses LIKE).
	''' Warning: specify no parameters to import all data.
	''' </summary>
	Friend Shared Sub FillLike( _
			ByVal dsDataSet As DataSet, _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		' Each parameter name without its '@' is used as the column name, and the name itself is
		' the placeholder. String values are matched with LIKE and all other values with =, and
		' the clauses are joined with AND.
		Using _traceObject As New modPerformance.TraceObject()

			Try
				Dim strSql As String
				Dim aspParam As SqlParameter
				Dim aclsWhereClause As New List(Of String)

				strSql = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"

				' Prepare where clause based on supplied parameters 
				For Each aspParam In aspParams
					' The name serves as both the column and the placeholder, so a name without
					' '@' would produce a placeholder the command cannot bind.
					If Not aspParam.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

					' decide to use LIKE for strings, = for other fields
					If TypeOf aspParam.Value Is String Then
						' Trim strips '@' from both ends of the name. The string value is used as
						' the pattern, so %, _ and [ in it act as wildcards, and a value without
						' wildcards matches only the whole column value.
						aclsWhereClause.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						aclsWhereClause.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next
				' With no parameters there is no WHERE clause and every row of the table is
				' loaded.
				If aclsWhereClause.Count > 0 Then _
					strSql &= " WHERE " & String.Join(" AND ", aclsWhereClause.ToArray())

				Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
					' Sixty seconds, instead of the SqlCommand default of thirty.
					cmdCommand.CommandTimeout = 60
					' A SqlParameter can belong to only one command's collection, so the same
					' instances cannot be passed to a second call.
					cmdCommand.Parameters.AddRange(aspParams)
					Using daDataAdapter As New SqlDataAdapter(cmdCommand)
						' Rows are added to the DataSet table named "SubOperation", which is
						' created if absent. The adapter opens a closed connection and closes it
						' again, but leaves an open one open. A transaction that is not Nothing
						' must belong to this connection.
						daDataAdapter.Fill(dsDataSet, "SubOperation")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				' Caught first so the abort is traced and rethrown unchanged instead of being
				' wrapped in an ApplicationException below.
				_traceObject.Exception(exThread)
				Throw
			Catch ex As Exception
				_traceObject.Exception(ex)
				Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Retrieves all rows from the table "SubOperation" in the database. 
	''' Optionally filtered by matching on any of the columns which accept wildcards (uses LIKE).
	''' Warning: specify no parameters to import all data.
	''' </summary>
	Friend Shared Sub FillLikeSort( _
			ByVal dsDataSet As DataSet, _
			ByVal strOrderBy As String, _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		Using _traceObject As New modPerformance.TraceObject()

			Try
				Dim strSql As String
				Dim aspParam As SqlParameter
				Dim aclsWhereClause As New List(Of String)

				strSql = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"

				' Prepare where clause based on supplied parameters 
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

					' decide to use LIKE for strings, = for other fields
					If TypeOf aspParam.Value Is String Then
						' As in FillLike, a string value is a LIKE pattern. An exact value with no
						' wildcards still matches only equal text.
						aclsWhereClause.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						aclsWhereClause.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next
				If aclsWhereClause.Count > 0 Then _
					strSql &= " WHERE " & String.Join(" AND ", aclsWhereClause.ToArray())

				' strOrderBy is added to the SQL text exactly as given, and always. It must be a
				' valid column list such as "[fldSubOperationDate] DESC".
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddRange(aspParams)
					Using daDataAdapter As New SqlDataAdapter(cmdCommand)
						daDataAdapter.Fill(dsDataSet, "SubOperation")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				_traceObject.Exception(exThread)
				Throw
			Catch ex As Exception
				_traceObject.Exception(ex)
				Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


#Region "FillBy methods"
	''' <summary>
	''' Retrieves one row from the table "SubOperation" in the database. 
	''' </summary>
	Friend Shared Sub Fill( _
			ByVal dsDataSet As DataSet, _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal lngfldSubOperationID As Long)
		Using _traceObject As New modPerformance.TraceObject()

			Try
				Dim strSql As String

				' Selects the rows whose fldSubOperationID equals the argument. Any rows already
				' in the DataSet table are kept.
				strSql = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID"

				Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					' AddWithValue with a Long infers BigInt, which matches
					' ParamfldSubOperationID.
					cmdCommand.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)
					Using daDataAdapter As New SqlDataAdapter(cmdCommand)
						daDataAdapter.Fill(dsDataSet, "SubOperation")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				_traceObject.Exception(exThread)
				Throw
			Catch ex As Exception
				_traceObject.Exception(ex)
				Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

#End Region


	''' <summary>
	''' Deletes rows from table "SubOperation".
	''' </summary>
	Friend Shared Sub Delete( _
					ByVal lngfldSubOperationID As Long)
		Using _traceObject As New modPerformance.TraceObject()

			Try

				Dim strSql As String

				strSql = "DELETE FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID"

				' This overload opens its own connection from g_strConnectionString. The delete
				' therefore runs outside any transaction the caller holds and takes effect at
				' once.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmdCommand As New SqlCommand(strSql, scConnection)
						cmdCommand.CommandTimeout = 60
						cmdCommand.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)
						cmdCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using

			Catch exThread As Threading.ThreadAbortException
				_traceObject.Exception(exThread)
				Throw
			Catch ex As Exception
				_traceObject.Exception(ex)
				Throw New ApplicationException("clsDbSubOperation.Delete: Error deleting data from table ""SubOperation"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Deletes rows from table "SubOperation".
	''' </summary>
	Friend Shared Sub Delete( _
			ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		Using _traceObject As New modPerformance.TraceObject()

			Try
				Dim strSql As String
				Dim aspParam As SqlParameter
				Dim aclsWhereClause As New List(Of String)

				strSql = "DELETE FROM [SubOperation]"

				' Own connection again, so the delete cannot be rolled back with the caller's
				' work.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					' Prepare where clause based on supplied parameters 
					For Each aspParam In aspParams
						If Not aspParam.ParameterName.StartsWith("@") Then _
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

						' Always =, never LIKE, even for strings. A value from a LikeParam builder
						' would be compared with its % characters as literal text.
						aclsWhereClause.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					Next
					' With no parameters there is no WHERE clause and every row of the table is
					' deleted.
					If aclsWhereClause.Count > 0 Then _
						strSql &= " WHERE " & String.Join(" AND ", aclsWhereClause.ToArray())

					Using cmdCommand As New SqlCommand(strSql, scConnection)
						cmdCommand.CommandTimeout = 60
						cmdCommand.Parameters.AddRange(aspParams)
						cmdCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch exThread As Threading.ThreadAbortException
				_traceObject.Exception(exThread)
				Throw
			Catch ex As Exception
				_traceObject.Exception(ex)
				Throw New ApplicationException("clsDbSubOperation.Delete: Error deleting data from table ""SubOperation"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Deletes rows from table "SubOperation".
	''' </summary>
	Friend Shared Sub Delete( _
			ByVal scConnection As SqlConnection, _
			ByVal lngfldSubOperationID As Long)
		Using _traceObject As New modPerformance.TraceObject()

			Try

				Dim strSql As String

				strSql = "DELETE FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID"

				' The connection must already be open. If it has a pending local transaction, a
				' command without that transaction is refused, so use the overload that takes one.
				Using cmdCommand As New SqlCommand(strSql, scConnection)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)
					cmdCommand.ExecuteNonQuery()
				End Using

			Catch exThread As Threading.ThreadAbortException
				_traceObject.Exception(exThread)
				Throw
			Catch ex As Exception
				_traceObject.Exception(ex)
				Throw New ApplicationException("clsDbSubOperation.Delete: Error deleting data from table ""SubOperation"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Deletes rows from table "SubOperation".
	''' </summary>
	Friend Shared Sub Delete( _
			ByVal scConnection As SqlConnection, _
			ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		Using _traceObject As New modPerformance.TraceObject()

			Try
				Dim strSql As String
				Dim aspParam As SqlParameter
				Dim aclsWhereClause As New List(Of String)

				strSql = "DELETE FROM [SubOperation]"

				' Prepare where clause based on supplied parameters 
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

					aclsWhereClause.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
				Next
				' With no parameters every row of the table is deleted.
				If aclsWhereClause.Count > 0 Then _
					strSql &= " WHERE " & String.Join(" AND ", aclsWhereClause.ToArray())

				Using cmdCommand As New SqlCommand(strSql, scConnection)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddRange(aspParams)
					cmdCommand.ExecuteNonQuery()
				End Using
			Catch exThread As Threading.ThreadAbortException
				_traceObject.Exception(exThread)
				Throw
			Catch ex As Exception
				_traceObject.Exception(ex)
				Throw New ApplicationException("clsDbSubOperation.Delete: Error deleting data from table ""SubOperation"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Deletes rows from table "SubOperation".
	''' </summary>
	Friend Shared Sub Delete( _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal lngfldSubOperationID As Long)
		Using _traceObject As New modPerformance.TraceObject()

			Try

				Dim strSql As String

				strSql = "DELETE FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID"

				' The transaction must belong to scConnection. The delete becomes permanent only
				' when the caller commits.
				Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)
					cmdCommand.ExecuteNonQuery()
				End Using

			Catch exThread As Threading.ThreadAbortException
				_traceObject.Exception(exThread)
				Throw
			Catch ex As Exception
				_traceObject.Exception(ex)
				Throw New ApplicationException("clsDbSubOperation.Delete: Error deleting data from table ""SubOperation"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Deletes rows from table "SubOperation".
	''' </summary>
	Friend Shared Sub Delete( _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		Using _traceObject As New modPerformance.TraceObject()

			Try
				Dim strSql As String
				Dim aspParam As SqlParameter
				Dim aclsWhereClause As New List(Of String)

				strSql = "DELETE FROM [SubOperation]"

				' Prepare where clause based on supplied parameters 
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

					aclsWhereClause.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
				Next
				' With no parameters every row of the table is deleted inside the caller's
				' transaction.
				If aclsWhereClause.Count > 0 Then _
					strSql &= " WHERE " & String.Join(" AND ", aclsWhereClause.ToArray())

				Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddRange(aspParams)
					cmdCommand.ExecuteNonQuery()
				End Using
			Catch exThread As Threading.ThreadAbortException
				_traceObject.Exception(exThread)
				Throw
			Catch ex As Exception
				_traceObject.Exception(ex)
				Throw New ApplicationException("clsDbSubOperation.Delete: Error deleting data from table ""SubOperation"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Select a row from the passed table based on input parameters.
	''' </summary>
	Friend Shared Function LookupDataRowFromTable( _
			ByVal dtTable As clsDtSubOperation, _
			ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrSubOperation
		' Works only on the rows already in dtTable and never reads the database. The parameters
		' are turned into a DataTable.Select expression joined with AND, and only the first
		' character of each name is removed to get the column.
		Using _traceObject As New modPerformance.TraceObject()
			Dim aclsWhereClause As New List(Of String)

			Try
				Dim aspParam As SqlParameter
				Dim adrRows() As clsDrSubOperation

				' Prepare where clause based on supplied parameters 
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

					If TypeOf aspParam.Value Is String Then
						' Single quotes are doubled, so a value such as O'Neil becomes 'O''Neil'
						' in the expression.
						aclsWhereClause.Add(aspParam.ParameterName.Substring(1) & " = '" & CType(aspParam.Value, String).Replace("'", "''") & "'")
					ElseIf TypeOf aspParam.Value Is Boolean Then
						' The Boolean is concatenated as True or False, which the expression
						' syntax accepts as literals.
						aclsWhereClause.Add(aspParam.ParameterName.Substring(1) & " = " & CBool(aspParam.Value))
					ElseIf TypeOf aspParam.Value Is Date Then
						' The invariant culture gives month/day/year with a 24-hour time inside #
						' marks, which is the form the expression parser reads regardless of the
						' machine's culture.
						aclsWhereClause.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, aspParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", aspParam.Value))
					ElseIf IsNumeric(aspParam.Value) Then
						' The invariant culture keeps '.' as the decimal separator. A weight of
						' 12.5 becomes "fldSubOperationWeight = 12.5" even where the local culture
						' writes "12,5".
						aclsWhereClause.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, aspParam.ParameterName.Substring(1) & " = {0}", aspParam.Value))
					ElseIf TypeOf aspParam.Value Is Guid Then
						aclsWhereClause.Add(aspParam.ParameterName.Substring(1) & " = '" & CType(aspParam.Value, Guid).ToString() & "'")
					Else
						' A DBNull value ends up here, so null-valued parameters cannot be used to
						' filter.
						Throw New ApplicationException("Cannot select by data type '" & aspParam.Value.GetType().ToString() & "' on field [" & aspParam.ParameterName.Substring(1) & "]")
					End If
				Next

				' With no parameters the filter is empty and Select returns every row, so the
				' first row of the table comes back.
				adrRows = dtTable.Select(String.Join(" AND ", aclsWhereClause.ToArray()))
				If adrRows Is Nothing OrElse adrRows.Length = 0 Then
					Return Nothing
				Else
					' When several rows match, only the first is returned and the rest are
					' ignored.
					Return adrRows(0)
				End If

			Catch exThread As Threading.ThreadAbortException
				Throw
			Catch ex As Exception
				_traceObject.Exception(ex)
				Throw New ApplicationException("clsDbSubOperation.LookupDataRowFromTable: Error filtering data in table ""SubOperation"": " & ex.Message, ex)
			End Try
		End Using
	End Function
	''' <summary>
	''' Filters rows from the passed table based on input parameters.
	''' </summary>
	Friend Shared Function LookupDataTableFromTable( _
			ByVal dtTable As clsDtSubOperation, _
			ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSubOperation
		' Builds the same kind of Select expression as LookupDataRowFromTable, but returns every
		' match in a new table and leaves dtTable unchanged.
		Using _traceObject As New modPerformance.TraceObject()
			Dim aclsWhereClause As New List(Of String)

			Try
				Dim aspParam As SqlParameter
				Dim adrRows() As clsDrSubOperation
				Dim adrAdd As clsDrSubOperation
				Dim dtNewTable As New clsDtSubOperation()

				' Prepare where clause based on supplied parameters 
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then _
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

					If TypeOf aspParam.Value Is String Then
						aclsWhereClause.Add(aspParam.ParameterName.Substring(1) & " = '" & CType(aspParam.Value, String).Replace("'", "''") & "'")
					ElseIf TypeOf aspParam.Value Is Boolean Then
						aclsWhereClause.Add(aspParam.ParameterName.Substring(1) & " = " & CBool(aspParam.Value))
					ElseIf TypeOf aspParam.Value Is Date Then
						aclsWhereClause.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, aspParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", aspParam.Value))
					ElseIf IsNumeric(aspParam.Value) Then
						aclsWhereClause.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, aspParam.ParameterName.Substring(1) & " = {0}", aspParam.Value))
					ElseIf TypeOf aspParam.Value Is Guid Then
						aclsWhereClause.Add(aspParam.ParameterName.Substring(1) & " = '" & CType(aspParam.Value, Guid).ToString() & "'")
					Else
						Throw New ApplicationException("Cannot select by data type '" & aspParam.Value.GetType().ToString() & "' on field [" & aspParam.ParameterName.Substring(1) & "]")
					End If
				Next

				adrRows = dtTable.Select(String.Join(" AND ", aclsWhereClause.ToArray()))
				If adrRows IsNot Nothing Then
					For Each adrAdd In adrRows
						' ImportRow copies the row's values and RowState into the new table. The
						' original row stays in dtTable.
						dtNewTable.ImportRow(adrAdd)
					Next
				End If
				' When nothing matches, the result is an empty table, never Nothing.
				Return dtNewTable

			Catch exThread As Threading.ThreadAbortException
				Throw
			Catch ex As Exception
				_traceObject.Exception(ex)
				Throw New ApplicationException("clsDbSubOperation.LookupDataTableFromTable: Error filtering data in table ""SubOperation"": " & ex.Message, ex)
			End Try
		End Using
	End Function


	''' <summary>
	''' Provides a shared method for consistently creating a SqlParameter object for 
	''' the field [fldSubOperationID], so that the parameter is created in exactly the same
	''' way each time.
	''' </summary>
	Friend Shared Function ParamfldSubOperationID( _
			ByVal lngfldSubOperationID As Long) As SqlParameter

		' BigInt matches the 64-bit Long, so every Long value fits.
		Return New SqlParameter() With { _
			.ParameterName = "@fldSubOperationID", _
			.SqlDbType = SqlDbType.BigInt, _
			.Value = lngfldSubOperationID}
	End Function


	''' <summary>
	''' Provides a shared method for consistently creating a SqlParameter object for 
	''' the field [fldSubOperationDate], so that the parameter is created in exactly the same
	''' way each time.
	''' </summary>
	Friend Shared Function ParamfldSubOperationDate( _
			ByVal dtfldSubOperationDate As Date) As SqlParameter

		' SqlDbType.DateTime cannot hold Date.MinValue, the value of an unset Date, so passing one
		' fails when the command runs. Times are stored to roughly a three-millisecond step.
		Return New SqlParameter() With { _
			.ParameterName = "@fldSubOperationDate", _
			.SqlDbType = SqlDbType.DateTime, _
			.Value = dtfldSubOperationDate}
	End Function


	''' <summary>
	''' Provides a shared method for consistently creating a SqlParameter object for 
	''' the field [fldSubOperationWeight], so that the parameter is created in exactly the same
	''' way each time.
	''' </summary>
	Friend Shared Function ParamfldSubOperationWeight( _
			ByVal decfldSubOperationWeight As Decimal) As SqlParameter

		' Money keeps four decimal places, so weights are sent at that scale.
		Return New SqlParameter() With { _
			.ParameterName = "@fldSubOperationWeight", _
			.SqlDbType = SqlDbType.Money, _
			.Value = decfldSubOperationWeight}
	End Function


	''' <summary>
	''' Provides a shared method for consistently creating a SqlParameter object for 
	''' the field [fldOperatorCode], so that the parameter is created in exactly the same
	''' way each time.
	''' </summary>
	Friend Shared Function ParamfldOperatorCode( _
			ByVal shtfldOperatorCode As Short) As SqlParameter

		' SmallInt covers exactly the Short range of -32768 to 32767.
		Return New SqlParameter() With { _
			.ParameterName = "@fldOperatorCode", _
			.SqlDbType = SqlDbType.SmallInt, _
			.Value = shtfldOperatorCode}
	End Function


	''' <summary>
	''' Provides a shared method for consistently creating a SqlParameter object for 
	''' the field [fldProductTypeID], so that the parameter is created in exactly the same
	''' way each time.
	''' </summary>
	Friend Shared Function ParamfldProductTypeID( _
			ByVal intfldProductTypeID As Integer) As SqlParameter

		Return New SqlParameter() With { _
			.ParameterName = "@fldProductTypeID", _
			.SqlDbType = SqlDbType.Int, _
			.Value = intfldProductTypeID}
	End Function


	''' <summary>
	''' Provides a shared method for consistently creating a SqlParameter object for 
	''' the field [fldSubOperationTransactionID], so that the parameter is created in exactly the same
	''' way each time.
	''' Input can be null.
	''' </summary>
	Friend Shared Function ParamfldSubOperationTransactionID( _
			ByVal lngfldSubOperationTransactionID As Long?) As SqlParameter

		Dim aspParamfldSubOperationTransactionID As New SqlParameter()

		aspParamfldSubOperationTransactionID.ParameterName = "@fldSubOperationTransactionID"
		aspParamfldSubOperationTransactionID.SqlDbType = SqlDbType.BigInt
		' Nothing becomes DBNull.Value because a parameter whose Value is Nothing is not sent at
		' all, and the query would then fail for the missing parameter.
		If lngfldSubOperationTransactionID Is Nothing Then
			aspParamfldSubOperationTransactionID.Value = DBNull.Value
		Else
			aspParamfldSubOperationTransactionID.Value = CType(lngfldSubOperationTransactionID, Long)
		End If

		Return aspParamfldSubOperationTransactionID
	End Function


	''' <summary>
	''' Provides a shared method for consistently creating a SqlParameter object for 
	''' the field [fldSubOperationKillNumber], so that the parameter is created in exactly the same
	''' way each time.
	''' Input can be null.
	''' </summary>
	Friend Shared Function ParamfldSubOperationKillNumber( _
			ByVal lngfldSubOperationKillNumber As Long?) As SqlParameter

		Dim aspParamfldSubOperationKillNumber As New SqlParameter()

		aspParamfldSubOperationKillNumber.ParameterName = "@fldSubOperationKillNumber"
		aspParamfldSubOperationKillNumber.SqlDbType = SqlDbType.BigInt
		If lngfldSubOperationKillNumber Is Nothing Then
			aspParamfldSubOperationKillNumber.Value = DBNull.Value
		Else
			aspParamfldSubOperationKillNumber.Value = CType(lngfldSubOperationKillNumber, Long)
		End If

		Return aspParamfldSubOperationKillNumber
	End Function


	''' <summary>
	''' Provides a shared method for consistently creating a SqlParameter object for 
	''' the field [fldSubOperationProductEAN], so that the parameter is created in exactly the same
	''' way each time.
	''' Input can be null.
	''' </summary>
	Friend Shared Function ParamfldSubOperationProductEAN( _
			ByVal lngfldSubOperationProductEAN As Long?) As SqlParameter

		Dim aspParamfldSubOperationProductEAN As New SqlParameter()

		aspParamfldSubOperationProductEAN.ParameterName = "@fldSubOperationProductEAN"
		aspParamfldSubOperationProductEAN.SqlDbType = SqlDbType.BigInt
		' The Nothing-to-DBNull rule from ParamfldSubOperationTransactionID applies here as well.
		If lngfldSubOperationProductEAN Is Nothing Then
			aspParamfldSubOperationProductEAN.Value = DBNull.Value
		Else
			aspParamfldSubOperationProductEAN.Value = CType(lngfldSubOperationProductEAN, Long)
		End If

		Return aspParamfldSubOperationProductEAN
	End Function


	''' <summary>
	''' Provides a shared method for consistently creating a SqlParameter object for 
	''' the field [fldSubOperationProcessed], so that the parameter is created in exactly the same
	''' way each time.
	''' Input can be null.
	''' </summary>
	Friend Shared Function ParamfldSubOperationProcessed( _
			ByVal blnfldSubOperationProcessed As Boolean?) As SqlParameter

		Dim aspParamfldSubOperationProcessed As New SqlParameter()

		aspParamfldSubOperationProcessed.ParameterName = "@fldSubOperationProcessed"
		' Bit sends True as 1 and False as 0.
		aspParamfldSubOperationProcessed.SqlDbType = SqlDbType.Bit
		If blnfldSubOperationProcessed Is Nothing Then
			aspParamfldSubOperationProcessed.Value = DBNull.Value
		Else
			aspParamfldSubOperationProcessed.Value = CType(blnfldSubOperationProcessed, Boolean)
		End If

		Return aspParamfldSubOperationProcessed
	End Function


	''' <summary>
	''' Provides a shared method for consistently creating a SqlParameter object for 
	''' the field [fldSubOperationCount], so that the parameter is created in exactly the same
	''' way each time.
	''' Input can be null.
	''' </summary>
	Friend Shared Function ParamfldSubOperationCount( _
			ByVal intfldSubOperationCount As Integer?) As SqlParameter

		Dim aspParamfldSubOperationCount As New SqlParameter()

		aspParamfldSubOperationCount.ParameterName = "@fldSubOperationCount"
		aspParamfldSubOperationCount.SqlDbType = SqlDbType.Int
		If intfldSubOperationCount Is Nothing Then
			aspParamfldSubOperationCount.Value = DBNull.Value
		Else
			aspParamfldSubOperationCount.Value = CType(intfldSubOperationCount, Integer)
		End If

		Return aspParamfldSubOperationCount
	End Function


	''' <summary>
	''' Provides a shared method for consistently creating a SqlParameter object for 
	''' the field [fldSubOperationExported], so that the parameter is created in exactly the same
	''' way each time.
	''' Input can be null.
	''' </summary>
	Friend Shared Function ParamfldSubOperationExported( _
			ByVal blnfldSubOperationExported As Boolean?) As SqlParameter

		Dim aspParamfldSubOperationExported As New SqlParameter()

		aspParamfldSubOperationExported.ParameterName = "@fldSubOperationExported"
		aspParamfldSubOperationExported.SqlDbType = SqlDbType.Bit
		If blnfldSubOperationExported Is Nothing Then
			aspParamfldSubOperationExported.Value = DBNull.Value
		Else
			aspParamfldSubOperationExported.Value = CType(blnfldSubOperationExported, Boolean)
		End If

		Return aspParamfldSubOperationExported
	End Function


	''' <summary>
	''' Provides a shared method for consistently creating a SqlParameter object for 
	''' the field [fldSubOperationProductCode], so that the parameter is created in exactly the same
	''' way each time.
	''' Input can be null. Accepts a zero-length string, but does not handle strings greater than 50 characters.
	''' </summary>
	Friend Shared Function ParamfldSubOperationProductCode( _
			ByVal strfldSubOperationProductCode As String) As SqlParameter

		Dim aspParamfldSubOperationProductCode As New SqlParameter()

		aspParamfldSubOperationProductCode.ParameterName = "@fldSubOperationProductCode"
		' VarChar sends the value as non-Unicode text, unlike the NVarChar machine name and notes.
		aspParamfldSubOperationProductCode.SqlDbType = SqlDbType.VarChar
		' Nothing becomes DBNull.Value, but an empty string is sent as an empty string, not as
		' NULL.
		If strfldSubOperationProductCode Is Nothing Then
			aspParamfldSubOperationProductCode.Value = DBNull.Value
		Else
			aspParamfldSubOperationProductCode.Value = CType(strfldSubOperationProductCode, String)
		End If

		Return aspParamfldSubOperationProductCode
	End Function


	''' <summary>
	''' Provides a shared method for consistently creating a SqlParameter object for 
	''' the field [fldSubOperationProductCode], so that the parameter is created in exactly the same
	''' way each time.
	''' Does not accept null input, but accepts a zero-length string, but does not handle strings greater than 50 characters.
	''' </summary>
	Friend Shared Function LikeParamfldSubOperationProductCode( _
			ByVal strfldSubOperationProductCode As String) As SqlParameter

		' Add wildcard percent characters around the string, and change existing
		' percent chars to the SQL-escaped version
		Return New SqlParameter() With { _
			.ParameterName = "@fldSubOperationProductCode", _
			.SqlDbType = SqlDbType.VarChar, _
			.Value = "%" & strfldSubOperationProductCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
	End Function


	''' <summary>
	''' Provides a shared method for consistently creating a SqlParameter object for 
	''' the field [SubOperationMachineName], so that the parameter is created in exactly the same
	''' way each time.
	''' Input can be null. Accepts a zero-length string, but does not handle strings greater than 64 characters.
	''' </summary>
	Friend Shared Function ParamSubOperationMachineName( _
			ByVal strSubOperationMachineName As String) As SqlParameter

		Dim aspParamSubOperationMachineName As New SqlParameter()

		aspParamSubOperationMachineName.ParameterName = "@SubOperationMachineName"
		' NVarChar keeps Unicode characters in machine names.
		aspParamSubOperationMachineName.SqlDbType = SqlDbType.NVarChar
		If strSubOperationMachineName Is Nothing Then
			aspParamSubOperationMachineName.Value = DBNull.Value
		Else
			aspParamSubOperationMachineName.Value = CType(strSubOperationMachineName, String)
		End If

		Return aspParamSubOperationMachineName
	End Function


	''' <summary>
	''' Provides a shared method for consistently creating a SqlParameter object for 
	''' the field [SubOperationMachineName], so that the parameter is created in exactly the same
	''' way each time.
	''' Does not accept null input, but accepts a zero-length string, but does not handle strings greater than 64 characters.
	''' </summary>
	Friend Shared Function LikeParamSubOperationMachineName( _
			ByVal strSubOperationMachineName As String) As SqlParameter

		' Add wildcard percent characters around the string, and change existing
		' percent chars to the SQL-escaped version
		Return New SqlParameter() With { _
			.ParameterName = "@SubOperationMachineName", _
			.SqlDbType = SqlDbType.NVarChar, _
			.Value = "%" & strSubOperationMachineName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
	End Function


	''' <summary>
	''' Provides a shared method for consistently creating a SqlParameter object for 
	''' the field [SubOperationNotes], so that the parameter is created in exactly the same
	''' way each time.
	''' Input can be null. Accepts a zero-length string, but does not handle strings greater than 1000 characters.
	''' </summary>
	Friend Shared Function ParamSubOperationNotes( _
			ByVal strSubOperationNotes As String) As SqlParameter

		Dim aspParamSubOperationNotes As New SqlParameter()

		aspParamSubOperationNotes.ParameterName = "@SubOperationNotes"
		aspParamSubOperationNotes.SqlDbType = SqlDbType.NVarChar
		' Nothing becomes DBNull.Value. An empty string is still sent as an empty value.
		If strSubOperationNotes Is Nothing Then
			aspParamSubOperationNotes.Value = DBNull.Value
		Else
			aspParamSubOperationNotes.Value = CType(strSubOperationNotes, String)
		End If

		Return aspParamSubOperationNotes
	End Function


End Class
#End Region
