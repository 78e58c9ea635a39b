' Reads the ProductLocation table's three columns (ID, description, active flag) through a
' SqlConnection and SqlTransaction that the caller supplies. It returns the rows either as a
' clsDtProductLocation table or inside a clsDsProductLocation dataset. Every reader builds one
' SELECT text and may append a WHERE clause built from the names of the caller's parameters and an
' ORDER BY clause screened by CheckProductLocationOrderBy. It then fills the result through a
' SqlDataAdapter. Filter values always travel as command parameters, and nothing here commits,
' rolls back or disposes the caller's transaction or connection. Each reader reports failures to
' its TraceObject and rethrows them wrapped in ApplicationException, except thread aborts, which
' pass through unchanged.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbProductLocation

    ''' <summary>
    ''' Allow only column names, brackets, dots, commas, whitespace and sort keywords in an ORDER BY clause
    ''' </summary>
    Private Shared Function CheckProductLocationOrderBy(strOrderBy As String) As String
        ' An absent sort becomes "(SELECT NULL)", which SQL Server accepts after ORDER BY as a
        ' constant expression. Callers that always append ORDER BY therefore still produce valid
        ' SQL, with no particular row order.
        If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
        ' Only a comma-separated list of column names, each optionally dotted or bracketed and
        ' optionally followed by ASC or DESC, passes. For example,
        ' "[fldProductLocationDescription] DESC, fldProductLocationID" is accepted. Any other
        ' word, semicolon, quote, hyphen or parenthesis raises
        ' ArgumentException before the SQL text is built.
        If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, "^\s*(?:(?:\[[\w\s\.,]+\]|\w+)(?:\.(?:\[[\w\s\.,]+\]|\w+))*(?:\s+(?:ASC|DESC))?(?:\s*,\s*(?:\[[\w\s\.,]+\]|\w+)(?:\.(?:\[[\w\s\.,]+\]|\w+))*(?:\s+(?:ASC|DESC))?)*)?\s*$", RegexOptions.IgnoreCase) Then Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
        ' The text comes back unchanged, neither normalized nor re-quoted, so its casing and
        ' spacing go into the SQL as written. Every sorted reader calls this inside its Try, so
        ' callers receive the ArgumentException only as the InnerException of the
        ' ApplicationException thrown by that reader's general Catch.
        Return strOrderBy
    End Function

#Region "GetDataTable"

    ''' <summary>
    ''' Load a ProductLocation table from the existing database with a WHERE clause using the listed parameters.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDtProductLocation
        ' The Using block disposes the TraceObject when the method leaves, by Return or by
        ' exception. Both Catch blocks report to it before the exception leaves the method.
        Using clsPerf = New TraceObject

            ' Declared outside the Try so it can be returned after it. Every path through the Try
            ' either assigns it at the Fill step or throws, so the Return never sees it unset.
            Dim dtProductLocation As clsDtProductLocation

            Try

                ' Parameters
                Dim lstfldParameters As New List(Of String)
                ' The column list is fixed. The only caller data that can enter this text is the
                ' parameter names, which become column names below.
                Dim strSql As String = "SELECT " & _
                                            "[fldProductLocationID], " & _
                                            "[fldProductLocationDescription], " & _
                                            "[fldProductLocationActive] " & _
                                        "FROM [ProductLocation]"
                ' An empty ParamArray, meaning no extra arguments, skips the loop, adds no WHERE
                ' clause and returns every row of the table.
                For Each spParam In aspParams

                    ' The parameter name doubles as the column name, so it must carry the @ prefix
                    ' that SQL Server placeholders need. This exception is raised inside the Try,
                    ' so the general Catch below wraps it a second time before the caller sees it.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim strips @ from both ends, so a parameter named
                    ' "@fldProductLocationActive" yields "[fldProductLocationActive] =
                    ' @fldProductLocationActive". The bracketed name must match a ProductLocation
                    ' column, or SQL Server rejects the query with an invalid column error, which
                    ' reaches the caller wrapped.
                    lstfldParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                Next
                ' Terms are joined with AND, so every condition must hold. For example,
                ' @fldProductLocationActive and @fldProductLocationID give "WHERE
                ' [fldProductLocationActive] = @fldProductLocationActive AND
                ' [fldProductLocationID] = @fldProductLocationID".
                If lstfldParameters.Count > 0 Then strSql &= " WHERE " & Join(lstfldParameters.ToArray, " AND ")

                ' Passing stTransaction enlists the command in the caller's transaction. SqlClient
                ' requires it to be the transaction pending on scConnection, or Nothing when none
                ' is pending, or execution fails with InvalidOperationException.
                Using scmd As New SqlCommand(strSql, scConnection, stTransaction)

                    ' CommandTimeout is in seconds, so the query may run for up to one minute
                    ' before SqlClient abandons it and the resulting error is wrapped below.
                    scmd.CommandTimeout = 60
                    ' The same SqlParameter objects whose names built the WHERE text are attached
                    ' here, so each placeholder resolves to the value supplied with it. AddRange
                    ' throws if one of these objects already belongs to another command's
                    ' parameter collection.
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        ' A new typed table is created on every call, so rows from earlier calls
                        ' never mix into the result.
                        dtProductLocation = New clsDtProductLocation
                        ' If scConnection is closed, Fill opens it and closes it again afterwards.
                        ' An open connection, which a live transaction needs, is left open for the
                        ' caller.
                        sda.Fill(dtProductLocation)
                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException

                ' A thread abort is logged and rethrown with Throw, which keeps its original
                ' stack, rather than being wrapped like other errors.
                clsPerf.Exception(ex)
                Throw

            Catch ex As Exception

                clsPerf.Exception(ex)
                ' Every other failure is wrapped, including the @-prefix check, a bad column name
                ' and SQL or timeout errors. The wrapper's message adds the table name to the
                ' original message, and the original stays available as InnerException for callers
                ' that need its type or SQL error number.
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)

            End Try

            ' Reached only when the Try completed. No matching rows gives an empty table, not
            ' Nothing.
            Return dtProductLocation

        End Using
    End Function

    ''' <summary>
    ''' Load a ProductLocation table with sort order from the existing database
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDtProductLocation
        Using clsPerf = New TraceObject

            Dim dtProductLocation As clsDtProductLocation

            Try

                ' ORDER BY columns cannot be sent as parameters, so the sort text is concatenated
                ' into the SQL. The validator runs while this string is built, so a rejected sort
                ' fails before any command exists, and an empty sort gives "ORDER BY (SELECT
                ' NULL)".
                Dim strSql As String = "SELECT " & _
                                            "[fldProductLocationID], " & _
                                            "[fldProductLocationDescription], " & _
                                            "[fldProductLocationActive] " & _
                                        "FROM [ProductLocation] ORDER BY " & CheckProductLocationOrderBy(strOrderBy)
                ' No parameters are attached because the text has no placeholders. Every row of
                ' the table is returned in the requested order.
                Using scmd As New SqlCommand(strSql, scConnection, stTransaction)
                    scmd.CommandTimeout = 60
                    Using sda As New SqlDataAdapter(scmd)
                        dtProductLocation = New clsDtProductLocation
                        sda.Fill(dtProductLocation)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException

                clsPerf.Exception(ex)
                Throw

            Catch ex As Exception

                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)

            End Try

            Return dtProductLocation

        End Using
    End Function

    ''' <summary>
    ''' Load a ProductLocation table with sort order, with a WHERE clause using the listed parameters.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDtProductLocation
        Using clsPerf = New TraceObject

            ' Follows the same assign-or-throw pattern as the other readers, so the Return after
            ' the Try always has a filled table.
            Dim dtProductLocation As clsDtProductLocation

            Try

                ' Parameters
                Dim lstfldParameters As New List(Of String)
                Dim strSql As String = "SELECT " & _
                                            "[fldProductLocationID], " & _
                                            "[fldProductLocationDescription], " & _
                                            "[fldProductLocationActive] " & _
                                        "FROM [ProductLocation]"
                ' Builds the equality terms exactly as the unsorted parameter overload does: one
                ' "[column] = @name" per parameter, each name checked for its leading @.
                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstfldParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                Next
                If lstfldParameters.Count > 0 Then strSql &= " WHERE " & Join(lstfldParameters.ToArray, " AND ")
                ' ORDER BY must come after WHERE. With @fldProductLocationActive and the sort
                ' "fldProductLocationDescription DESC", the text ends "WHERE
                ' [fldProductLocationActive] = @fldProductLocationActive ORDER BY
                ' fldProductLocationDescription DESC".
                strSql &= " ORDER BY " & CheckProductLocationOrderBy(strOrderBy)

                Using scmd As New SqlCommand(strSql, scConnection, stTransaction)

                    scmd.CommandTimeout = 60
                    ' Attached after the text is complete. The SQL names its placeholders, so the
                    ' order of aspParams affects only the order of the AND terms, not which value
                    ' binds where.
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        dtProductLocation = New clsDtProductLocation
                        sda.Fill(dtProductLocation)
                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException

                clsPerf.Exception(ex)
                Throw

            Catch ex As Exception

                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)

            End Try

            Return dtProductLocation

        End Using
    End Function

    ''' <summary>
    ''' Load a ProductLocation table with a WHERE Like clause using the listed parameters.
    ''' </summary>
    Friend Shared Function GetDataTableLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDtProductLocation
        ' Differs from the equality reader only in how each term's operator is chosen. Validation,
        ' timeout, filling and error wrapping are identical.
        Using clsPerf = New TraceObject

            Dim dtProductLocation As clsDtProductLocation

            Try

                ' Parameters
                Dim lstfldParameters As New List(Of String)
                Dim strSql As String = "SELECT " & _
                                            "[fldProductLocationID], " & _
                                            "[fldProductLocationDescription], " & _
                                            "[fldProductLocationActive] " & _
                                        "FROM [ProductLocation]"
                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The test looks at the runtime type of Value, not at SqlDbType. A String
                    ' value of "North%" on @fldProductLocationDescription yields
                    ' "[fldProductLocationDescription] LIKE @fldProductLocationDescription", which
                    ' matches descriptions starting with North. The caller must supply any % or _
                    ' wildcards, and without them the pattern matches much as equality would.
                    If TypeOf spParam.Value Is String Then
                        lstfldParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Booleans, numbers, DBNull and Nothing are not Strings and fall here. For
                        ' example, True on @fldProductLocationActive gives
                        ' "[fldProductLocationActive] = @fldProductLocationActive".
                        lstfldParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If

                Next
                ' LIKE and equality terms can be mixed in one AND chain, such as a description
                ' pattern together with an exact active flag.
                If lstfldParameters.Count > 0 Then strSql &= " WHERE " & Join(lstfldParameters.ToArray, " AND ")

                Using scmd As New SqlCommand(strSql, scConnection, stTransaction)

                    scmd.CommandTimeout = 60
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        dtProductLocation = New clsDtProductLocation
                        sda.Fill(dtProductLocation)
                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException

                clsPerf.Exception(ex)
                Throw

            Catch ex As Exception

                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)

            End Try

            Return dtProductLocation

        End Using
    End Function

    ''' <summary>
    ''' Load a ProductLocation table with sort order, with a WHERE Like clause using the listed parameters.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDtProductLocation
        Using clsPerf = New TraceObject

            Dim dtProductLocation As clsDtProductLocation

            Try

                ' Parameters
                Dim lstfldParameters As New List(Of String)
                Dim strSql As String = "SELECT " & _
                                            "[fldProductLocationID], " & _
                                            "[fldProductLocationDescription], " & _
                                            "[fldProductLocationActive] " & _
                                        "FROM [ProductLocation]"
                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The LIKE-or-equals choice is made per parameter, just as in
                    ' GetDataTableLike, before any sort is considered.
                    If TypeOf spParam.Value Is String Then
                        lstfldParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstfldParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If

                Next
                If lstfldParameters.Count > 0 Then strSql &= " WHERE " & Join(lstfldParameters.ToArray, " AND ")
                ' The validated sort is appended verbatim after the mixed WHERE chain. A sort such
                ' as "[fldProductLocationDescription] ASC" passes and keeps its brackets.
                strSql &= " ORDER BY " & CheckProductLocationOrderBy(strOrderBy)

                Using scmd As New SqlCommand(strSql, scConnection, stTransaction)

                    scmd.CommandTimeout = 60
                    ' The LIKE patterns travel as parameter values, so wildcard characters in them
                    ' never alter the SQL text itself.
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        dtProductLocation = New clsDtProductLocation
                        sda.Fill(dtProductLocation)
                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException

                clsPerf.Exception(ex)
                Throw

            Catch ex As Exception

                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)

            End Try

            Return dtProductLocation

        End Using
    End Function

    ''' <summary>
    ''' Load a single record from the database into a ProductLocation table
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldProductLocationID As Long) As clsDtProductLocation
        Using clsPerf = New TraceObject

            Dim dtProductLocation As clsDtProductLocation

            Try

                ' The ID placeholder is written into the text, so only its value varies between
                ' calls. An ID with no matching row returns an empty table.
                Dim strSql As String = "SELECT " & _
                                            "[fldProductLocationID], " & _
                                            "[fldProductLocationDescription], " & _
                                            "[fldProductLocationActive] " & _
                                        "FROM [ProductLocation] " & _
                                        "WHERE [fldProductLocationID] = @fldProductLocationID"

                Using scmd As New SqlCommand(strSql, scConnection, stTransaction)
                    scmd.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the .NET Long, which maps to bigint.
                    ' SQL Server compares it with fldProductLocationID under its usual conversion
                    ' rules.
                    scmd.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)
                    Using sda As New SqlDataAdapter(scmd)
                        dtProductLocation = New clsDtProductLocation
                        sda.Fill(dtProductLocation)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException

                clsPerf.Exception(ex)
                Throw

            Catch ex As Exception

                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)

            End Try

            Return dtProductLocation

        End Using
    End Function

    ''' <summary>
    ''' Load a single record from the database into a ProductLocation table, with sort order
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldProductLocationID As Long) As clsDtProductLocation
        Using clsPerf = New TraceObject

            Dim dtProductLocation As clsDtProductLocation

            Try

                ' The validated sort follows the fixed ID filter. With an empty sort the text ends
                ' "WHERE [fldProductLocationID] = @fldProductLocationID ORDER BY (SELECT NULL)".
                Dim strSql As String = "SELECT " & _
                                            "[fldProductLocationID], " & _
                                            "[fldProductLocationDescription], " & _
                                            "[fldProductLocationActive] " & _
                                        "FROM [ProductLocation] " & _
                                        "WHERE [fldProductLocationID] = @fldProductLocationID" & _
                                        " ORDER BY " & CheckProductLocationOrderBy(strOrderBy)

                Using scmd As New SqlCommand(strSql, scConnection, stTransaction)
                    scmd.CommandTimeout = 60
                    ' Bound by name to the placeholder written into the text above, so the sort
                    ' clause cannot disturb it.
                    scmd.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)
                    Using sda As New SqlDataAdapter(scmd)
                        dtProductLocation = New clsDtProductLocation
                        sda.Fill(dtProductLocation)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException

                clsPerf.Exception(ex)
                Throw

            Catch ex As Exception

                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)

            End Try

            Return dtProductLocation

        End Using
    End Function

