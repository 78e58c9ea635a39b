' Reads the CONFIG table through SqlClient and returns the result as a single typed row, a typed
' table or a typed data set. Each method opens its own connection from g_strConnectionString and
' builds one SELECT of the three columns. It runs that SELECT through a SqlDataAdapter with a
' 5-second timeout, and the Using blocks dispose the connection, command and adapter before the
' method returns. Filters come either from one key bound as @fldConfigKey or from caller-supplied
' SqlParameters whose names become column names, and the Like variants compare string values with
' LIKE. Sort variants check the ORDER BY text against g_strOrderByColumnListPattern before adding
' it to the SQL. Every method reports failures to a TraceObject and rethrows them: a thread abort
' unchanged, anything else wrapped in an ApplicationException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Partial Public Class clsDbCONFIG
    
    ''' <summary>
    ''' Returns the first row of an unfiltered query, or Nothing when CONFIG is empty. The query has
    ''' no ORDER BY, so when the table holds more than one row, which row comes first is whatever
    ''' the server sends first.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrCONFIG
        ' The TraceObject's Using encloses the Try and the Return, so it ends after the result is
        ' chosen or after an exception leaves the method, and both catch blocks pass the exception
        ' to it first.
        Using objTrace As New modPerformance.TraceObject
            Dim drCONFIG As clsDrCONFIG = Nothing
            Try
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
                Using cnCONFIG As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    cnCONFIG.Open()
                    Using cmdCONFIG As New SqlClient.SqlCommand(strSQL, cnCONFIG)
                        ' CommandTimeout is in seconds. A query running longer than 5 seconds
                        ' raises a SqlException, which the general catch below wraps like any
                        ' other failure.
                        cmdCONFIG.CommandTimeout = 5
                        Using adCONFIG As New Data.SqlClient.SqlDataAdapter(cmdCONFIG)
                            Using dtCONFIG As New clsDtCONFIG
                                ' The connection is already open, so Fill leaves it open
                                ' afterwards, and the Close and the Using below end it.
                                adCONFIG.Fill(dtCONFIG)
                                If dtCONFIG.Rows.Count > 0 Then
                                    ' The first row is stored in drCONFIG so it can be returned
                                    ' after the Using blocks close. With zero rows, drCONFIG keeps
                                    ' its initial Nothing.
                                    drCONFIG = dtCONFIG.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    ' This line runs only on success. When an exception is thrown, the Using
                    ' disposal still closes the connection.
                    cnCONFIG.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException 
                ' This catch sits before the general one so a ThreadAbortException is logged and
                ' rethrown as is instead of being wrapped. The runtime re-raises an abort at the
                ' end of a catch in any case.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception 
                objTrace.Exception(ex)
                ' Any other failure is wrapped: a failed open, a timeout, a rejected SQL text, or
                ' a bad parameter name thrown inside the Try. The message gets the original text
                ' appended, and the original is kept as InnerException, so callers need only catch
                ' ApplicationException.
                Throw New ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try
            ' Reached only when nothing was thrown, so Nothing here means zero rows matched, not
            ' that the query failed.
            Return drCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row matching every parameter by equality. Each parameter's name without
    ''' its '@' is taken as a column, and the conditions are ANDed. An empty array gives SQL with no
    ''' WHERE, and a call with no arguments at all binds to the parameterless overload above.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrCONFIG
        Using objTrace As New modPerformance.TraceObject
            Dim drCONFIG As clsDrCONFIG = Nothing
            Try
                Dim strWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
               
                '   Construct strSQL
                For Each spParam As SqlParameter In aspParams
                    ' The name must start with '@' because it serves twice: as the placeholder in
                    ' the SQL text and, once stripped, as the column name. A name that fails this
                    ' throws inside the Try, so the caller receives it wrapped in a second
                    ' ApplicationException.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim removes every leading and trailing '@', so "@fldConfigValue" yields
                    ' "[fldConfigValue] = @fldConfigValue". The stripped name must match a CONFIG
                    ' column, or the server rejects the query.
                    strWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                Next
                ' For example, parameters @fldConfigKey and @fldConfigValue give "... FROM
                ' [CONFIG] WHERE [fldConfigKey] = @fldConfigKey AND [fldConfigValue] =
                ' @fldConfigValue", and no parameters leave the SQL unchanged.
                If strWhere.Count > 0 Then strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")

                Using cnCONFIG As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    cnCONFIG.Open()
                    Using cmdCONFIG As New SqlClient.SqlCommand(strSQL, cnCONFIG)
                        cmdCONFIG.CommandTimeout = 5
                        ' The caller's SqlParameter objects are attached to the command itself, so
                        ' values travel as parameters, not as SQL text. ADO.NET lets a parameter
                        ' belong to only one command's collection, so pass new parameter objects
                        ' on each call.
                        cmdCONFIG.Parameters.AddRange(aspParams)
                        Using adCONFIG As New Data.SqlClient.SqlDataAdapter(cmdCONFIG)
                            Using dtCONFIG As New clsDtCONFIG
                                adCONFIG.Fill(dtCONFIG)
                                If dtCONFIG.Rows.Count > 0 Then
                                    drCONFIG = dtCONFIG.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    cnCONFIG.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException 
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception 
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try
            Return drCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Works like the parameter overload of GetDataRow except for string values, which are compared
    ''' with LIKE. The caller puts any % or _ wildcards inside the value itself, and the method
    ''' returns the first match or Nothing.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrCONFIG
        Using objTrace As New modPerformance.TraceObject
            Dim drCONFIG As clsDrCONFIG = Nothing
            Try
                Dim strWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
               
                '   Construct strSQL
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The operator depends only on the runtime type of Value. A String such as
                    ' "mail%" gives "[fldConfigKey] LIKE @fldConfigKey", while a number, a date,
                    ' DBNull or Nothing keeps "=".
                    If TypeOf spParam.Value Is String Then
                        strWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        strWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Mixed parameters are joined the same way, e.g. "WHERE [fldConfigKey] LIKE
                ' @fldConfigKey AND [fldConfigValue] = @fldConfigValue".
                If strWhere.Count > 0 Then strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")

                Using cnCONFIG As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    cnCONFIG.Open()
                    Using cmdCONFIG As New SqlClient.SqlCommand(strSQL, cnCONFIG)
                        cmdCONFIG.CommandTimeout = 5
                        cmdCONFIG.Parameters.AddRange(aspParams)
                        Using adCONFIG As New Data.SqlClient.SqlDataAdapter(cmdCONFIG)
                            Using dtCONFIG As New clsDtCONFIG
                                adCONFIG.Fill(dtCONFIG)
                                If dtCONFIG.Rows.Count > 0 Then
                                    drCONFIG = dtCONFIG.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    cnCONFIG.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException 
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception 
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try
            Return drCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Looks up the row whose fldConfigKey equals the given key and returns Nothing when no row
    ''' matches. The key is bound as a parameter, so its text never enters the SQL.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal strfldConfigKey As String) As clsDrCONFIG
        Using objTrace As New modPerformance.TraceObject
            Dim drCONFIG As clsDrCONFIG = Nothing
            Try
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"
                Using cnCONFIG As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    cnCONFIG.Open()
                    Using cmdCONFIG As New SqlClient.SqlCommand(strSQL, cnCONFIG)
                        cmdCONFIG.CommandTimeout = 5
                        ' AddWithValue types the parameter from the .NET String. A Nothing key
                        ' leaves the parameter with no value, which the server reports as a
                        ' missing parameter, so that call ends in an ApplicationException rather
                        ' than returning Nothing.
                        cmdCONFIG.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                        Using adCONFIG As New Data.SqlClient.SqlDataAdapter(cmdCONFIG)
                            Using dtCONFIG As New clsDtCONFIG
                                adCONFIG.Fill(dtCONFIG)
                                If dtCONFIG.Rows.Count > 0 Then
                                    drCONFIG = dtCONFIG.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    cnCONFIG.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException 
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception 
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try
            Return drCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Returns every CONFIG row as a typed table in server order. An empty CONFIG gives an empty
    ''' clsDtCONFIG, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtCONFIG
        Using objTrace As New modPerformance.TraceObject
            Dim dtCONFIG As clsDtCONFIG
            Try
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
                Using cnCONFIG As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    cnCONFIG.Open()
                    Using cmdCONFIG As New SqlClient.SqlCommand(strSQL, cnCONFIG)
                        cmdCONFIG.CommandTimeout = 5
                        Using adCONFIG As New Data.SqlClient.SqlDataAdapter(cmdCONFIG)
                            ' The table is created outside any Using, unlike in the GetDataRow
                            ' methods, because the table itself is the result and must outlive the
                            ' method.
                            dtCONFIG = New clsDtCONFIG
                            adCONFIG.Fill(dtCONFIG)
                        End Using
                    End Using
                    cnCONFIG.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException 
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception 
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try
            Return dtCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows sorted by strOrderBy. The sort text has to be pasted into the SQL because
    ''' column names in ORDER BY cannot be bound as parameters.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String) As clsDtCONFIG
        Using objTrace As New modPerformance.TraceObject
            Dim dtCONFIG As clsDtCONFIG
            Try
                ' Only a comma-separated list of column names, each plain or bracketed, optionally
                ' dotted and followed by ASC or DESC, is allowed. For example, "[fldConfigKey] DESC,
                ' fldConfigValue" passes, while quotes, semicolons, parentheses, '-', further words
                ' and an empty string fail. Nothing makes Regex.IsMatch throw
                ' ArgumentNullException. Both cases arise inside the Try, so
                ' callers get an ApplicationException with that exception inside. Column names are
                ' not checked here, so an unknown name fails at the server.
                If Not Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
                ' This query has no parameters, so the checked ORDER BY text is the only part of
                ' the SQL that varies between calls.
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG] ORDER BY " & strOrderBy
                Using cnCONFIG As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    cnCONFIG.Open()
                    Using cmdCONFIG As New SqlClient.SqlCommand(strSQL, cnCONFIG)
                        cmdCONFIG.CommandTimeout = 5
                        Using adCONFIG As New Data.SqlClient.SqlDataAdapter(cmdCONFIG)
                            dtCONFIG = New clsDtCONFIG
                            adCONFIG.Fill(dtCONFIG)
                        End Using
                    End Using
                    cnCONFIG.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException 
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception 
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try
            Return dtCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Builds the same equality WHERE as GetDataRow with parameters but returns every matching row,
    ''' not just the first. A call with no arguments binds to the parameterless GetDataTable, and an
    ''' explicit empty array returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtCONFIG
        Using objTrace As New modPerformance.TraceObject
            Dim dtCONFIG As clsDtCONFIG
            Try
                Dim strWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
               
                '   Construct strSQL
                For Each spParam As SqlParameter In aspParams
                    ' A wrong name throws before the connection opens, so a bad filter costs no
                    ' round trip.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    strWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                Next
                ' Example: one parameter named @fldConfigKey produces "... FROM [CONFIG] WHERE
                ' [fldConfigKey] = @fldConfigKey".
                If strWhere.Count > 0 Then strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")

                Using cnCONFIG As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    cnCONFIG.Open()
                    Using cmdCONFIG As New SqlClient.SqlCommand(strSQL, cnCONFIG)
                        cmdCONFIG.CommandTimeout = 5
                        ' Parameters are added after the SQL text is complete. Every placeholder
                        ' written into strWhere has its matching parameter here, because both come
                        ' from the same array.
                        cmdCONFIG.Parameters.AddRange(aspParams)
                        Using adCONFIG As New Data.SqlClient.SqlDataAdapter(cmdCONFIG)
                            dtCONFIG = New clsDtCONFIG
                            adCONFIG.Fill(dtCONFIG)
                        End Using
                    End Using
                    cnCONFIG.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException 
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception 
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try
            Return dtCONFIG
        End Using
    End Function

    Friend Shared Function GetDataTableSort(strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtCONFIG
        Using objTrace As New modPerformance.TraceObject
            Dim dtCONFIG As clsDtCONFIG
            Try
                Dim strWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
               
                '   Construct strSQL
                For Each spParam As SqlParameter In aspParams
                    ' Parameter names are checked before strOrderBy, so when both are wrong the
                    ' caller sees the parameter name error.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    strWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                Next
                If strWhere.Count > 0 Then strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")

                '   Order by clause
                If Not Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
                ' The check above runs before the connection opens, so a rejected clause
                ' never reaches the server.
                strSQL &= " ORDER BY " & strOrderBy

                Using cnCONFIG As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    cnCONFIG.Open()
                    Using cmdCONFIG As New SqlClient.SqlCommand(strSQL, cnCONFIG)
                        cmdCONFIG.CommandTimeout = 5
                        ' Only the WHERE placeholders need values, because the ORDER BY text
                        ' carries no parameters.
                        cmdCONFIG.Parameters.AddRange(aspParams)
                        Using adCONFIG As New Data.SqlClient.SqlDataAdapter(cmdCONFIG)
                            dtCONFIG = New clsDtCONFIG
                            adCONFIG.Fill(dtCONFIG)
                        End Using
                    End Using
                    cnCONFIG.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException 
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception 
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try
            Return dtCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows matching the filter, using LIKE for string values and "=" for all others,
    ''' with wildcards supplied by the caller inside the values.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtCONFIG
        Using objTrace As New modPerformance.TraceObject
            Dim dtCONFIG As clsDtCONFIG
            Try
                Dim strWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
               
                '   Construct strSQL
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A string without % or _ still goes through LIKE, so a value such as "a_b"
                    ' treats the underscore as a one-character wildcard, not as a literal.
                    If TypeOf spParam.Value Is String Then
                        strWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        strWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next
                If strWhere.Count > 0 Then strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")

                Using cnCONFIG As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    cnCONFIG.Open()
                    Using cmdCONFIG As New SqlClient.SqlCommand(strSQL, cnCONFIG)
                        cmdCONFIG.CommandTimeout = 5
                        ' As in the other filter methods, the caller's parameter objects become
                        ' the command's parameters and supply every placeholder in strWhere.
                        cmdCONFIG.Parameters.AddRange(aspParams)
                        Using adCONFIG As New Data.SqlClient.SqlDataAdapter(cmdCONFIG)
                            dtCONFIG = New clsDtCONFIG
                            adCONFIG.Fill(dtCONFIG)
                        End Using
                    End Using
                    cnCONFIG.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException 
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception 
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try
            Return dtCONFIG
        End Using
    End Function

    ''' <summary>
    ''' The LIKE filter with a checked sort. It returns every matching row in the requested order,
    ''' or an empty table when nothing matches.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtCONFIG
        Using objTrace As New modPerformance.TraceObject
            Dim dtCONFIG As clsDtCONFIG
            Try
                Dim strWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
               
                '   Construct strSQL
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        strWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        strWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next
                ' The WHERE is complete before the sort is checked, so a bad parameter name is
                ' reported ahead of a bad ORDER BY.
                If strWhere.Count > 0 Then strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")

                '   Order by clause
                If Not Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
                ' ORDER BY is appended after any WHERE, as SQL requires. With no parameters, the
                ' text becomes "... FROM [CONFIG] ORDER BY " followed by the checked clause.
                strSQL &= " ORDER BY " & strOrderBy

                Using cnCONFIG As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    cnCONFIG.Open()
                    Using cmdCONFIG As New SqlClient.SqlCommand(strSQL, cnCONFIG)
                        cmdCONFIG.CommandTimeout = 5
                        cmdCONFIG.Parameters.AddRange(aspParams)
                        Using adCONFIG As New Data.SqlClient.SqlDataAdapter(cmdCONFIG)
                            dtCONFIG = New clsDtCONFIG
                            adCONFIG.Fill(dtCONFIG)
                        End Using
                    End Using
                    cnCONFIG.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException 
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception 
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try
            Return dtCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows whose fldConfigKey equals the key, as a table that may be empty. A Nothing
    ''' key fails at the server, as in GetDataRow with a key.
    ''' </summary>
    Friend Shared Function GetDataTable(strfldConfigKey As String) As clsDtCONFIG
        Using objTrace As New modPerformance.TraceObject
            Dim dtCONFIG As clsDtCONFIG
            Try
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"
                Using cnCONFIG As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    cnCONFIG.Open()
                    Using cmdCONFIG As New SqlClient.SqlCommand(strSQL, cnCONFIG)
                        cmdCONFIG.CommandTimeout = 5
                        ' The parameter name here must match the placeholder in strSQL exactly, or
                        ' the server reports an undeclared variable.
                        cmdCONFIG.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                        Using adCONFIG As New Data.SqlClient.SqlDataAdapter(cmdCONFIG)
                            dtCONFIG = New clsDtCONFIG
                            adCONFIG.Fill(dtCONFIG)
                        End Using
                    End Using
                    cnCONFIG.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException 
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception 
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try
            Return dtCONFIG
        End Using
    End Function
    
    ''' <summary>
    ''' The key stays a parameter; only strOrderBy is pasted into the text, after the same check.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, strfldConfigKey As String) As clsDtCONFIG
        Using objTrace As New modPerformance.TraceObject
            Dim dtCONFIG As clsDtCONFIG
            Try
                ' The check runs before strSQL exists, so text that does not match the pattern
                ' never reaches the server. A Nothing strOrderBy also throws inside the Try and
                ' comes back wrapped.
                If Not Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
                ' Example: strOrderBy "fldConfigValue DESC" gives "... WHERE [fldConfigKey] =
                ' @fldConfigKey ORDER BY fldConfigValue DESC".
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey ORDER BY " & strOrderBy
                Using cnCONFIG As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    cnCONFIG.Open()
                    Using cmdCONFIG As New SqlClient.SqlCommand(strSQL, cnCONFIG)
                        cmdCONFIG.CommandTimeout = 5
                        cmdCONFIG.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                        Using adCONFIG As New Data.SqlClient.SqlDataAdapter(cmdCONFIG)
                            dtCONFIG = New clsDtCONFIG
                            adCONFIG.Fill(dtCONFIG)
                        End Using
                    End Using
                    cnCONFIG.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException 
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception 
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try
            Return dtCONFIG
        End Using
    End Function
    

    ''' <summary>
    ''' Returns all CONFIG rows inside a typed data set instead of a bare table, for callers that
    ''' need a DataSet.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsCONFIG
        Using objTrace As New modPerformance.TraceObject
            Dim dsCONFIG As clsDsCONFIG
            Try
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
                Using cnCONFIG As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    cnCONFIG.Open()
                    Using cmdCONFIG As New SqlClient.SqlCommand(strSQL, cnCONFIG)
                        cmdCONFIG.CommandTimeout = 5
                        Using adCONFIG As New Data.SqlClient.SqlDataAdapter(cmdCONFIG)
                            dsCONFIG = New clsDsCONFIG
                            ' Passing "CONFIG" makes Fill load the rows into the data set's table
                            ' of that name, which the adapter creates if the set does not already
                            ' define it.
                            adCONFIG.Fill(dsCONFIG, "CONFIG")
                        End Using
                    End Using
                    cnCONFIG.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException 
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception 
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try
            Return dsCONFIG
        End Using
    End Function

    ''' <summary>
    ''' Returns a sorted data set. strOrderBy passes the same check as in the table
    ''' methods before it is pasted into the SQL text.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsCONFIG
        Using objTrace As New modPerformance.TraceObject
            Dim dsCONFIG As clsDsCONFIG
            Try
                ' This is the same check as in the table sort methods, applied before the SQL text
                ' is built.
                If Not Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG] ORDER BY " & strOrderBy
                Using cnCONFIG As New Data.SqlClient.SqlConnection(g_strConnectionString)
                    cnCONFIG.Open()
                    Using cmdCONFIG As New SqlClient.SqlCommand(strSQL, cnCONFIG)
                        cmdCONFIG.CommandTimeout = 5
                        Using adCONFIG As New Data.SqlClient.SqlDataAdapter(cmdCONFIG)
                            dsCONFIG = New clsDsCONFIG
                            ' The rows go into the table named "CONFIG" in the server's sorted
                            ' order. The data set keeps that order until the caller changes it.
                            adCONFIG.Fill(dsCONFIG, "CONFIG")
                        End Using
                    End Using
                    cnCONFIG.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException 
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception 
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try
            Return dsCONFIG
        End Using
    End Function

End Class
