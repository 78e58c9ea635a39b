' Writes rows of the DISCOUNTREASON table in SQL Server through parameterized INSERT and UPDATE
' statements, as shared members of a partial class. The insert members come in three connection
' modes: they open their own connection from g_strConnectionString, run on an open connection the
' caller passes in, or run on that connection inside the caller's SqlTransaction. Each mode has
' four shapes: let the server assign fldDiscountResonID and read it back with SELECT @@Identity on
' the same connection, or write an explicit ID, each taking either separate field values or a
' clsDrDISCOUNTREASON row. The three Update members always open their own connection and match on
' fldDiscountResonID. Every member runs inside a TraceObject, rethrows ThreadAbortException
' unchanged and wraps any other exception in an ApplicationException that names the table.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbDISCOUNTREASON

    ''' <summary>
    ''' Inserts a row and lets the server assign fldDiscountResonID, then returns that generated key
    ''' as a Long. It opens and owns its connection, so the insert commits on its own and can't join
    ''' a caller's transaction; use the scConnection or stTransaction overloads for that.
    ''' </summary>
    Friend Shared Function Insert(ByVal strfldDiscountResonDescription As String, ByVal blnfldDiscountResonActive As Boolean) As Long
        Using objTrace As New TraceObject
            Try
                Const strSQL As String = "INSERT INTO [DISCOUNTREASON] ([fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonDescription, @fldDiscountResonActive)"
                Dim toReturn As Long
                ' The connection is created per call and disposed by Using even when an exception
                ' escapes, so a failure part way through never leaves it open.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' The timeout is in seconds. A statement still running after 5 seconds
                        ' raises a SqlException, which the Catch below wraps in an
                        ' ApplicationException.
                        scCommand.CommandTimeout = 5
                        'Field Is Not AutoNumber and Not IsUID
                        scCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = strfldDiscountResonDescription
                        ' The Boolean maps to SQL bit, so True is stored as 1 and False as 0. The
                        ' VarChar parameter has no explicit size, so ADO.NET sizes it from the
                        ' string passed in.
                        scCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = blnfldDiscountResonActive

                        ' The affected-row count is discarded. A failed insert, such as a
                        ' constraint violation, shows up only as an exception.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' @@Identity is scoped to the session, so it must run on the same open
                    ' connection as the INSERT. On a fresh connection it would not see the value
                    ' just generated.
                    Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                        scCommand.CommandTimeout = 5
                        ' @@Identity comes back as a numeric object, so CLng converts it. If the
                        ' session generated no identity value the scalar is DBNull, CLng throws,
                        ' and that error leaves through the ApplicationException wrapper.
                        toReturn = CLng(scCommand.ExecuteScalar)
                    End Using
                    scConnection.Close()
                End Using
                Return toReturn
            Catch exThreadAbort As Threading.ThreadAbortException
                ' A ThreadAbortException is logged and rethrown with a bare Throw, which keeps its
                ' type and stack. Wrapping it would hide the abort from callers, and the runtime
                ' re-raises it at the end of the Catch anyway.
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Any other failure, including SqlException and timeouts, is logged and then
                ' wrapped. Callers see ApplicationException with the original exception as
                ' InnerException and its message appended.
                Throw New ApplicationException("clsDbDISCOUNTREASON.Insert: Error inserting record to table ""DISCOUNTREASON"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Inserts a row with a caller-chosen fldDiscountResonID, on its own connection. Nothing is
    ''' read back, because the caller already knows the key; a duplicate ID fails at the server and
    ''' surfaces as the wrapped exception.
    ''' </summary>
    Friend Shared Sub Insert(ByVal lngfldDiscountResonID As Long, ByVal strfldDiscountResonDescription As String, ByVal blnfldDiscountResonActive As Boolean)
        Using objTrace As New TraceObject
            Try
                Const strSQL As String = "INSERT INTO [DISCOUNTREASON] ([fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonID, @fldDiscountResonDescription, @fldDiscountResonActive)"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' The same 5-second limit applies to every command in this class.
                        scCommand.CommandTimeout = 5
                        'Field Is UID and could be AutoNumber
                        scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                        scCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = strfldDiscountResonDescription
                        scCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = blnfldDiscountResonActive

                        ' With an explicit key the single statement completes the work, so there
                        ' is no identity query afterwards.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' This Close only runs on the success path. On an error the Using block still
                    ' disposes the connection.
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Insert: Error inserting record to table ""DISCOUNTREASON"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts the description and active flag held in drRow and writes the server-generated ID
    ''' back into the row's fldDiscountResonID field. The row is therefore changed in place, and
    ''' callers read the new key from it rather than from a return value.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDrDISCOUNTREASON)
        Using objTrace As New TraceObject
            Try
                Const strSQL As String = "INSERT INTO [DISCOUNTREASON] ([fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonDescription, @fldDiscountResonActive)"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        ' The values are read from the row through its default indexer with the
                        ' FieldName constants, and handed to the parameters as objects.
                        scCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountResonDescription)
                        scCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountResonActive)
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' This runs on the same connection as the INSERT, so @@Identity returns the
                    ' key that insert produced; the later line stores that scalar into the row
                    ' with no CLng conversion.
                    Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                        scCommand.CommandTimeout = 5
                        'populate drRow with AutoNumber
                        drRow(FieldNamefldDiscountResonID) = scCommand.ExecuteScalar
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.InsertAutoKeys: Error inserting record to table ""DISCOUNTREASON"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Copies all three fields, the key included, from drRow into a new table row on its own
    ''' connection. The row must already hold a usable fldDiscountResonID, and the row itself is
    ''' left unchanged.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrDISCOUNTREASON)
        Using objTrace As New TraceObject
            Try
                'Insert WRITEABLE AutoNumber fields
                Const strSQL As String = "INSERT INTO [DISCOUNTREASON] ([fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonID, @fldDiscountResonDescription, @fldDiscountResonActive)"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        ' The key parameter is typed BigInt to match the Long IDs used by the
                        ' other members.
                        scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
                        scCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountResonDescription)
                        scCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountResonActive)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Insert: Error inserting record to table ""DISCOUNTREASON"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same as the first Insert but runs on the caller's connection, which must already be open
    ''' because it is never opened here. The connection is not closed here either, so its lifetime
    ''' stays with the caller.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal strfldDiscountResonDescription As String, ByVal blnfldDiscountResonActive As Boolean) As Long
        Using objTrace As New TraceObject
            Try
                Const strSQL As String = "INSERT INTO [DISCOUNTREASON] ([fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonDescription, @fldDiscountResonActive)"
                Dim toReturn As Long
                ' Disposing the command does not close scConnection; the caller can keep issuing
                ' commands on it.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    'Field Is Not AutoNumber and Not IsUID
                    scCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = strfldDiscountResonDescription
                    scCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = blnfldDiscountResonActive

                    scCommand.ExecuteNonQuery()
                End Using
                ' Both commands share scConnection, so the identity read sees the session that
                ' just ran the INSERT. Another INSERT by the caller on this connection in between
                ' would change the value returned.
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                    scCommand.CommandTimeout = 5
                    toReturn = CLng(scCommand.ExecuteScalar)
                End Using
                ' The Return sits inside Try, so the Using around objTrace still disposes it on
                ' the way out.
                Return toReturn
            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Insert: Error inserting record to table ""DISCOUNTREASON"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Explicit-key insert on the caller's open connection, with no read-back and no open or close
    ''' of the connection.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal lngfldDiscountResonID As Long, ByVal strfldDiscountResonDescription As String, ByVal blnfldDiscountResonActive As Boolean)
        Using objTrace As New TraceObject
            Try
                Const strSQL As String = "INSERT INTO [DISCOUNTREASON] ([fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonID, @fldDiscountResonDescription, @fldDiscountResonActive)"
                ' No transaction is attached, so if the caller's connection has a local
                ' transaction pending, ADO.NET refuses to run this command; use the stTransaction
                ' overload in that case.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    'Field Is UID and could be AutoNumber
                    scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                    scCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = strfldDiscountResonDescription
                    scCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = blnfldDiscountResonActive

                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Insert: Error inserting record to table ""DISCOUNTREASON"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based auto-key insert on the caller's open connection: inserts description and active
    ''' flag, then writes the new ID back into drRow.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrDISCOUNTREASON)
        Using objTrace As New TraceObject
            Try
                Const strSQL As String = "INSERT INTO [DISCOUNTREASON] ([fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonDescription, @fldDiscountResonActive)"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountResonDescription)
                    scCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountResonActive)
                    scCommand.ExecuteNonQuery()
                End Using
                ' The identity read must follow the INSERT on this same connection; running it on
                ' a different connection would return that connection's value instead.
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                    scCommand.CommandTimeout = 5
                    'populate drRow with AutoNumber
                    drRow(FieldNamefldDiscountResonID) = scCommand.ExecuteScalar
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.InsertAutoKeys: Error inserting record to table ""DISCOUNTREASON"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based explicit-key insert on the caller's open connection, taking fldDiscountResonID
    ''' from drRow along with the other two fields.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrDISCOUNTREASON)
        Using objTrace As New TraceObject
            Try
                'Insert WRITEABLE AutoNumber fields
                Const strSQL As String = "INSERT INTO [DISCOUNTREASON] ([fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonID, @fldDiscountResonDescription, @fldDiscountResonActive)"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' The row's key value goes straight into the BigInt parameter, so its key must
                    ' be set before this call.
                    scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
                    scCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountResonDescription)
                    scCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountResonActive)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Insert: Error inserting record to table ""DISCOUNTREASON"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Auto-key insert inside the caller's transaction, returning the generated ID as a Long.
    ''' Commit and rollback are left to the caller; on failure this method only logs and wraps the
    ''' exception.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldDiscountResonDescription As String, ByVal blnfldDiscountResonActive As Boolean) As Long
        Using objTrace As New TraceObject
            Try
                Const strSQL As String = "INSERT INTO [DISCOUNTREASON] ([fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonDescription, @fldDiscountResonActive)"
                Dim toReturn As Long
                ' Passing stTransaction enlists the command. ADO.NET rejects a command on a
                ' connection with a pending local transaction unless the command carries that
                ' transaction.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    'Field Is Not AutoNumber and Not IsUID
                    scCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = strfldDiscountResonDescription
                    scCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = blnfldDiscountResonActive

                    scCommand.ExecuteNonQuery()
                End Using
                ' The identity query needs the transaction too, both to satisfy that enlistment
                ' rule and to run in the same session right after the INSERT.
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    toReturn = CLng(scCommand.ExecuteScalar)
                End Using
                ' The returned key is only durable once the caller commits; after a rollback the
                ' row is gone even though the ID was returned.
                Return toReturn
            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Insert: Error inserting record to table ""DISCOUNTREASON"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Explicit-key insert inside the caller's transaction; the row becomes permanent only when the
    ''' caller commits.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldDiscountResonID As Long, ByVal strfldDiscountResonDescription As String, ByVal blnfldDiscountResonActive As Boolean)
        Using objTrace As New TraceObject
            Try
                Const strSQL As String = "INSERT INTO [DISCOUNTREASON] ([fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonID, @fldDiscountResonDescription, @fldDiscountResonActive)"
                ' A transaction from a different connection than scConnection is rejected by
                ' ADO.NET when the command runs.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    'Field Is UID and could be AutoNumber
                    scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                    scCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = strfldDiscountResonDescription
                    scCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = blnfldDiscountResonActive

                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Insert: Error inserting record to table ""DISCOUNTREASON"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based auto-key insert inside the caller's transaction, writing the generated ID back
    ''' into drRow. If the caller later rolls back, drRow still holds an ID that no longer exists in
    ''' the table.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrDISCOUNTREASON)
        Using objTrace As New TraceObject
            Try
                Const strSQL As String = "INSERT INTO [DISCOUNTREASON] ([fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonDescription, @fldDiscountResonActive)"
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountResonDescription)
                    scCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountResonActive)
                    scCommand.ExecuteNonQuery()
                End Using
                ' Enlisted in the same transaction so the read is allowed and follows the INSERT
                ' in the same session.
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    'populate drRow with AutoNumber
                    drRow(FieldNamefldDiscountResonID) = scCommand.ExecuteScalar
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.InsertAutoKeys: Error inserting record to table ""DISCOUNTREASON"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based explicit-key insert inside the caller's transaction, with all three fields taken
    ''' from drRow.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrDISCOUNTREASON)
        Using objTrace As New TraceObject
            Try
                'Insert WRITEABLE AutoNumber fields
                Const strSQL As String = "INSERT INTO [DISCOUNTREASON] ([fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]) VALUES (@fldDiscountResonID, @fldDiscountResonDescription, @fldDiscountResonActive)"
                ' Each command here is built with both the connection and the transaction,
                ' matching the other transactional overloads.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
                    scCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountResonDescription)
                    scCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountResonActive)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Insert: Error inserting record to table ""DISCOUNTREASON"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Overwrites the description and active flag of the row whose fldDiscountResonID equals the
    ''' given ID, on its own connection. The row count from ExecuteNonQuery is discarded, so an ID
    ''' with no matching row updates nothing and raises no error.
    ''' </summary>
    Friend Shared Sub Update(ByVal lngfldDiscountResonID As Long, ByVal strfldDiscountResonDescription As String, ByVal blnfldDiscountResonActive As Boolean)
        Using objTrace As New TraceObject
            Try
                ' Both non-key columns are always written, so the caller must pass current values
                ' for any field it doesn't mean to change.
                Const strSQL As String = "UPDATE [DISCOUNTREASON] SET [fldDiscountResonDescription] = @fldDiscountResonDescription, [fldDiscountResonActive] = @fldDiscountResonActive WHERE [fldDiscountResonID] = @fldDiscountResonID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                        scCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = strfldDiscountResonDescription
                        scCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = blnfldDiscountResonActive
                        ' Parameter order doesn't matter here; SQL Server binds named parameters
                        ' by name, so @fldDiscountResonID can be added first.
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Update: Error updating record in table ""DISCOUNTREASON"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same full update as the field-based overload, but the key and both values come from drRow
    ''' through its default indexer. The row object is only read, never written.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrDISCOUNTREASON)
        Using objTrace As New TraceObject
            Try
                Const strSQL As String = "UPDATE [DISCOUNTREASON] SET [fldDiscountResonDescription] = @fldDiscountResonDescription, [fldDiscountResonActive] = @fldDiscountResonActive WHERE [fldDiscountResonID] = @fldDiscountResonID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        ' The row's key selects the table row in the WHERE clause; it is never
                        ' changed by this statement.
                        scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
                        scCommand.Parameters.Add("@fldDiscountResonDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldDiscountResonDescription)
                        scCommand.Parameters.Add("@fldDiscountResonActive", SqlDbType.Bit).Value = drRow(FieldNamefldDiscountResonActive)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Update: Error updating record in table ""DISCOUNTREASON"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates only the columns the caller names, for the row with the given ID, on its own
    ''' connection. Each SqlParameter's name, without its '@', becomes the column name, and its
    ''' Value becomes the new value.
    ''' </summary>
    Friend Shared Sub Update(ByVal lngfldDiscountResonID As Long, ParamArray aspParams() As SqlParameter)
        Using objTrace As New TraceObject
            Dim strSQL As String
            Dim strColumns As New List(Of String)
            Try
                ' The SET list is built from the parameters in the order they are passed. An empty
                ' ParamArray leaves nothing between SET and WHERE, so the server rejects the
                ' statement and the error comes back wrapped.
                For Each spParam As SqlParameter In aspParams
                    ' The name check runs inside Try, so this ApplicationException is caught below
                    ' and wrapped again. The caller gets the Update error message with this text
                    ' appended.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' For example, "@fldDiscountResonActive" gives "[fldDiscountResonActive] =
                    ' @fldDiscountResonActive". TrimStart removes every leading '@', not just one,
                    ' and the brackets let a column name contain spaces.
                    strColumns.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Two parameters, "@fldDiscountResonDescription" and "@fldDiscountResonActive",
                ' join into "SET [fldDiscountResonDescription] = @fldDiscountResonDescription,
                ' [fldDiscountResonActive] = @fldDiscountResonActive WHERE [fldDiscountResonID] =
                ' @fldDiscountResonID".
                strSQL = "UPDATE [DISCOUNTREASON] SET " & String.Join(", ", strColumns.ToArray) & " WHERE [fldDiscountResonID] = @fldDiscountResonID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        ' The key is added under the fixed name that the WHERE clause built above
                        ' refers to.
                        scCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                        ' The caller's own SqlParameter objects are added to this command, so
                        ' their types, sizes and values are used exactly as the caller set them.
                        scCommand.Parameters.AddRange(aspParams)
                        ' As with the other updates, a missing ID matches no rows and passes
                        ' silently.
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Update errors get their own message prefix, so log entries tell update failures
                ' apart from insert failures.
                Throw New ApplicationException("clsDbDISCOUNTREASON.Update: Error updating record in table ""DISCOUNTREASON"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
