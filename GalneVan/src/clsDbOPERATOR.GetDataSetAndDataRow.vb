' Reads rows of the OPERATOR table, either into the typed set clsDsOPERATOR or as a single
' clsDrOPERATOR row, and selects the same ten columns every time. Most overloads build a WHERE
' clause from the caller's SqlParameter array, so each parameter name also serves as a column name
' while its value is sent as a parameter. The Like forms compare string values with LIKE, and the
' Sort forms append an ORDER BY text that has been checked first. Every method uses a five-second
' timeout, reports failures to a TraceObject and rethrows them wrapped in an ApplicationException;
' a thread abort is rethrown unchanged.
Partial Public NotInheritable Class clsDbOPERATOR

'========================================================================
'clsDbOPERATOR database access class file.
'========================================================================

#Region "GetDataSet / GetRecord : SELECT functions with recordset return"

    Friend Shared Function GetDataSet(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsOPERATOR
        ' The trace object is disposed however the method leaves, by return or by exception. The
        ' catch blocks report each failure to it before rethrowing.
        Using mthTrace As modPerformance.TraceObject = New modPerformance.TraceObject()
Try
Dim strSelect As String
Dim spParam As System.Data.SqlClient.SqlParameter
Dim alsArgs As System.Collections.Generic.List(Of String) = New System.Collections.Generic.List(Of String)()
' The column list is written out separately in each method of this file. A new column has to be
' added to every copy before any caller sees it.
strSelect = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], " &
			"[fldOperatorTimeoutMinutes] " &
			"FROM [OPERATOR]"
' Each parameter name becomes both the column and the placeholder, so it must match an OPERATOR
' column exactly apart from the '@'. An unknown name passes these checks and fails only when SQL
' Server runs the query.
For Each spParam In aspParams
' A name without '@' is rejected before any SQL is sent. The throw is inside the Try, so the
' caller gets it wrapped in the outer ApplicationException, with this message as the inner
' exception.
If spParam.ParameterName.StartsWith("@") = False Then
Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
End If
' Trim removes every leading and trailing '@', so "@fldOperatorName" becomes the condition
' "[fldOperatorName] = @fldOperatorName". A name given twice adds the same condition twice.
alsArgs.Add("[" & spParam.ParameterName.Trim(New Char(){"@"c}) & "] = " & spParam.ParameterName)
Next
If alsArgs.Count > 0 Then
' Join is the Visual Basic string function. With a single parameter no AND appears, e.g. " WHERE
' [fldOperatorCode] = @fldOperatorCode".
strSelect = strSelect & " WHERE " & Join(alsArgs.ToArray, " AND ")
End If
Using scmSelect As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSelect, scConnection)
' The timeout is in seconds. A query that runs longer fails with a SqlException, which the general
' catch below wraps.
scmSelect.CommandTimeout = 5
' The caller's own SqlParameter objects are attached to this command. Each value binds to the
' placeholder of the same name built above.
scmSelect.Parameters.AddRange(aspParams)
' If the connection is closed, Fill opens it for this call and closes it again afterwards. A
' connection that is already open stays open.
Using sdaSelect As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scmSelect)
Dim dsTable As clsDsOPERATOR = New clsDsOPERATOR()
' Rows are loaded into the DataTable named OPERATOR in the new set. No matching rows is not an
' error, and the set is still returned.
sdaSelect.Fill(dsTable, "OPERATOR")
Return dsTable
End Using
End Using
Catch exp As System.Threading.ThreadAbortException
' A thread abort is reported and rethrown as it is, without wrapping, so it keeps its own type for
' handlers further up.
mthTrace.Exception(exp)
Throw
Catch exp As System.Exception
mthTrace.Exception(exp)
' Every other failure is reported and rethrown as an ApplicationException that carries the method
' name and the original message, with the original as InnerException. This covers the missing-'@'
' check, a bad column name and a timeout.
Throw New System.ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & exp.Message, exp)
End Try
		End Using
End Function

    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsOPERATOR
        Using mthTrace As modPerformance.TraceObject = New modPerformance.TraceObject()
