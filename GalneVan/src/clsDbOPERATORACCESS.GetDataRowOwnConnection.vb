' Reads the OPERATORACCESS table, whose three columns are fldOperatorCode, fldAccessID and
' fldOperatorAccessGranted, and returns the result as a single typed row, a typed table or a typed
' data set. Each method builds its own SELECT text, opens a new connection from
' g_strConnectionString, fills through a SqlDataAdapter with a five-second timeout and closes the
' connection before returning. No state is shared between calls other than that global connection
' string. Filters come in three forms: no filter, the fixed pair of key values, or caller-supplied
' SqlParameters whose names become column conditions. Caller text that enters the SQL itself
' passes CheckParameterName or CheckOrderBy first. Any failure other than a thread abort goes to
' the trace object and is rethrown as an ApplicationException that wraps the original.
Imports System.Text.RegularExpressions
Imports GalneVan.modPerformance

Partial Public NotInheritable Class clsDbOPERATORACCESS

    '******************************************************************************
    'Procedure:     clsDbOPERATORACCESS.GetDataRow
    'Description:   Retrieve a single data row from table OPERATORACCESS
    '******************************************************************************
    Friend Overloads Shared Function GetDataRow() As clsDrOPERATORACCESS

        ' Returns the first row of the whole table, or Nothing when the table is empty. With no
        ' WHERE or ORDER BY, the server decides which row comes first, so callers cannot rely on
        ' getting a particular one. The trace object spans the whole call, including the Return,
        ' and sees every exception before it leaves.
        Using objTracer As New TraceObject()
            ' Stays Nothing unless the fill produces at least one row, so Nothing means "no row"
            ' rather than an error.
            Dim objDrOPERATORACCESS As clsDrOPERATORACCESS

            'set initial value
            objDrOPERATORACCESS = Nothing

            Try
                Dim strSQL As String

                'build SQL Select statement
                strSQL = "SELECT [fldOperatorCode], " & _
                                "[fldAccessID], " & _
                                "[fldOperatorAccessGranted] " & _
                            "FROM [OPERATORACCESS]"

                ' Each call opens its own connection and gives it up when this Using block ends,
                ' so no connection is held between calls or shared between threads.
                Using oconDatabase As New SqlClient.SqlConnection(g_strConnectionString)

                    oconDatabase.Open()

                    Using ocmdData As New SqlClient.SqlCommand(strSQL, oconDatabase)
                        ' The timeout is five seconds. A slower query raises a timeout exception,
                        ' which the general handler below wraps like any other failure.
                        ocmdData.CommandTimeout = 5

                        Using odaData As New SqlClient.SqlDataAdapter(ocmdData)
                            ' The typed table exists only for this call, and only the single row
                            ' taken from it leaves the method.
                            Using odtOPERATORACCESS As New clsDtOPERATORACCESS()
                                'load data table
                                odaData.Fill(odtOPERATORACCESS)

                                ' Checking the count avoids indexing Rows(0) on an empty table,
                                ' which would throw. An empty result simply leaves the return
                                ' value as Nothing.
                                If odtOPERATORACCESS.Rows.Count > 0 Then
                                    objDrOPERATORACCESS = odtOPERATORACCESS.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    ' On success the connection closes here. If anything above throws, leaving the
                    ' Using block still disposes the connection and so closes it.
                    oconDatabase.Close()
                End Using

            Catch te As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown unchanged, so the next handler does not
                ' turn it into an ApplicationException.
                objTracer.Exception(te)
                Throw

            Catch ex As Exception
                objTracer.Exception(ex)
                ' Every other failure, such as a connection error, a timeout or an SQL error, is
                ' logged and rethrown as an ApplicationException. The original becomes the
                ' InnerException and its message is appended, so callers need to catch only one
                ' exception type.
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataRow: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

            ' This line is reached only when no exception escaped, so the value is either a row or
            ' Nothing.
            Return objDrOPERATORACCESS
        End Using
    End Function


    '******************************************************************************
    'Procedure:     clsDbOPERATORACCESS.GetDataRow
    'Description:   Retrieve a single data row from table OPERATORACCESS
    '               according to the parameters given.
    '******************************************************************************
    Friend Overloads Shared Function GetDataRow(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDrOPERATORACCESS

        ' Returns the first row that matches all supplied parameters, each of which adds an
        ' equality condition on the column named after it. With an empty parameter list there is
        ' no WHERE clause, and the method reads the whole table just as the parameterless overload
        ' does.
        Using objTracer As New TraceObject()
            Dim objDrOPERATORACCESS As clsDrOPERATORACCESS

            'set initial value
            objDrOPERATORACCESS = Nothing

            Try
                Dim strSQL As String
                Dim sprmParameter As SqlClient.SqlParameter
                ' Collects one condition per parameter, in the order the parameters are given, to
                ' be joined with AND below.
                Dim aryWhere As New List(Of String)

                'build SQL Select statement
                strSQL = "SELECT [fldOperatorCode], " & _
                                "[fldAccessID], " & _
                                "[fldOperatorAccessGranted] " & _
                            "FROM [OPERATORACCESS]"

                For Each sprmParameter In aspParams
                    ' This check runs before CheckParameterName so that a missing '@' gets its own
                    ' message. Either failure throws inside the Try, so the general handler wraps
                    ' it again.
                    If Not sprmParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmParameter.ParameterName)
                    End If
                    ' The name goes into the SQL text itself rather than being sent as a value. It
                    ' must therefore consist only of word characters after the '@'.
                    CheckParameterName(sprmParameter.ParameterName)

                    ' For a parameter named "@fldAccessID", this adds "[fldAccessID] =
                    ' @fldAccessID". Trim removes just the leading '@', because CheckParameterName
                    ' allows no other. A name that is not a column of OPERATORACCESS passes these
                    ' checks but fails at the server.
                    aryWhere.Add("[" & sprmParameter.ParameterName.Trim("@"c) & "] = " & sprmParameter.ParameterName)
                Next

                'add WHERE clause to SQL statement
                If aryWhere.Count > 0 Then strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")

                'do query
                Using oconDatabase As New SqlClient.SqlConnection(g_strConnectionString)

                    oconDatabase.Open()

                    Using ocmdData As New SqlClient.SqlCommand(strSQL, oconDatabase)
                        ocmdData.CommandTimeout = 5
                        ' The caller's parameter objects are attached to this command, so their
                        ' values travel as parameters and never become part of the SQL text. A
                        ' SqlParameter can belong to only one parameter collection at a time.
                        ocmdData.Parameters.AddRange(aspParams)

                        Using odaData As New SqlClient.SqlDataAdapter(ocmdData)
                            Using odtOPERATORACCESS As New clsDtOPERATORACCESS()
                                'load data table
                                odaData.Fill(odtOPERATORACCESS)

                                ' When several rows match, only the first one the server returns
                                ' is kept; the rest are dropped.
                                If odtOPERATORACCESS.Rows.Count > 0 Then
                                    objDrOPERATORACCESS = odtOPERATORACCESS.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    oconDatabase.Close()
                End Using

            Catch te As Threading.ThreadAbortException
                objTracer.Exception(te)
                Throw

            Catch ex As Exception
                objTracer.Exception(ex)
                ' The inner exception carries the original error, including any raised by the name
                ' checks above.
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataRow: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

            Return objDrOPERATORACCESS
        End Using
    End Function


    '******************************************************************************
    'Procedure:     clsDbOPERATORACCESS.GetDataRowLike
    'Description:   Retrieve a single data row from table OPERATORACCESS
    '               according to the parameters given.
    '******************************************************************************
    Friend Overloads Shared Function GetDataRowLike(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDrOPERATORACCESS

        ' Works like GetDataRow with parameters, except that string-valued parameters are compared
        ' with LIKE. The caller therefore controls matching by placing wildcards such as % or _ in
        ' the value.
        Using objTracer As New TraceObject()
            Dim objDrOPERATORACCESS As clsDrOPERATORACCESS

            'set initial value
            objDrOPERATORACCESS = Nothing

            Try
                Dim strSQL As String
                Dim sprmParameter As SqlClient.SqlParameter
                Dim aryWhere As New List(Of String)

                'build SQL Select statement
                strSQL = "SELECT [fldOperatorCode], " & _
                                "[fldAccessID], " & _
                                "[fldOperatorAccessGranted] " & _
                            "FROM [OPERATORACCESS]"

                For Each sprmParameter In aspParams
                    If Not sprmParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmParameter.ParameterName)
                    End If
                    CheckParameterName(sprmParameter.ParameterName)

                    ' The operator follows the value's runtime type, not the column type. A String
                    ' value such as "ab%" gives "[col] LIKE @col", while an Int16, an Int64,
                    ' Nothing or DBNull gives "[col] = @col".
                    If TypeOf sprmParameter.Value Is String Then
                        aryWhere.Add("[" & sprmParameter.ParameterName.Trim("@"c) & "] LIKE " & sprmParameter.ParameterName)
                    Else
                        aryWhere.Add("[" & sprmParameter.ParameterName.Trim("@"c) & "] = " & sprmParameter.ParameterName)
                    End If
                Next

                'add WHERE clause to SQL statement
                If aryWhere.Count > 0 Then strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")

                'do query
                Using oconDatabase As New SqlClient.SqlConnection(g_strConnectionString)

                    oconDatabase.Open()

                    Using ocmdData As New SqlClient.SqlCommand(strSQL, oconDatabase)
                        ocmdData.CommandTimeout = 5
                        ' The pattern stays in the parameter value, so the server treats it as a
                        ' pattern and never as SQL text.
                        ocmdData.Parameters.AddRange(aspParams)

                        Using odaData As New SqlClient.SqlDataAdapter(ocmdData)
                            Using odtOPERATORACCESS As New clsDtOPERATORACCESS()
                                'load data table
                                odaData.Fill(odtOPERATORACCESS)

                                ' LIKE patterns can match many rows; only the first one in server
                                ' order is returned.
                                If odtOPERATORACCESS.Rows.Count > 0 Then
                                    objDrOPERATORACCESS = odtOPERATORACCESS.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    oconDatabase.Close()
                End Using

            Catch te As Threading.ThreadAbortException
                objTracer.Exception(te)
                Throw

            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataRow: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

            Return objDrOPERATORACCESS
        End Using
    End Function


    '******************************************************************************
    'Procedure:     clsDbOPERATORACCESS.GetDataRow
    'Description:   Retrieve a single row of data from table OPERATORACCESS
    '               according to the parameters given.
    '******************************************************************************
    Friend Overloads Shared Function GetDataRow(ByVal shtfldOperatorCode As System.Int16, _
                                                ByVal lngfldAccessID As System.Int64) As clsDrOPERATORACCESS

        ' Looks up a row by both fldOperatorCode and fldAccessID. The SQL text is fixed and the
        ' values are bound as named parameters, so no caller text reaches the statement.
        Using objTracer As New TraceObject()
            Dim objDrOPERATORACCESS As clsDrOPERATORACCESS

            'set initial value
            objDrOPERATORACCESS = Nothing

            Try
                Dim strSQL As String

                'build SQL Select statement
                strSQL = "SELECT [fldOperatorCode], " & _
                                "[fldAccessID], " & _
                                "[fldOperatorAccessGranted] " & _
                            "FROM [OPERATORACCESS] " & _
                            "WHERE [fldOperatorCode] = @fldOperatorCode AND " & _
                                    "[fldAccessID] = @fldAccessID"

                'do query
                Using oconDatabase As New SqlClient.SqlConnection(g_strConnectionString)

                    oconDatabase.Open()

                    Using ocmdData As New SqlClient.SqlCommand(strSQL, oconDatabase)
                        ocmdData.CommandTimeout = 5
                        ' AddWithValue infers the SQL type from the .NET type, so the Int16 is
                        ' sent as smallint and the Int64 as bigint. These names must match the
                        ' placeholders in the text above.
                        ocmdData.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        ocmdData.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                        Using odaData As New SqlClient.SqlDataAdapter(ocmdData)
                            Using odtOPERATORACCESS As New clsDtOPERATORACCESS()
                                'load data table
                                odaData.Fill(odtOPERATORACCESS)

                                ' When no row has this pair of values, the result is Nothing.
                                ' Callers tell "not found" from a failure by Nothing versus an
                                ' exception.
                                If odtOPERATORACCESS.Rows.Count > 0 Then
                                    objDrOPERATORACCESS = odtOPERATORACCESS.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    oconDatabase.Close()
                End Using

            Catch te As Threading.ThreadAbortException
                objTracer.Exception(te)
                Throw

            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataRow: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

            Return objDrOPERATORACCESS
        End Using
    End Function


    '******************************************************************************
    'Procedure:     clsDbOPERATORACCESS.GetDataTable
    'Description:   Retrieve all data in table OPERATORACCESS
    '******************************************************************************
    Friend Overloads Shared Function GetDataTable() As clsDtOPERATORACCESS

        ' Returns every row in a new typed table that the caller owns. An empty source table gives
        ' a table with zero rows, not Nothing.
        Using objTracer As New TraceObject()
            ' This is assigned only inside the Try. Any failure before the assignment throws, so
            ' Nothing is never returned.
            Dim objDtOPERATORACCESS As clsDtOPERATORACCESS

            Try
                Dim strSQL As String

                'build SQL Select statement
                strSQL = "SELECT [fldOperatorCode], " & _
                                "[fldAccessID], " & _
                                "[fldOperatorAccessGranted] " & _
                            "FROM [OPERATORACCESS]"

                'do query
                Using oconDatabase As New SqlClient.SqlConnection(g_strConnectionString)

                    oconDatabase.Open()

                    Using ocmdData As New SqlClient.SqlCommand(strSQL, oconDatabase)
                        ocmdData.CommandTimeout = 5

                        Using odaData As New SqlClient.SqlDataAdapter(ocmdData)
                            'load data table
                            objDtOPERATORACCESS = New clsDtOPERATORACCESS()
                            ' The table is not wrapped in Using, because it is the result and
                            ' ownership passes to the caller.
                            odaData.Fill(objDtOPERATORACCESS)
                        End Using
                    End Using

                    oconDatabase.Close()
                End Using

            Catch te As Threading.ThreadAbortException
                objTracer.Exception(te)
                Throw

            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

            Return objDtOPERATORACCESS
        End Using
    End Function


    '******************************************************************************
    'Procedure:     clsDbOPERATORACCESS.GetDataTableSort
    'Description:   Retrieve all data in table OPERATORACCESS in Sort order
    '******************************************************************************
    Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtOPERATORACCESS

        ' Works like GetDataTable, but the rows are ordered by caller-supplied text, which
        ' CheckOrderBy validates before it is appended.
        Using objTracer As New TraceObject()
            Dim objDtOPERATORACCESS As clsDtOPERATORACCESS

            Try
                ' CheckOrderBy runs while the statement is built. An invalid sort text therefore
                ' throws before any connection is opened, and the general handler wraps that
                ' exception.
                Dim strSQL As String

                'build SQL Select statement
                strSQL = "SELECT [fldOperatorCode], " & _
                                "[fldAccessID], " & _
                                "[fldOperatorAccessGranted] " & _
                            "FROM [OPERATORACCESS] " & _
                            "ORDER BY " & CheckOrderBy(strOrderBy)

                'do query
                Using oconDatabase As New SqlClient.SqlConnection(g_strConnectionString)

                    oconDatabase.Open()

                    Using ocmdData As New SqlClient.SqlCommand(strSQL, oconDatabase)
                        ocmdData.CommandTimeout = 5

                        Using odaData As New SqlClient.SqlDataAdapter(ocmdData)
                            'load data table
                            objDtOPERATORACCESS = New clsDtOPERATORACCESS()
                            ' Rows arrive in the order given by the validated ORDER BY. A column
                            ' name there that does not exist passes CheckOrderBy but fails here at
                            ' the server.
                            odaData.Fill(objDtOPERATORACCESS)
                        End Using
                    End Using

                    oconDatabase.Close()
                End Using

            Catch te As Threading.ThreadAbortException
                objTracer.Exception(te)
                Throw

            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

            Return objDtOPERATORACCESS
        End Using
    End Function


    '******************************************************************************
    'Procedure:     clsDbOPERATORACCESS.GetDataTable
    'Description:   Retrieve data in table OPERATORACCESS
    '               according to the parameters given.
    '******************************************************************************
    Friend Overloads Shared Function GetDataTable(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtOPERATORACCESS

        ' Returns all rows that match every supplied parameter as an equality condition. An empty
        ' parameter list produces no WHERE clause, so every row is returned.
        Using objTracer As New TraceObject()
            Dim objDtOPERATORACCESS As clsDtOPERATORACCESS

            Try
                Dim strSQL As String
                Dim sprmParameter As SqlClient.SqlParameter
                Dim aryWhere As New List(Of String)

                'build SQL Select statement
                strSQL = "SELECT [fldOperatorCode], " & _
                         "[fldAccessID], " & _
                         "[fldOperatorAccessGranted] " & _
                  "FROM [OPERATORACCESS]"

                For Each sprmParameter In aspParams
                    If Not sprmParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmParameter.ParameterName)
                    End If
                    CheckParameterName(sprmParameter.ParameterName)

                    ' With "@fldOperatorCode" and "@fldAccessID" supplied, the joined text becomes
                    ' " WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] =
                    ' @fldAccessID". Supplying a name twice adds its condition twice.
                    aryWhere.Add("[" & sprmParameter.ParameterName.Trim("@"c) & "] = " & sprmParameter.ParameterName)
                Next

                'add WHERE clause to SQL statement
                If aryWhere.Count > 0 Then strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")

                'do query
                Using oconDatabase As New SqlClient.SqlConnection(g_strConnectionString)

                    oconDatabase.Open()

                    Using ocmdData As New SqlClient.SqlCommand(strSQL, oconDatabase)
                        ocmdData.CommandTimeout = 5
                        ' The values are bound here, after the SQL text is complete, so each
                        ' placeholder in the WHERE clause has a parameter of the same name.
                        ocmdData.Parameters.AddRange(aspParams)

                        Using odaData As New SqlClient.SqlDataAdapter(ocmdData)
                            'load data table
                            objDtOPERATORACCESS = New clsDtOPERATORACCESS()
                            odaData.Fill(objDtOPERATORACCESS)
                        End Using
                    End Using

                    oconDatabase.Close()
                End Using

            Catch te As Threading.ThreadAbortException
                objTracer.Exception(te)
                Throw

            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

            Return objDtOPERATORACCESS
        End Using
    End Function


    '******************************************************************************
    'Procedure:     clsDbOPERATORACCESS.GetDataTableSort
    'Description:   Retrieve data in table OPERATORACCESS in Sort order
    '               according to the parameters given.
    '******************************************************************************
    Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                                ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtOPERATORACCESS

        ' Filters in the same way as GetDataTable with parameters, then sorts by the validated
        ' order text.
        Using objTracer As New TraceObject()
            Dim objDtOPERATORACCESS As clsDtOPERATORACCESS

            Try
                Dim strSQL As String
                Dim sprmParameter As SqlClient.SqlParameter
                Dim aryWhere As New List(Of String)

                'build SQL Select statement
                strSQL = "SELECT [fldOperatorCode], " & _
                                "[fldAccessID], " & _
                                "[fldOperatorAccessGranted] " & _
                          "FROM [OPERATORACCESS]"

                For Each sprmParameter In aspParams
                    If Not sprmParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmParameter.ParameterName)
                    End If
                    CheckParameterName(sprmParameter.ParameterName)

                    ' Each condition is an equality here. Use GetDataTableLikeSort when string
                    ' values should be treated as patterns.
                    aryWhere.Add("[" & sprmParameter.ParameterName.Trim("@"c) & "] = " & sprmParameter.ParameterName)
                Next

                'add WHERE clause to SQL statement
                If aryWhere.Count > 0 Then strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
                ' ORDER BY goes after the optional WHERE clause, as SQL requires. Unlike the WHERE
                ' clause it is always added, so strOrderBy must hold at least one column name;
                ' Nothing or blank text throws.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                'do query
                Using oconDatabase As New SqlClient.SqlConnection(g_strConnectionString)

                    oconDatabase.Open()

                    Using ocmdData As New SqlClient.SqlCommand(strSQL, oconDatabase)
                        ocmdData.CommandTimeout = 5
                        ' Attached after the full text, including the ORDER BY, has been built.
                        ' Only the WHERE placeholders refer to these parameters.
                        ocmdData.Parameters.AddRange(aspParams)

                        Using odaData As New SqlClient.SqlDataAdapter(ocmdData)
                            'load data table
                            objDtOPERATORACCESS = New clsDtOPERATORACCESS()
                            odaData.Fill(objDtOPERATORACCESS)
                        End Using
                    End Using

                    oconDatabase.Close()
                End Using

            Catch te As Threading.ThreadAbortException
                objTracer.Exception(te)
                Throw

            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

            Return objDtOPERATORACCESS
        End Using
    End Function


    '******************************************************************************
    'Procedure:     clsDbOPERATORACCESS.GetDataTableLike
    'Description:   Retrieve data in table OPERATORACCESS
    '               according to the parameters given.
    '******************************************************************************
    Friend Overloads Shared Function GetDataTableLike(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtOPERATORACCESS

        ' Returns a table filtered with LIKE for string values and equality for all others. The
        ' conditions are joined with AND, so every one must hold for a row to be included.
        Using objTracer As New TraceObject()
            Dim objDtOPERATORACCESS As clsDtOPERATORACCESS

            Try
                Dim strSQL As String
                Dim sprmParameter As SqlClient.SqlParameter
                Dim aryWhere As New List(Of String)

                'build SQL Select statement
                strSQL = "SELECT [fldOperatorCode], " & _
                                "[fldAccessID], " & _
                                "[fldOperatorAccessGranted] " & _
                            "FROM [OPERATORACCESS]"

                For Each sprmParameter In aspParams
                    If Not sprmParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmParameter.ParameterName)
                    End If
                    CheckParameterName(sprmParameter.ParameterName)

                    ' For example, a String value "x%" on "@fldOperatorCode" gives
                    ' "[fldOperatorCode] LIKE @fldOperatorCode", while the Int16 value 7 on the
                    ' same name gives "[fldOperatorCode] = @fldOperatorCode".
                    If TypeOf sprmParameter.Value Is String Then
                        aryWhere.Add("[" & sprmParameter.ParameterName.Trim("@"c) & "] LIKE " & sprmParameter.ParameterName)
                    Else
                        aryWhere.Add("[" & sprmParameter.ParameterName.Trim("@"c) & "] = " & sprmParameter.ParameterName)
                    End If
                Next

                'add WHERE clause to SQL statement
                If aryWhere.Count > 0 Then strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")

                'do query
                Using oconDatabase As New SqlClient.SqlConnection(g_strConnectionString)

                    oconDatabase.Open()

                    Using ocmdData As New SqlClient.SqlCommand(strSQL, oconDatabase)
                        ocmdData.CommandTimeout = 5
                        ' The patterns stay as parameter values, so wildcards are matched by the
                        ' server and never parsed as SQL.
                        ocmdData.Parameters.AddRange(aspParams)

                        Using odaData As New SqlClient.SqlDataAdapter(ocmdData)
                            'load data table
                            objDtOPERATORACCESS = New clsDtOPERATORACCESS()
                            odaData.Fill(objDtOPERATORACCESS)
                        End Using
                    End Using

                    oconDatabase.Close()
                End Using

            Catch te As Threading.ThreadAbortException
                objTracer.Exception(te)
                Throw

            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

            Return objDtOPERATORACCESS
        End Using
    End Function


    '******************************************************************************
    'Procedure:     clsDbOPERATORACCESS.GetDataTableLikeSort
    'Description:   Retrieve data in table OPERATORACCESS in Sort order
    '               according to the parameters given.
    '******************************************************************************
    Friend Overloads Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
                                                ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtOPERATORACCESS

        ' Combines the LIKE-or-equality filtering of GetDataTableLike with a validated ORDER BY.
        Using objTracer As New TraceObject()
            Dim objDtOPERATORACCESS As clsDtOPERATORACCESS

            Try
                Dim strSQL As String
                Dim sprmParameter As SqlClient.SqlParameter
                Dim aryWhere As New List(Of String)

                'build SQL Select statement
                strSQL = "SELECT [fldOperatorCode], " & _
                                "[fldAccessID], " & _
                                "[fldOperatorAccessGranted] " & _
                          "FROM [OPERATORACCESS]"

                For Each sprmParameter In aspParams
                    If Not sprmParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprmParameter.ParameterName)
                    End If
                    CheckParameterName(sprmParameter.ParameterName)

                    ' Only the runtime type of Value is tested. A number passed as a String
                    ' therefore produces LIKE rather than equality.
                    If TypeOf sprmParameter.Value Is String Then
                        aryWhere.Add("[" & sprmParameter.ParameterName.Trim("@"c) & "] LIKE " & sprmParameter.ParameterName)
                    Else
                        aryWhere.Add("[" & sprmParameter.ParameterName.Trim("@"c) & "] = " & sprmParameter.ParameterName)
                    End If
                Next

                'add WHERE clause to SQL statement
                If aryWhere.Count > 0 Then strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
                ' The sort text is validated and appended after the WHERE clause, whether or not
                ' any parameters were given.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                'do query
                Using oconDatabase As New SqlClient.SqlConnection(g_strConnectionString)

                    oconDatabase.Open()

                    Using ocmdData As New SqlClient.SqlCommand(strSQL, oconDatabase)
                        ocmdData.CommandTimeout = 5
                        ocmdData.Parameters.AddRange(aspParams)

                        Using odaData As New SqlClient.SqlDataAdapter(ocmdData)
                            'load data table
                            objDtOPERATORACCESS = New clsDtOPERATORACCESS()
                            odaData.Fill(objDtOPERATORACCESS)
                        End Using
                    End Using

                    oconDatabase.Close()
                End Using

            Catch te As Threading.ThreadAbortException
                objTracer.Exception(te)
                Throw

            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

            Return objDtOPERATORACCESS
        End Using
    End Function


    '******************************************************************************
    'Procedure:     clsDbOPERATORACCESS.GetDataTable
    'Description:   Retrieve data in table OPERATORACCESS
    '               according to the parameters given.
    '******************************************************************************
    Friend Overloads Shared Function GetDataTable(ByVal shtfldOperatorCode As System.Int16, _
                                                ByVal lngfldAccessID As System.Int64) As clsDtOPERATORACCESS

        ' Returns every row that matches both key values. The result may have zero rows but is
        ' never Nothing.
        Using objTracer As New TraceObject()
            Dim objDtOPERATORACCESS As clsDtOPERATORACCESS

            Try
                Dim strSQL As String

                'build SQL Select statement
                strSQL = "SELECT [fldOperatorCode], " & _
                                "[fldAccessID], " & _
                                "[fldOperatorAccessGranted] " & _
                            "FROM [OPERATORACCESS] " & _
                            "WHERE [fldOperatorCode] = @fldOperatorCode AND " & _
                                    "[fldAccessID] = @fldAccessID"

                'do query
                Using oconDatabase As New SqlClient.SqlConnection(g_strConnectionString)

                    oconDatabase.Open()

                    Using ocmdData As New SqlClient.SqlCommand(strSQL, oconDatabase)
                        ocmdData.CommandTimeout = 5
                        ' The parameter names must match the placeholders in the fixed text. The
                        ' inferred types are smallint and bigint, as in the single-row lookup.
                        ocmdData.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        ocmdData.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                        Using odaData As New SqlClient.SqlDataAdapter(ocmdData)
                            'load data table
                            objDtOPERATORACCESS = New clsDtOPERATORACCESS()
                            odaData.Fill(objDtOPERATORACCESS)
                        End Using
                    End Using

                    oconDatabase.Close()
                End Using

            Catch te As Threading.ThreadAbortException
                objTracer.Exception(te)
                Throw

            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

            Return objDtOPERATORACCESS
        End Using
    End Function


    '******************************************************************************
    'Procedure:     clsDbOPERATORACCESS.GetDataTableSort
    'Description:   Retrieve data in table OPERATORACCESS in Sort order
    '               according to the parameters given.
    '******************************************************************************
    Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                                ByVal shtfldOperatorCode As System.Int16, _
                                                ByVal lngfldAccessID As System.Int64) As clsDtOPERATORACCESS

        ' Works like the two-key GetDataTable, with the validated sort appended. The order only
        ' matters when the pair matches more than one row.
        Using objTracer As New TraceObject()
            Dim objDtOPERATORACCESS As clsDtOPERATORACCESS

            Try
                ' CheckOrderBy is called while this string is built, so an invalid sort text
                ' throws before the connection opens.
                Dim strSQL As String

                'build SQL Select statement
                strSQL = "SELECT [fldOperatorCode], " & _
                                "[fldAccessID], " & _
                                "[fldOperatorAccessGranted] " & _
                            "FROM [OPERATORACCESS] " & _
                            "WHERE [fldOperatorCode] = @fldOperatorCode AND " & _
                                    "[fldAccessID] = @fldAccessID " & _
                            "ORDER BY " & CheckOrderBy(strOrderBy)

                'do query
                Using oconDatabase As New SqlClient.SqlConnection(g_strConnectionString)

                    oconDatabase.Open()

                    Using ocmdData As New SqlClient.SqlCommand(strSQL, oconDatabase)
                        ocmdData.CommandTimeout = 5
                        ocmdData.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        ocmdData.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                        Using odaData As New SqlClient.SqlDataAdapter(ocmdData)
                            'load data table
                            objDtOPERATORACCESS = New clsDtOPERATORACCESS()
                            ' The caller owns the returned table. It is created only after the
                            ' command and adapter exist, so on failure nothing partly filled is
                            ' returned.
                            odaData.Fill(objDtOPERATORACCESS)
                        End Using
                    End Using

                    oconDatabase.Close()
                End Using

            Catch te As Threading.ThreadAbortException
                objTracer.Exception(te)
                Throw

            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

            Return objDtOPERATORACCESS
        End Using
    End Function


    '******************************************************************************
    'Procedure:     clsDbOPERATORACCESS.GetDataSet
    'Description:   Retrieve all data in table OPERATORACCESS
    '******************************************************************************
    Friend Overloads Shared Function GetDataSet() As clsDsOPERATORACCESS

        ' Returns every row inside a new typed data set that the caller owns.
        Using objTracer As New TraceObject()
            Dim objDsOPERATORACCESS As clsDsOPERATORACCESS

            Try
                Dim strSQL As String

                'build SQL Select statement
                strSQL = "SELECT [fldOperatorCode], " & _
                                "[fldAccessID], " & _
                                "[fldOperatorAccessGranted] " & _
                            "FROM [OPERATORACCESS]"

                'do query
                Using oconDatabase As New SqlClient.SqlConnection(g_strConnectionString)

                    oconDatabase.Open()

                    Using ocmdData As New SqlClient.SqlCommand(strSQL, oconDatabase)
                        ocmdData.CommandTimeout = 5

                        Using odaData As New SqlClient.SqlDataAdapter(ocmdData)
                            'load data set
                            objDsOPERATORACCESS = New clsDsOPERATORACCESS()
                            ' The rows go into the data set's table named "OPERATORACCESS". Fill
                            ' creates a table with that name if the data set has none.
                            odaData.Fill(objDsOPERATORACCESS, "OPERATORACCESS")
                        End Using
                    End Using

                    oconDatabase.Close()
                End Using

            Catch te As Threading.ThreadAbortException
                objTracer.Exception(te)
                Throw

            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataSet: Error retrieving data from table ""OPERATORACCESS"": " & ex.Message, ex)

            End Try

            Return objDsOPERATORACCESS
        End Using
    End Function


    'accept only column names with an optional sort direction
    Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
        ' The text is accepted only as a comma-separated list of names made of word characters,
        ' dots and square brackets, each optionally followed by ASC or DESC in any letter case.
        ' For example, "fldAccessID desc, [fldOperatorCode]" passes, while text containing a
        ' semicolon, a quote, a hyphen or a parenthesis, or blank text, fails. Nothing is rejected
        ' before the regex runs, so the message then ends after the colon.
        If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*[\w.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
            Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        End If
        ' Returned unchanged, including any surrounding whitespace, because the pattern allows it
        ' and the SQL text tolerates it.
        Return strOrderBy
    End Function


    'accept only parameter names made of word characters
    Private Shared Sub CheckParameterName(ByVal strParameterName As String)
        ' The pattern needs exactly one leading '@' followed by one or more word characters. For
        ' example, "@fldAccessID" passes, while "@", "@@x", "@a b" and "@col]" fail. This is why
        ' Trim('@') in the callers leaves a bare column name that can sit between square brackets.
        If Not Regex.IsMatch(strParameterName, "^@\w+$") Then
            Throw New ApplicationException("Invalid parameter name. Parameter: " & strParameterName)
        End If
    End Sub

End Class
