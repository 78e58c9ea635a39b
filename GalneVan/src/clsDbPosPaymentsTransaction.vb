' Writes single rows into the PosPaymentsTransaction table with a parameterized INSERT that names
' all 13 columns. The three Insert overloads take one typed argument per column and turn missing
' values into NULL. The two InsertManualKeys overloads instead copy values from a row object,
' looked up by the FieldName constants. The overloads differ in who owns the connection: the
' method opens its own from g_strConnectionString, or it uses the caller's open connection,
' optionally enlisted in the caller's transaction. Every failure is logged through a TraceObject
' and rethrown; all errors except thread aborts are wrapped in an ApplicationException.
Partial Public NotInheritable Class clsDbPosPaymentsTransaction


    '    Field Name                          SQL Data Type        VB DB Type           Value Type              

    '[TransactionGuid]                      [uniqueidentifier]   DbType.Guid          System.Guid             
    '[TransactionSaleID]                    [bigint]             DbType.Int64         System.Int64            
    '[TransactionPaymentID]                 [bigint]             DbType.Int64         System.Int64            
    '[TransactionAmount]                    [decimal]            DbType.Decimal       System.Decimal          
    '[TransactionAmount2]                   [decimal]            DbType.Decimal       System.Decimal          
    '[TransactonReceipt]                    [varchar]            DbType.AnsiString    System.String           
    '[TransactionRef]                       [varchar]            DbType.AnsiString    System.String           
    '[TransactionAuthNo]                    [varchar]            DbType.AnsiString    System.String           
    '[TransactionTimestamp]                 [datetime]           DbType.DateTime      System.DateTime         
    '[TransactionReversed]                  [bit]                DbType.Boolean       System.Boolean          
    '[TransactionReversal]                  [bit]                DbType.Boolean       System.Boolean          
    '[TransactionReversalOf]                [uniqueidentifier]   DbType.Guid          System.Guid             
    '[TransactionAmountRounded]             [decimal]            DbType.Decimal       System.Decimal          

    Public Const FieldNameTransactionGuid As String = "TransactionGuid"
    ''' <summary>
    ''' Each Name/Type pair matches one row of the column table above. The insert methods spell out
    ''' their SqlDbType values in each Parameters.Add call rather than reading these Type constants,
    ''' so a column type change has to be made in both places.
    ''' </summary>
    Public Const FieldTypeTransactionGuid As SqlDbType = SqlDbType.UniqueIdentifier

    ''' <summary>
    ''' The Name constants are also the keys InsertManualKeys uses to read values from the row
    ''' object. Each one must equal the column name used in the SQL text, or either the row lookup
    ''' or the insert stops matching.
    ''' </summary>
    Public Const FieldNameTransactionSaleID As String = "TransactionSaleID"
    ''' <summary>
    ''' BigInt is a 64-bit integer, the same width as the Int64 arguments of the typed Insert
    ''' overloads, so any Long value fits without narrowing.
    ''' </summary>
    Public Const FieldTypeTransactionSaleID As SqlDbType = SqlDbType.BigInt

    Public Const FieldNameTransactionPaymentID As String = "TransactionPaymentID"
    Public Const FieldTypeTransactionPaymentID As SqlDbType = SqlDbType.BigInt

    Public Const FieldNameTransactionAmount As String = "TransactionAmount"
    ''' <summary>
    ''' TransactionAmount is the one Decimal column the typed Insert overloads take as a
    ''' non-nullable argument, so it is always written with a value. The other Decimal columns can
    ''' receive NULL.
    ''' </summary>
    Public Const FieldTypeTransactionAmount As SqlDbType = SqlDbType.Decimal

    Public Const FieldNameTransactionAmount2 As String = "TransactionAmount2"
    Public Const FieldTypeTransactionAmount2 As SqlDbType = SqlDbType.Decimal

    Public Const FieldNameTransactonReceipt As String = "TransactonReceipt"
    Public Const FieldTypeTransactonReceipt As SqlDbType = SqlDbType.VarChar

    Public Const FieldNameTransactionRef As String = "TransactionRef"
    Public Const FieldTypeTransactionRef As SqlDbType = SqlDbType.VarChar

    Public Const FieldNameTransactionAuthNo As String = "TransactionAuthNo"
    Public Const FieldTypeTransactionAuthNo As SqlDbType = SqlDbType.VarChar

    Public Const FieldNameTransactionTimestamp As String = "TransactionTimestamp"
    ''' <summary>
    ''' SQL datetime has a narrower range than .NET DateTime and rounds to about a three-hundredth
    ''' of a second. A value such as DateTime.MinValue is rejected when the command is sent, and a
    ''' stored timestamp may differ slightly from the one passed in.
    ''' </summary>
    Public Const FieldTypeTransactionTimestamp As SqlDbType = SqlDbType.DateTime

    Public Const FieldNameTransactionReversed As String = "TransactionReversed"
    ''' <summary>
    ''' Bit columns take Boolean values: True is stored as 1 and False as 0. A Nullable(Of Boolean)
    ''' with no value becomes NULL, so False and missing stay distinct in the table.
    ''' </summary>
    Public Const FieldTypeTransactionReversed As SqlDbType = SqlDbType.Bit

    Public Const FieldNameTransactionReversal As String = "TransactionReversal"
    Public Const FieldTypeTransactionReversal As SqlDbType = SqlDbType.Bit

    ''' <summary>
    ''' TransactionReversalOf holds a Guid like TransactionGuid, but every typed Insert overload
    ''' takes it as nullable, so a row without a value here gets NULL.
    ''' </summary>
    Public Const FieldNameTransactionReversalOf As String = "TransactionReversalOf"
    Public Const FieldTypeTransactionReversalOf As SqlDbType = SqlDbType.UniqueIdentifier

    Public Const FieldNameTransactionAmountRounded As String = "TransactionAmountRounded"
    Public Const FieldTypeTransactionAmountRounded As SqlDbType = SqlDbType.Decimal

