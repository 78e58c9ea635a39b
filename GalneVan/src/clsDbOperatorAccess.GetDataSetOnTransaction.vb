' Reads rows of the OperatorAccess table (operator code, access ID, granted flag) through a
' connection and transaction that the caller supplies, and returns them in the typed table
' clsDtOperatorAccess or the typed dataset clsDsOperatorAccess. Callers choose among three kinds
' of query: an exact lookup on the operator code and access ID pair, a filter built from
' SqlParameter names, and either of these with an ORDER BY list that must match
' g_strOrderByListPattern. In the built filters, each parameter name becomes a column test, and
' the tests are joined with AND. Every method runs inside a TraceObject that receives any
' exception. Thread aborts are rethrown unchanged, and any other failure is wrapped in an
' ApplicationException that keeps the original as its inner exception.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbOperatorAccess

#Region "Table table selections"

	''' <summary>
	''' Returns the rows that match every supplied parameter. A String value is compared with LIKE
	''' and any other value with =, so string wildcards must already be in the value. With no
	''' parameters, the whole table is returned.
	''' </summary>
	Friend Shared Function GetDataTableLike( _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal ParamArray aspParams() As SqlParameter) _
			As clsDtOperatorAccess

		' The Using block disposes the trace object whenever the method exits, whether it returns
		' normally or throws.
		Using oPerformance As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSelectSQL As String
				Dim aspParam As SqlParameter
				Dim astrCriteria As New List(Of String)

				' The column list is fixed so that the result lines up with the columns of the
				' typed table it is filled into.
				strSelectSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

				' Each parameter name doubles as the column name. For example, "@fldAccessID"
				' produces the criterion "[fldAccessID] = @fldAccessID".
				For Each aspParam In aspParams
					' The leading '@' is required because the same name appears in the SQL text as
					' the parameter placeholder. Without it the placeholder would be read as a
					' bare identifier.
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If

					' The choice follows the runtime type of Value. A parameter created with the
					' string "AB%" gives "[col] LIKE @col", and one created with a Short gives
					' "[col] = @col". A Nothing value is not a String, so it takes the = branch.
					If TypeOf aspParam.Value Is String Then
						' Trim removes '@' from both ends of the name, so "@fldOperatorCode"
						' becomes the column name fldOperatorCode.
						astrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
					Else
						astrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
					End If
				Next
				' When there are no criteria, the WHERE clause is left out entirely. An empty
				' ParamArray therefore selects every row rather than none.
				If astrCriteria.Count > 0 Then
					strSelectSQL &= " WHERE " & Join(astrCriteria.ToArray, " AND ")
				End If

				' The command is enlisted in stTransaction, so the read runs inside that
				' transaction and sees its uncommitted changes.
				Using scmdr As New SqlCommand(strSelectSQL, scConnection, stTransaction)
					' The timeout is 60 seconds, in place of the SqlCommand default of 30.
					scmdr.CommandTimeout = 60
					' The caller's own parameter objects are attached to this command. Their names
					' must match the placeholders generated in the criteria loop above.
					scmdr.Parameters.AddRange(aspParams)
					Using sdar As New SqlDataAdapter(scmdr)
						' The result is created before Fill runs. If Fill throws, control goes to
						' the Catch blocks, which rethrow, so the caller never receives a partly
						' filled table.
						GetDataTableLike = New clsDtOperatorAccess
						sdar.Fill(GetDataTableLike)
					End Using
				End Using
			Catch exError As System.Threading.ThreadAbortException
				' A ThreadAbortException is caught first so that it is passed on as is, rather
				' than being wrapped like other errors.
				oPerformance.Exception(exError)
				Throw
			Catch exError As Exception
				' Every other error is recorded on the trace object, then rethrown with a method
				' prefix and the original exception kept as the inner exception.
				oPerformance.Exception(exError)
				Throw New ApplicationException("clsDbOperatorAccess.GetDataTable: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
			End Try
		End Using

	End Function

	''' <summary>
	''' Works like GetDataTableLike, then appends an ORDER BY clause. The caller's strOrderBy is
	''' inserted into the SQL text itself, not sent as a parameter.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort( _
			ByVal strOrderBy As String, _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal ParamArray aspParams() As SqlParameter) _
			As clsDtOperatorAccess

		Using oPerformance As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSelectSQL As String
				Dim aspParam As SqlParameter
				Dim astrCriteria As New List(Of String)

				strSelectSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If

					If TypeOf aspParam.Value Is String Then
						astrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
					Else
						astrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
					End If
				Next
				If astrCriteria.Count > 0 Then
					strSelectSQL &= " WHERE " & Join(astrCriteria.ToArray, " AND ")
				End If

				' Nothing skips the pattern check. An empty string is still tested against
				' g_strOrderByListPattern, and it only reaches the fallback below if the pattern
				' accepts it.
				If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
					Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				End If
				' When no order is given, "(SELECT NULL)" keeps the ORDER BY clause valid SQL
				' while imposing no particular order. Rows then come back in whatever order the
				' server chooses.
				strSelectSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmdr As New SqlCommand(strSelectSQL, scConnection, stTransaction)
					scmdr.CommandTimeout = 60
					scmdr.Parameters.AddRange(aspParams)
					Using sdar As New SqlDataAdapter(scmdr)
						GetDataTableLikeSort = New clsDtOperatorAccess
						sdar.Fill(GetDataTableLikeSort)
					End Using
				End Using
			Catch exError As System.Threading.ThreadAbortException
				oPerformance.Exception(exError)
				Throw
			Catch exError As Exception
				oPerformance.Exception(exError)
				Throw New ApplicationException("clsDbOperatorAccess.GetDataTable: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
			End Try
		End Using

	End Function

	''' <summary>
	''' Exact lookup on the operator code and access ID pair. Returns a table holding every row that
	''' matches both values, which is empty when none match.
	''' </summary>
	Friend Shared Function GetDataTable( _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal shtfldOperatorCode As Short, _
			ByVal lngfldAccessID As Long) _
			As clsDtOperatorAccess

		Using oPerformance As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSelectSQL As String

				' Both values are sent as parameters, so the SQL text is the same on every call.
				strSelectSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

				Using scmdr As New SqlCommand(strSelectSQL, scConnection, stTransaction)
					scmdr.CommandTimeout = 60
					' AddWithValue infers the SQL type from the .NET type: Short maps to smallint
					' and Long to bigint.
					scmdr.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
					scmdr.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
					Using sdar As New SqlDataAdapter(scmdr)
						GetDataTable = New clsDtOperatorAccess
						sdar.Fill(GetDataTable)
					End Using
				End Using
			Catch exError As System.Threading.ThreadAbortException
				oPerformance.Exception(exError)
				Throw
			Catch exError As Exception
				oPerformance.Exception(exError)
				Throw New ApplicationException("clsDbOperatorAccess.GetDataTable: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
			End Try
		End Using

	End Function

	''' <summary>
	''' Exact lookup on the code and access ID pair, with the order validated as in
	''' GetDataTableLikeSort.
	''' </summary>
	Friend Shared Function GetDataTableSort( _
			ByVal strOrderBy As String, _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal shtfldOperatorCode As Short, _
			ByVal lngfldAccessID As Long) _
			As clsDtOperatorAccess

		Using oPerformance As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSelectSQL As String

				' The order string is checked before the SQL text is built, so an order that fails
				' the pattern throws before any command is created.
				If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
					Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				End If
				' With an empty order this produces "... AND [fldAccessID] = @fldAccessID ORDER BY
				' (SELECT NULL)".
				strSelectSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmdr As New SqlCommand(strSelectSQL, scConnection, stTransaction)
					scmdr.CommandTimeout = 60
					scmdr.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
					scmdr.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
					Using sdar As New SqlDataAdapter(scmdr)
						GetDataTableSort = New clsDtOperatorAccess
						sdar.Fill(GetDataTableSort)
					End Using
				End Using
			Catch exError As System.Threading.ThreadAbortException
				oPerformance.Exception(exError)
				Throw
			Catch exError As Exception
				oPerformance.Exception(exError)
				Throw New ApplicationException("clsDbOperatorAccess.GetDataTable: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
			End Try
		End Using

	End Function

#End Region

#Region "DataSet selections"

	''' <summary>
	''' Loads the entire table into the typed dataset, with no filter and no defined order.
	''' </summary>
	Friend Shared Function GetDataSet( _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction) _
			As clsDsOperatorAccess

		Using oPerformance As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSelectSQL As String

				strSelectSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

				Using scmdr As New SqlCommand(strSelectSQL, scConnection, stTransaction)
					scmdr.CommandTimeout = 60
					Using sdar As New SqlDataAdapter(scmdr)
						GetDataSet = New clsDsOperatorAccess
						' Naming the target table "OperatorAccess" makes Fill load the rows into
						' the dataset's table of that name, instead of adding a new table called
						' "Table".
						sdar.Fill(GetDataSet, "OperatorAccess")
					End Using
				End Using
			Catch exError As System.Threading.ThreadAbortException
				oPerformance.Exception(exError)
				Throw
			Catch exError As Exception
				oPerformance.Exception(exError)
				Throw New ApplicationException("clsDbOperatorAccess.GetDataSet: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
			End Try
		End Using

	End Function

	''' <summary>
	''' Loads the entire table into the typed dataset, sorted by the validated order list or left
	''' unordered when none is given.
	''' </summary>
	Friend Shared Function GetDataSetSort( _
			ByVal strOrderBy As String, _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction) _
			As clsDsOperatorAccess

		Using oPerformance As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSelectSQL As String

				If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
					Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				End If
				' No WHERE clause is involved here, so ORDER BY follows the table name directly.
				strSelectSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmdr As New SqlCommand(strSelectSQL, scConnection, stTransaction)
					scmdr.CommandTimeout = 60
					Using sdar As New SqlDataAdapter(scmdr)
						GetDataSetSort = New clsDsOperatorAccess
						sdar.Fill(GetDataSetSort, "OperatorAccess")
					End Using
				End Using
			Catch exError As System.Threading.ThreadAbortException
				oPerformance.Exception(exError)
				Throw
			Catch exError As Exception
				oPerformance.Exception(exError)
				Throw New ApplicationException("clsDbOperatorAccess.GetDataSet: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
			End Try
		End Using

	End Function

	''' <summary>
	''' Unlike the Like variants, this overload always uses =. A String value such as "AB%" is
	''' therefore matched literally, with no wildcard effect.
	''' </summary>
	Friend Shared Function GetDataSet( _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal ParamArray aspParams() As SqlParameter) _
			As clsDsOperatorAccess

		Using oPerformance As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSelectSQL As String
				Dim aspParam As SqlParameter
				Dim astrCriteria As New List(Of String)

				strSelectSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If

					' Each supplied parameter adds one equality test. For example, two parameters
					' give "WHERE [a] = @a AND [b] = @b".
					astrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
				Next
				If astrCriteria.Count > 0 Then
					strSelectSQL &= " WHERE " & Join(astrCriteria.ToArray, " AND ")
				End If

				Using scmdr As New SqlCommand(strSelectSQL, scConnection, stTransaction)
					scmdr.CommandTimeout = 60
					scmdr.Parameters.AddRange(aspParams)
					Using sdar As New SqlDataAdapter(scmdr)
						GetDataSet = New clsDsOperatorAccess
						sdar.Fill(GetDataSet, "OperatorAccess")
					End Using
				End Using
			Catch exError As System.Threading.ThreadAbortException
				oPerformance.Exception(exError)
				Throw
			Catch exError As Exception
				oPerformance.Exception(exError)
				Throw New ApplicationException("clsDbOperatorAccess.GetDataSet: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
			End Try
		End Using

	End Function

	''' <summary>
	''' Equality filter as in the parameter overload of GetDataSet, followed by the same validated
	''' ORDER BY handling.
	''' </summary>
	Friend Shared Function GetDataSetSort( _
			ByVal strOrderBy As String, _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal ParamArray aspParams() As SqlParameter) _
			As clsDsOperatorAccess

		Using oPerformance As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSelectSQL As String
				Dim aspParam As SqlParameter
				Dim astrCriteria As New List(Of String)

				strSelectSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If

					astrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
				Next
				If astrCriteria.Count > 0 Then
					strSelectSQL &= " WHERE " & Join(astrCriteria.ToArray, " AND ")
				End If

				' The order is validated only after the WHERE clause has been built. Parameter
				' name errors are therefore reported before order errors.
				If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
					Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				End If
				strSelectSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmdr As New SqlCommand(strSelectSQL, scConnection, stTransaction)
					scmdr.CommandTimeout = 60
					scmdr.Parameters.AddRange(aspParams)
					Using sdar As New SqlDataAdapter(scmdr)
						GetDataSetSort = New clsDsOperatorAccess
						sdar.Fill(GetDataSetSort, "OperatorAccess")
					End Using
				End Using
			Catch exError As System.Threading.ThreadAbortException
				oPerformance.Exception(exError)
				Throw
			Catch exError As Exception
				oPerformance.Exception(exError)
				Throw New ApplicationException("clsDbOperatorAccess.GetDataSet: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
			End Try
		End Using

	End Function

	''' <summary>
	''' Dataset version of GetDataTableLike: String values use LIKE and other values use =, and the
	''' rows go into the "OperatorAccess" table.
	''' </summary>
	Friend Shared Function GetDataSetLike( _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal ParamArray aspParams() As SqlParameter) _
			As clsDsOperatorAccess

		Using oPerformance As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSelectSQL As String
				Dim aspParam As SqlParameter
				Dim astrCriteria As New List(Of String)

				strSelectSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If

					' The same parameter name can be given twice. Both criteria are then
					' generated, and the duplicate name is left for the command or the server to
					' reject.
					If TypeOf aspParam.Value Is String Then
						astrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
					Else
						astrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
					End If
				Next
				If astrCriteria.Count > 0 Then
					strSelectSQL &= " WHERE " & Join(astrCriteria.ToArray, " AND ")
				End If

				Using scmdr As New SqlCommand(strSelectSQL, scConnection, stTransaction)
					scmdr.CommandTimeout = 60
					scmdr.Parameters.AddRange(aspParams)
					Using sdar As New SqlDataAdapter(scmdr)
						GetDataSetLike = New clsDsOperatorAccess
						sdar.Fill(GetDataSetLike, "OperatorAccess")
					End Using
				End Using
			Catch exError As System.Threading.ThreadAbortException
				oPerformance.Exception(exError)
				Throw
			Catch exError As Exception
				oPerformance.Exception(exError)
				Throw New ApplicationException("clsDbOperatorAccess.GetDataSet: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
			End Try
		End Using

	End Function

	''' <summary>
	''' Combines the LIKE filter of GetDataSetLike with the ORDER BY validation and fallback of the
	''' Sort variants.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort( _
			ByVal strOrderBy As String, _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal ParamArray aspParams() As SqlParameter) _
			As clsDsOperatorAccess

		Using oPerformance As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSelectSQL As String
				Dim aspParam As SqlParameter
				Dim astrCriteria As New List(Of String)

				strSelectSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If

					If TypeOf aspParam.Value Is String Then
						astrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
					Else
						astrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
					End If
				Next
				If astrCriteria.Count > 0 Then
					strSelectSQL &= " WHERE " & Join(astrCriteria.ToArray, " AND ")
				End If

				If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
					Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				End If
				' The ORDER BY clause is appended after the WHERE clause, or straight after the
				' table name when there are no parameters.
				strSelectSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmdr As New SqlCommand(strSelectSQL, scConnection, stTransaction)
					scmdr.CommandTimeout = 60
					scmdr.Parameters.AddRange(aspParams)
					Using sdar As New SqlDataAdapter(scmdr)
						GetDataSetLikeSort = New clsDsOperatorAccess
						sdar.Fill(GetDataSetLikeSort, "OperatorAccess")
					End Using
				End Using
			Catch exError As System.Threading.ThreadAbortException
				oPerformance.Exception(exError)
				Throw
			Catch exError As Exception
				oPerformance.Exception(exError)
				Throw New ApplicationException("clsDbOperatorAccess.GetDataSet: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
			End Try
		End Using

	End Function

	''' <summary>
	''' Dataset version of the exact lookup on the code and access ID pair.
	''' </summary>
	Friend Shared Function GetDataSet( _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal shtfldOperatorCode As Short, _
			ByVal lngfldAccessID As Long) _
			As clsDsOperatorAccess

		Using oPerformance As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSelectSQL As String

				strSelectSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

				Using scmdr As New SqlCommand(strSelectSQL, scConnection, stTransaction)
					scmdr.CommandTimeout = 60
					scmdr.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
					scmdr.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
					Using sdar As New SqlDataAdapter(scmdr)
						GetDataSet = New clsDsOperatorAccess
						sdar.Fill(GetDataSet, "OperatorAccess")
					End Using
				End Using
			Catch exError As System.Threading.ThreadAbortException
				oPerformance.Exception(exError)
				Throw
			Catch exError As Exception
				oPerformance.Exception(exError)
				Throw New ApplicationException("clsDbOperatorAccess.GetDataSet: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
			End Try
		End Using

	End Function

#End Region

#Region "Single record readers"

	''' <summary>
	''' Exact lookup on the code and access ID pair, returned as a dataset. The query is the same as
	''' the key overload of GetDataSet, and the dataset holds however many rows match.
	''' </summary>
	Friend Shared Function GetRecord( _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal shtfldOperatorCode As Short, _
			ByVal lngfldAccessID As Long) _
			As clsDsOperatorAccess

		Using oPerformance As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSelectSQL As String

				' Nothing here limits the result to one row. Any row count the server returns is
				' loaded.
				strSelectSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

				Using scmdr As New SqlCommand(strSelectSQL, scConnection, stTransaction)
					scmdr.CommandTimeout = 60
					scmdr.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
					scmdr.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
					Using sdar As New SqlDataAdapter(scmdr)
						GetRecord = New clsDsOperatorAccess
						sdar.Fill(GetRecord, "OperatorAccess")
					End Using
				End Using
			Catch exError As System.Threading.ThreadAbortException
				oPerformance.Exception(exError)
				Throw
			Catch exError As Exception
				oPerformance.Exception(exError)
				Throw New ApplicationException("clsDbOperatorAccess.GetRecord: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
			End Try
		End Using

	End Function

	''' <summary>
	''' Equality filter taken from the parameter names, returned as a dataset. The SQL is built the
	''' same way as in the parameter overload of GetDataSet.
	''' </summary>
	Friend Shared Function GetRecord( _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal ParamArray aspParams() As SqlParameter) _
			As clsDsOperatorAccess

		Using oPerformance As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSelectSQL As String
				Dim aspParam As SqlParameter
				Dim astrCriteria As New List(Of String)

				strSelectSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If

					' Only = is used here, whatever the parameter's value type.
					astrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
				Next
				If astrCriteria.Count > 0 Then
					strSelectSQL &= " WHERE " & Join(astrCriteria.ToArray, " AND ")
				End If

				Using scmdr As New SqlCommand(strSelectSQL, scConnection, stTransaction)
					scmdr.CommandTimeout = 60
					scmdr.Parameters.AddRange(aspParams)
					Using sdar As New SqlDataAdapter(scmdr)
						GetRecord = New clsDsOperatorAccess
						sdar.Fill(GetRecord, "OperatorAccess")
					End Using
				End Using
			Catch exError As System.Threading.ThreadAbortException
				oPerformance.Exception(exError)
				Throw
			Catch exError As Exception
				oPerformance.Exception(exError)
				Throw New ApplicationException("clsDbOperatorAccess.GetRecord: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
			End Try
		End Using

	End Function

	''' <summary>
	''' Filter where String values use LIKE and other values use =. Every matching row is loaded
	''' into the dataset, not only the first.
	''' </summary>
	Friend Shared Function GetRecordLike( _
			ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction, _
			ByVal ParamArray aspParams() As SqlParameter) _
			As clsDsOperatorAccess

		Using oPerformance As modPerformance.TraceObject = New modPerformance.TraceObject
			Try
				Dim strSelectSQL As String
				Dim aspParam As SqlParameter
				Dim astrCriteria As New List(Of String)

				strSelectSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If

					' As in GetDataSetLike, the comparison operator is chosen per parameter from
					' the runtime type of its Value.
					If TypeOf aspParam.Value Is String Then
						astrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
					Else
						astrCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
					End If
				Next
				If astrCriteria.Count > 0 Then
					strSelectSQL &= " WHERE " & Join(astrCriteria.ToArray, " AND ")
				End If

				Using scmdr As New SqlCommand(strSelectSQL, scConnection, stTransaction)
					scmdr.CommandTimeout = 60
					scmdr.Parameters.AddRange(aspParams)
					Using sdar As New SqlDataAdapter(scmdr)
						GetRecordLike = New clsDsOperatorAccess
						' Fill adds the rows to the new dataset's "OperatorAccess" table, which is
						' left empty when no row matches.
						sdar.Fill(GetRecordLike, "OperatorAccess")
					End Using
				End Using
			Catch exError As System.Threading.ThreadAbortException
				oPerformance.Exception(exError)
				Throw
			Catch exError As Exception
				oPerformance.Exception(exError)
				Throw New ApplicationException("clsDbOperatorAccess.GetRecord: Error retrieving data from table ""OperatorAccess"": " & exError.Message, exError)
			End Try
		End Using

	End Function

#End Region

End Class
