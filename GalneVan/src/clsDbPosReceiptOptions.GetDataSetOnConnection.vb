Option Strict On
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosReceiptOptions

#Region "Retrieve Records"
	''' <summary>
	''' Retrieves data from the database and returns it as a data set.
	''' </summary>
	''' <param name="strOrderBy">Sort Order for the data set.</param>
	''' <returns>clsDsPosReceiptOptions</returns>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
			ByVal scConnection As SqlConnection, _
			ByVal ParamArray aspParams() As SqlParameter) As clsDsPosReceiptOptions
		' The trace object is disposed on every exit from the method, including the rethrows
		' below.
		Using oTrace As New modPerformance.TraceObject ' Remove this line if you do not want execution time traced.

			Try
				Dim strSQL As String
				Dim oDsPosReceiptOptions As clsDsPosReceiptOptions

				' Query to select records.
				Dim lstWhere As New List(Of String)
				strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
					" FROM [PosReceiptOptions]"
				For Each spParam As SqlParameter In aspParams
					' This is checked first because the same name also serves as the placeholder.
					' Without the '@', "ReceiptName" would compare the column with itself and
					' match every row whose value is not NULL.
					If Not spParam.ParameterName.StartsWith("@") Then _
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' The parameter name minus its '@' is used as the column name, so each name
					' must be '@' plus a column of PosReceiptOptions. For example, "@ReceiptName"
					' gives "[ReceiptName] = @ReceiptName".
					lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next
				' With no parameters there is no WHERE clause, and every row of the table is
				' returned.
				If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				' The sort order is joined into the SQL text rather than passed as a parameter,
				' which is why it goes through CheckedOrderBy5 first. An invalid one throws before
				' any command runs and is wrapped by the handler below.
				strSQL &= " ORDER BY " & CheckedOrderBy5(strOrderBy)

				' Fill a data set.
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					' The caller's own SqlParameter objects are added, not copies, so they stay
					' tied to this command's collection and cannot be added to another command
					' afterwards.
					cmdSelect.Parameters.AddRange(aspParams)
					Using daSelect As New SqlDataAdapter(cmdSelect)
						' A new data set is created on every call, so callers never share one
						' result.
						oDsPosReceiptOptions = New clsDsPosReceiptOptions()
						' Fill opens the connection if it is closed and closes it again
						' afterwards, while an open connection is left open. The rows go into the
						' data set's "PosReceiptOptions" table.
						daSelect.Fill(oDsPosReceiptOptions, "PosReceiptOptions")
					End Using
				End Using

				' Return the data set.
				Return oDsPosReceiptOptions

			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex) ' Remove this line if you do not want to log Thread Abort Exceptions.
				' This is caught ahead of the general handler so a thread abort is logged and
				' rethrown as itself instead of being wrapped in an ApplicationException.
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				' The original exception is kept as the inner exception, and its message is copied
				' into the new one so callers that show only Message still see the cause.
				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

		End Using
	End Function

	''' <summary>
	''' Retrieves data from the database and returns it as a data set.
	''' </summary>
	''' <returns>clsDsPosReceiptOptions</returns>
	Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, _
			ByVal ParamArray aspParams() As SqlParameter) As clsDsPosReceiptOptions
		Using oTrace As New modPerformance.TraceObject ' Remove this line if you do not want execution time traced.

			Try
				Dim strSQL As String
				Dim oDsPosReceiptOptions As clsDsPosReceiptOptions

				' Query to select records.
				Dim lstWhere As New List(Of String)
				strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
					" FROM [PosReceiptOptions]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then _
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' String values become LIKE patterns and all other values use plain equality.
					' A "@ReceiptOptionName" of "Head%" matches every option name starting with
					' "Head". A string with no %, _ or [ acts as an exact match, and an Integer
					' for "@ReceiptOptionSortOrder" uses "=".
					If TypeOf (spParam.Value) Is String Then
						lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next
				' There is no ORDER BY here, so the row order in the result is whatever the server
				' returns.
				If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				' Fill a data set.
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)
					Using daSelect As New SqlDataAdapter(cmdSelect)
						oDsPosReceiptOptions = New clsDsPosReceiptOptions()
						daSelect.Fill(oDsPosReceiptOptions, "PosReceiptOptions")
					End Using
				End Using

				' Return the data set.
				Return oDsPosReceiptOptions

			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex) ' Remove this line if you do not want to log Thread Abort Exceptions.
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

		End Using
	End Function

	''' <summary>
	''' Retrieves data from the database and returns it as a data set.
	''' </summary>
	''' <param name="strOrderBy">Sort Order for the data set.</param>
	''' <returns>clsDsPosReceiptOptions</returns>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
			ByVal scConnection As SqlConnection, _
			ByVal ParamArray aspParams() As SqlParameter) As clsDsPosReceiptOptions
		Using oTrace As New modPerformance.TraceObject ' Remove this line if you do not want execution time traced.

			Try
				Dim strSQL As String
				Dim oDsPosReceiptOptions As clsDsPosReceiptOptions

				' Query to select records.
				Dim lstWhere As New List(Of String)
				strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
					" FROM [PosReceiptOptions]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then _
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf (spParam.Value) Is String Then
						lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next
				If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
				strSQL &= " ORDER BY " & CheckedOrderBy5(strOrderBy)

				' Fill a data set.
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)
					Using daSelect As New SqlDataAdapter(cmdSelect)
						oDsPosReceiptOptions = New clsDsPosReceiptOptions()
						daSelect.Fill(oDsPosReceiptOptions, "PosReceiptOptions")
					End Using
				End Using

				' Return the data set.
				Return oDsPosReceiptOptions

			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex) ' Remove this line if you do not want to log Thread Abort Exceptions.
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

		End Using
	End Function

	''' <summary>
	''' Retrieves data from the database and returns it as a data set.
	''' </summary>
	''' <returns>clsDsPosReceiptOptions</returns>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
			ByVal strReceiptName As String, _
			ByVal strReceiptOptionName As String) As clsDsPosReceiptOptions
		' Both key columns must match. The data set holds the matching rows, or none.
		Using oTrace As New modPerformance.TraceObject ' Remove this line if you do not want execution time traced.

			Try
				Dim strSQL As String
				Dim oDsPosReceiptOptions As clsDsPosReceiptOptions

				' Query to select records.
				strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
					" FROM [PosReceiptOptions]" & _
					" WHERE [ReceiptName] = @ReceiptName" & _
					" AND [ReceiptOptionName] = @ReceiptOptionName"

				' Fill a data set.
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					' AddWithValue types these as NVarChar from the String values. A Nothing name
					' leaves the parameter without a value, so the server reports it as not
					' supplied and the call fails through the general handler.
					cmdSelect.Parameters.AddWithValue("@ReceiptName", strReceiptName)
					cmdSelect.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)
					Using daSelect As New SqlDataAdapter(cmdSelect)
						oDsPosReceiptOptions = New clsDsPosReceiptOptions()
						daSelect.Fill(oDsPosReceiptOptions, "PosReceiptOptions")
					End Using
				End Using

				' Return the data set.
				Return oDsPosReceiptOptions

			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex) ' Remove this line if you do not want to log Thread Abort Exceptions.
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

		End Using
	End Function

	''' <summary>
	''' Retrieves data from the database and returns it as a data set.
	''' </summary>
	''' <returns>clsDsPosReceiptOptions</returns>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
			ByVal scConnection As SqlConnection, _
			ByVal strReceiptName As String, _
			ByVal strReceiptOptionName As String) As clsDsPosReceiptOptions
		Using oTrace As New modPerformance.TraceObject ' Remove this line if you do not want execution time traced.

			Try
				Dim strSQL As String
				Dim oDsPosReceiptOptions As clsDsPosReceiptOptions

				' Query to select records.
				strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
					" FROM [PosReceiptOptions]" & _
					" WHERE [ReceiptName] = @ReceiptName" & _
					" AND [ReceiptOptionName] = @ReceiptOptionName" & _
					" ORDER BY " & CheckedOrderBy5(strOrderBy)

				' Fill a data set.
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddWithValue("@ReceiptName", strReceiptName)
					cmdSelect.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)
					Using daSelect As New SqlDataAdapter(cmdSelect)
						oDsPosReceiptOptions = New clsDsPosReceiptOptions()
						daSelect.Fill(oDsPosReceiptOptions, "PosReceiptOptions")
					End Using
				End Using

				' Return the data set.
				Return oDsPosReceiptOptions

			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex) ' Remove this line if you do not want to log Thread Abort Exceptions.
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

		End Using
	End Function

	''' <summary>
	''' Retrieve a record from the database and return it as a dataset.
	''' </summary>
	''' <returns>clsDsPosReceiptOptions</returns>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
			ByVal strReceiptName As String, _
			ByVal strReceiptOptionName As String) As clsDsPosReceiptOptions
		Using oTrace As New modPerformance.TraceObject ' Remove this line if you do not want execution time traced.

			Try
				Dim strSQL As String
				Dim dsPosReceiptOptions As clsDsPosReceiptOptions

				' Query to select a record.
				strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
					" FROM [PosReceiptOptions]" & _
					" WHERE [ReceiptName] = @ReceiptName" & _
					" AND [ReceiptOptionName] = @ReceiptOptionName"

				' Fill a data set.
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddWithValue("@ReceiptName", strReceiptName)
					cmdSelect.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)
					Using daSelect As New SqlDataAdapter(cmdSelect)
						dsPosReceiptOptions = New clsDsPosReceiptOptions()
						daSelect.Fill(dsPosReceiptOptions, "PosReceiptOptions")
					End Using
				End Using

				' Return the data set.
				Return dsPosReceiptOptions

			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex) ' Remove this line if you do not want to log Thread Abort Exceptions.
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosReceiptOptions.GetRecord: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

		End Using
	End Function

	''' <summary>
	''' Retrieve a list of records matching a criteria.
	''' </summary>
	''' <returns>Matching records as clsDsPosReceiptOptions.</returns>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
			ByVal ParamArray aspParams() As SqlParameter) As clsDsPosReceiptOptions
		Using oTrace As New modPerformance.TraceObject ' Remove this line if you do not want execution time traced.

			Try
				Dim strSQL As String
				Dim dsPosReceiptOptions As clsDsPosReceiptOptions

				' Query to select a record.
				Dim lstWhere As New List(Of String)
				strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
					" FROM [PosReceiptOptions]"
				' The same rules as GetDataSetSort apply, without the ORDER BY: each name must be
				' '@' plus a column, and no parameters returns every row.
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then _
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next
				If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				' Fill a data set.
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)
					Using daSelect As New SqlDataAdapter(cmdSelect)
						dsPosReceiptOptions = New clsDsPosReceiptOptions()
						daSelect.Fill(dsPosReceiptOptions, "PosReceiptOptions")
					End Using
				End Using

				' Return the data set.
				Return dsPosReceiptOptions

			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex) ' Remove this line if you do not want to log Thread Abort Exceptions.
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosReceiptOptions.GetRecord: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

		End Using
	End Function

	''' <summary>
	''' Retrieve a list of records matching a criteria.
	''' </summary>
	''' <returns>Matching records as clsDsPosReceiptOptions.</returns>
	Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, _
			ByVal ParamArray aspParams() As SqlParameter) As clsDsPosReceiptOptions
		Using oTrace As New modPerformance.TraceObject ' Remove this line if you do not want execution time traced.

			Try
				Dim strSQL As String
				Dim dsPosReceiptOptions As clsDsPosReceiptOptions

				' Query to select a record.
				Dim lstWhere As New List(Of String)
				strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
					" FROM [PosReceiptOptions]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then _
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf (spParam.Value) Is String Then
						lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next
				If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				' Fill a data set.
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)
					Using daSelect As New SqlDataAdapter(cmdSelect)
						dsPosReceiptOptions = New clsDsPosReceiptOptions()
						daSelect.Fill(dsPosReceiptOptions, "PosReceiptOptions")
					End Using
				End Using

				' Return the data set.
				Return dsPosReceiptOptions

			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex) ' Remove this line if you do not want to log Thread Abort Exceptions.
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosReceiptOptions.GetRecord: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

		End Using
	End Function