Try
Dim strSelect As String
Dim spParam As System.Data.SqlClient.SqlParameter
Dim alsArgs As System.Collections.Generic.List(Of String) = New System.Collections.Generic.List(Of String)()
strSelect = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], " &
			"[fldOperatorTimeoutMinutes] " &
			"FROM [OPERATOR]"
' The WHERE clause is built as in GetDataSet. The only difference is the ORDER BY step that
' follows.
For Each spParam In aspParams
If spParam.ParameterName.StartsWith("@") = False Then
Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
End If
alsArgs.Add("[" & spParam.ParameterName.Trim(New Char(){"@"c}) & "] = " & spParam.ParameterName)
Next
If alsArgs.Count > 0 Then
strSelect = strSelect & " WHERE " & Join(alsArgs.ToArray, " AND ")
End If
' ORDER BY cannot be parameterised, so the text is spliced in and may hold only a comma-separated
' list of column names, each plain or bracketed, optionally dotted and followed by ASC or DESC,
' e.g. "[fldOperatorName] DESC, fldOperatorCode". An empty or null value also fails here and,
' being inside the Try, reaches the caller wrapped in an ApplicationException.
If Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then
Throw New System.ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
End If
' SQL requires ORDER BY after WHERE, which is why the order text is appended only once the filter
' is complete.
strSelect = strSelect & " ORDER BY " & strOrderBy
Using scmSelect As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSelect, scConnection)
scmSelect.CommandTimeout = 5
scmSelect.Parameters.AddRange(aspParams)
Using sdaSelect As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scmSelect)
Dim dsTable As clsDsOPERATOR = New clsDsOPERATOR()
sdaSelect.Fill(dsTable, "OPERATOR")
Return dsTable
End Using
End Using
Catch exp As System.Threading.ThreadAbortException
mthTrace.Exception(exp)
Throw
Catch exp As System.Exception
mthTrace.Exception(exp)
' The wrapped message uses the same wording as the other GetDataSet forms.
Throw New System.ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & exp.Message, exp)
End Try
		End Using
End Function

    Friend Shared Function GetDataSetLike(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsOPERATOR
        Using mthTrace As modPerformance.TraceObject = New modPerformance.TraceObject()
Try
Dim strSelect As String
Dim spParam As System.Data.SqlClient.SqlParameter
Dim alsArgs As System.Collections.Generic.List(Of String) = New System.Collections.Generic.List(Of String)()
strSelect = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], " &
			"[fldOperatorTimeoutMinutes] " &
			"FROM [OPERATOR]"
For Each spParam In aspParams
If spParam.ParameterName.StartsWith("@") = False Then
Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
End If
' The choice depends on the runtime type of Value, not on the parameter's SqlDbType. A Nothing or
' DBNull value is not a String, so it gets "=". A plain string without wildcards still goes
' through LIKE, where '%', '_' and '[' in the value act as pattern characters.
If TypeOf spParam.Value Is String Then
alsArgs.Add("[" & spParam.ParameterName.Trim(New Char(){"@"c}) & "] LIKE " & spParam.ParameterName)
Else
alsArgs.Add("[" & spParam.ParameterName.Trim(New Char(){"@"c}) & "] = " & spParam.ParameterName)
End If
Next
If alsArgs.Count > 0 Then
strSelect = strSelect & " WHERE " & Join(alsArgs.ToArray, " AND ")
End If
Using scmSelect As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSelect, scConnection)
scmSelect.CommandTimeout = 5
' The same parameters that chose LIKE or "=" are bound here, so each value becomes either the
' pattern or the compared value.
scmSelect.Parameters.AddRange(aspParams)
Using sdaSelect As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scmSelect)
Dim dsTable As clsDsOPERATOR = New clsDsOPERATOR()
sdaSelect.Fill(dsTable, "OPERATOR")
Return dsTable
End Using
End Using
Catch exp As System.Threading.ThreadAbortException
mthTrace.Exception(exp)
Throw
Catch exp As System.Exception
mthTrace.Exception(exp)
Throw New System.ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & exp.Message, exp)
End Try
		End Using
