' Deletes rows from the PosTillCountDenominations database table, filters an in-memory
' clsDtPosTillCountDenominations, and builds the SqlParameter objects that both of those consume.
' Each Param factory names its parameter '@' plus a column name. The generic Delete and the two
' lookups strip the '@' to get the column back, so a parameter's name is also the column it
' filters. Errors are logged through a modPerformance.TraceObject and rethrown inside an
' ApplicationException that names the table, while thread aborts are rethrown unwrapped.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbPosTillCountDenominations
#Region "Delete"

	''' <summary>
	''' Deletes every row whose DenominationID matches, using the caller's connection and
	''' transaction. A key that matches nothing deletes no rows and raises no error.
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
	                         ByVal stTransaction As SqlTransaction, _
	                         ByVal intDenominationID As Integer)

		Using tTrace As New modPerformance.TraceObject
			Try

				Dim strSQL As String

				strSQL = "DELETE FROM [PosTillCountDenominations] WHERE [DenominationID] = @DenominationID"

				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

					' The timeout is in seconds, so a statement blocked for more than a minute
					' fails and reaches the caller as the wrapped ApplicationException.
					scCommand.CommandTimeout = 60

					scCommand.Parameters.AddWithValue("@DenominationID", intDenominationID)

					scCommand.ExecuteNonQuery()
				End Using

			Catch exThread As Threading.ThreadAbortException

				' Thread aborts are rethrown as they are, so callers still see a
				' ThreadAbortException rather than a wrapped one.
				tTrace.Exception(exThread)
				Throw

			Catch ex As Exception

				tTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.Delete: Error deleting data from table ""PosTillCountDenominations"": " + ex.Message, ex)
			End Try
		End Using
	End Sub


	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
							ByVal stTransaction As SqlTransaction, _
							ByVal ParamArray aspParams() As SqlParameter)

		Using tTrace As New modPerformance.TraceObject
			Try

				Dim slFieldNames As New List(Of String)
				Dim strSQL As String

				strSQL = "DELETE FROM [PosTillCountDenominations]"

				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					End If

					' Trim('@'c) recovers the column name, so every parameter name must be an
					' existing column of the table or SQL Server rejects the statement.
					slFieldNames.Add("[" + pParam.ParameterName.Trim("@"c) + "] = " + pParam.ParameterName)
				Next

				If slFieldNames.Count > 0 Then
					strSQL = strSQL + " WHERE " + Join(slFieldNames.ToArray(), " AND ")
				End If
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

					scCommand.CommandTimeout = 60

					scCommand.Parameters.AddRange(aspParams)

					scCommand.ExecuteNonQuery()
				End Using

			Catch exThread As Threading.ThreadAbortException

				tTrace.Exception(exThread)
				Throw

			Catch ex As Exception

				tTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.Delete: Error deleting data from table ""PosTillCountDenominations"": " + ex.Message, ex)
			End Try
		End Using
	End Sub

#End Region

#Region "Select"
	''' <summary>
	''' Searches a table already loaded in memory, not the database, and returns its first matching
	''' row, or Nothing when none match. Values are written as literals into a DataTable.Select
	''' expression and joined with AND. With no parameters the filter is empty and the table's first
	''' row is returned.
	''' </summary>
	Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPosTillCountDenominations, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosTillCountDenominations
		Using tTrace As New modPerformance.TraceObject

			Dim slFilters As New List(Of String)
			Try

				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					End If

					' String is tested before IsNumeric because IsNumeric accepts numeric-looking
					' strings such as "42", which would otherwise be written unquoted. Single
					' quotes are doubled, so O'Neil becomes 'O''Neil'.
					If TypeOf (pParam.Value) Is String Then
						slFilters.Add(pParam.ParameterName.Substring(1) + " = '" + CStr(pParam.Value).Replace("'", "''") + "'")
					ElseIf TypeOf (pParam.Value) Is Boolean Then
						slFilters.Add(pParam.ParameterName.Substring(1) + " = " + CStr(CBool(pParam.Value)))
					ElseIf TypeOf (pParam.Value) Is Date Then
						' Invariant formatting here and for numbers keeps the filter text
						' independent of the current culture, e.g. 0.05 stays 0.05 rather than
						' 0,05.
						slFilters.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, pParam.ParameterName.Substring(1) + " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", pParam.Value))
					ElseIf IsNumeric(pParam.Value) Then
						slFilters.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, pParam.ParameterName.Substring(1) + " = {0}", pParam.Value))
					ElseIf TypeOf (pParam.Value) Is Guid Then
						slFilters.Add(pParam.ParameterName.Substring(1) + " = '" + pParam.Value.ToString() + "'")
					Else
						Throw New ApplicationException("Cannot select by data type '" + pParam.Value.GetType().ToString() + "' on field [" + pParam.ParameterName.Substring(1) + "]")
					End If
				Next

				' No sort order is passed, so when several rows match, the row returned first is
				' not chosen by any column.
				Dim drRows() As clsDrPosTillCountDenominations = DirectCast(dtTable.Select(String.Join(" AND ", slFilters.ToArray())), clsDrPosTillCountDenominations())

				If drRows Is Nothing OrElse drRows.Length = 0 Then
					Return Nothing
				End If

				Return drRows(0)

			Catch exThread As Threading.ThreadAbortException

				Throw

			Catch ex As Exception

				tTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.LookupDataRowFromTable: Error filtering data in table ""PosTillCountDenominations"": " + ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Uses the same filter rules as LookupDataRowFromTable but copies every match into a new typed
	''' table. An empty parameter list copies all rows, and no match gives an empty table rather
	''' than Nothing.
	''' </summary>
	Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPosTillCountDenominations, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTillCountDenominations
		Using tTrace As New modPerformance.TraceObject

			Dim slFilters As New List(Of String)
			Dim dtResult As clsDtPosTillCountDenominations
			Try
				dtResult = New clsDtPosTillCountDenominations

				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					End If

					If TypeOf (pParam.Value) Is String Then
						slFilters.Add(pParam.ParameterName.Substring(1) + " = '" + CStr(pParam.Value).Replace("'", "''") + "'")
					ElseIf TypeOf (pParam.Value) Is Boolean Then
						slFilters.Add(pParam.ParameterName.Substring(1) + " = " + CStr(CBool(pParam.Value)))
					ElseIf TypeOf (pParam.Value) Is Date Then
						slFilters.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, pParam.ParameterName.Substring(1) + " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", pParam.Value))
					ElseIf IsNumeric(pParam.Value) Then
						slFilters.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, pParam.ParameterName.Substring(1) + " = {0}", pParam.Value))
					ElseIf TypeOf (pParam.Value) Is Guid Then
						slFilters.Add(pParam.ParameterName.Substring(1) + " = '" + pParam.Value.ToString() + "'")
					Else
						Throw New ApplicationException("Cannot select by data type '" + pParam.Value.GetType().ToString() + "' on field [" + pParam.ParameterName.Substring(1) + "]")
					End If
				Next

				Dim drRows() As clsDrPosTillCountDenominations = DirectCast(dtTable.Select(String.Join(" AND ", slFilters.ToArray())), clsDrPosTillCountDenominations())

				If Not drRows Is Nothing Then
					For Each drRow As clsDrPosTillCountDenominations In drRows
						' ImportRow copies values and row state, so the source table is left
						' unchanged.
						dtResult.ImportRow(drRow)
					Next
				End If

			Catch exThread As Threading.ThreadAbortException

				Throw

			Catch ex As Exception

				tTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosTillCountDenominations.LookupDataTableFromTable: Error filtering data in table ""PosTillCountDenominations"": " + ex.Message, ex)
			End Try

			Return dtResult
		End Using
	End Function