#Region "Retrieve Datarows"
	''' <summary>
	''' Retrieve a first datarow from the database.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDrPosReceiptOptions
		Using oTrace As New modPerformance.TraceObject ' Remove this line if you do not want execution time traced.

			' This stays Nothing and is returned as Nothing when no row matches.
			Dim drPosReceiptOptions As clsDrPosReceiptOptions = Nothing

			Try
				Dim strSQL As String

				' Query to select a record.
				strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
					" FROM [PosReceiptOptions]"

				' Fill a data set.
				Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					Using daSelect As New SqlDataAdapter(cmdSelect)
						Using dtPosReceiptOptions As New clsDtPosReceiptOptions()
							daSelect.Fill(dtPosReceiptOptions)
							' Only the first row is kept, and there is no ORDER BY, so which row
							' comes first is up to the server. An empty result leaves the return
							' value Nothing.
							If (dtPosReceiptOptions.Rows.Count > 0) Then drPosReceiptOptions = CType(dtPosReceiptOptions.Rows(0), clsDrPosReceiptOptions)
						End Using
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex) ' Remove this line if you do not want to log Thread Abort Exceptions.
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataRow: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

			' Return the data row.
			Return drPosReceiptOptions

		End Using
	End Function

	''' <summary>
	''' Retrieves a datarow by criteried.
	''' </summary>
	''' <returns>clsDrPosReceiptOptions</returns>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosReceiptOptions
		Using oTrace As New modPerformance.TraceObject ' Remove this line if you do not want execution time traced.

			Dim drPosReceiptOptions As clsDrPosReceiptOptions = Nothing

			Try
				Dim strSQL As String

				' Query to select a record.
				Dim lstWhere As New List(Of String)
				strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
					" FROM [PosReceiptOptions]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then _
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Each name must be '@' plus a column. With no parameters the whole table is
					' read and only its first row is kept.
					lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next
				If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				' Fill a data set.
				Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)
					Using daSelect As New SqlDataAdapter(cmdSelect)
						Using dtPosReceiptOptions As New clsDtPosReceiptOptions()
							daSelect.Fill(dtPosReceiptOptions)
							' The row is taken from a table that is local to this call. An empty
							' result returns Nothing.
							If (dtPosReceiptOptions.Rows.Count > 0) Then drPosReceiptOptions = CType(dtPosReceiptOptions.Rows(0), clsDrPosReceiptOptions)
						End Using
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex) ' Remove this line if you do not want to log Thread Abort Exceptions.
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataRow: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

			' Return the data row.
			Return drPosReceiptOptions

		End Using
	End Function

	''' <summary>
	''' Retrieves a datarow by criteried.
	''' </summary>
	''' <returns>clsDrPosReceiptOptions</returns>
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosReceiptOptions
		Using oTrace As New modPerformance.TraceObject ' Remove this line if you do not want execution time traced.

			Dim drPosReceiptOptions As clsDrPosReceiptOptions = Nothing

			Try
				Dim strSQL As String

				' Query to select a record.
				Dim lstWhere As New List(Of String)
				strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
					" FROM [PosReceiptOptions]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then _
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' String values match by LIKE, so a pattern such as "Head%" can match several
					' rows, of which only the first is returned.
					If TypeOf (spParam.Value) Is String Then
						lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next
				If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

				' Fill a data set.
				Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)
					Using daSelect As New SqlDataAdapter(cmdSelect)
						Using dtPosReceiptOptions As New clsDtPosReceiptOptions()
							daSelect.Fill(dtPosReceiptOptions)
							If (dtPosReceiptOptions.Rows.Count > 0) Then drPosReceiptOptions = CType(dtPosReceiptOptions.Rows(0), clsDrPosReceiptOptions)
						End Using
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex) ' Remove this line if you do not want to log Thread Abort Exceptions.
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataRow: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

			' Return the data row.
			Return drPosReceiptOptions

		End Using
	End Function

	''' <summary>
	''' Retrieve a datarow from the database.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strReceiptName As String, ByVal strReceiptOptionName As String) As clsDrPosReceiptOptions
		Using oTrace As New modPerformance.TraceObject ' Remove this line if you do not want execution time traced.

			Dim drPosReceiptOptions As clsDrPosReceiptOptions = Nothing

			Try
				Dim strSQL As String

				' Query to select a record.
				strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
					" FROM [PosReceiptOptions]" & _
					" WHERE [ReceiptName] = @ReceiptName" & _
					" AND [ReceiptOptionName] = @ReceiptOptionName"

				' Fill a data set.
				Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddWithValue("@ReceiptName", strReceiptName)
					cmdSelect.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)
					Using daSelect As New SqlDataAdapter(cmdSelect)
						Using dtPosReceiptOptions As New clsDtPosReceiptOptions()
							daSelect.Fill(dtPosReceiptOptions)
							' Both key columns must match. Nothing is returned when there is no
							' such row.
							If (dtPosReceiptOptions.Rows.Count > 0) Then drPosReceiptOptions = CType(dtPosReceiptOptions.Rows(0), clsDrPosReceiptOptions)
						End Using
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex) ' Remove this line if you do not want to log Thread Abort Exceptions.
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataRow: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

			' Return the data row.
			Return drPosReceiptOptions

		End Using
	End Function
