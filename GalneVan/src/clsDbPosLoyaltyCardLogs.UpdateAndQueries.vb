' Writes and reads rows of the PosLoyaltyCardLogs table through parameterised SQL Server commands.
' Each Update overload runs the same keyed UPDATE ... WHERE [CardLogID] = @CardLogID. The
' overloads differ only in where the values come from (a typed data row, separate arguments, or
' parameters the caller builds) and in who supplies the connection and transaction. Overloads
' without a connection argument open and close their own connection from g_strConnectionString.
' The others run on the caller's connection, which must already be open, and enlist in the
' caller's transaction when one is given. GetDataRow fills a clsDtPosLoyaltyCardLogs table and
' returns only its first row, or Nothing; every method reports failures to a
' modPerformance.TraceObject and rethrows, wrapping all but thread aborts in an
' ApplicationException.
Option Explicit On
Option Strict On

Partial Public NotInheritable Class clsDbPosLoyaltyCardLogs

    ''' <summary>
    ''' Overwrites every non-key column of the record whose CardLogID equals the row's CardLogID
    ''' column, on a connection opened and closed here. Values are read from the row untyped, so a
    ''' DBNull in a column is written as SQL NULL.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrPosLoyaltyCardLogs)

        ' The trace object spans the whole call, including both catch blocks, so it is still alive
        ' when an exception is reported to it.
        Using objPerformanceTrace = New modPerformance.TraceObject

            Try

                ' Every column except the key is rewritten. A caller changing one field must still
                ' hold current values for the rest, or they are overwritten.
                Const UpdateStatement As String = "UPDATE [PosLoyaltyCardLogs] SET [CardID] = @CardID, [CardLogTimestamp] = @CardLogTimestamp, [SaleID] = @SaleID, [CardLogDollarsEarned] = @CardLogDollarsEarned, [CardLogPointsEarned] = @CardLogPointsEarned, [CardLogDollarsRedeemed] = @CardLogDollarsRedeemed, [CardLogPointsRedeemed] = @CardLogPointsRedeemed WHERE [CardLogID] = @CardLogID"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(UpdateStatement, scConnection)

                        ' Sixty seconds, twice the SqlCommand default of thirty.
                        scCommand.CommandTimeout = 60
                        ' The key is bound like the other values, and its name must match the
                        ' @CardLogID placeholder in the WHERE clause.
                        scCommand.Parameters.Add("@CardLogID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameCardLogID)
                        scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameCardID)
                        ' DateTime2 keeps the full .NET Date range and its sub-millisecond
                        ' precision, where the older DateTime type would round the value or reject
                        ' years before 1753.
                        scCommand.Parameters.Add("@CardLogTimestamp", SqlDbType.DateTime2).Value = drRow(FieldNameCardLogTimestamp)
                        scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = drRow(FieldNameSaleID)
                        ' No precision or scale is set on the decimal parameters, so SqlClient
                        ' infers them from each value.
                        scCommand.Parameters.Add("@CardLogDollarsEarned", SqlDbType.Decimal).Value = drRow(FieldNameCardLogDollarsEarned)
                        scCommand.Parameters.Add("@CardLogPointsEarned", SqlDbType.BigInt).Value = drRow(FieldNameCardLogPointsEarned)
                        scCommand.Parameters.Add("@CardLogDollarsRedeemed", SqlDbType.Decimal).Value = drRow(FieldNameCardLogDollarsRedeemed)
                        scCommand.Parameters.Add("@CardLogPointsRedeemed", SqlDbType.BigInt).Value = drRow(FieldNameCardLogPointsRedeemed)

                        ' The affected-row count is discarded: a CardLogID that matches no record
                        ' completes without error and changes nothing.
                        scCommand.ExecuteNonQuery()

                    End Using

                    ' Reached only on success; when an exception is thrown, the Using block still
                    ' disposes and so closes the connection.
                    scConnection.Close()

                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                ' Wrapping a thread abort would not stop it, since the runtime re-raises
                ' ThreadAbortException at the end of any catch block that does not reset it, so it
                ' is reported and rethrown unchanged.
                objPerformanceTrace.Exception(exThreadAbort)

                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)

                ' Any other failure, including a SqlException from the server, is wrapped with the
                ' method and table name in the message. The original stays as the inner exception.
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Update: Error updating record in table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Updates only the columns named by the given parameters on the record keyed by guidCardLogID,
    ''' using its own connection. Each parameter name without its leading @ is used as the column
    ''' name.
    ''' </summary>
    Friend Shared Sub Update(ByVal guidCardLogID As Guid, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using objPerformanceTrace = New modPerformance.TraceObject

            Dim strUpdateStatement As String

            ' Holds one "[Column] = @Column" assignment per parameter, in the order the parameters
            ' were passed.
            Dim alstrSettings As New List(Of String)

            Try

                For Each spParam As SqlClient.SqlParameter In aspParams

                    ' This exception is thrown inside the Try, so the general handler below
                    ' catches it. Callers receive it as the inner exception of a second
                    ' ApplicationException.
                    If Not spParam.ParameterName.StartsWith("@") Then

                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    End If

                    ' TrimStart strips every leading @, so @SaleID becomes "[SaleID] = @SaleID".
                    ' The column name is copied into the SQL text itself; only the value is bound.
                    alstrSettings.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)

                Next spParam

                ' For parameters @SaleID and @CardLogPointsRedeemed this yields "UPDATE
                ' [PosLoyaltyCardLogs] SET [SaleID] = @SaleID, [CardLogPointsRedeemed] =
                ' @CardLogPointsRedeemed WHERE [CardLogID] = @CardLogID". An empty array leaves
                ' nothing after SET, which the server rejects when the command runs.
                strUpdateStatement = "UPDATE [PosLoyaltyCardLogs] SET " & String.Join(", ", alstrSettings.ToArray) & " WHERE [CardLogID] = @CardLogID"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strUpdateStatement, scConnection)

                        scCommand.CommandTimeout = 60
                        ' The key is bound from the separate argument, so the caller's parameters
                        ' supply only the SET values.
                        scCommand.Parameters.Add("@CardLogID", SqlDbType.UniqueIdentifier).Value = guidCardLogID
                        ' The caller's parameter objects go into this command's collection with
                        ' their types and values as set. SqlClient rejects a parameter object that
                        ' is still held by another command's collection.
                        scCommand.Parameters.AddRange(aspParams)

                        scCommand.ExecuteNonQuery()

                    End Using

                    scConnection.Close()

                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                objPerformanceTrace.Exception(exThreadAbort)

                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)

                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Update: Error updating record in table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Overwrites all non-key columns from separate arguments on the caller's connection. That
    ''' connection must already be open, since nothing here opens it, and it is left open
    ''' afterwards; a nullable argument set to Nothing writes SQL NULL.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal guidCardLogID As Guid, ByVal guidCardID As Guid, ByVal dtCardLogTimestamp As Date, ByVal lngSaleID As Long?, ByVal decCardLogDollarsEarned As Decimal?, ByVal lngCardLogPointsEarned As Long?, ByVal decCardLogDollarsRedeemed As Decimal?, ByVal lngCardLogPointsRedeemed As Long?)

        Using objPerformanceTrace = New modPerformance.TraceObject

            Try

                Const UpdateStatement As String = "UPDATE [PosLoyaltyCardLogs] SET [CardID] = @CardID, [CardLogTimestamp] = @CardLogTimestamp, [SaleID] = @SaleID, [CardLogDollarsEarned] = @CardLogDollarsEarned, [CardLogPointsEarned] = @CardLogPointsEarned, [CardLogDollarsRedeemed] = @CardLogDollarsRedeemed, [CardLogPointsRedeemed] = @CardLogPointsRedeemed WHERE [CardLogID] = @CardLogID"

                ' No transaction is given to the command, so SqlClient refuses to run it while the
                ' connection has a pending local transaction; the stTransaction overload covers
                ' that case.
                Using scCommand As New SqlClient.SqlCommand(UpdateStatement, scConnection)

                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@CardLogID", SqlDbType.UniqueIdentifier).Value = guidCardLogID
                    scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = guidCardID
                    scCommand.Parameters.Add("@CardLogTimestamp", SqlDbType.DateTime2).Value = dtCardLogTimestamp

                    ' SqlClient treats a parameter whose Value is Nothing as not supplied and the
                    ' command fails. An empty nullable is therefore replaced by DBNull.Value,
                    ' which sends SQL NULL.
                    If lngSaleID Is Nothing Then

                        scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = DBNull.Value

                    Else

                        ' A Long? that has a value boxes to a plain Long, so the parameter
                        ' receives the number itself.
                        scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = lngSaleID

                    End If

                    ' The same Nothing-to-DBNull substitution is repeated for each remaining
                    ' nullable column.
                    If decCardLogDollarsEarned Is Nothing Then

                        scCommand.Parameters.Add("@CardLogDollarsEarned", SqlDbType.Decimal).Value = DBNull.Value

                    Else

                        scCommand.Parameters.Add("@CardLogDollarsEarned", SqlDbType.Decimal).Value = decCardLogDollarsEarned

                    End If

                    If lngCardLogPointsEarned Is Nothing Then

                        scCommand.Parameters.Add("@CardLogPointsEarned", SqlDbType.BigInt).Value = DBNull.Value

                    Else

                        scCommand.Parameters.Add("@CardLogPointsEarned", SqlDbType.BigInt).Value = lngCardLogPointsEarned

                    End If

                    If decCardLogDollarsRedeemed Is Nothing Then

                        scCommand.Parameters.Add("@CardLogDollarsRedeemed", SqlDbType.Decimal).Value = DBNull.Value

                    Else

                        scCommand.Parameters.Add("@CardLogDollarsRedeemed", SqlDbType.Decimal).Value = decCardLogDollarsRedeemed

                    End If

                    If lngCardLogPointsRedeemed Is Nothing Then

                        scCommand.Parameters.Add("@CardLogPointsRedeemed", SqlDbType.BigInt).Value = DBNull.Value

                    Else

                        scCommand.Parameters.Add("@CardLogPointsRedeemed", SqlDbType.BigInt).Value = lngCardLogPointsRedeemed

                    End If

                    ' The connection is not closed here because the caller owns it and may run
                    ' further commands on it.
                    scCommand.ExecuteNonQuery()

                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                objPerformanceTrace.Exception(exThreadAbort)

                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)

                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Update: Error updating record in table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Same column mapping as the row overload above, but on the caller's already-open connection,
    ''' with no transaction and no close afterwards.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal drRow As clsDrPosLoyaltyCardLogs)

        Using objPerformanceTrace = New modPerformance.TraceObject

            Try

                Const UpdateStatement As String = "UPDATE [PosLoyaltyCardLogs] SET [CardID] = @CardID, [CardLogTimestamp] = @CardLogTimestamp, [SaleID] = @SaleID, [CardLogDollarsEarned] = @CardLogDollarsEarned, [CardLogPointsEarned] = @CardLogPointsEarned, [CardLogDollarsRedeemed] = @CardLogDollarsRedeemed, [CardLogPointsRedeemed] = @CardLogPointsRedeemed WHERE [CardLogID] = @CardLogID"

                ' Bound to scConnection alone; a pending local transaction on that connection
                ' makes execution fail.
                Using scCommand As New SqlClient.SqlCommand(UpdateStatement, scConnection)

                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@CardLogID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameCardLogID)
                    scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameCardID)
                    scCommand.Parameters.Add("@CardLogTimestamp", SqlDbType.DateTime2).Value = drRow(FieldNameCardLogTimestamp)
                    scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = drRow(FieldNameSaleID)
                    scCommand.Parameters.Add("@CardLogDollarsEarned", SqlDbType.Decimal).Value = drRow(FieldNameCardLogDollarsEarned)
                    scCommand.Parameters.Add("@CardLogPointsEarned", SqlDbType.BigInt).Value = drRow(FieldNameCardLogPointsEarned)
                    scCommand.Parameters.Add("@CardLogDollarsRedeemed", SqlDbType.Decimal).Value = drRow(FieldNameCardLogDollarsRedeemed)
                    scCommand.Parameters.Add("@CardLogPointsRedeemed", SqlDbType.BigInt).Value = drRow(FieldNameCardLogPointsRedeemed)

                    ' As elsewhere, a key that matches no record is not reported.
                    scCommand.ExecuteNonQuery()

                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                objPerformanceTrace.Exception(exThreadAbort)

                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)

                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Update: Error updating record in table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Partial update by caller-built parameters, run on the caller's already-open connection
    ''' without a transaction.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal guidCardLogID As Guid, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using objPerformanceTrace = New modPerformance.TraceObject

            Dim strUpdateStatement As String

            Dim alstrSettings As New List(Of String)

            Try

                For Each spParam As SqlClient.SqlParameter In aspParams

                    ' Raised inside the Try, so it reaches the caller wrapped by the general
                    ' handler.
                    If Not spParam.ParameterName.StartsWith("@") Then

                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    End If

                    ' With a single parameter @CardLogDollarsEarned the assignment is
                    ' "[CardLogDollarsEarned] = @CardLogDollarsEarned".
                    alstrSettings.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)

                Next spParam

                ' The WHERE clause always binds @CardLogID, which is added to the command
                ' separately from the caller's parameters.
                strUpdateStatement = "UPDATE [PosLoyaltyCardLogs] SET " & String.Join(", ", alstrSettings.ToArray) & " WHERE [CardLogID] = @CardLogID"

                Using scCommand As New SqlClient.SqlCommand(strUpdateStatement, scConnection)

                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@CardLogID", SqlDbType.UniqueIdentifier).Value = guidCardLogID
                    ' The caller's parameters are added after the key, keeping their own types and
                    ' values.
                    scCommand.Parameters.AddRange(aspParams)

                    scCommand.ExecuteNonQuery()

                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                objPerformanceTrace.Exception(exThreadAbort)

                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)

                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Update: Error updating record in table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Overwrites all non-key columns from separate arguments inside stTransaction. The change
    ''' becomes permanent only when the caller commits, and a rollback undoes it.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidCardLogID As Guid, ByVal guidCardID As Guid, ByVal dtCardLogTimestamp As Date, ByVal lngSaleID As Long?, ByVal decCardLogDollarsEarned As Decimal?, ByVal lngCardLogPointsEarned As Long?, ByVal decCardLogDollarsRedeemed As Decimal?, ByVal lngCardLogPointsRedeemed As Long?)

        Using objPerformanceTrace = New modPerformance.TraceObject

            Try

                Const UpdateStatement As String = "UPDATE [PosLoyaltyCardLogs] SET [CardID] = @CardID, [CardLogTimestamp] = @CardLogTimestamp, [SaleID] = @SaleID, [CardLogDollarsEarned] = @CardLogDollarsEarned, [CardLogPointsEarned] = @CardLogPointsEarned, [CardLogDollarsRedeemed] = @CardLogDollarsRedeemed, [CardLogPointsRedeemed] = @CardLogPointsRedeemed WHERE [CardLogID] = @CardLogID"

                ' The transaction must belong to scConnection; SqlClient rejects a command whose
                ' transaction was begun on another connection or has already completed.
                Using scCommand As New SqlClient.SqlCommand(UpdateStatement, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@CardLogID", SqlDbType.UniqueIdentifier).Value = guidCardLogID
                    scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = guidCardID
                    scCommand.Parameters.Add("@CardLogTimestamp", SqlDbType.DateTime2).Value = dtCardLogTimestamp

                    ' Empty nullables become DBNull.Value here too, for the same reason as in the
                    ' non-transaction overload.
                    If lngSaleID Is Nothing Then

                        scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = DBNull.Value

                    Else

                        scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = lngSaleID

                    End If

                    If decCardLogDollarsEarned Is Nothing Then

                        scCommand.Parameters.Add("@CardLogDollarsEarned", SqlDbType.Decimal).Value = DBNull.Value

                    Else

                        scCommand.Parameters.Add("@CardLogDollarsEarned", SqlDbType.Decimal).Value = decCardLogDollarsEarned

                    End If

                    If lngCardLogPointsEarned Is Nothing Then

                        scCommand.Parameters.Add("@CardLogPointsEarned", SqlDbType.BigInt).Value = DBNull.Value

                    Else

                        scCommand.Parameters.Add("@CardLogPointsEarned", SqlDbType.BigInt).Value = lngCardLogPointsEarned

                    End If

                    If decCardLogDollarsRedeemed Is Nothing Then

                        scCommand.Parameters.Add("@CardLogDollarsRedeemed", SqlDbType.Decimal).Value = DBNull.Value

                    Else

                        scCommand.Parameters.Add("@CardLogDollarsRedeemed", SqlDbType.Decimal).Value = decCardLogDollarsRedeemed

                    End If

                    If lngCardLogPointsRedeemed Is Nothing Then

                        scCommand.Parameters.Add("@CardLogPointsRedeemed", SqlDbType.BigInt).Value = DBNull.Value

                    Else

                        scCommand.Parameters.Add("@CardLogPointsRedeemed", SqlDbType.BigInt).Value = lngCardLogPointsRedeemed

                    End If

                    ' Nothing here commits or rolls back. On failure the exception is wrapped and
                    ' rethrown, and deciding the transaction's outcome stays with the caller.
                    scCommand.ExecuteNonQuery()

                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                objPerformanceTrace.Exception(exThreadAbort)

                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)

                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Update: Error updating record in table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Writes every non-key column from a typed row inside the caller's transaction, on the
    ''' caller's open connection.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal drRow As clsDrPosLoyaltyCardLogs)

        Using objPerformanceTrace = New modPerformance.TraceObject

            Try

                Const UpdateStatement As String = "UPDATE [PosLoyaltyCardLogs] SET [CardID] = @CardID, [CardLogTimestamp] = @CardLogTimestamp, [SaleID] = @SaleID, [CardLogDollarsEarned] = @CardLogDollarsEarned, [CardLogPointsEarned] = @CardLogPointsEarned, [CardLogDollarsRedeemed] = @CardLogDollarsRedeemed, [CardLogPointsRedeemed] = @CardLogPointsRedeemed WHERE [CardLogID] = @CardLogID"

                ' Enlisting the command in stTransaction lets this update commit or roll back
                ' together with the caller's other commands.
                Using scCommand As New SqlClient.SqlCommand(UpdateStatement, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@CardLogID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameCardLogID)
                    scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameCardID)
                    scCommand.Parameters.Add("@CardLogTimestamp", SqlDbType.DateTime2).Value = drRow(FieldNameCardLogTimestamp)
                    scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = drRow(FieldNameSaleID)
                    scCommand.Parameters.Add("@CardLogDollarsEarned", SqlDbType.Decimal).Value = drRow(FieldNameCardLogDollarsEarned)
                    scCommand.Parameters.Add("@CardLogPointsEarned", SqlDbType.BigInt).Value = drRow(FieldNameCardLogPointsEarned)
                    scCommand.Parameters.Add("@CardLogDollarsRedeemed", SqlDbType.Decimal).Value = drRow(FieldNameCardLogDollarsRedeemed)
                    scCommand.Parameters.Add("@CardLogPointsRedeemed", SqlDbType.BigInt).Value = drRow(FieldNameCardLogPointsRedeemed)

                    ' The connection and transaction stay open for the caller after this runs.
                    scCommand.ExecuteNonQuery()

                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                objPerformanceTrace.Exception(exThreadAbort)

                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)

                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Update: Error updating record in table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Partial update by caller-built parameters, inside the caller's transaction on the caller's
    ''' open connection.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidCardLogID As Guid, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using objPerformanceTrace = New modPerformance.TraceObject

            Dim strUpdateStatement As String

            Dim alstrSettings As New List(Of String)

            Try

                For Each spParam As SqlClient.SqlParameter In aspParams

                    If Not spParam.ParameterName.StartsWith("@") Then

                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    End If

                    ' Built the same way as the other parameter-array overloads: the name without
                    ' its @ becomes the column.
                    alstrSettings.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)

                Next spParam

                ' The SET list follows the order of aspParams, and the key is always matched
                ' against @CardLogID.
                strUpdateStatement = "UPDATE [PosLoyaltyCardLogs] SET " & String.Join(", ", alstrSettings.ToArray) & " WHERE [CardLogID] = @CardLogID"

                Using scCommand As New SqlClient.SqlCommand(strUpdateStatement, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@CardLogID", SqlDbType.UniqueIdentifier).Value = guidCardLogID
                    ' Parameter objects become part of this command's collection.
                    scCommand.Parameters.AddRange(aspParams)

                    scCommand.ExecuteNonQuery()

                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                objPerformanceTrace.Exception(exThreadAbort)

                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)

                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Update: Error updating record in table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Loads every row of the table and returns the first one, or Nothing when the table is empty.
    ''' With no ORDER BY, the server decides which row comes first.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrPosLoyaltyCardLogs

        Using objPerformanceTrace = New modPerformance.TraceObject

            Dim drRow As clsDrPosLoyaltyCardLogs = Nothing

            Try

                Const SelectStatement As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(SelectStatement, scConnection)

                        scCommand.CommandTimeout = 60

                        ' The connection is already open, and Fill leaves an open connection open,
                        ' so the explicit Close below is what ends it.
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                            Using dtDataTable As New clsDtPosLoyaltyCardLogs()

                                ' Fill reads the whole result set into memory even though only one
                                ' row is kept.
                                sdaAdapter.Fill(dtDataTable)

                                If dtDataTable.Rows.Count > 0 Then

                                    ' Any rows after the first are dropped with the table.
                                    drRow = CType(dtDataTable.Rows(0), clsDrPosLoyaltyCardLogs)

                                End If

                            End Using

                        End Using

                    End Using

                    scConnection.Close()

                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                objPerformanceTrace.Exception(exThreadAbort)

                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)

                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataRow: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try

            ' Returns Nothing when no row was found; when an exception is thrown, execution never
            ' reaches this line.
            Return drRow

        End Using

    End Function

    ''' <summary>
    ''' Returns the first row whose columns equal all the given parameter values, or Nothing if none
    ''' match. Each parameter name without its @ names the column to compare.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrPosLoyaltyCardLogs

        Using objPerformanceTrace = New modPerformance.TraceObject

            Dim drRow As clsDrPosLoyaltyCardLogs = Nothing

            Try

                Dim strSelectStatement As String
                Dim alstrClauses As List(Of String)

                alstrClauses = New List(Of String)

                strSelectStatement = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"

                For Each spParam As SqlClient.SqlParameter In aspParams

                    ' Raised inside the Try, so it reaches the caller wrapped as an inner
                    ' exception.
                    If Not spParam.ParameterName.StartsWith("@") Then

                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    End If

                    ' Trim removes @ from both ends of the name, where Update uses TrimStart. For
                    ' @CardID the clause is "[CardID] = @CardID".
                    alstrClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                Next spParam

                ' With no parameters no WHERE clause is added, and the call behaves like the
                ' parameterless overload.
                If alstrClauses.Count > 0 Then

                    ' Join here is the Visual Basic runtime function, giving for example "WHERE
                    ' [CardID] = @CardID AND [SaleID] = @SaleID". A parameter holding DBNull
                    ' becomes "= NULL", which under the default ANSI_NULLS setting matches no row.
                    strSelectStatement &= " WHERE " & Join(alstrClauses.ToArray, " AND ")

                End If

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSelectStatement, scConnection)

                        scCommand.CommandTimeout = 60
                        ' The parameters are bound only after the text is built, so each name must
                        ' match its placeholder exactly.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                            Using dtDataTable As New clsDtPosLoyaltyCardLogs()

                                sdaAdapter.Fill(dtDataTable)

                                If dtDataTable.Rows.Count > 0 Then

                                    ' Only the first matching row is returned; when several rows
                                    ' match, their order is the server's choice.
                                    drRow = CType(dtDataTable.Rows(0), clsDrPosLoyaltyCardLogs)

                                End If

                            End Using

                        End Using

                    End Using

                    ' Reached only on success; the Using block disposes the connection on every
                    ' path.
                    scConnection.Close()

                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                objPerformanceTrace.Exception(exThreadAbort)

                Throw

            Catch ex As Exception

                objPerformanceTrace.Exception(ex)

                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataRow: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try

            ' Nothing means no row matched; errors are always thrown instead of returned.
            Return drRow

        End Using

    End Function

End Class