#Region " Shared Methods "

    ''' <summary>
    ''' Opens its own connection, sends one INSERT with the typed arguments and closes the
    ''' connection again. TransactionGuid, TransactionSaleID, TransactionPaymentID and
    ''' TransactionAmount are always written as given. Every other argument is checked for a missing
    ''' value first. The caller supplies the Guid; nothing here generates one.
    ''' </summary>
    Friend Shared Sub Insert(guidTransactionGuid As System.Guid, lngTransactionSaleID As System.Int64, lngTransactionPaymentID As System.Int64, decTransactionAmount As System.Decimal, decTransactionAmount2 As System.Nullable(Of System.Decimal), strTransactonReceipt As System.String, strTransactionRef As System.String, strTransactionAuthNo As System.String, dtTransactionTimestamp As System.Nullable(Of System.DateTime), blnTransactionReversed As System.Nullable(Of System.Boolean), blnTransactionReversal As System.Nullable(Of System.Boolean), guidTransactionReversalOf As System.Nullable(Of System.Guid), decTransactionAmountRounded As System.Nullable(Of System.Decimal))

        ' The TraceObject's Using block surrounds the whole Try, so it is disposed on both the
        ' normal path and after either catch rethrows.
        Using objTrace As New modPerformance.TraceObject()
            Try

                ' The same SQL text appears in all five methods, with the column list and VALUES
                ' list in the same order. Adding or renaming a column means editing every copy and
                ' adding the matching parameter in each method.
                Dim strSQL As String = "INSERT INTO [PosPaymentsTransaction] ([TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded]) VALUES (@TransactionGuid, @TransactionSaleID, @TransactionPaymentID, @TransactionAmount, @TransactionAmount2, @TransactonReceipt, @TransactionRef, @TransactionAuthNo, @TransactionTimestamp, @TransactionReversed, @TransactionReversal, @TransactionReversalOf, @TransactionAmountRounded)"

                ' A new connection is built from g_strConnectionString on each call. With no
                ' explicit transaction, SQL Server commits the single INSERT as soon as
                ' ExecuteNonQuery returns, independently of any other call.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        ' The command may run for 60 seconds. After that SqlClient throws, and the
                        ' general catch below wraps the timeout like any other failure.
                        scCommand.CommandTimeout = 60

                        ' SqlClient binds parameters by name, so the order of the Add calls does
                        ' not matter. Each @name in the SQL text still needs exactly one matching
                        ' parameter, or the command fails.
                        scCommand.Parameters.Add("@TransactionGuid", SqlDbType.UniqueIdentifier).Value = guidTransactionGuid

                        scCommand.Parameters.Add("@TransactionSaleID", SqlDbType.BigInt).Value = lngTransactionSaleID

                        scCommand.Parameters.Add("@TransactionPaymentID", SqlDbType.BigInt).Value = lngTransactionPaymentID

                        scCommand.Parameters.Add("@TransactionAmount", SqlDbType.Decimal).Value = decTransactionAmount

                        ' Example: a decTransactionAmount2 of Nothing has HasValue False, so the
                        ' parameter gets DBNull.Value and the column is stored as NULL. A value of
                        ' 12.50 is boxed to its underlying Decimal and stored as 12.50. The same
                        ' two-way split is used for every nullable argument below.
                        If Not decTransactionAmount2.HasValue Then
                            scCommand.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal).Value = decTransactionAmount2
                        End If

                        ' Only a Nothing string becomes NULL. An empty string is not Nothing, so
                        ' it is sent and stored as an empty varchar rather than NULL.
                        If strTransactonReceipt Is Nothing Then
                            scCommand.Parameters.Add("@TransactonReceipt", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@TransactonReceipt", SqlDbType.VarChar).Value = strTransactonReceipt
                        End If

                        If strTransactionRef Is Nothing Then
                            scCommand.Parameters.Add("@TransactionRef", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@TransactionRef", SqlDbType.VarChar).Value = strTransactionRef
                        End If

                        If strTransactionAuthNo Is Nothing Then
                            scCommand.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar).Value = strTransactionAuthNo
                        End If

                        ' The timestamp is taken from the caller as given; this method does not
                        ' fill it in. A Nothing argument leaves the column NULL.
                        If Not dtTransactionTimestamp.HasValue Then
                            scCommand.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime).Value = dtTransactionTimestamp
                        End If

                        ' Example: blnTransactionReversed = False has a value, so 0 is written.
                        ' Only Nothing writes NULL, so callers must pass Nothing, not False, when
                        ' the state is unknown.
                        If Not blnTransactionReversed.HasValue Then
                            scCommand.Parameters.Add("@TransactionReversed", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@TransactionReversed", SqlDbType.Bit).Value = blnTransactionReversed
                        End If

                        If Not blnTransactionReversal.HasValue Then
                            scCommand.Parameters.Add("@TransactionReversal", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@TransactionReversal", SqlDbType.Bit).Value = blnTransactionReversal
                        End If

                        If Not guidTransactionReversalOf.HasValue Then
                            scCommand.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier).Value = guidTransactionReversalOf
                        End If

                        If Not decTransactionAmountRounded.HasValue Then
                            scCommand.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal).Value = decTransactionAmountRounded
                        End If

                        ' The affected-row count returned by ExecuteNonQuery is not read; success
                        ' is judged only by the absence of an exception.
                        scCommand.ExecuteNonQuery()
                    End Using

                    ' The connection is closed here on the normal path. If an exception is thrown
                    ' first, the Using block still disposes it before the catch runs.
                    scConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                ' A thread abort is logged and rethrown with Throw, which keeps its original type
                ' and stack. This catch must stay before the general Exception catch, or aborts
                ' would be wrapped like ordinary errors.
                objTrace.Exception(exThreadAbort)


                Throw
            Catch exAny As Exception

                ' Any other failure, including SqlException from constraints, conversions or
                ' timeouts, is logged before being wrapped.
                objTrace.Exception(exAny)


                ' The original exception becomes the InnerException, so callers can still reach
                ' the SqlException and its error number. The message prefix is the same text in
                ' all five methods.
                Throw New ApplicationException("clsDbPosPaymentsTransaction.Insert: Error inserting record to table ""PosPaymentsTransaction"": " & exAny.Message, exAny)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Works like the first Insert, but takes every column value from drRow by the FieldName
    ''' constants. There is no Nothing-to-DBNull mapping here, so whatever the row's indexer returns
    ''' for each column goes straight into the parameter.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(drRow As clsDrPosPaymentsTransaction)

        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim strSQL As String = "INSERT INTO [PosPaymentsTransaction] ([TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded]) VALUES (@TransactionGuid, @TransactionSaleID, @TransactionPaymentID, @TransactionAmount, @TransactionAmount2, @TransactonReceipt, @TransactionRef, @TransactionAuthNo, @TransactionTimestamp, @TransactionReversed, @TransactionReversal, @TransactionReversalOf, @TransactionAmountRounded)"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' The row value is assigned as an Object. If it cannot be converted to the
                        ' declared SqlDbType, the failure appears when ExecuteNonQuery sends the
                        ' command and is wrapped by the catch below.
                        scCommand.Parameters.Add("@TransactionGuid", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameTransactionGuid)

                        scCommand.Parameters.Add("@TransactionSaleID", SqlDbType.BigInt).Value = drRow(FieldNameTransactionSaleID)

                        scCommand.Parameters.Add("@TransactionPaymentID", SqlDbType.BigInt).Value = drRow(FieldNameTransactionPaymentID)

                        scCommand.Parameters.Add("@TransactionAmount", SqlDbType.Decimal).Value = drRow(FieldNameTransactionAmount)

                        ' Unlike the typed overloads, which test HasValue, this method leaves a
                        ' missing TransactionAmount2 to the row: the row itself must already hold
                        ' the value to be stored as NULL.
                        scCommand.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal).Value = drRow(FieldNameTransactionAmount2)

                        ' The row key and the parameter name both use the TransactonReceipt
                        ' spelling, so both depend on the single constant and SQL text staying
                        ' consistent.
                        scCommand.Parameters.Add("@TransactonReceipt", SqlDbType.VarChar).Value = drRow(FieldNameTransactonReceipt)

                        scCommand.Parameters.Add("@TransactionRef", SqlDbType.VarChar).Value = drRow(FieldNameTransactionRef)

                        scCommand.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar).Value = drRow(FieldNameTransactionAuthNo)

                        scCommand.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime).Value = drRow(FieldNameTransactionTimestamp)

                        scCommand.Parameters.Add("@TransactionReversed", SqlDbType.Bit).Value = drRow(FieldNameTransactionReversed)

                        scCommand.Parameters.Add("@TransactionReversal", SqlDbType.Bit).Value = drRow(FieldNameTransactionReversal)

                        scCommand.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameTransactionReversalOf)

                        scCommand.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal).Value = drRow(FieldNameTransactionAmountRounded)

                        ' One row is inserted and committed immediately under SQL Server's
                        ' autocommit, as in the first Insert.
                        scCommand.ExecuteNonQuery()
                    End Using

                    ' The close happens only on success; an exception leaves the Using block to
                    ' dispose the connection.
                    scConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                objTrace.Exception(exThreadAbort)


                Throw
            Catch exAny As Exception

                objTrace.Exception(exAny)


                ' The message names Insert even though this method is InsertManualKeys; the stack
                ' trace and the InnerException identify where the failure came from.
                Throw New ApplicationException("clsDbPosPaymentsTransaction.Insert: Error inserting record to table ""PosPaymentsTransaction"": " & exAny.Message, exAny)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Uses the caller's connection, which must already be open because this overload never calls
    ''' Open. The connection is left open afterwards for the caller to reuse or close. Argument
    ''' handling matches the first Insert.
    ''' </summary>
    Friend Shared Sub Insert(scConnection As SqlClient.SqlConnection, guidTransactionGuid As System.Guid, lngTransactionSaleID As System.Int64, lngTransactionPaymentID As System.Int64, decTransactionAmount As System.Decimal, decTransactionAmount2 As System.Nullable(Of System.Decimal), strTransactonReceipt As System.String, strTransactionRef As System.String, strTransactionAuthNo As System.String, dtTransactionTimestamp As System.Nullable(Of System.DateTime), blnTransactionReversed As System.Nullable(Of System.Boolean), blnTransactionReversal As System.Nullable(Of System.Boolean), guidTransactionReversalOf As System.Nullable(Of System.Guid), decTransactionAmountRounded As System.Nullable(Of System.Decimal))

        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim strSQL As String = "INSERT INTO [PosPaymentsTransaction] ([TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded]) VALUES (@TransactionGuid, @TransactionSaleID, @TransactionPaymentID, @TransactionAmount, @TransactionAmount2, @TransactonReceipt, @TransactionRef, @TransactionAuthNo, @TransactionTimestamp, @TransactionReversed, @TransactionReversal, @TransactionReversalOf, @TransactionAmountRounded)"

                ' The command is built without a transaction. If the caller has a pending local
                ' transaction on this connection, SqlClient rejects ExecuteNonQuery with an
                ' InvalidOperationException, so such callers must use the overload that takes an
                ' SqlTransaction.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@TransactionGuid", SqlDbType.UniqueIdentifier).Value = guidTransactionGuid

                    scCommand.Parameters.Add("@TransactionSaleID", SqlDbType.BigInt).Value = lngTransactionSaleID

                    scCommand.Parameters.Add("@TransactionPaymentID", SqlDbType.BigInt).Value = lngTransactionPaymentID

                    scCommand.Parameters.Add("@TransactionAmount", SqlDbType.Decimal).Value = decTransactionAmount

                    ' The null handling here is the same as in the first Insert: missing nullable
                    ' values and Nothing strings become DBNull.Value, and values that are present
                    ' are boxed to their underlying type.
                    If Not decTransactionAmount2.HasValue Then
                        scCommand.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal).Value = decTransactionAmount2
                    End If

                    If strTransactonReceipt Is Nothing Then
                        scCommand.Parameters.Add("@TransactonReceipt", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TransactonReceipt", SqlDbType.VarChar).Value = strTransactonReceipt
                    End If

                    If strTransactionRef Is Nothing Then
                        scCommand.Parameters.Add("@TransactionRef", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TransactionRef", SqlDbType.VarChar).Value = strTransactionRef
                    End If

                    If strTransactionAuthNo Is Nothing Then
                        scCommand.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar).Value = strTransactionAuthNo
                    End If

                    If Not dtTransactionTimestamp.HasValue Then
                        scCommand.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime).Value = dtTransactionTimestamp
                    End If

                    If Not blnTransactionReversed.HasValue Then
                        scCommand.Parameters.Add("@TransactionReversed", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TransactionReversed", SqlDbType.Bit).Value = blnTransactionReversed
                    End If

                    If Not blnTransactionReversal.HasValue Then
                        scCommand.Parameters.Add("@TransactionReversal", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TransactionReversal", SqlDbType.Bit).Value = blnTransactionReversal
                    End If

                    If Not guidTransactionReversalOf.HasValue Then
                        scCommand.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier).Value = guidTransactionReversalOf
                    End If

                    If Not decTransactionAmountRounded.HasValue Then
                        scCommand.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal).Value = decTransactionAmountRounded
                    End If

                    ' Only the command is disposed at the end of its Using block; the connection
                    ' stays as the caller left it, open.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                objTrace.Exception(exThreadAbort)


                ' A thread abort passes through unchanged after logging, the same as in the other
                ' methods.
                Throw
            Catch exAny As Exception

                objTrace.Exception(exAny)


                ' The same wrapped message as the other overloads; the original exception is kept
                ' as InnerException.
                Throw New ApplicationException("clsDbPosPaymentsTransaction.Insert: Error inserting record to table ""PosPaymentsTransaction"": " & exAny.Message, exAny)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Combines the row-based value copying of the first InsertManualKeys with the caller-owned
    ''' connection of the second Insert. The connection must be open on entry, is not closed here,
    ''' and must not have a pending local transaction.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(scConnection As SqlClient.SqlConnection, drRow As clsDrPosPaymentsTransaction)

        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim strSQL As String = "INSERT INTO [PosPaymentsTransaction] ([TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded]) VALUES (@TransactionGuid, @TransactionSaleID, @TransactionPaymentID, @TransactionAmount, @TransactionAmount2, @TransactonReceipt, @TransactionRef, @TransactionAuthNo, @TransactionTimestamp, @TransactionReversed, @TransactionReversal, @TransactionReversalOf, @TransactionAmountRounded)"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Each value is copied from drRow under its FieldName key without checking for
                    ' Nothing, so the row has to supply every column, including the four that the
                    ' typed overloads always require.
                    scCommand.Parameters.Add("@TransactionGuid", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameTransactionGuid)

                    scCommand.Parameters.Add("@TransactionSaleID", SqlDbType.BigInt).Value = drRow(FieldNameTransactionSaleID)

                    scCommand.Parameters.Add("@TransactionPaymentID", SqlDbType.BigInt).Value = drRow(FieldNameTransactionPaymentID)

                    scCommand.Parameters.Add("@TransactionAmount", SqlDbType.Decimal).Value = drRow(FieldNameTransactionAmount)

                    scCommand.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal).Value = drRow(FieldNameTransactionAmount2)

                    scCommand.Parameters.Add("@TransactonReceipt", SqlDbType.VarChar).Value = drRow(FieldNameTransactonReceipt)

                    scCommand.Parameters.Add("@TransactionRef", SqlDbType.VarChar).Value = drRow(FieldNameTransactionRef)

                    scCommand.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar).Value = drRow(FieldNameTransactionAuthNo)

                    scCommand.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime).Value = drRow(FieldNameTransactionTimestamp)

                    scCommand.Parameters.Add("@TransactionReversed", SqlDbType.Bit).Value = drRow(FieldNameTransactionReversed)

                    scCommand.Parameters.Add("@TransactionReversal", SqlDbType.Bit).Value = drRow(FieldNameTransactionReversal)

                    scCommand.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameTransactionReversalOf)

                    scCommand.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal).Value = drRow(FieldNameTransactionAmountRounded)

                    ' No transaction is attached, so the row is committed on its own as soon as
                    ' this call returns.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                objTrace.Exception(exThreadAbort)


                Throw
            Catch exAny As Exception

                objTrace.Exception(exAny)


                ' Failures are logged and wrapped exactly as in the other four methods.
                Throw New ApplicationException("clsDbPosPaymentsTransaction.Insert: Error inserting record to table ""PosPaymentsTransaction"": " & exAny.Message, exAny)
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Runs the INSERT inside the caller's transaction on the caller's open connection.
    ''' stTransaction must belong to scConnection. This method neither commits nor rolls back, so
    ''' the row becomes permanent only when the caller commits, and it disappears if the caller
    ''' rolls back.
    ''' </summary>
    Friend Shared Sub Insert(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, guidTransactionGuid As System.Guid, lngTransactionSaleID As System.Int64, lngTransactionPaymentID As System.Int64, decTransactionAmount As System.Decimal, decTransactionAmount2 As System.Nullable(Of System.Decimal), strTransactonReceipt As System.String, strTransactionRef As System.String, strTransactionAuthNo As System.String, dtTransactionTimestamp As System.Nullable(Of System.DateTime), blnTransactionReversed As System.Nullable(Of System.Boolean), blnTransactionReversal As System.Nullable(Of System.Boolean), guidTransactionReversalOf As System.Nullable(Of System.Guid), decTransactionAmountRounded As System.Nullable(Of System.Decimal))

        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim strSQL As String = "INSERT INTO [PosPaymentsTransaction] ([TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded]) VALUES (@TransactionGuid, @TransactionSaleID, @TransactionPaymentID, @TransactionAmount, @TransactionAmount2, @TransactonReceipt, @TransactionRef, @TransactionAuthNo, @TransactionTimestamp, @TransactionReversed, @TransactionReversal, @TransactionReversalOf, @TransactionAmountRounded)"

                ' Passing stTransaction to the command enlists the INSERT in that transaction.
                ' This is what lets it run on a connection that has a pending local transaction.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.Add("@TransactionGuid", SqlDbType.UniqueIdentifier).Value = guidTransactionGuid

                    scCommand.Parameters.Add("@TransactionSaleID", SqlDbType.BigInt).Value = lngTransactionSaleID

                    scCommand.Parameters.Add("@TransactionPaymentID", SqlDbType.BigInt).Value = lngTransactionPaymentID

                    scCommand.Parameters.Add("@TransactionAmount", SqlDbType.Decimal).Value = decTransactionAmount

                    ' Null handling matches the other typed overloads: Nothing or a value-less
                    ' Nullable becomes NULL, anything else is stored as given.
                    If Not decTransactionAmount2.HasValue Then
                        scCommand.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TransactionAmount2", SqlDbType.Decimal).Value = decTransactionAmount2
                    End If

                    If strTransactonReceipt Is Nothing Then
                        scCommand.Parameters.Add("@TransactonReceipt", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TransactonReceipt", SqlDbType.VarChar).Value = strTransactonReceipt
                    End If

                    If strTransactionRef Is Nothing Then
                        scCommand.Parameters.Add("@TransactionRef", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TransactionRef", SqlDbType.VarChar).Value = strTransactionRef
                    End If

                    If strTransactionAuthNo Is Nothing Then
                        scCommand.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TransactionAuthNo", SqlDbType.VarChar).Value = strTransactionAuthNo
                    End If

                    If Not dtTransactionTimestamp.HasValue Then
                        scCommand.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TransactionTimestamp", SqlDbType.DateTime).Value = dtTransactionTimestamp
                    End If

                    If Not blnTransactionReversed.HasValue Then
                        scCommand.Parameters.Add("@TransactionReversed", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TransactionReversed", SqlDbType.Bit).Value = blnTransactionReversed
                    End If

                    If Not blnTransactionReversal.HasValue Then
                        scCommand.Parameters.Add("@TransactionReversal", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TransactionReversal", SqlDbType.Bit).Value = blnTransactionReversal
                    End If

                    If Not guidTransactionReversalOf.HasValue Then
                        scCommand.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TransactionReversalOf", SqlDbType.UniqueIdentifier).Value = guidTransactionReversalOf
                    End If

                    If Not decTransactionAmountRounded.HasValue Then
                        scCommand.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@TransactionAmountRounded", SqlDbType.Decimal).Value = decTransactionAmountRounded
                    End If

                    ' Until the caller commits, other sessions may be blocked by, or unable to
                    ' see, this row, depending on their isolation level.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                objTrace.Exception(exThreadAbort)


                ' After a thread abort, the transaction is left open for the caller to roll back;
                ' nothing here touches it.
                Throw
            Catch exAny As Exception

                objTrace.Exception(exAny)


                ' After a wrapped failure, the transaction is still the caller's to roll back or
                ' continue. The original error remains available as InnerException.
                Throw New ApplicationException("clsDbPosPaymentsTransaction.Insert: Error inserting record to table ""PosPaymentsTransaction"": " & exAny.Message, exAny)
            End Try

        End Using
    End Sub
#End Region

End Class