#End Region

#Region "Retrieve Datatables"
	''' <summary>
	''' Retrieve a datatable from the database.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPosReceiptOptions
		Using oTrace As New modPerformance.TraceObject ' Remove this line if you do not want execution time traced.

			Try
				Dim strSQL As String
				Dim dtPosReceiptOptions As clsDtPosReceiptOptions

				' Query to select records.
				strSQL = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
					" FROM [PosReceiptOptions]"

				' Fill a data table.
				Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdSelect.CommandTimeout = 60
					Using daSelect As New SqlDataAdapter(cmdSelect)
						dtPosReceiptOptions = New clsDtPosReceiptOptions()
						daSelect.Fill(dtPosReceiptOptions)
					End Using
				End Using

				' Return the data table.
				Return dtPosReceiptOptions

			Catch ex As Threading.ThreadAbortException
				oTrace.Exception(ex) ' Remove this line if you do not want to log Thread Abort Exceptions.
				Throw
			Catch ex As Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataTable: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

		End Using
	End Function
#End Region

#End Region

	''' <summary>
	''' Checks that a sort order only names columns of the table, each optionally followed by ASC or DESC.
	''' </summary>
	''' <param name="strOrderBy">Sort Order to check.</param>
	''' <returns>The unchanged sort order.</returns>
	Private Shared Function CheckedOrderBy5(ByVal strOrderBy As String) As String
		' These must stay the same as the columns selected by the queries above, since a sort on
		' any other name is refused.
		Dim astrColumns() As String = {"ReceiptName", "ReceiptOptionName", "ReceiptOptionSortOrder", "ReceiptOptionValue"}
		' Each comma-separated part must be one column name, optionally bracketed, followed by an
		' optional ASC or DESC, all case-insensitive. "receiptname, [ReceiptOptionSortOrder] desc"
		' passes. An empty string, a trailing comma, "1" or "ReceiptName DESC NULLS" throws.
		For Each strPart As String In strOrderBy.Split(","c)
			Dim astrWords() As String = strPart.Trim.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
			' The brackets are stripped only for this comparison, and the words are split on
			' spaces after the part is trimmed.
			If astrWords.Length < 1 OrElse astrWords.Length > 2 OrElse _
					Not astrColumns.Contains(astrWords(0).Trim(New Char() {"["c, "]"c}), StringComparer.OrdinalIgnoreCase) OrElse _
					(astrWords.Length = 2 AndAlso Not {"ASC", "DESC"}.Contains(astrWords(1).ToUpperInvariant)) Then
				Throw New ApplicationException("Invalid sort order: " & strOrderBy)
			End If
		Next
		' The caller's text is returned as given, brackets and spacing included, so the text that
		' was checked is exactly the text that enters the SQL.
		Return strOrderBy
	End Function

End Class
