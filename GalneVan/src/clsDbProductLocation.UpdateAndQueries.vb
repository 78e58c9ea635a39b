' Reads and writes rows of the ProductLocation table through SqlClient, always selecting the same
' three columns. The Update overloads change the description and active flag of the row matching
' fldProductLocationID, either on their own or inside a transaction the caller passes in. They
' take their values as explicit arguments, as a typed row, or as a list of SqlParameters whose
' names also give the columns. The GetDataRow and GetDataTable readers each open and close their
' own connection from g_strConnectionString, fill a clsDtProductLocation, and return either the
' first row or the whole table. Every method runs inside a modPerformance.TraceObject, reports any
' exception to it, and rethrows all but thread aborts wrapped in an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductLocation

#Region "Update Methods"
	''' <summary>
	''' Writes the description and active flag of the row whose fldProductLocationID matches, on a
	''' connection the caller has already opened and still owns; nothing here opens or closes it.
	''' The ID is only used in the WHERE clause, and because the affected-row count from
	''' ExecuteNonQuery is discarded, an ID that matches no row completes without error.
	''' </summary>
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
	ByVal lngfldProductLocationID As Int64, _
	ByVal strfldProductLocationDescription As String, _
	ByVal blnfldProductLocationActive As Boolean)

		' The trace object spans the whole call, so the Using disposes it on both the normal and
		' the exception path; every method here follows this same shape.
		Using tmrTimer As New modPerformance.TraceObject()
			Try

				Dim strSQL As String = "UPDATE [ProductLocation] SET " & _
				"[fldProductLocationDescription] = @fldProductLocationDescription, " & _
				"[fldProductLocationActive] = @fldProductLocationActive " & _
				"WHERE [fldProductLocationID] = @fldProductLocationID"

				Using scmCommand As New SqlCommand(strSQL, scConnection)
					' Sixty seconds replaces the SqlCommand default of 30 seconds.
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = lngfldProductLocationID
					' VarChar is declared with no size, so the provider sizes the parameter from
					' the string it is given.
					scmCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar).Value = strfldProductLocationDescription
					scmCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit).Value = blnfldProductLocationActive
					scmCommand.ExecuteNonQuery()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				' A thread abort is reported and rethrown unchanged by this separate handler;
				' without it the general handler below would wrap it in an ApplicationException.
				tmrTimer.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmrTimer.Exception(ex)
				' Any other failure, including a server error, is reported to the trace object and
				' replaced by an ApplicationException whose message names this method and table
				' and appends the original message; the original stays reachable as
				' InnerException.
				Throw New ApplicationException("clsDbProductLocation.Update: Error updating record in table ""ProductLocation"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Update record in database
	''' </summary>
	''' <param name="scConnection">Database connection</param>
	''' <param name="drRow">DataRow containing values to be updated</param>
	''' <remarks></remarks>
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrProductLocation)
		Using tmrTimer As New modPerformance.TraceObject()
			Try

				Dim strSQL As String = "UPDATE [ProductLocation] SET " & _
				"[fldProductLocationDescription] = @fldProductLocationDescription, " & _
				"[fldProductLocationActive] = @fldProductLocationActive " & _
				"WHERE [fldProductLocationID] = @fldProductLocationID"

				Using scmCommand As New SqlCommand(strSQL, scConnection)
					scmCommand.CommandTimeout = 60
					' Values are read from the row through the column-name constants, so the row
					' must carry the ProductLocation columns; a DBNull held in the row is sent to
					' the server as NULL.
					scmCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = drRow(FieldNamefldProductLocationID)
					scmCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductLocationDescription)
					scmCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductLocationActive)
					scmCommand.ExecuteNonQuery()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				tmrTimer.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmrTimer.Exception(ex)
				Throw New ApplicationException("clsDbProductLocation.Update: Error updating record in table ""ProductLocation"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Update record in database
	''' </summary>
	''' <param name="scConnection">Database connection</param>
	''' <param name="lngfldProductLocationID">Identity key</param>
	''' <remarks>Note that aspParams MUST be named after the database fields they represent with a leading "@" sign.</remarks>
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
						ByVal lngfldProductLocationID As Int64, _
						ByVal ParamArray aspParams() As SqlParameter)

		Using tmrTimer As New modPerformance.TraceObject()
			Try
				' Builds one SET assignment per parameter from its name:
				' "@fldProductLocationDescription" yields "[fldProductLocationDescription] =
				' @fldProductLocationDescription", so only the columns passed are changed and the
				' rest keep their values.
				Dim strFields As New List(Of String)
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						' This check runs before any SQL is sent; the exception is caught by the
						' general handler below, so the caller receives it inside the "Error
						' updating record" ApplicationException.
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					Else
						strFields.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				' With both columns passed the text becomes "UPDATE [ProductLocation] SET
				' [fldProductLocationDescription] = @fldProductLocationDescription,
				' [fldProductLocationActive] = @fldProductLocationActive WHERE
				' [fldProductLocationID] = @fldProductLocationID"; with no parameters the SET list
				' is empty and the server rejects the statement.
				Dim strSQL As String = "UPDATE [ProductLocation] SET " & String.Join(", ", strFields.ToArray) & " WHERE [fldProductLocationID] = @fldProductLocationID"
				Using scmCommand As New SqlCommand(strSQL, scConnection)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = lngfldProductLocationID
					' The caller's parameter objects are attached as they are, with their own
					' types and values; a SqlParameter already held by another command's
					' collection cannot be added again, so pass new ones on each call.
					scmCommand.Parameters.AddRange(aspParams)
					scmCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tmrTimer.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmrTimer.Exception(ex)
				Throw New ApplicationException("clsDbProductLocation.Update: Error updating record in table ""ProductLocation"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Update record in database within a SQL transaction 
	''' </summary>
	''' <param name="scConnection">Database connection</param>
	''' <param name="stTransaction">SQL transaction</param>
	''' <param name="lngfldProductLocationID">Value for [clsDbProductLocation.FieldNamefldProductLocationID] for the record to be updated.</param>
	''' <param name="strfldProductLocationDescription">Value for [clsDbProductLocation.FieldNamefldProductLocationDescription].</param>
	''' <param name="blnfldProductLocationActive">Value for [clsDbProductLocation.FieldNamefldProductLocationActive].</param>
	''' <remarks></remarks>
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
							 ByVal lngfldProductLocationID As Int64, _
							 ByVal strfldProductLocationDescription As String, _
							 ByVal blnfldProductLocationActive As Boolean)

		Using tmrTimer As New modPerformance.TraceObject()
			Try

				Dim strSQL As String = "UPDATE [ProductLocation] SET " & _
				"[fldProductLocationDescription] = @fldProductLocationDescription, " & _
				"[fldProductLocationActive] = @fldProductLocationActive " & _
				"WHERE [fldProductLocationID] = @fldProductLocationID"

				' Passing the transaction enlists the command in it; SqlClient will not run a
				' command without it on a connection that has a pending local transaction. Commit
				' or rollback stays with the caller, so this update is undone if the caller rolls
				' back.
				Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = lngfldProductLocationID
					scmCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar).Value = strfldProductLocationDescription
					scmCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit).Value = blnfldProductLocationActive
					scmCommand.ExecuteNonQuery()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				tmrTimer.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmrTimer.Exception(ex)
				Throw New ApplicationException("clsDbProductLocation.Update: Error updating record in table ""ProductLocation"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Update record in database within a SQL transaction 
	''' </summary>
	''' <param name="scConnection">Database connection</param>
	''' <param name="stTransaction">SQL transaction</param>
	''' <param name="drRow">DataRow containing values to be updated</param>
	''' <remarks></remarks>
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrProductLocation)
		Using tmrTimer As New modPerformance.TraceObject()
			Try

				Dim strSQL As String = "UPDATE [ProductLocation] SET " & _
				"[fldProductLocationDescription] = @fldProductLocationDescription, " & _
				"[fldProductLocationActive] = @fldProductLocationActive " & _
				"WHERE [fldProductLocationID] = @fldProductLocationID"

				' Same row-based update as above, but enlisted in the caller's transaction.
				Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = drRow(FieldNamefldProductLocationID)
					scmCommand.Parameters.Add("@fldProductLocationDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductLocationDescription)
					scmCommand.Parameters.Add("@fldProductLocationActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductLocationActive)
					scmCommand.ExecuteNonQuery()
				End Using

			Catch exThreadAbort As System.Threading.ThreadAbortException
				tmrTimer.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmrTimer.Exception(ex)
				Throw New ApplicationException("clsDbProductLocation.Update: Error updating record in table ""ProductLocation"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Transactional form of the parameter-list update: the SET clause is built from the parameter
	''' names exactly as in the non-transactional version, and the command joins stTransaction.
	''' </summary>
	Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
						ByVal lngfldProductLocationID As Int64, _
						ByVal ParamArray aspParams() As SqlParameter)

		Using tmrTimer As New modPerformance.TraceObject()
			Try
				Dim strFields As New List(Of String)
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					Else
						' TrimStart removes only leading '@' characters, so
						' "@fldProductLocationActive" becomes the column name
						' "fldProductLocationActive".
						strFields.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				Dim strSQL As String = "UPDATE [ProductLocation] SET " & String.Join(", ", strFields.ToArray) & " WHERE [fldProductLocationID] = @fldProductLocationID"
				Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scmCommand.CommandTimeout = 60
					scmCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = lngfldProductLocationID
					scmCommand.Parameters.AddRange(aspParams)
					scmCommand.ExecuteNonQuery()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tmrTimer.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmrTimer.Exception(ex)
				Throw New ApplicationException("clsDbProductLocation.Update: Error updating record in table ""ProductLocation"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

#End Region

#Region "GetDataRow Methods"
	''' <summary>
	''' Get first row of Product Location table
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Friend Shared Function GetDataRow() As clsDrProductLocation
		Using tmrTimer As New modPerformance.TraceObject
			Dim drRow As clsDrProductLocation = Nothing
			Try
				' No WHERE and no ORDER BY, so the row returned is whichever one the server sends
				' first, and that order is not fixed.
				Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
				' Unlike the Update methods, each read method opens and closes its own connection,
				' so it cannot see uncommitted changes made in a caller's transaction on another
				' connection.
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scmCommand.CommandTimeout = 60
						Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
							Using dt As New clsDtProductLocation
								' Fill loads every row of the result into the typed table, and
								' only the first is kept.
								sdaAdapter.Fill(dt)
								' An empty result leaves drRow as Nothing, which the caller must
								' check for.
								If dt.Rows.Count > 0 Then drRow = dt.Rows(0)
							End Using
						End Using
					End Using
					' Closes on the success path; if Fill throws, the Using block still disposes
					' the connection.
					scConnection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tmrTimer.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmrTimer.Exception(ex)
				Throw New ApplicationException("clsDbProductLocation.GetDataRow: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
			End Try
			Return drRow
		End Using
	End Function

	''' <summary>
	''' Get first row of Product Location table
	''' </summary>
	''' <returns></returns>
	''' <remarks>Note that aspParams MUST be named after the database fields they represent with a leading "@" sign.</remarks>
	Friend Shared Function GetDataRow(ParamArray aspParams() As SqlParameter) As clsDrProductLocation
		Using tmrTimer As New modPerformance.TraceObject
			Dim drRow As clsDrProductLocation = Nothing
			Try
				Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
				Dim strWhere As New List(Of String)
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					Else
						' Trim strips '@' from both ends of the name, giving the bracketed column
						' that the parameter is compared with.
						strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If strWhere.Count > 0 Then
					' Conditions are joined with AND, so passing @fldProductLocationActive = True
					' and @fldProductLocationDescription = "Bay 1" returns only a row matching
					' both; with no parameters the whole table is read, as in the parameterless
					' overload.
					strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
				End If
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scmCommand.CommandTimeout = 60
						' The parameters are bound under the same names used in the WHERE text, so
						' each name serves both as column name and placeholder.
						scmCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
							Using dt As New clsDtProductLocation
								sdaAdapter.Fill(dt)
								If dt.Rows.Count > 0 Then drRow = dt.Rows(0)
							End Using
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tmrTimer.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmrTimer.Exception(ex)
				Throw New ApplicationException("clsDbProductLocation.GetDataRow: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
			End Try
			Return drRow
		End Using
	End Function

	''' <summary>
	''' Get first row of Product Location table
	''' </summary>
	''' <returns></returns>
	''' <remarks>Note that aspParams MUST be named after the database fields they represent with a leading "@" sign.</remarks>
	Friend Shared Function GetDataRowLike(ParamArray aspParams() As SqlParameter) As clsDrProductLocation
		Using tmrTimer As New modPerformance.TraceObject
			Dim drRow As clsDrProductLocation = Nothing
			Try
				Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
				Dim strWhere As New List(Of String)
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					Else
						If TypeOf spParam.Value Is String Then 'can try to do LIKE on strings
							' Only string values get LIKE, so the caller supplies any wildcards:
							' "Bay%" matches "Bay 1" and "Bay 12". Because the test looks at
							' Value, not SqlDbType, a VarChar parameter holding DBNull falls to
							' the equality branch.
							strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
						Else
							strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
						End If
					End If
				Next
				If strWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
				End If
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scmCommand.CommandTimeout = 60
						scmCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
							Using dt As New clsDtProductLocation
								sdaAdapter.Fill(dt)
								' Several matches still yield only the first row, in no fixed
								' order.
								If dt.Rows.Count > 0 Then drRow = dt.Rows(0)
							End Using
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tmrTimer.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmrTimer.Exception(ex)
				Throw New ApplicationException("clsDbProductLocation.GetDataRow: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
			End Try
			Return drRow
		End Using
	End Function


	''' <summary>
	''' Reads the row with the given fldProductLocationID and returns Nothing when no row has it.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal lngfldProductLocationID As Int64) As clsDrProductLocation
		Using tmrTimer As New modPerformance.TraceObject
			Dim drRow As clsDrProductLocation = Nothing
			Try
				Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] WHERE [fldProductLocationID] = @fldProductLocationID"
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scmCommand.CommandTimeout = 60
						' AddWithValue infers the SQL type from the Int64 argument, giving BigInt,
						' the same type the Update methods declare explicitly.
						scmCommand.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)
						Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
							Using dt As New clsDtProductLocation
								sdaAdapter.Fill(dt)
								If dt.Rows.Count > 0 Then drRow = dt.Rows(0)
							End Using
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tmrTimer.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmrTimer.Exception(ex)
				Throw New ApplicationException("clsDbProductLocation.GetDataRow: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
			End Try
			Return drRow
		End Using
	End Function
#End Region

#Region "GetDataTable Methods"
	''' <summary>
	''' Get ProductLocation DataTable
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Friend Shared Function GetDataTable() As clsDtProductLocation
		Using tmrTimer As New modPerformance.TraceObject
			Dim dt As clsDtProductLocation
			Try
				Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scmCommand.CommandTimeout = 60
						Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
							' The table is created only once the connection is open and the
							' command built, and it is not disposed here because it is handed to
							' the caller.
							dt = New clsDtProductLocation
							sdaAdapter.Fill(dt)
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tmrTimer.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmrTimer.Exception(ex)
				Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
			End Try
			' Reached only when the Try completed, so dt is the table that Fill loaded.
			Return dt
		End Using
	End Function

''' <summary>
''' Reads every row in the order given by strOrderBy.
''' </summary>
Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtProductLocation
		Using tmrTimer As New modPerformance.TraceObject
			Dim dt As clsDtProductLocation
			Try
				' strOrderBy is inserted into the SQL verbatim and must be a valid ORDER BY list,
				' for example "[fldProductLocationDescription] ASC".
				Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scmCommand.CommandTimeout = 60
						Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
							dt = New clsDtProductLocation
							sdaAdapter.Fill(dt)
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tmrTimer.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmrTimer.Exception(ex)
				Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
			End Try
			Return dt
		End Using
	End Function

	''' <summary>
	''' Get Product Location DataTable
	''' </summary>
	''' <returns></returns>
	''' <remarks>Note that aspParams MUST be named after the database fields they represent with a leading "@" sign.</remarks>
	Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtProductLocation
		Using tmrTimer As New modPerformance.TraceObject
			Dim dt As clsDtProductLocation
			Try
				Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
				Dim strWhere As New List(Of String)
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					Else
						' Same equality filter as the parameter-list GetDataRow, but every
						' matching row is returned rather than the first.
						strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If strWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
				End If
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scmCommand.CommandTimeout = 60
						' Binding happens after the WHERE text is complete, and the names in the
						' text must match these parameters one for one.
						scmCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
							dt = New clsDtProductLocation
							sdaAdapter.Fill(dt)
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tmrTimer.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmrTimer.Exception(ex)
				Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
			End Try
			Return dt
		End Using
	End Function

	''' <summary>
	''' Get Product Location DataTable
	''' </summary>
	''' <returns></returns>
	''' <remarks>Note that aspParams MUST be named after the database fields they represent with a leading "@" sign.</remarks>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtProductLocation
		Using tmrTimer As New modPerformance.TraceObject
			Dim dt As clsDtProductLocation
			Try
				Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
				Dim strWhere As New List(Of String)
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					Else
						strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If strWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
				End If
				' ORDER BY is appended after the WHERE clause, as SQL requires:
				' "[fldProductLocationDescription]" with an @fldProductLocationActive parameter
				' gives "... WHERE [fldProductLocationActive] = @fldProductLocationActive ORDER BY
				' [fldProductLocationDescription]". An empty strOrderBy falls back to (SELECT
				' NULL) as in the single-argument overload.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scmCommand.CommandTimeout = 60
						scmCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlClient.SqlDataAdapter(scmCommand)
							dt = New clsDtProductLocation
							' The returned table holds only the rows that pass the filter, in the
							' requested order.
							sdaAdapter.Fill(dt)
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch exThreadAbort As System.Threading.ThreadAbortException
				tmrTimer.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmrTimer.Exception(ex)
				Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
			End Try
			Return dt
		End Using
	End Function

#End Region

End Class