End Function

    ''' <summary>
    ''' Combines the LIKE filter of GetDataSetLike with the checked ORDER BY of GetDataSetSort.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsOPERATOR
        Using mthTrace As modPerformance.TraceObject = New modPerformance.TraceObject()
Try
Dim strSelect As String
Dim spParam As System.Data.SqlClient.SqlParameter
Dim alsArgs As System.Collections.Generic.List(Of String) = New System.Collections.Generic.List(Of String)()
strSelect = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], " &
			"[fldOperatorTimeoutMinutes] " &
			"FROM [OPERATOR]"
For Each spParam In aspParams
If spParam.ParameterName.StartsWith("@") = False Then
Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
End If
If TypeOf spParam.Value Is String Then
alsArgs.Add("[" & spParam.ParameterName.Trim(New Char(){"@"c}) & "] LIKE " & spParam.ParameterName)
Else
alsArgs.Add("[" & spParam.ParameterName.Trim(New Char(){"@"c}) & "] = " & spParam.ParameterName)
End If
Next
If alsArgs.Count > 0 Then
strSelect = strSelect & " WHERE " & Join(alsArgs.ToArray, " AND ")
End If
' In this form the order text is checked after the WHERE clause is built. A parameter without '@'
' is therefore reported before a bad order text, which is the reverse of the single-code
' GetDataSetSort.
If Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then
Throw New System.ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
End If
' For example, @fldOperatorName = "A%" with strOrderBy "fldOperatorName" returns the matching
' operators sorted by name.
strSelect = strSelect & " ORDER BY " & strOrderBy
Using scmSelect As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSelect, scConnection)
scmSelect.CommandTimeout = 5
scmSelect.Parameters.AddRange(aspParams)
Using sdaSelect As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scmSelect)
Dim dsTable As clsDsOPERATOR = New clsDsOPERATOR()
sdaSelect.Fill(dsTable, "OPERATOR")
Return dsTable
End Using
End Using
Catch exp As System.Threading.ThreadAbortException
mthTrace.Exception(exp)
Throw
Catch exp As System.Exception
mthTrace.Exception(exp)
Throw New System.ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & exp.Message, exp)
End Try
		End Using
End Function

#Region "Primary Key Single Field : Generate overloaded functions"

    ''' <summary>
    ''' Fetches the OPERATOR rows whose fldOperatorCode equals the given code, using a fixed query
    ''' with no caller-supplied names. A code with no match returns the set with no rows rather than
    ''' raising an error.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal shtfldOperatorCode As Short) As clsDsOPERATOR
        Using mthTrace As modPerformance.TraceObject = New modPerformance.TraceObject()
Try
Dim strSelect As String
strSelect = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], " &
			"[fldOperatorTimeoutMinutes] " &
			"FROM [OPERATOR] " &
			"WHERE [fldOperatorCode] = @fldOperatorCode"
Using scmSelect As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSelect, scConnection)
scmSelect.CommandTimeout = 5
' AddWithValue takes the SQL type from the Short argument and sends a smallint parameter. Changing
' the argument's type changes the type that is sent.
scmSelect.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
Using sdaSelect As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scmSelect)
Dim dsTable As clsDsOPERATOR = New clsDsOPERATOR()
sdaSelect.Fill(dsTable, "OPERATOR")
Return dsTable
End Using
End Using
Catch exp As System.Threading.ThreadAbortException
mthTrace.Exception(exp)
Throw
Catch exp As System.Exception
mthTrace.Exception(exp)
Throw New System.ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & exp.Message, exp)
End Try
		End Using
End Function

    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal shtfldOperatorCode As Short) As clsDsOPERATOR
        Using mthTrace As modPerformance.TraceObject = New modPerformance.TraceObject()
Try
' The order text is checked before the query is built, with the same rule as the
' parameter overloads.
If Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then
Throw New System.ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
End If
Dim strSelect As String
' The order text is concatenated straight into the SQL, so only a string that passed the check
' above reaches this line.
strSelect = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], " &
			"[fldOperatorTimeoutMinutes] " &
			"FROM [OPERATOR] " &
			"WHERE [fldOperatorCode] = @fldOperatorCode " &
			"ORDER BY " & strOrderBy