#End Region

#Region "GetDataSet"

    ''' <summary>
    ''' Load a ProductLocation table from the existing database
    ''' </summary>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsProductLocation
        Using clsPerf = New TraceObject

            Dim dsProductLocation As clsDsProductLocation

            Try

                ' No filter and no sort: every row comes back in whatever order the server
                ' produces.
                Dim strSql As String = "SELECT " & _
                                            "[fldProductLocationID], " & _
                                            "[fldProductLocationDescription], " & _
                                            "[fldProductLocationActive] " & _
                                        "FROM [ProductLocation]"
                Using scmd As New SqlCommand(strSql, scConnection, stTransaction)
                    scmd.CommandTimeout = 60
                    Using sda As New SqlDataAdapter(scmd)
                        ' A new typed dataset is created on every call, so no rows from a previous
                        ' call remain.
                        dsProductLocation = New clsDsProductLocation
                        ' The source table name "ProductLocation" maps the result to the dataset
                        ' table of that name, and Fill adds such a table if the dataset lacks one.
                        ' Callers read the rows from Tables("ProductLocation").
                        sda.Fill(dsProductLocation, "ProductLocation")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException

                clsPerf.Exception(ex)
                Throw

            Catch ex As Exception

                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)

            End Try

            Return dsProductLocation

        End Using
    End Function

    ''' <summary>
    ''' Load a ProductLocation table from the existing database
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsProductLocation
        Using clsPerf = New TraceObject

            Dim dsProductLocation As clsDsProductLocation

            Try

                ' Applies the same validation and empty-sort fallback as GetDataTableSort. Only
                ' the returned container differs.
                Dim strSql As String = "SELECT " & _
                                            "[fldProductLocationID], " & _
                                            "[fldProductLocationDescription], " & _
                                            "[fldProductLocationActive] " & _
                                        "FROM [ProductLocation] ORDER BY " & CheckProductLocationOrderBy(strOrderBy)
                Using scmd As New SqlCommand(strSql, scConnection, stTransaction)
                    scmd.CommandTimeout = 60
                    Using sda As New SqlDataAdapter(scmd)
                        dsProductLocation = New clsDsProductLocation
                        sda.Fill(dsProductLocation, "ProductLocation")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException

                clsPerf.Exception(ex)
                Throw

            Catch ex As Exception

                clsPerf.Exception(ex)
                ' Wrapped in the same way as the table readers, with this message naming
                ' GetDataSet.
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)

            End Try

            Return dsProductLocation

        End Using
    End Function

    ''' <summary>
    ''' Load a ProductLocation table from the existing database with a WHERE clause using the listed parameters.
    ''' </summary>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsProductLocation
        Using clsPerf = New TraceObject

            Dim dsProductLocation As clsDsProductLocation

            Try

                ' Parameters
                Dim lstfldParameters As New List(Of String)
                ' Mirrors the table-returning parameter overload. An empty ParamArray returns all
                ' rows, and each parameter adds one equality term.
                Dim strSql As String = "SELECT " & _
                                            "[fldProductLocationID], " & _
                                            "[fldProductLocationDescription], " & _
                                            "[fldProductLocationActive] " & _
                                        "FROM [ProductLocation]"
                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The column name comes from the parameter name with its @ trimmed, so
                    ' "@fldProductLocationID" filters on [fldProductLocationID].
                    lstfldParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                Next
                If lstfldParameters.Count > 0 Then strSql &= " WHERE " & Join(lstfldParameters.ToArray, " AND ")

                Using scmd As New SqlCommand(strSql, scConnection, stTransaction)

                    scmd.CommandTimeout = 60
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        dsProductLocation = New clsDsProductLocation
                        ' Rows go into the ProductLocation table of the new dataset, just as in
                        ' the unfiltered GetDataSet.
                        sda.Fill(dsProductLocation, "ProductLocation")
                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException

                clsPerf.Exception(ex)
                Throw

            Catch ex As Exception

                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)

            End Try

            Return dsProductLocation

        End Using
    End Function

    ''' <summary>
    ''' Load a ProductLocation table from the existing database with a WHERE clause using the listed parameters.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsProductLocation
        Using clsPerf = New TraceObject

            Dim dsProductLocation As clsDsProductLocation

            Try

                ' Parameters
                Dim lstfldParameters As New List(Of String)
                Dim strSql As String = "SELECT " & _
                                            "[fldProductLocationID], " & _
                                            "[fldProductLocationDescription], " & _
                                            "[fldProductLocationActive] " & _
                                        "FROM [ProductLocation]"
                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstfldParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                Next
                ' WHERE, if any, comes first, then the validated ORDER BY. A rejected sort reaches
                ' the caller as an ApplicationException wrapping the ArgumentException.
                If lstfldParameters.Count > 0 Then strSql &= " WHERE " & Join(lstfldParameters.ToArray, " AND ")
                strSql &= " ORDER BY " & CheckProductLocationOrderBy(strOrderBy)

                Using scmd As New SqlCommand(strSql, scConnection, stTransaction)

                    scmd.CommandTimeout = 60
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        dsProductLocation = New clsDsProductLocation
                        sda.Fill(dsProductLocation, "ProductLocation")
                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException

                clsPerf.Exception(ex)
                Throw

            Catch ex As Exception

                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)

            End Try

            Return dsProductLocation

        End Using
    End Function

    ''' <summary>
    ''' Load a ProductLocation table with a WHERE Like clause using the listed parameters.
    ''' </summary>
    Friend Shared Function GetDataSetLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsProductLocation
        Using clsPerf = New TraceObject

            Dim dsProductLocation As clsDsProductLocation

            Try

                ' Parameters
                Dim lstfldParameters As New List(Of String)
                Dim strSql As String = "SELECT " & _
                                            "[fldProductLocationID], " & _
                                            "[fldProductLocationDescription], " & _
                                            "[fldProductLocationActive] " & _
                                        "FROM [ProductLocation]"
                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' As in GetDataTableLike, a String value selects LIKE and any other value,
                    ' DBNull included, selects =. Wildcards must be inside the supplied string.
                    If TypeOf spParam.Value Is String Then
                        lstfldParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstfldParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If

                Next
                ' Mixed LIKE and equality terms are joined with AND into a single WHERE clause.
                If lstfldParameters.Count > 0 Then strSql &= " WHERE " & Join(lstfldParameters.ToArray, " AND ")

                Using scmd As New SqlCommand(strSql, scConnection, stTransaction)

                    scmd.CommandTimeout = 60
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        dsProductLocation = New clsDsProductLocation
                        sda.Fill(dsProductLocation, "ProductLocation")
                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException

                clsPerf.Exception(ex)
                Throw

            Catch ex As Exception

                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)

            End Try

            Return dsProductLocation

        End Using
    End Function

    ''' <summary>
    ''' Load a ProductLocation table with a WHERE Like clause using the listed parameters.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsProductLocation
        Using clsPerf = New TraceObject

            Dim dsProductLocation As clsDsProductLocation

            Try

                ' Parameters
                Dim lstfldParameters As New List(Of String)
                Dim strSql As String = "SELECT " & _
                                            "[fldProductLocationID], " & _
                                            "[fldProductLocationDescription], " & _
                                            "[fldProductLocationActive] " & _
                                        "FROM [ProductLocation]"
                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Makes the same per-parameter LIKE-or-equals choice as GetDataSetLike.
                    If TypeOf spParam.Value Is String Then
                        lstfldParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstfldParameters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If

                Next
                If lstfldParameters.Count > 0 Then strSql &= " WHERE " & Join(lstfldParameters.ToArray, " AND ")
                ' The validated sort is appended after the WHERE chain, or directly after FROM
                ' when no parameters were passed.
                strSql &= " ORDER BY " & CheckProductLocationOrderBy(strOrderBy)

                Using scmd As New SqlCommand(strSql, scConnection, stTransaction)

                    scmd.CommandTimeout = 60
                    scmd.Parameters.AddRange(aspParams)
                    Using sda As New SqlDataAdapter(scmd)
                        dsProductLocation = New clsDsProductLocation
                        sda.Fill(dsProductLocation, "ProductLocation")
                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException

                clsPerf.Exception(ex)
                Throw

            Catch ex As Exception

                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)

            End Try

            Return dsProductLocation

        End Using
    End Function

    ''' <summary>
    ''' Load a single record from the database into a ProductLocation table
    ''' </summary>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldProductLocationID As Long) As clsDsProductLocation
        Using clsPerf = New TraceObject

            Dim dsProductLocation As clsDsProductLocation

            Try

                Dim strSql As String = "SELECT " & _
                                            "[fldProductLocationID], " & _
                                            "[fldProductLocationDescription], " & _
                                            "[fldProductLocationActive] " & _
                                        "FROM [ProductLocation] " & _
                                        "WHERE [fldProductLocationID] = @fldProductLocationID"

                Using scmd As New SqlCommand(strSql, scConnection, stTransaction)
                    scmd.CommandTimeout = 60
                    ' Binds the Long ID as bigint to the placeholder fixed in the text above.
                    scmd.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)
                    Using sda As New SqlDataAdapter(scmd)
                        dsProductLocation = New clsDsProductLocation
                        ' Rows for the requested ID land in the dataset's ProductLocation table.
                        ' An ID with no row leaves that table empty rather than returning Nothing.
                        sda.Fill(dsProductLocation, "ProductLocation")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException

                clsPerf.Exception(ex)
                Throw

            Catch ex As Exception

                clsPerf.Exception(ex)
                ' Wrapped with the table name and original message, with the original exception
                ' kept as InnerException, as in every reader here.
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)

            End Try

            Return dsProductLocation

        End Using
    End Function

#End Region

End Class
