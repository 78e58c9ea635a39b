' Reads, deletes and looks up rows of the CONFIG table of keys, values and descriptions, and
' builds the SqlParameter objects that its filter methods consume. The filter methods take those
' parameters as a ParamArray. Each parameter's name, minus the leading '@', becomes a column name,
' and its value becomes a condition, so a parameter must be named after a column; the factory
' functions near the end produce such names. Overloads without a connection argument open and
' close their own connection from g_strConnectionString. The others run on a connection, and
' sometimes a transaction, that the caller has opened and keeps owning. Every database and lookup
' method lets ThreadAbortException pass and wraps any other exception in an ApplicationException
' that carries the original as its inner exception.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCONFIG

#Region "Fill() Functions"

    ''' <summary>
    ''' Allows simple wildcard filtering of CONFIG data items.
    ''' Filters use the Transact-SQL LIKE operator.
    ''' </summary>

    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, _
                        ByVal scConnection As SqlConnection, _
                        ByVal stTransaction As SqlTransaction, _
                        ByVal ParamArray aspParams As SqlParameter())

        ' The trace object spans the whole call: both catches below pass the exception to
        ' ot.Exception before rethrowing, and the Using disposes it whether the method returns or
        ' throws.
        Using ot As New modPerformance.TraceObject

            Try
                Dim strSQL As String, spParam As SqlParameter

                ' Build query statement

                Dim asFields As New List(Of String)

                ' The filled table gets only these three columns, in this order, so code reading
                ' the CONFIG table from dsDataSet can rely on them.
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"

                ' Build list of WHERE conditions

                For Each spParam In aspParams
                    ' The name check runs before any SQL is sent, so a misnamed parameter fails
                    ' without touching the database. Trim("@"c) strips '@' from both ends, so
                    ' "@fldConfigKey" gives the column "fldConfigKey".
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The operator is chosen from the value's type: a String gets LIKE, and
                    ' anything else, including the DBNull from ParamfldConfigValue(Nothing), gets
                    ' "=". For example, ParamfldConfigKey("A") plus LikeParamfldConfigValue("x")
                    ' produce "[fldConfigKey] LIKE @fldConfigKey" and "[fldConfigValue] LIKE
                    ' @fldConfigValue", the second bound to "%x%".
                    If TypeOf spParam.Value Is String Then
                        asFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' Append WHERE clause to SQL statement, if any conditions given

                If asFields.Count > 0 Then
                    ' Conditions are joined with AND, so every given parameter must match; with no
                    ' parameters there is no WHERE clause and all CONFIG rows are fetched.
                    strSQL &= " WHERE " & Join(asFields.ToArray(), " AND ")
                End If

                ' Execute query

                Using cmdToExecute As SqlCommand = scConnection.CreateCommand()
                    cmdToExecute.CommandText = strSQL
                    ' The timeout is in seconds; a query that runs longer than 5 seconds throws a
                    ' SqlException, which the catch below wraps.
                    cmdToExecute.CommandTimeout = 5

                    ' The transaction may be Nothing when none is open; when the caller has a
                    ' transaction pending on scConnection, SqlClient requires it to be set on the
                    ' command.
                    cmdToExecute.Transaction = stTransaction

                    ' Supply parameter values to query

                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' The caller's own SqlParameter objects were added to the command above, and
                    ' their names match the placeholders built in the loop by construction. The
                    ' adapter opens scConnection if it is closed and closes it again afterwards,
                    ' and adds rows to the DataTable named CONFIG in dsDataSet, creating that
                    ' table if it does not exist.
                    Using daAdapter As New SqlDataAdapter(cmdToExecute)
                        ' Retrieve records from database
                        daAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' ThreadAbortException is traced and rethrown as is, so it reaches the caller
                ' unwrapped.
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                ' Any other failure, including the misnamed-parameter check above, is wrapped with
                ' the original as InnerException; the message text names Fill for this method too.
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Allows simple wildcard filtering of CONFIG data items.
    ''' Filters use the Transact-SQL LIKE operator.
    ''' </summary>

    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, _
                        ByVal strOrderBy As String, _
                        ByVal scConnection As SqlConnection, _
                        ByVal stTransaction As SqlTransaction, _
                        ByVal ParamArray aspParams As SqlParameter())

        ' Builds the same filtered query as FillLike and then appends an ORDER BY clause; the
        ' WHERE rules, timeout, transaction and error handling are the same.
        Using ot As New modPerformance.TraceObject

            Try
                Dim strSQL As String, spParam As SqlParameter

                ' Build query statement

                Dim asFields As New List(Of String)

                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"

                ' Build list of WHERE conditions

                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        asFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' Append WHERE clause to SQL statement, if any conditions given

                If asFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(asFields.ToArray(), " AND ")
                End If

                ' strOrderBy is inserted as SQL text, not as a parameter, so it must be a valid
                ' ORDER BY list such as "[fldConfigKey] DESC". An empty string leaves a bare ORDER
                ' BY that the server rejects, and that error arrives wrapped in
                ' ApplicationException.
                strSQL &= " ORDER BY " & strOrderBy

                ' Execute query

                Using cmdToExecute As SqlCommand = scConnection.CreateCommand()
                    cmdToExecute.CommandText = strSQL
                    cmdToExecute.CommandTimeout = 5

                    cmdToExecute.Transaction = stTransaction

                    ' Supply parameter values to query

                    cmdToExecute.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdToExecute)
                        ' Retrieve records from database
                        daAdapter.Fill(dsDataSet, "CONFIG")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills dsDataSet with the record matching strfldConfigKey.
    ''' </summary>

    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
                        ByVal scConnection As SqlConnection, _
                        ByVal stTransaction As SqlTransaction, _
                        ByVal strfldConfigKey As String)

        ' Loads the row whose key equals strfldConfigKey, using "=" rather than LIKE, so % and _
        ' in the key have no pattern meaning; rows are added to the CONFIG table in dsDataSet as
        ' in FillLike.
        Using ot As New modPerformance.TraceObject

            Try
                ' Build query statement
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

                ' Execute query
                Using cmdToExecute As SqlCommand = scConnection.CreateCommand()

                    cmdToExecute.CommandText = strSQL
                    cmdToExecute.CommandTimeout = 5

                    ' AddWithValue below infers the parameter type from the String argument, so
                    ' the key is sent as nvarchar, unlike the VarChar parameters built by the
                    ' factory functions.
                    cmdToExecute.Transaction = stTransaction

                    ' Supply parameter values to query

                    cmdToExecute.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    Using daAdapter As New SqlDataAdapter(cmdToExecute)
                        ' Retrieve record from database
                        daAdapter.Fill(dsDataSet, "CONFIG")
                    End Using

                End Using

            Catch ex As System.Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Delete() Functions"

    ''' <summary>
    ''' Deletes the specific item.
    ''' </summary>

    Friend Shared Sub Delete(ByVal strfldConfigKey As String)
        ' Opens its own connection, deletes the row or rows whose key equals strfldConfigKey, and
        ' closes the connection; no transaction is used, so the delete commits by itself.
        Using ot As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "DELETE FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdToExecute As SqlCommand = scConnection.CreateCommand
                        cmdToExecute.CommandText = strSQL

                        cmdToExecute.CommandTimeout = 5
                        cmdToExecute.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                        ' The affected-row count is discarded, so a key with no row completes
                        ' without error.
                        cmdToExecute.ExecuteNonQuery()
                    End Using

                    ' Close is explicit here, and the Using still disposes the connection if
                    ' ExecuteNonQuery throws first.
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.Delete: Error deleting data from table ""CONFIG"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes items from "CONFIG" which match the given constraints.
    ''' </summary>

    Friend Shared Sub Delete(ByVal ParamArray aspParams As SqlParameter())
        ' Builds the filter as FillLike does, but uses "=" for every parameter, strings included,
        ' so a LikeParam value such as "%x%" is compared literally instead of as a pattern.
        Using ot As New modPerformance.TraceObject

            Try
                Dim strSQL As String, spParam As SqlParameter

                ' Build query statement

                Dim asFields As New List(Of String)

                ' Without parameters, no WHERE clause is appended and the statement deletes every
                ' row in CONFIG.
                strSQL = "DELETE FROM [CONFIG]"

                ' Build list of WHERE conditions

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' The connection is opened before the names are checked, so a misnamed
                    ' parameter throws while it is open; the enclosing Using disposes it.
                    For Each spParam In aspParams
                        If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        asFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    Next

                    ' Append WHERE clause to SQL statement, if any conditions given

                    If asFields.Count > 0 Then
                        ' For example, ParamfldConfigKey("A") yields "DELETE FROM [CONFIG] WHERE
                        ' [fldConfigKey] = @fldConfigKey" with "A" bound to the placeholder.
                        strSQL &= " WHERE " & Join(asFields.ToArray(), " AND ")
                    End If

                    Using cmdToExecute As SqlCommand = scConnection.CreateCommand()
                        cmdToExecute.CommandText = strSQL
                        cmdToExecute.CommandTimeout = 5

                        ' Supply parameter values to query

                        cmdToExecute.Parameters.AddRange(aspParams)
                        cmdToExecute.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.Delete: Error deleting data from table ""CONFIG"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes the specific item using the given SQL Connection.
    ''' </summary>

    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
                              ByVal strfldConfigKey As String)

        ' Runs on scConnection, which must already be open because ExecuteNonQuery does not open
        ' it; the caller keeps ownership, and the connection stays open afterwards.
        Using ot As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "DELETE FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

                ' No transaction is assigned, so this overload suits only a connection without a
                ' pending local transaction; otherwise SqlClient throws InvalidOperationException,
                ' and the overload that takes stTransaction covers that case.
                Using cmdToExecute As SqlCommand = scConnection.CreateCommand()
                    cmdToExecute.CommandText = strSQL

                    cmdToExecute.CommandTimeout = 5
                    cmdToExecute.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    cmdToExecute.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.Delete: Error deleting data from table ""CONFIG"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes items from "CONFIG" which match the given constraints, using the given SQL Connection.
    ''' </summary>

    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
                                ByVal ParamArray aspParams As SqlParameter())
        ' Combines the caller's open connection with the equality filter of the ParamArray Delete;
        ' an empty ParamArray deletes every row.
        Using ot As New modPerformance.TraceObject

            Try
                Dim strSQL As String, spParam As SqlParameter

                ' Build query statement

                Dim asFields As New List(Of String)

                strSQL = "DELETE FROM [CONFIG]"

                ' Build list of WHERE conditions

                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    asFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' Append WHERE clause to SQL statement, if any conditions given

                If asFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(asFields.ToArray(), " AND ")
                End If

                ' Execute query

                Using cmdToExecute As SqlCommand = scConnection.CreateCommand()
                    cmdToExecute.CommandText = strSQL
                    cmdToExecute.CommandTimeout = 5

                    ' Supply parameter values to query

                    cmdToExecute.Parameters.AddRange(aspParams)
                    ' As in the key-only overload on a caller's connection, no transaction is set
                    ' on this command.
                    cmdToExecute.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.Delete: Error deleting data from table ""CONFIG"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes the specific item using the given SQL Connection and SQL Transaction.
    ''' </summary>

    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
                                  ByVal stTransaction As SqlTransaction, _
                                  ByVal strfldConfigKey As String)

        ' Joins the caller's transaction, so the delete becomes permanent only when the caller
        ' commits, and is undone if it rolls back.
        Using ot As New modPerformance.TraceObject

            Try
                Dim strSQL As String = "DELETE FROM [CONFIG] WHERE [fldConfigKey] = @fldConfigKey"

                Using cmdToExecute As SqlCommand = scConnection.CreateCommand()
                    cmdToExecute.CommandText = strSQL

                    cmdToExecute.CommandTimeout = 5
                    ' stTransaction must belong to scConnection; Nothing is accepted only when no
                    ' transaction is pending on it.
                    cmdToExecute.Transaction = stTransaction
                    cmdToExecute.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    cmdToExecute.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.Delete: Error deleting data from table ""CONFIG"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes items from "CONFIG" which match the given constraints, using the given SQL Connection an SQL Transaction.
    ''' </summary>

    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, _
                                    ByVal stTransaction As SqlTransaction, _
                                    ByVal ParamArray aspParams As SqlParameter())
        ' Uses the equality filter with the caller's connection and transaction; with no
        ' parameters, every row is deleted inside that transaction.
        Using ot As New modPerformance.TraceObject

            Try
                Dim strSQL As String, spParam As SqlParameter

                ' Build query statement

                Dim asFields As New List(Of String)

                strSQL = "DELETE FROM [CONFIG]"

                ' Build list of WHERE conditions

                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    asFields.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' Append WHERE clause to SQL statement, if any conditions given

                If asFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(asFields.ToArray(), " AND ")
                End If

                ' Execute query

                Using cmdToExecute As SqlCommand = scConnection.CreateCommand()
                    cmdToExecute.CommandText = strSQL
                    cmdToExecute.CommandTimeout = 5

                    cmdToExecute.Transaction = stTransaction

                    ' Supply parameter values to query

                    cmdToExecute.Parameters.AddRange(aspParams)
                    cmdToExecute.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.Delete: Error deleting data from table ""CONFIG"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "LookupDataRowFromTable() / LookupDataTableFromTable() Functions"

    ''' <summary>
    ''' Search for a value within an existing table, with the given restrictions (fields implicitly AND'ed).
    ''' </summary>

    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDbCONFIG.clsDtCONFIG, ByVal ParamArray aspParams As SqlParameter()) As clsDbCONFIG.clsDrCONFIG
        ' Searches an already-loaded clsDtCONFIG in memory with DataTable.Select, with no database
        ' round trip, and returns the first matching row or Nothing.
        Dim spParam As SqlParameter

        Using ot As New modPerformance.TraceObject

            ' The conditions use DataColumn expression syntax, not Transact-SQL: values are
            ' written into the text as literals, and the column name is the parameter name minus
            ' its first character, without brackets.
            Dim WhereClause As New List(Of String)

            Try
                ' Generate "WHERE" clause
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The order of checks matters. A String is quoted even if it looks numeric,
                    ' and Boolean is tested before IsNumeric because IsNumeric returns True for
                    ' Boolean values. For example, "O'Brien" on @fldConfigKey becomes
                    ' "fldConfigKey = 'O''Brien'".
                    If TypeOf spParam.Value Is String Then
                        ' Escape any single quotes, and enclose the whole string in quotes.
                        WhereClause.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        ' CStr on a Boolean gives "True" or "False", which the expression parser
                        ' reads as Boolean constants.
                        WhereClause.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is DateTime Then
                        WhereClause.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        ' The invariant number format keeps "." as the decimal separator whatever
                        ' the thread culture, so 1.5 on @fldConfigValue becomes "fldConfigValue =
                        ' 1.5", not "1,5".
                        WhereClause.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        WhereClause.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        ' Any other type throws, DBNull included: ParamfldConfigValue(Nothing)
                        ' stores DBNull.Value, which is not numeric, so it ends here with a
                        ' message naming System.DBNull.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                ' With no parameters, the filter string is empty and Select returns every row of
                ' dtTable.
                Dim rows() As clsDrCONFIG

                ' Get array of matching rows - there will actually only be one.

                rows = dtTable.Select(String.Join(" AND ", WhereClause.ToArray))

                ' Only the first match is returned, even if several rows match; no match gives
                ' Nothing rather than an exception.
                If rows IsNot Nothing AndAlso rows.Length > 0 Then
                    Return rows(0)
                Else
                    Return Nothing
                End If

            Catch ex As System.Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.LookupDataRowFromTable: Error filtering data in table ""CONFIG"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Search for a group of values within an existing table.
    ''' </summary>

    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDbCONFIG.clsDtCONFIG, ByVal ParamArray aspParams As SqlParameter()) As clsDbCONFIG.clsDtCONFIG
        ' Builds the same filter as LookupDataRowFromTable, but copies every matching row into a
        ' new clsDtCONFIG and returns that table.
        Dim spParam As SqlParameter, drResult As clsDbCONFIG.clsDrCONFIG

        Using ot As New modPerformance.TraceObject

            Dim WhereClause As New List(Of String)
            Dim dtResults As clsDbCONFIG.clsDtCONFIG

            Try
                ' The result is a separate table: rows in dtTable are neither moved nor changed,
                ' and a filter that matches nothing returns this table empty rather than Nothing.
                dtResults = New clsDbCONFIG.clsDtCONFIG

                ' Generate "WHERE" clause
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        ' Escape any single quotes, and enclose the whole string in quotes.
                        WhereClause.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        WhereClause.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is DateTime Then
                        WhereClause.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        WhereClause.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        WhereClause.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                Dim rows() As clsDrCONFIG

                ' Get array of matching rows.

                rows = dtTable.Select(String.Join(" AND ", WhereClause.ToArray))

                If rows IsNot Nothing Then
                    For Each drResult In rows
                        ' ImportRow copies the row's values and its RowState, so a row that is
                        ' Added or Modified in dtTable keeps that state in the result.
                        dtResults.ImportRow(drResult)
                    Next
                End If

            Catch ex As System.Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.LookupDataTableFromTable: Error filtering data in table ""CONFIG"": " & ex.Message, ex)
            End Try
            ' Reached only when the Try completed; any failure has already left through the
            ' wrapping throw.
            Return dtResults
        End Using
    End Function

#End Region

#Region "Parameter Factory + Specific Wildcard Search Factory"

    ''' <summary>
    ''' Create a parameter for the field [fldConfigKey].
    ''' </summary>

    Friend Shared Function ParamfldConfigKey(ByVal strfldConfigKey As String) As SqlParameter
        ' Builds an exact-match parameter. Its String value makes FillLike compare with LIKE, but
        ' no wildcards are added. Unlike ParamfldConfigValue, a Nothing key is kept as Nothing
        ' rather than turned into DBNull.
        Dim spParam As New SqlParameter

        ' The name minus '@' is the column name the filter methods derive, so it has to stay equal
        ' to the column's name.
        spParam.ParameterName = "@fldConfigKey"
        spParam.SqlDbType = Data.SqlDbType.VarChar
        spParam.Value = strfldConfigKey

        Return spParam
    End Function

    ''' <summary>
    ''' Create a parameter for searching with the LIKE command for the field [fldConfigKey].
    ''' </summary>

    Friend Shared Function LikeParamfldConfigKey(ByVal strfldConfigKey As String) As SqlParameter
        Dim spParam As New SqlParameter

        spParam.ParameterName = "@fldConfigKey"
        ' Because the value is always a String, FillLike and FillLikeSort compare this field with
        ' LIKE; the Delete overloads and the lookup functions use "=", where the added % signs and
        ' bracket escapes are compared literally.
        spParam.SqlDbType = Data.SqlDbType.VarChar
        ' "[", "%" and "_" are escaped in brackets, so they match literally. For example,
        ' "50%" becomes "%50[%]%", which matches any key containing "50%". A Nothing argument
        ' throws NullReferenceException.
        spParam.Value = "%" & strfldConfigKey.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

        Return spParam
    End Function

    ''' <summary>
    ''' Create a parameter for the field [fldConfigValue].
    ''' </summary>

    Friend Shared Function ParamfldConfigValue(ByVal strfldConfigValue As String) As SqlParameter
        Dim spParam As New SqlParameter

        spParam.ParameterName = "@fldConfigValue"
        spParam.SqlDbType = Data.SqlDbType.VarChar

        ' Nothing becomes DBNull.Value, so FillLike then uses "=" because the value is no longer a
        ' String, and with ANSI_NULLS on, a comparison with NULL matches no rows.
        If strfldConfigValue Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strfldConfigValue
        End If

        Return spParam
    End Function

    ''' <summary>
    ''' Create a parameter for searching with the LIKE command for the field [fldConfigValue].
    ''' </summary>

    Friend Shared Function LikeParamfldConfigValue(ByVal strfldConfigValue As String) As SqlParameter
        Dim spParam As New SqlParameter

        spParam.ParameterName = "@fldConfigValue"
        spParam.SqlDbType = Data.SqlDbType.VarChar
        ' "[", "%" and "_" are escaped the same way, and a Nothing argument throws
        ' NullReferenceException.
        spParam.Value = "%" & strfldConfigValue.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

        Return spParam
    End Function

    ''' <summary>
    ''' Create a parameter for the field [ConfigDescription].
    ''' </summary>

    Friend Shared Function ParamConfigDescription(ByVal strConfigDescription As String) As SqlParameter
        Dim spParam As New SqlParameter

        spParam.ParameterName = "@ConfigDescription"
        spParam.SqlDbType = Data.SqlDbType.VarChar

        ' Nothing is mapped to DBNull.Value the same way as in ParamfldConfigValue, with the same
        ' effect on the Fill filters.
        If strConfigDescription Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strConfigDescription
        End If

        Return spParam
    End Function

    ''' <summary>
    ''' Create a parameter for searching with the LIKE command for the field [ConfigDescription].
    ''' </summary>

    Friend Shared Function LikeParamConfigDescription(ByVal strConfigDescription As String) As SqlParameter
        Dim spParam As New SqlParameter

        spParam.ParameterName = "@ConfigDescription"
        spParam.SqlDbType = Data.SqlDbType.VarChar
        ' "[", "%" and "_" are escaped the same way, and a Nothing argument throws
        ' NullReferenceException.
        spParam.Value = "%" & strConfigDescription.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

        Return spParam
    End Function

#End Region

#Region "GetValue() Function"

    ''' <summary>
    ''' Returns the stored value for strKey, or Nothing, opening and closing its own connection.
    ''' Nothing stands both for a missing key and for a stored NULL, so callers cannot tell those
    ''' two apart from the result.
    ''' </summary>
    Friend Shared Function GetValue(ByVal strKey As String) As String
        Using ot As New modPerformance.TraceObject
            Try
                Dim strSQL As String

                ' Build statement
                strSQL = "SELECT [fldConfigValue] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"

                Dim objValue As Object

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using cmdToExecute As SqlCommand = scConnection.CreateCommand
                        ' No CommandTimeout is set, so the SqlClient default of 30 seconds applies
                        ' here, not the 5 seconds used by the Fill and Delete methods.
                        cmdToExecute.CommandText = strSQL

                        cmdToExecute.Parameters.AddWithValue("@fldConfigKey", strKey)

                        ' Execute query
                        objValue = cmdToExecute.ExecuteScalar()
                    End Using

                    scConnection.Close()
                End Using

                ' ExecuteScalar gives Nothing when no row matches and DBNull when the value is
                ' NULL, and both map to Nothing; if several rows share the key, only the first
                ' row's value is returned.
                If objValue Is Nothing OrElse TypeOf (objValue) Is DBNull Then
                    Return Nothing
                Else
                    Return CStr(objValue)
                End If

            Catch ex As System.Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbConfig.GetValue: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get config value for strKey - if it does not exist, set it and return strDefault.
    ''' </summary>

    Friend Shared Function GetValue(ByVal strKey As String, ByVal strDefault As String) As String
        ' Reads a value and inserts strDefault for a missing key. For example, GetValue("Timeout",
        ' "30") with no such row inserts ("Timeout", "30") and returns "30"; a later call finds
        ' the row and returns its stored value. This overload does not use the trace object, so
        ' failures are wrapped but not traced.
        Dim strOutput As String = Nothing

        Try
            Using scConnection As New SqlConnection(g_strConnectionString)
                Dim strSQL As String

                scConnection.Open()

                ' Build statement
                strSQL = "SELECT [fldConfigValue] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"

                ' Execute query
                Using cmdToExecute As SqlCommand = scConnection.CreateCommand
                    cmdToExecute.CommandText = strSQL
                    cmdToExecute.Parameters.AddWithValue("@fldConfigKey", strKey)

                    Using drReader As SqlDataReader = cmdToExecute.ExecuteReader
                        ' Only the first row is read. A stored NULL returns strDefault, and the
                        ' default is not inserted.
                        If drReader.Read Then strOutput = If(drReader.IsDBNull(0), strDefault, CStr(drReader(0)))

                        ' The reader must be closed before the insert below runs a second command
                        ' on the same connection, since a connection allows one open reader at a
                        ' time unless MARS is enabled.
                        drReader.Close()
                    End Using
                End Using

                ' strOutput is Nothing here when no row was read, and also when strDefault is
                ' Nothing and the stored value is NULL; the insert runs in both cases and supplies
                ' no ConfigDescription.
                If strOutput Is Nothing Then
                    ' Item isn't already present - set it and return default.

                    strSQL = "INSERT INTO [Config] ([fldConfigKey], [fldConfigValue]) VALUES (@fldConfigKey, @fldConfigValue)"

                    Using cmdToExecute As SqlCommand = scConnection.CreateCommand
                        cmdToExecute.CommandText = strSQL
                        cmdToExecute.Parameters.AddWithValue("@fldConfigKey", strKey)
                        cmdToExecute.Parameters.AddWithValue("@fldConfigValue", strDefault)

                        cmdToExecute.ExecuteNonQuery()

                        ' The default is returned only after ExecuteNonQuery succeeds; if the
                        ' insert throws, the exception is wrapped and no value is returned.
                        strOutput = strDefault
                    End Using
                End If

                scConnection.Close()
            End Using

        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbConfig.GetValue: Error retrieving data from table ""Config"": " & ex.Message, ex)
        End Try

        Return strOutput
    End Function

    ''' <summary>
    ''' Does the same lookup and Nothing mapping as the first GetValue, on a connection the caller
    ''' has opened and keeps. No transaction is set on the command, so this overload must not be
    ''' called while a local transaction is pending on scConnection.
    ''' </summary>
    Friend Shared Function GetValue(ByVal scConnection As SqlConnection, ByVal strKey As String) As String
        Using ot As New modPerformance.TraceObject
            Try
                Dim strSQL As String

                ' Build statement
                strSQL = "SELECT [fldConfigValue] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"

                Dim objValue As Object

                Using cmdToExecute As SqlCommand = scConnection.CreateCommand
                    cmdToExecute.CommandText = strSQL

                    cmdToExecute.Parameters.AddWithValue("@fldConfigKey", strKey)

                    ' Execute query
                    objValue = cmdToExecute.ExecuteScalar()
                End Using

                If objValue Is Nothing OrElse TypeOf (objValue) Is DBNull Then
                    Return Nothing
                Else
                    Return CStr(objValue)
                End If

            Catch ex As System.Threading.ThreadAbortException
                ot.Exception(ex)
                Throw
            Catch ex As Exception
                ot.Exception(ex)
                Throw New ApplicationException("clsDbConfig.GetValue: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

End Class
