' Reads rows of the ACCESS table (fldAccessID, fldAccessDescription, fldAccessActive) into the
' typed classes clsDrACCESS, clsDtACCESS and clsDsACCESS. Each method builds one SELECT statement
' and may add a WHERE clause, built either from SqlParameter names or from a single ID. It may
' also append caller-supplied ORDER BY text, then fills the result through a SqlDataAdapter with a
' five-second timeout. GetRecordLike opens its own connection from g_strConnectionString, while
' every other method runs on the SqlConnection the caller passes in. Each method runs inside a
' TraceObject and logs failures through it. A ThreadAbortException is rethrown unchanged, and any
' other exception is wrapped in an ApplicationException that keeps the original as its inner
' exception.
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbACCESS

#Region " Retrieve Recordsets "
    ''' <summary>Retrieve a typed dataset from table ACCESS.</summary>
    ''' <returns>clsDsACCESS</returns>
    ''' <remarks>Filters records returns containing.</remarks>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsACCESS

        ' The TraceObject spans the whole call, including the Return, so it is disposed only after
        ' the dataset has been handed back or the exception has left the method.
        Using clsTrace As New TraceObject
            ' Assigned only inside the Try, and every failure path ends in a Throw, so the Return
            ' below runs only after Fill has completed.
            Dim dsResults As clsDsACCESS
            Try
                Dim strSQL As String
                Dim aspParameter As SqlParameter
                ' Collects one condition per parameter. The conditions are later joined with AND,
                ' so every extra parameter narrows the result further.
                Dim lstrWhere As New List(Of String)
                strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                ' An empty ParamArray skips this loop and leaves lstrWhere empty, so the statement
                ' then returns every row of ACCESS.
                For Each aspParameter In aspParams
                    ' This check runs before any connection is opened. The ApplicationException it
                    ' throws is inside the Try, so the general Catch below logs it and wraps it in
                    ' a second ApplicationException carrying the method prefix.
                    If Not aspParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
                    End If
                    ' String values become LIKE conditions, so callers can pass wildcard patterns
                    ' such as "%adm%". Every other value type, including Boolean, numbers and
                    ' DBNull, takes the equality branch.
                    If TypeOf aspParameter.Value Is String Then
                        ' The column name is the parameter name with '@' trimmed from both ends.
                        ' For example, "@fldAccessDescription" with value "A%" yields
                        ' "[fldAccessDescription] LIKE @fldAccessDescription", so each parameter
                        ' name must match a column name exactly.
                        lstrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & aspParameter.ParameterName)
                    Else
                        ' A non-string value is compared with "=". For example, "@fldAccessActive"
                        ' with True gives "[fldAccessActive] = @fldAccessActive".
                        lstrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & aspParameter.ParameterName)
                    End If
                Next
                ' Two parameters, @fldAccessActive = True and @fldAccessDescription = "A%", append
                ' " WHERE [fldAccessActive] = @fldAccessActive AND [fldAccessDescription] LIKE
                ' @fldAccessDescription". The values themselves travel as parameters and never
                ' appear in the SQL text.
                If lstrWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhere.ToArray, " AND ")
                ' Only this method creates its own connection. The Using closes and disposes it
                ' even when Fill throws, so the explicit Close below runs only on the success
                ' path.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        ' Five seconds, against the SqlCommand default of thirty. A slower query
                        ' raises a SqlException, which the general Catch logs and wraps.
                        cmdCommand.CommandTimeout = 5
                        ' The caller's SqlParameter objects are attached to this command. A
                        ' SqlParameter can belong to only one parameter collection, so each call
                        ' needs parameter objects that have not already been given to another
                        ' command.
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdCommand)
                            dsResults = New clsDsACCESS
                            ' Rows go into the dataset's table named "ACCESS", which is the name
                            ' under which callers find them in the typed dataset.
                            daAdapter.Fill(dsResults, "ACCESS")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                ' Every other failure, including the '@' check above, is logged and then wrapped.
                ' The new message keeps the original message text, and the original exception
                ' becomes InnerException.
                Throw New ApplicationException("clsDbACCESS.GetRecord: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
            Return dsResults
        End Using
    End Function

    ''' <summary>Retrieve typed datarow from table ACCESS.</summary>
    ''' <returns>clsDrACCESS</returns>
    Friend Overloads Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrACCESS

        Using clsTrace As New TraceObject
            ' Stays Nothing when the query returns no rows, and callers use this to detect an
            ' empty table.
            Dim drResults As clsDrACCESS = Nothing
            Try
                Dim strSQL As String
                strSQL = _
                    "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                    "FROM [ACCESS]"
                ' Runs on the caller's connection without opening or closing it.
                ' SqlDataAdapter.Fill opens a closed connection only for the fill and closes it
                ' again, while an already open connection stays open.
                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 5
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Using dtResults As New clsDtACCESS
                            daAdapter.Fill(dtResults)
                            ' Only the first row is kept. With no ORDER BY, the server decides
                            ' which row comes first when the table holds several.
                            If dtResults.Rows.Count > 0 Then
                                ' DirectCast needs the table's rows to be clsDrACCESS instances.
                                ' Any other row type raises InvalidCastException, which the
                                ' general Catch wraps.
                                drResults = DirectCast(dtResults.Rows(0), clsDrACCESS)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                ' Logged and wrapped like the other overloads, so callers see one
                ' ApplicationException type for every database or validation failure.
                Throw New ApplicationException("clsDbACCESS.GetDataRow: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
            Return drResults
        End Using
    End Function

    ''' <summary>Retrieve typed datarow from table ACCESS.</summary>
    ''' <returns>clsDrACCESS</returns>
    ''' <remarks>Filters records returned by the specified parameters.</remarks>
    Friend Overloads Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrACCESS

        Using clsTrace As New TraceObject
            ' Nothing is returned when no row satisfies all the equality conditions.
            Dim drResults As clsDrACCESS = Nothing
            Try
                Dim strSQL As String
                Dim aspParameter As SqlParameter
                Dim lstrWhere As New List(Of String)
                strSQL = _
                    "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                    "FROM [ACCESS]"
                ' Unlike the Like variants, every parameter here becomes an equality test whatever
                ' its value type. A string containing "%" is therefore matched literally, not as a
                ' pattern.
                For Each aspParameter In aspParams
                    ' A name without the leading '@' stops the call before the command is built,
                    ' and the general Catch wraps the resulting exception.
                    If Not aspParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
                    End If
                    ' For example, "@fldAccessID" with value 7 produces "[fldAccessID] =
                    ' @fldAccessID", and the value 7 is bound by the parameter itself.
                    lstrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & aspParameter.ParameterName)
                Next
                ' With no parameters, no WHERE is added and this overload returns the first row of
                ' the whole table.
                If lstrWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhere.ToArray, " AND ")
                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 5
                    ' The same parameter-ownership rule as GetRecordLike applies: these
                    ' SqlParameter objects cannot be passed on to another command afterwards.
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Using dtResults As New clsDtACCESS
                            daAdapter.Fill(dtResults)
                            ' When several rows match, the rest are dropped; only the first row
                            ' the server returns is handed back.
                            If dtResults.Rows.Count > 0 Then
                                drResults = DirectCast(dtResults.Rows(0), clsDrACCESS)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataRow: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
            Return drResults
        End Using
    End Function

    ''' <summary>Retrieve typed datarow from table ACCESS.</summary>
    ''' <returns>clsDrACCESS</returns>
    ''' <remarks>Filters records returned by the specified parameters.</remarks>
    Friend Overloads Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrACCESS

        Using clsTrace As New TraceObject
            ' Stays Nothing when no row matches any of the patterns or values.
            Dim drResults As clsDrACCESS = Nothing
            Try
                Dim strSQL As String
                Dim aspParameter As SqlParameter
                Dim lstrWhere As New List(Of String)
                strSQL = _
                    "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                    "FROM [ACCESS]"
                For Each aspParameter In aspParams
                    If Not aspParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
                    End If
                    ' Same rule as GetRecordLike: strings use LIKE and other values use "=". A
                    ' pattern "Read%" therefore selects rows whose column starts with "Read".
                    If TypeOf aspParameter.Value Is String Then
                        lstrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & aspParameter.ParameterName)
                    Else
                        lstrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & aspParameter.ParameterName)
                    End If
                Next
                ' Conditions are joined with AND, so a row must satisfy every pattern and every
                ' equality at once.
                If lstrWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhere.ToArray, " AND ")
                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 5
                    ' Parameters are added only after the SQL text is final. Their names must
                    ' match the placeholders written into lstrWhere.
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Using dtResults As New clsDtACCESS
                            daAdapter.Fill(dtResults)
                            ' LIKE patterns often match many rows, but only the first one returned
                            ' is kept and the rest are discarded.
                            If dtResults.Rows.Count > 0 Then
                                drResults = DirectCast(dtResults.Rows(0), clsDrACCESS)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataRow: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
            Return drResults
        End Using
    End Function

    ''' <summary>Retrieve typed datarow from table ACCESS.</summary>
    ''' <returns>clsDrACCESS</returns>
    Friend Overloads Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal lngfldAccessID As Long) As clsDrACCESS

        Using clsTrace As New TraceObject
            Dim drResults As clsDrACCESS = Nothing
            Try
                Dim strSQL As String
                ' The ID is the only filter and goes in as a parameter rather than being
                ' concatenated into the text.
                strSQL = _
                    "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                    "FROM [ACCESS] " & _
                    "WHERE [fldAccessID] = @fldAccessID"
                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 5
                    ' AddWithValue infers the SQL type from the Long argument, which maps to
                    ' bigint.
                    cmdCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        Using dtResults As New clsDtACCESS
                            daAdapter.Fill(dtResults)
                            ' An unknown ID gives Nothing. If more than one row shares the ID,
                            ' only the first is returned.
                            If dtResults.Rows.Count > 0 Then
                                drResults = DirectCast(dtResults.Rows(0), clsDrACCESS)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataRow: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
            Return drResults
        End Using
    End Function

    ''' <summary>Retrieve typed datatable from table ACCESS.</summary>
    ''' <returns>clsDtACCESS</returns>
    Friend Overloads Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtACCESS

        Using clsTrace As New TraceObject
            ' Unlike the row methods, an empty result still returns an empty clsDtACCESS rather
            ' than Nothing.
            Dim dtResults As clsDtACCESS
            Try
                Dim strSQL As String
                strSQL = _
                    "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                    "FROM [ACCESS]"
                ' Runs on the caller's connection; Fill opens and closes it only if it arrives
                ' closed.
                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 5
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        ' A new table is created on each call, so separate calls never share
                        ' result rows.
                        dtResults = New clsDtACCESS
                        daAdapter.Fill(dtResults)
                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
            Return dtResults
        End Using
    End Function

    ''' <summary>Retrieve typed datatable from table ACCESS.</summary>
    ''' <returns>clsDtACCESS</returns>
    Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtACCESS

        Using clsTrace As New TraceObject
            Dim dtResults As clsDtACCESS
            Try
                Dim strSQL As String
                ' strOrderBy is appended verbatim after ORDER BY, so it must be complete ordering
                ' text such as "[fldAccessDescription] DESC". An empty string leaves a bare ORDER
                ' BY, and the resulting SqlException is wrapped by the general Catch.
                strSQL = _
                    "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                    "FROM [ACCESS] " & _
                    "ORDER BY " & strOrderBy
                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 5
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        dtResults = New clsDtACCESS
                        ' Rows arrive in the order given by strOrderBy, and Fill adds them to the
                        ' table in that order.
                        daAdapter.Fill(dtResults)
                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
            Return dtResults
        End Using
    End Function

    ''' <summary>Retrieve typed datatable from table ACCESS.</summary>
    ''' <returns>clsDtACCESS</returns>
    ''' <remarks>Filters records returned by the specified parameters.</remarks>
    Friend Overloads Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtACCESS

        Using clsTrace As New TraceObject
            Dim dtResults As clsDtACCESS
            Try
                Dim strSQL As String
                Dim aspParameter As SqlParameter
                Dim lstrWhere As New List(Of String)
                strSQL = _
                    "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                    "FROM [ACCESS]"
                ' An empty ParamArray adds no conditions, so this overload then behaves like the
                ' unfiltered GetDataTable.
                For Each aspParameter In aspParams
                    If Not aspParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
                    End If
                    ' Every parameter becomes an equality test; for example, "@fldAccessActive"
                    ' with False keeps only the inactive rows.
                    lstrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & aspParameter.ParameterName)
                Next
                If lstrWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhere.ToArray, " AND ")
                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 5
                    ' The parameter objects end up owned by this command, so the caller must
                    ' create new ones for any further query.
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        dtResults = New clsDtACCESS
                        ' No match leaves the table empty rather than returning Nothing.
                        daAdapter.Fill(dtResults)
                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
            Return dtResults
        End Using
    End Function

    ''' <summary>Retrieve typed datatable from table ACCESS.</summary>
    ''' <returns>clsDtACCESS</returns>
    ''' <remarks>Filters records returned by the specified parameters.</remarks>
    Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtACCESS

        Using clsTrace As New TraceObject
            Dim dtResults As clsDtACCESS
            Try
                Dim strSQL As String
                Dim aspParameter As SqlParameter
                Dim lstrWhere As New List(Of String)
                strSQL = _
                    "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                    "FROM [ACCESS]"
                For Each aspParameter In aspParams
                    If Not aspParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
                    End If
                    ' Equality only, as in GetDataTable; the ordering text is the only difference.
                    lstrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & aspParameter.ParameterName)
                Next
                If lstrWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhere.ToArray, " AND ")
                ' ORDER BY must follow the WHERE clause, so it is appended only after the
                ' conditions have been joined. With no parameters the statement becomes "... FROM
                ' [ACCESS] ORDER BY " plus strOrderBy.
                strSQL &= " ORDER BY " & strOrderBy
                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 5
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        dtResults = New clsDtACCESS
                        daAdapter.Fill(dtResults)
                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
            Return dtResults
        End Using
    End Function

    ''' <summary>Retrieve typed datatable from table ACCESS.</summary>
    ''' <returns>clsDtACCESS</returns>
    ''' <remarks>Filters records returns containing.</remarks>
    Friend Overloads Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtACCESS

        Using clsTrace As New TraceObject
            Dim dtResults As clsDtACCESS
            Try
                Dim strSQL As String
                Dim aspParameter As SqlParameter
                Dim lstrWhere As New List(Of String)
                strSQL = _
                    "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                    "FROM [ACCESS]"
                For Each aspParameter In aspParams
                    If Not aspParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
                    End If
                    ' Strings become LIKE patterns and other values equality tests, so one call
                    ' can mix "@fldAccessDescription" = "%view%" with "@fldAccessActive" = True.
                    If TypeOf aspParameter.Value Is String Then
                        lstrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & aspParameter.ParameterName)
                    Else
                        lstrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & aspParameter.ParameterName)
                    End If
                Next
                ' Conditions are combined with AND; no OR search is possible through this method.
                If lstrWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhere.ToArray, " AND ")
                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 5
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        dtResults = New clsDtACCESS
                        ' Every matching row is kept here, unlike GetDataRowLike, which returns
                        ' only the first.
                        daAdapter.Fill(dtResults)
                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
            Return dtResults
        End Using
    End Function

    ''' <summary>Retrieve typed datatable from table ACCESS.</summary>
    ''' <returns>clsDtACCESS</returns>
    ''' <remarks>Filters records returns containing.</remarks>
    Friend Overloads Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtACCESS

        Using clsTrace As New TraceObject
            Dim dtResults As clsDtACCESS
            Try
                Dim strSQL As String
                Dim aspParameter As SqlParameter
                Dim lstrWhere As New List(Of String)
                strSQL = _
                    "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                    "FROM [ACCESS]"
                For Each aspParameter In aspParams
                    If Not aspParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
                    End If
                    ' Same LIKE-or-equals choice as GetDataTableLike, made per parameter from the
                    ' value's runtime type.
                    If TypeOf aspParameter.Value Is String Then
                        lstrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & aspParameter.ParameterName)
                    Else
                        lstrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & aspParameter.ParameterName)
                    End If
                Next
                If lstrWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhere.ToArray, " AND ")
                ' Appended after the joined conditions so the clause order stays SELECT, FROM,
                ' WHERE, ORDER BY.
                strSQL &= " ORDER BY " & strOrderBy
                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 5
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        dtResults = New clsDtACCESS
                        daAdapter.Fill(dtResults)
                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
            Return dtResults
        End Using
    End Function

    ''' <summary>Retrieve typed datatable from table ACCESS.</summary>
    ''' <returns>clsDtACCESS</returns>
    Friend Overloads Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal lngfldAccessID As Long) As clsDtACCESS

        Using clsTrace As New TraceObject
            Dim dtResults As clsDtACCESS
            Try
                Dim strSQL As String
                strSQL = _
                    "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                    "FROM [ACCESS] " & _
                    "WHERE [fldAccessID] = @fldAccessID"
                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 5
                    ' The Long becomes a bigint parameter, the same way as in the GetDataRow
                    ' overload that takes an ID.
                    cmdCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        dtResults = New clsDtACCESS
                        ' The table holds every row with this ID, or none when the ID does not
                        ' exist.
                        daAdapter.Fill(dtResults)
                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
            Return dtResults
        End Using
    End Function

    ''' <summary>Retrieve typed datatable from table ACCESS.</summary>
    ''' <returns>clsDtACCESS</returns>
    Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldAccessID As Long) As clsDtACCESS
        Using clsTrace As New TraceObject
            Dim dtResults As clsDtACCESS
            Try
                Dim strSQL As String
                ' ORDER BY follows the ID condition directly. It changes the result only when
                ' several rows share the same fldAccessID.
                strSQL = _
                    "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                    "FROM [ACCESS] " & _
                    "WHERE [fldAccessID] = @fldAccessID ORDER BY " & strOrderBy
                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 5
                    ' The ID is bound only after the full statement text, including the ordering,
                    ' is built.
                    cmdCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        dtResults = New clsDtACCESS
                        daAdapter.Fill(dtResults)
                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
            Return dtResults
        End Using
    End Function

    ''' <summary>Retrieve typed dataset from table ACCESS.</summary>
    ''' <returns>clsDsACCESS</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsACCESS

        Using clsTrace As New TraceObject
            Dim dsResults As clsDsACCESS
            Try
                Dim strSQL As String
                strSQL = _
                    "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                    "FROM [ACCESS]"
                ' Same query as the unfiltered GetDataTable, but the rows go into a new
                ' clsDsACCESS.
                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 5
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        dsResults = New clsDsACCESS
                        ' The table name "ACCESS" places the rows in the dataset's ACCESS table
                        ' instead of letting the adapter choose a default name.
                        daAdapter.Fill(dsResults, "ACCESS")
                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                ' Wrapped with the GetDataSet prefix so callers can tell a dataset failure from a
                ' table or row failure.
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
            Return dsResults
        End Using
    End Function

    ''' <summary>Retrieve typed dataset from table ACCESS.</summary>
    ''' <returns>clsDsACCESS</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsACCESS

        Using clsTrace As New TraceObject
            Dim dsResults As clsDsACCESS
            Try
                Dim strSQL As String
                ' strOrderBy is appended verbatim, so it must be valid ORDER BY text for the
                ' ACCESS columns.
                strSQL = _
                    "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                    "FROM [ACCESS] " & _
                    "ORDER BY " & strOrderBy
                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 5
                    Using daAdapter As New SqlDataAdapter(cmdCommand)
                        dsResults = New clsDsACCESS
                        ' The rows are filled in the requested order into the dataset's "ACCESS"
                        ' table, as in GetDataSet.
                        daAdapter.Fill(dsResults, "ACCESS")
                    End Using
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                ' Failures are logged and then wrapped, with the original exception kept as
                ' InnerException, as in every other method here.
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
            Return dsResults
        End Using
    End Function

#End Region

End Class