Using scmSelect As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSelect, scConnection)
scmSelect.CommandTimeout = 5
scmSelect.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
Using sdaSelect As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scmSelect)
Dim dsTable As clsDsOPERATOR = New clsDsOPERATOR()
sdaSelect.Fill(dsTable, "OPERATOR")
Return dsTable
End Using
End Using
Catch exp As System.Threading.ThreadAbortException
mthTrace.Exception(exp)
Throw
Catch exp As System.Exception
mthTrace.Exception(exp)
Throw New System.ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & exp.Message, exp)
End Try
		End Using
End Function

    ''' <summary>
    ''' Runs the same query as GetDataSet(Short) and returns the same typed set. The two differ only
    ''' in the method name carried by a wrapped error.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal shtfldOperatorCode As Short) As clsDsOPERATOR
        Using mthTrace As modPerformance.TraceObject = New modPerformance.TraceObject()
Try
Dim strSelect As String
strSelect = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], " &
			"[fldOperatorTimeoutMinutes] " &
			"FROM [OPERATOR] " &
			"WHERE [fldOperatorCode] = @fldOperatorCode"
Using scmSelect As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSelect, scConnection)
scmSelect.CommandTimeout = 5
scmSelect.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
Using sdaSelect As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scmSelect)
Dim dsTable As clsDsOPERATOR = New clsDsOPERATOR()
sdaSelect.Fill(dsTable, "OPERATOR")
Return dsTable
End Using
End Using
Catch exp As System.Threading.ThreadAbortException
mthTrace.Exception(exp)
Throw
Catch exp As System.Exception
mthTrace.Exception(exp)
Throw New System.ApplicationException("clsDbOPERATOR.GetRecord: Error retrieving data from table ""OPERATOR"": " & exp.Message, exp)
End Try
		End Using
End Function

#End Region
#Region "Named Parameters : Generate overloaded functions with named parameters"

    ''' <summary>
    ''' Builds the same equality filter as the parameter form of GetDataSet and returns the whole
    ''' matching set, not one row. Wrapped errors name GetRecord.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsOPERATOR
        Using mthTrace As modPerformance.TraceObject = New modPerformance.TraceObject()
Try
Dim strSelect As String
Dim spParam As System.Data.SqlClient.SqlParameter
Dim alsArgs As System.Collections.Generic.List(Of String) = New System.Collections.Generic.List(Of String)()
strSelect = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], " &
			"[fldOperatorTimeoutMinutes] " &
			"FROM [OPERATOR]"
For Each spParam In aspParams
If spParam.ParameterName.StartsWith("@") = False Then
Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
End If
alsArgs.Add("[" & spParam.ParameterName.Trim(New Char(){"@"c}) & "] = " & spParam.ParameterName)
Next
If alsArgs.Count > 0 Then
strSelect = strSelect & " WHERE " & Join(alsArgs.ToArray, " AND ")
End If
Using scmSelect As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSelect, scConnection)
scmSelect.CommandTimeout = 5
scmSelect.Parameters.AddRange(aspParams)
Using sdaSelect As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scmSelect)
Dim dsTable As clsDsOPERATOR = New clsDsOPERATOR()
sdaSelect.Fill(dsTable, "OPERATOR")
Return dsTable
End Using
End Using
Catch exp As System.Threading.ThreadAbortException
mthTrace.Exception(exp)
Throw
Catch exp As System.Exception
mthTrace.Exception(exp)
Throw New System.ApplicationException("clsDbOPERATOR.GetRecord: Error retrieving data from table ""OPERATOR"": " & exp.Message, exp)
End Try
		End Using
