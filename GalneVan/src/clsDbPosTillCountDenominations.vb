' Stores and changes rows of the PosTillCountDenominations table, where each row is a denomination
' with a name, a decimal value and a sort index, keyed by an integer DenominationID. Insert comes
' in three connection modes: it opens its own connection from g_strConnectionString, runs on a
' connection the caller supplies, or also joins the caller's transaction. Each mode has a variant
' where the database assigns the key and it is read back with SELECT @@Identity, and a variant
' that writes a key the caller gives. Row-based variants read and write columns through the
' field-name constants. Every method traces failures and wraps them in an ApplicationException,
' except thread aborts, which are rethrown unchanged.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosTillCountDenominations
#Region "Fields"

    ''' <summary>
    ''' Column names double as the keys used to index drRow in the row-based methods, so each must
    ''' match both the table column and the row's field name exactly.
    ''' </summary>
    Public Const FieldNameDenominationID As String = "DenominationID"
    ''' <summary>
    ''' Each FieldType constant gives the SQL type of the column named just above it; the parameters
    ''' below use the same SqlDbType values directly.
    ''' </summary>
    Public Const FieldTypeDenominationID As SqlDbType = SqlDbType.Int

    ''' <summary>
    ''' Name is written as NVarChar with no size, so the parameter's size comes from the value that
    ''' is passed in.
    ''' </summary>
    Public Const FieldNameName As String = "Name"
    Public Const FieldTypeName As SqlDbType = SqlDbType.NVarChar

    ''' <summary>
    ''' Value is sent as Decimal with no precision or scale set on the parameter.
    ''' </summary>
    Public Const FieldNameValue As String = "Value"
    Public Const FieldTypeValue As SqlDbType = SqlDbType.Decimal

    ''' <summary>
    ''' SortIndex is stored as given; nothing here checks it for range or uniqueness.
    ''' </summary>
    Public Const FieldNameSortIndex As String = "SortIndex"
    Public Const FieldTypeSortIndex As SqlDbType = SqlDbType.Int

#End Region

