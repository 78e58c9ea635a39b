' Writes rows of the SalesShiftPayments table with parameterized INSERT and UPDATE statements, one
' row per call. Each insert comes in three forms that differ only in connection handling: one
' opens and closes its own connection from g_strConnectionString, one runs on an open connection
' the caller owns, and one also runs inside the caller's SqlTransaction. Values arrive either as
' separate arguments, where Nullable amounts become NULL, or from a clsDrSalesShiftPayments row
' read through the column-name constants. Updates find the row by the fldSalesShiftID and
' fldPaymentID pair and rewrite either all amounts or only the columns named by caller-built
' parameters. Every method wraps its body in the same tracing and error wrapping.
Imports System.Data
Imports System.Data.SqlClient


Partial Public NotInheritable Class clsDbSalesShiftPayments
    ''' <summary>
    ''' Each column of SalesShiftPayments has a Public name constant and a matching SqlDbType
    ''' constant. The name constants are the keys the row-based methods pass to drRow.Item. The SQL
    ''' strings write the column names out literally rather than building them from these constants,
    ''' so renaming a column means changing both the constant and the column text in every
    ''' statement.
    ''' </summary>
    Public Const FieldNamefldSalesShiftID As String = "fldSalesShiftID"
    ''' <summary>
    ''' fldSalesShiftID and fldPaymentID are BigInt, which maps to Long. Together they form the pair
    ''' that every UPDATE here matches on in its WHERE clause.
    ''' </summary>
    Public Const FieldTypefldSalesShiftID As System.Data.SqlDbType = SqlDbType.BigInt
    Public Const FieldNamefldPaymentID As String = "fldPaymentID"
    Public Const FieldTypefldPaymentID As System.Data.SqlDbType = SqlDbType.BigInt
    Public Const FieldNamefldSalesShiftPaymentAmount As String = "fldSalesShiftPaymentAmount"
    ''' <summary>
    ''' The parameters below also use Money for the amount columns. A Decimal outside money's range
    ''' (roughly plus or minus 922 trillion, with four decimal places) therefore fails when the
    ''' command runs and reaches the caller through the wrapped exception.
    ''' </summary>
    Public Const FieldTypefldSalesShiftPaymentAmount As System.Data.SqlDbType = SqlDbType.Money
    ''' <summary>
    ''' The column name is Diffrence exactly as written here. The constant, the parameter names and
    ''' the SQL text must all use that same form, or the statement and the row lookups stop
    ''' matching.
    ''' </summary>
    Public Const FieldNamefldSalesShiftPaymentDiffrence As String = "fldSalesShiftPaymentDiffrence"
    Public Const FieldTypefldSalesShiftPaymentDiffrence As System.Data.SqlDbType = SqlDbType.Money
    ''' <summary>
    ''' The value-based methods take only the counted amount and collected amount as Nullable, so
    ''' these are the only two columns those methods can write as NULL. The amount and difference
    ''' columns always receive a value.
    ''' </summary>
    Public Const FieldNamefldSalesShiftCountedAmount As String = "fldSalesShiftCountedAmount"
    Public Const FieldTypefldSalesShiftCountedAmount As System.Data.SqlDbType = SqlDbType.Money
    Public Const FieldNamefldSalesShiftPaymentCollected As String = "fldSalesShiftPaymentCollected"
    Public Const FieldTypefldSalesShiftPaymentCollected As System.Data.SqlDbType = SqlDbType.Money

    ''' <summary>
    ''' Opens its own connection, inserts one row and closes the connection again. Each call is
    ''' therefore its own round trip and commits on its own. The overloads that take a connection or
    ''' a transaction are the ones that can group several inserts.
    ''' </summary>
    Friend Shared Sub Insert(ByVal lngfldSalesShiftID As Long, _
                             ByVal lngfldPaymentID As Long, _
                             ByVal decfldSalesShiftPaymentAmount As Decimal, _
                             ByVal decfldSalesShiftPaymentDiffrence As Decimal, _
                             ByVal decfldSalesShiftCountedAmount As System.Nullable(Of Decimal), _
                             ByVal decfldSalesShiftPaymentCollected As System.Nullable(Of Decimal))
        ' The tracer's Using surrounds the whole Try. On failure the exception is handed to its
        ' Exception method before it leaves the method, and the tracer is disposed on both the
        ' success and the failure path.
        Using objPerformanceTracer As New TraceObject()
            Try
                ' Columns and VALUES placeholders are matched by position, so a new column needs a
                ' placeholder in the same slot and a matching Parameters.Add. The same statement
                ' text is repeated in all six insert methods and has to be changed in each of
                ' them.
                Dim strSQL As String = "INSERT INTO [SalesShiftPayments] (" & _
                                        "[fldSalesShiftID], " & _
                                        "[fldPaymentID], " & _
                                        "[fldSalesShiftPaymentAmount], " & _
                                        "[fldSalesShiftPaymentDiffrence], " & _
                                        "[fldSalesShiftCountedAmount], " & _
                                        "[fldSalesShiftPaymentCollected]) " & _
                                        "VALUES (" & _
                                        "@fldSalesShiftID, " & _
                                        "@fldPaymentID, " & _
                                        "@fldSalesShiftPaymentAmount, " & _
                                        "@fldSalesShiftPaymentDiffrence, " & _
                                        "@fldSalesShiftCountedAmount, " & _
                                        "@fldSalesShiftPaymentCollected)"

                ' The connection is created and opened here, and End Using releases it even when
                ' ExecuteNonQuery throws, so no connection outlives the call.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' The timeout is 60 seconds instead of SqlCommand's default of 30. A
                        ' statement that runs longer ends in a timeout SqlException, which is
                        ' wrapped below like any other failure.
                        scCommand.CommandTimeout = 60

                        ' Parameters are matched by name, not by order. Every @name in the
                        ' statement text needs a parameter added under exactly that name, or the
                        ' server reports an undeclared variable.
                        scCommand.Parameters.Add("@fldSalesShiftID", System.Data.SqlDbType.BigInt).Value = lngfldSalesShiftID
                        scCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = lngfldPaymentID
                        scCommand.Parameters.Add("@fldSalesShiftPaymentAmount", System.Data.SqlDbType.Money).Value = decfldSalesShiftPaymentAmount
                        scCommand.Parameters.Add("@fldSalesShiftPaymentDiffrence", System.Data.SqlDbType.Money).Value = decfldSalesShiftPaymentDiffrence
                        ' A Nullable with no value boxes to Nothing, and SqlClient treats a
                        ' parameter whose Value is Nothing as not supplied rather than as NULL, so
                        ' DBNull.Value is set explicitly. For example, passing Nothing for the
                        ' counted amount stores NULL, while passing 0D stores 0.
                        If Not decfldSalesShiftCountedAmount.HasValue Then
                            scCommand.Parameters.Add("@fldSalesShiftCountedAmount", System.Data.SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            ' When HasValue is true the Nullable boxes to its Decimal, so the
                            ' parameter receives a plain value such as 125.50.
                            scCommand.Parameters.Add("@fldSalesShiftCountedAmount", System.Data.SqlDbType.Money).Value = decfldSalesShiftCountedAmount
                        End If
                        ' The collected amount gets the same NULL handling as the counted amount.
                        ' The two are checked independently, so either one can be NULL while the
                        ' other holds a value.
                        If Not decfldSalesShiftPaymentCollected.HasValue Then
                            scCommand.Parameters.Add("@fldSalesShiftPaymentCollected", System.Data.SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSalesShiftPaymentCollected", System.Data.SqlDbType.Money).Value = decfldSalesShiftPaymentCollected
                        End If
                        ' The rows-affected count is discarded. Any error the server raises for
                        ' the row surfaces as a SqlException and is caught below.
                        scCommand.ExecuteNonQuery()

                    End Using

                    scConnection.Close()

                End Using

            Catch threadEx As Threading.ThreadAbortException
                ' This Catch is listed before the general one so that a thread abort is traced and
                ' rethrown unchanged with Throw, keeping its stack trace, instead of being wrapped
                ' in an ApplicationException.
                objPerformanceTracer.Exception(threadEx)
                Throw
            Catch ex As Exception
                objPerformanceTracer.Exception(ex)
                ' Every other failure, including a failure to open the connection, is traced and
                ' rethrown as an ApplicationException. Its message puts the method and table in
                ' front of the original message, and the original exception is kept as
                ' InnerException, so callers catch ApplicationException here rather than
                ' SqlException.
                Throw New ApplicationException("clsDbSalesShiftPayments.Insert: Error inserting record to table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the same INSERT as Insert, but reads all six values from drRow through the column-name
    ''' constants, so the key columns come from the row itself rather than from separate arguments.
    ''' It opens and closes its own connection.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrSalesShiftPayments)
        Using objPerformanceTracer As New TraceObject()
            Try
                Dim strSQL As String = "INSERT INTO [SalesShiftPayments] (" & _
                                        "[fldSalesShiftID], " & _
                                        "[fldPaymentID], " & _
                                        "[fldSalesShiftPaymentAmount], " & _
                                        "[fldSalesShiftPaymentDiffrence], " & _
                                        "[fldSalesShiftCountedAmount], " & _
                                        "[fldSalesShiftPaymentCollected]) " & _
                                        "VALUES (" & _
                                        "@fldSalesShiftID, " & _
                                        "@fldPaymentID, " & _
                                        "@fldSalesShiftPaymentAmount, " & _
                                        "@fldSalesShiftPaymentDiffrence, " & _
                                        "@fldSalesShiftCountedAmount, " & _
                                        "@fldSalesShiftPaymentCollected)"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' Each value from drRow.Item is bound exactly as returned, with no
                        ' HasValue check. A column meant to be NULL must already come back as
                        ' DBNull.Value, because a Nothing value counts as a missing parameter.
                        ' Each value must also convert to the declared BigInt or Money type when
                        ' the command runs.
                        scCommand.Parameters.Add("@fldSalesShiftID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldSalesShiftID)
                        scCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldPaymentID)
                        scCommand.Parameters.Add("@fldSalesShiftPaymentAmount", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldSalesShiftPaymentAmount)
                        scCommand.Parameters.Add("@fldSalesShiftPaymentDiffrence", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldSalesShiftPaymentDiffrence)
                        scCommand.Parameters.Add("@fldSalesShiftCountedAmount", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldSalesShiftCountedAmount)
                        scCommand.Parameters.Add("@fldSalesShiftPaymentCollected", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldSalesShiftPaymentCollected)
                        scCommand.ExecuteNonQuery()

                    End Using

                    scConnection.Close()

                End Using

            Catch threadEx As Threading.ThreadAbortException
                objPerformanceTracer.Exception(threadEx)
                Throw
            Catch ex As Exception
                objPerformanceTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Insert: Error inserting record to table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Runs on the caller's connection, which must already be open; the method neither opens nor
    ''' closes it. If that connection has a pending local transaction, this overload cannot be used,
    ''' because SqlClient requires such a command to carry the transaction; the overload taking a
    ''' SqlTransaction covers that case.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, _
                             ByVal lngfldSalesShiftID As Long, _
                             ByVal lngfldPaymentID As Long, _
                             ByVal decfldSalesShiftPaymentAmount As Decimal, _
                             ByVal decfldSalesShiftPaymentDiffrence As Decimal, _
                             ByVal decfldSalesShiftCountedAmount As System.Nullable(Of Decimal), _
                             ByVal decfldSalesShiftPaymentCollected As System.Nullable(Of Decimal))
        Using objPerformanceTracer As New TraceObject()
            Try
                Dim strSQL As String = "INSERT INTO [SalesShiftPayments] (" & _
                                        "[fldSalesShiftID], " & _
                                        "[fldPaymentID], " & _
                                        "[fldSalesShiftPaymentAmount], " & _
                                        "[fldSalesShiftPaymentDiffrence], " & _
                                        "[fldSalesShiftCountedAmount], " & _
                                        "[fldSalesShiftPaymentCollected]) " & _
                                        "VALUES (" & _
                                        "@fldSalesShiftID, " & _
                                        "@fldPaymentID, " & _
                                        "@fldSalesShiftPaymentAmount, " & _
                                        "@fldSalesShiftPaymentDiffrence, " & _
                                        "@fldSalesShiftCountedAmount, " & _
                                        "@fldSalesShiftPaymentCollected)"

                ' Only the command is disposed here. The caller's connection stays open after
                ' return, including after an exception.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldSalesShiftID", System.Data.SqlDbType.BigInt).Value = lngfldSalesShiftID
                    scCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = lngfldPaymentID
                    scCommand.Parameters.Add("@fldSalesShiftPaymentAmount", System.Data.SqlDbType.Money).Value = decfldSalesShiftPaymentAmount
                    scCommand.Parameters.Add("@fldSalesShiftPaymentDiffrence", System.Data.SqlDbType.Money).Value = decfldSalesShiftPaymentDiffrence
                    If Not decfldSalesShiftCountedAmount.HasValue Then
                        scCommand.Parameters.Add("@fldSalesShiftCountedAmount", System.Data.SqlDbType.Money).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSalesShiftCountedAmount", System.Data.SqlDbType.Money).Value = decfldSalesShiftCountedAmount
                    End If
                    If Not decfldSalesShiftPaymentCollected.HasValue Then
                        scCommand.Parameters.Add("@fldSalesShiftPaymentCollected", System.Data.SqlDbType.Money).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSalesShiftPaymentCollected", System.Data.SqlDbType.Money).Value = decfldSalesShiftPaymentCollected
                    End If
                    scCommand.ExecuteNonQuery()
                End Using

            Catch threadEx As Threading.ThreadAbortException
                objPerformanceTracer.Exception(threadEx)
                Throw
            Catch ex As Exception
                objPerformanceTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Insert: Error inserting record to table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based insert on the caller's already open connection. Values are read from drRow as in
    ''' the first InsertManualKeys, and the connection is left open as in the connection-only
    ''' Insert.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, _
                                       ByVal drRow As clsDrSalesShiftPayments)
        Using objPerformanceTracer As New TraceObject()
            Try
                Dim strSQL As String = "INSERT INTO [SalesShiftPayments] (" & _
                                        "[fldSalesShiftID], " & _
                                        "[fldPaymentID], " & _
                                        "[fldSalesShiftPaymentAmount], " & _
                                        "[fldSalesShiftPaymentDiffrence], " & _
                                        "[fldSalesShiftCountedAmount], " & _
                                        "[fldSalesShiftPaymentCollected]) " & _
                                        "VALUES (" & _
                                        "@fldSalesShiftID, " & _
                                        "@fldPaymentID, " & _
                                        "@fldSalesShiftPaymentAmount, " & _
                                        "@fldSalesShiftPaymentDiffrence, " & _
                                        "@fldSalesShiftCountedAmount, " & _
                                        "@fldSalesShiftPaymentCollected)"

                ' The row's values are bound unchanged here too, so NULL columns must already hold
                ' DBNull.Value.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldSalesShiftID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldSalesShiftID)
                    scCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldPaymentID)
                    scCommand.Parameters.Add("@fldSalesShiftPaymentAmount", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldSalesShiftPaymentAmount)
                    scCommand.Parameters.Add("@fldSalesShiftPaymentDiffrence", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldSalesShiftPaymentDiffrence)
                    scCommand.Parameters.Add("@fldSalesShiftCountedAmount", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldSalesShiftCountedAmount)
                    scCommand.Parameters.Add("@fldSalesShiftPaymentCollected", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldSalesShiftPaymentCollected)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch threadEx As Threading.ThreadAbortException
                objPerformanceTracer.Exception(threadEx)
                Throw
            Catch ex As Exception
                objPerformanceTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Insert: Error inserting record to table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Enlists the insert in stTransaction, which must belong to scConnection. This method neither
    ''' commits nor rolls back. Whether the row is kept depends on what the caller does with the
    ''' transaction, including after an exception thrown from here.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, _
                             ByVal stTransaction As SqlTransaction, _
                             ByVal lngfldSalesShiftID As Long, _
                             ByVal lngfldPaymentID As Long, _
                             ByVal decfldSalesShiftPaymentAmount As Decimal, _
                             ByVal decfldSalesShiftPaymentDiffrence As Decimal, _
                             ByVal decfldSalesShiftCountedAmount As System.Nullable(Of Decimal), _
                             ByVal decfldSalesShiftPaymentCollected As System.Nullable(Of Decimal))
        Using objPerformanceTracer As New TraceObject()
            Try
                Dim strSQL As String = "INSERT INTO [SalesShiftPayments] (" & _
                                        "[fldSalesShiftID], " & _
                                        "[fldPaymentID], " & _
                                        "[fldSalesShiftPaymentAmount], " & _
                                        "[fldSalesShiftPaymentDiffrence], " & _
                                        "[fldSalesShiftCountedAmount], " & _
                                        "[fldSalesShiftPaymentCollected]) " & _
                                        "VALUES (" & _
                                        "@fldSalesShiftID, " & _
                                        "@fldPaymentID, " & _
                                        "@fldSalesShiftPaymentAmount, " & _
                                        "@fldSalesShiftPaymentDiffrence, " & _
                                        "@fldSalesShiftCountedAmount, " & _
                                        "@fldSalesShiftPaymentCollected)"


                ' Passing the transaction to the constructor sets the command's Transaction.
                ' Execution fails if the transaction was started on a different connection or has
                ' already been committed or rolled back.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldSalesShiftID", System.Data.SqlDbType.BigInt).Value = lngfldSalesShiftID
                    scCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = lngfldPaymentID
                    scCommand.Parameters.Add("@fldSalesShiftPaymentAmount", System.Data.SqlDbType.Money).Value = decfldSalesShiftPaymentAmount
                    scCommand.Parameters.Add("@fldSalesShiftPaymentDiffrence", System.Data.SqlDbType.Money).Value = decfldSalesShiftPaymentDiffrence
                    If Not decfldSalesShiftCountedAmount.HasValue Then
                        scCommand.Parameters.Add("@fldSalesShiftCountedAmount", System.Data.SqlDbType.Money).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSalesShiftCountedAmount", System.Data.SqlDbType.Money).Value = decfldSalesShiftCountedAmount
                    End If
                    If Not decfldSalesShiftPaymentCollected.HasValue Then
                        scCommand.Parameters.Add("@fldSalesShiftPaymentCollected", System.Data.SqlDbType.Money).Value = System.DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSalesShiftPaymentCollected", System.Data.SqlDbType.Money).Value = decfldSalesShiftPaymentCollected
                    End If
                    scCommand.ExecuteNonQuery()
                End Using

            Catch threadEx As Threading.ThreadAbortException
                objPerformanceTracer.Exception(threadEx)
                Throw
            Catch ex As Exception
                objPerformanceTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Insert: Error inserting record to table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based insert inside the caller's transaction. It follows the same value rules as the
    ''' other InsertManualKeys overloads and leaves commit or rollback to the caller.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, _
                                       ByVal stTransaction As SqlTransaction, _
                                       ByVal drRow As clsDrSalesShiftPayments)
        Using objPerformanceTracer As New TraceObject()
            Try
                Dim strSQL As String = "INSERT INTO [SalesShiftPayments] (" & _
                                        "[fldSalesShiftID], " & _
                                        "[fldPaymentID], " & _
                                        "[fldSalesShiftPaymentAmount], " & _
                                        "[fldSalesShiftPaymentDiffrence], " & _
                                        "[fldSalesShiftCountedAmount], " & _
                                        "[fldSalesShiftPaymentCollected]) " & _
                                        "VALUES (" & _
                                        "@fldSalesShiftID, " & _
                                        "@fldPaymentID, " & _
                                        "@fldSalesShiftPaymentAmount, " & _
                                        "@fldSalesShiftPaymentDiffrence, " & _
                                        "@fldSalesShiftCountedAmount, " & _
                                        "@fldSalesShiftPaymentCollected)"


                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldSalesShiftID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldSalesShiftID)
                    scCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldPaymentID)
                    scCommand.Parameters.Add("@fldSalesShiftPaymentAmount", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldSalesShiftPaymentAmount)
                    scCommand.Parameters.Add("@fldSalesShiftPaymentDiffrence", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldSalesShiftPaymentDiffrence)
                    scCommand.Parameters.Add("@fldSalesShiftCountedAmount", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldSalesShiftCountedAmount)
                    scCommand.Parameters.Add("@fldSalesShiftPaymentCollected", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldSalesShiftPaymentCollected)
                    ' The row becomes part of stTransaction and is only kept once the caller
                    ' commits.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch threadEx As Threading.ThreadAbortException
                objPerformanceTracer.Exception(threadEx)
                Throw
            Catch ex As Exception
                objPerformanceTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Insert: Error inserting record to table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Rewrites all four amount columns of the single row identified by the shift and payment ID
    ''' pair; the two IDs only select the row and are never changed. If no row has that pair, the
    ''' statement affects nothing and the method returns normally, because the count from
    ''' ExecuteNonQuery is not checked.
    ''' </summary>
    Friend Shared Sub Update(ByVal lngfldSalesShiftID As Long, _
                             ByVal lngfldPaymentID As Long, _
                             ByVal decfldSalesShiftPaymentAmount As Decimal, _
                             ByVal decfldSalesShiftPaymentDiffrence As Decimal, _
                             ByVal decfldSalesShiftCountedAmount As System.Nullable(Of Decimal), _
                             ByVal decfldSalesShiftPaymentCollected As System.Nullable(Of Decimal))
        Using objPerformanceTracer As New TraceObject()
            Try
                ' The SET list always holds all four non-key columns, so every call overwrites all
                ' of them. For example, passing Nothing for the collected amount clears that
                ' column to NULL even when only the counted amount was meant to change. The
                ' ParamArray overload is the one that changes a subset of columns.
                Dim strSQL As String = "UPDATE [SalesShiftPayments] SET " & _
                                        "[fldSalesShiftPaymentAmount] = @fldSalesShiftPaymentAmount, " & _
                                        "[fldSalesShiftPaymentDiffrence] = @fldSalesShiftPaymentDiffrence, " & _
                                        "[fldSalesShiftCountedAmount] = @fldSalesShiftCountedAmount, " & _
                                        "[fldSalesShiftPaymentCollected] = @fldSalesShiftPaymentCollected " & _
                                        "WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@fldSalesShiftID", System.Data.SqlDbType.BigInt).Value = lngfldSalesShiftID
                        scCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = lngfldPaymentID
                        scCommand.Parameters.Add("@fldSalesShiftPaymentAmount", System.Data.SqlDbType.Money).Value = decfldSalesShiftPaymentAmount
                        scCommand.Parameters.Add("@fldSalesShiftPaymentDiffrence", System.Data.SqlDbType.Money).Value = decfldSalesShiftPaymentDiffrence
                        ' Nullable amounts follow the same rule as in Insert: no value is written
                        ' as DBNull.Value, so the column becomes NULL.
                        If Not decfldSalesShiftCountedAmount.HasValue Then
                            scCommand.Parameters.Add("@fldSalesShiftCountedAmount", System.Data.SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSalesShiftCountedAmount", System.Data.SqlDbType.Money).Value = decfldSalesShiftCountedAmount
                        End If
                        If Not decfldSalesShiftPaymentCollected.HasValue Then
                            scCommand.Parameters.Add("@fldSalesShiftPaymentCollected", System.Data.SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldSalesShiftPaymentCollected", System.Data.SqlDbType.Money).Value = decfldSalesShiftPaymentCollected
                        End If
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch threadEx As Threading.ThreadAbortException
                objPerformanceTracer.Exception(threadEx)
                Throw
            Catch ex As Exception
                objPerformanceTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Update: Error updating record in table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Performs the same full update, but reads both the WHERE keys and the four new values from
    ''' drRow through the column constants. Whatever key values drRow holds at call time select the
    ''' table row that changes.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrSalesShiftPayments)
        Using objPerformanceTracer As New TraceObject()
            Try
                Dim strSQL As String = "UPDATE [SalesShiftPayments] SET " & _
                                        "[fldSalesShiftPaymentAmount] = @fldSalesShiftPaymentAmount, " & _
                                        "[fldSalesShiftPaymentDiffrence] = @fldSalesShiftPaymentDiffrence, " & _
                                        "[fldSalesShiftCountedAmount] = @fldSalesShiftCountedAmount, " & _
                                        "[fldSalesShiftPaymentCollected] = @fldSalesShiftPaymentCollected " & _
                                        "WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Keys and amounts alike are bound exactly as drRow.Item returns them, so
                        ' NULL amounts must already be DBNull.Value. A row with no table match
                        ' changes nothing and raises no error.
                        scCommand.Parameters.Add("@fldSalesShiftID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldSalesShiftID)
                        scCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldPaymentID)
                        scCommand.Parameters.Add("@fldSalesShiftPaymentAmount", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldSalesShiftPaymentAmount)
                        scCommand.Parameters.Add("@fldSalesShiftPaymentDiffrence", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldSalesShiftPaymentDiffrence)
                        scCommand.Parameters.Add("@fldSalesShiftCountedAmount", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldSalesShiftCountedAmount)
                        scCommand.Parameters.Add("@fldSalesShiftPaymentCollected", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldSalesShiftPaymentCollected)
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch threadEx As Threading.ThreadAbortException
                objPerformanceTracer.Exception(threadEx)
                Throw
            Catch ex As Exception
                objPerformanceTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Update: Error updating record in table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates only the columns named by the supplied parameters, on the row with the given shift
    ''' and payment IDs. The caller builds each SqlParameter with its name, type and value, and this
    ''' method derives the SET list from those names.
    ''' </summary>
    Friend Shared Sub Update(ByVal lngfldSalesShiftID As Long,
                             ByVal lngfldPaymentID As Long,
                             ParamArray aspParams() As SqlParameter)
        Using objPerformanceTracer As New TraceObject()
            Dim strSQL As String
            ' Collects one "[column] = @column" fragment per parameter, in the order the
            ' parameters were passed.
            Dim alstrUpdateColumns As New List(Of String)

            Try
                For Each spParam As SqlParameter In aspParams
                    ' A name without the leading @ is rejected before any connection is opened.
                    ' The ApplicationException thrown here is caught by the general Catch below
                    ' and wrapped again, so the caller sees the Update prefix followed by this
                    ' message.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The column name is the parameter name with its leading @ characters trimmed
                    ' and put in brackets, so each parameter name must equal a column of the
                    ' table. For example, "@fldSalesShiftCountedAmount" gives
                    ' "[fldSalesShiftCountedAmount] = @fldSalesShiftCountedAmount".
                    alstrUpdateColumns.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                ' Fragments are joined with ", ". With amount and difference parameters the text
                ' reads "UPDATE [SalesShiftPayments] SET [fldSalesShiftPaymentAmount] =
                ' @fldSalesShiftPaymentAmount, [fldSalesShiftPaymentDiffrence] =
                ' @fldSalesShiftPaymentDiffrence WHERE ...". Called with no parameters, aspParams
                ' is an empty array and the SET list is empty, so the server rejects the statement
                ' and the caller gets the wrapped exception.
                strSQL = "UPDATE [SalesShiftPayments] SET " & _
                            String.Join(", ", alstrUpdateColumns.ToArray()) & " " & _
                         "WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key parameters are added first under fixed names. A parameter in
                        ' aspParams named @fldSalesShiftID or @fldPaymentID would also put that
                        ' key column into the SET list and add a second parameter with the same
                        ' name.
                        scCommand.Parameters.Add("@fldSalesShiftID", System.Data.SqlDbType.BigInt).Value = lngfldSalesShiftID
                        scCommand.Parameters.Add("@fldPaymentID", System.Data.SqlDbType.BigInt).Value = lngfldPaymentID
                        ' AddRange puts the caller's own SqlParameter objects into this command's
                        ' collection. SqlClient refuses a parameter that already belongs to
                        ' another command's collection, so each call needs parameter objects not
                        ' held by another command. A parameter whose Value is Nothing counts as
                        ' not supplied, so NULL must be passed as DBNull.Value.
                        scCommand.Parameters.AddRange(aspParams)
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch threadEx As Threading.ThreadAbortException
                objPerformanceTracer.Exception(threadEx)
                Throw
            Catch ex As Exception
                objPerformanceTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Update: Error updating record in table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