End Function

    ''' <summary>
    ''' Uses the same LIKE-or-equality rule as GetDataSetLike and returns every match in the typed
    ''' set. An empty parameter list returns the whole table.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsOPERATOR
        Using mthTrace As modPerformance.TraceObject = New modPerformance.TraceObject()
Try
Dim strSelect As String
Dim spParam As System.Data.SqlClient.SqlParameter
Dim alsArgs As System.Collections.Generic.List(Of String) = New System.Collections.Generic.List(Of String)()
strSelect = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], " &
			"[fldOperatorTimeoutMinutes] " &
			"FROM [OPERATOR]"
For Each spParam In aspParams
If spParam.ParameterName.StartsWith("@") = False Then
Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
End If
If TypeOf spParam.Value Is String Then
alsArgs.Add("[" & spParam.ParameterName.Trim(New Char(){"@"c}) & "] LIKE " & spParam.ParameterName)
Else
alsArgs.Add("[" & spParam.ParameterName.Trim(New Char(){"@"c}) & "] = " & spParam.ParameterName)
End If
Next
If alsArgs.Count > 0 Then
strSelect = strSelect & " WHERE " & Join(alsArgs.ToArray, " AND ")
End If
Using scmSelect As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSelect, scConnection)
scmSelect.CommandTimeout = 5
scmSelect.Parameters.AddRange(aspParams)
Using sdaSelect As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scmSelect)
Dim dsTable As clsDsOPERATOR = New clsDsOPERATOR()
sdaSelect.Fill(dsTable, "OPERATOR")
Return dsTable
End Using
End Using
Catch exp As System.Threading.ThreadAbortException
mthTrace.Exception(exp)
Throw
Catch exp As System.Exception
mthTrace.Exception(exp)
Throw New System.ApplicationException("clsDbOPERATOR.GetRecord: Error retrieving data from table ""OPERATOR"": " & exp.Message, exp)
End Try
		End Using
End Function

#End Region

#End Region

#Region "GetDataRow : SELECT function with data row return"

    ''' <summary>
    ''' Reads the whole OPERATOR table inside the given transaction and returns only its first row,
    ''' or Nothing when the table is empty. There is no ORDER BY, and SQL Server does not define
    ''' which row comes first.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As clsDbOPERATOR.clsDrOPERATOR
        Using mthTrace As modPerformance.TraceObject = New modPerformance.TraceObject()
Try
Dim drRow As clsDbOPERATOR.clsDrOPERATOR = Nothing
Dim strSelect As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], " &
			"[fldOperatorTimeoutMinutes] " &
			"FROM [OPERATOR]"
' The command joins stTransaction. SqlClient requires this when the connection has a pending local
' transaction, and it accepts Nothing when there is none.
Using scmSelect As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
scmSelect.CommandTimeout = 5
Using sdaSelect As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scmSelect)
' Fill is called without a table name and loads this nested table type directly. The DirectCast
' below succeeds only if this table creates its rows as clsDrOPERATOR.
Using dtResult As clsDbOPERATOR.clsDtOPERATOR = New clsDbOPERATOR.clsDtOPERATOR()
sdaSelect.Fill(dtResult)
' Rows after the first are dropped. An empty result leaves drRow as Nothing, so callers must check
' for Nothing before reading any field.
If (dtResult.Rows.Count > 0) Then
drRow = DirectCast(dtResult.Rows(0), clsDbOPERATOR.clsDrOPERATOR)
End If
End Using
End Using
End Using
' The row is returned after the command, adapter and table have been disposed by their Using
' blocks.
Return drRow
Catch exp As System.Threading.ThreadAbortException
mthTrace.Exception(exp)
Throw
Catch exp As System.Exception
mthTrace.Exception(exp)
Throw New System.ApplicationException("clsDbOPERATOR.GetDataRow: Error retrieving data from table ""OPERATOR"": " & exp.Message, exp)
End Try
		End Using
End Function

#Region "Named Parameters : Generate overloaded function with named parameters"

    ''' <summary>
    ''' Applies the equality filter of the parameter overloads inside the transaction and returns
    ''' the first matching row or Nothing. When several rows match, only the first one the server
    ''' returns is kept.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDbOPERATOR.clsDrOPERATOR
        Using mthTrace As modPerformance.TraceObject = New modPerformance.TraceObject()
Try
Dim drRow As clsDbOPERATOR.clsDrOPERATOR = Nothing
Dim strSelect As String
Dim spParam As System.Data.SqlClient.SqlParameter
Dim alsArgs As System.Collections.Generic.List(Of String) = New System.Collections.Generic.List(Of String)()
strSelect = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], " &
			"[fldOperatorTimeoutMinutes] " &
			"FROM [OPERATOR]"
For Each spParam In aspParams
If spParam.ParameterName.StartsWith("@") = False Then
Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
End If
alsArgs.Add("[" & spParam.ParameterName.Trim(New Char(){"@"c}) & "] = " & spParam.ParameterName)
Next
If alsArgs.Count > 0 Then
strSelect = strSelect & " WHERE " & Join(alsArgs.ToArray, " AND ")
End If
' As in the overload without parameters, the command joins stTransaction, so the read takes part
' in the caller's transaction.
Using scmSelect As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
scmSelect.CommandTimeout = 5
scmSelect.Parameters.AddRange(aspParams)
Using sdaSelect As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scmSelect)
Using dtResult As clsDbOPERATOR.clsDtOPERATOR = New clsDbOPERATOR.clsDtOPERATOR()
sdaSelect.Fill(dtResult)
If (dtResult.Rows.Count > 0) Then
drRow = DirectCast(dtResult.Rows(0), clsDbOPERATOR.clsDrOPERATOR)
End If
End Using
End Using
End Using
Return drRow
Catch exp As System.Threading.ThreadAbortException
mthTrace.Exception(exp)
Throw
Catch exp As System.Exception
mthTrace.Exception(exp)
Throw New System.ApplicationException("clsDbOPERATOR.GetDataRow: Error retrieving data from table ""OPERATOR"": " & exp.Message, exp)
End Try
		End Using
End Function

    ''' <summary>
    ''' Uses the LIKE-or-equality rule inside the transaction and returns a single row. A pattern
    ''' such as "A%" may match many operators, but only the first row read is returned.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDbOPERATOR.clsDrOPERATOR
        Using mthTrace As modPerformance.TraceObject = New modPerformance.TraceObject()