#Region "Methods (insert)"

    Friend Shared Function Insert(strName As String, decValue As Decimal, intSortIndex As Integer) As Integer
        Using objTraceObject As New TraceObject
            Try
                ' DenominationID is left out of the column list so that the database supplies it.
                Const strSql As String = "INSERT INTO [PosTillCountDenominations] ([Name], [Value], [SortIndex]) VALUES (@Name, @Value, @SortIndex)"
                ' The method owns this connection, which is opened here and disposed at End Using
                ' whether or not an error occurs.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        ' CommandTimeout is in seconds, so a statement that runs past one minute
                        ' fails and is wrapped below.
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                        scCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = decValue
                        scCommand.Parameters.Add("@SortIndex", SqlDbType.Int).Value = intSortIndex
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' Runs right after the insert on the same connection, so @@Identity gives the
                    ' last identity value made in this session. If it ran on a new connection, it
                    ' would not see this insert.
                    Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                        scCommand.CommandTimeout = 60
                        ' @@Identity comes back as a numeric value, so CInt narrows it to Integer.
                        ' For example, a key of 42 arrives as 42D and is returned as 42.
                        Insert = CInt(scCommand.ExecuteScalar())
                    End Using
                    ' Close runs only on success; if an exception is thrown, the Using block's
                    ' dispose still closes the connection.
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Thread aborts are traced and then rethrown as they are, so callers see the abort
                ' itself and not an ApplicationException.
                objTraceObject.Exception(ex)
                '   Don't alert to this exception, just rethrow (this is VBs equivalent to Response.End)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                ' Other failures are wrapped with the method and table name, and the original is
                ' kept as InnerException so the SQL error stays reachable.
                Throw New ApplicationException("clsDbPosTillCountDenominations.Insert: Error inserting record to table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Inserts a row with a DenominationID the caller supplies and returns nothing, because the key
    ''' is already known. A duplicate key is rejected by the database and surfaces as the wrapped
    ''' exception.
    ''' </summary>
    Friend Shared Sub Insert(intDenominationID As Integer, strName As String, decValue As Decimal, intSortIndex As Integer)
        Using objTraceObject As New TraceObject
            Try
                ' DenominationID is listed here, unlike in the auto-key insert, so the caller's
                ' value is written as given.
                Const strSql As String = "INSERT INTO [PosTillCountDenominations] ([DenominationID], [Name], [Value], [SortIndex]) VALUES (@DenominationID, @Name, @Value, @SortIndex)"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = intDenominationID
                        scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                        scCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = decValue
                        scCommand.Parameters.Add("@SortIndex", SqlDbType.Int).Value = intSortIndex
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                '   Don't alert to this exception, just rethrow (this is VBs equivalent to Response.End)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Insert: Error inserting record to table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based auto-key insert: Name, Value and SortIndex are read from drRow, and the key the
    ''' database assigns is written back into drRow's DenominationID field, so the caller's row
    ''' object carries the new key after the call.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(drRow As clsDbPosTillCountDenominations.clsDrPosTillCountDenominations)
        Using objTraceObject As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosTillCountDenominations] ([Name], [Value], [SortIndex]) VALUES (@Name, @Value, @SortIndex)"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' drRow values are passed as Object straight into the parameters, so their
                        ' runtime types must convert to the declared SqlDbType when the command
                        ' runs.
                        scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
                        scCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = drRow(FieldNameValue)
                        scCommand.Parameters.Add("@SortIndex", SqlDbType.Int).Value = drRow(FieldNameSortIndex)
                        scCommand.ExecuteNonQuery()
                    End Using
                    Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                        scCommand.CommandTimeout = 60
                        ' The raw ExecuteScalar result is stored without CInt, so the row receives
                        ' the numeric object that @@Identity returns.
                        drRow(FieldNameDenominationID) = scCommand.ExecuteScalar()
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                '   Don't alert to this exception, just rethrow (this is VBs equivalent to Response.End)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.InsertAutoKeys: Error inserting record to table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based manual-key insert: every column, including DenominationID, comes from drRow, and
    ''' nothing is written back to the row.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(drRow As clsDbPosTillCountDenominations.clsDrPosTillCountDenominations)
        Using objTraceObject As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosTillCountDenominations] ([DenominationID], [Name], [Value], [SortIndex]) VALUES (@DenominationID, @Name, @Value, @SortIndex)"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key is read from the row, so the caller must set DenominationID
                        ' before calling this method.
                        scCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = drRow(FieldNameDenominationID)
                        scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
                        scCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = drRow(FieldNameValue)
                        scCommand.Parameters.Add("@SortIndex", SqlDbType.Int).Value = drRow(FieldNameSortIndex)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                '   Don't alert to this exception, just rethrow (this is VBs equivalent to Response.End)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Insert: Error inserting record to table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same as the first Insert, but it runs on the caller's connection, which must already be
    ''' open. The method never opens or closes it, so its lifetime stays with the caller.
    ''' </summary>
    Friend Shared Function Insert(scConnection As SqlConnection, strName As String, decValue As Decimal, intSortIndex As Integer) As Integer
        Using objTraceObject As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosTillCountDenominations] ([Name], [Value], [SortIndex]) VALUES (@Name, @Value, @SortIndex)"
                ' The command is disposed here, but scConnection stays open for the caller to
                ' reuse.
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    scCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = decValue
                    scCommand.Parameters.Add("@SortIndex", SqlDbType.Int).Value = intSortIndex
                    scCommand.ExecuteNonQuery()
                End Using
                ' Running on the caller's connection keeps the insert and the identity read in the
                ' same session, so @@Identity refers to this insert.
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                    scCommand.CommandTimeout = 60
                    Insert = CInt(scCommand.ExecuteScalar())
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                '   Don't alert to this exception, just rethrow (this is VBs equivalent to Response.End)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Insert: Error inserting record to table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Manual-key insert on a connection the caller owns and keeps open; the method does no
    ''' connection handling of its own.
    ''' </summary>
    Friend Shared Sub Insert(scConnection As SqlConnection, intDenominationID As Integer, strName As String, decValue As Decimal, intSortIndex As Integer)
        Using objTraceObject As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosTillCountDenominations] ([DenominationID], [Name], [Value], [SortIndex]) VALUES (@DenominationID, @Name, @Value, @SortIndex)"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = intDenominationID
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    scCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = decValue
                    scCommand.Parameters.Add("@SortIndex", SqlDbType.Int).Value = intSortIndex
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                '   Don't alert to this exception, just rethrow (this is VBs equivalent to Response.End)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Insert: Error inserting record to table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based auto-key insert on the caller's open connection; the assigned key is written back
    ''' into drRow just as in the self-connecting version.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(scConnection As SqlConnection, drRow As clsDbPosTillCountDenominations.clsDrPosTillCountDenominations)
        Using objTraceObject As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosTillCountDenominations] ([Name], [Value], [SortIndex]) VALUES (@Name, @Value, @SortIndex)"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
                    scCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = drRow(FieldNameValue)
                    scCommand.Parameters.Add("@SortIndex", SqlDbType.Int).Value = drRow(FieldNameSortIndex)
                    scCommand.ExecuteNonQuery()
                End Using
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection)
                    scCommand.CommandTimeout = 60
                    ' The key lands in drRow only if both statements succeed; if the insert fails,
                    ' the row's DenominationID is left unchanged.
                    drRow(FieldNameDenominationID) = scCommand.ExecuteScalar()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                '   Don't alert to this exception, just rethrow (this is VBs equivalent to Response.End)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.InsertAutoKeys: Error inserting record to table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based manual-key insert on the caller's open connection; drRow must already hold
    ''' DenominationID.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(scConnection As SqlConnection, drRow As clsDbPosTillCountDenominations.clsDrPosTillCountDenominations)
        Using objTraceObject As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosTillCountDenominations] ([DenominationID], [Name], [Value], [SortIndex]) VALUES (@DenominationID, @Name, @Value, @SortIndex)"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = drRow(FieldNameDenominationID)
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
                    scCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = drRow(FieldNameValue)
                    scCommand.Parameters.Add("@SortIndex", SqlDbType.Int).Value = drRow(FieldNameSortIndex)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                '   Don't alert to this exception, just rethrow (this is VBs equivalent to Response.End)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Insert: Error inserting record to table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Auto-key insert that runs inside the caller's transaction. Both the insert and the identity
    ''' read are enlisted, so the new row and its key become permanent only when the caller commits.
    ''' </summary>
    Friend Shared Function Insert(scConnection As SqlConnection, stTransaction As SqlTransaction, strName As String, decValue As Decimal, intSortIndex As Integer) As Integer
        Using objTraceObject As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosTillCountDenominations] ([Name], [Value], [SortIndex]) VALUES (@Name, @Value, @SortIndex)"
                ' SqlClient requires any command on a connection with a pending transaction to
                ' carry that transaction, so both commands here are given stTransaction.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    scCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = decValue
                    scCommand.Parameters.Add("@SortIndex", SqlDbType.Int).Value = intSortIndex
                    scCommand.ExecuteNonQuery()
                End Using
                ' The identity read must join the same transaction as the insert. Otherwise
                ' SqlClient refuses to run it on a connection that has a transaction pending.
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' If the caller later rolls back, the row is removed, but the key returned
                    ' here stays in the caller's hands.
                    Insert = CInt(scCommand.ExecuteScalar())
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                '   Don't alert to this exception, just rethrow (this is VBs equivalent to Response.End)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Insert: Error inserting record to table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Manual-key insert inside the caller's transaction; commit and rollback are left to the
    ''' caller.
    ''' </summary>
    Friend Shared Sub Insert(scConnection As SqlConnection, stTransaction As SqlTransaction, intDenominationID As Integer, strName As String, decValue As Decimal, intSortIndex As Integer)
        Using objTraceObject As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosTillCountDenominations] ([DenominationID], [Name], [Value], [SortIndex]) VALUES (@DenominationID, @Name, @Value, @SortIndex)"
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = intDenominationID
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    scCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = decValue
                    scCommand.Parameters.Add("@SortIndex", SqlDbType.Int).Value = intSortIndex
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                '   Don't alert to this exception, just rethrow (this is VBs equivalent to Response.End)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Insert: Error inserting record to table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based auto-key insert inside the caller's transaction; drRow receives the new key even
    ''' though the row is not yet committed.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDbPosTillCountDenominations.clsDrPosTillCountDenominations)
        Using objTraceObject As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosTillCountDenominations] ([Name], [Value], [SortIndex]) VALUES (@Name, @Value, @SortIndex)"
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
                    scCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = drRow(FieldNameValue)
                    scCommand.Parameters.Add("@SortIndex", SqlDbType.Int).Value = drRow(FieldNameSortIndex)
                    scCommand.ExecuteNonQuery()
                End Using
                Using scCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' A rollback after this point leaves drRow holding a key for a row that no
                    ' longer exists.
                    drRow(FieldNameDenominationID) = scCommand.ExecuteScalar()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                '   Don't alert to this exception, just rethrow (this is VBs equivalent to Response.End)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.InsertAutoKeys: Error inserting record to table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based manual-key insert inside the caller's transaction, with DenominationID taken from
    ''' drRow.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDbPosTillCountDenominations.clsDrPosTillCountDenominations)
        Using objTraceObject As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosTillCountDenominations] ([DenominationID], [Name], [Value], [SortIndex]) VALUES (@DenominationID, @Name, @Value, @SortIndex)"
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = drRow(FieldNameDenominationID)
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
                    scCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = drRow(FieldNameValue)
                    scCommand.Parameters.Add("@SortIndex", SqlDbType.Int).Value = drRow(FieldNameSortIndex)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                '   Don't alert to this exception, just rethrow (this is VBs equivalent to Response.End)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Insert: Error inserting record to table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Methods (update)"

    ''' <summary>
    ''' Rewrites Name, Value and SortIndex for the row whose key matches intDenominationID. If no
    ''' row matches, the update affects zero rows and no error is raised, because the affected-row
    ''' count from ExecuteNonQuery is ignored.
    ''' </summary>
    Friend Shared Sub Update(intDenominationID As Integer, strName As String, decValue As Decimal, intSortIndex As Integer)
        Using objTraceObject As New TraceObject
            Try
                ' Only DenominationID appears in the WHERE clause, so it is never changed by this
                ' statement.
                Const strSql As String = "UPDATE [PosTillCountDenominations] SET [Name] = @Name, [Value] = @Value, [SortIndex] = @SortIndex WHERE [DenominationID] = @DenominationID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = intDenominationID
                        scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                        scCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = decValue
                        scCommand.Parameters.Add("@SortIndex", SqlDbType.Int).Value = intSortIndex
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                '   Don't alert to this exception, just rethrow (this is VBs equivalent to Response.End)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Update: Error updating record in table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based full update: every column value, including the key in the WHERE clause, comes from
    ''' drRow, so the key identifies the row to change.
    ''' </summary>
    Friend Shared Sub Update(drRow As clsDbPosTillCountDenominations.clsDrPosTillCountDenominations)
        Using objTraceObject As New TraceObject
            Try
                Const strSql As String = "UPDATE [PosTillCountDenominations] SET [Name] = @Name, [Value] = @Value, [SortIndex] = @SortIndex WHERE [DenominationID] = @DenominationID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key is taken from the row, so changing DenominationID in drRow
                        ' before this call points the update at a different row.
                        scCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = drRow(FieldNameDenominationID)
                        scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow(FieldNameName)
                        scCommand.Parameters.Add("@Value", SqlDbType.Decimal).Value = drRow(FieldNameValue)
                        scCommand.Parameters.Add("@SortIndex", SqlDbType.Int).Value = drRow(FieldNameSortIndex)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                '   Don't alert to this exception, just rethrow (this is VBs equivalent to Response.End)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCountDenominations.Update: Error updating record in table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Partial update: only the columns named by aspParams are changed. Each parameter name minus
    ''' its leading @ must equal a column name, because it becomes both the column and the
    ''' placeholder in the SET clause.
    ''' </summary>
    Friend Shared Sub Update(intDenominationID As Integer, ParamArray aspParams As SqlParameter())
        Using objTraceObject As New TraceObject
            Dim strSql As String
            ' aList gathers one "[Column] = @Column" fragment per parameter, in the order the
            ' caller passes them.
            Dim aList As New List(Of String)
            Try
                '   Build command string
                For Each p As SqlParameter In aspParams
                    ' Names without @ are rejected before any SQL is built. Because the check is
                    ' inside the Try, the error is traced and wrapped like any database failure.
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    ' For example, a parameter named @SortIndex yields "[SortIndex] = @SortIndex".
                    aList.Add("[" & p.ParameterName.TrimStart("@"c) & "] = " & p.ParameterName)
                Next
                ' For parameters @Name and @Value, the text becomes "UPDATE
                ' [PosTillCountDenominations] SET [Name] = @Name, [Value] = @Value WHERE
                ' [DenominationID] = @DenominationID". With no parameters the SET list is empty,
                ' the server rejects the statement, and the error is wrapped.
                strSql = "UPDATE [PosTillCountDenominations] SET " & String.Join(", ", aList.ToArray) & " WHERE [DenominationID] = @DenominationID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key parameter is added before the caller's parameters, so passing a
                        ' parameter named @DenominationID as well adds a second parameter with the
                        ' same name.
                        scCommand.Parameters.Add("@DenominationID", SqlDbType.Int).Value = intDenominationID
                        ' The caller's SqlParameter objects are added to this command's collection
                        ' as they are, so they carry the types and values the caller set.
                        scCommand.Parameters.AddRange(aspParams)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                '   Don't alert to this exception, just rethrow (this is VBs equivalent to Response.End)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                ' Failures while building the statement and while running it are both reported
                ' with this Update message.
                Throw New ApplicationException("clsDbPosTillCountDenominations.Update: Error updating record in table ""PosTillCountDenominations"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

End Class
