' Reads, filters, deletes and looks up rows of the [Config] key/value table, and builds parameters
' for its three columns. Filter-style methods take SqlParameter arrays whose names, without the
' leading "@", double as column names. FillLikeSort and the parameter-array Delete overloads turn
' these into SQL WHERE clauses. The two Lookup functions turn them into DataTable.Select filter
' strings over rows already loaded in memory. The overloads differ in connection handling: some
' open and close their own connection from g_strConnectionString, and others use a caller's
' connection, optionally inside the caller's transaction. The GetValue overloads read one value by
' key, and those given a default insert it when the key has no row.
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbConfig


#Region "Fill Functions"

    ''' <summary>
    ''' Load data table [Config] from database using the specified sort expression. SELECT by [fldConfigKey] LIKE sort
    ''' </summary>
    ''' <param name="dsDataSet">Destination data set</param>
    ''' <param name="strOrderBy">Field(s) to sort by (including ASC/DESC)</param>
    ''' <param name="scConnection">Database connection</param>
    ''' <param name="stTransaction">Database transaction/param>
    ''' <param name="aspParams">Select parameters. All strings will be handled as LIKEs</param>
    ''' <remarks>Primary Keys: fldConfigKey</remarks>
    Friend Shared Sub FillLikeSort(
            ByVal dsDataSet As DataSet,
            ByVal strOrderBy As String,
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal stTransaction As SqlClient.SqlTransaction,
            ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' Builds a SELECT over the three columns, adds one WHERE term per parameter and an
        ' optional checked ORDER BY, then fills the "Config" table of dsDataSet. Example:
        ' LikeParamfldConfigKey("db") and ParamConfigDescription(Nothing) give "... WHERE
        ' [fldConfigKey] LIKE @fldConfigKey AND [ConfigDescription] = @ConfigDescription", because
        ' the second value is DBNull rather than a String.
        Using objTrace As New TraceObject()
            Try

                Dim strSQL As String
                Dim arsbWhere As New List(Of String)
                Dim pParam As SqlClient.SqlParameter

                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

                For Each pParam In aspParams
                    ' The name is used both as the placeholder and, with "@" trimmed, as the
                    ' bracketed column name, so a name without the prefix is rejected. This
                    ' exception is caught by the general Catch below and rewrapped, so the caller
                    ' sees it as the InnerException.
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    ' Only String values get LIKE, and wildcards come from the value itself. A
                    ' value from ParamfldConfigKey still uses LIKE and matches equal text, but any
                    ' % or _ it contains acts as a wildcard. Other types, including DBNull.Value
                    ' from the nullable Param functions, use "=".
                    If TypeOf pParam.Value Is String Then
                        ' Trim removes "@" from both ends of the name, so "@fldConfigKey" yields
                        ' "[fldConfigKey] LIKE @fldConfigKey".
                        arsbWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
                    Else
                        arsbWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                    End If
                Next pParam

                ' With no parameters no WHERE is added, and every row of [Config] is loaded.
                If arsbWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(arsbWhere.ToArray, " AND ")
                End If

                ' The sort expression is joined into the SQL text as is, so it must first match
                ' g_strOrderByListPattern. Nothing skips this test. An empty or blank string is
                ' still tested, and only if it passes is it left out of the ORDER BY below.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                If Not String.IsNullOrWhiteSpace(strOrderBy) Then strSQL &= " ORDER BY " & strOrderBy

                ' Passing stTransaction lets the query run on a connection that has a transaction
                ' pending; the transaction must belong to scConnection.
                Using cmData As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' The timeout is 60 seconds here, while the GetValue commands keep the
                    ' SqlCommand default.
                    cmData.CommandTimeout = 60
                    ' A SqlParameter can belong to only one command's collection, so each call
                    ' needs fresh parameter objects, such as those the Param functions create on
                    ' every call.
                    cmData.Parameters.AddRange(aspParams)
                    Using adData As New SqlClient.SqlDataAdapter(cmData)
                        ' Rows are added to the data set's table named "Config", which the adapter
                        ' creates if the data set lacks it. The adapter opens a closed connection
                        ' for the fill and closes it again afterwards.
                        adData.Fill(dsDataSet, "Config")
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' Thread aborts are traced and then rethrown unchanged, so they are not wrapped
                ' like the other failures below.
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Every other failure is traced and wrapped in an ApplicationException that
                ' carries the original message text and keeps the original as InnerException.
                Throw New ApplicationException("clsDbConfig.Fill: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Load data table [Config] from database
    ''' </summary>
    ''' <param name="dsDataSet">Destination data set</param>
    ''' <param name="scConnection">Database connection</param>
    ''' <param name="stTransaction">Database transaction/param>
    ''' <param name="strfldConfigKey">fldConfigKey</param>
    ''' <remarks>Primary Keys: fldConfigKey</remarks>
    Friend Shared Sub Fill(
            ByVal dsDataSet As DataSet,
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal stTransaction As SqlClient.SqlTransaction,
            ByVal strfldConfigKey As String)

        ' Loads the rows whose key equals strfldConfigKey into the "Config" table of dsDataSet.
        ' Unlike FillLikeSort it uses exact equality, so % or _ in the key have no special
        ' meaning.
        Using objTrace As New TraceObject()
            Try

                Dim strSQL As String

                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"
                Using cmData As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmData.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the .NET value, so a String key is
                    ' sent as NVarChar here, while ParamfldConfigKey sends VarChar.
                    cmData.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                    Using adData As New SqlClient.SqlDataAdapter(cmData)
                        adData.Fill(dsDataSet, "Config")
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Fill: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region 'Fill Functions

#Region "Delete Functions"

    ''' <summary>
    ''' Delete data from table [Config]
    ''' </summary>
    ''' <param name="strfldConfigKey">fldConfigKey</param>
    ''' <remarks>Primary Keys: fldConfigKey</remarks>
    Friend Shared Sub Delete(
            ByVal strfldConfigKey As String)

        ' Opens its own connection from g_strConnectionString, so the delete runs and commits
        ' outside any transaction the caller holds. The Using block disposes the connection if the
        ' command fails.
        Using objTrace As New TraceObject()
            Try

                Dim strSQL As String

                strSQL = "DELETE FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmData As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmData.CommandTimeout = 60
                        cmData.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                        ' A key with no matching row is not an error; the statement simply affects
                        ' zero rows.
                        cmData.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Delete: Error deleting data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Delete affected data from the [Config] table.
    ''' </summary>
    ''' <param name="aspParams">Select parameters.</param>
    Friend Shared Sub Delete(
            ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' Builds "DELETE FROM [Config]" with one "[column] = @name" term per parameter, joined by
        ' AND, on a connection it opens itself. Unlike FillLikeSort, String values also use "=",
        ' so a LikeParam value is compared as literal text, % signs included.
        Using objTrace As New TraceObject()
            Try

                Dim strSQL As String
                Dim arsbWhere As New List(Of String)
                Dim pParam As SqlClient.SqlParameter

                strSQL = "DELETE FROM [Config]"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection is opened before the names are checked. A bad name therefore
                    ' still opens a connection, and the Using block then closes it.
                    scConnection.Open()

                    For Each pParam In aspParams
                        If Not pParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                        End If
                        arsbWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                    Next pParam

                    ' With an empty parameter list no WHERE is added, and the statement deletes
                    ' every row of [Config].
                    If arsbWhere.Count > 0 Then
                        strSQL &= " WHERE " & Join(arsbWhere.ToArray, " AND ")
                    End If

                    Using cmData As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmData.CommandTimeout = 60
                        cmData.Parameters.AddRange(aspParams)
                        cmData.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Delete: Error deleting data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Delete data from table [Config]
    ''' </summary>
    ''' <param name="scConnection">Database connection</param>
    ''' <param name="strfldConfigKey">fldConfigKey</param>
    ''' <remarks>Primary Keys: fldConfigKey</remarks>
    Friend Shared Sub Delete(
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal strfldConfigKey As String)

        ' Uses the caller's connection, which must already be open because the command does not
        ' open it, and leaves it open afterwards. With no transaction argument it cannot run on a
        ' connection that has a transaction pending; use the overload taking stTransaction there.
        Using objTrace As New TraceObject()
            Try

                Dim strSQL As String

                strSQL = "DELETE FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"
                Using cmData As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmData.CommandTimeout = 60
                    cmData.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                    cmData.ExecuteNonQuery()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Delete: Error deleting data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Delete affected data from the [Config] table.
    ''' </summary>
    ''' <param name="scConnection">Database connection</param>
    ''' <param name="aspParams">Select parameters.</param>
    Friend Shared Sub Delete(
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' Builds the WHERE clause the same way as the self-connecting parameter-array overload,
        ' but runs on the caller's open connection. An empty parameter list deletes all rows.
        Using objTrace As New TraceObject()
            Try

                Dim strSQL As String
                Dim arsbWhere As New List(Of String)
                Dim pParam As SqlClient.SqlParameter

                strSQL = "DELETE FROM [Config]"

                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    ' Example: ParamfldConfigKey("k1") and ParamfldConfigValue("v") give "DELETE
                    ' FROM [Config] WHERE [fldConfigKey] = @fldConfigKey AND [fldConfigValue] =
                    ' @fldConfigValue".
                    arsbWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                Next pParam

                If arsbWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(arsbWhere.ToArray, " AND ")
                End If

                Using cmData As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmData.CommandTimeout = 60
                    cmData.Parameters.AddRange(aspParams)
                    cmData.ExecuteNonQuery()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Delete: Error deleting data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Delete data from table [Config]
    ''' </summary>
    ''' <param name="scConnection">Database connection</param>
    ''' <param name="stTransaction">Database transaction/param>
    ''' <param name="strfldConfigKey">fldConfigKey</param>
    ''' <remarks>Primary Keys: fldConfigKey</remarks>
    Friend Shared Sub Delete(
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal stTransaction As SqlClient.SqlTransaction,
            ByVal strfldConfigKey As String)

        ' Runs the delete inside stTransaction, so it only takes effect if the caller commits, and
        ' a rollback keeps the row.
        Using objTrace As New TraceObject()
            Try

                Dim strSQL As String

                strSQL = "DELETE FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"
                Using cmData As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmData.CommandTimeout = 60
                    cmData.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                    cmData.ExecuteNonQuery()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Delete: Error deleting data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Delete affected data from the [Config] table.
    ''' </summary>
    ''' <param name="scConnection">Database connection</param>
    ''' <param name="stTransaction">Database transaction</param>
    ''' <param name="aspParams">Select parameters.</param>
    Friend Shared Sub Delete(
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal stTransaction As SqlClient.SqlTransaction,
            ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' Transactional form of the parameter-array delete, with the same rules: "=" for every
        ' value and the "@" prefix required. No parameters means every row is deleted within the
        ' transaction.
        Using objTrace As New TraceObject()
            Try

                Dim strSQL As String
                Dim arsbWhere As New List(Of String)
                Dim pParam As SqlClient.SqlParameter

                strSQL = "DELETE FROM [Config]"

                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    arsbWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                Next pParam

                If arsbWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(arsbWhere.ToArray, " AND ")
                End If

                Using cmData As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmData.CommandTimeout = 60
                    cmData.Parameters.AddRange(aspParams)
                    cmData.ExecuteNonQuery()
                End Using

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Delete: Error deleting data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

#End Region 'Delete Functions

#Region "LookupDataRowFromTable Functions"

    ''' <summary>
    ''' Select one row of data from [Config] by filtering the specified table. Selects by equality.
    ''' </summary>
    ''' <param name="dtTable">Data table to filter</param>
    '''<param name="aspParams">Select parameters. For blank select, pass no paramters. Strings will be handled as 'Equals'. Note that paramter name must match field name.</param>
    ''' <remarks>Primary Keys: fldConfigKey</remarks>
    Friend Shared Function LookupDataRowFromTable(
            ByVal dtTable As clsDbConfig.clsDtConfig,
            ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDrConfig

        ' Filters rows already loaded in dtTable in memory, without querying the database. Each
        ' parameter becomes a DataTable.Select expression term, the terms are joined with AND, and
        ' the first matching row or Nothing is returned.
        Using objTrace As New TraceObject()
            Dim astrWhere As New List(Of String)

            Try
                Dim pParam As SqlClient.SqlParameter
                Dim adrResults() As clsDrConfig

                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If

                    ' Each branch writes the value as a literal of the filter language, and the
                    ' order of tests matters. String is tested before IsNumeric, so text such as
                    ' "12" stays quoted. Example: "@fldConfigKey" with the value "it's" gives
                    ' "fldConfigKey = 'it''s'", doubling the quote so the literal stays closed.
                    If TypeOf pParam.Value Is String Then
                        astrWhere.Add(pParam.ParameterName.Substring(1) & " = '" & CType(pParam.Value, String).Replace("'", "''") & "'")
                    ElseIf TypeOf pParam.Value Is Boolean Then
                        ' Concatenating a Boolean yields True or False, which the filter syntax
                        ' accepts as literals. This branch and the Date branch come before
                        ' IsNumeric so those values get their own literal forms.
                        astrWhere.Add(pParam.ParameterName.Substring(1) & " = " & CBool(pParam.Value))
                    ElseIf TypeOf pParam.Value Is Date Then
                        ' Dates are written between # signs in month/day/year order with seven
                        ' fraction digits. The invariant culture is used so the separators do not
                        ' depend on the current locale.
                        astrWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, pParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", pParam.Value))
                    ElseIf IsNumeric(pParam.Value) Then
                        ' Invariant formatting keeps a period as the decimal separator, so 1.5 is
                        ' written "= 1.5" in any locale.
                        astrWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, pParam.ParameterName.Substring(1) & " = {0}", pParam.Value))
                    ElseIf TypeOf pParam.Value Is Guid Then
                        astrWhere.Add(pParam.ParameterName.Substring(1) & " = '" & pParam.Value.ToString & "'")
                    Else
                        ' Values of any other type end here, including DBNull.Value from
                        ' ParamfldConfigValue(Nothing). A parameter whose Value is Nothing fails
                        ' on GetType with a NullReferenceException, which the Catch below wraps.
                        Throw New ApplicationException("Cannot select by data type '" & pParam.Value.GetType.ToString() & "' on field [" & pParam.ParameterName.Substring(1) & "]")
                    End If
                Next pParam

                ' With no parameters the joined filter is empty, Select returns every row, and the
                ' first row it returns is the result.
                adrResults = CType(dtTable.Select(String.Join(" AND ", astrWhere.ToArray)), clsDrConfig())
                ' Nothing, rather than an exception, signals that no row matched.
                If adrResults Is Nothing OrElse adrResults.Length = 0 Then
                    Return Nothing
                End If

                Return adrResults(0)

            Catch exThread As Threading.ThreadAbortException
                'Do not trace thread aborts
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbConfig.LookupDataRowFromTable: Error filtering data in table ""Config"": " & ex.Message, ex)
            End Try
        End Using

    End Function 'LookupDataRowFromTable

    ''' <summary>
    ''' Select all rows of data from [Config] by filtering the specified table. Selects by equality.
    ''' </summary>
    ''' <param name="dtTable">Data table to filter</param>
    ''' <param name="aspParams">Select parameters. For blank select, pass no paramters. Strings will be handled as 'Equals'. Note that paramter name must match field name.</param>
    ''' <remarks>Primary Keys: fldConfigKey</remarks>
    Friend Shared Function LookupDataTableFromTable(
            ByVal dtTable As clsDbConfig.clsDtConfig,
            ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDtConfig

        ' Builds its filter the same way as LookupDataRowFromTable, but copies every match into a
        ' new clsDtConfig. With no parameters every row is copied, and with no match the returned
        ' table is empty rather than Nothing.
        Using objTrace As New TraceObject()
            Dim astrWhere As New List(Of String)
            Dim pParam As SqlClient.SqlParameter
            Dim adrResults() As clsDrConfig
            Dim drResult As clsDrConfig
            Dim dtResult As clsDtConfig

            Try
                dtResult = New clsDtConfig

                For Each pParam In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If

                    If TypeOf pParam.Value Is String Then
                        astrWhere.Add(pParam.ParameterName.Substring(1) & " = '" & CType(pParam.Value, String).Replace("'", "''") & "'")
                    ElseIf TypeOf pParam.Value Is Boolean Then
                        astrWhere.Add(pParam.ParameterName.Substring(1) & " = " & CBool(pParam.Value))
                    ElseIf TypeOf pParam.Value Is Date Then
                        astrWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, pParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", pParam.Value))
                    ElseIf IsNumeric(pParam.Value) Then
                        astrWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, pParam.ParameterName.Substring(1) & " = {0}", pParam.Value))
                    ElseIf TypeOf pParam.Value Is Guid Then
                        astrWhere.Add(pParam.ParameterName.Substring(1) & " = '" & pParam.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & pParam.Value.GetType.ToString() & "' on field [" & pParam.ParameterName.Substring(1) & "]")
                    End If
                Next pParam

                adrResults = CType(dtTable.Select(String.Join(" AND ", astrWhere.ToArray)), clsDrConfig())
                If adrResults IsNot Nothing Then
                    For Each drResult In adrResults
                        ' ImportRow copies the values and row state into dtResult, so edits to the
                        ' returned rows do not change dtTable.
                        dtResult.ImportRow(drResult)
                    Next
                End If

            Catch exThread As Threading.ThreadAbortException
                'Do not trace thread aborts
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbConfig.LookupDataTableFromTable: Error filtering data in table ""Config"": " & ex.Message, ex)
            End Try
            Return dtResult

        End Using

    End Function 'LookupDataTableFromTable

