' Reads and updates rows of the PosTillCountDenominations table (columns DenominationID, Name,
' Value, SortIndex) through ADO.NET. The Update overloads run on a connection, and optionally a
' transaction, that the caller supplies, and they target one record by DenominationID. Every read
' method opens and closes its own connection from g_strConnectionString and fills a new typed
' clsDtPosTillCountDenominations. Several overloads build their SET or WHERE clause from
' SqlParameter names, turning "@Col" into "[Col] = @Col", so those names must be real column
' names. Sort strings pass through ValidateOrderBy before they reach ORDER BY, and failures are
' rethrown as ApplicationException, except thread aborts, which pass through unchanged.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosTillCountDenominations
#Region "Fields"
#End Region 'Fields

    ''' <summary>
    ''' Overwrites Name, Value and SortIndex of the record whose DenominationID matches, using the
    ''' caller's connection, which must already be open because ExecuteNonQuery does not open it.
    ''' The affected row count is discarded, so an ID that matches no record completes without any
    ''' error.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal intDenominationID As Integer, ByVal strName As String, ByVal decValue As Decimal, ByVal intSortIndex As Integer)
        Using traceObject As New modPerformance.TraceObject
            Try
                Dim strSql As String = "UPDATE [PosTillCountDenominations] SET [Name] = @Name, [Value] = @Value, [SortIndex] = @SortIndex WHERE [DenominationID] = @DenominationID"
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    ' Sixty seconds before the command times out; every command built in this
                    ' class uses the same limit.
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = intDenominationID
                    ' No size is given for NVarChar, so the provider infers the parameter size
                    ' from the string value.
                    cmdCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    cmdCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = decValue
                    cmdCommand.Parameters.Add("@SortIndex", SqlDbType.Int).Value = intSortIndex
                    cmdCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Thread aborts are caught first and rethrown with a bare Throw, so they keep
                ' their type and stack. If this clause came after the general one, the abort would
                ' be wrapped in ApplicationException like any other error.
                traceObject.Exception(ex)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                ' Any other failure, such as a SQL error or a timeout, is rewrapped with the
                ' method and table name as a prefix, and the original is kept as InnerException.
                Throw New ApplicationException("clsDbPosTillCountDenominations.Update: Error updating record in table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using 'traceObject
    End Sub

    ''' <summary>
    ''' Runs the same UPDATE as the scalar overload, but takes the values from the typed row's Items
    ''' by field-name constant. A DBNull in the row is therefore written as NULL, and the row's own
    ''' DenominationID selects the target record.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosTillCountDenominations)
        Using traceObject As New modPerformance.TraceObject
            Try
                Dim strSql As String = "UPDATE [PosTillCountDenominations] SET [Name] = @Name, [Value] = @Value, [SortIndex] = @SortIndex WHERE [DenominationID] = @DenominationID"
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = drRow.Item(FieldNameDenominationID)
                    cmdCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow.Item(FieldNameName)
                    cmdCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = drRow.Item(FieldNameValue)
                    cmdCommand.Parameters.Add("@SortIndex", SqlDbType.Int).Value = drRow.Item(FieldNameSortIndex)
                    cmdCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                ' Any failure is wrapped exactly as in the scalar overload, so callers cannot tell
                ' from the message which Update overload raised it.
                Throw New ApplicationException("clsDbPosTillCountDenominations.Update: Error updating record in table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using 'traceObject
    End Sub

    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal intDenominationID As Integer, ByVal ParamArray aspParams() As SqlParameter)
        Using traceObject As New modPerformance.TraceObject
            Dim slstParams As New List(Of String)
            Try
                For Each spParam As SqlParameter In aspParams
                    ' Names are checked while the SQL is being built, so one bad name stops the
                    ' call before the database is touched. That ApplicationException is itself
                    ' rewrapped by the general catch below.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' TrimStart removes only the leading @ characters, and the rest of the name
                    ' goes inside the brackets verbatim, so it must be the exact column name.
                    slstParams.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters the SET list is empty and the server rejects the statement,
                ' which surfaces as the wrapped ApplicationException.
                Dim strSql As String = "UPDATE [PosTillCountDenominations] SET " & String.Join(", ", slstParams.ToArray) & " WHERE [DenominationID] = @DenominationID"
                Using cmdCommand As New SqlCommand(strSql, scConnection)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = intDenominationID
                    ' A SqlParameter instance can belong to only one SqlParameterCollection at a
                    ' time, so callers need fresh parameter objects for each call rather than
                    ' reusing ones from an earlier command.
                    cmdCommand.Parameters.AddRange(aspParams)
                    cmdCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Update: Error updating record in table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using 'traceObject
    End Sub

    ''' <summary>
    ''' Transaction variant of the scalar update, in which commit or rollback stays with the caller.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intDenominationID As Integer, ByVal strName As String, ByVal decValue As Decimal, ByVal intSortIndex As Integer)
        Using traceObject As New modPerformance.TraceObject
            Try
                Dim strSql As String = "UPDATE [PosTillCountDenominations] SET [Name] = @Name, [Value] = @Value, [SortIndex] = @SortIndex WHERE [DenominationID] = @DenominationID"
                ' The transaction is passed to the constructor because SqlCommand refuses to run
                ' on a connection with a pending local transaction unless its Transaction is that
                ' transaction. stTransaction must therefore belong to scConnection.
                Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = intDenominationID
                    cmdCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    cmdCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = decValue
                    cmdCommand.Parameters.Add("@SortIndex", SqlDbType.Int).Value = intSortIndex
                    cmdCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Update: Error updating record in table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using 'traceObject
    End Sub

    ''' <summary>
    ''' Row-based update inside the caller's transaction; it reads values from drRow exactly as the
    ''' non-transactional row overload does.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosTillCountDenominations)
        Using traceObject As New modPerformance.TraceObject
            Try
                Dim strSql As String = "UPDATE [PosTillCountDenominations] SET [Name] = @Name, [Value] = @Value, [SortIndex] = @SortIndex WHERE [DenominationID] = @DenominationID"
                Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    ' The key comes from the row itself, so a row whose DenominationID was changed
                    ' in memory updates the record with the new ID.
                    cmdCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = drRow.Item(FieldNameDenominationID)
                    cmdCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow.Item(FieldNameName)
                    cmdCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = drRow.Item(FieldNameValue)
                    cmdCommand.Parameters.Add("@SortIndex", SqlDbType.Int).Value = drRow.Item(FieldNameSortIndex)
                    cmdCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Update: Error updating record in table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using 'traceObject
    End Sub

    ''' <summary>
    ''' Partial update inside the caller's transaction. Its SET list is built from parameter names
    ''' just as in the non-transactional version, so the two must be changed together.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intDenominationID As Integer, ByVal ParamArray aspParams() As SqlParameter)
        Using traceObject As New modPerformance.TraceObject
            Dim slstParams As New List(Of String)
            Try
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    slstParams.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                Dim strSql As String = "UPDATE [PosTillCountDenominations] SET " & String.Join(", ", slstParams.ToArray) & " WHERE [DenominationID] = @DenominationID"
                Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    ' As in the other partial update, the caller's parameters are appended after
                    ' the key, and their names must match the placeholders generated above.
                    cmdCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = intDenominationID
                    cmdCommand.Parameters.AddRange(aspParams)
                    cmdCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Update: Error updating record in table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using 'traceObject
    End Sub

    ''' <summary>
    ''' Returns the first row of an unfiltered SELECT with no ORDER BY, so the server decides which
    ''' row that is, and Nothing comes back when the table is empty. It uses its own connection, so
    ''' it takes no part in any transaction a caller holds for the Update overloads.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrPosTillCountDenominations
        Using traceObject As New modPerformance.TraceObject
            Dim drRow As clsDrPosTillCountDenominations = Nothing
            Try
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdCommand As New SqlCommand(strSql, cnConnection)
                        cmdCommand.CommandTimeout = 60
                        Using daDataAdapter As New SqlDataAdapter(cmdCommand)
                            Using dtTable As New clsDtPosTillCountDenominations
                                ' Fill loads the result into the typed table. The DirectCast below
                                ' succeeds only because that table's rows are
                                ' clsDrPosTillCountDenominations instances.
                                daDataAdapter.Fill(dtTable)
                                If (dtTable.Rows.Count > 0) Then
                                    drRow = DirectCast(dtTable.Rows(0), clsDrPosTillCountDenominations)
                                End If
                            End Using
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataRow: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
            ' The Return sits after the Try so that drRow keeps its Nothing default when no row
            ' came back. Both catch paths rethrow, so they never reach it.
            Return drRow
        End Using 'traceObject
    End Function

    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosTillCountDenominations
        Using traceObject As New modPerformance.TraceObject
            Dim drRow As clsDrPosTillCountDenominations = Nothing
            Try
                Dim slstParams As New List(Of String)
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes @ from both ends of the name, unlike TrimStart in the Update
                    ' overloads. For ordinary names such as @Name the result is the same.
                    slstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If slstParams.Count > 0 Then
                    strSql &= " WHERE " & Join(slstParams.ToArray, " AND ")
                End If
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdCommand As New SqlCommand(strSql, cnConnection)
                        cmdCommand.CommandTimeout = 60
                        ' Parameters are attached only after the SQL text is built. A DBNull value
                        ' is still compared with =, which under the default ANSI_NULLS setting
                        ' matches no row.
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using daDataAdapter As New SqlDataAdapter(cmdCommand)
                            Using dtTable As New clsDtPosTillCountDenominations
                                daDataAdapter.Fill(dtTable)
                                If (dtTable.Rows.Count > 0) Then
                                    drRow = DirectCast(dtTable.Rows(0), clsDrPosTillCountDenominations)
                                End If
                            End Using
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataRow: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
            Return drRow
        End Using 'traceObject
    End Function

    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosTillCountDenominations
        Using traceObject As New modPerformance.TraceObject
            Dim drRow As clsDrPosTillCountDenominations = Nothing
            Try
                Dim slstParams As New List(Of String)
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice rests on the runtime type of Value, not on SqlDbType. A parameter
                    ' declared NVarChar but holding Nothing, DBNull or a number therefore falls to
                    ' = instead of LIKE.
                    If TypeOf spParam.Value Is String Then
                        slstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        slstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If slstParams.Count > 0 Then
                    strSql &= " WHERE " & Join(slstParams.ToArray, " AND ")
                End If
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdCommand As New SqlCommand(strSql, cnConnection)
                        cmdCommand.CommandTimeout = 60
                        ' The values are sent as parameters, so only the column names, checked for
                        ' the @ prefix above, become part of the SQL text.
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using daDataAdapter As New SqlDataAdapter(cmdCommand)
                            Using dtTable As New clsDtPosTillCountDenominations
                                daDataAdapter.Fill(dtTable)
                                If (dtTable.Rows.Count > 0) Then
                                    drRow = DirectCast(dtTable.Rows(0), clsDrPosTillCountDenominations)
                                End If
                            End Using
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataRow: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
            Return drRow
        End Using 'traceObject
    End Function

    ''' <summary>
    ''' Looks up one denomination by its key and returns Nothing when no row has that
    ''' DenominationID. AddWithValue infers the SQL type from the Integer argument.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal intDenominationID As Integer) As clsDrPosTillCountDenominations
        Using traceObject As New modPerformance.TraceObject
            Dim drRow As clsDrPosTillCountDenominations = Nothing
            Try
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations] WHERE [DenominationID] = @DenominationID"
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdCommand As New SqlCommand(strSql, cnConnection)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddWithValue("@DenominationID", intDenominationID)
                        Using daDataAdapter As New SqlDataAdapter(cmdCommand)
                            Using dtTable As New clsDtPosTillCountDenominations
                                daDataAdapter.Fill(dtTable)
                                If (dtTable.Rows.Count > 0) Then
                                    drRow = DirectCast(dtTable.Rows(0), clsDrPosTillCountDenominations)
                                End If
                            End Using
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataRow: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
            Return drRow
        End Using 'traceObject
    End Function

    ''' <summary>
    ''' Returns every row in a new typed table, in whatever order the server sends them. An empty
    ''' table gives an empty result, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtPosTillCountDenominations
        Using traceObject As New modPerformance.TraceObject
            Dim dtTable As clsDtPosTillCountDenominations
            Try
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdCommand As New SqlCommand(strSql, cnConnection)
                        cmdCommand.CommandTimeout = 60
                        Using daDataAdapter As New SqlDataAdapter(cmdCommand)
                            dtTable = New clsDtPosTillCountDenominations
                            daDataAdapter.Fill(dtTable)
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
            ' dtTable is assigned only inside the Try, and every failure path rethrows, so this
            ' Return runs only after Fill has completed.
            Return dtTable
        End Using 'traceObject
    End Function

    ''' <summary>
    ''' Returns every row ordered by strOrderBy, which ValidateOrderBy checks before it is
    ''' concatenated, because ORDER BY columns cannot be passed as SqlParameters. A rejected sort
    ''' string throws inside the Try and reaches the caller wrapped in ApplicationException.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPosTillCountDenominations
        Using traceObject As New modPerformance.TraceObject
            Dim dtTable As clsDtPosTillCountDenominations
            Try
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations] ORDER BY " & ValidateOrderBy(strOrderBy)
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdCommand As New SqlCommand(strSql, cnConnection)
                        cmdCommand.CommandTimeout = 60
                        Using daDataAdapter As New SqlDataAdapter(cmdCommand)
                            dtTable = New clsDtPosTillCountDenominations
                            daDataAdapter.Fill(dtTable)
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
            Return dtTable
        End Using 'traceObject
    End Function

    ''' <summary>
    ''' Returns all rows matching every parameter by equality, with the WHERE built as in
    ''' GetDataRow. With no parameters the WHERE is left out and the whole table is returned.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTillCountDenominations
        Using traceObject As New modPerformance.TraceObject
            Dim dtTable As clsDtPosTillCountDenominations
            Try
                Dim slstParams As New List(Of String)
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    slstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If slstParams.Count > 0 Then
                    strSql &= " WHERE " & Join(slstParams.ToArray, " AND ")
                End If
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdCommand As New SqlCommand(strSql, cnConnection)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using daDataAdapter As New SqlDataAdapter(cmdCommand)
                            dtTable = New clsDtPosTillCountDenominations
                            daDataAdapter.Fill(dtTable)
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
            Return dtTable
        End Using 'traceObject
    End Function

    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTillCountDenominations
        Using traceObject As New modPerformance.TraceObject
            Dim dtTable As clsDtPosTillCountDenominations
            Try
                Dim slstParams As New List(Of String)
                Dim strSql As String = "SELECT [DenominationID], [Name], [Value], [SortIndex] FROM [PosTillCountDenominations]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    slstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If slstParams.Count > 0 Then
                    strSql &= " WHERE " & Join(slstParams.ToArray, " AND ")
                End If
                ' ORDER BY must follow WHERE in the statement, so this append comes only after the
                ' filter is complete.
                strSql &= " ORDER BY " & ValidateOrderBy(strOrderBy)
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdCommand As New SqlCommand(strSql, cnConnection)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using daDataAdapter As New SqlDataAdapter(cmdCommand)
                            dtTable = New clsDtPosTillCountDenominations
                            daDataAdapter.Fill(dtTable)
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                traceObject.Exception(ex)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.GetDataTable: Error retrieving data from table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
            Return dtTable
        End Using 'traceObject
    End Function

    'Accepts only known columns, each optionally followed by ASC or DESC
    Private Shared Function ValidateOrderBy(ByVal strOrderBy As String) As String
        ' The allowed names come from the class's four field-name constants, so a column becomes
        ' sortable only once it is listed here.
        Dim astrColumns() As String = {FieldNameDenominationID, FieldNameName, FieldNameValue, FieldNameSortIndex}
        ' Each comma-separated term is checked on its own; "[SortIndex] desc, Name" gives the
        ' terms "[SortIndex] desc" and " Name", and both pass. A Nothing argument throws on Split,
        ' and the calling method's catch wraps that error.
        For Each strPart As String In strOrderBy.Split(","c)
            ' Splitting on spaces with empty entries removed tolerates repeated spaces. An empty
            ' term, from an empty string or a trailing comma, yields zero words and is rejected
            ' below.
            Dim astrWords() As String = strPart.Trim.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            ' Brackets are stripped only for the column match, and that match ignores case, while
            ' the direction word is upper-cased before it is compared. A term such as "Value DESC
            ' NULLS" has three words and fails.
            If astrWords.Length < 1 OrElse astrWords.Length > 2 _
                OrElse Not astrColumns.Contains(astrWords(0).Trim("["c, "]"c), StringComparer.OrdinalIgnoreCase) _
                OrElse (astrWords.Length = 2 AndAlso Not {"ASC", "DESC"}.Contains(astrWords(1).ToUpperInvariant)) Then
                Throw New ApplicationException("Invalid sort order: " & strOrderBy)
            End If
        Next
        ' Once every term has passed, the original string is returned unchanged, brackets and case
        ' included; validation only rejects and never rewrites.
        Return strOrderBy
    End Function

End Class 'clsDbPosTillCountDenominations
