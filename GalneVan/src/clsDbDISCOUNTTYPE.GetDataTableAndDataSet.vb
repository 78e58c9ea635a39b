Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbDISCOUNTTYPE

    ''' <summary>
    ''' Make sure that an ORDER BY clause holds only column names and sort directions
    ''' </summary>
    Private Shared Sub CheckOrderByDISCOUNTTYPE(ByVal strOrderBy As String)

        ' The pattern accepts one or more comma-separated sort terms. Each term is a run of
        ' letters, digits, underscores, dots and square brackets, optionally followed by ASC
        ' or DESC in any letter case. Whitespace is allowed only at the ends, around commas,
        ' and between a term and its direction. Example: "[fldDiscountTypeDescription] desc,
        ' fldDiscountTypeID" passes. "fldDiscountTypeID; DELETE" fails on the semicolon, and
        ' "[fld Discount]" fails on the space inside the brackets. Nothing, an empty string
        ' and a blank string all fail, because at least one term character is required. A bare
        ' number such as "2" passes, and SQL Server reads it as a column position.
        If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
            ' Every caller runs this check inside its Try block. The caller's general Catch
            ' therefore wraps this exception in its own ApplicationException, with this text
            ' after the method prefix and this exception as InnerException.
            Throw New ApplicationException("Invalid ORDER BY clause.")
        End If

    End Sub

    ''' <summary>
    ''' Get a data row from the [DISCOUNTTYPE] table based on its primary key
    ''' </summary>
    Friend Shared Function GetDataRow( _
      ByVal lngfldDiscountTypeID As Long) _
      As clsDrDISCOUNTTYPE

        ' The trace object is disposed on every exit: after the Return value has been
        ' computed, and also when a Catch rethrows.
        Using ATrace As New TraceObject

            ' Stays Nothing when no row has the given ID, so callers must test the result
            ' before use.
            Dim drDISCOUNTTYPE As clsDrDISCOUNTTYPE = Nothing

            Try

                'Compose sql command to select single record based on primary key
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], " & _
                "[fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                'Connect to database
                Using cnSql As New SqlConnection(g_strConnectionString)

                    'Open connection
                    cnSql.Open()

                    'Create command
                    Using cmdSql As New SqlCommand(strSql, cnSql)

                        'Set command timeout
                        cmdSql.CommandTimeout = 5

                        'Add parameters to command
                        cmdSql.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

                        'Create adapter
                        Using adDISCOUNTTYPE As New SqlDataAdapter(cmdSql)

                            'Fill table
                            Using dtDISCOUNTTYPE As New clsDtDISCOUNTTYPE
                                ' The connection is already open, so Fill leaves it open, and
                                ' the Close and Using below end it. The query runs under the
                                ' five second command timeout set above. A timeout surfaces as
                                ' a SqlException, which the general Catch wraps.
                                adDISCOUNTTYPE.Fill(dtDISCOUNTTYPE)
                                ' The query filters on a single ID value. Only the first
                                ' returned row is used, and any further rows are ignored.
                                If dtDISCOUNTTYPE.Rows.Count > 0 Then
                                    ' The row is taken before End Using, where the table
                                    ' variable leaves scope. The returned row is still a
                                    ' member of that table.
                                    drDISCOUNTTYPE = dtDISCOUNTTYPE.Rows(0)
                                End If
                            End Using

                        End Using

                    End Using

                    'Close connection
                    cnSql.Close()

                End Using

            Catch ex As Threading.ThreadAbortException

                'This is not a true error, happens when thread is aborted
                ATrace.Exception(ex)
                ' Plain Throw keeps the original stack trace. The runtime re-raises a
                ' ThreadAbortException at the end of any Catch anyway, so wrapping it would
                ' not stop the abort. This Catch must stay above the general one so the abort
                ' is not reported as a data error.
                Throw

            Catch ex As Exception

                'Throw exception
                ATrace.Exception(ex)
                ' Every other failure leaves as an ApplicationException whose InnerException
                ' is the original exception. This covers connection errors, timeouts, SQL
                ' errors and the checks in this class.
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataRow: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)

            End Try

            'Return object
            Return drDISCOUNTTYPE

        End Using

    End Function

    ''' <summary>
    ''' Get all records from the [DISCOUNTTYPE] table
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtDISCOUNTTYPE

        ' Returns every row with no filter and no ORDER BY, so SQL Server guarantees no
        ' particular row order.
        Using ATrace As New TraceObject

            ' The Return below runs only when the Try completes. Every Catch branch throws, so
            ' this variable is always assigned by the time it is returned.
            Dim dtDISCOUNTTYPE As clsDtDISCOUNTTYPE

            Try

                'Compose sql command to select all records
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                "[fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

                'Connect to database
                Using cnSql As New SqlConnection(g_strConnectionString)

                    'Open connection
                    cnSql.Open()

                    'Create command
                    Using cmdSql As New SqlCommand(strSql, cnSql)

                        'Set command timeout
                        cmdSql.CommandTimeout = 5

                        'Create adapter
                        Using adDISCOUNTTYPE As New SqlDataAdapter(cmdSql)

                            'Fill table
                            dtDISCOUNTTYPE = New clsDtDISCOUNTTYPE
                            ' A query with no matching rows yields an empty clsDtDISCOUNTTYPE,
                            ' never Nothing.
                            adDISCOUNTTYPE.Fill(dtDISCOUNTTYPE)

                        End Using

                    End Using

                    'Close connection
                    cnSql.Close()

                End Using

            Catch ex As Threading.ThreadAbortException

                'This is not a true error, happens when thread is aborted
                ATrace.Exception(ex)
                Throw

            Catch ex As Exception

                'Throw exception
                ATrace.Exception(ex)
                ' Wraps the failure with the GetDataTable prefix and keeps the original
                ' exception as InnerException.
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)

            End Try

            'Return filled data table
            Return dtDISCOUNTTYPE

        End Using

    End Function

    ''' <summary>
    ''' Get all records from the [DISCOUNTTYPE] table, sorted
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String) As clsDtDISCOUNTTYPE

        ' The sort clause is validated before any connection is opened, so a rejected clause
        ' costs no database round trip.
        Using ATrace As New TraceObject

            Dim dtDISCOUNTTYPE As clsDtDISCOUNTTYPE

            Try

                'Check order by clause
                CheckOrderByDISCOUNTTYPE(strOrderBy)

                'Compose sql command to select all records
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                "[fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] ORDER BY " & strOrderBy

                'Connect to database
                Using cnSql As New SqlConnection(g_strConnectionString)

                    'Open connection
                    cnSql.Open()

                    'Create command
                    Using cmdSql As New SqlCommand(strSql, cnSql)

                        'Set command timeout
                        cmdSql.CommandTimeout = 5

                        'Create adapter
                        Using adDISCOUNTTYPE As New SqlDataAdapter(cmdSql)

                            'Fill table
                            dtDISCOUNTTYPE = New clsDtDISCOUNTTYPE
                            adDISCOUNTTYPE.Fill(dtDISCOUNTTYPE)

                        End Using

                    End Using

                    'Close connection
                    cnSql.Close()

                End Using

            Catch ex As Threading.ThreadAbortException

                'This is not a true error, happens when thread is aborted
                ATrace.Exception(ex)
                Throw

            Catch ex As Exception

                'Throw exception
                ATrace.Exception(ex)
                ' This prefix names GetDataTable for all the table-returning overloads. The
                ' InnerException's stack trace shows which overload failed.
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)

            End Try

            'Return filled data table
            Return dtDISCOUNTTYPE

        End Using

    End Function

    ''' <summary>
    ''' Get records from the [DISCOUNTTYPE] table according to a custom WHERE clause
    ''' </summary>
    Friend Shared Function GetDataTable( _
      ByVal ParamArray aspParams() As SqlParameter) _
      As clsDtDISCOUNTTYPE

        ' Each parameter becomes one equality test on the column of the same name, and the
        ' tests are joined with AND. Called with no parameters, the query returns every row.
        Using ATrace As New TraceObject

            Dim dtDISCOUNTTYPE As clsDtDISCOUNTTYPE

            Try

                'Compose sql command to select records based on custom WHERE clause
                Dim strWhereParams As New List(Of String)
                ' Any parameter without a leading "@" stops the whole call before a connection
                ' is opened, and it is reported wrapped like any other error.
                Dim acmdSql As SqlParameter

                'Base sql string
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                "[fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

                'Create composite strings
                For Each acmdSql In aspParams

                    'Make sure that parameters have leading "@" character
                    If Not acmdSql.ParameterName.StartsWith("@") Then Throw New ApplicationException( _
                      "Parameter name missing leading '@'. Parameter: " & acmdSql.ParameterName)

                    ' The column name is the parameter name with the "@" removed. A parameter
                    ' named "@fldDiscountTypeActive" produces "[fldDiscountTypeActive] =
                    ' @fldDiscountTypeActive", so parameter names must match column names
                    ' exactly. Trim also strips any trailing "@". A DBNull value produces a
                    ' comparison with NULL, which matches no row under SQL Server's default
                    ' ANSI_NULLS setting.
                    strWhereParams.Add("[" & acmdSql.ParameterName.Trim("@"c) & "] = " & acmdSql.ParameterName)

                Next

                'Add in parameterised where clauses
                If strWhereParams.Count > 0 Then
                    ' Example: the parameters "@fldDiscountTypeActive" and
                    ' "@fldDiscountTypePercentage" give " WHERE [fldDiscountTypeActive] =
                    ' @fldDiscountTypeActive AND [fldDiscountTypePercentage] =
                    ' @fldDiscountTypePercentage". Every condition must hold for a row to be
                    ' returned. With an empty list the WHERE keyword is left out, which keeps
                    ' the statement valid and returns all rows.
                    strSql += " WHERE " & Join(strWhereParams.ToArray, " AND ")
                End If

                'Connect to database
                Using cnSql As New SqlConnection(g_strConnectionString)

                    'Open connection
                    cnSql.Open()

                    'Create command
                    Using cmdSql As New SqlCommand(strSql, cnSql)

                        'Set command timeout
                        cmdSql.CommandTimeout = 5

                        'Add parameters to command
                        cmdSql.Parameters.AddRange(aspParams)

                        'Create adapter
                        Using adDISCOUNTTYPE As New SqlDataAdapter(cmdSql)

                            'Fill table
                            dtDISCOUNTTYPE = New clsDtDISCOUNTTYPE
                            ' The caller's SqlParameter objects themselves are attached to
                            ' this command. ADO.NET rejects a parameter that another command's
                            ' collection already holds, so each call needs freshly built
                            ' parameters.
                            adDISCOUNTTYPE.Fill(dtDISCOUNTTYPE)

                        End Using

                    End Using

                    'Close connection
                    cnSql.Close()

                End Using

            Catch ex As Threading.ThreadAbortException

                'This is not a true error, happens when thread is aborted
                ATrace.Exception(ex)
                Throw

            Catch ex As Exception

                'Throw exception
                ATrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)

            End Try

            'Return filled data table
            Return dtDISCOUNTTYPE

        End Using

    End Function

    ''' <summary>
    ''' Get records from the [DISCOUNTTYPE] table according to a custom WHERE clause, sorted
    ''' </summary>
    Friend Shared Function GetDataTableSort( _
    ByVal strOrderBy As String, _
    ByVal ParamArray aspParams() As SqlParameter) _
    As clsDtDISCOUNTTYPE

        ' Same filter rules as the unsorted parameter query, with a validated ORDER BY
        ' appended after the WHERE part.
        Using ATrace As New TraceObject

            Dim dtDISCOUNTTYPE As clsDtDISCOUNTTYPE

            Try

                'Compose sql command to select records based on custom WHERE clause
                Dim strWhereParams As New List(Of String)
                Dim acmdSql As SqlParameter

                'Base sql string
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                "[fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

                'Create composite strings
                For Each acmdSql In aspParams

                    'Make sure that parameters have leading "@" character
                    If Not acmdSql.ParameterName.StartsWith("@") Then Throw New ApplicationException( _
                      "Parameter name missing leading '@'. Parameter: " & acmdSql.ParameterName)

                    strWhereParams.Add("[" & acmdSql.ParameterName.Trim("@"c) & "] = " & acmdSql.ParameterName)

                Next

                'Add in parameterised where clauses
                If strWhereParams.Count > 0 Then
                    strSql += " WHERE " & Join(strWhereParams.ToArray, " AND ")
                End If

                'Add order by clause
                CheckOrderByDISCOUNTTYPE(strOrderBy)
                ' Example: "... WHERE [fldDiscountTypeActive] = @fldDiscountTypeActive ORDER
                ' BY fldDiscountTypeDescription". ORDER BY must follow WHERE in SQL, so it is
                ' appended last. The sort clause is checked only after the parameter loop, so
                ' a bad parameter name is reported before a bad sort clause.
                strSql &= " ORDER BY " & strOrderBy

                'Connect to database
                Using cnSql As New SqlConnection(g_strConnectionString)

                    'Open connection
                    cnSql.Open()

                    'Create command
                    Using cmdSql As New SqlCommand(strSql, cnSql)

                        'Set command timeout
                        cmdSql.CommandTimeout = 5

                        'Add parameters to command
                        cmdSql.Parameters.AddRange(aspParams)

                        'Create adapter
                        Using adDISCOUNTTYPE As New SqlDataAdapter(cmdSql)

                            'Fill table
                            dtDISCOUNTTYPE = New clsDtDISCOUNTTYPE
                            adDISCOUNTTYPE.Fill(dtDISCOUNTTYPE)

                        End Using

                    End Using

                    'Close connection
                    cnSql.Close()

                End Using

            Catch ex As Threading.ThreadAbortException

                'This is not a true error, happens when thread is aborted
                ATrace.Exception(ex)
                Throw

            Catch ex As Exception

                'Throw exception
                ATrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)

            End Try

            'Return filled data table
            Return dtDISCOUNTTYPE

        End Using

    End Function

    ''' <summary>
    ''' Get records from the [DISCOUNTTYPE] table according to a custom WHERE clause, matching strings with LIKE
    ''' </summary>
    Friend Shared Function GetDataTableLike( _
    ByVal ParamArray aspParams() As SqlParameter) _
    As clsDtDISCOUNTTYPE

        ' Works like the parameter query, except that String values are compared with LIKE.
        ' All conditions are still joined with AND, and no parameters means every row.
        Using ATrace As New TraceObject

            Dim dtDISCOUNTTYPE As clsDtDISCOUNTTYPE

            Try

                'Compose sql command to select records based on custom WHERE clause
                Dim strWhereParams As New List(Of String)
                Dim acmdSql As SqlParameter

                'Base sql string
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                "[fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

                'Create composite strings
                For Each acmdSql In aspParams

                    'Make sure that parameters have leading "@" character
                    If Not acmdSql.ParameterName.StartsWith("@") Then Throw New ApplicationException( _
                      "Parameter name missing leading '@'. Parameter: " & acmdSql.ParameterName)

                    ' The choice depends on the runtime type of Value, not on SqlDbType. Any
                    ' String value is matched with LIKE and every other value with "=". The
                    ' caller supplies the wildcards: "Staff%" matches descriptions starting
                    ' with "Staff", while a string with no wildcard behaves as an exact match
                    ' under the column's collation. A %, _ or [ inside the value acts as a
                    ' wildcard, not as a literal character.
                    If TypeOf (acmdSql.Value) Is String Then
                        strWhereParams.Add("[" & acmdSql.ParameterName.Trim("@"c) & "] LIKE " & acmdSql.ParameterName)
                    Else
                        strWhereParams.Add("[" & acmdSql.ParameterName.Trim("@"c) & "] = " & acmdSql.ParameterName)
                    End If

                Next

                'Add in parameterised where clauses
                If strWhereParams.Count > 0 Then
                    strSql += " WHERE " & Join(strWhereParams.ToArray, " AND ")
                End If

                'Connect to database
                Using cnSql As New SqlConnection(g_strConnectionString)

                    'Open connection
                    cnSql.Open()

                    'Create command
                    Using cmdSql As New SqlCommand(strSql, cnSql)

                        'Set command timeout
                        cmdSql.CommandTimeout = 5

                        'Add parameters to command
                        cmdSql.Parameters.AddRange(aspParams)

                        'Create adapter
                        Using adDISCOUNTTYPE As New SqlDataAdapter(cmdSql)

                            'Fill table
                            dtDISCOUNTTYPE = New clsDtDISCOUNTTYPE
                            adDISCOUNTTYPE.Fill(dtDISCOUNTTYPE)

                        End Using

                    End Using

                    'Close connection
                    cnSql.Close()

                End Using

            Catch ex As Threading.ThreadAbortException

                'This is not a true error, happens when thread is aborted
                ATrace.Exception(ex)
                Throw

            Catch ex As Exception

                'Throw exception
                ATrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)

            End Try

            'Return filled data table
            Return dtDISCOUNTTYPE

        End Using

    End Function

    ''' <summary>
    ''' Get records from the [DISCOUNTTYPE] table according to a custom WHERE clause, matching strings with LIKE, sorted
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort( _
    ByVal strOrderBy As String, _
    ByVal ParamArray aspParams() As SqlParameter) _
    As clsDtDISCOUNTTYPE

        ' Combines the LIKE filter with a validated ORDER BY. The sort clause is checked only
        ' after every parameter has been turned into a condition.
        Using ATrace As New TraceObject

            Dim dtDISCOUNTTYPE As clsDtDISCOUNTTYPE

            Try

                'Compose sql command to select records based on custom WHERE clause
                Dim strWhereParams As New List(Of String)
                Dim acmdSql As SqlParameter

                'Base sql string
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                "[fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

                'Create composite strings
                For Each acmdSql In aspParams

                    'Make sure that parameters have leading "@" character
                    If Not acmdSql.ParameterName.StartsWith("@") Then Throw New ApplicationException( _
                      "Parameter name missing leading '@'. Parameter: " & acmdSql.ParameterName)

                    ' Same rule as the non-sorted LIKE query: String values use LIKE with
                    ' caller-supplied wildcards, and all other values, DBNull included, use
                    ' "=".
                    If TypeOf (acmdSql.Value) Is String Then
                        strWhereParams.Add("[" & acmdSql.ParameterName.Trim("@"c) & "] LIKE " & acmdSql.ParameterName)
                    Else
                        strWhereParams.Add("[" & acmdSql.ParameterName.Trim("@"c) & "] = " & acmdSql.ParameterName)
                    End If

                Next

                'Add in parameterised where clauses
                If strWhereParams.Count > 0 Then
                    strSql += " WHERE " & Join(strWhereParams.ToArray, " AND ")
                End If

                'Add order by clause
                CheckOrderByDISCOUNTTYPE(strOrderBy)
                ' Appended after the WHERE part; the check above runs inside the Try, so a
                ' rejected clause comes back wrapped.
                strSql &= " ORDER BY " & strOrderBy

                'Connect to database
                Using cnSql As New SqlConnection(g_strConnectionString)

                    'Open connection
                    cnSql.Open()

                    'Create command
                    Using cmdSql As New SqlCommand(strSql, cnSql)

                        'Set command timeout
                        cmdSql.CommandTimeout = 5

                        'Add parameters to command
                        cmdSql.Parameters.AddRange(aspParams)

                        'Create adapter
                        Using adDISCOUNTTYPE As New SqlDataAdapter(cmdSql)

                            'Fill table
                            dtDISCOUNTTYPE = New clsDtDISCOUNTTYPE
                            adDISCOUNTTYPE.Fill(dtDISCOUNTTYPE)

                        End Using

                    End Using

                    'Close connection
                    cnSql.Close()

                End Using

            Catch ex As Threading.ThreadAbortException

                'This is not a true error, happens when thread is aborted
                ATrace.Exception(ex)
                Throw

            Catch ex As Exception

                'Throw exception
                ATrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)

            End Try

            'Return filled data table
            Return dtDISCOUNTTYPE

        End Using

    End Function

    ''' <summary>
    ''' Get records from the [DISCOUNTTYPE] table based on the primary key
    ''' </summary>
    Friend Shared Function GetDataTable( _
        ByVal lngfldDiscountTypeID As Long) _
          As clsDtDISCOUNTTYPE

        ' Unlike GetDataRow, a missing ID gives an empty table here rather than Nothing.
        Using ATrace As New TraceObject

            Dim dtDISCOUNTTYPE As clsDtDISCOUNTTYPE

            Try

                'Compose sql command to select records based on primary key
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                "[fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                'Connect to database
                Using cnSql As New SqlConnection(g_strConnectionString)

                    'Open connection
                    cnSql.Open()

                    'Create command
                    Using cmdSql As New SqlCommand(strSql, cnSql)

                        'Set command timeout
                        cmdSql.CommandTimeout = 5

                        'Add parameters to command
                        cmdSql.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

                        'Create adapter
                        Using adDISCOUNTTYPE As New SqlDataAdapter(cmdSql)

                            'Fill table
                            dtDISCOUNTTYPE = New clsDtDISCOUNTTYPE
                            adDISCOUNTTYPE.Fill(dtDISCOUNTTYPE)

                        End Using

                    End Using

                    'Close connection
                    cnSql.Close()

                End Using

            Catch ex As Threading.ThreadAbortException

                'This is not a true error, happens when thread is aborted
                ATrace.Exception(ex)
                Throw

            Catch ex As Exception

                'Throw exception
                ATrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)

            End Try

            'Return filled data table
            Return dtDISCOUNTTYPE

        End Using

    End Function

    ''' <summary>
    ''' Get records from the [DISCOUNTTYPE] table based on the primary key, sorted
    ''' </summary>
    Friend Shared Function GetDataTableSort( _
    ByVal strOrderBy As String, _
    ByVal lngfldDiscountTypeID As Long) _
    As clsDtDISCOUNTTYPE

        ' The sort clause is checked before the statement is built. The ORDER BY is applied to
        ' whatever rows the ID filter returns.
        Using ATrace As New TraceObject

            Dim dtDISCOUNTTYPE As clsDtDISCOUNTTYPE

            Try

                'Check order by clause
                CheckOrderByDISCOUNTTYPE(strOrderBy)

                'Compose sql command to select records based on primary key
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                "[fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID" & _
                " ORDER BY " & strOrderBy

                'Connect to database
                Using cnSql As New SqlConnection(g_strConnectionString)

                    'Open connection
                    cnSql.Open()

                    'Create command
                    Using cmdSql As New SqlCommand(strSql, cnSql)

                        'Set command timeout
                        cmdSql.CommandTimeout = 5

                        'Add parameters to command
                        cmdSql.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

                        'Create adapter
                        Using adDISCOUNTTYPE As New SqlDataAdapter(cmdSql)

                            'Fill table
                            dtDISCOUNTTYPE = New clsDtDISCOUNTTYPE
                            adDISCOUNTTYPE.Fill(dtDISCOUNTTYPE)

                        End Using

                    End Using

                    'Close connection
                    cnSql.Close()

                End Using

            Catch ex As Threading.ThreadAbortException

                'This is not a true error, happens when thread is aborted
                ATrace.Exception(ex)
                Throw

            Catch ex As Exception

                'Throw exception
                ATrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)

            End Try

            'Return filled data table
            Return dtDISCOUNTTYPE

        End Using

    End Function


    ''' <summary>
    ''' Get all records from the [DISCOUNTTYPE] table
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsDISCOUNTTYPE

        ' Returns every row inside a clsDsDISCOUNTTYPE rather than a bare table, unfiltered
        ' and in no guaranteed order.
        Using ATrace As New TraceObject

            Dim dsDISCOUNTTYPE As clsDsDISCOUNTTYPE

            Try

                'Compose sql command to select all records
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                "[fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

                'Connect to database
                Using cnSql As New SqlConnection(g_strConnectionString)

                    'Open connection
                    cnSql.Open()

                    'Create command
                    Using cmdSql As New SqlCommand(strSql, cnSql)

                        'Set command timeout
                        cmdSql.CommandTimeout = 5

                        'Create adapter
                        Using adDISCOUNTTYPE As New SqlDataAdapter(cmdSql)

                            'Fill data set
                            dsDISCOUNTTYPE = New clsDsDISCOUNTTYPE
                            ' Fill puts the rows into the data set's table named
                            ' "DISCOUNTTYPE". It uses an existing table of that name and adds
                            ' a new table if none exists. If this name differs from the table
                            ' defined in clsDsDISCOUNTTYPE, the rows land in a separate,
                            ' untyped table.
                            adDISCOUNTTYPE.Fill(dsDISCOUNTTYPE, "DISCOUNTTYPE")

                        End Using

                    End Using

                    'Close connection
                    cnSql.Close()

                End Using

            Catch ex As Threading.ThreadAbortException

                'This is not a true error, happens when thread is aborted
                ATrace.Exception(ex)
                Throw

            Catch ex As Exception

                'Throw exception
                ATrace.Exception(ex)
                ' This prefix names GetDataSet for all the data set overloads. The
                ' InnerException's stack trace shows which overload failed.
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)

            End Try

            'Return filled data set
            Return dsDISCOUNTTYPE

        End Using

    End Function


    ''' <summary>
    ''' Get all records from the [DISCOUNTTYPE] table, sorted
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsDISCOUNTTYPE

        ' The sort clause is validated before any connection is opened.
        Using ATrace As New TraceObject

            Dim dsDISCOUNTTYPE As clsDsDISCOUNTTYPE

            Try

                'Check order by clause
                CheckOrderByDISCOUNTTYPE(strOrderBy)

                'Compose sql command to select all records
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                "[fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] ORDER BY " & strOrderBy

                'Connect to database
                Using cnSql As New SqlConnection(g_strConnectionString)

                    'Open connection
                    cnSql.Open()

                    'Create command
                    Using cmdSql As New SqlCommand(strSql, cnSql)

                        'Set command timeout
                        cmdSql.CommandTimeout = 5

                        'Create adapter
                        Using adDISCOUNTTYPE As New SqlDataAdapter(cmdSql)

                            'Fill data set
                            dsDISCOUNTTYPE = New clsDsDISCOUNTTYPE
                            ' Same table-name rule as the unsorted data set query: the rows go
                            ' into the "DISCOUNTTYPE" table of the data set.
                            adDISCOUNTTYPE.Fill(dsDISCOUNTTYPE, "DISCOUNTTYPE")

                        End Using

                    End Using

                    'Close connection
                    cnSql.Close()

                End Using

            Catch ex As Threading.ThreadAbortException

                'This is not a true error, happens when thread is aborted
                ATrace.Exception(ex)
                Throw

            Catch ex As Exception

                'Throw exception
                ATrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)

            End Try

            'Return filled data set
            Return dsDISCOUNTTYPE

        End Using

    End Function

    ''' <summary>
    ''' Get records from the [DISCOUNTTYPE] table according to a custom WHERE clause
    ''' </summary>
    Friend Shared Function GetDataSet( _
      ByVal ParamArray aspParams() As SqlParameter) _
      As clsDsDISCOUNTTYPE

        ' Same equality filter as the parameter-based GetDataTable, but the result is returned
        ' as a data set. No parameters means every row.
        Using ATrace As New TraceObject

            Dim dsDISCOUNTTYPE As clsDsDISCOUNTTYPE

            Try

                'Compose sql command to select records based on custom WHERE clause
                Dim strWhereParams As New List(Of String)
                Dim acmdSql As SqlParameter

                'Base sql string
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                "[fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

                'Create composite strings
                For Each acmdSql In aspParams

                    'Make sure that parameters have leading "@" character
                    If Not acmdSql.ParameterName.StartsWith("@") Then Throw New ApplicationException( _
                      "Parameter name missing leading '@'. Parameter: " & acmdSql.ParameterName)

                    ' Example: "@fldDiscountTypeID" produces "[fldDiscountTypeID] =
                    ' @fldDiscountTypeID". The parameter name must match the column name.
                    strWhereParams.Add("[" & acmdSql.ParameterName.Trim("@"c) & "] = " & acmdSql.ParameterName)

                Next

                'Add in parameterised where clauses
                If strWhereParams.Count > 0 Then
                    strSql += " WHERE " & Join(strWhereParams.ToArray, " AND ")
                End If

                'Connect to database
                Using cnSql As New SqlConnection(g_strConnectionString)

                    'Open connection
                    cnSql.Open()

                    'Create command
                    Using cmdSql As New SqlCommand(strSql, cnSql)

                        'Set command timeout
                        cmdSql.CommandTimeout = 5

                        'Add parameters to command
                        cmdSql.Parameters.AddRange(aspParams)

                        'Create adapter
                        Using adDISCOUNTTYPE As New SqlDataAdapter(cmdSql)

                            'Fill data set
                            dsDISCOUNTTYPE = New clsDsDISCOUNTTYPE
                            ' With no matching rows, the data set's "DISCOUNTTYPE" table is
                            ' present but empty.
                            adDISCOUNTTYPE.Fill(dsDISCOUNTTYPE, "DISCOUNTTYPE")

                        End Using

                    End Using

                    'Close connection
                    cnSql.Close()

                End Using

            Catch ex As Threading.ThreadAbortException

                'This is not a true error, happens when thread is aborted
                ATrace.Exception(ex)
                Throw

            Catch ex As Exception

                'Throw exception
                ATrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)

            End Try

            'Return filled data set
            Return dsDISCOUNTTYPE

        End Using

    End Function

    ''' <summary>
    ''' Get records from the [DISCOUNTTYPE] table according to a custom WHERE clause, sorted
    ''' </summary>
    Friend Shared Function GetDataSetSort( _
    ByVal strOrderBy As String, _
    ByVal ParamArray aspParams() As SqlParameter) _
    As clsDsDISCOUNTTYPE

        ' Equality filter plus a validated ORDER BY, returned as a data set. The WHERE part is
        ' always built before ORDER BY is added.
        Using ATrace As New TraceObject

            Dim dsDISCOUNTTYPE As clsDsDISCOUNTTYPE

            Try

                'Compose sql command to select records based on custom WHERE clause
                Dim strWhereParams As New List(Of String)
                Dim acmdSql As SqlParameter

                'Base sql string
                Dim strSql As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], " & _
                "[fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"

                'Create composite strings
                For Each acmdSql In aspParams

                    'Make sure that parameters have leading "@" character
                    If Not acmdSql.ParameterName.StartsWith("@") Then Throw New ApplicationException( _
                      "Parameter name missing leading '@'. Parameter: " & acmdSql.ParameterName)

                    ' Strings are compared with "=" here, not LIKE, so wildcard characters in
                    ' a value are matched literally.
                    strWhereParams.Add("[" & acmdSql.ParameterName.Trim("@"c) & "] = " & acmdSql.ParameterName)

                Next

                'Add in parameterised where clauses
                If strWhereParams.Count > 0 Then
                    strSql += " WHERE " & Join(strWhereParams.ToArray, " AND ")
                End If

                'Add order by clause
                CheckOrderByDISCOUNTTYPE(strOrderBy)
                ' Example: "... WHERE [fldDiscountTypeActive] = @fldDiscountTypeActive ORDER
                ' BY fldDiscountTypePercentage DESC".
                strSql &= " ORDER BY " & strOrderBy

                'Connect to database
                Using cnSql As New SqlConnection(g_strConnectionString)

                    'Open connection
                    cnSql.Open()

                    'Create command
                    Using cmdSql As New SqlCommand(strSql, cnSql)

                        'Set command timeout
                        cmdSql.CommandTimeout = 5

                        'Add parameters to command
                        cmdSql.Parameters.AddRange(aspParams)

                        'Create adapter
                        Using adDISCOUNTTYPE As New SqlDataAdapter(cmdSql)

                            'Fill data set
                            dsDISCOUNTTYPE = New clsDsDISCOUNTTYPE
                            ' The command times out after five seconds; the resulting
                            ' SqlException comes back wrapped in the GetDataSet
                            ' ApplicationException.
                            adDISCOUNTTYPE.Fill(dsDISCOUNTTYPE, "DISCOUNTTYPE")

                        End Using

                    End Using

                    'Close connection
                    cnSql.Close()

                End Using

            Catch ex As Threading.ThreadAbortException

                'This is not a true error, happens when thread is aborted
                ATrace.Exception(ex)
                Throw

            Catch ex As Exception

                'Throw exception
                ATrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: Error retrieving data from table ""DISCOUNTTYPE"": " & ex.Message, ex)

            End Try

            'Return filled data set
            Return dsDISCOUNTTYPE

        End Using

    End Function

End Class