#End Region

#Region "Parmeters"

	''' <summary>
	''' Each factory sets both the SQL type and the name '@' plus the column name, which the generic
	''' Delete and the lookups use to rebuild the column reference.
	''' </summary>
	Friend Shared Function ParamDenominationID(ByVal intDenominationID As Integer) As SqlParameter

		Return New SqlParameter("@DenominationID", SqlDbType.Int) With {.Value = intDenominationID}

	End Function

	Friend Shared Function ParamName(ByVal strName As String) As SqlParameter

		Return New SqlParameter("@Name", SqlDbType.NVarChar) With {.Value = strName}

	End Function

	Friend Shared Function LikeParamName(ByVal strName As String) As SqlParameter

		' Wraps the text in % wildcards and escapes LIKE metacharacters as bracket classes so they
		' match literally, e.g. "5%_off" becomes "%5[%][_]off%". '[' is replaced first so that the
		' brackets added by the later replacements are not escaped again.
		Return New SqlParameter("@Name", SqlDbType.NVarChar) With {.Value = "%" + strName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") + "%"}

	End Function

	Friend Shared Function ParamValue(ByVal decValue As Decimal) As SqlParameter

		Return New SqlParameter("@Value", SqlDbType.Decimal) With {.Value = decValue}

	End Function

	Friend Shared Function ParamSortIndex(ByVal intSortIndex As Integer) As SqlParameter

		Return New SqlParameter("@SortIndex", SqlDbType.Int) With {.Value = intSortIndex}

	End Function
#End Region

End Class
