' Builds SELECT queries against the ACCESS table, which has columns fldAccessID,
' fldAccessDescription and fldAccessActive, and returns the rows either in a clsDtACCESS table or
' in a clsDsACCESS set under the table name "ACCESS". Filters come in one of two forms. One is a
' single Long key bound to @fldAccessID. The other is a ParamArray of SqlParameter objects whose
' names, minus the '@', become column names in an AND-joined WHERE clause. Sort variants check the
' caller's ORDER BY text against g_strOrderByColumnListPattern before appending it. Every method
' opens its own connection from g_strConnectionString, runs inside a modPerformance.TraceObject
' scope, and rethrows failures as an ApplicationException that carries the original as its inner
' exception.
Imports System.Data.SqlClient
Imports System.Text


Partial Public NotInheritable Class clsDbACCESS

    ''' <summary>
    ''' Each parameter becomes one condition. A parameter whose Value is a String is compared with
    ''' LIKE, and any other value, including Nothing or DBNull, is compared with =. Wildcards are
    ''' never added, so the caller puts any % or _ into the value itself. With no parameters there
    ''' is no WHERE clause and every row of ACCESS is returned.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtACCESS
        ' The trace object is disposed when the function ends, whether it returns or throws, and
        ' both catch blocks pass it the exception before rethrowing.
        Using objTraceObject As New modPerformance.TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String
                strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                ' The parameter name serves two purposes. Stripped of its '@', it is written into
                ' the SQL as a bracketed column name. Unchanged, it is the placeholder that the
                ' same SqlParameter fills once it is added to the command. The two therefore
                ' always agree, but it also means the name must be a real column of ACCESS, or the
                ' server rejects the statement.
                For Each oParam As SqlParameter In aspParams
                    ' This throw is inside the Try, so the general handler below catches it. The
                    ' caller therefore gets an ApplicationException with the "Error retrieving
                    ' data" text, and this message is its inner exception.
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    ' Worked example: @fldAccessDescription = "Adm%" (a String) and
                    ' @fldAccessActive = True (a Boolean) produce "WHERE [fldAccessDescription]
                    ' LIKE @fldAccessDescription AND [fldAccessActive] = @fldAccessActive". The
                    ' type test looks at the boxed Value, not at the parameter's SqlDbType.
                    If TypeOf (oParam.Value) Is String Then
                        ' Trim removes '@' characters from both ends of the name, so
                        ' "@fldAccessDescription" becomes the column [fldAccessDescription].
                        lstWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
                    Else
                        lstWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                    End If
                Next

                ' Conditions are only ANDed together. There is no way to express OR here, so a
                ' caller who needs OR must call this method more than once or use another query.
                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' Returning from inside the nested Using blocks disposes the adapter, then the
                ' command, then the connection. Disposing the connection closes it, so it is
                ' released even though the return comes before the explicit Close.
                Using oDbConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    oDbConnection.Open()
                    Using oDbCommand As New SqlClient.SqlCommand(strSql, oDbConnection)
                        ' The timeout is five seconds. A query that runs longer raises a
                        ' SqlException, which reaches the caller wrapped in the
                        ' ApplicationException below.
                        oDbCommand.CommandTimeout = 5

                        ' The caller's own SqlParameter objects are attached to this command, not
                        ' copies. ADO.NET allows a parameter to belong to only one parameter
                        ' collection at a time, so passing the same instances to a second call
                        ' raises an exception.
                        oDbCommand.Parameters.AddRange(aspParams)
                        Using oDbDataAdapter As New SqlClient.SqlDataAdapter(oDbCommand)
                            Dim odt As New clsDtACCESS
                            ' Fill opens nothing here because the connection is already open. It
                            ' loads the result rows into the new typed table, and a query that
                            ' matches nothing returns an empty table rather than Nothing.
                            oDbDataAdapter.Fill(odt)
                            Return odt
                        End Using
                    End Using
                    oDbConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is recorded and then rethrown unchanged, so callers still see
                ' ThreadAbortException rather than the wrapper used for every other failure.
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                ' Every other failure is wrapped here. That includes connection errors, bad column
                ' names, timeouts and the '@' check. The server's message is appended to the text,
                ' and the original exception is kept as InnerException.
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works the same way as GetDataTableLike, with the same LIKE-for-strings rule and
    ''' empty-parameter behaviour, but adds an ORDER BY clause built from strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtACCESS
        Using objTraceObject As New modPerformance.TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String
                strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each oParam As SqlParameter In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    If TypeOf (oParam.Value) Is String Then
                        lstWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
                    Else
                        lstWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                    End If
                Next

                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' Only a comma-separated list of column names, each plain or bracketed, optionally
                ' dotted and followed by ASC or DESC, is accepted, and at least one name is required.
                ' "[fldAccessDescription] DESC, fldAccessID" passes, while text containing quotes,
                ' parentheses, semicolons, hyphens or further words is refused. A Nothing argument
                ' makes IsMatch throw ArgumentNullException, which the general handler wraps.
                If Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                ' The sort clause is appended after the WHERE clause, which gives the order SQL
                ' requires. It is validated before the connection is opened, so a rejected sort
                ' expression never reaches the server.
                strSql &= " ORDER BY " & strOrderBy

                Using oDbConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    oDbConnection.Open()
                    Using oDbCommand As New SqlClient.SqlCommand(strSql, oDbConnection)
                        oDbCommand.CommandTimeout = 5

                        oDbCommand.Parameters.AddRange(aspParams)
                        Using oDbDataAdapter As New SqlClient.SqlDataAdapter(oDbCommand)
                            Dim odt As New clsDtACCESS
                            oDbDataAdapter.Fill(odt)
                            Return odt
                        End Using
                    End Using
                    oDbConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Fetches the rows whose fldAccessID equals the given key. No row with that key yields an
    ''' empty table.
    ''' </summary>
    Friend Shared Function GetDataTable(lngfldAccessID As Long) As clsDtACCESS
        Using objTraceObject As New modPerformance.TraceObject
            Try
                Dim strSql As String
                strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] WHERE [fldAccessID] = @fldAccessID"

                Using oDbConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    oDbConnection.Open()
                    Using oDbCommand As New SqlClient.SqlCommand(strSql, oDbConnection)
                        oDbCommand.CommandTimeout = 5

                        ' AddWithValue infers the SQL type from the argument, so a Long is sent as
                        ' BigInt. The name here must match the @fldAccessID placeholder in the SQL
                        ' text exactly.
                        oDbCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                        Using oDbDataAdapter As New SqlClient.SqlDataAdapter(oDbCommand)
                            Dim odt As New clsDtACCESS
                            oDbDataAdapter.Fill(odt)
                            Return odt
                        End Using
                    End Using
                    oDbConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Key lookup with a caller-supplied sort. Unlike the ParamArray variants, the sort text is
    ''' checked before the SQL string is built, and the whole statement is assembled in one
    ''' expression.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, lngfldAccessID As Long) As clsDtACCESS
        Using objTraceObject As New modPerformance.TraceObject
            Try
                Dim strSql As String
                ' A sort expression that fails the pattern stops the method here, before any SQL
                ' exists. The wrapped exception then says "Error retrieving data" with this
                ' message inside it.
                If Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] WHERE [fldAccessID] = @fldAccessID ORDER BY " & strOrderBy

                Using oDbConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    oDbConnection.Open()
                    Using oDbCommand As New SqlClient.SqlCommand(strSql, oDbConnection)
                        oDbCommand.CommandTimeout = 5

                        oDbCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                        Using oDbDataAdapter As New SqlClient.SqlDataAdapter(oDbCommand)
                            Dim odt As New clsDtACCESS
                            oDbDataAdapter.Fill(odt)
                            Return odt
                        End Using
                    End Using
                    oDbConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns every row of ACCESS, unfiltered and in whatever order the server returns them,
    ''' packed into a clsDsACCESS set.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsACCESS
        Using objTraceObject As New modPerformance.TraceObject
            Try
                Dim strSql As String
                strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"

                Using oDbConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    oDbConnection.Open()
                    Using oDbCommand As New SqlClient.SqlCommand(strSql, oDbConnection)
                        oDbCommand.CommandTimeout = 5

                        Using oDbDataAdapter As New SqlClient.SqlDataAdapter(oDbCommand)
                            Dim ods As New clsDsACCESS
                            ' This overload of Fill names the target table "ACCESS", so the rows
                            ' land in the set's table of that name. Readers of the returned set
                            ' look the table up by that name.
                            oDbDataAdapter.Fill(ods, "ACCESS")
                            Return ods
                        End Using
                    End Using
                    oDbConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Like GetDataSet with no arguments, but ordered by the validated strOrderBy text, with no
    ''' WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsACCESS
        Using objTraceObject As New modPerformance.TraceObject
            Try
                Dim strSql As String
                If Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] ORDER BY " & strOrderBy

                Using oDbConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    oDbConnection.Open()
                    Using oDbCommand As New SqlClient.SqlCommand(strSql, oDbConnection)
                        oDbCommand.CommandTimeout = 5

                        Using oDbDataAdapter As New SqlClient.SqlDataAdapter(oDbCommand)
                            Dim ods As New clsDsACCESS
                            oDbDataAdapter.Fill(ods, "ACCESS")
                            Return ods
                        End Using
                    End Using
                    oDbConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters on equality only. Unlike the Like variants, a String value is also compared with =,
    ''' so "Adm%" matches only the literal text. No parameters means all rows.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsACCESS
        Using objTraceObject As New modPerformance.TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String
                strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each oParam As SqlParameter In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    ' There is no type test here: every parameter, whatever its Value, produces
                    ' "[column] = @column".
                    lstWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                Next

                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using oDbConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    oDbConnection.Open()
                    Using oDbCommand As New SqlClient.SqlCommand(strSql, oDbConnection)
                        oDbCommand.CommandTimeout = 5

                        oDbCommand.Parameters.AddRange(aspParams)
                        Using oDbDataAdapter As New SqlClient.SqlDataAdapter(oDbCommand)
                            Dim ods As New clsDsACCESS
                            oDbDataAdapter.Fill(ods, "ACCESS")
                            Return ods
                        End Using
                    End Using
                    oDbConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Equality filter plus sort. The WHERE clause is built first, and then the sort text is
    ''' validated and appended.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsACCESS
        Using objTraceObject As New modPerformance.TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String
                strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each oParam As SqlParameter In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    lstWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                Next

                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' The check runs after the WHERE text is built, but still before any connection
                ' work, so the only cost of a bad sort is the string building already done.
                If Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                strSql &= " ORDER BY " & strOrderBy

                Using oDbConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    oDbConnection.Open()
                    Using oDbCommand As New SqlClient.SqlCommand(strSql, oDbConnection)
                        oDbCommand.CommandTimeout = 5

                        oDbCommand.Parameters.AddRange(aspParams)
                        Using oDbDataAdapter As New SqlClient.SqlDataAdapter(oDbCommand)
                            Dim ods As New clsDsACCESS
                            oDbDataAdapter.Fill(ods, "ACCESS")
                            Return ods
                        End Using
                    End Using
                    oDbConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' The set-returning form of GetDataTableLike. Strings use LIKE and everything else uses =,
    ''' with the result placed in the "ACCESS" table of a new clsDsACCESS.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsACCESS
        Using objTraceObject As New modPerformance.TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String
                strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each oParam As SqlParameter In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    ' The same Value type test as in the table variants decides between LIKE and =
                    ' for each parameter.
                    If TypeOf (oParam.Value) Is String Then
                        lstWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
                    Else
                        lstWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                    End If
                Next

                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using oDbConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    oDbConnection.Open()
                    Using oDbCommand As New SqlClient.SqlCommand(strSql, oDbConnection)
                        oDbCommand.CommandTimeout = 5

                        oDbCommand.Parameters.AddRange(aspParams)
                        Using oDbDataAdapter As New SqlClient.SqlDataAdapter(oDbCommand)
                            Dim ods As New clsDsACCESS
                            oDbDataAdapter.Fill(ods, "ACCESS")
                            Return ods
                        End Using
                    End Using
                    oDbConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE-for-strings filter with a validated ORDER BY. The clauses are appended in
    ''' the order WHERE, then ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsACCESS
        Using objTraceObject As New modPerformance.TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String
                strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each oParam As SqlParameter In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    If TypeOf (oParam.Value) Is String Then
                        lstWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & oParam.ParameterName)
                    Else
                        lstWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                    End If
                Next

                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                If Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                strSql &= " ORDER BY " & strOrderBy

                Using oDbConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    oDbConnection.Open()
                    Using oDbCommand As New SqlClient.SqlCommand(strSql, oDbConnection)
                        oDbCommand.CommandTimeout = 5

                        oDbCommand.Parameters.AddRange(aspParams)
                        Using oDbDataAdapter As New SqlClient.SqlDataAdapter(oDbCommand)
                            Dim ods As New clsDsACCESS
                            oDbDataAdapter.Fill(ods, "ACCESS")
                            Return ods
                        End Using
                    End Using
                    oDbConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Key lookup that returns a set instead of a table. It runs the same SQL and binds the key the
    ''' same way as GetDataTable(Long).
    ''' </summary>
    Friend Shared Function GetDataSet(lngfldAccessID As Long) As clsDsACCESS
        Using objTraceObject As New modPerformance.TraceObject
            Try
                Dim strSql As String
                strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] WHERE [fldAccessID] = @fldAccessID"

                Using oDbConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    oDbConnection.Open()
                    Using oDbCommand As New SqlClient.SqlCommand(strSql, oDbConnection)
                        oDbCommand.CommandTimeout = 5

                        oDbCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                        Using oDbDataAdapter As New SqlClient.SqlDataAdapter(oDbCommand)
                            Dim ods As New clsDsACCESS
                            oDbDataAdapter.Fill(ods, "ACCESS")
                            Return ods
                        End Using
                    End Using
                    oDbConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Set-returning key lookup with a validated sort. The sort check again precedes both the SQL
    ''' text and the connection.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, lngfldAccessID As Long) As clsDsACCESS
        Using objTraceObject As New modPerformance.TraceObject
            Try
                Dim strSql As String
                If Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] WHERE [fldAccessID] = @fldAccessID ORDER BY " & strOrderBy

                Using oDbConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    oDbConnection.Open()
                    Using oDbCommand As New SqlClient.SqlCommand(strSql, oDbConnection)
                        oDbCommand.CommandTimeout = 5

                        oDbCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                        Using oDbDataAdapter As New SqlClient.SqlDataAdapter(oDbCommand)
                            Dim ods As New clsDsACCESS
                            oDbDataAdapter.Fill(ods, "ACCESS")
                            Return ods
                        End Using
                    End Using
                    oDbConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Runs the same keyed SELECT as GetDataSet(Long) and returns the rows in a set. Only the
    ''' method name in the error text differs. No matching row yields an empty "ACCESS" table rather
    ''' than Nothing.
    ''' </summary>
    Friend Shared Function GetRecord(lngfldAccessID As Long) As clsDsACCESS
        Using objTraceObject As New modPerformance.TraceObject
            Try
                Dim strSql As String
                strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] WHERE [fldAccessID] = @fldAccessID"

                Using oDbConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    oDbConnection.Open()
                    Using oDbCommand As New SqlClient.SqlCommand(strSql, oDbConnection)
                        oDbCommand.CommandTimeout = 5

                        ' The key is bound as a BigInt parameter, never concatenated into the SQL
                        ' text.
                        oDbCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                        Using oDbDataAdapter As New SqlClient.SqlDataAdapter(oDbCommand)
                            Dim ods As New clsDsACCESS
                            oDbDataAdapter.Fill(ods, "ACCESS")
                            Return ods
                        End Using
                    End Using
                    oDbConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                ' The wrapper text names GetRecord, which lets a log distinguish these failures
                ' from GetDataSet failures over the same query.
                Throw New ApplicationException("clsDbACCESS.GetRecord: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' The ParamArray form of GetRecord. It builds equality conditions exactly as
    ''' GetDataSet(ParamArray) does, and with no parameters it returns every row.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsACCESS
        Using objTraceObject As New modPerformance.TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String
                strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"
                For Each oParam As SqlParameter In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    ' Strings are not given LIKE here: every condition is an equality test on the
                    ' column named by the parameter.
                    lstWhere.Add("[" & oParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & oParam.ParameterName)
                Next

                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using oDbConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    oDbConnection.Open()
                    Using oDbCommand As New SqlClient.SqlCommand(strSql, oDbConnection)
                        oDbCommand.CommandTimeout = 5

                        oDbCommand.Parameters.AddRange(aspParams)
                        Using oDbDataAdapter As New SqlClient.SqlDataAdapter(oDbCommand)
                            Dim ods As New clsDsACCESS
                            oDbDataAdapter.Fill(ods, "ACCESS")
                            Return ods
                        End Using
                    End Using
                    oDbConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                ' The original exception, whether from the '@' check, the connection or the query,
                ' stays available as InnerException.
                Throw New ApplicationException("clsDbACCESS.GetRecord: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try
        End Using
    End Function


End Class
