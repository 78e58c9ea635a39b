' Writes rows to the PosKitItemExclude SQL Server table with parameterized INSERT and UPDATE
' statements. Each operation comes in three shapes: one opens its own connection from
' g_strConnectionString, one runs on a caller's open connection, and one runs on a caller's
' connection inside a caller's transaction. Values come either from typed nullable arguments,
' where a missing value is sent as DBNull, or from a clsDrPosKitItemExclude row indexed by the
' FieldName constants declared here. Every method runs inside a modPerformance.TraceObject and
' reports exceptions to it. A ThreadAbortException is rethrown unchanged, and any other exception
' is wrapped in an ApplicationException carrying the method and table name.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosKitItemExclude

    ''' <summary>
    ''' Primary key column. Both fixed-column updates and the ParamArray update match rows on it in
    ''' their WHERE clause, and no statement here ever SETs it.
    ''' </summary>
    Public Const FieldNamePosKitItemExcludeID As String = "PosKitItemExcludeID"
    Public Const FieldTypePosKitItemExcludeID As SqlDbType = SqlDbType.UniqueIdentifier

    ''' <summary>
    ''' Each Name/Type pair gives a column name and its SqlDbType. The Name constants are also the
    ''' keys the row-based overloads use to read values from a clsDrPosKitItemExclude, so they must
    ''' match that row's column names.
    ''' </summary>
    Public Const FieldNamePosKitItemID As String = "PosKitItemID"
    Public Const FieldTypePosKitItemID As SqlDbType = SqlDbType.UniqueIdentifier

    ''' <summary>
    ''' Bound as NVarChar with no explicit size, so SqlClient infers the parameter size from the
    ''' value it is given.
    ''' </summary>
    Public Const FieldNameProductCode As String = "ProductCode"
    Public Const FieldTypeProductCode As SqlDbType = SqlDbType.NVarChar

    ''' <summary>
    ''' Bit column. The typed overloads accept Boolean?, and a value with no content is stored as
    ''' NULL rather than False.
    ''' </summary>
    Public Const FieldNamePosKitItemExcludeIsActive As String = "PosKitItemExcludeIsActive"
    Public Const FieldTypePosKitItemExcludeIsActive As SqlDbType = SqlDbType.Bit

    ''' <summary>
    ''' The Created and Modified times are not filled in by this code. Callers supply them, and a
    ''' missing value becomes NULL in the table.
    ''' </summary>
    Public Const FieldNamePosKitItemExcludeCreated As String = "PosKitItemExcludeCreated"
    Public Const FieldTypePosKitItemExcludeCreated As SqlDbType = SqlDbType.DateTime

    Public Const FieldNamePosKitItemExcludeModified As String = "PosKitItemExcludeModified"
    Public Const FieldTypePosKitItemExcludeModified As SqlDbType = SqlDbType.DateTime

    ''' <summary>
    ''' Inserts one row on a connection of its own. Only the key is a non-nullable Guid, so it is
    ''' always bound. Each other argument is checked, and an absent value is sent as DBNull.Value.
    ''' For example, guidPosKitItemID = Nothing stores NULL in PosKitItemID.
    ''' </summary>
    Friend Shared Sub Insert _
         ( _
             ByVal guidPosKitItemExcludeID As Guid, _
             ByVal guidPosKitItemID As Guid?, _
             ByVal strProductCode As String, _
             ByVal blnPosKitItemExcludeIsActive As Boolean?, _
             ByVal dtPosKitItemExcludeCreated As Date?, _
             ByVal dtPosKitItemExcludeModified As Date? _
         )

        ' The TraceObject is disposed when this Using block ends, after the Try/Catch. Its scope
        ' therefore covers the whole statement, including the exception handlers that call
        ' trace.Exception.
        Using trace = New modPerformance.TraceObject()

            Try

                Dim strSQL As String
                ' The column list and the VALUES list must stay aligned by position. The
                ' parameters below are bound by name, so the order of the Add calls does not
                ' matter.
                strSQL = "INSERT INTO [PosKitItemExclude] ([PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified]) VALUES (@PosKitItemExcludeID, @PosKitItemID, @ProductCode, @PosKitItemExcludeIsActive, @PosKitItemExcludeCreated, @PosKitItemExcludeModified)"

                ' A new connection is built for each call from the global connection string. The
                ' Using block disposes it even when ExecuteNonQuery throws.
                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' Sixty seconds replaces the SqlCommand default of thirty. A statement
                        ' that runs longer raises a timeout SqlException, which is wrapped below.
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.Add("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemExcludeID
                        ' The check on HasValue picks between DBNull.Value, which makes the column
                        ' SQL NULL, and the actual value.
                        If Not guidPosKitItemID.HasValue Then
                            scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
                        End If
                        ' Only Nothing is turned into NULL here. Any other string is sent exactly
                        ' as given.
                        If strProductCode Is Nothing Then
                            scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                        End If
                        If Not blnPosKitItemExcludeIsActive.HasValue Then
                            scCommand.Parameters.Add("@PosKitItemExcludeIsActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@PosKitItemExcludeIsActive", SqlDbType.Bit).Value = blnPosKitItemExcludeIsActive
                        End If
                        If Not dtPosKitItemExcludeCreated.HasValue Then
                            scCommand.Parameters.Add("@PosKitItemExcludeCreated", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@PosKitItemExcludeCreated", SqlDbType.DateTime).Value = dtPosKitItemExcludeCreated
                        End If
                        If Not dtPosKitItemExcludeModified.HasValue Then
                            scCommand.Parameters.Add("@PosKitItemExcludeModified", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@PosKitItemExcludeModified", SqlDbType.DateTime).Value = dtPosKitItemExcludeModified
                        End If
                        ' The returned rows-affected count is ignored. A duplicate
                        ' PosKitItemExcludeID or a constraint failure surfaces as a SqlException
                        ' and is wrapped below.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' This Close runs only on success. On failure, disposing the connection at End
                    ' Using closes it instead.
                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' This handler must come before the general Exception handler, or the abort would
                ' be wrapped. A bare Throw keeps the original exception and its stack trace.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' The original exception is kept as InnerException, and its message is appended to
                ' a prefix naming the method and table.
                Throw New ApplicationException("clsDbPosKitItemExclude.Insert: Error inserting record to table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Inserts the values held in drRow on a connection of its own. Whatever the row returns for
    ''' each column name is bound unchanged, with no Nothing-to-DBNull mapping, and the key also
    ''' comes from the row rather than from an argument.
    ''' </summary>
    Friend Shared Sub InsertManualKeys _
         ( _
             ByVal drRow As clsDbPosKitItemExclude.clsDrPosKitItemExclude _
         )

        ' The tracing and error handling follow the same pattern as the typed Insert above.
        Using trace = New modPerformance.TraceObject()

            Try

                Dim strSQL As String
                ' The statement is identical to the typed Insert, so the two overloads stay
                ' interchangeable for the same table layout.
                strSQL = "INSERT INTO [PosKitItemExclude] ([PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified]) VALUES (@PosKitItemExcludeID, @PosKitItemID, @ProductCode, @PosKitItemExcludeIsActive, @PosKitItemExcludeCreated, @PosKitItemExcludeModified)"

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Each value is looked up through the FieldName constants. Renaming a
                        ' constant without renaming the row's column breaks that lookup.
                        scCommand.Parameters.Add("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemExcludeID)
                        scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemID)
                        scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                        scCommand.Parameters.Add("@PosKitItemExcludeIsActive", SqlDbType.Bit).Value = drRow(FieldNamePosKitItemExcludeIsActive)
                        scCommand.Parameters.Add("@PosKitItemExcludeCreated", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemExcludeCreated)
                        scCommand.Parameters.Add("@PosKitItemExcludeModified", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemExcludeModified)
                        ' Executed once, and its result is discarded, as in the typed overload.
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' The prefix is shared with Insert, so this message does not by itself show which
                ' overload failed.
                Throw New ApplicationException("clsDbPosKitItemExclude.Insert: Error inserting record to table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Inserts on a caller's connection, which must already be open because this overload never
    ''' calls Open or Close. No transaction is attached. If the caller has a local transaction
    ''' pending on this connection, SqlClient rejects the command, so use the overload that takes
    ''' the transaction in that case.
    ''' </summary>
    Friend Shared Sub Insert _
         ( _
             ByVal scConnection As SqlConnection, _
             ByVal guidPosKitItemExcludeID As Guid, _
             ByVal guidPosKitItemID As Guid?, _
             ByVal strProductCode As String, _
             ByVal blnPosKitItemExcludeIsActive As Boolean?, _
             ByVal dtPosKitItemExcludeCreated As Date?, _
             ByVal dtPosKitItemExcludeModified As Date? _
         )

        ' The trace scope covers only this insert, not the caller's wider use of the connection.
        Using trace = New modPerformance.TraceObject()

            Try

                Dim strSQL As String
                strSQL = "INSERT INTO [PosKitItemExclude] ([PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified]) VALUES (@PosKitItemExcludeID, @PosKitItemID, @ProductCode, @PosKitItemExcludeIsActive, @PosKitItemExcludeCreated, @PosKitItemExcludeModified)"

                ' Only the command is disposed here. The connection is left open and remains the
                ' caller's to close.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemExcludeID
                    ' The null-to-DBNull handling is the same as in the self-connecting Insert.
                    If Not guidPosKitItemID.HasValue Then
                        scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
                    End If
                    If strProductCode Is Nothing Then
                        scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                    End If
                    If Not blnPosKitItemExcludeIsActive.HasValue Then
                        scCommand.Parameters.Add("@PosKitItemExcludeIsActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosKitItemExcludeIsActive", SqlDbType.Bit).Value = blnPosKitItemExcludeIsActive
                    End If
                    If Not dtPosKitItemExcludeCreated.HasValue Then
                        scCommand.Parameters.Add("@PosKitItemExcludeCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosKitItemExcludeCreated", SqlDbType.DateTime).Value = dtPosKitItemExcludeCreated
                    End If
                    If Not dtPosKitItemExcludeModified.HasValue Then
                        scCommand.Parameters.Add("@PosKitItemExcludeModified", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosKitItemExcludeModified", SqlDbType.DateTime).Value = dtPosKitItemExcludeModified
                    End If
                    ' A failure here leaves the caller's connection open and in the caller's
                    ' hands, and the wrapped exception propagates to them.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' The wrapping is the same as the other overloads, so callers catch
                ' ApplicationException whichever variant they use.
                Throw New ApplicationException("clsDbPosKitItemExclude.Insert: Error inserting record to table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' A row-based insert on a caller's already open connection with no transaction. The row's
    ''' values are bound as they are, and the connection is neither opened nor closed here.
    ''' </summary>
    Friend Shared Sub InsertManualKeys _
         ( _
             ByVal scConnection As SqlConnection, _
             ByVal drRow As clsDbPosKitItemExclude.clsDrPosKitItemExclude _
         )

        Using trace = New modPerformance.TraceObject()

            Try

                Dim strSQL As String
                strSQL = "INSERT INTO [PosKitItemExclude] ([PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified]) VALUES (@PosKitItemExcludeID, @PosKitItemID, @ProductCode, @PosKitItemExcludeIsActive, @PosKitItemExcludeCreated, @PosKitItemExcludeModified)"

                ' The command lives only for this call and the connection outlives it.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemExcludeID)
                    scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemID)
                    scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                    scCommand.Parameters.Add("@PosKitItemExcludeIsActive", SqlDbType.Bit).Value = drRow(FieldNamePosKitItemExcludeIsActive)
                    scCommand.Parameters.Add("@PosKitItemExcludeCreated", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemExcludeCreated)
                    scCommand.Parameters.Add("@PosKitItemExcludeModified", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemExcludeModified)
                    ' Runs outside any transaction, so the insert takes effect as soon as this
                    ' statement completes.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.Insert: Error inserting record to table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Inserts inside a caller's transaction. Commit and rollback are left to the caller, so a
    ''' failure here does not undo earlier work. It only throws the wrapped exception, and the
    ''' caller decides whether to roll back.
    ''' </summary>
    Friend Shared Sub Insert _
         ( _
             ByVal scConnection As SqlConnection, _
             ByVal stTransaction As SqlTransaction, _
             ByVal guidPosKitItemExcludeID As Guid, _
             ByVal guidPosKitItemID As Guid?, _
             ByVal strProductCode As String, _
             ByVal blnPosKitItemExcludeIsActive As Boolean?, _
             ByVal dtPosKitItemExcludeCreated As Date?, _
             ByVal dtPosKitItemExcludeModified As Date? _
         )

        ' The trace wraps only this statement, not the transaction as a whole.
        Using trace = New modPerformance.TraceObject()

            Try

                Dim strSQL As String
                strSQL = "INSERT INTO [PosKitItemExclude] ([PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified]) VALUES (@PosKitItemExcludeID, @PosKitItemID, @ProductCode, @PosKitItemExcludeIsActive, @PosKitItemExcludeCreated, @PosKitItemExcludeModified)"

                ' stTransaction must belong to scConnection. Passing both to the constructor
                ' enlists the command, which SqlClient requires while a local transaction is open
                ' on the connection.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemExcludeID
                    ' The same null handling applies, so inside a transaction an absent Guid still
                    ' stores NULL.
                    If Not guidPosKitItemID.HasValue Then
                        scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
                    End If
                    If strProductCode Is Nothing Then
                        scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                    End If
                    If Not blnPosKitItemExcludeIsActive.HasValue Then
                        scCommand.Parameters.Add("@PosKitItemExcludeIsActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosKitItemExcludeIsActive", SqlDbType.Bit).Value = blnPosKitItemExcludeIsActive
                    End If
                    If Not dtPosKitItemExcludeCreated.HasValue Then
                        scCommand.Parameters.Add("@PosKitItemExcludeCreated", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosKitItemExcludeCreated", SqlDbType.DateTime).Value = dtPosKitItemExcludeCreated
                    End If
                    If Not dtPosKitItemExcludeModified.HasValue Then
                        scCommand.Parameters.Add("@PosKitItemExcludeModified", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosKitItemExcludeModified", SqlDbType.DateTime).Value = dtPosKitItemExcludeModified
                    End If
                    ' The inserted row stays uncommitted and visible only within the transaction
                    ' until the caller commits it.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' The wrapped exception is raised while the transaction is still open. The
                ' caller's handler is where any rollback belongs.
                Throw New ApplicationException("clsDbPosKitItemExclude.Insert: Error inserting record to table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' A row-based insert enlisted in a caller's transaction. It combines the row lookup of
    ''' InsertManualKeys with the transaction handling of the Insert overload above.
    ''' </summary>
    Friend Shared Sub InsertManualKeys _
         ( _
             ByVal scConnection As SqlConnection, _
             ByVal stTransaction As SqlTransaction, _
             ByVal drRow As clsDbPosKitItemExclude.clsDrPosKitItemExclude _
         )

        Using trace = New modPerformance.TraceObject()

            Try

                Dim strSQL As String
                strSQL = "INSERT INTO [PosKitItemExclude] ([PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified]) VALUES (@PosKitItemExcludeID, @PosKitItemID, @ProductCode, @PosKitItemExcludeIsActive, @PosKitItemExcludeCreated, @PosKitItemExcludeModified)"

                ' Same enlistment requirement: the transaction must be the one open on
                ' scConnection.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemExcludeID)
                    scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemID)
                    scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                    scCommand.Parameters.Add("@PosKitItemExcludeIsActive", SqlDbType.Bit).Value = drRow(FieldNamePosKitItemExcludeIsActive)
                    scCommand.Parameters.Add("@PosKitItemExcludeCreated", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemExcludeCreated)
                    scCommand.Parameters.Add("@PosKitItemExcludeModified", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemExcludeModified)
                    ' Nothing is committed here. The row becomes durable only when the caller
                    ' commits.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.Insert: Error inserting record to table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Rewrites every non-key column of the row whose PosKitItemExcludeID matches. A Nothing
    ''' argument sets that column to NULL rather than leaving it unchanged. If no row matches,
    ''' nothing changes and no error is raised, because the affected count is ignored.
    ''' </summary>
    Friend Shared Sub Update _
         ( _
             ByVal guidPosKitItemExcludeID As Guid, _
             ByVal guidPosKitItemID As Guid?, _
             ByVal strProductCode As String, _
             ByVal blnPosKitItemExcludeIsActive As Boolean?, _
             ByVal dtPosKitItemExcludeCreated As Date?, _
             ByVal dtPosKitItemExcludeModified As Date? _
         )

        ' Tracing and exception handling are as in Insert, with an Update prefix on the wrapped
        ' message.
        Using trace = New modPerformance.TraceObject()

            Try

                Dim strSQL As String
                ' The key appears only in the WHERE clause, so this statement can never change a
                ' row's ID.
                strSQL = "UPDATE [PosKitItemExclude] SET [PosKitItemID] = @PosKitItemID, [ProductCode] = @ProductCode, [PosKitItemExcludeIsActive] = @PosKitItemExcludeIsActive, [PosKitItemExcludeCreated] = @PosKitItemExcludeCreated, [PosKitItemExcludeModified] = @PosKitItemExcludeModified WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key is the one non-nullable argument, so it is always bound
                        ' directly.
                        scCommand.Parameters.Add("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemExcludeID
                        If Not guidPosKitItemID.HasValue Then
                            scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
                        End If
                        If strProductCode Is Nothing Then
                            scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = strProductCode
                        End If
                        If Not blnPosKitItemExcludeIsActive.HasValue Then
                            scCommand.Parameters.Add("@PosKitItemExcludeIsActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@PosKitItemExcludeIsActive", SqlDbType.Bit).Value = blnPosKitItemExcludeIsActive
                        End If
                        If Not dtPosKitItemExcludeCreated.HasValue Then
                            scCommand.Parameters.Add("@PosKitItemExcludeCreated", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@PosKitItemExcludeCreated", SqlDbType.DateTime).Value = dtPosKitItemExcludeCreated
                        End If
                        If Not dtPosKitItemExcludeModified.HasValue Then
                            scCommand.Parameters.Add("@PosKitItemExcludeModified", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@PosKitItemExcludeModified", SqlDbType.DateTime).Value = dtPosKitItemExcludeModified
                        End If
                        ' Zero, one or more affected rows all return normally, since the count is
                        ' discarded.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' This is the success path only. Disposal at End Using still closes the
                    ' connection if an exception occurs.
                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' The original error is kept as InnerException.
                Throw New ApplicationException("clsDbPosKitItemExclude.Update: Error updating record in table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Updates from a row, using the row's key value to find the target and the row's other values,
    ''' bound as they are, to overwrite all five non-key columns.
    ''' </summary>
    Friend Shared Sub Update _
         ( _
             ByVal drRow As clsDbPosKitItemExclude.clsDrPosKitItemExclude _
         )

        Using trace = New modPerformance.TraceObject()

            Try

                Dim strSQL As String
                ' The statement is identical to the typed Update, so the same columns are always
                ' written.
                strSQL = "UPDATE [PosKitItemExclude] SET [PosKitItemID] = @PosKitItemID, [ProductCode] = @ProductCode, [PosKitItemExcludeIsActive] = @PosKitItemExcludeIsActive, [PosKitItemExcludeCreated] = @PosKitItemExcludeCreated, [PosKitItemExcludeModified] = @PosKitItemExcludeModified WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The WHERE key is read from the row, so a row whose key was never set
                        ' matches nothing.
                        scCommand.Parameters.Add("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemExcludeID)
                        scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemID)
                        scCommand.Parameters.Add("@ProductCode", SqlDbType.NVarChar).Value = drRow(FieldNameProductCode)
                        scCommand.Parameters.Add("@PosKitItemExcludeIsActive", SqlDbType.Bit).Value = drRow(FieldNamePosKitItemExcludeIsActive)
                        scCommand.Parameters.Add("@PosKitItemExcludeCreated", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemExcludeCreated)
                        scCommand.Parameters.Add("@PosKitItemExcludeModified", SqlDbType.DateTime).Value = drRow(FieldNamePosKitItemExcludeModified)
                        ' Has no transaction and an independent connection, so the change takes
                        ' effect at once.
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' The message prefix is shared with the typed Update.
                Throw New ApplicationException("clsDbPosKitItemExclude.Update: Error updating record in table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    Friend Shared Sub Update _
        ( _
            ByVal guidPosKitItemExcludeID As Guid, _
            ByVal ParamArray aspParams() As SqlParameter _
        )

        Using trace = New modPerformance.TraceObject()

            ' Declared outside the Try so that building the SQL and running it share one scope.
            Dim strUpdateSQL As String
            Dim listFields As New List(Of String)

            Try

                ' All parameter names are validated before any connection is opened. The
                ' ApplicationException thrown for a bad name is caught by the general handler
                ' below and wrapped again with the Update prefix.
                For Each sqlParamValue In aspParams
                    If Not sqlParamValue.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParamValue.ParameterName)
                    End If
                    ' TrimStart removes every leading '@', so a name such as @ProductCode becomes
                    ' the bracketed column [ProductCode] and keeps @ProductCode as the
                    ' placeholder.
                    listFields.Add("[" & sqlParamValue.ParameterName.TrimStart("@"c) & "] = " & sqlParamValue.ParameterName)
                Next

                ' The SET items are joined with ", ". If no parameters are passed, the SET list is
                ' empty, the server rejects the statement, and the resulting exception is wrapped
                ' below.
                strUpdateSQL = "UPDATE [PosKitItemExclude] SET " & String.Join(", ", listFields.ToArray) & " WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()
                    Using scCommand As New SqlCommand(strUpdateSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key is added before the caller's parameters. If a caller also passes
                        ' @PosKitItemExcludeID, the name appears twice and also lands in the SET
                        ' list, and the server rejects the statement.
                        scCommand.Parameters.Add("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemExcludeID
                        ' The caller's SqlParameter objects are added as they are, so their
                        ' declared types and values are what the server receives. No null mapping
                        ' is done here.
                        scCommand.Parameters.AddRange(aspParams)
                        ' As in the fixed-column updates, a key that matches no row changes
                        ' nothing and raises no error.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' Closed on success and disposed by End Using in every case.
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Both server failures and the missing '@' error from the validation loop reach
                ' the caller through this wrapper.
                Throw New ApplicationException("clsDbPosKitItemExclude.Update: Error updating record in table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

End Class
