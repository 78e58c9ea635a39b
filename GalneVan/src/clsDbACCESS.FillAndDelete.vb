' Builds and runs SQL against the ACCESS table through SqlClient, either filling a caller's
' DataSet table named "ACCESS" with the columns fldAccessID, fldAccessDescription and
' fldAccessActive, or deleting rows. Every method follows the same path. It opens a TraceObject
' scope and composes the statement from fixed text, a WHERE clause built from parameter names and,
' for the Sort variants, a checked ORDER BY tail. It then attaches parameters and runs with a
' 5-second timeout, reporting any exception to the TraceObject and rethrowing it wrapped in an
' ApplicationException. Overloads differ only in whether they take a caller's connection, a
' transaction on that connection, an ID or free-form parameters. Only the two Delete overloads
' without a connection argument open their own, from g_strConnectionString.
Partial Public NotInheritable Class clsDbACCESS


    '   /// <summary>
    '   /// Fills a DataSet with the data retrieved from the table using a LIKE command.
    '   /// </summary>
    '   /// <param name="dsDataSet"></param>
    '   /// <param name="scConnection"></param>
    '   /// <param name="aspParams"></param>

    Friend Shared Sub FillLike(ByVal dsDataSet As System.Data.DataSet, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter())

        ' The trace object wraps the whole body, so it is disposed on every exit, including the
        ' rethrow paths in the Catch blocks below.
        Using objPerformance As New Global.GalneVan.modPerformance.TraceObject

            Try
                Dim strSQL As String
                Dim strWhere As New List(Of String)
                Dim spParam As SqlClient.SqlParameter

                strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"

                ' Each parameter's name doubles as its column name: with @fldAccessDescription =
                ' "Adm%" and @fldAccessActive = True, the loop yields "[fldAccessDescription] LIKE
                ' @fldAccessDescription" and "[fldAccessActive] = @fldAccessActive".
                For Each spParam In aspParams

                    ' The name is pasted into the SQL text, so it needs the '@' prefix to form a
                    ' placeholder SQL Server can bind. This exception is itself caught below and
                    ' rethrown wrapped, so callers see it behind the "clsDbACCESS.Fill" prefix.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Only values whose runtime type is String get LIKE; DBNull, Nothing, numbers
                    ' and booleans take the equality branch. No wildcards are added, so a string
                    ' without % or _ matches only its exact text.
                    If TypeOf spParam.Value Is String Then
                        ' Trim strips the '@', so "@fldAccessID" becomes the bracketed column
                        ' "[fldAccessID]".
                        strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If

                Next

                ' With no parameters the WHERE clause is left off and the whole table is read.
                ' With several, the terms join as "WHERE a AND b", so every condition must hold.
                If strWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
                End If


                ' The command uses the caller's connection. SqlDataAdapter.Fill opens it if it is
                ' closed and closes it again afterwards, but leaves an already open connection
                ' open.
                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    'Catch exception If the fill does too long
                    sqlCommand.CommandTimeout = 5

                    ' The caller's own SqlParameter objects are attached here, so their names must
                    ' match the placeholders written into strSQL above.
                    sqlCommand.Parameters.AddRange(aspParams)

                    Using sqlDataAdapater As New SqlClient.SqlDataAdapter(sqlCommand)
                        ' Rows are loaded into the DataSet table "ACCESS", which Fill creates if
                        ' absent. A second call adds rows to that table rather than replacing it,
                        ' unless a primary key on the table lets them merge.
                        sqlDataAdapater.Fill(dsDataSet, "ACCESS")
                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                ' A ThreadAbortException is logged and rethrown unchanged, because the runtime
                ' re-raises it at the end of the catch block anyway; wrapping it would not stop
                ' the abort.
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                ' Every other failure, including the validation exceptions thrown above, is logged
                ' and rethrown as an ApplicationException that keeps the original as
                ' InnerException and prefixes its message.
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    '   /// <summary>
    '   /// Fills a DataSet with the data retrieved from the table using a LIKE command.
    '   /// </summary>
    '   /// <param name="dsDataSet"></param>
    '   /// <param name="strOrderBy">Order by what colum(s)? (No "ORDER BY" needed.)</param>
    '   /// <param name="scConnection"></param>
    '   /// <param name="aspParams"></param>

    Friend Shared Sub FillLikeSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter())

        Using objPerformance As New Global.GalneVan.modPerformance.TraceObject

            Try
                Dim strSQL As String
                Dim strWhere As New List(Of String)
                Dim spParam As SqlClient.SqlParameter

                strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"

                ' WHERE terms are built exactly as in FillLike: string values compare with LIKE,
                ' all others with =.
                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    If TypeOf spParam.Value Is String Then
                        strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If

                Next

                If strWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
                End If

                ' strOrderBy is concatenated into the SQL text, so it is first matched against a
                ' pattern that admits only comma-separated items made of word characters, brackets
                ' and dots, each optionally followed by ASC or DESC in any case.
                ' "[fldAccessDescription] desc, fldAccessID" passes. "fldAccessID + 1" and an
                ' empty string fail, since '+' is not allowed and at least one item is required.
                If Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*[\w\[\]\.]+(\s+(ASC|DESC))?(\s*,\s*[\w\[\]\.]+(\s+(ASC|DESC))?)*\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If

                ' ORDER BY follows WHERE, as SQL requires. With one LIKE parameter and
                ' "fldAccessID DESC", the text ends "... WHERE [fldAccessDescription] LIKE
                ' @fldAccessDescription ORDER BY fldAccessID DESC".
                strSQL &= " ORDER BY " & strOrderBy

                ' The regex checks only shape, so a sort item naming a column the server cannot
                ' resolve passes it and fails only when the statement runs here.
                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    'Catch exception If the fill does too long
                    sqlCommand.CommandTimeout = 5

                    sqlCommand.Parameters.AddRange(aspParams)

                    Using sqlDataAdapater As New SqlClient.SqlDataAdapter(sqlCommand)
                        ' Fill appends rows in the order the reader returns them, so the DataTable
                        ' keeps the requested sort.
                        sqlDataAdapater.Fill(dsDataSet, "ACCESS")
                    End Using

                End Using

            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    '   /// <summary>
    '   /// Fills a DataSet with the data retrieved from the table.
    '   /// </summary>
    '   /// <param name="dsDataSet"></param>
    '   /// <param name="scConnection"></param>
    '   /// <param name="lngfldAccessID"></param>

    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal lngfldAccessID As Int64)

        Using objPerformance As New Global.GalneVan.modPerformance.TraceObject

            Try
                Dim strSQL As String
                ' The ID is the only filter. An ID that matches nothing fills no rows and raises
                ' no error.
                strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] WHERE [fldAccessID] = @fldAccessID"

                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    'Catch exception If the fill does too long
                    sqlCommand.CommandTimeout = 5

                    ' AddWithValue infers the SQL type from the Int64 argument, giving a bigint
                    ' parameter named to match the placeholder in strSQL.
                    sqlCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                    Using sqlDataAdapater As New SqlClient.SqlDataAdapter(sqlCommand)
                        sqlDataAdapater.Fill(dsDataSet, "ACCESS")
                    End Using

                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    '   /// <summary>
    '   /// Fills a DataSet with the data retrieved from the table.
    '   /// </summary>
    '   /// <param name="dsDataSet"></param>
    '   /// <param name="strOrderBy">Order by what colum(s)? (No "ORDER BY" needed.)</param>
    '   /// <param name="scConnection"></param>
    '   /// <param name="lngfldAccessID"></param>

    Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal lngfldAccessID As Int64)

        Using objPerformance As New Global.GalneVan.modPerformance.TraceObject

            Try
                Dim strSQL As String

                ' Here the order text is checked before the SQL string is built, so a rejected
                ' value fails before any command is created. The pattern is the same one used by
                ' every Sort overload.
                If Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*[\w\[\]\.]+(\s+(ASC|DESC))?(\s*,\s*[\w\[\]\.]+(\s+(ASC|DESC))?)*\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If

                ' With "fldAccessDescription ASC", the statement becomes "... WHERE [fldAccessID]
                ' = @fldAccessID ORDER BY fldAccessDescription ASC".
                strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] WHERE [fldAccessID] = @fldAccessID ORDER BY " & strOrderBy

                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    'Catch exception If the fill does too long
                    sqlCommand.CommandTimeout = 5

                    ' The parameter name must be exactly "@fldAccessID", the placeholder written
                    ' into strSQL; SQL Server raises an error for a placeholder with no value
                    ' supplied.
                    sqlCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                    Using sqlDataAdapater As New SqlClient.SqlDataAdapter(sqlCommand)
                        sqlDataAdapater.Fill(dsDataSet, "ACCESS")
                    End Using

                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    '   /// <summary>
    '   /// Fills a DataSet with the data retrieved from the table.
    '   /// </summary>
    '   /// <param name="dsDataSet"></param>
    '   /// <param name="scConnection"></param>
    '   /// <param name="stTransaction">The SqlTransaction in whose scope the Select occurs.</param>

    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction)

        Using objPerformance As New Global.GalneVan.modPerformance.TraceObject

            Try
                Dim strSQL As String
                ' No WHERE clause and no parameters: every row of ACCESS is read inside the
                ' caller's transaction.
                strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"

                ' Passing stTransaction ties the command to the transaction the caller began on
                ' scConnection. A command without it on a connection with a pending local
                ' transaction makes SqlClient throw InvalidOperationException.
                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) 'Catch exception If the fill does too long
                    ' Five seconds replaces SqlCommand's default of 30. A longer wait raises a
                    ' timeout SqlException, which the generic Catch wraps.
                    sqlCommand.CommandTimeout = 5

                    Using sqlDataAdapater As New SqlClient.SqlDataAdapter(sqlCommand)
                        ' The read runs inside the transaction, so inserts or deletes that same
                        ' transaction made earlier are reflected in the rows returned.
                        sqlDataAdapater.Fill(dsDataSet, "ACCESS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    '   /// <summary>
    '   /// Fills a DataSet with the data retrieved from the table.
    '   /// </summary>
    '   /// <param name="dsDataSet"></param>
    '   /// <param name="strOrderBy">Order by what colum(s)? (No "ORDER BY" needed.)</param>
    '   /// <param name="scConnection"></param>
    '   /// <param name="stTransaction">The SqlTransaction in whose scope the Select occurs.</param>

    Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction)

        Using objPerformance As New Global.GalneVan.modPerformance.TraceObject

            Try
                Dim strSQL As String

                ' Validation precedes building strSQL. A Nothing strOrderBy makes Regex.IsMatch
                ' throw ArgumentNullException, which is also wrapped by the Catch below.
                If Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*[\w\[\]\.]+(\s+(ASC|DESC))?(\s*,\s*[\w\[\]\.]+(\s+(ASC|DESC))?)*\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If

                ' "fldAccessActive DESC, fldAccessDescription" sorts by fldAccessActive
                ' descending, with ties ordered by fldAccessDescription ascending, which is SQL's
                ' default direction.
                strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] ORDER BY " & strOrderBy

                ' A transaction exists only on an open connection, so Fill finds the connection
                ' open here and leaves it open for the caller's next step.
                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) 'Catch exception If the fill does too long
                    sqlCommand.CommandTimeout = 5

                    Using sqlDataAdapater As New SqlClient.SqlDataAdapter(sqlCommand)
                        sqlDataAdapater.Fill(dsDataSet, "ACCESS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    '   /// <summary>
    '   /// Fills a DataSet with data retrieved from the table using predefined criteria.
    '   /// </summary>
    '   /// <param name="dsDataSet"></param>
    '   /// <param name="scConnection"></param>
    '   /// <param name="stTransaction">The SqlTransaction in whose scope the Select occurs.</param>
    '   /// <param name="aspParams">Parameters that specify criteria to use to retrieve the data.</param>

    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)

        Using objPerformance As New Global.GalneVan.modPerformance.TraceObject

            Try
                Dim strSQL As String
                Dim strWhere As New List(Of String)
                Dim spParam As SqlClient.SqlParameter

                strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"

                ' Unlike FillLike, this overload compares every parameter with =, even strings, so
                ' a value of "Adm%" matches only the literal text "Adm%".
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' For @fldAccessID holding 7, this adds "[fldAccessID] = @fldAccessID", and
                    ' the value 7 travels separately in the parameter.
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' An empty ParamArray leaves the SELECT unfiltered, giving the same result as the
                ' transaction-only Fill overload above.
                If strWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
                End If


                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) 'Catch exception If the fill does too long
                    sqlCommand.CommandTimeout = 5

                    ' A parameter whose Value is DBNull produces "= NULL", which matches no rows
                    ' under SQL Server's default ANSI_NULLS setting, so null columns cannot be
                    ' selected through this overload.
                    sqlCommand.Parameters.AddRange(aspParams)

                    Using sqlDataAdapater As New SqlClient.SqlDataAdapter(sqlCommand)
                        sqlDataAdapater.Fill(dsDataSet, "ACCESS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    '   /// <summary>
    '   /// Fills a DataSet with data retrieved from the table using predefined criteria.
    '   /// </summary>
    '   /// <param name="dsDataSet"></param>
    '   /// <param name="strOrderBy">Order by what colum(s)? (No "ORDER BY" needed.)</param>
    '   /// <param name="scConnection"></param>
    '   /// <param name="stTransaction">The SqlTransaction in whose scope the Select occurs.</param>
    '   /// <param name="aspParams">Parameters that specify criteria to use to retrieve the data.</param>

    Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)

        Using objPerformance As New Global.GalneVan.modPerformance.TraceObject

            Try
                Dim strSQL As String
                Dim strWhere As New List(Of String)
                Dim spParam As SqlClient.SqlParameter

                strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"

                ' WHERE terms are equality-only, as in the transaction Fill above. They are
                ' checked before the ORDER BY text, so a bad parameter name is reported ahead of a
                ' bad sort string.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If strWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
                End If

                ' Spaces around commas are optional in the pattern, so "fldAccessID
                ' ASC,fldAccessDescription" passes.
                If Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*[\w\[\]\.]+(\s+(ASC|DESC))?(\s*,\s*[\w\[\]\.]+(\s+(ASC|DESC))?)*\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If

                ' With @fldAccessActive and "fldAccessID", the statement ends "... WHERE
                ' [fldAccessActive] = @fldAccessActive ORDER BY fldAccessID".
                strSQL &= " ORDER BY " & strOrderBy

                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) 'Catch exception If the fill does too long
                    sqlCommand.CommandTimeout = 5

                    sqlCommand.Parameters.AddRange(aspParams)

                    Using sqlDataAdapater As New SqlClient.SqlDataAdapter(sqlCommand)
                        sqlDataAdapater.Fill(dsDataSet, "ACCESS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    '   /// <summary>
    '   /// Fills a DataSet with data retrieved from the table using a LIKE command for string parameters and predefined criteria.
    '   /// </summary>
    '   /// <param name="dsDataSet"></param>
    '   /// <param name="scConnection"></param>
    '   /// <param name="stTransaction">The SqlTransaction in whose scope the Select occurs.</param>
    '   /// <param name="aspParams">Parameters that specify criteria to use to retrieve the data.</param>

    Friend Shared Sub FillLike(ByVal dsDataSet As System.Data.DataSet, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)

        Using objPerformance As New Global.GalneVan.modPerformance.TraceObject

            Try
                Dim strSQL As String
                Dim strWhere As New List(Of String)
                Dim spParam As SqlClient.SqlParameter

                strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"

                ' This mirrors the connection-only FillLike but runs inside stTransaction, so
                ' uncommitted changes made by that transaction are visible to the search.
                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The choice looks only at Value's runtime type, not at the parameter's
                    ' declared SqlDbType. An NVarChar parameter whose Value is still Nothing
                    ' therefore gets "=" rather than LIKE.
                    If TypeOf spParam.Value Is String Then
                        strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If

                Next

                If strWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
                End If


                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) 'Catch exception If the fill does too long
                    sqlCommand.CommandTimeout = 5

                    sqlCommand.Parameters.AddRange(aspParams)

                    Using sqlDataAdapater As New SqlClient.SqlDataAdapter(sqlCommand)
                        sqlDataAdapater.Fill(dsDataSet, "ACCESS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    '   /// <summary>
    '   /// Fills a DataSet with data retrieved from the table using a LIKE command for string parameters and predefined criteria.
    '   /// </summary>
    '   /// <param name="dsDataSet"></param>
    '   /// <param name="strOrderBy">Order by what colum(s)? (No "ORDER BY" needed.)</param>
    '   /// <param name="scConnection"></param>
    '   /// <param name="stTransaction">The SqlTransaction in whose scope the Select occurs.</param>
    '   /// <param name="aspParams">Parameters that specify criteria to use to retrieve the data.</param>

    Friend Shared Sub FillLikeSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)

        Using objPerformance As New Global.GalneVan.modPerformance.TraceObject

            Try
                Dim strSQL As String
                Dim strWhere As New List(Of String)
                Dim spParam As SqlClient.SqlParameter

                strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS]"

                ' With @fldAccessDescription = "A%", @fldAccessActive = True and strOrderBy
                ' "fldAccessDescription", the result is "... WHERE [fldAccessDescription] LIKE
                ' @fldAccessDescription AND [fldAccessActive] = @fldAccessActive ORDER BY
                ' fldAccessDescription".
                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    If TypeOf spParam.Value Is String Then
                        strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If

                Next

                If strWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
                End If

                ' Leading and trailing whitespace is allowed by the pattern, and the value is
                ' appended as given, surrounding spaces included.
                If Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*[\w\[\]\.]+(\s+(ASC|DESC))?(\s*,\s*[\w\[\]\.]+(\s+(ASC|DESC))?)*\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If

                strSQL &= " ORDER BY " & strOrderBy

                ' The command joins stTransaction, so the search sees that transaction's own
                ' uncommitted inserts, updates and deletes.
                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) 'Catch exception If the fill does too long
                    sqlCommand.CommandTimeout = 5

                    sqlCommand.Parameters.AddRange(aspParams)

                    Using sqlDataAdapater As New SqlClient.SqlDataAdapter(sqlCommand)
                        sqlDataAdapater.Fill(dsDataSet, "ACCESS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    '   /// <summary>
    '   /// Fills a DataSet with the data retrieved from the table.
    '   /// </summary>
    '   /// <param name="dsDataSet"></param>
    '   /// <param name="scConnection"></param>
    '   /// <param name="stTransaction">The SqlTransaction in whose scope the Select occurs.</param>
    '   /// <param name="lngfldAccessID"></param>

    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal lngfldAccessID As Int64)

        Using objPerformance As New Global.GalneVan.modPerformance.TraceObject

            Try
                Dim strSQL As String
                ' This is the same single-ID select as the connection-only Fill, but inside
                ' stTransaction, so a row inserted earlier by that transaction and not yet
                ' committed is found.
                strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [ACCESS] WHERE [fldAccessID] = @fldAccessID"

                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) 'Catch exception If the fill does too long
                    sqlCommand.CommandTimeout = 5

                    ' The Int64 argument becomes a bigint parameter, as in the other ID overloads.
                    sqlCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                    Using sqlDataAdapater As New SqlClient.SqlDataAdapter(sqlCommand)
                        sqlDataAdapater.Fill(dsDataSet, "ACCESS")
                    End Using

                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Fill: Error retrieving data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    '   /// <summary>
    '   /// Deletes a record in the table.
    '   /// </summary>
    '   /// <param name="lngfldAccessID"></param>

    Friend Shared Sub Delete(ByVal lngfldAccessID As Int64)

        Using objPerformance As New Global.GalneVan.modPerformance.TraceObject

            Try
                Dim strSQL As String

                strSQL = "DELETE FROM [ACCESS] WHERE [fldAccessID] = @fldAccessID"

                ' This overload owns its connection: it is built from g_strConnectionString,
                ' opened here, and disposed by the Using even when ExecuteNonQuery throws and
                ' skips the explicit Close below. Because the connection is separate, the delete
                ' runs outside any transaction the caller holds on another connection.
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    sqlConnection.Open()

                    Using sqlCommand As New SqlClient.SqlCommand(strSQL, sqlConnection)

                        'Catch exception If the fill does too long
                        sqlCommand.CommandTimeout = 5

                        sqlCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                        ' The affected-row count that ExecuteNonQuery returns is discarded, so
                        ' deleting an ID that does not exist completes without error. A delete
                        ' refused by the server, such as a constraint violation, surfaces as a
                        ' SqlException wrapped with the Delete prefix.
                        sqlCommand.ExecuteNonQuery()

                    End Using

                    sqlConnection.Close()

                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Delete: Error deleting data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    '   /// <summary>
    '   /// Deletes records in the table based on the where parameters.
    '   /// </summary>
    '   /// <param name="aspParams">If no parameters are provided, all records will be deleted from this table.</param>

    Friend Shared Sub Delete(ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter())

        Using objPerformance As New Global.GalneVan.modPerformance.TraceObject

            Try
                Dim strSQL As String
                Dim strWhere As New List(Of String)
                Dim spParam As SqlClient.SqlParameter

                strSQL = "DELETE FROM [ACCESS]"

                ' The connection is opened before the parameter names are checked, so a name
                ' without '@' still opens and then closes a connection before failing.
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    sqlConnection.Open()

                    For Each spParam In aspParams

                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If

                        ' Delete filters are equality-only: a string like "Adm%" deletes only rows
                        ' whose value is exactly that text.
                        strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                    Next

                    ' Conditions are joined with AND, so each extra parameter can only narrow the
                    ' set of rows deleted.
                    If strWhere.Count > 0 Then
                        strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
                    End If

                    Using sqlCommand As New SqlClient.SqlCommand(strSQL, sqlConnection)
                        'Catch exception If the fill does too long
                        sqlCommand.CommandTimeout = 5

                        sqlCommand.Parameters.AddRange(aspParams)

                        ' No row count is returned to the caller, so a filter that matches nothing
                        ' is indistinguishable from a successful delete.
                        sqlCommand.ExecuteNonQuery()

                    End Using

                    sqlConnection.Close()

                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Delete: Error deleting data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    '   /// <summary>
    '   /// Deletes a record in the table.
    '   /// </summary>
    '   /// <param name="scConnection"></param>
    '   /// <param name="lngfldAccessID"></param>

    Friend Shared Sub Delete(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal lngfldAccessID As Int64)

        Using objPerformance As New Global.GalneVan.modPerformance.TraceObject

            Try
                Dim strSQL As String
                strSQL = "DELETE FROM [ACCESS] WHERE [fldAccessID] = @fldAccessID"

                ' This runs on the caller's connection, which must already be open: unlike
                ' SqlDataAdapter.Fill, ExecuteNonQuery does not open a closed connection and
                ' throws InvalidOperationException instead.
                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection) 'Catch exception If the fill does too long
                    sqlCommand.CommandTimeout = 5

                    ' "@fldAccessID" must match the placeholder in strSQL; the Int64 argument
                    ' becomes a bigint parameter.
                    sqlCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                    sqlCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Delete: Error deleting data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    '   /// <summary>
    '   /// Deletes records in the table based on the where parameters.
    '   /// </summary>
    '   /// <param name="scConnection"></param>
    '   /// <param name="aspParams">If no parameters are provided, all records will be deleted from this table.</param>

    Friend Shared Sub Delete(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter())

        Using objPerformance As New Global.GalneVan.modPerformance.TraceObject

            Try
                Dim strSQL As String
                Dim strWhere As New List(Of String)
                Dim spParam As SqlClient.SqlParameter

                strSQL = "DELETE FROM [ACCESS]"

                ' WHERE construction is the same as in the self-connecting Delete, but nothing is
                ' opened here, and every name is validated before the command is created.
                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                Next

                If strWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
                End If

                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection) 'Catch exception If the fill does too long
                    sqlCommand.CommandTimeout = 5

                    ' The caller's SqlParameter instances are attached to this command, so each
                    ' must carry the value intended for the column its name spells.
                    sqlCommand.Parameters.AddRange(aspParams)

                    ' The command carries no transaction. If the caller's connection has a pending
                    ' local transaction, SqlClient rejects this call, and the transaction overload
                    ' below must be used instead.
                    sqlCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Delete: Error deleting data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    '   /// <summary>
    '   /// Deletes a record in the table.
    '   /// </summary>
    '   /// <param name="scConnection"></param>
    '   /// <param name="stTransaction">The SqlTransaction in whose scope the Delete occurs.</param>
    '   /// <param name="lngfldAccessID"></param>

    Friend Shared Sub Delete(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal lngfldAccessID As Int64)

        Using objPerformance As New Global.GalneVan.modPerformance.TraceObject

            Try
                Dim strSQL As String
                strSQL = "DELETE FROM [ACCESS] WHERE [fldAccessID] = @fldAccessID"

                ' The delete becomes part of stTransaction, so it is undone if the caller rolls
                ' back and persists only on commit.
                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) 'Catch exception If the fill does too long
                    sqlCommand.CommandTimeout = 5

                    sqlCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                    ' The deleted row stays locked until the caller ends the transaction, which
                    ' can block other sessions reading or changing it.
                    sqlCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Delete: Error deleting data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


    '   /// <summary>
    '   /// Deletes records in the table based on the where parameters.
    '   /// </summary>
    '   /// <param name="scConnection"></param>
    '   /// <param name="stTransaction">The SqlTransaction in whose scope the Delete occurs.</param>
    '   /// <param name="aspParams">If no parameters are provided, all records will be deleted from this table.</param>

    Friend Shared Sub Delete(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter())

        Using objPerformance As New Global.GalneVan.modPerformance.TraceObject

            Try
                Dim strSQL As String
                Dim strWhere As New List(Of String)
                Dim spParam As SqlClient.SqlParameter

                strSQL = "DELETE FROM [ACCESS]"

                ' Validation and WHERE building match the other parameter-based Delete overloads:
                ' for @fldAccessActive = False, the statement becomes "DELETE FROM [ACCESS] WHERE
                ' [fldAccessActive] = @fldAccessActive".
                For Each spParam In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    strWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                Next

                If strWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(strWhere.ToArray, " AND ")
                End If

                ' Binding stTransaction makes this multi-row delete commit or roll back together
                ' with the caller's other work on scConnection.
                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction) 'Catch exception If the fill does too long
                    sqlCommand.CommandTimeout = 5

                    sqlCommand.Parameters.AddRange(aspParams)

                    ' The number of rows removed is discarded, so the caller cannot tell from this
                    ' method whether any row matched.
                    sqlCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                ' The wrapped message carries the "clsDbACCESS.Delete" prefix, so a failed delete
                ' can be told apart from a failed fill.
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.Delete: Error deleting data from table ""ACCESS"": " & ex.Message, ex)
            End Try

        End Using

    End Sub


End Class