#End Region 'LookupDataRowFromTable Functions

#Region "Param Functions"

    ''' <summary>
    ''' Create a new (untyped) parameter for the [fldConfigKey] column.
    ''' </summary>
    Friend Shared Function ParamfldConfigKey(
            ByVal strfldConfigKey As String) As SqlClient.SqlParameter

        ' The name "@fldConfigKey" lets every filter method here derive the column from it. A
        ' Nothing key is stored as is, unlike ParamfldConfigValue, which maps Nothing to
        ' DBNull.Value.
        Return New SqlClient.SqlParameter() With {
            .ParameterName = "@fldConfigKey",
            .SqlDbType = SqlDbType.VarChar,
            .Value = strfldConfigKey
            }

    End Function

    ''' <summary>
    ''' Create a new (untyped) LIKE parameter for the [fldConfigKey] column.
    ''' </summary>
    Friend Shared Function LikeParamfldConfigKey(
            ByVal strfldConfigKey As String) As SqlClient.SqlParameter

        ' Wraps the text in % for a contains-match and escapes the LIKE special characters by
        ' bracketing them. "[" is replaced first so the brackets added for % and _ are not escaped
        ' again. Example: "a_b%" becomes "%a[_]b[%]%". A Nothing argument throws
        ' NullReferenceException from Replace.
        Return New SqlClient.SqlParameter() With {
            .ParameterName = "@fldConfigKey",
            .SqlDbType = SqlDbType.VarChar,
            .Value = "%" & strfldConfigKey.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
            }

    End Function

    ''' <summary>
    ''' Create a new (untyped) parameter for the [fldConfigValue] column.
    ''' </summary>
    Friend Shared Function ParamfldConfigValue(
            ByVal strfldConfigValue As String) As SqlClient.SqlParameter

        Dim pParam As New SqlClient.SqlParameter

        pParam.ParameterName = "@fldConfigValue"
        pParam.SqlDbType = SqlDbType.VarChar
        ' Nothing maps to DBNull.Value, so the parameter sends SQL NULL. FillLikeSort and the
        ' Delete overloads turn this into an "=" term, while the Lookup functions reject it as an
        ' unsupported type.
        If strfldConfigValue Is Nothing Then
            pParam.Value = DBNull.Value
        Else
            pParam.Value = strfldConfigValue
        End If

        Return pParam

    End Function

    ''' <summary>
    ''' Create a new (untyped) LIKE parameter for the [fldConfigValue] column.
    ''' </summary>
    Friend Shared Function LikeParamfldConfigValue(
            ByVal strfldConfigValue As String) As SqlClient.SqlParameter

        ' Same escaping as LikeParamfldConfigKey: "50%" becomes "%50[%]%", which matches values
        ' containing the literal text "50%".
        Return New SqlClient.SqlParameter() With {
            .ParameterName = "@fldConfigValue",
            .SqlDbType = SqlDbType.VarChar,
            .Value = "%" & strfldConfigValue.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
            }

    End Function

    ''' <summary>
    ''' Create a new (untyped) parameter for the [ConfigDescription] column.
    ''' </summary>
    Friend Shared Function ParamConfigDescription(
            ByVal strConfigDescription As String) As SqlClient.SqlParameter

        Dim pParam As New SqlClient.SqlParameter

        pParam.ParameterName = "@ConfigDescription"
        ' NVarChar, unlike the VarChar used for the other two columns, so description text is sent
        ' as Unicode.
        pParam.SqlDbType = SqlDbType.NVarChar
        If strConfigDescription Is Nothing Then
            pParam.Value = DBNull.Value
        Else
            pParam.Value = strConfigDescription
        End If

        Return pParam

    End Function

    ''' <summary>
    ''' Create a new (untyped) LIKE parameter for the [ConfigDescription] column.
    ''' </summary>
    Friend Shared Function LikeParamConfigDescription(
            ByVal strConfigDescription As String) As SqlClient.SqlParameter

        ' Same wrapping and escaping as the other LIKE builders. Use it with FillLikeSort, since
        ' the Delete overloads compare with "=" and would match the % signs literally.
        Return New SqlClient.SqlParameter() With {
            .ParameterName = "@ConfigDescription",
            .SqlDbType = SqlDbType.NVarChar,
            .Value = "%" & strConfigDescription.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
            }

    End Function

