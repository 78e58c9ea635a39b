' Writes rows of the OPERATORACCESS table through parameterized INSERT and UPDATE statements. Each
' row pairs a small-integer operator code and a 64-bit access ID with a granted flag. Every
' operation comes in three connection modes: it opens and closes its own connection from
' g_strConnectionString, it runs on a connection the caller has already opened, or it runs on that
' connection inside the caller's transaction. Values arrive either as typed arguments or from a
' clsDrOPERATORACCESS row read through the FieldName constants, and every UPDATE matches rows on
' both key columns. Each method passes failures to a TraceObject and rethrows them wrapped in an
' ApplicationException, except thread aborts, which pass through unchanged.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports GalneVan.modPerformance


Partial Public NotInheritable Class clsDbOPERATORACCESS
    ''' <summary>
    ''' These are the SQL types of the three columns and match the SqlDbType literal that each Add
    ''' call below uses. SmallInt holds Int16 values from -32768 to 32767, BigInt holds Int64, and
    ''' Bit stores True as 1 and False as 0. The Add calls do not read these constants, so a column
    ''' type change must be made here and in every Add call together.
    ''' </summary>
    Public Const FieldTypefldOperatorCode As System.Data.SqlDbType = System.Data.SqlDbType.SmallInt
    Public Const FieldTypefldAccessID As System.Data.SqlDbType = System.Data.SqlDbType.BigInt
    Public Const FieldTypefldOperatorAccessGranted As System.Data.SqlDbType = System.Data.SqlDbType.Bit

    ''' <summary>
    ''' Inserts one row on a private connection that is opened here and disposed at the end of its
    ''' Using block, so the insert cannot join a caller's transaction. Use the overload taking a
    ''' connection and a transaction for that.
    ''' </summary>
    Friend Shared Sub Insert(ByVal shtfldOperatorCode As System.Int16, ByVal lngfldAccessID As System.Int64, ByVal blnfldOperatorAccessGranted As [Boolean])

        ' The TraceObject spans the whole call and receives every caught exception through its
        ' Exception method before the exception is rethrown.
        Using ltTrace As New TraceObject
            Try

                ' The column list and the VALUES placeholders line up by position. Every
                ' placeholder name must match a parameter added to the command below, or the
                ' server rejects the statement because the variable is undeclared.
                Const strSQL As String = "INSERT INTO [OPERATORACCESS] ([fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]) VALUES (@fldOperatorCode, @fldAccessID, @fldOperatorAccessGranted)"

                ' A new connection is created for each call from the shared connection string and
                ' is disposed when the block ends, even when an exception escapes.
                Using scConn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    scConn.Open()

                    ' create the command object and parameters
                    Using scCmd As New SqlClient.SqlCommand(strSQL, scConn)
                        ' Five seconds, instead of the SqlCommand default of 30. A statement
                        ' blocked for longer, for example on a lock, raises a timeout
                        ' SqlException, which the generic catch wraps.
                        scCmd.CommandTimeout = 5

                        ' Each parameter is given an explicit SqlDbType, so an Int16 goes as
                        ' SmallInt, an Int64 as BigInt and a Boolean as Bit rather than as an
                        ' inferred type.
                        scCmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        scCmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                        scCmd.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = blnfldOperatorAccessGranted

                        ' The rows-affected count is ignored, and success means only that the
                        ' server raised no error. A row the table rejects, such as one breaking a
                        ' key or constraint, surfaces as a SqlException.
                        scCmd.ExecuteNonQuery()
                    End Using
                    ' Closes only the connection this method opened. The overloads that take a
                    ' connection leave it open for the caller.
                    scConn.Close()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ' Thread aborts are passed to the trace and then rethrown with a bare Throw, which
                ' keeps the original exception and its stack trace. Code higher up therefore still
                ' sees a ThreadAbortException rather than an ApplicationException.
                ltTrace.Exception(exError)
                Throw
            Catch exError As System.Exception
                ltTrace.Exception(exError)
                ' Any other failure, such as an open error, a timeout or a constraint violation,
                ' becomes an ApplicationException whose message appends the original text. Its
                ' InnerException keeps the original exception, for example a SqlException whose
                ' Number a caller can inspect.
                Throw New System.ApplicationException("clsDbOPERATORACCESS.Insert: Error inserting record to table ""OPERATORACCESS"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Performs the same insert as the typed overload, but every value is read from drRow through
    ''' its indexer, keyed by the FieldName constants. The statement supplies both key columns
    ''' itself, so drRow must already carry them.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrOPERATORACCESS)

        Using ltTrace As New TraceObject
            Try

                Const strSQL As String = "INSERT INTO [OPERATORACCESS] ([fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]) VALUES (@fldOperatorCode, @fldAccessID, @fldOperatorAccessGranted)"

                Using scConn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    scConn.Open()

                    ' create the command object and parameters
                    Using scCmd As New SqlClient.SqlCommand(strSQL, scConn)
                        scCmd.CommandTimeout = 5

                        ' The row's values are assigned as Object, so conversion to SmallInt,
                        ' BigInt and Bit happens when the command executes. A value that cannot
                        ' convert fails there and is wrapped by the catch below.
                        scCmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                        scCmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                        scCmd.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorAccessGranted)

                        scCmd.ExecuteNonQuery()
                    End Using
                    scConn.Close()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ltTrace.Exception(exError)
                Throw
            Catch exError As System.Exception
                ltTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOPERATORACCESS.Insert: Error inserting record to table ""OPERATORACCESS"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Runs on a connection owned by the caller, which must already be open because this method
    ''' neither opens nor closes it. Several calls can then share one connection.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal shtfldOperatorCode As System.Int16, ByVal lngfldAccessID As System.Int64, ByVal blnfldOperatorAccessGranted As [Boolean])
        Using ltTrace As New TraceObject
            Try
                Const strSQL As String = "INSERT INTO [OPERATORACCESS] ([fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]) VALUES (@fldOperatorCode, @fldAccessID, @fldOperatorAccessGranted)"

                ' create the command object and parameters
                Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection)

                    scCmd.CommandTimeout = 5

                    scCmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                    scCmd.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = blnfldOperatorAccessGranted

                    ' If the caller's connection has a pending local transaction, SqlClient
                    ' refuses to run this command because the command carries no transaction. Use
                    ' the transaction overload in that case.
                    scCmd.ExecuteNonQuery()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ltTrace.Exception(exError)
                Throw
            Catch exError As System.Exception
                ltTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOPERATORACCESS.Insert: Error inserting record to table ""OPERATORACCESS"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Row-based insert on the caller's open connection, which is left open afterward.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal drRow As clsDrOPERATORACCESS)
        Using ltTrace As New TraceObject
            Try
                Const strSQL As String = "INSERT INTO [OPERATORACCESS] ([fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]) VALUES (@fldOperatorCode, @fldAccessID, @fldOperatorAccessGranted)"

                ' create the command object and parameters
                Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection)

                    scCmd.CommandTimeout = 5

                    scCmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    scCmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                    scCmd.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorAccessGranted)

                    scCmd.ExecuteNonQuery()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ltTrace.Exception(exError)
                Throw
            Catch exError As System.Exception
                ltTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOPERATORACCESS.Insert: Error inserting record to table ""OPERATORACCESS"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Enlists the command in stTransaction, which must belong to scConnection. The row becomes
    ''' permanent only when the caller commits, and a rollback removes it. A failure here does not
    ''' roll anything back by itself; that is left to the caller.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal shtfldOperatorCode As System.Int16, ByVal lngfldAccessID As System.Int64, ByVal blnfldOperatorAccessGranted As [Boolean])
        Using ltTrace As New TraceObject
            Try

                Const strSQL As String = "INSERT INTO [OPERATORACCESS] ([fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]) VALUES (@fldOperatorCode, @fldAccessID, @fldOperatorAccessGranted)"

                ' create the command object and parameters
                Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scCmd.CommandTimeout = 5

                    scCmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                    scCmd.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = blnfldOperatorAccessGranted

                    scCmd.ExecuteNonQuery()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                ltTrace.Exception(exError)
                Throw
            Catch exError As System.Exception
                ltTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOPERATORACCESS.Insert: Error inserting record to table ""OPERATORACCESS"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Row-based insert inside the caller's transaction. The same commit and rollback rules apply
    ''' as for the typed transaction overload.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal drRow As clsDrOPERATORACCESS)
        Using ltTrace As New TraceObject
            Try

                Const strSQL As String = "INSERT INTO [OPERATORACCESS] ([fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted]) VALUES (@fldOperatorCode, @fldAccessID, @fldOperatorAccessGranted)"

                ' create the command object and parameters
                Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scCmd.CommandTimeout = 5

                    scCmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    scCmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                    scCmd.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorAccessGranted)

                    scCmd.ExecuteNonQuery()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                ltTrace.Exception(exError)
                Throw
            Catch exError As System.Exception
                ltTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOPERATORACCESS.Insert: Error inserting record to table ""OPERATORACCESS"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Sets only the granted flag on the row identified by the operator code and the access ID. The
    ''' key columns appear only in WHERE and are never changed.
    ''' </summary>
    Friend Shared Sub Update(ByVal shtfldOperatorCode As System.Int16, ByVal lngfldAccessID As System.Int64, ByVal blnfldOperatorAccessGranted As [Boolean])
        Using ltTrace As New TraceObject
            Try

                ' For example, code 7, ID 1001 and False send SET [fldOperatorAccessGranted] = 0
                ' for rows where the code is 7 and the ID is 1001.
                Const strSQL As String = "UPDATE [OPERATORACCESS] SET [fldOperatorAccessGranted] = @fldOperatorAccessGranted WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                Using scConn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    scConn.Open()

                    ' create the command object and parameters
                    Using scCmd As New SqlClient.SqlCommand(strSQL, scConn)

                        scCmd.CommandTimeout = 5

                        scCmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        scCmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                        scCmd.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = blnfldOperatorAccessGranted

                        ' Every row that matches both key values gets the new flag. If no row
                        ' matches, the statement changes nothing and no error is raised, because
                        ' the affected count is not checked.
                        scCmd.ExecuteNonQuery()
                    End Using
                    scConn.Close()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ltTrace.Exception(exError)
                Throw
            Catch exError As System.Exception
                ltTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOPERATORACCESS.Update: Error updating record in table ""OPERATORACCESS"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Takes both keys and the new flag from drRow. The row's key values only locate the record, so
    ''' changing a key in drRow targets a different record instead of renaming this one.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrOPERATORACCESS)
        Using ltTrace As New TraceObject
            Try

                Const strSQL As String = "UPDATE [OPERATORACCESS] SET [fldOperatorAccessGranted] = @fldOperatorAccessGranted WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                Using scConn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    scConn.Open()

                    ' create the command object and parameters
                    Using scCmd As New SqlClient.SqlCommand(strSQL, scConn)

                        scCmd.CommandTimeout = 5

                        scCmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                        scCmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                        scCmd.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorAccessGranted)

                        scCmd.ExecuteNonQuery()
                    End Using
                    scConn.Close()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ltTrace.Exception(exError)
                Throw
            Catch exError As System.Exception
                ltTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOPERATORACCESS.Update: Error updating record in table ""OPERATORACCESS"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Updates an arbitrary set of columns on the keyed row. Each extra SqlParameter names a column
    ''' through its ParameterName and supplies that column's value, so one call can change several
    ''' columns.
    ''' </summary>
    Friend Shared Sub Update(ByVal shtfldOperatorCode As System.Int16, ByVal lngfldAccessID As System.Int64, ByVal ParamArray aspParams() As SqlParameter)
        Using ltTrace As New TraceObject
            Dim strSQL As String

            ' Collects one assignment per extra parameter, in the order given, for joining into
            ' the SET clause.
            Dim strSets As New List(Of String)
            Try

                ' Validation and SQL building run inside the Try, so the missing-@
                ' ApplicationException is itself caught below and wrapped. A parameter named fldX
                ' therefore surfaces as "clsDbOPERATORACCESS.Update: Error updating record in
                ' table "OPERATORACCESS": Parameter name missing leading '@'. Parameter: fldX".
                For Each spParam As SqlParameter In aspParams
                    ' The leading @ is required because the same name serves as the SQL
                    ' placeholder. Without it, the SET text would assign a column to itself
                    ' instead of to a parameter.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The column name is the parameter name without the @, so
                    ' @fldOperatorAccessGranted yields [fldOperatorAccessGranted] =
                    ' @fldOperatorAccessGranted. TrimStart removes every leading @, not just the
                    ' first.
                    strSets.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With one parameter the statement reads UPDATE [OPERATORACCESS] SET
                ' [fldOperatorAccessGranted] = @fldOperatorAccessGranted WHERE ... An empty
                ' ParamArray leaves nothing after SET, which the server rejects, so the call ends
                ' in the wrapped ApplicationException.
                strSQL = "UPDATE [OPERATORACCESS] SET " & String.Join(", ", strSets.ToArray()) & " WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                Using scConn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    scConn.Open()

                    ' create the command object and parameters
                    Using scCmd As New SqlClient.SqlCommand(strSQL, scConn)

                        scCmd.CommandTimeout = 5

                        ' The method adds the key parameters itself. A caller parameter named
                        ' @fldOperatorCode or @fldAccessID would put a second parameter with that
                        ' name on the command and would also assign to that key column in SET.
                        scCmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        scCmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID

                        ' AddRange attaches the caller's own SqlParameter objects to this
                        ' command's collection. A SqlParameter can belong to only one collection,
                        ' so the same objects cannot be passed to another command afterward. Each
                        ' parameter's own SqlDbType, or the type inferred from its Value, decides
                        ' how its value is sent.
                        scCmd.Parameters.AddRange(aspParams)

                        scCmd.ExecuteNonQuery()
                    End Using
                    scConn.Close()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ltTrace.Exception(exError)
                Throw
            Catch exError As System.Exception
                ltTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOPERATORACCESS.Update: Error updating record in table ""OPERATORACCESS"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Flag update on the caller's open connection, which this method neither opens nor closes.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal shtfldOperatorCode As System.Int16, ByVal lngfldAccessID As System.Int64, ByVal blnfldOperatorAccessGranted As [Boolean])
        Using ltTrace As New TraceObject
            Try
                Const strSQL As String = "UPDATE [OPERATORACCESS] SET [fldOperatorAccessGranted] = @fldOperatorAccessGranted WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                ' create the command object and parameters
                Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection)

                    scCmd.CommandTimeout = 5

                    scCmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                    scCmd.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = blnfldOperatorAccessGranted

                    scCmd.ExecuteNonQuery()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ltTrace.Exception(exError)
                Throw
            Catch exError As System.Exception
                ltTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOPERATORACCESS.Update: Error updating record in table ""OPERATORACCESS"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Row-based flag update on the caller's open connection; both keys and the flag come from
    ''' drRow.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal drRow As clsDrOPERATORACCESS)
        Using ltTrace As New TraceObject
            Try
                Const strSQL As String = "UPDATE [OPERATORACCESS] SET [fldOperatorAccessGranted] = @fldOperatorAccessGranted WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                ' create the command object and parameters
                Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection)

                    scCmd.CommandTimeout = 5

                    scCmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    scCmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                    scCmd.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorAccessGranted)

                    scCmd.ExecuteNonQuery()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ltTrace.Exception(exError)
                Throw
            Catch exError As System.Exception
                ltTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOPERATORACCESS.Update: Error updating record in table ""OPERATORACCESS"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Column-list update on the caller's open connection. The same @ check, SET building and
    ''' empty-list behaviour apply, and the connection is left open.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal shtfldOperatorCode As System.Int16, ByVal lngfldAccessID As System.Int64, ByVal ParamArray aspParams() As SqlParameter)
        Using ltTrace As New TraceObject
            Dim strSQL As String

            Dim strSets As New List(Of String)
            Try

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    strSets.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                ' Only parameter names, never values, are placed into the statement text; the
                ' values travel as parameters.
                strSQL = "UPDATE [OPERATORACCESS] SET " & String.Join(", ", strSets.ToArray()) & " WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                ' create the command object and parameters
                Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection)

                    scCmd.CommandTimeout = 5

                    scCmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID

                    scCmd.Parameters.AddRange(aspParams)

                    scCmd.ExecuteNonQuery()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ltTrace.Exception(exError)
                Throw
            Catch exError As System.Exception
                ltTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOPERATORACCESS.Update: Error updating record in table ""OPERATORACCESS"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Flag update inside stTransaction, which must belong to scConnection. The updated row stays
    ''' locked until the caller commits or rolls back, and this method does neither.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal shtfldOperatorCode As System.Int16, ByVal lngfldAccessID As System.Int64, ByVal blnfldOperatorAccessGranted As [Boolean])
        Using ltTrace As New TraceObject
            Try
                Const strSQL As String = "UPDATE [OPERATORACCESS] SET [fldOperatorAccessGranted] = @fldOperatorAccessGranted WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                ' create the command object and parameters
                Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scCmd.CommandTimeout = 5

                    scCmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                    scCmd.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = blnfldOperatorAccessGranted

                    scCmd.ExecuteNonQuery()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ltTrace.Exception(exError)
                Throw
            Catch exError As System.Exception
                ltTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOPERATORACCESS.Update: Error updating record in table ""OPERATORACCESS"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Row-based flag update inside the caller's transaction, with both keys and the flag taken
    ''' from drRow.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal drRow As clsDrOPERATORACCESS)
        Using ltTrace As New TraceObject
            Try
                Const strSQL As String = "UPDATE [OPERATORACCESS] SET [fldOperatorAccessGranted] = @fldOperatorAccessGranted WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                ' create the command object and parameters
                Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scCmd.CommandTimeout = 5

                    scCmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    scCmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                    scCmd.Parameters.Add("@fldOperatorAccessGranted", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorAccessGranted)

                    scCmd.ExecuteNonQuery()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ltTrace.Exception(exError)
                Throw
            Catch exError As System.Exception
                ltTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOPERATORACCESS.Update: Error updating record in table ""OPERATORACCESS"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Column-list update inside the caller's transaction, combining the SET building of the
    ''' ParamArray overloads with the transaction rules above. After a wrapped failure the
    ''' transaction is still open, and the caller must roll it back or continue.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal stTransaction As System.Data.SqlClient.SqlTransaction, ByVal shtfldOperatorCode As System.Int16, ByVal lngfldAccessID As System.Int64, ByVal ParamArray aspParams() As SqlParameter)
        Using ltTrace As New TraceObject
            Dim strSQL As String

            Dim strSets As New List(Of String)
            Try

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    strSets.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                ' The statement is built on each call, unlike the constant statements in the other
                ' overloads, because the SET list depends on the parameters passed.
                strSQL = "UPDATE [OPERATORACCESS] SET " & String.Join(", ", strSets.ToArray()) & " WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                ' create the command object and parameters
                Using scCmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scCmd.CommandTimeout = 5

                    scCmd.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCmd.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID

                    scCmd.Parameters.AddRange(aspParams)

                    scCmd.ExecuteNonQuery()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ltTrace.Exception(exError)
                Throw
            Catch exError As System.Exception
                ltTrace.Exception(exError)
                Throw New System.ApplicationException("clsDbOPERATORACCESS.Update: Error updating record in table ""OPERATORACCESS"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
End Class
