' Reads rows of the Payments table over a connection the caller supplies. The rows come back
' either in a new clsDtPayments or in the Payments table of a new clsDsPayments. Every method
' selects the same five columns and differs only in the WHERE and ORDER BY text it appends. The
' parameter-array methods turn each parameter name, minus its '@', into a bracketed column name
' and join the conditions with AND, while the id methods bind a single @fldPaymentID. Each method
' runs its SQL through a SqlDataAdapter and passes any failure to a TraceObject before rethrowing
' it.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPayments

#Region "Public Procedures"
	Friend Shared Function GetDataTableLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDtPayments
		' The trace object spans the whole call, so it is disposed after the return value is
		' chosen or after an exception leaves the method.
		Using objTrace As New TraceObject
			' Declared outside the Try so it can be returned after it; the Return is reached only
			' after Fill succeeded, because every failing path throws.
			Dim dtPayments As clsDtPayments
			Try
				Dim aspParam As SqlParameter
				Dim astrStatements As New List(Of String)
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				For Each aspParam In aspParams
					' The parameter name doubles as the column name, so the '@' check runs before
					' any SQL is built. The exception raised here is caught below and wrapped like
					' a database error.
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					' A DBNull or Nothing value is not a String, so it takes the = branch; only
					' string values get LIKE pattern matching with % and _.
					If TypeOf aspParam.Value Is String Then
						' Trim strips '@' from both ends of the name, so "@fldPaymentDescription"
						' becomes the column [fldPaymentDescription].
						astrStatements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						astrStatements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next
				' Leaving out the WHERE when the list is empty keeps the statement valid for a
				' call with no parameters.
				If astrStatements.Count > 0 Then
					strSQL &= " WHERE " & Join(astrStatements.ToArray, " AND ")
				End If
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					' Sixty seconds, double the SqlCommand default of thirty.
					cmdSelect.CommandTimeout = 60
					' The caller's own SqlParameter objects are bound. Their names match the
					' placeholders in the WHERE text because that text was built from the same
					' names.
					cmdSelect.Parameters.AddRange(aspParams)
					Using adpPayments As New SqlDataAdapter(cmdSelect)
						dtPayments = New clsDtPayments()
						' Fill opens the connection if it is closed and closes it again
						' afterwards. An already open connection is left open, so the caller
						' controls its lifetime.
						adpPayments.Fill(dtPayments)
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				' A thread abort is traced and rethrown unchanged rather than wrapped, so it keeps
				' its own type as it propagates.
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' Any other failure, including the missing '@' check, is rethrown as an
				' ApplicationException that keeps the original as InnerException. For example, the
				' message reads "...: Parameter name missing leading '@'. Parameter:
				' fldPaymentID".
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return dtPayments
		End Using
	End Function
	''' <summary>
	''' Uses the same filter rules as GetDataTableLike and then appends an ORDER BY. When strOrderBy
	''' is Nothing or empty, ORDER BY (SELECT NULL) is written instead, because SQL Server rejects a
	''' constant ORDER BY expression but accepts a subquery; the row order is then unspecified.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDtPayments
		Using objTrace As New TraceObject
			Dim dtPayments As clsDtPayments
			Try
				Dim aspParam As SqlParameter
				Dim astrStatements As New List(Of String)
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					If TypeOf aspParam.Value Is String Then
						astrStatements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						astrStatements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next
				If astrStatements.Count > 0 Then
					strSQL &= " WHERE " & Join(astrStatements.ToArray, " AND ")
				End If
				' The sort text goes after the WHERE clause as literal SQL, for example
				' "[fldPaymentDescription] DESC".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					' The parameters are added only after the SQL text is complete. Their order in
					' the collection does not matter, since SqlClient binds them by name.
					cmdSelect.Parameters.AddRange(aspParams)
					Using adpPayments As New SqlDataAdapter(cmdSelect)
						dtPayments = New clsDtPayments()
						adpPayments.Fill(dtPayments)
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return dtPayments
		End Using
	End Function
	''' <summary>
	''' Fetches the rows whose fldPaymentID equals the given id into a new clsDtPayments. An id with
	''' no match returns an empty table, not Nothing.
	''' </summary>
	Friend Shared Function GetDataTable(scConnection As SqlConnection, ByVal lngfldPaymentID As Long) As clsDtPayments
		Using objTrace As New TraceObject
			Dim dtPayments As clsDtPayments
			Try
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] WHERE [fldPaymentID] = @fldPaymentID"
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					' AddWithValue infers the parameter type from the Long argument, so
					' @fldPaymentID is sent as a bigint.
					cmdSelect.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
					Using adpPayments As New SqlDataAdapter(cmdSelect)
						dtPayments = New clsDtPayments()
						adpPayments.Fill(dtPayments)
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return dtPayments
		End Using
	End Function
	''' <summary>
	''' Id lookup with a sort. The ORDER BY is concatenated onto the SQL at construction, with
	''' (SELECT NULL) used when no sort text is given, so the statement stays valid either way.
	''' </summary>
	Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, ByVal lngfldPaymentID As Long) As clsDtPayments
		Using objTrace As New TraceObject
			Dim dtPayments As clsDtPayments
			Try
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] WHERE [fldPaymentID] = @fldPaymentID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
					Using adpPayments As New SqlDataAdapter(cmdSelect)
						dtPayments = New clsDtPayments()
						adpPayments.Fill(dtPayments)
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return dtPayments
		End Using
	End Function
	''' <summary>
	''' Reads every row of Payments, with no filter and no ORDER BY, into a new clsDsPayments.
	''' </summary>
	Friend Shared Function GetDataSet(scConnection As SqlConnection) As clsDsPayments
		Using objTrace As New TraceObject
			Dim dsPayments As clsDsPayments
			Try
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					Using adpPayments As New SqlDataAdapter(cmdSelect)
						dsPayments = New clsDsPayments()
						' Rows go into the set's table named Payments, which the adapter creates
						' if the set has no table by that name.
						adpPayments.Fill(dsPayments, "Payments")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' Uses the same wrapping as the table methods, with the GetDataSet prefix on the
				' message.
				Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return dsPayments
		End Using
	End Function
	''' <summary>
	''' Reads the whole table in the requested order. For example, strOrderBy
	''' "[fldPaymentDescription] DESC" ends the SQL in ORDER BY [fldPaymentDescription] DESC, and an
	''' empty strOrderBy ends it in ORDER BY (SELECT NULL).
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection) As clsDsPayments
		Using objTrace As New TraceObject
			Dim dsPayments As clsDsPayments
			Try
				' The sort text is inserted as written.
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					Using adpPayments As New SqlDataAdapter(cmdSelect)
						dsPayments = New clsDsPayments()
						adpPayments.Fill(dsPayments, "Payments")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return dsPayments
		End Using
	End Function
	''' <summary>
	''' Unlike the Like methods, this turns every parameter into an = test whatever its value type.
	''' A string "Card%" therefore matches only a column value equal to those five characters.
	''' </summary>
	Friend Shared Function GetDataSet(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsPayments
		Using objTrace As New TraceObject
			Dim dsPayments As clsDsPayments
			Try
				Dim aspParam As SqlParameter
				Dim astrStatements As New List(Of String)
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					' Each condition is an exact equality, so the column type on the server
					' decides how the parameter value is compared.
					astrStatements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
				Next
				If astrStatements.Count > 0 Then
					strSQL &= " WHERE " & Join(astrStatements.ToArray, " AND ")
				End If
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)
					Using adpPayments As New SqlDataAdapter(cmdSelect)
						dsPayments = New clsDsPayments()
						adpPayments.Fill(dsPayments, "Payments")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return dsPayments
		End Using
	End Function
	''' <summary>
	''' Exact-match filter as in the parameter-array GetDataSet, followed by an ORDER BY. With no
	''' parameters and no sort text, the SQL ends in FROM [Payments] ORDER BY (SELECT NULL).
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsPayments
		Using objTrace As New TraceObject
			Dim dsPayments As clsDsPayments
			Try
				Dim aspParam As SqlParameter
				Dim astrStatements As New List(Of String)
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					astrStatements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
				Next
				If astrStatements.Count > 0 Then
					strSQL &= " WHERE " & Join(astrStatements.ToArray, " AND ")
				End If
				' The ORDER BY is appended after the WHERE because SQL Server requires that clause
				' order.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)
					Using adpPayments As New SqlDataAdapter(cmdSelect)
						dsPayments = New clsDsPayments()
						adpPayments.Fill(dsPayments, "Payments")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return dsPayments
		End Using
	End Function
	''' <summary>
	''' Dataset counterpart of GetDataTableLike: the same LIKE-for-strings filter, with the rows
	''' filled into the Payments table of a new clsDsPayments.
	''' </summary>
	Friend Shared Function GetDataSetLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsPayments
		Using objTrace As New TraceObject
			Dim dsPayments As clsDsPayments
			Try
				Dim aspParam As SqlParameter
				Dim astrStatements As New List(Of String)
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					' LIKE or = is chosen for each parameter from the runtime type of its Value,
					' not from its SqlDbType. A parameter typed NVarChar but holding DBNull
					' therefore still gets =.
					If TypeOf aspParam.Value Is String Then
						astrStatements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						astrStatements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next
				If astrStatements.Count > 0 Then
					strSQL &= " WHERE " & Join(astrStatements.ToArray, " AND ")
				End If
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)
					Using adpPayments As New SqlDataAdapter(cmdSelect)
						dsPayments = New clsDsPayments()
						adpPayments.Fill(dsPayments, "Payments")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return dsPayments
		End Using
	End Function
	Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsPayments
		Using objTrace As New TraceObject
			Dim dsPayments As clsDsPayments
			Try
				Dim aspParam As SqlParameter
				Dim astrStatements As New List(Of String)
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					If TypeOf aspParam.Value Is String Then
						astrStatements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						astrStatements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next
				If astrStatements.Count > 0 Then
					strSQL &= " WHERE " & Join(astrStatements.ToArray, " AND ")
				End If
				' The sort text follows the WHERE, or follows FROM [Payments] directly when no
				' parameters were passed.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)
					Using adpPayments As New SqlDataAdapter(cmdSelect)
						dsPayments = New clsDsPayments()
						adpPayments.Fill(dsPayments, "Payments")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return dsPayments
		End Using
	End Function
	''' <summary>
	''' Id lookup that returns a clsDsPayments rather than a table. Zero matching rows leave the
	''' Payments table empty.
	''' </summary>
	Friend Shared Function GetDataSet(scConnection As SqlConnection, ByVal lngfldPaymentID As Long) As clsDsPayments
		Using objTrace As New TraceObject
			Dim dsPayments As clsDsPayments
			Try
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] WHERE [fldPaymentID] = @fldPaymentID"
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					' Same bigint binding as the table lookup by id.
					cmdSelect.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
					Using adpPayments As New SqlDataAdapter(cmdSelect)
						dsPayments = New clsDsPayments()
						adpPayments.Fill(dsPayments, "Payments")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return dsPayments
		End Using
	End Function
	''' <summary>
	''' Id lookup in dataset form with the ORDER BY built into the SQL string. A sort over rows that
	''' share one fldPaymentID changes only the order of those rows.
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, ByVal lngfldPaymentID As Long) As clsDsPayments
		Using objTrace As New TraceObject
			Dim dsPayments As clsDsPayments
			Try
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] WHERE [fldPaymentID] = @fldPaymentID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
					Using adpPayments As New SqlDataAdapter(cmdSelect)
						dsPayments = New clsDsPayments()
						adpPayments.Fill(dsPayments, "Payments")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return dsPayments
		End Using
	End Function
	''' <summary>
	''' Runs the same query as GetDataSet with an id and returns its set; only the GetRecord prefix
	''' in the error message differs.
	''' </summary>
	Friend Shared Function GetRecord(scConnection As SqlConnection, ByVal lngfldPaymentID As Long) As clsDsPayments
		Using objTrace As New TraceObject
			Dim dsPayments As clsDsPayments
			Try
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] WHERE [fldPaymentID] = @fldPaymentID"
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
					Using adpPayments As New SqlDataAdapter(cmdSelect)
						dsPayments = New clsDsPayments()
						adpPayments.Fill(dsPayments, "Payments")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' A failure here carries the GetRecord prefix, so callers can tell it apart from
				' the GetDataSet methods.
				Throw New ApplicationException("clsDbPayments.GetRecord: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return dsPayments
		End Using
	End Function
	''' <summary>
	''' Exact-match filter like the parameter-array GetDataSet. Nothing limits the result to one
	''' row, so several matches all land in the Payments table.
	''' </summary>
	Friend Shared Function GetRecord(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsPayments
		Using objTrace As New TraceObject
			Dim dsPayments As clsDsPayments
			Try
				Dim aspParam As SqlParameter
				Dim astrStatements As New List(Of String)
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					' Every parameter becomes an = condition, even string values.
					astrStatements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
				Next
				If astrStatements.Count > 0 Then
					strSQL &= " WHERE " & Join(astrStatements.ToArray, " AND ")
				End If
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)
					Using adpPayments As New SqlDataAdapter(cmdSelect)
						dsPayments = New clsDsPayments()
						adpPayments.Fill(dsPayments, "Payments")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetRecord: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return dsPayments
		End Using
	End Function
	''' <summary>
	''' LIKE-for-strings filter that returns a set, with errors reported under the GetRecord prefix.
	''' With no parameters it returns every row, just as GetDataSet without a filter does.
	''' </summary>
	Friend Shared Function GetRecordLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsPayments
		Using objTrace As New TraceObject
			Dim dsPayments As clsDsPayments
			Try
				Dim aspParam As SqlParameter
				Dim astrStatements As New List(Of String)
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					' Strings get LIKE here, so a value without % or _ still matches only exact
					' text, apart from LIKE's own comparison rules.
					If TypeOf aspParam.Value Is String Then
						astrStatements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						astrStatements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next
				If astrStatements.Count > 0 Then
					strSQL &= " WHERE " & Join(astrStatements.ToArray, " AND ")
				End If
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 60
					cmdSelect.Parameters.AddRange(aspParams)
					Using adpPayments As New SqlDataAdapter(cmdSelect)
						dsPayments = New clsDsPayments()
						adpPayments.Fill(dsPayments, "Payments")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' The original exception stays available as InnerException after wrapping.
				Throw New ApplicationException("clsDbPayments.GetRecord: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return dsPayments
		End Using
	End Function
#End Region 'Public Procedures

End Class