#End Region 'Param Functions

#Region "Config Value Functions"

    ''' <summary>
    ''' Get the value for a specific key, or return Nothing (not blank or 0) if the key does not exist.
    ''' </summary>
    ''' <param name="strKey">The key for which to retrieve the valued.</param>
    Friend Shared Function GetValue(ByVal strKey As String) As String

        ' Opens its own connection and reads the first column of the first row for the key with
        ' ExecuteScalar. ExecuteScalar gives Nothing when there is no row and DBNull for a stored
        ' NULL, and both return Nothing, so callers cannot tell a missing key from a NULL value.
        Using objTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim objResult As Object

                strSQL = "SELECT [fldConfigValue] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmSelect.Parameters.AddWithValue("@fldConfigKey", strKey)
                        objResult = cmSelect.ExecuteScalar
                    End Using
                    scConnection.Close()
                End Using

                If objResult Is Nothing OrElse TypeOf objResult Is DBNull Then
                    Return Nothing
                End If

                Return CStr(objResult)

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbConfig.GetValue: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Get the value for a specific key. If it does not exist then set the config to the default and return the default.
    ''' </summary>
    ''' <param name="strKey">The key for which to retrieve the value.</param>
    ''' <param name="strDefault">The default value for the key if it does not exist.</param>
    Friend Shared Function GetValue(ByVal strKey As String, ByVal strDefault As String) As String

        ' Reads with a data reader, and when no row comes back, inserts strDefault under the key
        ' and returns it. Unlike the other overloads, it passes no exception to a trace object
        ' before wrapping it.
        Dim strResult As String = Nothing

        Try

            Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                Dim strSQL As String

                scConnection.Open()
                strSQL = "SELECT [fldConfigValue] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"
                Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmSelect.Parameters.AddWithValue("@fldConfigKey", strKey)
                    Using drSelect As SqlClient.SqlDataReader = cmSelect.ExecuteReader()
                        If drSelect.Read Then
                            ' A stored NULL returns strDefault, and the default is not written.
                            strResult = If(drSelect.IsDBNull(0), strDefault, CStr(drSelect(0)))
                        End If
                        ' The reader must be closed before the INSERT below, since the connection
                        ' cannot run another command while a reader is open on it.
                        drSelect.Close()
                    End Using
                End Using

                ' Nothing here means either no row was read, or the stored value was NULL and
                ' strDefault is Nothing. Example: the key is missing and the default is "10", so
                ' the insert stores "10" and "10" is returned; a second call then reads "10" from
                ' the row.
                If strResult Is Nothing Then
                    ' Only the key and value are inserted, so [ConfigDescription] gets whatever
                    ' the table defines for an omitted column.
                    strSQL = "INSERT INTO [Config] ([fldConfigKey], [fldConfigValue]) VALUES (@fldConfigKey, @fldConfigValue)"
                    Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmSelect.Parameters.AddWithValue("@fldConfigKey", strKey)
                        cmSelect.Parameters.AddWithValue("@fldConfigValue", strDefault)
                        cmSelect.ExecuteNonQuery()
                        strResult = strDefault
                    End Using
                End If

                scConnection.Close()
            End Using

        Catch exThread As Threading.ThreadAbortException
            'Do not trace thread aborts
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbConfig.GetValue: Error retrieving data from table ""Config"": " & ex.Message, ex)
        End Try

        Return strResult

    End Function

    ''' <summary>
    ''' Get the value for a specific key, or return Nothing (not blank or 0) if the key does not exist.
    ''' </summary>
    ''' <param name="scConnection">Database connection</param>
    ''' <param name="strKey">The key for which to retrieve the valued.</param>
    Friend Shared Function GetValue(ByVal scConnection As SqlClient.SqlConnection, ByVal strKey As String) As String

        ' Performs the same lookup as the self-connecting overload on the caller's connection,
        ' which must already be open and stays open. It has no transaction argument, so a
        ' connection with a pending transaction needs the overload taking stTransaction.
        Using objTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim objResult As Object

                strSQL = "SELECT [fldConfigValue] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"
                Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmSelect.Parameters.AddWithValue("@fldConfigKey", strKey)
                    objResult = cmSelect.ExecuteScalar
                End Using

                If objResult Is Nothing OrElse TypeOf objResult Is DBNull Then
                    Return Nothing
                End If

                Return CType(objResult, String)

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbConfig.GetValue: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Get the value for a specific key. If it does not exist then set the config to the default and return the default.
    ''' </summary>
    ''' <param name="scConnection">Database connection</param>
    ''' <param name="strKey">The key for which to retrieve the value.</param>
    ''' <param name="strDefault">The default value for the key if it does not exist.</param>
    Friend Shared Function GetValue(ByVal scConnection As SqlClient.SqlConnection, ByVal strKey As String, ByVal strDefault As String) As String

        ' Performs the same read-or-insert as the self-connecting overload, on the caller's open
        ' connection. The SELECT and INSERT run as separate commands with no transaction argument.
        Dim strResult As String = Nothing

        Try
            Dim strSQL As String

            strSQL = "SELECT [fldConfigValue] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"
            Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                cmSelect.Parameters.AddWithValue("@fldConfigKey", strKey)
                Using drSelect As SqlClient.SqlDataReader = cmSelect.ExecuteReader()
                    If drSelect.Read Then
                        ' A stored NULL returns strDefault, and the default is not written.
                        strResult = If(drSelect.IsDBNull(0), strDefault, CStr(drSelect(0)))
                    End If
                    ' Closing the reader frees the caller's connection for the INSERT below and
                    ' for the caller's later commands.
                    drSelect.Close()
                End Using
            End Using

            If strResult Is Nothing Then
                strSQL = "INSERT INTO [Config] ([fldConfigKey], [fldConfigValue]) VALUES (@fldConfigKey, @fldConfigValue)"
                Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmSelect.Parameters.AddWithValue("@fldConfigKey", strKey)
                    cmSelect.Parameters.AddWithValue("@fldConfigValue", strDefault)
                    cmSelect.ExecuteNonQuery()
                    strResult = strDefault
                End Using
            End If

        Catch exThread As Threading.ThreadAbortException
            'Do not trace thread aborts
            Throw
        Catch ex As Exception
            Throw New ApplicationException("clsDbConfig.GetValue: Error retrieving data from table ""Config"": " & ex.Message, ex)
        End Try

        Return strResult

    End Function

    ''' <summary>
    ''' Get the value for a specific key, or return Nothing (not blank or 0) if the key does not exist.
    ''' </summary>
    ''' <param name="scConnection">Database connection</param>
    ''' <param name="stTransaction">Database transaction</param>
    ''' <param name="strKey">The key for which to retrieve the valued.</param>
    Friend Shared Function GetValue(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal strKey As String) As String

        ' Reads inside stTransaction, so it sees the transaction's own uncommitted changes, such
        ' as a value written earlier in that transaction. It returns Nothing for a missing key or
        ' a NULL value, as the other scalar overloads do.
        Using objTrace As New TraceObject()
            Try
                Dim strSQL As String
                Dim objResult As Object

                strSQL = "SELECT [fldConfigValue] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"
                Using cmSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmSelect.Parameters.AddWithValue("@fldConfigKey", strKey)
                    objResult = cmSelect.ExecuteScalar
                End Using

                If objResult Is Nothing OrElse TypeOf objResult Is DBNull Then
                    Return Nothing
                End If

                Return CType(objResult, String)

            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbConfig.GetValue: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using

    End Function

#End Region

End Class
