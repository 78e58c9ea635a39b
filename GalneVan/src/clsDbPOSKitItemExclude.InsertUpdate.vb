' Writes single rows of the POSKitItemExclude table with parameterized INSERT and UPDATE
' statements. Inserts run on a connection and transaction that the caller supplies, so they commit
' or roll back together with the caller's other work. Updates either open their own connection
' from g_strConnectionString or run on a caller's open connection with no transaction attached.
' Values arrive either as typed arguments, where a Nullable without a value or a Nothing string is
' sent as DBNull, or from a clsDrPOSKitItemExclude row read through the FieldName constants. Every
' method reports failures to a modPerformance.TraceObject and rethrows them wrapped in an
' ApplicationException, except ThreadAbortException, which passes through unchanged.
Partial Public NotInheritable Class clsDbPOSKitItemExclude

    ''' <summary>
    ''' Column names used as keys into clsDrPOSKitItemExclude rows by the row-based methods; each
    ''' one also appears literally in the SQL text below, so renaming a column means changing both
    ''' the constant and the statements.
    ''' </summary>
    Public Const FieldNamePOSKitItemExcludeID As String = "POSKitItemExcludeID"
    Public Const FieldNamePOSKitItemID As String = "POSKitItemID"
    Public Const FieldNamePOSKitItemExcludeIsActive As String = "POSKitItemExcludeIsActive"
    Public Const FieldNamePOSKitItemExcludeCreated As String = "POSKitItemExcludeCreated"
    Public Const FieldNamePOSKitItemExcludeModified As String = "POSKitItemExcludeModified"

    ' Function clsDbPOSKitItemExclude.Insert() 
    ' Insert a record with specified values
    ' ===========================================
    Friend Overloads Shared Function Insert( _
        scConnection As System.Data.SqlClient.SqlConnection, _
        stTransaction As System.Data.SqlClient.SqlTransaction, _
        guidPOSKitItemID As System.Nullable(Of System.Guid), _
        strProductCode As System.String, _
        blnPOSKitItemExcludeIsActive As System.Nullable(Of System.Boolean), _
        dtPOSKitItemExcludeCreated As System.Nullable(Of System.DateTime), _
        dtPOSKitItemExcludeModified As System.Nullable(Of System.DateTime) _
    ) As System.Guid
        ' The trace object encloses the whole call, so it is disposed whether the insert succeeds
        ' or throws, and only after the catch blocks have reported any exception to it.
        Using objTrace As New modPerformance.TraceObject
            Try
                ' The column list and the VALUES list must stay in the same order, and each @name
                ' needs a matching Parameters.Add below, or SQL Server rejects the statement when
                ' it runs.
                Dim strSQL As String = "INSERT INTO [POSKitItemExclude] " & _
                    "([POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified]) " & _
                    "VALUES " & _
                    "(@POSKitItemExcludeID, @POSKitItemID, @ProductCode, @POSKitItemExcludeIsActive, @POSKitItemExcludeCreated, @POSKitItemExcludeModified)"

                ' The key is generated here rather than by the database, so it is known before the
                ' insert and can be returned without a second query; it reaches the caller only if
                ' ExecuteNonQuery completes.
                Dim guidPOSKitItemExcludeID As Guid = Guid.NewGuid

                ' Binding the command to the caller's transaction makes the new row visible to
                ' later commands in that transaction, and the row is lost if that transaction
                ' rolls back; SqlClient also requires this binding whenever the connection has an
                ' open transaction.
                Using cmdDb As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' CommandTimeout is in seconds: after five seconds SqlClient abandons the
                    ' command, and the timeout surfaces through the generic catch as an
                    ' ApplicationException.
                    cmdDb.CommandTimeout = 5
                    cmdDb.Parameters.Add("@POSKitItemExcludeID", System.Data.SqlDbType.UniqueIdentifier).Value = guidPOSKitItemExcludeID
                    ' A Nullable without a value is sent as DBNull so the column stores NULL; for
                    ' example, guidPOSKitItemID = Nothing writes NULL to POSKitItemID, while a
                    ' present value is boxed as its Guid.
                    If guidPOSKitItemID.HasValue = False Then
                        cmdDb.Parameters.Add("@POSKitItemID", System.Data.SqlDbType.UniqueIdentifier).Value = System.DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@POSKitItemID", System.Data.SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID
                    End If
                    ' Only Nothing is mapped to NULL; any other string, including a zero-length
                    ' one, is written exactly as given.
                    If strProductCode Is Nothing Then
                        cmdDb.Parameters.Add("@ProductCode", System.Data.SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@ProductCode", System.Data.SqlDbType.NVarChar).Value = strProductCode
                    End If
                    If blnPOSKitItemExcludeIsActive.HasValue = False Then
                        cmdDb.Parameters.Add("@POSKitItemExcludeIsActive", System.Data.SqlDbType.Bit).Value = System.DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@POSKitItemExcludeIsActive", System.Data.SqlDbType.Bit).Value = blnPOSKitItemExcludeIsActive
                    End If
                    If dtPOSKitItemExcludeCreated.HasValue = False Then
                        cmdDb.Parameters.Add("@POSKitItemExcludeCreated", System.Data.SqlDbType.DateTime).Value = System.DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@POSKitItemExcludeCreated", System.Data.SqlDbType.DateTime).Value = dtPOSKitItemExcludeCreated
                    End If
                    If dtPOSKitItemExcludeModified.HasValue = False Then
                        cmdDb.Parameters.Add("@POSKitItemExcludeModified", System.Data.SqlDbType.DateTime).Value = System.DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@POSKitItemExcludeModified", System.Data.SqlDbType.DateTime).Value = dtPOSKitItemExcludeModified
                    End If

                    ' The affected-row count is not checked; a constraint or key violation raises
                    ' a SqlException, which the catch below wraps.
                    cmdDb.ExecuteNonQuery()

                End Using

                Return guidPOSKitItemExcludeID
            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is reported and rethrown with a bare Throw, so its type and stack
                ' trace are kept instead of being wrapped like other errors.
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                ' Other failures, such as a duplicate key, a timeout or a closed connection, are
                ' reported to the trace and wrapped with the table name; the original exception
                ' stays reachable through InnerException.
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPOSKitItemExclude.Insert: Error inserting record to table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Function      ' clsDbPOSKitItemExclude.Insert() 

    ' Function clsDbPOSKitItemExclude.Insert() 
    ' Insert a record with specified values
    ' ===========================================
    Friend Overloads Shared Sub Insert( _
        scConnection As System.Data.SqlClient.SqlConnection, _
        stTransaction As System.Data.SqlClient.SqlTransaction, _
        guidPOSKitItemExcludeID As System.Guid, _
        guidPOSKitItemID As System.Nullable(Of System.Guid), _
        strProductCode As System.String, _
        blnPOSKitItemExcludeIsActive As System.Nullable(Of System.Boolean), _
        dtPOSKitItemExcludeCreated As System.Nullable(Of System.DateTime), _
        dtPOSKitItemExcludeModified As System.Nullable(Of System.DateTime) _
    )
        ' This overload differs from the one above only in where the key comes from: the caller's
        ' Guid is used as given and nothing is returned.
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "INSERT INTO [POSKitItemExclude] " & _
                    "([POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified]) " & _
                    "VALUES " & _
                    "(@POSKitItemExcludeID, @POSKitItemID, @ProductCode, @POSKitItemExcludeIsActive, @POSKitItemExcludeCreated, @POSKitItemExcludeModified)"

                Using cmdDb As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdDb.CommandTimeout = 5
                    ' Keeping the key unique is left to the caller, because this overload neither
                    ' generates nor checks it; a Guid that is already stored fails at
                    ' ExecuteNonQuery if the column enforces uniqueness.
                    cmdDb.Parameters.Add("@POSKitItemExcludeID", System.Data.SqlDbType.UniqueIdentifier).Value = guidPOSKitItemExcludeID
                    If guidPOSKitItemID.HasValue = False Then
                        cmdDb.Parameters.Add("@POSKitItemID", System.Data.SqlDbType.UniqueIdentifier).Value = System.DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@POSKitItemID", System.Data.SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID
                    End If
                    If strProductCode Is Nothing Then
                        cmdDb.Parameters.Add("@ProductCode", System.Data.SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@ProductCode", System.Data.SqlDbType.NVarChar).Value = strProductCode
                    End If
                    If blnPOSKitItemExcludeIsActive.HasValue = False Then
                        cmdDb.Parameters.Add("@POSKitItemExcludeIsActive", System.Data.SqlDbType.Bit).Value = System.DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@POSKitItemExcludeIsActive", System.Data.SqlDbType.Bit).Value = blnPOSKitItemExcludeIsActive
                    End If
                    If dtPOSKitItemExcludeCreated.HasValue = False Then
                        cmdDb.Parameters.Add("@POSKitItemExcludeCreated", System.Data.SqlDbType.DateTime).Value = System.DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@POSKitItemExcludeCreated", System.Data.SqlDbType.DateTime).Value = dtPOSKitItemExcludeCreated
                    End If
                    If dtPOSKitItemExcludeModified.HasValue = False Then
                        cmdDb.Parameters.Add("@POSKitItemExcludeModified", System.Data.SqlDbType.DateTime).Value = System.DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@POSKitItemExcludeModified", System.Data.SqlDbType.DateTime).Value = dtPOSKitItemExcludeModified
                    End If

                    ' A single INSERT is atomic, so on failure this statement leaves no partial
                    ' row behind.
                    cmdDb.ExecuteNonQuery()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPOSKitItemExclude.Insert: Error inserting record to table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub   ' clsDbPOSKitItemExclude.Insert() 


    ' Function clsDbPOSKitItemExclude.InsertAutoKeys() 
    ' Insert record and set any Auto-Increment primary keys to a new value retrieved from the data source
    ' ===========================================
    Friend Shared Sub InsertAutoKeys( _
        scConnection As System.Data.SqlClient.SqlConnection, _
        stTransaction As System.Data.SqlClient.SqlTransaction, _
        drRow As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude _
    )
        ' Runs on the caller's connection and transaction like the Insert overloads; if that
        ' transaction is later rolled back, drRow still holds the generated ID of a row that no
        ' longer exists.
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "INSERT INTO [POSKitItemExclude] " & _
                    "([POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified]) " & _
                    "VALUES " & _
                    "(@POSKitItemExcludeID, @POSKitItemID, @ProductCode, @POSKitItemExcludeIsActive, @POSKitItemExcludeCreated, @POSKitItemExcludeModified)"

                ' A fresh Guid stands in for a database-generated key: whatever
                ' POSKitItemExcludeID the row held before is ignored and later replaced.
                Dim guidTemp As Guid = Guid.NewGuid

                Using cmdDb As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdDb.CommandTimeout = 5
                    cmdDb.Parameters.Add("@POSKitItemExcludeID", System.Data.SqlDbType.UniqueIdentifier).Value = guidTemp
                    ' Row values are passed through unconverted, so a DBNull in the row stores
                    ' NULL, and any other value must convert to the parameter's SqlDbType when the
                    ' command runs, or the insert fails.
                    cmdDb.Parameters.Add("@POSKitItemID", System.Data.SqlDbType.UniqueIdentifier).Value = drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemID)
                    cmdDb.Parameters.Add("@ProductCode", System.Data.SqlDbType.NVarChar).Value = drRow(clsDbPOSKitItemExclude.FieldNameProductCode)
                    cmdDb.Parameters.Add("@POSKitItemExcludeIsActive", System.Data.SqlDbType.Bit).Value = drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemExcludeIsActive)
                    cmdDb.Parameters.Add("@POSKitItemExcludeCreated", System.Data.SqlDbType.DateTime).Value = drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemExcludeCreated)
                    cmdDb.Parameters.Add("@POSKitItemExcludeModified", System.Data.SqlDbType.DateTime).Value = drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemExcludeModified)

                    ' The generated key is written back to drRow only after this call returns, so
                    ' a failed insert leaves the row's previous ID untouched.
                    cmdDb.ExecuteNonQuery()

                    ' Store the new ID for POSKitItemExcludeID in the data row
                    drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemExcludeID) = guidTemp

                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                ' The message names InsertAutoKeys so that logs can tell this path apart from the
                ' plain inserts.
                Throw New System.ApplicationException("clsDbPOSKitItemExclude.InsertAutoKeys: Error inserting record to table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub   ' clsDbPOSKitItemExclude.InsertAutoKeys() 


    ' Function clsDbPOSKitItemExclude.InsertManualKeys() 
    ' Insert a record with values from the supplied data row
    ' ===========================================
    Friend Overloads Shared Sub InsertManualKeys( _
        scConnection As System.Data.SqlClient.SqlConnection, _
        stTransaction As System.Data.SqlClient.SqlTransaction, _
        drRow As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude _
    )
        ' Counterpart of InsertAutoKeys for rows that already carry their key: drRow is only read,
        ' so a rollback of the caller's transaction leaves it unchanged.
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "INSERT INTO [POSKitItemExclude] " & _
                    "([POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified]) " & _
                    "VALUES " & _
                    "(@POSKitItemExcludeID, @POSKitItemID, @ProductCode, @POSKitItemExcludeIsActive, @POSKitItemExcludeCreated, @POSKitItemExcludeModified)"

                Using cmdDb As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdDb.CommandTimeout = 5
                    ' The key is read from the row itself and used as is, so the caller must set
                    ' POSKitItemExcludeID before calling; nothing is generated or written back.
                    cmdDb.Parameters.Add("@POSKitItemExcludeID", System.Data.SqlDbType.UniqueIdentifier).Value = drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemExcludeID)
                    cmdDb.Parameters.Add("@POSKitItemID", System.Data.SqlDbType.UniqueIdentifier).Value = drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemID)
                    cmdDb.Parameters.Add("@ProductCode", System.Data.SqlDbType.NVarChar).Value = drRow(clsDbPOSKitItemExclude.FieldNameProductCode)
                    cmdDb.Parameters.Add("@POSKitItemExcludeIsActive", System.Data.SqlDbType.Bit).Value = drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemExcludeIsActive)
                    cmdDb.Parameters.Add("@POSKitItemExcludeCreated", System.Data.SqlDbType.DateTime).Value = drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemExcludeCreated)
                    cmdDb.Parameters.Add("@POSKitItemExcludeModified", System.Data.SqlDbType.DateTime).Value = drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemExcludeModified)

                    ' As with the other inserts, a key or constraint violation surfaces here as a
                    ' SqlException and is wrapped below.
                    cmdDb.ExecuteNonQuery()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPOSKitItemExclude.Insert: Error inserting record to table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub   ' clsDbPOSKitItemExclude.InsertManualKeys() 

    ' Function clsDbPOSKitItemExclude.Update() 
    ' Update a record with specified values
    ' ===========================================
    Friend Overloads Shared Sub Update( _
        guidPOSKitItemExcludeID As System.Guid, _
        guidPOSKitItemID As System.Nullable(Of System.Guid), _
        strProductCode As System.String, _
        blnPOSKitItemExcludeIsActive As System.Nullable(Of System.Boolean), _
        dtPOSKitItemExcludeCreated As System.Nullable(Of System.DateTime), _
        dtPOSKitItemExcludeModified As System.Nullable(Of System.DateTime) _
    )
        Using objTrace As New modPerformance.TraceObject
            Try

                ' The WHERE clause matches on the primary key alone, and every other column is
                ' overwritten, including POSKitItemExcludeCreated; callers must therefore pass
                ' current values for the columns they mean to keep, since Nothing sets them to
                ' NULL.
                Dim strSQL As String = "UPDATE [POSKitItemExclude] SET [POSKitItemID] = @POSKitItemID, [ProductCode] = @ProductCode, [POSKitItemExcludeIsActive] = @POSKitItemExcludeIsActive, [POSKitItemExcludeCreated] = @POSKitItemExcludeCreated, [POSKitItemExcludeModified] = @POSKitItemExcludeModified WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"

                ' A new connection is opened for each call and no transaction is attached, so the
                ' update commits on its own and is unaffected by any transaction the caller holds
                ' on another connection.
                Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdDb As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                        ' The five-second limit also covers time spent waiting for locks, so an
                        ' update blocked by another open transaction fails after five seconds
                        ' instead of waiting.
                        cmdDb.CommandTimeout = 5
                        cmdDb.Parameters.Add("@POSKitItemExcludeID", System.Data.SqlDbType.UniqueIdentifier).Value = guidPOSKitItemExcludeID
                        If guidPOSKitItemID.HasValue = False Then
                            cmdDb.Parameters.Add("@POSKitItemID", System.Data.SqlDbType.UniqueIdentifier).Value = System.DBNull.Value
                        Else
                            cmdDb.Parameters.Add("@POSKitItemID", System.Data.SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID
                        End If
                        If strProductCode Is Nothing Then
                            cmdDb.Parameters.Add("@ProductCode", System.Data.SqlDbType.NVarChar).Value = System.DBNull.Value
                        Else
                            cmdDb.Parameters.Add("@ProductCode", System.Data.SqlDbType.NVarChar).Value = strProductCode
                        End If
                        If blnPOSKitItemExcludeIsActive.HasValue = False Then
                            cmdDb.Parameters.Add("@POSKitItemExcludeIsActive", System.Data.SqlDbType.Bit).Value = System.DBNull.Value
                        Else
                            cmdDb.Parameters.Add("@POSKitItemExcludeIsActive", System.Data.SqlDbType.Bit).Value = blnPOSKitItemExcludeIsActive
                        End If
                        If dtPOSKitItemExcludeCreated.HasValue = False Then
                            cmdDb.Parameters.Add("@POSKitItemExcludeCreated", System.Data.SqlDbType.DateTime).Value = System.DBNull.Value
                        Else
                            cmdDb.Parameters.Add("@POSKitItemExcludeCreated", System.Data.SqlDbType.DateTime).Value = dtPOSKitItemExcludeCreated
                        End If
                        If dtPOSKitItemExcludeModified.HasValue = False Then
                            cmdDb.Parameters.Add("@POSKitItemExcludeModified", System.Data.SqlDbType.DateTime).Value = System.DBNull.Value
                        Else
                            cmdDb.Parameters.Add("@POSKitItemExcludeModified", System.Data.SqlDbType.DateTime).Value = dtPOSKitItemExcludeModified
                        End If

                        ' The affected-row count is discarded: an ID that matches no row changes
                        ' nothing and raises no error.
                        cmdDb.ExecuteNonQuery()

                    End Using
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                ' Errors from opening the connection, such as a bad connection string or an
                ' unreachable server, are wrapped here as well, because Open sits inside the Try.
                Throw New System.ApplicationException("clsDbPOSKitItemExclude.Update: Error updating record in table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try

        End Using
    End Sub


    ' Function clsDbPOSKitItemExclude.Update() 
    ' Update a record from values from the supplied data row
    ' ===========================================
    Friend Overloads Shared Sub Update( _
        drRow As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude _
    )
        Using objTrace As New modPerformance.TraceObject
            Try
                ' drRow supplies both the key used in WHERE and every new value, so the row's
                ' POSKitItemExcludeID must identify the stored record; the other columns are
                ' replaced wholesale, as in the typed overload.
                Dim strSQL As String = "UPDATE [POSKitItemExclude] SET [POSKitItemID] = @POSKitItemID, [ProductCode] = @ProductCode, [POSKitItemExcludeIsActive] = @POSKitItemExcludeIsActive, [POSKitItemExcludeCreated] = @POSKitItemExcludeCreated, [POSKitItemExcludeModified] = @POSKitItemExcludeModified WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"

                Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdDb As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                        cmdDb.CommandTimeout = 5
                        ' Row values are sent unconverted, with DBNull becoming NULL; a DBNull key
                        ' matches no row, because comparing with NULL is never true in SQL.
                        cmdDb.Parameters.Add("@POSKitItemExcludeID", System.Data.SqlDbType.UniqueIdentifier).Value = drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemExcludeID)
                        cmdDb.Parameters.Add("@POSKitItemID", System.Data.SqlDbType.UniqueIdentifier).Value = drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemID)
                        cmdDb.Parameters.Add("@ProductCode", System.Data.SqlDbType.NVarChar).Value = drRow(clsDbPOSKitItemExclude.FieldNameProductCode)
                        cmdDb.Parameters.Add("@POSKitItemExcludeIsActive", System.Data.SqlDbType.Bit).Value = drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemExcludeIsActive)
                        cmdDb.Parameters.Add("@POSKitItemExcludeCreated", System.Data.SqlDbType.DateTime).Value = drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemExcludeCreated)
                        cmdDb.Parameters.Add("@POSKitItemExcludeModified", System.Data.SqlDbType.DateTime).Value = drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemExcludeModified)

                        cmdDb.ExecuteNonQuery()

                    End Using
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPOSKitItemExclude.Update: Error updating record in table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try

        End Using
    End Sub


    ' Sub clsDbPOSKitItemExclude.Update() 
    ' Update a single field for the specified record
    ' ===========================================
    Friend Overloads Shared Sub Update( _
        guidPOSKitItemExcludeID As System.Guid, _
        ParamArray aspParams() As System.Data.SqlClient.SqlParameter _
    )
        Using objTrace As New modPerformance.TraceObject
            ' Builds the SET list at run time from the caller's parameters, so only the named
            ' columns change and all other columns keep their stored values.
            Dim strSQL As String
            Dim listFields As New System.Collections.Generic.List(Of String)
            Try
                ' Each parameter name must be a column name prefixed with @, because the column is
                ' derived from the name itself.
                For Each spCurrent As System.Data.SqlClient.SqlParameter In aspParams
                    ' A name without @ stops the whole update before any connection is opened; the
                    ' ApplicationException raised here is caught below and wrapped a second time.
                    If Not spCurrent.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    ' TrimStart strips the leading @ characters to form the bracketed column name,
                    ' while the placeholder keeps the full parameter name; @ProductCode yields
                    ' "[ProductCode] = @ProductCode".
                    listFields.Add("[" & spCurrent.ParameterName.TrimStart(New Char() {CType("@", Char)}) & "] = " & spCurrent.ParameterName)
                Next
                ' For @ProductCode and @POSKitItemExcludeIsActive the text becomes UPDATE
                ' [POSKitItemExclude] SET [ProductCode] = @ProductCode,
                ' [POSKitItemExcludeIsActive] = @POSKitItemExcludeIsActive WHERE
                ' [POSKitItemExcludeID] = @POSKitItemExcludeID; at least one parameter is needed
                ' for a SET list to exist.
                strSQL = "UPDATE [POSKitItemExclude] SET " & String.Join(", ", listFields.ToArray) & " WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"

                Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdDb As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                        cmdDb.CommandTimeout = 5
                        ' The method adds the key parameter itself, so callers pass only the
                        ' columns they want to change.
                        cmdDb.Parameters.Add("@POSKitItemExcludeID", System.Data.SqlDbType.UniqueIdentifier).Value = guidPOSKitItemExcludeID
                        ' The caller's SqlParameter objects are attached as they are, so their own
                        ' SqlDbType and Value decide how each column is written; ADO.NET lets a
                        ' parameter belong to only one collection at a time, so adding the same
                        ' objects to another command afterwards fails.
                        cmdDb.Parameters.AddRange(aspParams)
                        cmdDb.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                ' Failures in the name check, on Open or in the SQL all end here, wrapped in the
                ' same message as the other Update overloads.
                Throw New System.ApplicationException("clsDbPOSKitItemExclude.Update: Error updating record in table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ' Function clsDbPOSKitItemExclude.Update() 
    ' Update a record with specified values
    ' ===========================================
    Friend Overloads Shared Sub Update( _
        scConnection As System.Data.SqlClient.SqlConnection, _
        guidPOSKitItemExcludeID As System.Guid, _
        guidPOSKitItemID As System.Nullable(Of System.Guid), _
        strProductCode As System.String, _
        blnPOSKitItemExcludeIsActive As System.Nullable(Of System.Boolean), _
        dtPOSKitItemExcludeCreated As System.Nullable(Of System.DateTime), _
        dtPOSKitItemExcludeModified As System.Nullable(Of System.DateTime) _
    )
        ' Uses the caller's connection but creates the command without a transaction, so the
        ' connection must already be open, and SqlClient refuses to run the command if that
        ' connection has a pending local transaction.
        Using objTrace As New modPerformance.TraceObject
            Try
                ' Same full-row overwrite as the self-connecting typed overload: a missing
                ' Nullable or a Nothing string sets its column to NULL.
                Dim strSQL As String = "UPDATE [POSKitItemExclude] SET [POSKitItemID] = @POSKitItemID, [ProductCode] = @ProductCode, [POSKitItemExcludeIsActive] = @POSKitItemExcludeIsActive, [POSKitItemExcludeCreated] = @POSKitItemExcludeCreated, [POSKitItemExcludeModified] = @POSKitItemExcludeModified WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"

                Using cmdDb As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    cmdDb.CommandTimeout = 5
                    cmdDb.Parameters.Add("@POSKitItemExcludeID", System.Data.SqlDbType.UniqueIdentifier).Value = guidPOSKitItemExcludeID
                    If guidPOSKitItemID.HasValue = False Then
                        cmdDb.Parameters.Add("@POSKitItemID", System.Data.SqlDbType.UniqueIdentifier).Value = System.DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@POSKitItemID", System.Data.SqlDbType.UniqueIdentifier).Value = guidPOSKitItemID
                    End If
                    If strProductCode Is Nothing Then
                        cmdDb.Parameters.Add("@ProductCode", System.Data.SqlDbType.NVarChar).Value = System.DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@ProductCode", System.Data.SqlDbType.NVarChar).Value = strProductCode
                    End If
                    If blnPOSKitItemExcludeIsActive.HasValue = False Then
                        cmdDb.Parameters.Add("@POSKitItemExcludeIsActive", System.Data.SqlDbType.Bit).Value = System.DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@POSKitItemExcludeIsActive", System.Data.SqlDbType.Bit).Value = blnPOSKitItemExcludeIsActive
                    End If
                    If dtPOSKitItemExcludeCreated.HasValue = False Then
                        cmdDb.Parameters.Add("@POSKitItemExcludeCreated", System.Data.SqlDbType.DateTime).Value = System.DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@POSKitItemExcludeCreated", System.Data.SqlDbType.DateTime).Value = dtPOSKitItemExcludeCreated
                    End If
                    If dtPOSKitItemExcludeModified.HasValue = False Then
                        cmdDb.Parameters.Add("@POSKitItemExcludeModified", System.Data.SqlDbType.DateTime).Value = System.DBNull.Value
                    Else
                        cmdDb.Parameters.Add("@POSKitItemExcludeModified", System.Data.SqlDbType.DateTime).Value = dtPOSKitItemExcludeModified
                    End If

                    ' The connection is left open afterwards, so the caller can reuse it for
                    ' further commands and remains responsible for closing it.
                    cmdDb.ExecuteNonQuery()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                ' Because no new connection is opened here, a closed or broken caller connection
                ' fails at ExecuteNonQuery and is wrapped with the same message.
                Throw New System.ApplicationException("clsDbPOSKitItemExclude.Update: Error updating record in table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' Function clsDbPOSKitItemExclude.Update() 
    ' Update a record from values from the supplied data row
    ' ===========================================
    Friend Overloads Shared Sub Update( _
        scConnection As System.Data.SqlClient.SqlConnection, _
        drRow As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude _
    )
        ' Row-based counterpart of the overload above: the key and all new values come from drRow,
        ' and the caller's connection stays open afterwards.
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "UPDATE [POSKitItemExclude] SET [POSKitItemID] = @POSKitItemID, [ProductCode] = @ProductCode, [POSKitItemExcludeIsActive] = @POSKitItemExcludeIsActive, [POSKitItemExcludeCreated] = @POSKitItemExcludeCreated, [POSKitItemExcludeModified] = @POSKitItemExcludeModified WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"

                Using cmdDb As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    cmdDb.CommandTimeout = 5
                    ' The key must already be in drRow; an ID that matches nothing updates no row,
                    ' and this is not reported, since the row count is ignored.
                    cmdDb.Parameters.Add("@POSKitItemExcludeID", System.Data.SqlDbType.UniqueIdentifier).Value = drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemExcludeID)
                    cmdDb.Parameters.Add("@POSKitItemID", System.Data.SqlDbType.UniqueIdentifier).Value = drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemID)
                    cmdDb.Parameters.Add("@ProductCode", System.Data.SqlDbType.NVarChar).Value = drRow(clsDbPOSKitItemExclude.FieldNameProductCode)
                    cmdDb.Parameters.Add("@POSKitItemExcludeIsActive", System.Data.SqlDbType.Bit).Value = drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemExcludeIsActive)
                    cmdDb.Parameters.Add("@POSKitItemExcludeCreated", System.Data.SqlDbType.DateTime).Value = drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemExcludeCreated)
                    cmdDb.Parameters.Add("@POSKitItemExcludeModified", System.Data.SqlDbType.DateTime).Value = drRow(clsDbPOSKitItemExclude.FieldNamePOSKitItemExcludeModified)

                    ' Any value in drRow that cannot convert to its parameter's SqlDbType fails
                    ' here and is wrapped below as an update error.
                    cmdDb.ExecuteNonQuery()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPOSKitItemExclude.Update: Error updating record in table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


End Class
