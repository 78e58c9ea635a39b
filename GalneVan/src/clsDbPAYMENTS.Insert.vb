' Inserts rows into the PAYMENTS table with parameterised SQL, and updates a row's description,
' active flag and process fields by its ID. The insert methods come in four forms: plain arguments
' or a clsDrPAYMENTS row, each with the ID either left to the database or supplied by the caller.
' Each form has three overloads: one opens its own connection from g_strConnectionString, one runs
' on a caller's open connection, and one also joins a caller's transaction. Keys the database
' generates are read back with SELECT @@Identity on the same connection straight after the insert.
' Every method logs failures through a modPerformance.TraceObject and rethrows them wrapped in
' ApplicationException, except thread aborts, which pass through unchanged.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPAYMENTS

#Region " Field Name Constants "

    '======================================================================
    ' PAYMENTS
    '======================================================================

#End Region

#Region " Insert Methods "

    '======================================================================
    Friend Shared Function Insert(ByVal strfldPaymentDescription As String, ByVal blnfldPaymentActive As Boolean, ByVal strfldPaymentProcess As String) As Long
        ' The trace object wraps the whole call, so it is disposed on every exit, including when
        ' the Catch blocks rethrow.
        Using Trace As New modPerformance.TraceObject
            Try
                ' The ID column is left out of the column list so the database assigns it; that
                ' generated value is read back further down and returned.
                Dim strSQL As String = "INSERT INTO [PAYMENTS] ([fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess]) VALUES (@fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess)"
                ' Each call opens its own connection and the Using disposes it on every path, so
                ' an exception thrown before Close still releases the connection.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        ' The limit is five seconds per command; a slower statement raises a
                        ' SqlException, which the general Catch below logs and wraps.
                        scCommand.CommandTimeout = 5

                        ' Parameter for field fldPaymentDescription
                        scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = strfldPaymentDescription

                        ' Parameter for field fldPaymentActive
                        scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = blnfldPaymentActive

                        ' Parameter for field fldPaymentProcess
                        If strfldPaymentProcess Is Nothing Then
                            ' Only fldPaymentProcess turns Nothing into DBNull.Value, so
                            ' Insert("Cash", True, Nothing) stores NULL in that column; the
                            ' description is passed as given.
                            scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = strfldPaymentProcess
                        End If

                        ' The insert must finish before the identity query, and both must run on
                        ' this same connection, because @@Identity reports the last identity value
                        ' generated in the connection's own session.
                        scCommand.ExecuteNonQuery()
                    End Using

                    ' Now retrieve inserted record auto-increment keys
                    Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
                        scCommand.CommandTimeout = 5

                        ' Assigning to the function name sets the result but still lets Close and
                        ' the Using blocks run. ExecuteScalar returns an Object, which is
                        ' converted to Long: an identity of 42 comes back as 42.
                        Insert = scCommand.ExecuteScalar()
                    End Using

                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException ' RTP-Beta1-50
                ' Thread aborts are logged and then rethrown unchanged, so the general Catch below
                ' does not turn them into ApplicationException.
                Trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                ' Any other failure (opening, timeout, a rejected row) is logged and rethrown with
                ' the table name prefixed. The original exception is kept as InnerException, so
                ' callers can still inspect the SqlException.
                Throw New ApplicationException("clsDbPAYMENTS.Insert: Error inserting record to table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '======================================================================
    Friend Shared Sub Insert(ByVal lngfldPaymentID As Long, ByVal strfldPaymentDescription As String, ByVal blnfldPaymentActive As Boolean, ByVal strfldPaymentProcess As String)
        Using Trace As New modPerformance.TraceObject
            Try
                ' fldPaymentID comes from the caller, so no identity is read back; the caller
                ' already holds the ID it passed.
                Dim strSQL As String = "INSERT INTO [PAYMENTS] ([fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess]) VALUES (@fldPaymentID, @fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess)"
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        ' Parameter for field fldPaymentID
                        scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID

                        ' Parameter for field fldPaymentDescription
                        scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = strfldPaymentDescription

                        ' Parameter for field fldPaymentActive
                        scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = blnfldPaymentActive

                        ' Parameter for field fldPaymentProcess
                        If strfldPaymentProcess Is Nothing Then
                            ' As in the other value-based overloads, Nothing becomes a database
                            ' NULL for this column only.
                            scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = strfldPaymentProcess
                        End If

                        ' The affected-row count is ignored; the only sign of success is that no
                        ' exception was thrown.
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException ' RTP-Beta1-50
                Trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Insert: Error inserting record to table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '======================================================================
    Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDrPAYMENTS)
        Using Trace As New modPerformance.TraceObject
            Try
                ' This is the same statement as the self-connecting value Insert, but every value
                ' is read from drRow through its field-name indexer.
                Dim strSQL As String = "INSERT INTO [PAYMENTS] ([fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess]) VALUES (@fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess)"
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        ' Parameter for field fldPaymentDescription
                        scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentDescription)

                        ' Parameter for field fldPaymentActive
                        scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentActive)

                        ' Parameter for field fldPaymentProcess
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentProcess)

                        ' The insert has to complete before the identity query below, on this
                        ' still-open connection, for @@Identity to reflect it.
                        scCommand.ExecuteNonQuery()
                    End Using

                    ' Now retrieve inserted record auto-increment keys
                    Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
                        scCommand.CommandTimeout = 5

                        ' The generated key is written back into drRow's fldPaymentID field
                        ' instead of being returned, so after the call the caller's row holds,
                        ' say, 42, the ID the database assigned.
                        drRow(FieldNamefldPaymentID) = scCommand.ExecuteScalar()
                    End Using

                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException ' RTP-Beta1-50
                Trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.InsertAutoKeys: Error inserting record to table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '======================================================================
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPAYMENTS)
        Using Trace As New modPerformance.TraceObject
            Try
                ' Unlike InsertAutoKeys, fldPaymentID is read from drRow and sent with the insert,
                ' so the row must already hold its key before the call.
                Dim strSQL As String = "INSERT INTO [PAYMENTS] ([fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess]) VALUES (@fldPaymentID, @fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess)"
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        ' Parameter for field fldPaymentID
                        scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = drRow(FieldNamefldPaymentID)

                        ' Parameter for field fldPaymentDescription
                        scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentDescription)

                        ' Parameter for field fldPaymentActive
                        scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentActive)

                        ' Parameter for field fldPaymentProcess
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentProcess)

                        ' No identity query follows, because the key was supplied rather than
                        ' generated.
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException ' RTP-Beta1-50
                Trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Insert: Error inserting record to table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '======================================================================
    Friend Shared Function Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal strfldPaymentDescription As String, ByVal blnfldPaymentActive As Boolean, ByVal strfldPaymentProcess As String) As Long
        Using Trace As New modPerformance.TraceObject
            Try
                ' This overload uses the caller's connection, which must already be open. It
                ' neither opens nor closes it, so the caller owns its lifetime and can run several
                ' statements on it.
                Dim strSQL As String = "INSERT INTO [PAYMENTS] ([fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess]) VALUES (@fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess)"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    ' Parameter for field fldPaymentDescription
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = strfldPaymentDescription

                    ' Parameter for field fldPaymentActive
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = blnfldPaymentActive

                    ' Parameter for field fldPaymentProcess
                    If strfldPaymentProcess Is Nothing Then
                        ' Nothing still maps to NULL here, as in the self-connecting overload.
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = strfldPaymentProcess
                    End If

                    ' The connection is not disposed here, so it stays open for the identity query
                    ' below and for the caller afterwards.
                    scCommand.ExecuteNonQuery()
                End Using

                ' Now retrieve inserted record auto-increment keys
                Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
                    scCommand.CommandTimeout = 5

                    ' Returning from inside the Using still disposes the command, and the Object
                    ' result is converted to the Long return value. The identity is correct only
                    ' if nothing else inserted on this shared connection in between.
                    Return scCommand.ExecuteScalar()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException ' RTP-Beta1-50
                Trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Insert: Error inserting record to table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '======================================================================
    Friend Shared Sub Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldPaymentID As Long, ByVal strfldPaymentDescription As String, ByVal blnfldPaymentActive As Boolean, ByVal strfldPaymentProcess As String)
        Using Trace As New modPerformance.TraceObject
            Try
                ' The caller supplies both the connection and the ID, so this overload runs just
                ' one command and reads nothing back.
                Dim strSQL As String = "INSERT INTO [PAYMENTS] ([fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess]) VALUES (@fldPaymentID, @fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess)"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    ' Parameter for field fldPaymentID
                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID

                    ' Parameter for field fldPaymentDescription
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = strfldPaymentDescription

                    ' Parameter for field fldPaymentActive
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = blnfldPaymentActive

                    ' Parameter for field fldPaymentProcess
                    If strfldPaymentProcess Is Nothing Then
                        ' Nothing becomes a database NULL only for fldPaymentProcess.
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = strfldPaymentProcess
                    End If

                    ' The caller's connection is left open once the command is disposed.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException ' RTP-Beta1-50
                Trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Insert: Error inserting record to table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '======================================================================
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlClient.SqlConnection, ByVal drRow As clsDrPAYMENTS)
        Using Trace As New modPerformance.TraceObject
            Try
                ' This is the row-based form of the connection overload; values come from drRow
                ' unchanged.
                Dim strSQL As String = "INSERT INTO [PAYMENTS] ([fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess]) VALUES (@fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess)"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    ' Parameter for field fldPaymentDescription
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentDescription)

                    ' Parameter for field fldPaymentActive
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentActive)

                    ' Parameter for field fldPaymentProcess
                    scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentProcess)

                    ' Insert and identity query share the caller's connection, so the @@Identity
                    ' read below sees this insert.
                    scCommand.ExecuteNonQuery()
                End Using

                ' Now retrieve inserted record auto-increment keys
                Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection)
                    scCommand.CommandTimeout = 5

                    ' The assigned key is stored into drRow, so the caller's row carries the new
                    ' ID while the connection stays open for further work.
                    drRow(FieldNamefldPaymentID) = scCommand.ExecuteScalar()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException ' RTP-Beta1-50
                Trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.InsertAutoKeys: Error inserting record to table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '======================================================================
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlClient.SqlConnection, ByVal drRow As clsDrPAYMENTS)
        Using Trace As New modPerformance.TraceObject
            Try
                ' The key and all other fields come from drRow, on a connection the caller opened
                ' and will close.
                Dim strSQL As String = "INSERT INTO [PAYMENTS] ([fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess]) VALUES (@fldPaymentID, @fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess)"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    ' Parameter for field fldPaymentID
                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = drRow(FieldNamefldPaymentID)

                    ' Parameter for field fldPaymentDescription
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentDescription)

                    ' Parameter for field fldPaymentActive
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentActive)

                    ' Parameter for field fldPaymentProcess
                    scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentProcess)

                    ' Only the insert runs; drRow is not changed.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException ' RTP-Beta1-50
                Trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Insert: Error inserting record to table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '======================================================================
    Friend Shared Function Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal strfldPaymentDescription As String, ByVal blnfldPaymentActive As Boolean, ByVal strfldPaymentProcess As String) As Long
        Using Trace As New modPerformance.TraceObject
            Try
                ' In the transaction overloads every command is built with stTransaction, because
                ' SqlClient rejects a command on a connection with a pending local transaction
                ' unless the command names that transaction.
                Dim strSQL As String = "INSERT INTO [PAYMENTS] ([fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess]) VALUES (@fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess)"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    ' Parameter for field fldPaymentDescription
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = strfldPaymentDescription

                    ' Parameter for field fldPaymentActive
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = blnfldPaymentActive

                    ' Parameter for field fldPaymentProcess
                    If strfldPaymentProcess Is Nothing Then
                        ' Nothing becomes NULL for fldPaymentProcess, the same as in the other
                        ' value overloads.
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = strfldPaymentProcess
                    End If

                    ' The row exists only inside the caller's transaction until the caller commits
                    ' it; a rollback removes it.
                    scCommand.ExecuteNonQuery()
                End Using

                ' Now retrieve inserted record auto-increment keys
                Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    ' The returned key may refer to a row that a later rollback by the caller
                    ' removes.
                    Return scCommand.ExecuteScalar()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException ' RTP-Beta1-50
                Trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Insert: Error inserting record to table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '======================================================================
    Friend Shared Sub Insert(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldPaymentID As Long, ByVal strfldPaymentDescription As String, ByVal blnfldPaymentActive As Boolean, ByVal strfldPaymentProcess As String)
        Using Trace As New modPerformance.TraceObject
            Try
                ' The caller supplies the connection, the transaction and the ID; commit or
                ' rollback is left entirely to the caller.
                Dim strSQL As String = "INSERT INTO [PAYMENTS] ([fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess]) VALUES (@fldPaymentID, @fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess)"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    ' Parameter for field fldPaymentID
                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID

                    ' Parameter for field fldPaymentDescription
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = strfldPaymentDescription

                    ' Parameter for field fldPaymentActive
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = blnfldPaymentActive

                    ' Parameter for field fldPaymentProcess
                    If strfldPaymentProcess Is Nothing Then
                        ' Nothing becomes a database NULL for this column only.
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = strfldPaymentProcess
                    End If

                    ' No key is read back, because the caller already chose it.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException ' RTP-Beta1-50
                Trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Insert: Error inserting record to table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '======================================================================
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal drRow As clsDrPAYMENTS)
        Using Trace As New modPerformance.TraceObject
            Try
                ' This is the row-based insert inside the caller's transaction, with the ID left
                ' to the database.
                Dim strSQL As String = "INSERT INTO [PAYMENTS] ([fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess]) VALUES (@fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess)"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    ' Parameter for field fldPaymentDescription
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentDescription)

                    ' Parameter for field fldPaymentActive
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentActive)

                    ' Parameter for field fldPaymentProcess
                    scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentProcess)

                    ' This insert and the identity query that follows must both carry
                    ' stTransaction and use the same connection.
                    scCommand.ExecuteNonQuery()
                End Using

                ' Now retrieve inserted record auto-increment keys
                Using scCommand As New SqlClient.SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    ' The key is written into drRow at once. If the caller later rolls back, the
                    ' row still holds an ID that no longer exists in the table.
                    drRow(FieldNamefldPaymentID) = scCommand.ExecuteScalar()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException ' RTP-Beta1-50
                Trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.InsertAutoKeys: Error inserting record to table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '======================================================================
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal drRow As clsDrPAYMENTS)
        Using Trace As New modPerformance.TraceObject
            Try
                ' Every value, including the key, comes from drRow, and the command is enlisted in
                ' the caller's transaction.
                Dim strSQL As String = "INSERT INTO [PAYMENTS] ([fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess]) VALUES (@fldPaymentID, @fldPaymentDescription, @fldPaymentActive, @fldPaymentProcess)"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5

                    ' Parameter for field fldPaymentID
                    scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = drRow(FieldNamefldPaymentID)

                    ' Parameter for field fldPaymentDescription
                    scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentDescription)

                    ' Parameter for field fldPaymentActive
                    scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = drRow(FieldNamefldPaymentActive)

                    ' Parameter for field fldPaymentProcess
                    scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = drRow(FieldNamefldPaymentProcess)

                    ' Nothing is written back; the row keeps the key it already had.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException ' RTP-Beta1-50
                Trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Insert: Error inserting record to table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region " Update Methods "

    '======================================================================
    Friend Shared Sub Update(ByVal lngfldPaymentID As Long, ByVal strfldPaymentDescription As String, ByVal blnfldPaymentActive As Boolean, ByVal strfldPaymentProcess As String)
        Using Trace As New modPerformance.TraceObject
            Try
                ' Every non-key column is overwritten from the arguments. The row is found by
                ' fldPaymentID, which itself never changes.
                Dim strSQL As String = "UPDATE [PAYMENTS] SET [fldPaymentDescription] = @fldPaymentDescription, [fldPaymentActive] = @fldPaymentActive, [fldPaymentProcess] = @fldPaymentProcess WHERE [fldPaymentID] = @fldPaymentID"
                ' Like the first Insert, this opens and disposes its own connection, so it cannot
                ' take part in a caller's transaction.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5

                        ' Parameter for field fldPaymentID
                        scCommand.Parameters.Add("@fldPaymentID", SqlDbType.BigInt).Value = lngfldPaymentID

                        ' Parameter for field fldPaymentDescription
                        scCommand.Parameters.Add("@fldPaymentDescription", SqlDbType.VarChar).Value = strfldPaymentDescription

                        ' Parameter for field fldPaymentActive
                        scCommand.Parameters.Add("@fldPaymentActive", SqlDbType.Bit).Value = blnfldPaymentActive

                        ' Parameter for field fldPaymentProcess
                        If strfldPaymentProcess Is Nothing Then
                            ' Passing Nothing clears fldPaymentProcess to NULL in the stored row
                            ' rather than leaving its old value.
                            scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldPaymentProcess", SqlDbType.VarChar).Value = strfldPaymentProcess
                        End If

                        ' If no row has the given ID, zero rows change and no exception is raised,
                        ' so to a caller a missing row looks the same as a successful update.
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException ' RTP-Beta1-50
                Trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                ' Failures are logged and wrapped with an update-specific message; the original
                ' exception is kept as InnerException.
                Throw New ApplicationException("clsDbPAYMENTS.Update: Error updating record in table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

End Class
