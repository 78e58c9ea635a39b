' Writes rows into the PosTillCounts table through twelve shared insert routines that differ in
' how the connection is obtained and how TillCountID is handled. The first four open and close
' their own connection from g_strConnectionString, the next four use an open connection the caller
' supplies, and the last four also enlist each command in the caller's SqlTransaction. Auto-key
' forms let the database generate TillCountID and read it back with SELECT @@Identity on the same
' connection, while manual-key forms write a TillCountID the caller chooses. Every routine logs
' failures to a TraceObject and rethrows them.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosTillCounts

    ''' <summary>
    ''' Column names paired with the SQL types the inserts bind. The FieldName constants are the
    ''' keys used to read and write a clsDrPosTillCounts row, so renaming one changes which row
    ''' field the row-based inserts use. The parameter types below are written out literally rather
    ''' than taken from the FieldType constants, so a type change has to be made in both places.
    ''' </summary>
    Public Const FieldNameTillCountID As String = "TillCountID"
    Public Const FieldTypeTillCountID As SqlDbType = SqlDbType.Int
    Public Const FieldNamefldSalesShiftID As String = "fldSalesShiftID"
    Public Const FieldTypefldSalesShiftID As SqlDbType = SqlDbType.BigInt
    Public Const FieldNameDenominationID As String = "DenominationID"
    Public Const FieldTypeDenominationID As SqlDbType = SqlDbType.Int
    Public Const FieldNameCount As String = "Count"
    Public Const FieldTypeCount As SqlDbType = SqlDbType.Int
    Public Const FieldNameValue As String = "Value"
    Public Const FieldTypeValue As SqlDbType = SqlDbType.Decimal
    Public Const FieldNameTotalValue As String = "TotalValue"
    Public Const FieldTypeTotalValue As SqlDbType = SqlDbType.Decimal

    Friend Shared Function Insert(ByVal lngfldSalesShiftID As Long, ByVal intDenominationID As Integer, ByVal intCount As Integer, ByVal decValue As Decimal, ByVal decTotalValue As Decimal) As Integer
        Using objTrace As New TraceObject
            Try
                Dim sSQL As String
                sSQL = "INSERT INTO [PosTillCounts] ([fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]) VALUES (@fldSalesShiftID, @DenominationID, @Count, @Value, @TotalValue)"

                Using conn As New SqlConnection(g_strConnectionString)
                    conn.Open()
                    Using cmd As New SqlCommand(sSQL, conn)
                        ' Sixty seconds per command, double the SqlClient default of thirty; the
                        ' same limit is set on every command in this class.
                        cmd.CommandTimeout = 60
                        ' Parameters are typed explicitly so the values are sent as BigInt, Int
                        ' and Decimal. Nothing here checks that TotalValue equals Count times
                        ' Value, so a call with Count 3, Value 2 and TotalValue 5 is stored
                        ' exactly as given.
                        cmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                        cmd.Parameters.Add("@DenominationID", SqlDbType.Int).Value = intDenominationID
                        cmd.Parameters.Add("@Count", SqlDbType.Int).Value = intCount
                        cmd.Parameters.Add("@Value", SqlDbType.Decimal).Value = decValue
                        cmd.Parameters.Add("@TotalValue", SqlDbType.Decimal).Value = decTotalValue
                        cmd.ExecuteNonQuery()
                    End Using

                    Using cmd As New SqlCommand("SELECT @@Identity", conn)
                        cmd.CommandTimeout = 60
                        ' @@Identity comes back as a numeric value and CInt narrows it to Integer.
                        ' If no identity was produced, the scalar is DBNull and CInt throws, which
                        ' reaches the caller as the wrapped ApplicationException below.
                        Insert = CInt(cmd.ExecuteScalar)
                    End Using
                    conn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown unchanged so they are not wrapped in the
                ' ApplicationException of the general handler below.
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                ' Any other failure, from opening the connection through reading the key, is
                ' logged and rethrown as an ApplicationException. Its message names the method and
                ' table, and it keeps the original exception as InnerException.
                Throw New System.ApplicationException("clsDbPosTillCounts.Insert: Error inserting record to table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same insert with the caller supplying TillCountID, so no key is read back. Any rejection by
    ''' the database, such as a duplicate key, surfaces as the wrapped ApplicationException.
    ''' </summary>
    Friend Shared Sub Insert(ByVal intTillCountID As Integer, ByVal lngfldSalesShiftID As Long, ByVal intDenominationID As Integer, ByVal intCount As Integer, ByVal decValue As Decimal, ByVal decTotalValue As Decimal)
        Using objTrace As New TraceObject
            Try
                Dim sSQL As String
                ' This column list includes TillCountID, unlike the auto-key statements, so the
                ' six parameters below must stay in step with six columns.
                sSQL = "INSERT INTO [PosTillCounts] ([TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]) VALUES (@TillCountID, @fldSalesShiftID, @DenominationID, @Count, @Value, @TotalValue)"

                Using conn As New SqlConnection(g_strConnectionString)
                    conn.Open()
                    Using cmd As New SqlCommand(sSQL, conn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.Add("@TillCountID", SqlDbType.Int).Value = intTillCountID
                        cmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                        cmd.Parameters.Add("@DenominationID", SqlDbType.Int).Value = intDenominationID
                        cmd.Parameters.Add("@Count", SqlDbType.Int).Value = intCount
                        cmd.Parameters.Add("@Value", SqlDbType.Decimal).Value = decValue
                        cmd.Parameters.Add("@TotalValue", SqlDbType.Decimal).Value = decTotalValue
                        cmd.ExecuteNonQuery()
                    End Using
                    conn.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosTillCounts.Insert: Error inserting record to table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based form of the auto-key insert. It reads the five non-key values from drRow by the
    ''' FieldName constants and writes the generated key back into the row's TillCountID field, so
    ''' the caller's row object is changed on success. If the insert or the identity query fails,
    ''' the row's key is left as it was.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDrPosTillCounts)
        Using objTrace As New TraceObject
            Try
                Dim sSQL As String
                sSQL = "INSERT INTO [PosTillCounts] ([fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]) VALUES (@fldSalesShiftID, @DenominationID, @Count, @Value, @TotalValue)"

                Using conn As New SqlConnection(g_strConnectionString)
                    conn.Open()
                    Using cmd As New SqlCommand(sSQL, conn)
                        cmd.CommandTimeout = 60
                        ' Values are taken from the row as objects and bound to typed parameters,
                        ' so each row value must convert to the parameter's SqlDbType when the
                        ' command executes.
                        cmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
                        cmd.Parameters.Add("@DenominationID", SqlDbType.Int).Value = drRow(FieldNameDenominationID)
                        cmd.Parameters.Add("@Count", SqlDbType.Int).Value = drRow(FieldNameCount)
                        cmd.Parameters.Add("@Value", SqlDbType.Decimal).Value = drRow(FieldNameValue)
                        cmd.Parameters.Add("@TotalValue", SqlDbType.Decimal).Value = drRow(FieldNameTotalValue)
                        cmd.ExecuteNonQuery()
                    End Using

                    Using cmd As New SqlCommand("SELECT @@Identity", conn)
                        cmd.CommandTimeout = 60
                        ' Stores the scalar as returned, without the CInt conversion the
                        ' Integer-returning overloads apply, so the row field receives whatever
                        ' type the identity query yields.
                        drRow(FieldNameTillCountID) = cmd.ExecuteScalar
                    End Using
                    conn.Close()
                End Using

                Exit Sub

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosTillCounts.InsertAutoKeys: Error inserting record to table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based form of the manual-key insert. TillCountID is read from drRow along with the other
    ''' five fields, so it must be set on the row before the call, and nothing is written back to
    ''' the row.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPosTillCounts)
        Using objTrace As New TraceObject
            Try
                Dim sSQL As String
                sSQL = "INSERT INTO [PosTillCounts] ([TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]) VALUES (@TillCountID, @fldSalesShiftID, @DenominationID, @Count, @Value, @TotalValue)"

                Using conn As New SqlConnection(g_strConnectionString)
                    conn.Open()
                    Using cmd As New SqlCommand(sSQL, conn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.Add("@TillCountID", SqlDbType.Int).Value = drRow(FieldNameTillCountID)
                        cmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
                        cmd.Parameters.Add("@DenominationID", SqlDbType.Int).Value = drRow(FieldNameDenominationID)
                        cmd.Parameters.Add("@Count", SqlDbType.Int).Value = drRow(FieldNameCount)
                        cmd.Parameters.Add("@Value", SqlDbType.Decimal).Value = drRow(FieldNameValue)
                        cmd.Parameters.Add("@TotalValue", SqlDbType.Decimal).Value = drRow(FieldNameTotalValue)
                        cmd.ExecuteNonQuery()
                    End Using
                    conn.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosTillCounts.Insert: Error inserting record to table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Auto-key insert on a connection the caller owns. The connection must already be open, since
    ''' nothing here opens or closes it, and it stays open after return so the caller can run
    ''' further commands on it.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal lngfldSalesShiftID As Long, ByVal intDenominationID As Integer, ByVal intCount As Integer, ByVal decValue As Decimal, ByVal decTotalValue As Decimal) As Integer
        Using objTrace As New TraceObject
            Try
                Dim sSQL As String
                sSQL = "INSERT INTO [PosTillCounts] ([fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]) VALUES (@fldSalesShiftID, @DenominationID, @Count, @Value, @TotalValue)"

                ' The command is not given a transaction. If the caller has begun one on this
                ' connection, the transaction overloads further down are the ones that enlist
                ' their commands in it.
                Using cmd As New SqlCommand(sSQL, scConnection)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                    cmd.Parameters.Add("@DenominationID", SqlDbType.Int).Value = intDenominationID
                    cmd.Parameters.Add("@Count", SqlDbType.Int).Value = intCount
                    cmd.Parameters.Add("@Value", SqlDbType.Decimal).Value = decValue
                    cmd.Parameters.Add("@TotalValue", SqlDbType.Decimal).Value = decTotalValue
                    cmd.ExecuteNonQuery()
                End Using

                ' The identity query must run on the same connection as the insert, and before any
                ' other identity-generating insert on it, for the returned key to belong to this
                ' row.
                Using cmd As New SqlCommand("SELECT @@Identity", scConnection)
                    cmd.CommandTimeout = 60
                    Insert = CInt(cmd.ExecuteScalar)
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosTillCounts.Insert: Error inserting record to table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Manual-key insert on the caller's open connection. The connection is neither opened nor
    ''' closed here, and no key is read back.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal intTillCountID As Integer, ByVal lngfldSalesShiftID As Long, ByVal intDenominationID As Integer, ByVal intCount As Integer, ByVal decValue As Decimal, ByVal decTotalValue As Decimal)
        Using objTrace As New TraceObject
            Try
                Dim sSQL As String
                sSQL = "INSERT INTO [PosTillCounts] ([TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]) VALUES (@TillCountID, @fldSalesShiftID, @DenominationID, @Count, @Value, @TotalValue)"

                Using cmd As New SqlCommand(sSQL, scConnection)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.Add("@TillCountID", SqlDbType.Int).Value = intTillCountID
                    cmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                    cmd.Parameters.Add("@DenominationID", SqlDbType.Int).Value = intDenominationID
                    cmd.Parameters.Add("@Count", SqlDbType.Int).Value = intCount
                    cmd.Parameters.Add("@Value", SqlDbType.Decimal).Value = decValue
                    cmd.Parameters.Add("@TotalValue", SqlDbType.Decimal).Value = decTotalValue
                    cmd.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosTillCounts.Insert: Error inserting record to table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based auto-key insert on the caller's open connection. drRow's TillCountID field is
    ''' updated from the identity query only after the insert succeeds.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosTillCounts)
        Using objTrace As New TraceObject
            Try
                Dim sSQL As String
                sSQL = "INSERT INTO [PosTillCounts] ([fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]) VALUES (@fldSalesShiftID, @DenominationID, @Count, @Value, @TotalValue)"

                Using cmd As New SqlCommand(sSQL, scConnection)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
                    cmd.Parameters.Add("@DenominationID", SqlDbType.Int).Value = drRow(FieldNameDenominationID)
                    cmd.Parameters.Add("@Count", SqlDbType.Int).Value = drRow(FieldNameCount)
                    cmd.Parameters.Add("@Value", SqlDbType.Decimal).Value = drRow(FieldNameValue)
                    cmd.Parameters.Add("@TotalValue", SqlDbType.Decimal).Value = drRow(FieldNameTotalValue)
                    cmd.ExecuteNonQuery()
                End Using

                Using cmd As New SqlCommand("SELECT @@Identity", scConnection)
                    cmd.CommandTimeout = 60
                    ' As in the connection-owning row form, the raw scalar is stored without
                    ' narrowing to Integer.
                    drRow(FieldNameTillCountID) = cmd.ExecuteScalar
                End Using

                Exit Sub

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosTillCounts.InsertAutoKeys: Error inserting record to table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based manual-key insert on the caller's open connection. TillCountID must already be set
    ''' in drRow, and the row is not modified.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosTillCounts)
        Using objTrace As New TraceObject
            Try
                Dim sSQL As String
                sSQL = "INSERT INTO [PosTillCounts] ([TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]) VALUES (@TillCountID, @fldSalesShiftID, @DenominationID, @Count, @Value, @TotalValue)"

                Using cmd As New SqlCommand(sSQL, scConnection)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.Add("@TillCountID", SqlDbType.Int).Value = drRow(FieldNameTillCountID)
                    cmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
                    cmd.Parameters.Add("@DenominationID", SqlDbType.Int).Value = drRow(FieldNameDenominationID)
                    cmd.Parameters.Add("@Count", SqlDbType.Int).Value = drRow(FieldNameCount)
                    cmd.Parameters.Add("@Value", SqlDbType.Decimal).Value = drRow(FieldNameValue)
                    cmd.Parameters.Add("@TotalValue", SqlDbType.Decimal).Value = drRow(FieldNameTotalValue)
                    cmd.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosTillCounts.Insert: Error inserting record to table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Auto-key insert inside the caller's transaction. The connection must be the one the
    ''' transaction belongs to, and committing or rolling back stays with the caller, so a later
    ''' rollback removes this row even though its key has already been returned.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSalesShiftID As Long, ByVal intDenominationID As Integer, ByVal intCount As Integer, ByVal decValue As Decimal, ByVal decTotalValue As Decimal) As Integer
        Using objTrace As New TraceObject
            Try
                Dim sSQL As String
                sSQL = "INSERT INTO [PosTillCounts] ([fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]) VALUES (@fldSalesShiftID, @DenominationID, @Count, @Value, @TotalValue)"

                ' Passing stTransaction is required because SqlClient refuses to execute a command
                ' on a connection with a pending transaction unless the command is enlisted in it.
                Using cmd As New SqlCommand(sSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                    cmd.Parameters.Add("@DenominationID", SqlDbType.Int).Value = intDenominationID
                    cmd.Parameters.Add("@Count", SqlDbType.Int).Value = intCount
                    cmd.Parameters.Add("@Value", SqlDbType.Decimal).Value = decValue
                    cmd.Parameters.Add("@TotalValue", SqlDbType.Decimal).Value = decTotalValue
                    cmd.ExecuteNonQuery()
                End Using

                ' The identity query is enlisted in the same transaction for the same reason;
                ' without it, reading the key would throw instead of returning a value.
                Using cmd As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    ' Neither success nor an exception commits or rolls back here; the transaction
                    ' is left for the caller to finish.
                    Insert = CInt(cmd.ExecuteScalar)
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosTillCounts.Insert: Error inserting record to table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Manual-key insert inside the caller's transaction. Both the connection and the transaction
    ''' come from the caller, and nothing is committed here.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intTillCountID As Integer, ByVal lngfldSalesShiftID As Long, ByVal intDenominationID As Integer, ByVal intCount As Integer, ByVal decValue As Decimal, ByVal decTotalValue As Decimal)
        Using objTrace As New TraceObject
            Try
                Dim sSQL As String
                sSQL = "INSERT INTO [PosTillCounts] ([TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]) VALUES (@TillCountID, @fldSalesShiftID, @DenominationID, @Count, @Value, @TotalValue)"

                Using cmd As New SqlCommand(sSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.Add("@TillCountID", SqlDbType.Int).Value = intTillCountID
                    cmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                    cmd.Parameters.Add("@DenominationID", SqlDbType.Int).Value = intDenominationID
                    cmd.Parameters.Add("@Count", SqlDbType.Int).Value = intCount
                    cmd.Parameters.Add("@Value", SqlDbType.Decimal).Value = decValue
                    cmd.Parameters.Add("@TotalValue", SqlDbType.Decimal).Value = decTotalValue
                    cmd.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosTillCounts.Insert: Error inserting record to table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based auto-key insert inside the caller's transaction. The key is written into drRow
    ''' before any commit, so if the caller later rolls back, the row object still holds a
    ''' TillCountID that is no longer in the table.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosTillCounts)
        Using objTrace As New TraceObject
            Try
                Dim sSQL As String
                sSQL = "INSERT INTO [PosTillCounts] ([fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]) VALUES (@fldSalesShiftID, @DenominationID, @Count, @Value, @TotalValue)"

                Using cmd As New SqlCommand(sSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
                    cmd.Parameters.Add("@DenominationID", SqlDbType.Int).Value = drRow(FieldNameDenominationID)
                    cmd.Parameters.Add("@Count", SqlDbType.Int).Value = drRow(FieldNameCount)
                    cmd.Parameters.Add("@Value", SqlDbType.Decimal).Value = drRow(FieldNameValue)
                    cmd.Parameters.Add("@TotalValue", SqlDbType.Decimal).Value = drRow(FieldNameTotalValue)
                    cmd.ExecuteNonQuery()
                End Using

                ' Enlisted in the caller's transaction like the insert, so the key read sees the
                ' uncommitted row on this connection.
                Using cmd As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    drRow(FieldNameTillCountID) = cmd.ExecuteScalar
                End Using

                Exit Sub

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosTillCounts.InsertAutoKeys: Error inserting record to table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based manual-key insert inside the caller's transaction. TillCountID and the other five
    ''' fields are read from drRow, the row is not modified, and commit or rollback is left to the
    ''' caller.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosTillCounts)
        Using objTrace As New TraceObject
            Try
                Dim sSQL As String
                sSQL = "INSERT INTO [PosTillCounts] ([TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue]) VALUES (@TillCountID, @fldSalesShiftID, @DenominationID, @Count, @Value, @TotalValue)"

                Using cmd As New SqlCommand(sSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    ' Each field is looked up by its FieldName constant, so the row must expose
                    ' all six column names, TillCountID included.
                    cmd.Parameters.Add("@TillCountID", SqlDbType.Int).Value = drRow(FieldNameTillCountID)
                    cmd.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
                    cmd.Parameters.Add("@DenominationID", SqlDbType.Int).Value = drRow(FieldNameDenominationID)
                    cmd.Parameters.Add("@Count", SqlDbType.Int).Value = drRow(FieldNameCount)
                    cmd.Parameters.Add("@Value", SqlDbType.Decimal).Value = drRow(FieldNameValue)
                    cmd.Parameters.Add("@TotalValue", SqlDbType.Decimal).Value = drRow(FieldNameTotalValue)
                    cmd.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosTillCounts.Insert: Error inserting record to table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
