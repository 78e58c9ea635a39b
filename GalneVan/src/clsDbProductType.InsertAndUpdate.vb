' Writes rows of the ProductType table through parameterized INSERT and UPDATE statements. Each
' statement is a SqlCommand with a 60-second timeout, run with ExecuteNonQuery. Values arrive in
' one of three ways: as separate typed arguments, where a nullable argument without a value
' becomes DBNull; as a clsDrProductType row read through its field-name indexer; or, for updates,
' as caller-built SqlParameter objects whose names also decide which columns are set. The
' overloads differ in who owns the connection: some open and close their own from
' g_strConnectionString, while the others use the caller's open connection (and its transaction,
' where one is given) and never open, close or commit it. Every method hands failures to a
' TraceObject and rethrows, wrapping all but thread aborts in an ApplicationException.
Imports System.Data.SqlClient
Imports Valtatia

Partial Public NotInheritable Class clsDbProductType

#Region "Insert"

    ''' <summary>
    ''' Inserts one row with an explicit ID inside the caller's transaction. The connection must
    ''' already be open and stTransaction must belong to it, because the command is bound to both. A
    ''' nullable argument without a value is stored as NULL: for example, intfldProductTypeOrder =
    ''' Nothing writes NULL into fldProductTypeOrder, while 5 writes 5.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
     ByVal intfldProductTypeID As Integer, _
     ByVal strfldProductTypeDescription As String, _
     ByVal blnfldProductTypeActive As Boolean, _
     ByVal intfldProductTypeOrder As Integer?, _
     ByVal blnfldProductTypeIsSubOp As Boolean?, _
     ByVal intProductExoGroupID As Integer?)
        ' The TraceObject spans the whole call and is handed any exception before it leaves; the
        ' Using block disposes it even when the exception is rethrown.
        Using Trace As New TraceObject

            Try
                ' The column list and the VALUES list must stay in the same order, because values
                ' are matched to columns by position, while the parameters below are matched by
                ' name.
                Dim strSQL As String = "INSERT INTO [ProductType] ([fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID]) VALUES (@fldProductTypeID, @fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp, @ProductExoGroupID)"

                Using comCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' CommandTimeout is in seconds, so a statement still running after 60 seconds
                    ' is cancelled and the resulting error is wrapped by the catch below.
                    comCommand.CommandTimeout = 60

                    comCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                    ' The description gets no Nothing-to-DBNull mapping like the nullable
                    ' arguments below, so a Nothing value leaves the parameter unsupplied and the
                    ' server rejects the statement. VarChar is given no size, so the size is taken
                    ' from the string's length.
                    comCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = strfldProductTypeDescription
                    comCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = blnfldProductTypeActive
                    ' DBNull.Value is used because ADO.NET treats a parameter whose Value is
                    ' Nothing as not supplied rather than as SQL NULL.
                    If Not intfldProductTypeOrder.HasValue Then
                        comCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        comCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = intfldProductTypeOrder
                    End If
                    If Not blnfldProductTypeIsSubOp.HasValue Then
                        comCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        comCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = blnfldProductTypeIsSubOp
                    End If
                    If Not intProductExoGroupID.HasValue Then
                        comCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        comCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = intProductExoGroupID
                    End If
                    comCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Thread aborts are caught first and rethrown as-is with Throw, which keeps the
                ' original type and stack. If this clause came after the general one, the abort
                ' would be wrapped like any other error.
                Trace.Exception(ex)
                Throw

            Catch ex As Exception
                Trace.Exception(ex)
                ' Any other failure, such as a constraint violation reported by the server, is
                ' rewrapped with the method name in the message, and the original exception is
                ' kept as InnerException for callers that need its details.
                Throw New ApplicationException("clsDbProductType.Insert: Error inserting record to table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts the row without fldProductTypeID, so the database must generate the key, then reads
    ''' that key back and stores it in the row's ID field. Afterwards the row can be passed to the
    ''' row-based Update overloads, which locate the record by that ID.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
     ByVal drRow As clsDrProductType)
        Using Trace As New TraceObject

            Try
                Dim strSQL As String = "INSERT INTO [ProductType] ([fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID]) VALUES (@fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp, @ProductExoGroupID)"

                Using comCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    comCommand.CommandTimeout = 60

                    ' Row values are passed as stored, with no DBNull mapping, so an empty column
                    ' in the row must already hold DBNull.Value rather than Nothing.
                    comCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductTypeDescription)
                    comCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeActive)
                    comCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeOrder)
                    comCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeIsSubOp)
                    comCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = drRow(FieldNameProductExoGroupID)
                    comCommand.ExecuteNonQuery()
                End Using

                ' @@Identity is scoped to the session, so this query must run after the insert
                ' above on the same connection and transaction to return the key that insert
                ' produced.
                Using comLastID As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    comLastID.CommandTimeout = 60

                    ' ExecuteScalar returns the first column of the first row as an Object (a
                    ' Decimal, since @@Identity is numeric), and that value goes straight into the
                    ' row's ID field. For example, if the server assigns 42, the row's
                    ' fldProductTypeID field receives 42.
                    drRow(FieldNamefldProductTypeID) = comLastID.ExecuteScalar
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw

            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.InsertAutoKeys: Error inserting record to table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Writes all six columns from the row, including fldProductTypeID, and reads nothing back, so
    ''' the row keeps whatever ID the caller placed in it. Like the other inserts, it runs on the
    ''' caller's connection and transaction.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
     ByVal drRow As clsDrProductType)
        Using Trace As New TraceObject

            Try
                Dim strSQL As String = "INSERT INTO [ProductType] ([fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID]) VALUES (@fldProductTypeID, @fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp, @ProductExoGroupID)"

                Using comCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    comCommand.CommandTimeout = 60

                    comCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeID)
                    comCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductTypeDescription)
                    comCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeActive)
                    comCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeOrder)
                    comCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeIsSubOp)
                    comCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = drRow(FieldNameProductExoGroupID)
                    comCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw

            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.Insert: Error inserting record to table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Update"

    ''' <summary>
    ''' Updates the row whose fldProductTypeID matches, overwriting all five other columns. It uses
    ''' a connection it opens from g_strConnectionString and disposes before returning, so it takes
    ''' no part in any caller transaction. The affected-row count from ExecuteNonQuery is discarded,
    ''' so an ID that matches no row completes without error.
    ''' </summary>
    Friend Shared Sub Update(ByVal intfldProductTypeID As Integer, ByVal strfldProductTypeDescription As String, ByVal blnfldProductTypeActive As Boolean, ByVal intfldProductTypeOrder As Integer?, ByVal blnfldProductTypeIsSubOp As Boolean?, ByVal intProductExoGroupID As Integer?)
        Using Trace As New TraceObject

            Try
                Dim strSQL As String = "UPDATE [ProductType] SET [fldProductTypeDescription] = @fldProductTypeDescription, [fldProductTypeActive] = @fldProductTypeActive, [fldProductTypeOrder] = @fldProductTypeOrder, [fldProductTypeIsSubOp] = @fldProductTypeIsSubOp, [ProductExoGroupID] = @ProductExoGroupID WHERE [fldProductTypeID] = @fldProductTypeID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Opening inside the Try means connection failures also reach the catch blocks
                    ' and are wrapped like statement errors.
                    scConnection.Open()

                    Using comCommand As New SqlCommand(strSQL, scConnection)
                        comCommand.CommandTimeout = 60

                        comCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                        comCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = strfldProductTypeDescription
                        comCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = blnfldProductTypeActive
                        If Not intfldProductTypeOrder.HasValue Then
                            comCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = DBNull.Value
                        Else
                            comCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = intfldProductTypeOrder
                        End If
                        If Not blnfldProductTypeIsSubOp.HasValue Then
                            comCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            comCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = blnfldProductTypeIsSubOp
                        End If
                        If Not intProductExoGroupID.HasValue Then
                            comCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            comCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = intProductExoGroupID
                        End If
                        comCommand.ExecuteNonQuery()
                    End Using

                    ' Close runs only on success; when an exception escapes, disposing the
                    ' connection at End Using closes it instead.
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw

            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.Update: Error updating record in table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based form of the update above. Both the ID in the WHERE clause and all five values come
    ''' from the row's fields, so changing the row's ID field in memory changes which database row
    ''' is overwritten.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrProductType)
        Using Trace As New TraceObject

            Try
                Dim strSQL As String = "UPDATE [ProductType] SET [fldProductTypeDescription] = @fldProductTypeDescription, [fldProductTypeActive] = @fldProductTypeActive, [fldProductTypeOrder] = @fldProductTypeOrder, [fldProductTypeIsSubOp] = @fldProductTypeIsSubOp, [ProductExoGroupID] = @ProductExoGroupID WHERE [fldProductTypeID] = @fldProductTypeID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using comCommand As New SqlCommand(strSQL, scConnection)
                        comCommand.CommandTimeout = 60

                        comCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeID)
                        comCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductTypeDescription)
                        comCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeActive)
                        comCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeOrder)
                        comCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeIsSubOp)
                        comCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = drRow(FieldNameProductExoGroupID)
                        comCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw

            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.Update: Error updating record in table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Update(ByVal intfldProductTypeID As Integer, ByVal ParamArray aspParams() As SqlParameter)
        Using Trace As New TraceObject

            Dim strSQL As String

            Dim colItems As New List(Of String)

            Try
                For Each spParam As SqlParameter In aspParams
                    ' The check throws inside the Try, so the general catch below wraps it a
                    ' second time, and this message appears inside the outer message text.
                    If (Not spParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' TrimStart removes every leading '@', and the brackets quote the column name.
                    ' Two parameters @a and @b yield "[a] = @a, [b] = @b" after the join below.
                    colItems.Add("[" & spParam.ParameterName.TrimStart({"@"c}) & "] = " & spParam.ParameterName)
                Next

                ' With no parameters the list is empty and the text becomes "SET  WHERE", which
                ' the server rejects at ExecuteNonQuery, so at least one parameter is required.
                strSQL = "UPDATE [ProductType] SET " & String.Join(", ", colItems.ToArray) & " WHERE [fldProductTypeID] = @fldProductTypeID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using comCommand As New SqlCommand(strSQL, scConnection)
                        comCommand.CommandTimeout = 60

                        ' The key parameter is always added here, so the caller's array must not
                        ' also contain a parameter named @fldProductTypeID.
                        comCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                        ' AddRange attaches the caller's own SqlParameter objects to this
                        ' command's collection. A SqlParameter may belong to only one collection,
                        ' so each call needs fresh parameter objects.
                        comCommand.Parameters.AddRange(aspParams)
                        comCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw

            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.Update: Error updating record in table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same full-row update as the first overload, but run on the caller's already open connection
    ''' without a transaction; the connection is left open afterwards.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal intfldProductTypeID As Integer, ByVal strfldProductTypeDescription As String, ByVal blnfldProductTypeActive As Boolean, ByVal intfldProductTypeOrder As Integer?, ByVal blnfldProductTypeIsSubOp As Boolean?, ByVal intProductExoGroupID As Integer?)
        Using Trace As New TraceObject

            Try
                Dim strSQL As String = "UPDATE [ProductType] SET [fldProductTypeDescription] = @fldProductTypeDescription, [fldProductTypeActive] = @fldProductTypeActive, [fldProductTypeOrder] = @fldProductTypeOrder, [fldProductTypeIsSubOp] = @fldProductTypeIsSubOp, [ProductExoGroupID] = @ProductExoGroupID WHERE [fldProductTypeID] = @fldProductTypeID"

                ' No transaction is bound here. SqlClient refuses to execute a command without one
                ' while the connection has a pending local transaction, so callers inside a
                ' transaction need the overloads that take stTransaction.
                Using comCommand As New SqlCommand(strSQL, scConnection)
                    comCommand.CommandTimeout = 60

                    comCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                    comCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = strfldProductTypeDescription
                    comCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = blnfldProductTypeActive
                    If Not intfldProductTypeOrder.HasValue Then
                        comCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        comCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = intfldProductTypeOrder
                    End If
                    If Not blnfldProductTypeIsSubOp.HasValue Then
                        comCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        comCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = blnfldProductTypeIsSubOp
                    End If
                    If Not intProductExoGroupID.HasValue Then
                        comCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        comCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = intProductExoGroupID
                    End If
                    comCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw

            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.Update: Error updating record in table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based counterpart of the previous overload, on the caller's connection; the row supplies
    ''' both the key and the five new values, with empty columns expected as DBNull.Value.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrProductType)
        Using Trace As New TraceObject

            Try
                Dim strSQL As String = "UPDATE [ProductType] SET [fldProductTypeDescription] = @fldProductTypeDescription, [fldProductTypeActive] = @fldProductTypeActive, [fldProductTypeOrder] = @fldProductTypeOrder, [fldProductTypeIsSubOp] = @fldProductTypeIsSubOp, [ProductExoGroupID] = @ProductExoGroupID WHERE [fldProductTypeID] = @fldProductTypeID"

                Using comCommand As New SqlCommand(strSQL, scConnection)
                    comCommand.CommandTimeout = 60

                    comCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeID)
                    comCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductTypeDescription)
                    comCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeActive)
                    comCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeOrder)
                    comCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeIsSubOp)
                    comCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = drRow(FieldNameProductExoGroupID)
                    comCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw

            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.Update: Error updating record in table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Partial-column update on the caller's open connection. It builds the SET list from parameter
    ''' names exactly as the ParamArray overload above does, with the same rules on '@' prefixes,
    ''' empty arrays, the reserved key name and reuse of parameter objects.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal intfldProductTypeID As Integer, ByVal ParamArray aspParams() As SqlParameter)
        Using Trace As New TraceObject

            Dim strSQL As String

            Dim colItems As New List(Of String)

            Try
                For Each spParam As SqlParameter In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    colItems.Add("[" & spParam.ParameterName.TrimStart({"@"c}) & "] = " & spParam.ParameterName)
                Next

                strSQL = "UPDATE [ProductType] SET " & String.Join(", ", colItems.ToArray) & " WHERE [fldProductTypeID] = @fldProductTypeID"

                Using comCommand As New SqlCommand(strSQL, scConnection)
                    comCommand.CommandTimeout = 60

                    comCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                    comCommand.Parameters.AddRange(aspParams)
                    comCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw

            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.Update: Error updating record in table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Full-row update bound to the caller's connection and transaction, so the change is committed
    ''' or rolled back with the rest of that transaction; nothing here closes or commits anything.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intfldProductTypeID As Integer, ByVal strfldProductTypeDescription As String, ByVal blnfldProductTypeActive As Boolean, ByVal intfldProductTypeOrder As Integer?, ByVal blnfldProductTypeIsSubOp As Boolean?, ByVal intProductExoGroupID As Integer?)
        Using Trace As New TraceObject

            Try
                Dim strSQL As String = "UPDATE [ProductType] SET [fldProductTypeDescription] = @fldProductTypeDescription, [fldProductTypeActive] = @fldProductTypeActive, [fldProductTypeOrder] = @fldProductTypeOrder, [fldProductTypeIsSubOp] = @fldProductTypeIsSubOp, [ProductExoGroupID] = @ProductExoGroupID WHERE [fldProductTypeID] = @fldProductTypeID"

                ' Binding stTransaction lets the command run while that transaction is pending. On
                ' failure, nothing here rolls it back; the wrapped exception leaves that decision
                ' to the caller.
                Using comCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    comCommand.CommandTimeout = 60

                    comCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                    comCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = strfldProductTypeDescription
                    comCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = blnfldProductTypeActive
                    If Not intfldProductTypeOrder.HasValue Then
                        comCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        comCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = intfldProductTypeOrder
                    End If
                    If Not blnfldProductTypeIsSubOp.HasValue Then
                        comCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        comCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = blnfldProductTypeIsSubOp
                    End If
                    If Not intProductExoGroupID.HasValue Then
                        comCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        comCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = intProductExoGroupID
                    End If
                    comCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw

            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.Update: Error updating record in table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based form of the transactional update. Because InsertAutoKeys writes the generated ID
    ''' back into its row, that same row can be passed here within the same transaction and will
    ''' target the record just inserted.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrProductType)
        Using Trace As New TraceObject

            Try
                Dim strSQL As String = "UPDATE [ProductType] SET [fldProductTypeDescription] = @fldProductTypeDescription, [fldProductTypeActive] = @fldProductTypeActive, [fldProductTypeOrder] = @fldProductTypeOrder, [fldProductTypeIsSubOp] = @fldProductTypeIsSubOp, [ProductExoGroupID] = @ProductExoGroupID WHERE [fldProductTypeID] = @fldProductTypeID"

                Using comCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    comCommand.CommandTimeout = 60

                    comCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeID)
                    comCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductTypeDescription)
                    comCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeActive)
                    comCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeOrder)
                    comCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeIsSubOp)
                    comCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = drRow(FieldNameProductExoGroupID)
                    ' As in the other overloads, the affected-row count is ignored, so a row whose
                    ' ID matches nothing in the table is not reported.
                    comCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw

            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.Update: Error updating record in table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

End Class
