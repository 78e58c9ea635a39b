' Reads the three columns of the OperatorAccess table into typed row, table and data set objects.
' Each call opens its own connection from the global connection string and closes it before
' returning. Every method follows the same path: build a SELECT text, attach parameters, let a
' SqlDataAdapter fill a new typed table or data set, then return that object or its first row.
' Filters are either fixed to the operator code and access ID pair, or built from caller
' parameters whose names, minus the @, serve as column names. Any sort text must pass ValidOrderBy
' first. Failures are traced and rethrown wrapped in ApplicationException, except thread aborts,
' which are traced and rethrown unchanged.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbOperatorAccess

    ''' <summary>
    ''' Get strongly typed DataRow from table 'OperatorAccess'.
    ''' </summary>
    ''' <returns>clsDrOperatorAccess containing DataRow for a table row.</returns>
    ''' <remarks>
    ''' Throws exception if any SQL error occurs.
    ''' </remarks>
    Friend Shared Function GetDataRow() As clsDrOperatorAccess
        ' The trace object encloses the whole body, including the Return. Both catch handlers
        ' report to it before rethrowing, so every failure is recorded before it leaves the
        ' method.
        Using objTrace As New Global.GalneVan.modPerformance.TraceObject

            ' Stays Nothing when the query returns no rows, and that Nothing is what the caller
            ' then receives.
            Dim drResult As clsDrOperatorAccess = Nothing

            Try
                ' With no WHERE or ORDER BY, every row of the table is read into memory. The row
                ' kept is whichever the server returns first, and the rest are discarded.
                Const strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

                Using con As New System.Data.SqlClient.SqlConnection(Global.GalneVan.modGlobals.g_strConnectionString)
                    con.Open()

                    Using com As SqlCommand = New SqlCommand(strSQL, con)
                        ' The timeout is in seconds, twice the SqlCommand default of 30. A query
                        ' that runs longer raises a SqlException, which the general handler below
                        ' wraps.
                        com.CommandTimeout = 60

                        Using dad As SqlDataAdapter = New SqlDataAdapter(com)

                            Using dt As New clsDtOperatorAccess
                                ' Fill adds the result rows to the new typed table, matching
                                ' result columns to table columns by name.
                                dad.Fill(dt)

                                If dt.Rows.Count > 0 Then
                                    ' Only row 0 is kept. The typed table holding it is disposed
                                    ' when this Using block ends, but the row object itself is
                                    ' what the method returns.
                                    drResult = dt.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    ' Runs only on the success path. If anything above throws, disposal by the
                    ' enclosing Using closes the connection instead.
                    con.Close()
                End Using
            Catch exception As System.Threading.ThreadAbortException
                ' A thread abort is traced but not wrapped. The bare Throw re-raises the original
                ' exception with its stack trace, and this separate handler keeps it out of the
                ' general handler below.
                objTrace.Exception(exception)
                Throw

            Catch e As System.Exception
                objTrace.Exception(e)
                ' Any other failure, from opening the connection to filling the table, becomes an
                ' ApplicationException. Its message adds the table name, and the original is kept
                ' as InnerException, so callers only need to catch one exception type.
                Throw New System.ApplicationException("clsDbOperatorAccess.GetDataRow: Error retrieving data from table ""OperatorAccess"": " & e.Message, e)
            End Try

            ' Placed after the Try, so it is reached only when nothing threw. drResult is then
            ' either Nothing or the first row.
            Return drResult
        End Using
    End Function

    ''' <summary>
    ''' Gets the data row.
    ''' </summary>
    ''' <returns>clsDrOperatorAccess containing DataRow for a table row. null (Nothing) if no matching rows are found.</returns>
    ''' <remarks>Throws exception if any SQL error occurs.</remarks>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDrOperatorAccess
        Using objTrace As New Global.GalneVan.modPerformance.TraceObject

            Dim drResult As clsDrOperatorAccess = Nothing

            Try
                ' Collects one WHERE condition per parameter; they are later joined with AND.
                Dim asParts As New List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
                Dim p As SqlParameter
                ' An empty array leaves asParts empty, so the query is unfiltered. A Nothing array
                ' fails here and surfaces as the wrapped ApplicationException.
                For Each p In aspParams
                    ' This check runs inside the Try, so the exception is caught by the general
                    ' handler and rewrapped with the table message.
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    ' The column name is the parameter name with its @ characters trimmed, so each
                    ' parameter must be named after a column. For example, @fldAccessID gives
                    ' [fldAccessID] = @fldAccessID. A name that matches no column fails only when
                    ' the server runs the query.
                    asParts.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next
                If asParts.Count > 0 Then

                    ' Example: parameters @fldOperatorCode and @fldAccessID produce WHERE
                    ' [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID.
                    ' Conditions can only be combined with AND.
                    strSQL = strSQL & " WHERE " & Join(asParts.ToArray, " AND ")
                End If

                Using con As New System.Data.SqlClient.SqlConnection(Global.GalneVan.modGlobals.g_strConnectionString)
                    con.Open()

                    Using com As SqlCommand = New SqlCommand(strSQL, con)
                        com.CommandTimeout = 60
                        ' The caller's own SqlParameter objects are attached to this command, and
                        ' their names must match the placeholders written into the WHERE text
                        ' above.
                        com.Parameters.AddRange(aspParams)

                        Using dad As SqlDataAdapter = New SqlDataAdapter(com)

                            Using dt As New clsDtOperatorAccess
                                dad.Fill(dt)

                                If dt.Rows.Count > 0 Then
                                    ' When several rows match, only the first one returned is
                                    ' kept; no ORDER BY decides which.
                                    drResult = dt.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    con.Close()
                End Using
            Catch exception As System.Threading.ThreadAbortException
                objTrace.Exception(exception)
                Throw

            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New System.ApplicationException("clsDbOperatorAccess.GetDataRow: Error retrieving data from table ""OperatorAccess"": " & e.Message, e)
            End Try

            Return drResult
        End Using
    End Function

    ''' <summary>
    ''' Gets the data row like.
    ''' </summary>
    ''' <param name="aspParams">The asp params.</param>
    ''' <returns>clsDrOperatorAccess containing DataRow for a table row. null (Nothing) if no matching rows are found.</returns>
    ''' <remarks>Throws exception if any SQL error occurs.</remarks>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDrOperatorAccess
        Using objTrace As New Global.GalneVan.modPerformance.TraceObject

            Dim drResult As clsDrOperatorAccess = Nothing

            Try
                Dim asParts As New List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
                Dim p As SqlParameter
                For Each p In aspParams
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    ' The operator depends on the runtime type of each value. A String value gets
                    ' LIKE, so the caller supplies any % or _ wildcards; for example, "ab%"
                    ' matches any text starting with ab. Any other value, including DBNull, is
                    ' compared with =.
                    If TypeOf p.Value Is String Then
                        asParts.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        asParts.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next
                If asParts.Count > 0 Then

                    ' Mixed conditions are joined the same way. For example, a String value for
                    ' @fldOperatorCode and a Long for @fldAccessID give WHERE [fldOperatorCode]
                    ' LIKE @fldOperatorCode AND [fldAccessID] = @fldAccessID.
                    strSQL = strSQL & " WHERE " & Join(asParts.ToArray, " AND ")
                End If

                Using con As New System.Data.SqlClient.SqlConnection(Global.GalneVan.modGlobals.g_strConnectionString)
                    con.Open()

                    Using com As SqlCommand = New SqlCommand(strSQL, con)
                        com.CommandTimeout = 60
                        com.Parameters.AddRange(aspParams)

                        Using dad As SqlDataAdapter = New SqlDataAdapter(com)

                            Using dt As New clsDtOperatorAccess
                                dad.Fill(dt)

                                If dt.Rows.Count > 0 Then
                                    ' Several rows can match a LIKE pattern; only the first one
                                    ' returned is kept.
                                    drResult = dt.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    con.Close()
                End Using
            Catch exception As System.Threading.ThreadAbortException
                objTrace.Exception(exception)
                Throw

            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New System.ApplicationException("clsDbOperatorAccess.GetDataRow: Error retrieving data from table ""OperatorAccess"": " & e.Message, e)
            End Try

            Return drResult
        End Using
    End Function

    ''' <summary>
    ''' Get strongly typed DataRow from table 'OperatorAccess'.
    ''' </summary>
    ''' <returns>clsDrOperatorAccess containing DataRow for a table row.</returns>
    ''' <remarks>
    ''' Throws exception if any SQL error occurs.
    ''' </remarks>
    Friend Shared Function GetDataRow(ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64) As clsDrOperatorAccess
        Using objTrace As New Global.GalneVan.modPerformance.TraceObject

            Dim drResult As clsDrOperatorAccess = Nothing

            Try
                ' Filters on both key columns through fixed placeholders. The caller's values
                ' travel only as parameter values, never as SQL text.
                Const strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                Using con As New System.Data.SqlClient.SqlConnection(Global.GalneVan.modGlobals.g_strConnectionString)
                    con.Open()

                    Using com As SqlCommand = New SqlCommand(strSQL, con)
                        ' The two parameters added next take their SQL types from the argument
                        ' types: Int16 becomes smallint and Int64 becomes bigint.
                        com.CommandTimeout = 60

                        ' Param for '@fldOperatorCode'
                        com.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        ' Param for '@fldAccessID'
                        com.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                        Using dad As SqlDataAdapter = New SqlDataAdapter(com)

                            Using dt As New clsDtOperatorAccess
                                dad.Fill(dt)

                                If dt.Rows.Count > 0 Then
                                    ' Nothing is returned when no row has this operator code and
                                    ' access ID pair.
                                    drResult = dt.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    con.Close()
                End Using
            Catch exception As System.Threading.ThreadAbortException
                objTrace.Exception(exception)
                Throw

            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New System.ApplicationException("clsDbOperatorAccess.GetDataRow: Error retrieving data from table ""OperatorAccess"": " & e.Message, e)
            End Try

            Return drResult
        End Using
    End Function

    ''' <summary>
    ''' Get strongly typed DataTable from table 'OperatorAccess'.
    ''' </summary>
    ''' <returns>clsDtOperatorAccess containing DataTable for a table.</returns>
    ''' <remarks>Throws exception if any SQL error occurs.</remarks>
    Friend Shared Function GetDataTable() As clsDtOperatorAccess
        Using objTrace As New Global.GalneVan.modPerformance.TraceObject

            ' Left unassigned if anything fails. Both catch handlers always throw, so the Return
            ' never sees an unset value.
            Dim dtResult As clsDtOperatorAccess

            Try
                Const strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

                Using con As New System.Data.SqlClient.SqlConnection(Global.GalneVan.modGlobals.g_strConnectionString)
                    con.Open()

                    Using com As SqlCommand = New SqlCommand(strSQL, con)
                        com.CommandTimeout = 60

                        Using dad As SqlDataAdapter = New SqlDataAdapter(com)

                            ' A new typed table is made for each call and handed to the caller.
                            ' Unlike the row methods, it is not disposed here.
                            dtResult = New clsDtOperatorAccess
                            ' When no rows exist, the caller gets an empty table rather than
                            ' Nothing.
                            dad.Fill(dtResult)
                        End Using

                    End Using

                    con.Close()
                End Using
            Catch exception As System.Threading.ThreadAbortException
                objTrace.Exception(exception)
                Throw

            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New System.ApplicationException("clsDbOperatorAccess.GetDataTable: Error retrieving data from table ""OperatorAccess"": " & e.Message, e)
            End Try

            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Get strongly typed DataTable from table 'OperatorAccess'.
    ''' </summary>
    ''' <param name="strOrderBy">Indicates the order in which the rows should appear in the DataTable.</param>
    ''' <returns>clsDtOperatorAccess containing DataTable for a table.</returns>
    ''' <remarks>Throws exception if any SQL error occurs.</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtOperatorAccess
        Using objTrace As New Global.GalneVan.modPerformance.TraceObject

            Dim dtResult As clsDtOperatorAccess

            Try
                ' ValidOrderBy runs before any connection is opened. An empty or invalid sort
                ' string throws ArgumentException, which the general handler wraps, so callers see
                ' an ApplicationException. Valid text such as "fldAccessID DESC" is appended
                ' unchanged.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] ORDER BY " & ValidOrderBy(strOrderBy)

                Using con As New System.Data.SqlClient.SqlConnection(Global.GalneVan.modGlobals.g_strConnectionString)
                    con.Open()

                    Using com As SqlCommand = New SqlCommand(strSQL, con)
                        com.CommandTimeout = 60

                        Using dad As SqlDataAdapter = New SqlDataAdapter(com)

                            dtResult = New clsDtOperatorAccess
                            dad.Fill(dtResult)
                        End Using

                    End Using

                    con.Close()
                End Using
            Catch exception As System.Threading.ThreadAbortException
                objTrace.Exception(exception)
                Throw

            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New System.ApplicationException("clsDbOperatorAccess.GetDataTable: Error retrieving data from table ""OperatorAccess"": " & e.Message, e)
            End Try

            Return dtResult
        End Using
    End Function
    ''' <summary>
    ''' Returns every row whose columns equal the given parameter values, using the same
    ''' name-to-column rule as the parameter form of GetDataRow. An empty array returns the whole
    ''' table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDtOperatorAccess
        Using objTrace As New Global.GalneVan.modPerformance.TraceObject

            Dim dtResult As clsDtOperatorAccess

            Try
                Dim asParts As New List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
                Dim p As SqlParameter
                For Each p In aspParams
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    ' Each condition uses =, whatever the value's type. For example, a String
                    ' value must match the column exactly.
                    asParts.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next
                If asParts.Count > 0 Then

                    strSQL = strSQL & " WHERE " & Join(asParts.ToArray, " AND ")
                End If

                Using con As New System.Data.SqlClient.SqlConnection(Global.GalneVan.modGlobals.g_strConnectionString)
                    con.Open()

                    Using com As SqlCommand = New SqlCommand(strSQL, con)
                        com.CommandTimeout = 60
                        ' Attaches the parameters whose names were written into the WHERE text, so
                        ' each placeholder has a value when the query runs.
                        com.Parameters.AddRange(aspParams)

                        Using dad As SqlDataAdapter = New SqlDataAdapter(com)

                            dtResult = New clsDtOperatorAccess
                            ' All matching rows are kept. The table is empty, not Nothing, when
                            ' none match.
                            dad.Fill(dtResult)
                        End Using

                    End Using

                    con.Close()
                End Using
            Catch exception As System.Threading.ThreadAbortException
                objTrace.Exception(exception)
                Throw

            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New System.ApplicationException("clsDbOperatorAccess.GetDataTable: Error retrieving data from table ""OperatorAccess"": " & e.Message, e)
            End Try

            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Get strongly typed DataTable from table 'OperatorAccess'.
    ''' </summary>
    ''' <returns>clsDtOperatorAccess containing DataTable for a table.</returns>
    ''' <remarks>Throws exception if any SQL error occurs.</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDtOperatorAccess
        Using objTrace As New Global.GalneVan.modPerformance.TraceObject

            Dim dtResult As clsDtOperatorAccess

            Try
                Dim asParts As New List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
                Dim p As SqlParameter
                For Each p In aspParams
                    ' A name without a leading @ stops the method before any SQL runs, and the
                    ' failure is rewrapped by the general handler.
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    asParts.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next
                If asParts.Count > 0 Then

                    strSQL = strSQL & " WHERE " & Join(asParts.ToArray, " AND ")
                End If

                ' ORDER BY is appended after the WHERE clause, as SQL requires. Example: WHERE
                ' [fldAccessID] = @fldAccessID ORDER BY fldOperatorCode ASC. The sort text is
                ' validated only after the parameter loop has finished.
                strSQL = strSQL & " ORDER BY " & ValidOrderBy(strOrderBy)

                Using con As New System.Data.SqlClient.SqlConnection(Global.GalneVan.modGlobals.g_strConnectionString)
                    con.Open()

                    Using com As SqlCommand = New SqlCommand(strSQL, con)
                        com.CommandTimeout = 60
                        com.Parameters.AddRange(aspParams)

                        Using dad As SqlDataAdapter = New SqlDataAdapter(com)

                            dtResult = New clsDtOperatorAccess
                            dad.Fill(dtResult)
                        End Using

                    End Using

                    con.Close()
                End Using
            Catch exception As System.Threading.ThreadAbortException
                objTrace.Exception(exception)
                Throw

            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New System.ApplicationException("clsDbOperatorAccess.GetDataTable: Error retrieving data from table ""OperatorAccess"": " & e.Message, e)
            End Try

            Return dtResult
        End Using
    End Function
    ''' <summary>
    ''' Returns every matching row, with String values compared by LIKE and all other values by =,
    ''' as in GetDataRowLike. An empty array returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDtOperatorAccess
        Using objTrace As New Global.GalneVan.modPerformance.TraceObject

            Dim dtResult As clsDtOperatorAccess

            Try
                Dim asParts As New List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
                Dim p As SqlParameter
                For Each p In aspParams
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    ' The choice is made per parameter. A String value of "%" matches every
                    ' non-null value in that column.
                    If TypeOf p.Value Is String Then
                        asParts.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        asParts.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next
                If asParts.Count > 0 Then

                    strSQL = strSQL & " WHERE " & Join(asParts.ToArray, " AND ")
                End If

                Using con As New System.Data.SqlClient.SqlConnection(Global.GalneVan.modGlobals.g_strConnectionString)
                    con.Open()

                    Using com As SqlCommand = New SqlCommand(strSQL, con)
                        com.CommandTimeout = 60
                        ' The values are bound as parameters, so wildcards take effect only
                        ' through LIKE, never by changing the SQL text.
                        com.Parameters.AddRange(aspParams)

                        Using dad As SqlDataAdapter = New SqlDataAdapter(com)

                            dtResult = New clsDtOperatorAccess
                            dad.Fill(dtResult)
                        End Using

                    End Using

                    con.Close()
                End Using
            Catch exception As System.Threading.ThreadAbortException
                objTrace.Exception(exception)
                Throw

            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New System.ApplicationException("clsDbOperatorAccess.GetDataTable: Error retrieving data from table ""OperatorAccess"": " & e.Message, e)
            End Try

            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Gets the data table like Sort.
    ''' </summary>
    ''' <param name="strOrderBy">The str order by.</param>
    ''' <param name="aspParams">The asp params.</param>
    ''' <returns>Throws exception if any SQL error occurs.</returns>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDtOperatorAccess
        Using objTrace As New Global.GalneVan.modPerformance.TraceObject

            Dim dtResult As clsDtOperatorAccess

            Try
                Dim asParts As New List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"
                Dim p As SqlParameter
                For Each p In aspParams
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    If TypeOf p.Value Is String Then
                        ' LIKE conditions follow the same rule as GetDataTableLike, and the sort
                        ' order is added after them.
                        asParts.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        asParts.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next
                If asParts.Count > 0 Then

                    strSQL = strSQL & " WHERE " & Join(asParts.ToArray, " AND ")
                End If

                ' The sort text is checked after the WHERE clause is built. An invalid sort still
                ' throws before any connection is opened.
                strSQL = strSQL & " ORDER BY " & ValidOrderBy(strOrderBy)

                Using con As New System.Data.SqlClient.SqlConnection(Global.GalneVan.modGlobals.g_strConnectionString)
                    con.Open()

                    Using com As SqlCommand = New SqlCommand(strSQL, con)
                        com.CommandTimeout = 60
                        com.Parameters.AddRange(aspParams)

                        Using dad As SqlDataAdapter = New SqlDataAdapter(com)

                            dtResult = New clsDtOperatorAccess
                            ' The caller receives the filled table, ordered as requested, and
                            ' empty when nothing matches.
                            dad.Fill(dtResult)
                        End Using

                    End Using

                    con.Close()
                End Using
            Catch exception As System.Threading.ThreadAbortException
                objTrace.Exception(exception)
                Throw

            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New System.ApplicationException("clsDbOperatorAccess.GetDataTable: Error retrieving data from table ""OperatorAccess"": " & e.Message, e)
            End Try

            Return dtResult
        End Using
    End Function


    ''' <summary>
    ''' Get strongly typed DataTable from table 'OperatorAccess'.
    ''' </summary>
    ''' <returns>clsDtOperatorAccess containing DataTable for a table.</returns>
    ''' <remarks>Throws exception if any SQL error occurs.</remarks>
    Friend Shared Function GetDataTable(ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64) As clsDtOperatorAccess
        Using objTrace As New Global.GalneVan.modPerformance.TraceObject

            Dim dtResult As clsDtOperatorAccess

            Try
                ' Fixed filter on the operator code and access ID pair. The result holds every row
                ' sharing that pair, or none.
                Const strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                Using con As New System.Data.SqlClient.SqlConnection(Global.GalneVan.modGlobals.g_strConnectionString)
                    con.Open()

                    Using com As SqlCommand = New SqlCommand(strSQL, con)
                        com.CommandTimeout = 60
                        ' Param for '@fldOperatorCode'
                        com.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        ' Param for '@fldAccessID'
                        com.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                        Using dad As SqlDataAdapter = New SqlDataAdapter(com)

                            dtResult = New clsDtOperatorAccess
                            ' Unlike GetDataRow with the same arguments, all matching rows are
                            ' returned in a table rather than only the first.
                            dad.Fill(dtResult)
                        End Using

                    End Using

                    con.Close()
                End Using
            Catch exception As System.Threading.ThreadAbortException
                objTrace.Exception(exception)
                Throw

            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New System.ApplicationException("clsDbOperatorAccess.GetDataTable: Error retrieving data from table ""OperatorAccess"": " & e.Message, e)
            End Try

            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Get strongly typed DataTable from table 'OperatorAccess'.
    ''' </summary>
    ''' <param name="strOrderBy">Indicates the order in which the rows should appear in the DataTable.</param>
    ''' <returns>clsDtOperatorAccess containing DataTable for a table.</returns>
    ''' <remarks>Throws exception if any SQL error occurs.</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64) As clsDtOperatorAccess
        Using objTrace As New Global.GalneVan.modPerformance.TraceObject

            Dim dtResult As clsDtOperatorAccess

            Try
                ' The sort text is validated while the string is being built, before the
                ' connection opens. An invalid sort is wrapped like any other failure.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID ORDER BY " & ValidOrderBy(strOrderBy)

                Using con As New System.Data.SqlClient.SqlConnection(Global.GalneVan.modGlobals.g_strConnectionString)
                    con.Open()

                    Using com As SqlCommand = New SqlCommand(strSQL, con)
                        com.CommandTimeout = 60
                        ' Param for '@fldOperatorCode'
                        com.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        ' Param for '@fldAccessID'
                        com.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                        Using dad As SqlDataAdapter = New SqlDataAdapter(com)

                            dtResult = New clsDtOperatorAccess
                            ' Rows come back in the requested order within the matching pair.
                            dad.Fill(dtResult)
                        End Using

                    End Using

                    con.Close()
                End Using
            Catch exception As System.Threading.ThreadAbortException
                objTrace.Exception(exception)
                Throw

            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New System.ApplicationException("clsDbOperatorAccess.GetDataTable: Error retrieving data from table ""OperatorAccess"": " & e.Message, e)
            End Try

            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Get strongly typed DataSet from table 'OperatorAccess'.
    ''' </summary>
    ''' <remarks>Throws exception if any SQL error occurs.</remarks>
    Friend Shared Function GetDataSet() As clsDsOperatorAccess
        Using objTrace As New Global.GalneVan.modPerformance.TraceObject

            Dim dsResult As clsDsOperatorAccess

            Try
                ' Reads the whole table unfiltered and unsorted, like the parameterless
                ' GetDataTable, but into a data set.
                Const strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OperatorAccess]"

                Using con As New System.Data.SqlClient.SqlConnection(Global.GalneVan.modGlobals.g_strConnectionString)
                    con.Open()

                    Using com As SqlCommand = New SqlCommand(strSQL, con)
                        com.CommandTimeout = 60

                        Using dad As SqlDataAdapter = New SqlDataAdapter(com)

                            dsResult = New clsDsOperatorAccess
                            ' The rows go into the data set's table named OperatorAccess. Fill
                            ' uses an existing table of that name and creates one only if the
                            ' typed data set has none.
                            dad.Fill(dsResult, "OperatorAccess")
                        End Using

                    End Using

                    con.Close()
                End Using
            Catch exception As System.Threading.ThreadAbortException
                objTrace.Exception(exception)
                Throw

            Catch e As System.Exception
                objTrace.Exception(e)
                Throw New System.ApplicationException("clsDbOperatorAccess.GetDataSet: Error retrieving data from table ""OperatorAccess"": " & e.Message, e)
            End Try

            ' The data set is handed to the caller undisposed, like the table results.
            Return dsResult
        End Using
    End Function

    ''' <summary>
    ''' Checks that a sort order only names columns of table 'OperatorAccess', each optionally followed by ASC or DESC.
    ''' </summary>
    ''' <param name="strOrderBy">The sort order to check.</param>
    ''' <returns>The sort order unchanged.</returns>
    ''' <remarks>Throws exception if the sort order contains anything else.</remarks>
    Private Shared Function ValidOrderBy(ByVal strOrderBy As String) As String
        ' The only column names accepted, compared case-insensitively. Square brackets around a
        ' name are allowed.
        Dim asColumns As String() = {"fldOperatorCode", "fldAccessID", "fldOperatorAccessGranted"}
        ' Nothing is treated as an empty string, which splits into one empty part and fails the
        ' check below, so a sort order is always required. Each comma-separated part is checked on
        ' its own.
        For Each strPart As String In If(strOrderBy, "").Split(","c)
            ' Splits only on spaces and drops empty entries, so several spaces between words are
            ' accepted.
            Dim asWords As String() = strPart.Trim.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            ' Rejects an empty part (for example from a trailing comma), more than two words, an
            ' unknown column, or a second word other than ASC or DESC in any case. Example:
            ' "[fldAccessID] desc, fldOperatorCode" passes, while "fldAccessID DESC NULLS" has
            ' three words and fails.
            If asWords.Length = 0 OrElse asWords.Length > 2 _
                OrElse Not asColumns.Contains(asWords(0).Trim("["c, "]"c), StringComparer.OrdinalIgnoreCase) _
                OrElse (asWords.Length = 2 AndAlso Not String.Equals(asWords(1), "ASC", StringComparison.OrdinalIgnoreCase) AndAlso Not String.Equals(asWords(1), "DESC", StringComparison.OrdinalIgnoreCase)) Then
                ' The message holds the whole original string, not just the part that failed.
                Throw New ArgumentException("Invalid sort order: " & strOrderBy)
            End If
        Next
        ' Returned exactly as given, with brackets, case and spacing kept. The checks above pass
        ' only column names, brackets, ASC, DESC, whitespace and commas.
        Return strOrderBy
    End Function


End Class
