' Reads and deletes rows of the GiftCardLog table in SQL Server through ADO.NET SqlClient, and
' filters rows of an already-loaded typed table in memory. The Param and LikeParam factories build
' named SqlParameter objects, and their names, minus the leading '@', double as column names. The
' Fill and Delete methods use those names to assemble WHERE clauses at run time, then attach the
' same parameters to the command. LookupDataRowFromTable and LookupDataTableFromTable turn the
' parameter values into DataTable.Select filter text instead of sending them to the server. Every
' database method records a failure through its trace object and rethrows it wrapped in an
' ApplicationException with the table name. The nested clsDtGiftCardLog is the typed table these
' methods fill and filter.
Partial Public NotInheritable Class clsDbGiftCardLog

#Region "Fill"

    ''' <summary>
    ''' Fills data from the table into a data set using SQL parameters
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As System.Data.DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter())
        ' The trace object lives for the whole call, so both catch blocks can record the exception
        ' on it before rethrowing.
        Using trace As New modPerformance.TraceObject
            Try
                ' The column list is fixed here and repeated in FillLikeSort and Fill, so a column
                ' added to the table must be added to all three SELECT strings.
                Const strBaseSQL As String = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"
                Dim strSQL As String, spParam As SqlClient.SqlParameter
                Dim lstParamStrings As New List(Of String)

                strSQL = strBaseSQL

                ' Each parameter name becomes both the column and the placeholder, e.g.
                ' "@GiftCardID" yields "[GiftCardID] = @GiftCardID". A name without '@' throws
                ' inside the Try, so it reaches the caller wrapped by the general catch.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        ' String values are compared with LIKE, so LikeParam values with '%' at
                        ' each end match substrings. A plain ParamOperation value is also sent
                        ' through LIKE, where any '%', '_' or '[' in it acts as a pattern
                        ' character.
                        lstParamStrings.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' A DBNull value from ParamAmountAdded or ParamSiteName turns into "=
                        ' NULL" here, which under standard SQL NULL comparison matches no row.
                        lstParamStrings.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                ' With no parameters no WHERE clause is added and every row of the table is read.
                If lstParamStrings.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParamStrings.ToArray, " AND ")
                End If
                ' The command runs on the caller's connection and transaction, so a non-Nothing
                ' transaction must belong to that connection and the connection must already be
                ' open.
                Using comCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' Sixty seconds, double the SqlCommand default of thirty.
                    comCommand.CommandTimeout = 60
                    ' The same SqlParameter objects are attached to this command, and SqlClient
                    ' lets a parameter belong to only one collection at a time, so they cannot be
                    ' reused in another live command.
                    comCommand.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlClient.SqlDataAdapter(comCommand)
                        ' Rows go into the data set table named "GiftCardLog", which is created if
                        ' absent. If that table has a primary key, existing rows with matching
                        ' keys are refreshed rather than duplicated. If the connection is closed,
                        ' Fill opens it and closes it again afterwards.
                        adAdapter.Fill(dsDataSet, "GiftCardLog")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is recorded and rethrown unchanged so it is not hidden inside an
                ' ApplicationException.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' The message names the table and keeps the original text, and the original
                ' exception is kept as the inner exception for callers that need the detail.
                Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills data from the table into a data set using SQL parameters
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter())
        Using trace As New modPerformance.TraceObject
            Try
                Const strBaseSQL As String = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"
                Dim strSQL As String, spParam As SqlClient.SqlParameter
                Dim lstParamStrings As New List(Of String)

                strSQL = strBaseSQL

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        lstParamStrings.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParamStrings.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                If lstParamStrings.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParamStrings.ToArray, " AND ")
                End If
                ' The ORDER BY text is appended to the SQL as is, so it must match
                ' g_strOrderByListPattern or the method throws before touching the database.
                ' Nothing skips the check, but an empty string is still tested and must match the
                ' pattern.
                If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                ' Only non-blank text adds the clause, so Nothing or spaces leave the rows in
                ' whatever order the server returns.
                If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim.Length > 0 Then strSQL &= " ORDER BY " & strOrderBy

                Using comCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    comCommand.CommandTimeout = 60
                    comCommand.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlClient.SqlDataAdapter(comCommand)
                        adAdapter.Fill(dsDataSet, "GiftCardLog")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills data from the table into a data set using the primary key
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidGiftCardLogID As Guid)
        Using trace As New modPerformance.TraceObject
            Try
                ' The key lookup uses a constant statement, so at most one row, the one whose
                ' GiftCardLogID equals the given Guid, is added to the data set.
                Const strSQL As String = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog] WHERE [GiftCardLogID] = @GiftCardLogID"

                Using comCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    comCommand.CommandTimeout = 60
                    ' AddWithValue infers the uniqueidentifier type from the Guid value.
                    comCommand.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)
                    Using adAdapter As New SqlClient.SqlDataAdapter(comCommand)
                        adAdapter.Fill(dsDataSet, "GiftCardLog")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Fill: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Delete"

    ''' <summary>
    ''' Deletes data from the table using the primary key
    ''' </summary>
    Friend Shared Sub Delete(ByVal guidGiftCardLogID As Guid)
        Using trace As New modPerformance.TraceObject
            Try
                Const strSQL As String = "DELETE FROM [GiftCardLog] WHERE [GiftCardLogID] = @GiftCardLogID"

                ' This overload owns its connection, built from the global connection string, and
                ' opens it itself. It therefore runs outside any caller transaction and commits on
                ' its own.
                Using scConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using comCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        comCommand.CommandTimeout = 60
                        comCommand.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)
                        ' The affected row count is discarded, so deleting a key that does not
                        ' exist completes without error.
                        comCommand.ExecuteNonQuery()
                    End Using
                    ' Closing here returns the connection to the pool before the Using block
                    ' disposes it.
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Delete: Error deleting data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes data from the table using SQL parameters
    ''' </summary>
    Friend Shared Sub Delete(ByVal ParamArray aspParams As SqlClient.SqlParameter())
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSQL As String, spParam As SqlClient.SqlParameter
                Dim lstParamStrings As New List(Of String)

                ' The parameter overloads always use "=", never LIKE, so LikeParam values are
                ' compared literally, '%' included. With no parameters the statement has no WHERE
                ' clause and deletes every row.
                strSQL = "DELETE FROM [GiftCardLog]"
                Using scConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    ' The names are checked only after the connection is open; a bad name still
                    ' throws, and the Using block then closes the connection.
                    For Each spParam In aspParams
                        If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        lstParamStrings.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    Next spParam
                    If lstParamStrings.Count > 0 Then
                        strSQL &= " WHERE " & Join(lstParamStrings.ToArray, " AND ")
                    End If
                    Using comCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        comCommand.CommandTimeout = 60
                        comCommand.Parameters.AddRange(aspParams)
                        comCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Delete: Error deleting data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes data from the table using the primary key
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal guidGiftCardLogID As Guid)
        Using trace As New modPerformance.TraceObject
            Try
                Const strSQL As String = "DELETE FROM [GiftCardLog] WHERE [GiftCardLogID] = @GiftCardLogID"

                ' The caller's connection must be open. If it has a pending local transaction, the
                ' overload that takes the transaction must be used, because SqlClient rejects a
                ' command on such a connection without one.
                Using comCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    comCommand.CommandTimeout = 60
                    comCommand.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)
                    comCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Delete: Error deleting data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes data from the table using SQL parameters
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter())
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSQL As String, spParam As SqlClient.SqlParameter
                Dim lstParamStrings As New List(Of String)

                strSQL = "DELETE FROM [GiftCardLog]"
                ' The same name-to-column rule as the other Delete overloads, e.g.
                ' ParamGiftCardID(7) produces "DELETE FROM [GiftCardLog] WHERE [GiftCardID] =
                ' @GiftCardID".
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstParamStrings.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam
                If lstParamStrings.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParamStrings.ToArray, " AND ")
                End If
                Using comCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    comCommand.CommandTimeout = 60
                    comCommand.Parameters.AddRange(aspParams)
                    comCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Delete: Error deleting data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes data from the table using the primary key
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidGiftCardLogID As Guid)
        Using trace As New modPerformance.TraceObject
            Try
                Const strSQL As String = "DELETE FROM [GiftCardLog] WHERE [GiftCardLogID] = @GiftCardLogID"

                ' Runs inside the caller's transaction, so the delete is undone if that
                ' transaction is rolled back.
                Using comCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    comCommand.CommandTimeout = 60
                    comCommand.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)
                    comCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Delete: Error deleting data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes data from the table using SQL parameters
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter())
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSQL As String, spParam As SqlClient.SqlParameter
                Dim lstParamStrings As New List(Of String)

                strSQL = "DELETE FROM [GiftCardLog]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstParamStrings.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam
                If lstParamStrings.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParamStrings.ToArray, " AND ")
                End If
                ' The parameter-based form inside a transaction; its WHERE clause is built exactly
                ' as in the overloads above.
                Using comCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    comCommand.CommandTimeout = 60
                    comCommand.Parameters.AddRange(aspParams)
                    comCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.Delete: Error deleting data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Select Data Row From Data Table"

    ''' <summary>
    ''' Selects data from the table using SQL parameters
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtGiftCardLog, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDrGiftCardLog
        Using trace As New modPerformance.TraceObject
            Dim lstParamStrings As New List(Of String)
            Try
                ' Builds DataTable.Select filter text, not SQL. Each value is written as a
                ' literal, and the type checks run in an order that matters: Boolean and Date are
                ' tested before IsNumeric, since Visual Basic's IsNumeric returns True for a
                ' Boolean.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        ' Single quotes are doubled for the filter syntax, e.g. SiteName "O'Brien"
                        ' becomes SiteName = 'O''Brien', compared by equality rather than LIKE.
                        lstParamStrings.Add(spParam.ParameterName.Substring(1) & " = '" & CType(spParam.Value, String).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        ' Writes True or False unquoted, the literals that filter expressions
                        ' accept.
                        lstParamStrings.Add(spParam.ParameterName.Substring(1) & " = " & CType(spParam.Value, Boolean).ToString)
                    ElseIf TypeOf spParam.Value Is Date Then
                        ' Dates are written between '#' in the invariant culture, month/day/year
                        ' with 24-hour time and fractional seconds, which filter expressions read
                        ' regardless of the user's locale.
                        lstParamStrings.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        ' The invariant culture keeps the decimal point, e.g. NewBalance 12.5 is
                        ' written as "NewBalance = 12.5" rather than "12,5" under a comma-decimal
                        ' locale.
                        lstParamStrings.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        ' The Guid is quoted in its default hyphenated string form and compared
                        ' against the GiftCardLogID column.
                        lstParamStrings.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        ' Any other type, including DBNull from the nullable parameter factories,
                        ' ends here. A value of Nothing fails on GetType instead, and both cases
                        ' surface wrapped by the general catch.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next spParam
                ' Conditions are joined with AND. With no parameters the filter is empty, and
                ' Select then returns every row.
                Dim drRows() As clsDrGiftCardLog = dtTable.Select(String.Join(" AND ", lstParamStrings.ToArray))
                ' No match gives Nothing. Otherwise only the first match is returned, in the
                ' table's current order, even if several rows qualify.
                If drRows Is Nothing OrElse drRows.Length = 0 Then Return Nothing
                Return drRows(0)
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is rethrown at once without being recorded on the trace, unlike
                ' the database methods.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.LookupDataRowFromTable: Error filtering data in table ""GiftCardLog"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Selects data from the table using SQL parameters
    ''' </summary>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtGiftCardLog, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDtGiftCardLog
        Using trace As New modPerformance.TraceObject
            Dim lstParamStrings As New List(Of String)
            Dim spParam As SqlClient.SqlParameter
            Dim drRows() As clsDrGiftCardLog, drRow As clsDrGiftCardLog, dtNewTable As clsDtGiftCardLog

            Try
                ' A new table built by the parameterless constructor, with the same name and
                ' column setup, receives the matches; the source table is left untouched.
                dtNewTable = New clsDtGiftCardLog
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        lstParamStrings.Add(spParam.ParameterName.Substring(1) & " = '" & CType(spParam.Value, String).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        lstParamStrings.Add(spParam.ParameterName.Substring(1) & " = " & CType(spParam.Value, Boolean).ToString)
                    ElseIf TypeOf spParam.Value Is Date Then
                        lstParamStrings.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        lstParamStrings.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        lstParamStrings.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next spParam
                ' Uses the same literal-building rules as LookupDataRowFromTable, so an empty
                ' parameter list copies every row.
                drRows = dtTable.Select(String.Join(" AND ", lstParamStrings.ToArray))
                If Not drRows Is Nothing Then
                    For Each drRow In drRows
                        ' ImportRow copies the values together with the row state and original
                        ' values, so a modified row stays modified in the new table.
                        dtNewTable.ImportRow(drRow)
                    Next drRow
                End If
            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.LookupDataTableFromTable: Error filtering data in table ""GiftCardLog"": " & ex.Message, ex)
            End Try
            ' Returned after the Try completes, so a filter with no matches yields an empty table,
            ' never Nothing.
            Return dtNewTable
        End Using
    End Function

#End Region

#Region "Parameters"

    ''' <summary>
    ''' Creates a parameter for a SQL query
    ''' </summary>
    Friend Shared Function ParamGiftCardLogID(ByVal guidGiftCardLogID As Guid) As SqlClient.SqlParameter
        ' The parameter name is also the column name that Fill, Delete and the lookups derive from
        ' it, so it must match the column exactly.
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@GiftCardLogID"
        spParam.SqlDbType = SqlDbType.UniqueIdentifier
        spParam.Value = guidGiftCardLogID
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a parameter for a SQL query
    ''' </summary>
    Friend Shared Function ParamGiftCardID(ByVal intGiftCardID As Integer) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@GiftCardID"
        ' A plain Integer, so the parameter can never be DBNull.
        spParam.SqlDbType = SqlDbType.Int
        spParam.Value = intGiftCardID
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a parameter for a SQL query
    ''' </summary>
    Friend Shared Function ParamTimestampUTC(ByVal dtTimestampUTC As Date) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@TimestampUTC"
        ' DateTime2 keeps the full precision of a .NET Date, which the seven-digit fraction in the
        ' in-memory date filters also relies on.
        spParam.SqlDbType = SqlDbType.DateTime2
        spParam.Value = dtTimestampUTC
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a parameter for a SQL query
    ''' </summary>
    Friend Shared Function ParamOperation(ByVal strOperation As String) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@Operation"
        ' VarChar, unlike the NVarChar used for SiteName, so the value is sent as non-Unicode
        ' text.
        spParam.SqlDbType = SqlDbType.VarChar
        spParam.Value = strOperation
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a wild-card parameter for a SQL query
    ''' This still needs to be added to the SQL query, i.e. LIKE @ParamName
    ''' Escaping any '%' characters, and adding start and end '%' wild cards.
    ''' </summary>
    Friend Shared Function LikeParamOperation(ByVal strOperation As String) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@Operation"
        spParam.SqlDbType = SqlDbType.VarChar
        ' '[' is escaped first so the brackets added for '%' and '_' are not escaped again, e.g.
        ' "50%_off" becomes "%50[%][_]off%". A Nothing argument fails on Replace.
        spParam.Value = "%" & strOperation.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a parameter for a SQL query
    ''' </summary>
    Friend Shared Function ParamAmountAdded(ByVal decAmountAdded As Decimal?) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@AmountAdded"
        spParam.SqlDbType = SqlDbType.Decimal
        ' An empty nullable is sent as DBNull, which the in-memory lookups reject and which
        ' matches no row when compared with "=" in SQL.
        If Not decAmountAdded.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decAmountAdded
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a parameter for a SQL query
    ''' </summary>
    Friend Shared Function ParamAmountDeducted(ByVal decAmountDeducted As Decimal?) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@AmountDeducted"
        spParam.SqlDbType = SqlDbType.Decimal
        If Not decAmountDeducted.HasValue Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decAmountDeducted
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a parameter for a SQL query
    ''' </summary>
    Friend Shared Function ParamNewBalance(ByVal decNewBalance As Decimal) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@NewBalance"
        spParam.SqlDbType = SqlDbType.Decimal
        ' NewBalance takes a non-nullable Decimal, so this parameter always carries a value.
        spParam.Value = decNewBalance
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a parameter for a SQL query
    ''' </summary>
    Friend Shared Function ParamSiteName(ByVal strSiteName As String) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@SiteName"
        spParam.SqlDbType = SqlDbType.NVarChar
        ' Nothing is mapped to DBNull here, while LikeParamSiteName has no such check.
        If strSiteName Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strSiteName
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Creates a wild-card parameter for a SQL query
    ''' This still needs to be added to the SQL query, i.e. LIKE @ParamName
    ''' Escaping any '%' characters, and adding start and end '%' wild cards.
    ''' </summary>
    Friend Shared Function LikeParamSiteName(ByVal strSiteName As String) As SqlClient.SqlParameter
        Dim spParam As New SqlClient.SqlParameter
        spParam.ParameterName = "@SiteName"
        spParam.SqlDbType = SqlDbType.NVarChar
        ' The same escaping as LikeParamOperation, but NVarChar keeps Unicode site names intact.
        spParam.Value = "%" & strSiteName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"
        Return spParam
    End Function

#End Region

#Region "GiftCardLog Table"

    ''' <summary>
    ''' Data table for General Database Objects, GiftCardLog
    ''' </summary>
    Partial Public Class clsDtGiftCardLog
        Inherits System.Data.TypedTableBase(Of clsDrGiftCardLog)

#Region "Constructors"

        ''' <summary>
        ''' Initialise a new instance of data table
        ''' </summary>
        Public Sub New()
            ' The table name is set before column setup, and InitClass runs between BeginInit and
            ' EndInit so the table is marked as initializing while it is built.
            MyBase.New()
            Me.TableName = "GiftCardLog"
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Initialise a new instance of data table
        ''' </summary>
        Friend Sub New(ByVal table As System.Data.DataTable)
            MyBase.New()
            Me.TableName = table.TableName
            ' Table-level settings are copied only where they differ from the source's data set.
            ' The source table must therefore belong to a data set, or reading table.DataSet
            ' fails. No column setup runs in this constructor.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' Initialise a new instance of data table
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            ' The base constructor restores the table from serialized data, and InitVars runs only
            ' after that has finished.
            MyBase.New(info, context)
            Me.InitVars()
        End Sub

#End Region

#Region "Properties"

        ''' <summary>
        ''' Get the GiftCardLogID column
        ''' </summary>
        Public ReadOnly Property GiftCardLogIDColumn() As System.Data.DataColumn
            Get
                ' Returns the field filled during table setup, so the value is Nothing until that
                ' setup has run.
                Return Me.m_dcGiftCardLogID
            End Get
        End Property

        ''' <summary>
        ''' Get the GiftCardID column
        ''' </summary>
        Public ReadOnly Property GiftCardIDColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcGiftCardID
            End Get
        End Property

        ''' <summary>
        ''' Get the TimestampUTC column
        ''' </summary>
        Public ReadOnly Property TimestampUTCColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcTimestampUTC
            End Get
        End Property

        ''' <summary>
        ''' Get the Operation column
        ''' </summary>
        Public ReadOnly Property OperationColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcOperation
            End Get
        End Property

        ''' <summary>
        ''' Get the AmountAdded column
        ''' </summary>
        Public ReadOnly Property AmountAddedColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcAmountAdded
            End Get
        End Property

        ''' <summary>
        ''' Get the AmountDeducted column
        ''' </summary>
        Public ReadOnly Property AmountDeductedColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcAmountDeducted
            End Get
        End Property

        ''' <summary>
        ''' Get the NewBalance column
        ''' </summary>
        Public ReadOnly Property NewBalanceColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcNewBalance
            End Get
        End Property

        ''' <summary>
        ''' Get the SiteName column
        ''' </summary>
        Public ReadOnly Property SiteNameColumn() As System.Data.DataColumn
            Get
                Return Me.m_dcSiteName
            End Get
        End Property

        ''' <summary>
        ''' Get the number of records in the table
        ''' </summary>
        Public ReadOnly Property Count() As Integer
            Get
                ' Always equal to Rows.Count, deleted rows still in the collection included.
                Return Me.Rows.Count
            End Get
        End Property

        ''' <summary>
        ''' Get a row by index
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As clsDrGiftCardLog
            Get
                ' An index outside the rows throws, and a row that is not a clsDrGiftCardLog fails
                ' the DirectCast with an InvalidCastException.
                Return DirectCast(Me.Rows(index), clsDrGiftCardLog)
            End Get
        End Property

#End Region

#Region "Events"

        ''' <summary>
        ''' Event raised when a row in the table is changing
        ''' </summary>
        Public Event GiftCardLogRowChanging As GiftCardLogRowChangeEventHandler
        ''' <summary>
        ''' Event raised when a row in the table has changed
        ''' </summary>
        Public Event GiftCardLogRowChanged As GiftCardLogRowChangeEventHandler
        ''' <summary>
        ''' Event raised when a row in the table is deleting
        ''' </summary>
        Public Event GiftCardLogRowDeleting As GiftCardLogRowChangeEventHandler
        ''' <summary>
        ''' Event raised when a row in the table has been deleted
        ''' </summary>
        Public Event GiftCardLogRowDeleted As GiftCardLogRowChangeEventHandler
#End Region

#Region "Data"

        ''' <summary>
        ''' These eight fields back the column properties above, one per column in the SELECT list,
        ''' and they stay Nothing until the table's setup assigns them.
        ''' </summary>
        Private m_dcGiftCardLogID As System.Data.DataColumn
        Private m_dcGiftCardID As System.Data.DataColumn
        Private m_dcTimestampUTC As System.Data.DataColumn
        Private m_dcOperation As System.Data.DataColumn
        Private m_dcAmountAdded As System.Data.DataColumn
        Private m_dcAmountDeducted As System.Data.DataColumn
        Private m_dcNewBalance As System.Data.DataColumn
        Private m_dcSiteName As System.Data.DataColumn

#End Region

    End Class

#End Region

End Class
