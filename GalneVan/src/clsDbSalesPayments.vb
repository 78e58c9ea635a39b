' Runs parameterized INSERT, UPDATE and SELECT statements against the SalesPayments table, whose
' rows are keyed by the pair fldSaleID and fldPaymentID and carry a money amount. Most operations
' come in three connection forms: one opens and closes its own SqlConnection from
' g_strConnectionString, one runs on a connection the caller already opened, and one also enlists
' the command in the caller's SqlTransaction. Values arrive as typed arguments, as caller-built
' SqlParameter objects, or from a clsDrSalesPayments row read through the FieldName constants.
' Every method runs inside a TraceObject scope and reports any failure to it. Thread aborts are
' rethrown as they are, and all other errors are wrapped in an ApplicationException that keeps the
' original as its inner exception.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesPayments


    '' Table column name and type definitions

    ' fldSaleID: Type: BigInt (System.Data.SqlDbType.BigInt)
    Public Const FieldNamefldSaleID As String = "fldSaleID"
    ''' <summary>
    ''' Name and SqlDbType constants are paired per column. The name strings also serve as the
    ''' column keys for reading values out of a clsDrSalesPayments row, so they must match the data
    ''' table's column names exactly, or the row indexer throws.
    ''' </summary>
    Public Const FieldTypefldSaleID As System.Data.SqlDbType = System.Data.SqlDbType.BigInt

    ' fldPaymentID: Type: BigInt (System.Data.SqlDbType.BigInt)
    Public Const FieldNamefldPaymentID As String = "fldPaymentID"
    ''' <summary>
    ''' Together with fldSaleID, this column forms the pair that every UPDATE below matches on. No
    ''' update in this class ever changes either key column.
    ''' </summary>
    Public Const FieldTypefldPaymentID As System.Data.SqlDbType = System.Data.SqlDbType.BigInt

    ' fldPaymentAmount: Type: Money (System.Data.SqlDbType.Money)
    Public Const FieldNamefldPaymentAmount As String = "fldPaymentAmount"
    ''' <summary>
    ''' Sent as SqlDbType.Money, which SQL Server stores with four decimal places.
    ''' </summary>
    Public Const FieldTypefldPaymentAmount As System.Data.SqlDbType = System.Data.SqlDbType.Money


    '' Methods that access the database

    ' Insert Data Row
    Friend Shared Sub Insert(lngfldSaleID As Long, lngfldPaymentID As Long, decfldPaymentAmount As Decimal)
        ' Opens a private connection for each call, so the insert commits on its own and cannot be
        ' rolled back together with other work. The transaction overload covers that case. If
        ' ExecuteNonQuery throws, the Using block still disposes the connection before the catch
        ' clauses run.
        Using objPerformance As New TraceObject()
            Try
                Dim strSql As String = "INSERT INTO [SalesPayments] ([fldSaleID], [fldPaymentID], [fldPaymentAmount]) VALUES (@fldSaleID, @fldPaymentID, @fldPaymentAmount)"
                Using ccConnection As New SqlConnection(g_strConnectionString)
                    ccConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, ccConnection)
                        ' Sixty seconds, twice the SqlCommand default of thirty; every command in
                        ' this class uses the same value.
                        cmCommand.CommandTimeout = 60
                        ' Parameter types mirror the column constants above. A constraint
                        ' violation raised by the server surfaces from ExecuteNonQuery as a
                        ' SqlException and is wrapped by the general catch below.
                        cmCommand.Parameters.Add("@fldSaleID", System.Data.SqlDbType.BigInt).Value = lngfldSaleID
                        cmCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = lngfldPaymentID
                        cmCommand.Parameters.Add("@fldPaymentAmount", System.Data.SqlDbType.Money).Value = decfldPaymentAmount
                        cmCommand.ExecuteNonQuery()
                    End Using
                    ccConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Do not log this as an error
                objPerformance.Exception(exThreadAbort)
                ' A plain Throw keeps the ThreadAbortException and its stack as they are, instead
                ' of letting the general handler below wrap it. This clause must stay ahead of the
                ' Exception clause, because VB uses the first Catch that matches.
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                ' The new message puts the method and table name in front of the driver's text.
                ' The original exception stays reachable as InnerException for callers that need
                ' the SqlException details.
                Throw New ApplicationException("clsDbSalesPayments.Insert: Error inserting record to table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same INSERT as the typed overload, but all three values, keys included, are read from the
    ''' row by column name. Whatever the row holds is written as is, and a DBNull column value is
    ''' sent as SQL NULL.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(drRow As clsDrSalesPayments)
        Using objPerformance As New TraceObject()
            Try
                Dim strSql As String = "INSERT INTO [SalesPayments] ([fldSaleID], [fldPaymentID], [fldPaymentAmount]) VALUES (@fldSaleID, @fldPaymentID, @fldPaymentAmount)"
                Using ccConnection As New SqlConnection(g_strConnectionString)
                    ccConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, ccConnection)
                        cmCommand.CommandTimeout = 60
                        ' The row indexer returns Object, so SqlClient converts the value to
                        ' BigInt only when the command executes. A value that cannot be converted
                        ' fails at ExecuteNonQuery and is wrapped below.
                        cmCommand.Parameters.Add("@fldSaleID", System.Data.SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
                        cmCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = drRow(FieldNamefldPaymentID)
                        cmCommand.Parameters.Add("@fldPaymentAmount", System.Data.SqlDbType.Money).Value = drRow(FieldNamefldPaymentAmount)
                        cmCommand.ExecuteNonQuery()
                    End Using
                    ccConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Do not log this as an error
                objPerformance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Insert: Error inserting record to table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Runs on a connection the caller owns. It must already be open, and it is left open
    ''' afterwards because only the command is disposed here. If the caller has begun a transaction
    ''' on this connection, SqlClient refuses a command that lacks that transaction, so the overload
    ''' taking a SqlTransaction is needed then.
    ''' </summary>
    Friend Shared Sub Insert(scConnection As SqlConnection, lngfldSaleID As Long, lngfldPaymentID As Long, decfldPaymentAmount As Decimal)
        Using objPerformance As New TraceObject()
            Try
                Dim strSql As String = "INSERT INTO [SalesPayments] ([fldSaleID], [fldPaymentID], [fldPaymentAmount]) VALUES (@fldSaleID, @fldPaymentID, @fldPaymentAmount)"
                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.Add("@fldSaleID", System.Data.SqlDbType.BigInt).Value = lngfldSaleID
                    cmCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = lngfldPaymentID
                    cmCommand.Parameters.Add("@fldPaymentAmount", System.Data.SqlDbType.Money).Value = decfldPaymentAmount
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Do not log this as an error
                objPerformance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Insert: Error inserting record to table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based counterpart of the previous overload, with the same ownership rules: scConnection
    ''' must be open on entry and is not closed here.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(scConnection As SqlConnection, drRow As clsDrSalesPayments)
        Using objPerformance As New TraceObject()
            Try
                Dim strSql As String = "INSERT INTO [SalesPayments] ([fldSaleID], [fldPaymentID], [fldPaymentAmount]) VALUES (@fldSaleID, @fldPaymentID, @fldPaymentAmount)"
                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.Add("@fldSaleID", System.Data.SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
                    cmCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = drRow(FieldNamefldPaymentID)
                    cmCommand.Parameters.Add("@fldPaymentAmount", System.Data.SqlDbType.Money).Value = drRow(FieldNamefldPaymentAmount)
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Do not log this as an error
                objPerformance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Insert: Error inserting record to table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Passing stTransaction to the command makes the insert part of the caller's transaction, so
    ''' it is committed or rolled back together with the caller's other statements. The transaction
    ''' must belong to scConnection, and committing is left to the caller.
    ''' </summary>
    Friend Shared Sub Insert(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldSaleID As Long, lngfldPaymentID As Long, decfldPaymentAmount As Decimal)
        Using objPerformance As New TraceObject()
            Try
                Dim strSql As String = "INSERT INTO [SalesPayments] ([fldSaleID], [fldPaymentID], [fldPaymentAmount]) VALUES (@fldSaleID, @fldPaymentID, @fldPaymentAmount)"
                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.Add("@fldSaleID", System.Data.SqlDbType.BigInt).Value = lngfldSaleID
                    cmCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = lngfldPaymentID
                    cmCommand.Parameters.Add("@fldPaymentAmount", System.Data.SqlDbType.Money).Value = decfldPaymentAmount
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Do not log this as an error
                objPerformance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Insert: Error inserting record to table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Transactional form of the row-based insert. Values come from drRow by column name, and the
    ''' statement joins stTransaction, which the caller commits or rolls back.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDrSalesPayments)
        Using objPerformance As New TraceObject()
            Try
                Dim strSql As String = "INSERT INTO [SalesPayments] ([fldSaleID], [fldPaymentID], [fldPaymentAmount]) VALUES (@fldSaleID, @fldPaymentID, @fldPaymentAmount)"
                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.Add("@fldSaleID", System.Data.SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
                    cmCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = drRow(FieldNamefldPaymentID)
                    cmCommand.Parameters.Add("@fldPaymentAmount", System.Data.SqlDbType.Money).Value = drRow(FieldNamefldPaymentAmount)
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Do not log this as an error
                objPerformance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Insert: Error inserting record to table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ' Update Data Row
    Friend Shared Sub Update(lngfldSaleID As Long, lngfldPaymentID As Long, decfldPaymentAmount As Decimal)
        ' Only fldPaymentAmount is rewritten; the two key arguments select the row. The
        ' affected-row count from ExecuteNonQuery is discarded, so a key pair that matches no row
        ' completes without any error.
        Using objPerformance As New TraceObject()
            Try
                ' For example, sale 5, payment 2 and amount 19.99 set fldPaymentAmount to 19.99 on
                ' the row where fldSaleID = 5 and fldPaymentID = 2, and leave all other rows
                ' untouched.
                Dim strSql As String = "UPDATE [SalesPayments] SET [fldPaymentAmount] = @fldPaymentAmount WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"
                Using ccConnection As New SqlConnection(g_strConnectionString)
                    ccConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, ccConnection)
                        cmCommand.CommandTimeout = 60
                        cmCommand.Parameters.Add("@fldSaleID", System.Data.SqlDbType.BigInt).Value = lngfldSaleID
                        cmCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = lngfldPaymentID
                        cmCommand.Parameters.Add("@fldPaymentAmount", System.Data.SqlDbType.Money).Value = decfldPaymentAmount
                        cmCommand.ExecuteNonQuery()
                    End Using
                    ccConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Do not log this as an error
                objPerformance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Update: Error updating record in table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Reads both the keys and the new amount from drRow, so the row must still hold its original
    ''' key values. Changing them in the row would send the update to a different key pair rather
    ''' than rename the keys.
    ''' </summary>
    Friend Shared Sub Update(drRow As clsDrSalesPayments)
        Using objPerformance As New TraceObject()
            Try
                Dim strSql As String = "UPDATE [SalesPayments] SET [fldPaymentAmount] = @fldPaymentAmount WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"
                Using ccConnection As New SqlConnection(g_strConnectionString)
                    ccConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, ccConnection)
                        cmCommand.CommandTimeout = 60
                        cmCommand.Parameters.Add("@fldSaleID", System.Data.SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
                        cmCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = drRow(FieldNamefldPaymentID)
                        cmCommand.Parameters.Add("@fldPaymentAmount", System.Data.SqlDbType.Money).Value = drRow(FieldNamefldPaymentAmount)
                        cmCommand.ExecuteNonQuery()
                    End Using
                    ccConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Do not log this as an error
                objPerformance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Update: Error updating record in table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Builds the SET list from the caller's parameters. Each parameter name, minus its leading
    ''' '@', is used as the column name and paired with the parameter itself. The WHERE clause
    ''' always matches the two typed key arguments.
    ''' </summary>
    Friend Shared Sub Update(lngfldSaleID As Long, lngfldPaymentID As Long, ParamArray aspParams() As SqlParameter)
        Using objPerformance As New TraceObject()
            Dim strSql As String
            Dim lstSqlSetParams As New System.Collections.Generic.List(Of String)()
            Try
                For Each spCurParam As SqlParameter In aspParams
                    ' This is thrown inside the Try, so the caller receives it wrapped by the
                    ' general catch, with the Update prefix in front of this message.
                    If Not spCurParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurParam.ParameterName)
                    ' For instance, a parameter named @fldPaymentAmount yields the fragment
                    ' [fldPaymentAmount] = @fldPaymentAmount. TrimStart removes every leading '@',
                    ' not only the first one.
                    lstSqlSetParams.Add("[" & spCurParam.ParameterName.TrimStart("@"c) & "] = " & spCurParam.ParameterName)
                Next
                ' With two parameters @a and @b, the statement reads SET [a] = @a, [b] = @b
                ' followed by the key WHERE clause. An empty ParamArray leaves the SET list empty,
                ' and SQL Server rejects that as a syntax error when the command runs.
                strSql = "UPDATE [SalesPayments] SET " & String.Join(", ", lstSqlSetParams.ToArray()) & " WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"
                Using ccConnection As New SqlConnection(g_strConnectionString)
                    ccConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, ccConnection)
                        cmCommand.CommandTimeout = 60
                        ' The key parameters are added first under fixed names. The caller's
                        ' parameters must use other names, because the SET fragments and the WHERE
                        ' clause draw on one shared parameter collection.
                        cmCommand.Parameters.Add("@fldSaleID", System.Data.SqlDbType.BigInt).Value = lngfldSaleID
                        cmCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = lngfldPaymentID
                        ' AddRange attaches the caller's SqlParameter objects to this command.
                        ' SqlClient throws if a parameter already belongs to another command's
                        ' collection, so each call needs fresh parameter instances.
                        cmCommand.Parameters.AddRange(aspParams)
                        cmCommand.ExecuteNonQuery()
                    End Using
                    ccConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Do not log this as an error
                objPerformance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Update: Error updating record in table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Typed update on the caller's connection. scConnection must be open on entry and stays open
    ''' afterwards.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlConnection, lngfldSaleID As Long, lngfldPaymentID As Long, decfldPaymentAmount As Decimal)
        Using objPerformance As New TraceObject()
            Try
                Dim strSql As String = "UPDATE [SalesPayments] SET [fldPaymentAmount] = @fldPaymentAmount WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"
                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.Add("@fldSaleID", System.Data.SqlDbType.BigInt).Value = lngfldSaleID
                    cmCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = lngfldPaymentID
                    cmCommand.Parameters.Add("@fldPaymentAmount", System.Data.SqlDbType.Money).Value = decfldPaymentAmount
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Do not log this as an error
                objPerformance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Update: Error updating record in table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based update on the caller's open connection; keys and amount are read from drRow by the
    ''' column-name constants.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlConnection, drRow As clsDrSalesPayments)
        Using objPerformance As New TraceObject()
            Try
                Dim strSql As String = "UPDATE [SalesPayments] SET [fldPaymentAmount] = @fldPaymentAmount WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"
                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.Add("@fldSaleID", System.Data.SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
                    cmCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = drRow(FieldNamefldPaymentID)
                    cmCommand.Parameters.Add("@fldPaymentAmount", System.Data.SqlDbType.Money).Value = drRow(FieldNamefldPaymentAmount)
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Do not log this as an error
                objPerformance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Update: Error updating record in table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Dynamic SET-list update run on the caller's open connection. The clause is built exactly as
    ''' in the self-connecting ParamArray overload, with the same naming and fresh-parameter rules.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlConnection, lngfldSaleID As Long, lngfldPaymentID As Long, ParamArray aspParams() As SqlParameter)
        Using objPerformance As New TraceObject()
            Dim strSql As String
            Dim lstSqlSetParams As New System.Collections.Generic.List(Of String)()
            Try
                For Each spCurParam As SqlParameter In aspParams
                    ' As in the other ParamArray overloads, this check runs before any SQL is
                    ' built, and its exception reaches the caller wrapped by the catch below.
                    If Not spCurParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurParam.ParameterName)
                    lstSqlSetParams.Add("[" & spCurParam.ParameterName.TrimStart("@"c) & "] = " & spCurParam.ParameterName)
                Next
                strSql = "UPDATE [SalesPayments] SET " & String.Join(", ", lstSqlSetParams.ToArray()) & " WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"
                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.Add("@fldSaleID", System.Data.SqlDbType.BigInt).Value = lngfldSaleID
                    cmCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = lngfldPaymentID
                    ' Parameters still attached to a command from an earlier call make this line
                    ' throw.
                    cmCommand.Parameters.AddRange(aspParams)
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Do not log this as an error
                objPerformance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Update: Error updating record in table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Typed update inside the caller's transaction. A rollback by the caller restores the previous
    ''' amount, and nothing is committed here.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldSaleID As Long, lngfldPaymentID As Long, decfldPaymentAmount As Decimal)
        Using objPerformance As New TraceObject()
            Try
                Dim strSql As String = "UPDATE [SalesPayments] SET [fldPaymentAmount] = @fldPaymentAmount WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"
                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.Add("@fldSaleID", System.Data.SqlDbType.BigInt).Value = lngfldSaleID
                    cmCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = lngfldPaymentID
                    cmCommand.Parameters.Add("@fldPaymentAmount", System.Data.SqlDbType.Money).Value = decfldPaymentAmount
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Do not log this as an error
                objPerformance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Update: Error updating record in table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based update enlisted in stTransaction on scConnection; the caller decides whether it is
    ''' committed.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDrSalesPayments)
        Using objPerformance As New TraceObject()
            Try
                Dim strSql As String = "UPDATE [SalesPayments] SET [fldPaymentAmount] = @fldPaymentAmount WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"
                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.Add("@fldSaleID", System.Data.SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
                    cmCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = drRow(FieldNamefldPaymentID)
                    cmCommand.Parameters.Add("@fldPaymentAmount", System.Data.SqlDbType.Money).Value = drRow(FieldNamefldPaymentAmount)
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Do not log this as an error
                objPerformance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Update: Error updating record in table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Dynamic update inside the caller's transaction. It combines the SET-list building of the
    ''' ParamArray overloads with a command enlisted in stTransaction.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldSaleID As Long, lngfldPaymentID As Long, ParamArray aspParams() As SqlParameter)
        Using objPerformance As New TraceObject()
            Dim strSql As String
            Dim lstSqlSetParams As New System.Collections.Generic.List(Of String)()
            Try
                For Each spCurParam As SqlParameter In aspParams
                    If Not spCurParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurParam.ParameterName)
                    lstSqlSetParams.Add("[" & spCurParam.ParameterName.TrimStart("@"c) & "] = " & spCurParam.ParameterName)
                Next
                ' The WHERE clause is fixed, so every dynamic update is limited to the single key
                ' pair given by the two typed arguments.
                strSql = "UPDATE [SalesPayments] SET " & String.Join(", ", lstSqlSetParams.ToArray()) & " WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"
                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.Add("@fldSaleID", System.Data.SqlDbType.BigInt).Value = lngfldSaleID
                    cmCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = lngfldPaymentID
                    cmCommand.Parameters.AddRange(aspParams)
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Do not log this as an error
                objPerformance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Update: Error updating record in table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ' Load Data Row
    Friend Shared Function GetDataRow() As clsDrSalesPayments
        ' Selects the whole table and keeps only the first filled row, or returns Nothing when the
        ' table is empty. The query has no WHERE or ORDER BY, so SQL Server decides which row
        ' comes first, and every row is still transferred and loaded before the rest are dropped.
        Using objPerformance As New TraceObject()
            Dim drData As clsDrSalesPayments = Nothing
            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                Using ccConnection As New SqlConnection(g_strConnectionString)
                    ccConnection.Open()
                    Using cmCommand As New SqlCommand(strSql, ccConnection)
                        cmCommand.CommandTimeout = 60
                        ' The adapter finds the connection already open, so Fill leaves it open.
                        ' It is closed by the explicit Close and by the surrounding Using block.
                        Using oleDaAdapter As New SqlDataAdapter(cmCommand)
                            Using dtData As New clsDtSalesPayments()
                                oleDaAdapter.Fill(dtData)
                                ' The CType succeeds only if clsDtSalesPayments creates its rows
                                ' as clsDrSalesPayments. With zero rows, drData keeps its initial
                                ' Nothing.
                                If dtData.Rows.Count > 0 Then drData = CType(dtData.Rows(0), clsDrSalesPayments)
                            End Using
                        End Using
                    End Using
                    ccConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' Do not log this as an error
                objPerformance.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataRow: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
            ' Reached only when no exception occurred; callers must handle Nothing for an empty
            ' table.
            Return drData
        End Using
    End Function


End Class