Try
Dim drRow As clsDbOPERATOR.clsDrOPERATOR = Nothing
Dim strSelect As String
Dim spParam As System.Data.SqlClient.SqlParameter
Dim alsArgs As System.Collections.Generic.List(Of String) = New System.Collections.Generic.List(Of String)()
strSelect = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], " &
			"[fldOperatorTimeoutMinutes] " &
			"FROM [OPERATOR]"
For Each spParam In aspParams
If spParam.ParameterName.StartsWith("@") = False Then
Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
End If
If TypeOf spParam.Value Is String Then
alsArgs.Add("[" & spParam.ParameterName.Trim(New Char(){"@"c}) & "] LIKE " & spParam.ParameterName)
Else
alsArgs.Add("[" & spParam.ParameterName.Trim(New Char(){"@"c}) & "] = " & spParam.ParameterName)
End If
Next
If alsArgs.Count > 0 Then
strSelect = strSelect & " WHERE " & Join(alsArgs.ToArray, " AND ")
End If
Using scmSelect As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
scmSelect.CommandTimeout = 5
scmSelect.Parameters.AddRange(aspParams)
Using sdaSelect As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scmSelect)
Using dtResult As clsDbOPERATOR.clsDtOPERATOR = New clsDbOPERATOR.clsDtOPERATOR()
' The typed table receives every matching row, even though only one of them is used below.
sdaSelect.Fill(dtResult)
If (dtResult.Rows.Count > 0) Then
' The cast depends on the typed table producing clsDrOPERATOR rows, as in the other GetDataRow
' forms.
drRow = DirectCast(dtResult.Rows(0), clsDbOPERATOR.clsDrOPERATOR)
End If
End Using
End Using
End Using
Return drRow
Catch exp As System.Threading.ThreadAbortException
mthTrace.Exception(exp)
Throw
Catch exp As System.Exception
mthTrace.Exception(exp)
Throw New System.ApplicationException("clsDbOPERATOR.GetDataRow: Error retrieving data from table ""OPERATOR"": " & exp.Message, exp)
End Try
		End Using
End Function

#End Region

#End Region

End Class
