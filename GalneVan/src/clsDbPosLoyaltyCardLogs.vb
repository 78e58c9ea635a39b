' Writes rows of the PosLoyaltyCardLogs table, one row per call. Each row holds a card log key, a
' card key, a timestamp, an optional sale key, and optional earned and redeemed amounts in both
' dollars and points. The three Insert overloads take the values as typed arguments, and the three
' InsertManualKeys overloads read them from a clsDrPosLoyaltyCardLogs row; in each group one form
' opens its own connection, one runs on a caller's open connection, and one also joins a caller's
' transaction. Update rewrites every non-key column of the row matched by CardLogID. All seven
' methods use the same pattern: a constant parameterized SQL statement, typed parameters and a 60
' second timeout, with errors traced and rethrown wrapped in ApplicationException, except thread
' aborts, which pass through unchanged.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosLoyaltyCardLogs
    ''' <summary>
    ''' Each column has a name constant and a SqlDbType constant. The name constants are the keys
    ''' that the InsertManualKeys methods use to read values from the row object, so renaming a
    ''' column means changing the constant and also the literal column and parameter names in every
    ''' SQL string below.
    ''' </summary>
    Public Const FieldNameCardLogID As String = "CardLogID"
    ''' <summary>
    ''' The methods below write the parameter types as literal SqlDbType values instead of reading
    ''' these FieldType constants, so a change to a column's type has to be made in both places.
    ''' </summary>
    Public Const FieldTypeCardLogID As SqlDbType = SqlDbType.UniqueIdentifier
    Public Const FieldNameCardID As String = "CardID"
    Public Const FieldTypeCardID As SqlDbType = SqlDbType.UniqueIdentifier
    Public Const FieldNameCardLogTimestamp As String = "CardLogTimestamp"
    ''' <summary>
    ''' DateTime2 covers the whole range of the .NET Date type, so any Date passed in fits,
    ''' including Date.MinValue, without the range error that the older datetime type would raise.
    ''' </summary>
    Public Const FieldTypeCardLogTimestamp As SqlDbType = SqlDbType.DateTime2
    Public Const FieldNameSaleID As String = "SaleID"
    ''' <summary>
    ''' SaleID is BigInt to match the Long? arguments; because those arguments are nullable, a log
    ''' row can be written with no sale key at all.
    ''' </summary>
    Public Const FieldTypeSaleID As SqlDbType = SqlDbType.BigInt
    Public Const FieldNameCardLogDollarsEarned As String = "CardLogDollarsEarned"
    ''' <summary>
    ''' Dollar amounts are Decimal and point amounts are BigInt, matching the Decimal? and Long?
    ''' arguments used for them in the Insert and Update methods.
    ''' </summary>
    Public Const FieldTypeCardLogDollarsEarned As SqlDbType = SqlDbType.Decimal
    Public Const FieldNameCardLogPointsEarned As String = "CardLogPointsEarned"
    Public Const FieldTypeCardLogPointsEarned As SqlDbType = SqlDbType.BigInt
    Public Const FieldNameCardLogDollarsRedeemed As String = "CardLogDollarsRedeemed"
    Public Const FieldTypeCardLogDollarsRedeemed As SqlDbType = SqlDbType.Decimal
    Public Const FieldNameCardLogPointsRedeemed As String = "CardLogPointsRedeemed"
    Public Const FieldTypeCardLogPointsRedeemed As SqlDbType = SqlDbType.BigInt

    ''' <summary>
    ''' Inserts one row on a connection the method opens from g_strConnectionString and disposes
    ''' before it returns. With no explicit transaction, the statement commits on its own and cannot
    ''' be grouped with other writes. Any failure, such as a constraint violation, reaches the
    ''' caller as an ApplicationException wrapping the original exception.
    ''' </summary>
    Friend Shared Sub Insert(
            ByVal guidCardLogID As Guid,
            ByVal guidCardID As Guid,
            ByVal dtCardLogTimestamp As Date,
            ByVal lngSaleID As Long?,
            ByVal decCardLogDollarsEarned As Decimal?,
            ByVal lngCardLogPointsEarned As Long?,
            ByVal decCardLogDollarsRedeemed As Decimal?,
            ByVal lngCardLogPointsRedeemed As Long?)
        ' Using disposes the trace object on every exit, including both rethrow paths below, so
        ' its lifetime spans the whole insert.
        Using objTraceObject As New TraceObject()
            Try
                ' The column list and the VALUES list are in the same order. Values are bound by
                ' parameter name, not by position, so the order of the Parameters.Add calls does
                ' not matter, but each @name here must match an added parameter or execution
                ' fails.
                Const strSQL As String =
                    "INSERT INTO [PosLoyaltyCardLogs] (" &
                        "[CardLogID], " &
                        "[CardID], " &
                        "[CardLogTimestamp], " &
                        "[SaleID], " &
                        "[CardLogDollarsEarned], " &
                        "[CardLogPointsEarned], " &
                        "[CardLogDollarsRedeemed], " &
                        "[CardLogPointsRedeemed]" &
                    ") VALUES (" &
                        "@CardLogID, " &
                        "@CardID, " &
                        "@CardLogTimestamp, " &
                        "@SaleID, " &
                        "@CardLogDollarsEarned, " &
                        "@CardLogPointsEarned, " &
                        "@CardLogDollarsRedeemed, " &
                        "@CardLogPointsRedeemed" &
                    ")"
                ' The connection is opened inside the Try, so a failure to connect also lands in
                ' the general catch and is wrapped like an insert error.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' 60 seconds replaces the SqlCommand default of 30. An insert that is
                        ' blocked or slow past that limit fails with a timeout exception, which
                        ' the catch below wraps.
                        scCommand.CommandTimeout = 60
                        ' CardLogID, CardID and the timestamp come from non-nullable arguments, so
                        ' these three are always sent as values and never as NULL.
                        scCommand.Parameters.Add("@CardLogID", SqlDbType.UniqueIdentifier).Value = guidCardLogID
                        scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = guidCardID
                        ' The Date is sent as DateTime2 with no time zone conversion, so the
                        ' stored value is the caller's clock time exactly as given.
                        scCommand.Parameters.Add("@CardLogTimestamp", SqlDbType.DateTime2).Value = dtCardLogTimestamp
                        ' A missing nullable value has to become DBNull.Value, because a parameter
                        ' whose Value is Nothing counts as not supplied. For example, lngSaleID =
                        ' Nothing writes NULL into SaleID, while lngSaleID = 42 boxes the Long 42
                        ' and writes 42.
                        If lngSaleID Is Nothing Then
                            scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = lngSaleID
                        End If
                        ' A dollar amount such as 12.50 is sent as a Decimal. When no value is
                        ' given the column gets NULL rather than 0, so NULL and zero stay distinct
                        ' in the table.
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
                        ' The earned and redeemed amounts are independent: a call may pass both,
                        ' either or neither, and each missing one is stored as NULL. No sign or
                        ' range check is made here, so negative amounts are written as given.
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
                        ' The affected row count returned by ExecuteNonQuery is discarded; success
                        ' is signalled only by the absence of an exception.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' Close runs only on the normal path; if anything above throws, the Using
                    ' still disposes the connection, which closes it.
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Thread aborts are caught ahead of the general handler. That way they are traced
                ' and rethrown with Throw, which keeps the original exception and stack, instead
                ' of being wrapped in ApplicationException.
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                ' Every other failure is traced and then wrapped: the message puts the method and
                ' table in front of the inner message, and the original exception is kept as
                ' InnerException for callers that need the database error details.
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Insert: Error inserting record to table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts one row whose eight values are read from the given row object by the FieldName
    ''' constants, on a connection that this method opens and disposes itself.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(drRow As clsDrPosLoyaltyCardLogs)
        Using objTraceObject As New TraceObject()
            Try
                Const strSQL As String =
                    "INSERT INTO [PosLoyaltyCardLogs] (" &
                        "[CardLogID], " &
                        "[CardID], " &
                        "[CardLogTimestamp], " &
                        "[SaleID], " &
                        "[CardLogDollarsEarned], " &
                        "[CardLogPointsEarned], " &
                        "[CardLogDollarsRedeemed], " &
                        "[CardLogPointsRedeemed]" &
                    ") VALUES (" &
                        "@CardLogID, " &
                        "@CardID, " &
                        "@CardLogTimestamp, " &
                        "@SaleID, " &
                        "@CardLogDollarsEarned, " &
                        "@CardLogPointsEarned, " &
                        "@CardLogDollarsRedeemed, " &
                        "@CardLogPointsRedeemed" &
                    ")"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Each value is assigned exactly as the row's indexer returns it, with no
                        ' Nothing-to-DBNull step like the one in Insert. How missing values reach
                        ' the database therefore depends on what the row object returns for them;
                        ' a Nothing here would leave the parameter unsupplied.
                        scCommand.Parameters.Add("@CardLogID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameCardLogID)
                        scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameCardID)
                        scCommand.Parameters.Add("@CardLogTimestamp", SqlDbType.DateTime2).Value = drRow(FieldNameCardLogTimestamp)
                        scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = drRow(FieldNameSaleID)
                        scCommand.Parameters.Add("@CardLogDollarsEarned", SqlDbType.Decimal).Value = drRow(FieldNameCardLogDollarsEarned)
                        scCommand.Parameters.Add("@CardLogPointsEarned", SqlDbType.BigInt).Value = drRow(FieldNameCardLogPointsEarned)
                        scCommand.Parameters.Add("@CardLogDollarsRedeemed", SqlDbType.Decimal).Value = drRow(FieldNameCardLogDollarsRedeemed)
                        scCommand.Parameters.Add("@CardLogPointsRedeemed", SqlDbType.BigInt).Value = drRow(FieldNameCardLogPointsRedeemed)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                ' The message uses the same Insert prefix as the typed overloads, so log entries
                ' from both methods share one text pattern; the InnerException carries the
                ' specific database error.
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Insert: Error inserting record to table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the same insert as the self-connecting overload, but on a caller's connection. The
    ''' caller must already have opened it, and this method neither opens, closes nor disposes it,
    ''' so it stays available for further commands after this returns.
    ''' </summary>
    Friend Shared Sub Insert(
            ByVal scConnection As SqlConnection,
            ByVal guidCardLogID As Guid,
            ByVal guidCardID As Guid,
            ByVal dtCardLogTimestamp As Date,
            ByVal lngSaleID As Long?,
            ByVal decCardLogDollarsEarned As Decimal?,
            ByVal lngCardLogPointsEarned As Long?,
            ByVal decCardLogDollarsRedeemed As Decimal?,
            ByVal lngCardLogPointsRedeemed As Long?)
        Using objTraceObject As New TraceObject()
            Try
                Const strSQL As String =
                    "INSERT INTO [PosLoyaltyCardLogs] (" &
                        "[CardLogID], " &
                        "[CardID], " &
                        "[CardLogTimestamp], " &
                        "[SaleID], " &
                        "[CardLogDollarsEarned], " &
                        "[CardLogPointsEarned], " &
                        "[CardLogDollarsRedeemed], " &
                        "[CardLogPointsRedeemed]" &
                    ") VALUES (" &
                        "@CardLogID, " &
                        "@CardID, " &
                        "@CardLogTimestamp, " &
                        "@SaleID, " &
                        "@CardLogDollarsEarned, " &
                        "@CardLogPointsEarned, " &
                        "@CardLogDollarsRedeemed, " &
                        "@CardLogPointsRedeemed" &
                    ")"
                ' This Using disposes only the command. If the connection has a pending local
                ' transaction, SqlCommand refuses to run a command that was not given that
                ' transaction, so such callers need the overload that takes a SqlTransaction.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@CardLogID", SqlDbType.UniqueIdentifier).Value = guidCardLogID
                        scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = guidCardID
                        scCommand.Parameters.Add("@CardLogTimestamp", SqlDbType.DateTime2).Value = dtCardLogTimestamp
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
                        ' On failure this method does not close the caller's connection; any
                        ' cleanup after an error is left to the caller.
                        scCommand.ExecuteNonQuery()
                    End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Insert: Error inserting record to table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based insert on a caller's already open connection. Like the typed version, it leaves
    ''' the connection's state to the caller, and without a transaction argument it cannot run while
    ''' that connection has a pending local transaction.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(
            ByVal scConnection As SqlConnection,
            drRow As clsDrPosLoyaltyCardLogs)
        Using objTraceObject As New TraceObject()
            Try
                Const strSQL As String =
                    "INSERT INTO [PosLoyaltyCardLogs] (" &
                        "[CardLogID], " &
                        "[CardID], " &
                        "[CardLogTimestamp], " &
                        "[SaleID], " &
                        "[CardLogDollarsEarned], " &
                        "[CardLogPointsEarned], " &
                        "[CardLogDollarsRedeemed], " &
                        "[CardLogPointsRedeemed]" &
                    ") VALUES (" &
                        "@CardLogID, " &
                        "@CardID, " &
                        "@CardLogTimestamp, " &
                        "@SaleID, " &
                        "@CardLogDollarsEarned, " &
                        "@CardLogPointsEarned, " &
                        "@CardLogDollarsRedeemed, " &
                        "@CardLogPointsRedeemed" &
                    ")"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Any exception raised while reading the row object's values is caught by
                        ' the general handler and wrapped in the same way as a database error.
                        scCommand.Parameters.Add("@CardLogID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameCardLogID)
                        scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameCardID)
                        scCommand.Parameters.Add("@CardLogTimestamp", SqlDbType.DateTime2).Value = drRow(FieldNameCardLogTimestamp)
                        scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = drRow(FieldNameSaleID)
                        scCommand.Parameters.Add("@CardLogDollarsEarned", SqlDbType.Decimal).Value = drRow(FieldNameCardLogDollarsEarned)
                        scCommand.Parameters.Add("@CardLogPointsEarned", SqlDbType.BigInt).Value = drRow(FieldNameCardLogPointsEarned)
                        scCommand.Parameters.Add("@CardLogDollarsRedeemed", SqlDbType.Decimal).Value = drRow(FieldNameCardLogDollarsRedeemed)
                        scCommand.Parameters.Add("@CardLogPointsRedeemed", SqlDbType.BigInt).Value = drRow(FieldNameCardLogPointsRedeemed)
                        scCommand.ExecuteNonQuery()
                    End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Insert: Error inserting record to table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Typed insert that runs inside the caller's transaction on the caller's connection. The
    ''' transaction must belong to that same connection. The row becomes permanent only when the
    ''' caller commits, and a rollback removes it.
    ''' </summary>
    Friend Shared Sub Insert(
            ByVal scConnection As SqlConnection,
            ByVal stTransaction As SqlTransaction,
            ByVal guidCardLogID As Guid,
            ByVal guidCardID As Guid,
            ByVal dtCardLogTimestamp As Date,
            ByVal lngSaleID As Long?,
            ByVal decCardLogDollarsEarned As Decimal?,
            ByVal lngCardLogPointsEarned As Long?,
            ByVal decCardLogDollarsRedeemed As Decimal?,
            ByVal lngCardLogPointsRedeemed As Long?)
        Using objTraceObject As New TraceObject()
            Try
                Const strSQL As String =
                    "INSERT INTO [PosLoyaltyCardLogs] (" &
                        "[CardLogID], " &
                        "[CardID], " &
                        "[CardLogTimestamp], " &
                        "[SaleID], " &
                        "[CardLogDollarsEarned], " &
                        "[CardLogPointsEarned], " &
                        "[CardLogDollarsRedeemed], " &
                        "[CardLogPointsRedeemed]" &
                    ") VALUES (" &
                        "@CardLogID, " &
                        "@CardID, " &
                        "@CardLogTimestamp, " &
                        "@SaleID, " &
                        "@CardLogDollarsEarned, " &
                        "@CardLogPointsEarned, " &
                        "@CardLogDollarsRedeemed, " &
                        "@CardLogPointsRedeemed" &
                    ")"
                ' Passing stTransaction to the command enlists it in the caller's transaction. A
                ' failure here is wrapped and rethrown but does not roll anything back, so the
                ' caller decides how to end the transaction.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@CardLogID", SqlDbType.UniqueIdentifier).Value = guidCardLogID
                        scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = guidCardID
                        scCommand.Parameters.Add("@CardLogTimestamp", SqlDbType.DateTime2).Value = dtCardLogTimestamp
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
                        ' The new row stays under the caller's open transaction until that
                        ' transaction ends, so other sessions touching it can be blocked until the
                        ' commit or rollback.
                        scCommand.ExecuteNonQuery()
                    End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Insert: Error inserting record to table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based insert joined to the caller's transaction, so a log entry taken from a row object
    ''' can be written atomically with other statements on the same connection and transaction.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(
            ByVal scConnection As SqlConnection,
            ByVal stTransaction As SqlTransaction,
            drRow As clsDrPosLoyaltyCardLogs)
        Using objTraceObject As New TraceObject()
            Try
                Const strSQL As String =
                    "INSERT INTO [PosLoyaltyCardLogs] (" &
                        "[CardLogID], " &
                        "[CardID], " &
                        "[CardLogTimestamp], " &
                        "[SaleID], " &
                        "[CardLogDollarsEarned], " &
                        "[CardLogPointsEarned], " &
                        "[CardLogDollarsRedeemed], " &
                        "[CardLogPointsRedeemed]" &
                    ") VALUES (" &
                        "@CardLogID, " &
                        "@CardID, " &
                        "@CardLogTimestamp, " &
                        "@SaleID, " &
                        "@CardLogDollarsEarned, " &
                        "@CardLogPointsEarned, " &
                        "@CardLogDollarsRedeemed, " &
                        "@CardLogPointsRedeemed" &
                    ")"
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                        scCommand.CommandTimeout = 60
                        ' The row's CardLogID is inserted as given and no new Guid is generated,
                        ' so the key is whatever value the row object already holds.
                        scCommand.Parameters.Add("@CardLogID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameCardLogID)
                        scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameCardID)
                        scCommand.Parameters.Add("@CardLogTimestamp", SqlDbType.DateTime2).Value = drRow(FieldNameCardLogTimestamp)
                        scCommand.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = drRow(FieldNameSaleID)
                        scCommand.Parameters.Add("@CardLogDollarsEarned", SqlDbType.Decimal).Value = drRow(FieldNameCardLogDollarsEarned)
                        scCommand.Parameters.Add("@CardLogPointsEarned", SqlDbType.BigInt).Value = drRow(FieldNameCardLogPointsEarned)
                        scCommand.Parameters.Add("@CardLogDollarsRedeemed", SqlDbType.Decimal).Value = drRow(FieldNameCardLogDollarsRedeemed)
                        scCommand.Parameters.Add("@CardLogPointsRedeemed", SqlDbType.BigInt).Value = drRow(FieldNameCardLogPointsRedeemed)
                        scCommand.ExecuteNonQuery()
                    End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Insert: Error inserting record to table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Overwrites every column except CardLogID on the row whose CardLogID matches, using its own
    ''' connection. All seven values are replaced, so a caller changing one field must pass the
    ''' current values of the rest, and passing Nothing for a nullable argument clears that column
    ''' to NULL.
    ''' </summary>
    Friend Shared Sub Update(
            ByVal guidCardLogID As Guid,
            ByVal guidCardID As Guid,
            ByVal dtCardLogTimestamp As Date,
            ByVal lngSaleID As Long?,
            ByVal decCardLogDollarsEarned As Decimal?,
            ByVal lngCardLogPointsEarned As Long?,
            ByVal decCardLogDollarsRedeemed As Decimal?,
            ByVal lngCardLogPointsRedeemed As Long?)
        Using objTraceObject As New TraceObject()
            Try
                ' The WHERE clause matches only on CardLogID, so the key column itself is never
                ' changed by this statement; to change a row's CardLogID it would have to be
                ' removed and inserted again.
                Const strSQL As String =
                    "UPDATE [PosLoyaltyCardLogs] SET " &
                        "[CardID] = @CardID, " &
                        "[CardLogTimestamp] = @CardLogTimestamp, " &
                        "[SaleID] = @SaleID, " &
                        "[CardLogDollarsEarned] = @CardLogDollarsEarned, " &
                        "[CardLogPointsEarned] = @CardLogPointsEarned, " &
                        "[CardLogDollarsRedeemed] = @CardLogDollarsRedeemed, " &
                        "[CardLogPointsRedeemed] = @CardLogPointsRedeemed " &
                    "WHERE [CardLogID] = @CardLogID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' @CardLogID appears only in the WHERE clause, while @CardID and the rest
                        ' feed the SET list, so a different guidCardID value reassigns the matched
                        ' row's CardID.
                        scCommand.Parameters.Add("@CardLogID", SqlDbType.UniqueIdentifier).Value = guidCardLogID
                        scCommand.Parameters.Add("@CardID", SqlDbType.UniqueIdentifier).Value = guidCardID
                        scCommand.Parameters.Add("@CardLogTimestamp", SqlDbType.DateTime2).Value = dtCardLogTimestamp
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
                        ' Nullable arguments follow the same mapping as in Insert. For example,
                        ' lngCardLogPointsRedeemed = Nothing sets CardLogPointsRedeemed to NULL
                        ' instead of leaving the stored value as it was.
                        If lngCardLogPointsRedeemed Is Nothing Then
                            scCommand.Parameters.Add("@CardLogPointsRedeemed", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@CardLogPointsRedeemed", SqlDbType.BigInt).Value = lngCardLogPointsRedeemed
                        End If
                        ' The row count is not read, so a CardLogID that matches no row completes
                        ' without error and without any change.
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                ' Update failures carry their own Update prefix in the message, separate from the
                ' inserts, and keep the original exception as InnerException.
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.Update: Error updating record in table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
