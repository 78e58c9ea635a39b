' Reads rows of the DISCOUNTREASON table (ID, description and active flag) over a connection and
' optional transaction that the caller supplies, and returns them as a single typed row, a typed
' table or a typed dataset. Filters come in three forms: a Long ID bound as @fldDiscountResonID; a
' list of SqlParameters whose names double as column names and are joined with AND as equality
' tests; or the "Like" variants, which use LIKE for string values. The Sort variants pass the
' caller's ORDER BY text through CheckOrderBy while the SQL string is still being built, so the
' command is never created for rejected text. Each query method runs inside a TraceObject scope
' with a 5 second command timeout. It traces any failure and rethrows it wrapped in an
' ApplicationException that names the method, except thread aborts, which pass through unchanged.
' No method opens or closes the connection itself; SqlDataAdapter.Fill opens a closed connection
' and closes it again, and leaves an open one open.
Partial Public NotInheritable Class clsDbDISCOUNTREASON

    ''' <summary>
    ''' Screens caller-supplied ORDER BY text, which goes into the SQL as text rather than as a
    ''' parameter. Only a comma-separated list of column names, each plain or bracketed, optionally
    ''' dotted and followed by ASC or DESC, passes. So "[fldDiscountResonDescription] DESC,
    ''' fldDiscountResonID" is accepted, while anything else, such as a semicolon, quote,
    ''' parenthesis, dash or further word, throws before any SQL is run.
    ''' </summary>
    Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
        ' Nothing skips the pattern test and is returned unchanged, so only non-null text is
        ' screened here.
        If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            ' Every caller invokes this inside its own Try, so the caller sees this exception
            ' wrapped a second time, e.g. "clsDbDISCOUNTREASON.GetDataTable: Error retrieving data
            ' from table "DISCOUNTREASON": Invalid ORDER BY clause: x;".
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        Return strOrderBy
    End Function

    Friend Overloads Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, _
                                      ByVal stTransaction As SqlClient.SqlTransaction, _
                                      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrDISCOUNTREASON

        ' The Using disposes the trace scope on every exit path, including the rethrows in the
        ' Catch blocks below.
        Using toTrace As New TraceObject
            ' Stays Nothing unless the query returns at least one row, which is how callers tell
            ' "not found" apart from an error.
            Dim drRow As clsDrDISCOUNTREASON = Nothing

            Try
                ' Generate SQL statement.
                Dim sbSQL As New List(Of String)
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON]"
                ' This check sits inside the Try, so a bad name reaches the caller wrapped, as
                ' "clsDbDISCOUNTREASON.GetDataRow: Error retrieving data ...: Parameter name
                ' missing leading '@'. Parameter: x".
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name. The bracketed column and the
                    ' placeholder come from the same name, so each condition binds to its own
                    ' parameter, and only names, never values, go into the SQL text.
                    sbSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' Two parameters @a and @b give " WHERE [a] = @a AND [b] = @b", so a row must
                ' satisfy every condition. An empty list leaves the statement unfiltered.
                If sbSQL.Count > 0 Then strSQL &= " WHERE " & Join(sbSQL.ToArray, " AND ")

                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' The timeout is in seconds. A slower query raises a SqlException, which the
                    ' generic Catch below wraps.
                    cmdSelect.CommandTimeout = 5
                    ' The same objects that named the conditions supply the values. A SqlParameter
                    ' that still belongs to another command's collection makes AddRange throw, so
                    ' each call needs parameter objects not attached elsewhere.
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        Using dsDataset As New clsDtDISCOUNTREASON
                            daAdapter.Fill(dsDataset)
                            If dsDataset.Rows.Count > 0 Then
                                ' The cast relies on the typed table creating its rows as
                                ' clsDrDISCOUNTREASON. Only the first row is kept, and further
                                ' matches are ignored.
                                drRow = CType(dsDataset.Rows(0), clsDrDISCOUNTREASON)
                            End If
                        End Using
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' Skip any exceptions cause by ending the thread (e.g. Application.Exit)
                toTrace.Exception(exThread)
                ' A bare Throw keeps the original exception type and stack trace, so the abort is
                ' not turned into an ApplicationException.
                Throw
            Catch exError As Exception
                ' Trace and include extra data in the error message.
                toTrace.Exception(exError)
                ' The original exception is kept as InnerException, so the SQL error number and
                ' details remain reachable by the caller.
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataRow: Error retrieving data from table ""DISCOUNTREASON"": " & exError.Message, exError)
            End Try

            ' This line is reached only when the Try completed without an exception.
            Return drRow
        End Using
    End Function

    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, _
                                          ByVal stTransaction As SqlClient.SqlTransaction, _
                                          ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrDISCOUNTREASON

        Using toTrace As New TraceObject
            Dim drRow As clsDrDISCOUNTREASON = Nothing

            Try
                ' Generate SQL statement.
                Dim sbSQL As New List(Of String)
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The test is made on the runtime value, not on the parameter's DbType.
                    ' ("@fldDiscountResonDescription", "Loyal%") and ("@fldDiscountResonActive",
                    ' True) give "[fldDiscountResonDescription] LIKE @fldDiscountResonDescription
                    ' AND [fldDiscountResonActive] = @fldDiscountResonActive".
                    If TypeOf spParam.Value Is String Then
                        sbSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Every non-String value lands here, including Nothing and DBNull.Value.
                        ' Under SQL Server's default ANSI_NULLS setting, "= NULL" matches no rows.
                        sbSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If sbSQL.Count > 0 Then strSQL &= " WHERE " & Join(sbSQL.ToArray, " AND ")

                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        Using dsDataset As New clsDtDISCOUNTREASON
                            daAdapter.Fill(dsDataset)
                            If dsDataset.Rows.Count > 0 Then
                                ' Only the first row is returned, so with a wildcard that matches
                                ' several rows, which one comes back is not fixed without ORDER
                                ' BY.
                                drRow = CType(dsDataset.Rows(0), clsDrDISCOUNTREASON)
                            End If
                        End Using
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' Skip any exceptions cause by ending the thread (e.g. Application.Exit)
                toTrace.Exception(exThread)
                Throw
            Catch exError As Exception
                ' Trace and include extra data in the error message.
                toTrace.Exception(exError)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataRow: Error retrieving data from table ""DISCOUNTREASON"": " & exError.Message, exError)
            End Try

            Return drRow
        End Using
    End Function

    ''' <summary>
    ''' Looks up one row by its ID. Nothing means no row has that ID.
    ''' </summary>
    Friend Overloads Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, _
                                                ByVal stTransaction As SqlClient.SqlTransaction, _
                                                ByVal lngfldDiscountResonID As Long) As clsDrDISCOUNTREASON

        Using toTrace As New TraceObject
            Dim drRow As clsDrDISCOUNTREASON = Nothing

            Try
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON] WHERE [fldDiscountResonID] = @fldDiscountResonID"
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    ' The name must match the placeholder in strSQL exactly. AddWithValue infers
                    ' the parameter type from the Long, giving a bigint parameter.
                    cmdSelect.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        Using dtDataTable As New clsDtDISCOUNTREASON
                            daAdapter.Fill(dtDataTable)
                            If dtDataTable.Rows.Count > 0 Then
                                ' Only the first row is read, so if several rows share the ID, the
                                ' rest are dropped.
                                drRow = CType(dtDataTable.Rows(0), clsDrDISCOUNTREASON)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                ' Skip any exceptions cause by ending the thread (e.g. Application.Exit)
                toTrace.Exception(exThread)
                Throw
            Catch exError As Exception
                ' Trace and include extra data in the error message.
                toTrace.Exception(exError)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataRow: Error retrieving data from table ""DISCOUNTREASON"": " & exError.Message, exError)
            End Try

            ' Return value(s)
            Return drRow

        End Using
    End Function

    ''' <summary>
    ''' Returns every row of the table. An empty table gives an empty clsDtDISCOUNTREASON, not
    ''' Nothing.
    ''' </summary>
    Friend Overloads Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, _
                                                  ByVal stTransaction As SqlClient.SqlTransaction) As clsDtDISCOUNTREASON

        Using toTrace As New TraceObject
            Dim dtTable As clsDtDISCOUNTREASON

            Try
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON]"
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        ' The table is created here and is not disposed, so it passes to the
                        ' caller. The Return below is reached only after this assignment, because
                        ' every failure path throws.
                        dtTable = New clsDtDISCOUNTREASON
                        ' Fill adds rows to the table and returns the count, which is not used
                        ' here.
                        daAdapter.Fill(dtTable)
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' Skip any exceptions cause by ending the thread (e.g. Application.Exit)
                toTrace.Exception(exThread)
                Throw
            Catch exError As Exception
                ' Trace and include extra data in the error message.
                toTrace.Exception(exError)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & exError.Message, exError)
            End Try

            ' Return value(s)
            Return dtTable

        End Using
    End Function

    ''' <summary>
    ''' Returns all rows, sorted by caller-supplied text that CheckOrderBy has already screened.
    ''' </summary>
    Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                                      ByVal scConnection As SqlClient.SqlConnection, _
                                                      ByVal stTransaction As SqlClient.SqlTransaction) As clsDtDISCOUNTREASON

        Using toTrace As New TraceObject
            Dim dtTable As clsDtDISCOUNTREASON

            Try
                ' For example, "fldDiscountResonDescription DESC" gives "... FROM [DISCOUNTREASON]
                ' ORDER BY fldDiscountResonDescription DESC". CheckOrderBy throws here, before the
                ' command is created.
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON] ORDER BY " & CheckOrderBy(strOrderBy)
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        dtTable = New clsDtDISCOUNTREASON
                        daAdapter.Fill(dtTable)
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' Skip any exceptions cause by ending the thread (e.g. Application.Exit)
                toTrace.Exception(exThread)
                Throw
            Catch exError As Exception
                ' Trace and include extra data in the error message.
                toTrace.Exception(exError)
                ' The wrapped message names GetDataTable, so traces from this method share that
                ' prefix.
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & exError.Message, exError)
            End Try

            ' Return value(s)
            Return dtTable

        End Using
    End Function


    ''' <summary>
    ''' Returns all rows matching every parameter by equality. With no parameters, the result is the
    ''' same as the two-argument overload.
    ''' </summary>
    Friend Overloads Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, _
                                        ByVal stTransaction As SqlClient.SqlTransaction, _
                                        ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtDISCOUNTREASON

        Using toTrace As New TraceObject
            Dim dtTable As clsDtDISCOUNTREASON

            Try
                ' Generate SQL statement.
                Dim sbSQL As New List(Of String)
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Each parameter becomes "[column] = @column", as in the ParamArray
                    ' GetDataRow.
                    sbSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If sbSQL.Count > 0 Then strSQL &= " WHERE " & Join(sbSQL.ToArray, " AND ")

                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    ' The same attachment rule applies: the parameter objects must not still
                    ' belong to another command.
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        dtTable = New clsDtDISCOUNTREASON
                        daAdapter.Fill(dtTable)
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' Skip any exceptions cause by ending the thread (e.g. Application.Exit)
                toTrace.Exception(exThread)
                Throw
            Catch exError As Exception
                ' Trace and include extra data in the error message.
                toTrace.Exception(exError)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & exError.Message, exError)
            End Try

            ' Return value(s)
            Return dtTable

        End Using
    End Function
    Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                                      ByVal scConnection As SqlClient.SqlConnection, _
                                                      ByVal stTransaction As SqlClient.SqlTransaction, _
                                                      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtDISCOUNTREASON

        Using toTrace As New TraceObject
            Dim dtTable As clsDtDISCOUNTREASON

            Try
                ' Generate SQL statement.
                Dim sbSQL As New List(Of String)
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    sbSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If sbSQL.Count > 0 Then strSQL &= " WHERE " & Join(sbSQL.ToArray, " AND ")
                ' This runs after the parameter loop, so when both inputs are bad, the caller sees
                ' the '@' error, not the ORDER BY error.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        dtTable = New clsDtDISCOUNTREASON
                        daAdapter.Fill(dtTable)
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' Skip any exceptions cause by ending the thread (e.g. Application.Exit)
                toTrace.Exception(exThread)
                Throw
            Catch exError As Exception
                ' Trace and include extra data in the error message.
                toTrace.Exception(exError)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & exError.Message, exError)
            End Try

            ' Return value(s)
            Return dtTable

        End Using
    End Function
    ''' <summary>
    ''' Uses the same String/non-String split as GetDataRowLike but returns every matching row, not
    ''' just the first.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, _
                                            ByVal stTransaction As SqlClient.SqlTransaction, _
                                            ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtDISCOUNTREASON

        Using toTrace As New TraceObject
            Dim dtTable As clsDtDISCOUNTREASON

            Try
                ' Generate SQL statement.
                Dim sbSQL As New List(Of String)
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only a String value switches the condition to LIKE. A Nothing or DBNull
                    ' value falls to equality.
                    If TypeOf spParam.Value Is String Then
                        sbSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        sbSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If sbSQL.Count > 0 Then strSQL &= " WHERE " & Join(sbSQL.ToArray, " AND ")

                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        dtTable = New clsDtDISCOUNTREASON
                        ' When nothing matches, an empty typed table is returned.
                        daAdapter.Fill(dtTable)
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' Skip any exceptions cause by ending the thread (e.g. Application.Exit)
                toTrace.Exception(exThread)
                Throw
            Catch exError As Exception
                ' Trace and include extra data in the error message.
                toTrace.Exception(exError)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & exError.Message, exError)
            End Try

            ' Return value(s)
            Return dtTable

        End Using
    End Function
    Friend Overloads Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
                                                      ByVal scConnection As SqlClient.SqlConnection, _
                                                      ByVal stTransaction As SqlClient.SqlTransaction, _
                                                      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtDISCOUNTREASON

        Using toTrace As New TraceObject
            Dim dtTable As clsDtDISCOUNTREASON

            Try
                ' Generate SQL statement.
                Dim sbSQL As New List(Of String)
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        sbSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        sbSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If sbSQL.Count > 0 Then strSQL &= " WHERE " & Join(sbSQL.ToArray, " AND ")
                ' The sort text is screened only after every parameter name has passed its check.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    ' The parameters are attached after the text is complete; the placeholders in
                    ' strSQL are exactly their names.
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        dtTable = New clsDtDISCOUNTREASON
                        daAdapter.Fill(dtTable)
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' Skip any exceptions cause by ending the thread (e.g. Application.Exit)
                toTrace.Exception(exThread)
                Throw
            Catch exError As Exception
                ' Trace and include extra data in the error message.
                toTrace.Exception(exError)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & exError.Message, exError)
            End Try

            ' Return value(s)
            Return dtTable

        End Using
    End Function
    ''' <summary>
    ''' Runs the same ID query as GetDataRow(Long) but returns the whole table, so zero matches
    ''' gives an empty table rather than Nothing.
    ''' </summary>
    Friend Overloads Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, _
                                                  ByVal stTransaction As SqlClient.SqlTransaction, _
                                                  ByVal lngfldDiscountResonID As Long) As clsDtDISCOUNTREASON

        Using toTrace As New TraceObject
            Dim dtTable As clsDtDISCOUNTREASON

            Try
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON] WHERE [fldDiscountResonID] = @fldDiscountResonID"
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    ' Both the placeholder name and the bigint type inferred from the Long must
                    ' line up with the WHERE clause above.
                    cmdSelect.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        dtTable = New clsDtDISCOUNTREASON
                        daAdapter.Fill(dtTable)
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                ' Skip any exceptions cause by ending the thread (e.g. Application.Exit)
                toTrace.Exception(exThread)
                Throw
            Catch exError As Exception
                ' Trace and include extra data in the error message.
                toTrace.Exception(exError)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & exError.Message, exError)
            End Try

            ' Return value(s)
            Return dtTable

        End Using
    End Function
    ''' <summary>
    ''' Runs the ID filter with a screened sort. The ORDER BY only has an effect when more than one
    ''' row shares the ID.
    ''' </summary>
    Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                                      ByVal scConnection As SqlClient.SqlConnection, _
                                                      ByVal stTransaction As SqlClient.SqlTransaction, _
                                                      ByVal lngfldDiscountResonID As Long) As clsDtDISCOUNTREASON

        Using toTrace As New TraceObject
            Dim dtTable As clsDtDISCOUNTREASON

            Try
                ' CheckOrderBy is evaluated while this string is built, before the parameter is
                ' added or the command exists.
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON] WHERE [fldDiscountResonID] = @fldDiscountResonID ORDER BY " & CheckOrderBy(strOrderBy)
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    cmdSelect.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        dtTable = New clsDtDISCOUNTREASON
                        daAdapter.Fill(dtTable)
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                ' Skip any exceptions cause by ending the thread (e.g. Application.Exit)
                toTrace.Exception(exThread)
                Throw
            Catch exError As Exception
                ' Trace and include extra data in the error message.
                toTrace.Exception(exError)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & exError.Message, exError)
            End Try

            ' Return value(s)
            Return dtTable

        End Using
    End Function

    ''' <summary>
    ''' Loads every row into a new typed dataset, which passes to the caller undisposed.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, _
                                      ByVal stTransaction As SqlClient.SqlTransaction) As clsDsDISCOUNTREASON

        Using toTrace As New TraceObject
            Dim dsDataSet As clsDsDISCOUNTREASON

            Try
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON]"
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        dsDataSet = New clsDsDISCOUNTREASON
                        ' The table name sends the rows into the dataset table of that name. If
                        ' the dataset has no such table, Fill adds one.
                        daAdapter.Fill(dsDataSet, "DISCOUNTREASON")
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' Skip any exceptions cause by ending the thread (e.g. Application.Exit)
                toTrace.Exception(exThread)
                Throw
            Catch exError As Exception
                ' Trace and include extra data in the error message.
                toTrace.Exception(exError)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & exError.Message, exError)
            End Try

            ' Return value(s)
            Return dsDataSet

        End Using
    End Function

    ''' <summary>
    ''' Works like GetDataSet, with the rows sorted by screened ORDER BY text.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                          ByVal scConnection As SqlClient.SqlConnection, _
                                          ByVal stTransaction As SqlClient.SqlTransaction) As clsDsDISCOUNTREASON

        Using toTrace As New TraceObject
            Dim dsDataSet As clsDsDISCOUNTREASON

            Try
                ' A rejected sort text throws here, so no dataset is created.
                Dim strSQL As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON] ORDER BY " & CheckOrderBy(strOrderBy)
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        dsDataSet = New clsDsDISCOUNTREASON
                        ' Rows arrive in the ORDER BY sequence, and Fill appends them to the named
                        ' table in that order.
                        daAdapter.Fill(dsDataSet, "DISCOUNTREASON")
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' Skip any exceptions cause by ending the thread (e.g. Application.Exit)
                toTrace.Exception(exThread)
                Throw
            Catch exError As Exception
                ' Trace and include extra data in the error message.
                toTrace.Exception(exError)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & exError.Message, exError)
            End Try

            ' Return value(s)
            Return dsDataSet

        End Using
    End Function

End Class
