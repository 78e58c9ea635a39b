' Writes rows into the SQL Server ProductType table through parameterized INSERT statements. The
' overloads differ by who owns the connection and by whether the key comes from the server or from
' the caller. Overloads taking plain values turn each empty Nullable argument into DBNull, while
' the clsDrProductType overloads read each column from the row through the FieldName constants.
' Auto-key paths follow the insert with SELECT @@Identity on the same connection, then either
' return the key or write it back into the row's fldProductTypeID. Every method logs a failure
' through its TraceObject and rethrows, wrapping all but ThreadAbortException in an
' ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductType
    ''' <summary>
    ''' Name of fldProductTypeID field in ProductType table
    ''' </summary>
    Public Const FieldNamefldProductTypeID As String = "fldProductTypeID"
    ''' <summary>
    ''' Type of fldProductTypeID field in ProductType table
    ''' </summary>
    Public Const FieldTypefldProductTypeID As SqlDbType = SqlDbType.Int
    ''' <summary>
    ''' Name of fldProductTypeDescription field in ProductType table
    ''' </summary>
    Public Const FieldNamefldProductTypeDescription As String = "fldProductTypeDescription"
    ''' <summary>
    ''' Type of fldProductTypeDescription field in ProductType table
    ''' </summary>
    Public Const FieldTypefldProductTypeDescription As SqlDbType = SqlDbType.VarChar
    ''' <summary>
    ''' Name of fldProductTypeActive field in ProductType table
    ''' </summary>
    Public Const FieldNamefldProductTypeActive As String = "fldProductTypeActive"
    ''' <summary>
    ''' Type of fldProductTypeActive field in ProductType table
    ''' </summary>
    Public Const FieldTypefldProductTypeActive As SqlDbType = SqlDbType.Bit
    ''' <summary>
    ''' Name of fldProductTypeOrder field in ProductType table
    ''' </summary>
    Public Const FieldNamefldProductTypeOrder As String = "fldProductTypeOrder"
    ''' <summary>
    ''' Type of fldProductTypeOrder field in ProductType table
    ''' </summary>
    Public Const FieldTypefldProductTypeOrder As SqlDbType = SqlDbType.Int
    ''' <summary>
    ''' Name of fldProductTypeIsSubOp field in ProductType table
    ''' </summary>
    Public Const FieldNamefldProductTypeIsSubOp As String = "fldProductTypeIsSubOp"
    ''' <summary>
    ''' Type of fldProductTypeIsSubOp field in ProductType table
    ''' </summary>
    Public Const FieldTypefldProductTypeIsSubOp As SqlDbType = SqlDbType.Bit
    ''' <summary>
    ''' Name of ProductExoGroupID field in ProductType table
    ''' </summary>
    Public Const FieldNameProductExoGroupID As String = "ProductExoGroupID"
    ''' <summary>
    ''' Type of ProductExoGroupID field in ProductType table
    ''' </summary>
    Public Const FieldTypeProductExoGroupID As SqlDbType = SqlDbType.Int


    ''' <summary>
    ''' Insert row to table
    ''' </summary>
    Friend Shared Function Insert(ByVal strfldProductTypeDescription As String, ByVal blnfldProductTypeActive As Boolean, ByVal intfldProductTypeOrder As System.Nullable(Of Integer), ByVal blnfldProductTypeIsSubOp As System.Nullable(Of Boolean), ByVal intProductExoGroupID As System.Nullable(Of Integer)) As Integer
        ' Opens its own connection from g_strConnectionString and inserts one row, letting the
        ' server assign fldProductTypeID, then reads that key back and returns it. The TraceObject
        ' is created first and disposed last, so it spans the whole call, including the failure
        ' path where it receives the exception before the rethrow.
        Using tlTimeLog As New TraceObject
            ' Declared outside the Try so the Return after End Try can reach it. Because every
            ' Catch rethrows, that Return runs only after the identity read has succeeded.
            Dim intResult As Integer  ' Returned value or value of output parameter
            Try
                Dim strSql As String
                ' The key column is left out of the column list so the server fills it. The five
                ' parameter names here must match the Parameters.Add calls below, because
                ' SqlClient binds parameters by name, not by position.
                strSql = "INSERT INTO [ProductType] ([fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID]) VALUES " & _
                    "(@fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp, @ProductExoGroupID)"
                ' Using disposes the connection even when an exception escapes, so the wrapped
                ' error below never leaves this connection open.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        ' CommandTimeout is in seconds, twice the SqlCommand default of 30. The
                        ' identity command below uses the same limit.
                        scCommand.CommandTimeout = 60
                        ' The description is sent as given. SqlClient does not send a parameter
                        ' whose Value is Nothing, so a Nothing description makes the statement
                        ' fail instead of storing NULL. Only the Nullable arguments get the DBNull
                        ' mapping.
                        scCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = strfldProductTypeDescription
                        scCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = blnfldProductTypeActive
                        ' An empty Nullable becomes DBNull.Value, which SqlClient sends as SQL
                        ' NULL. For example, Insert("Widget", True, Nothing, True, 5) stores NULL
                        ' in fldProductTypeOrder, 1 in fldProductTypeIsSubOp and 5 in
                        ' ProductExoGroupID.
                        If Not intfldProductTypeOrder.HasValue Then
                            scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = DBNull.Value
                        Else
                            ' A Nullable that has a value boxes to its plain Integer, so the
                            ' parameter receives the number itself.
                            scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = intfldProductTypeOrder
                        End If
                        If Not blnfldProductTypeIsSubOp.HasValue Then
                            scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = blnfldProductTypeIsSubOp
                        End If
                        If Not intProductExoGroupID.HasValue Then
                            scCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = intProductExoGroupID
                        End If
                        ' The affected-row count is ignored. A constraint violation or type
                        ' conversion failure arrives as an exception and is handled by the general
                        ' Catch below.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' @@Identity is tracked per session, so this second command must run on the
                    ' same open connection right after the insert. A command on a freshly opened
                    ' connection would not see the value.
                    Using scIdentityCommand As New SqlCommand("SELECT @@Identity", scConnection)
                        scIdentityCommand.CommandTimeout = 60
                        ' SELECT @@Identity yields a decimal, which CType narrows to Integer. If
                        ' the insert generated identity 42, the function returns 42.
                        intResult = CType(scIdentityCommand.ExecuteScalar, Integer)
                    End Using
                    ' Disposal at End Using would also close the connection. Either way it is
                    ' released before the key is returned.
                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' A ThreadAbortException is logged and rethrown unchanged with a bare Throw, which
                ' keeps its type and stack trace. It is not wrapped like other errors.
                tlTimeLog.Exception(exThread)
                Throw
            Catch Ex As Exception
                tlTimeLog.Exception(Ex)
                ' Any other failure, from opening the connection through reading the identity,
                ' becomes an ApplicationException. Its message names the method, the table and the
                ' original text, and the original exception is kept as InnerException.
                Throw New ApplicationException("clsDbProductType.Insert: Error inserting record to table ""ProductType"": " & Ex.Message, Ex)
            End Try
            Return intResult
        End Using
    End Function

    ''' <summary>
    ''' Insert row to table with all key columns set manually
    ''' </summary>
    Friend Shared Sub Insert(ByVal intfldProductTypeID As Integer, ByVal strfldProductTypeDescription As String, ByVal blnfldProductTypeActive As Boolean, ByVal intfldProductTypeOrder As System.Nullable(Of Integer), ByVal blnfldProductTypeIsSubOp As System.Nullable(Of Boolean), ByVal intProductExoGroupID As System.Nullable(Of Integer))
        ' Same flow as the auto-key Insert, except the caller supplies fldProductTypeID, so
        ' nothing is read back. Whether the server accepts an explicit key depends on how that
        ' column is defined. A duplicate key fails at ExecuteNonQuery and is wrapped below.
        Using tlTimeLog As New TraceObject
            Try
                Dim strSql As String
                strSql = "INSERT INTO [ProductType] ([fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID]) VALUES " & _
                    "(@fldProductTypeID, @fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp, @ProductExoGroupID)"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key is a plain Integer, so unlike the three nullable columns it is
                        ' always sent as a value, never as NULL.
                        scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                        scCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = strfldProductTypeDescription
                        scCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = blnfldProductTypeActive
                        If Not intfldProductTypeOrder.HasValue Then
                            scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = intfldProductTypeOrder
                        End If
                        If Not blnfldProductTypeIsSubOp.HasValue Then
                            scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = blnfldProductTypeIsSubOp
                        End If
                        If Not intProductExoGroupID.HasValue Then
                            scCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = intProductExoGroupID
                        End If
                        ' No identity query follows, because the caller already knows the key.
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
                tlTimeLog.Exception(exThread)
                Throw
            Catch Ex As Exception
                tlTimeLog.Exception(Ex)
                Throw New ApplicationException("clsDbProductType.Insert: Error inserting record to table ""ProductType"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts the contents of a clsDrProductType with a server-generated key. The new key is
    ''' stored into the row's fldProductTypeID rather than returned, so after the call the caller's
    ''' row object carries the ID.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal drRow As clsDrProductType)
        Using tlTimeLog As New TraceObject
            Try
                Dim strSql As String
                strSql = "INSERT INTO [ProductType] ([fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID]) VALUES " & _
                    "(@fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp, @ProductExoGroupID)"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Each value is read from the row by its FieldName constant and sent as
                        ' whatever the row's indexer returns. There is no HasValue test or DBNull
                        ' mapping here, so the row's contents alone decide what reaches each
                        ' column.
                        scCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductTypeDescription)
                        scCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeActive)
                        ' The value-based overloads turn an empty order, IsSubOp or group argument
                        ' into DBNull. Nothing here does that, so the row must already hold DBNull
                        ' for a column that should be stored as NULL.
                        scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeOrder)
                        scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeIsSubOp)
                        scCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = drRow(FieldNameProductExoGroupID)
                        scCommand.ExecuteNonQuery()
                    End Using
                    Using scIdentityCommand As New SqlCommand("SELECT @@Identity", scConnection)
                        scIdentityCommand.CommandTimeout = 60
                        ' The ExecuteScalar result is assigned as an Object, without the CType to
                        ' Integer used by the value-based Insert. No conversion happens in this
                        ' method.
                        drRow(FieldNamefldProductTypeID) = scIdentityCommand.ExecuteScalar
                    End Using
                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
                tlTimeLog.Exception(exThread)
                Throw
            Catch Ex As Exception
                tlTimeLog.Exception(Ex)
                Throw New ApplicationException("clsDbProductType.InsertAutoKeys: Error inserting record to table ""ProductType"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts a clsDrProductType including its fldProductTypeID, which is read from the row like
    ''' every other column. The row must already hold the intended key before the call, and nothing
    ''' is read back afterward.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrProductType)
        Using tlTimeLog As New TraceObject
            Try
                Dim strSql As String
                strSql = "INSERT INTO [ProductType] ([fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID]) VALUES " & _
                    "(@fldProductTypeID, @fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp, @ProductExoGroupID)"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The key comes from the row rather than from a typed Integer argument, so
                        ' no compile-time check constrains what is sent for it.
                        scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeID)
                        scCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductTypeDescription)
                        scCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeActive)
                        scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeOrder)
                        scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeIsSubOp)
                        scCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = drRow(FieldNameProductExoGroupID)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch exThread As Threading.ThreadAbortException
                tlTimeLog.Exception(exThread)
                Throw
            Catch Ex As Exception
                tlTimeLog.Exception(Ex)
                Throw New ApplicationException("clsDbProductType.Insert: Error inserting record to table ""ProductType"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Insert row to table using given connection
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal strfldProductTypeDescription As String, ByVal blnfldProductTypeActive As Boolean, ByVal intfldProductTypeOrder As System.Nullable(Of Integer), ByVal blnfldProductTypeIsSubOp As System.Nullable(Of Boolean), ByVal intProductExoGroupID As System.Nullable(Of Integer)) As Integer
        ' Variant of the auto-key Insert that uses the caller's connection. It neither opens nor
        ' closes scConnection, so the caller must pass one that is already open and may reuse it
        ' for further inserts. No transaction is attached to these commands, so ADO.NET refuses
        ' them while the connection has a pending local transaction. The overload taking
        ' stTransaction covers that case.
        Using tlTimeLog As New TraceObject
            Dim intResult As Integer  ' Returned value or value of output parameter
            Try
                Dim strSql As String
                strSql = "INSERT INTO [ProductType] ([fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID]) VALUES " & _
                    "(@fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp, @ProductExoGroupID)"
                ' Only the command is owned here. Its Using block disposes the command but leaves
                ' scConnection untouched.
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = strfldProductTypeDescription
                    scCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = blnfldProductTypeActive
                    If Not intfldProductTypeOrder.HasValue Then
                        scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = intfldProductTypeOrder
                    End If
                    If Not blnfldProductTypeIsSubOp.HasValue Then
                        scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = blnfldProductTypeIsSubOp
                    End If
                    If Not intProductExoGroupID.HasValue Then
                        scCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = intProductExoGroupID
                    End If
                    scCommand.ExecuteNonQuery()
                End Using
                ' Runs in the same session as the insert because it shares the caller's
                ' connection, which is what lets @@Identity return this row's key.
                Using scIdentityCommand As New SqlCommand("SELECT @@Identity", scConnection)
                    scIdentityCommand.CommandTimeout = 60
                    intResult = CType(scIdentityCommand.ExecuteScalar, Integer)
                End Using

            Catch exThread As Threading.ThreadAbortException
                tlTimeLog.Exception(exThread)
                Throw
            Catch Ex As Exception
                tlTimeLog.Exception(Ex)
                Throw New ApplicationException("clsDbProductType.Insert: Error inserting record to table ""ProductType"": " & Ex.Message, Ex)
            End Try
            Return intResult
        End Using
    End Function

    ''' <summary>
    ''' Insert row to table with all key columns set manually using given connection
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal intfldProductTypeID As Integer, ByVal strfldProductTypeDescription As String, ByVal blnfldProductTypeActive As Boolean, ByVal intfldProductTypeOrder As System.Nullable(Of Integer), ByVal blnfldProductTypeIsSubOp As System.Nullable(Of Boolean), ByVal intProductExoGroupID As System.Nullable(Of Integer))
        ' Uses the caller's open connection and a caller-supplied key. It runs the same six-column
        ' INSERT as the self-contained manual-key Insert, reads nothing back, and leaves the
        ' connection open for the caller to reuse or close.
        Using tlTimeLog As New TraceObject
            Try
                Dim strSql As String
                strSql = "INSERT INTO [ProductType] ([fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID]) VALUES " & _
                    "(@fldProductTypeID, @fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp, @ProductExoGroupID)"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                    scCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = strfldProductTypeDescription
                    scCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = blnfldProductTypeActive
                    If Not intfldProductTypeOrder.HasValue Then
                        scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = intfldProductTypeOrder
                    End If
                    If Not blnfldProductTypeIsSubOp.HasValue Then
                        scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = blnfldProductTypeIsSubOp
                    End If
                    If Not intProductExoGroupID.HasValue Then
                        scCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = intProductExoGroupID
                    End If
                    ' On failure the command is still disposed by its Using block, but
                    ' scConnection stays open and remains the caller's to close.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThread As Threading.ThreadAbortException
                tlTimeLog.Exception(exThread)
                Throw
            Catch Ex As Exception
                tlTimeLog.Exception(Ex)
                Throw New ApplicationException("clsDbProductType.Insert: Error inserting record to table ""ProductType"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based auto-key insert on the caller's open connection. The generated key is written back
    ''' into drRow, and the connection is left open afterward.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrProductType)
        Using tlTimeLog As New TraceObject
            Try
                Dim strSql As String
                strSql = "INSERT INTO [ProductType] ([fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID]) VALUES " & _
                    "(@fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp, @ProductExoGroupID)"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductTypeDescription)
                    scCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeActive)
                    scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeOrder)
                    scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeIsSubOp)
                    scCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = drRow(FieldNameProductExoGroupID)
                    scCommand.ExecuteNonQuery()
                End Using
                Using scIdentityCommand As New SqlCommand("SELECT @@Identity", scConnection)
                    scIdentityCommand.CommandTimeout = 60
                    ' The identity read shares the insert's session through scConnection. The
                    ' value goes straight into the row's key column without conversion.
                    drRow(FieldNamefldProductTypeID) = scIdentityCommand.ExecuteScalar
                End Using

            Catch exThread As Threading.ThreadAbortException
                tlTimeLog.Exception(exThread)
                Throw
            Catch Ex As Exception
                tlTimeLog.Exception(Ex)
                Throw New ApplicationException("clsDbProductType.InsertAutoKeys: Error inserting record to table ""ProductType"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based manual-key insert on the caller's open connection. drRow must already carry
    ''' fldProductTypeID, no identity is read, and the connection is left open.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrProductType)
        Using tlTimeLog As New TraceObject
            Try
                Dim strSql As String
                strSql = "INSERT INTO [ProductType] ([fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID]) VALUES " & _
                    "(@fldProductTypeID, @fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp, @ProductExoGroupID)"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeID)
                    scCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductTypeDescription)
                    scCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeActive)
                    scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeOrder)
                    scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = drRow(FieldNamefldProductTypeIsSubOp)
                    scCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = drRow(FieldNameProductExoGroupID)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThread As Threading.ThreadAbortException
                tlTimeLog.Exception(exThread)
                Throw
            Catch Ex As Exception
                tlTimeLog.Exception(Ex)
                Throw New ApplicationException("clsDbProductType.Insert: Error inserting record to table ""ProductType"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Insert row to table using given connection and transaction
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldProductTypeDescription As String, ByVal blnfldProductTypeActive As Boolean, ByVal intfldProductTypeOrder As System.Nullable(Of Integer), ByVal blnfldProductTypeIsSubOp As System.Nullable(Of Boolean), ByVal intProductExoGroupID As System.Nullable(Of Integer)) As Integer
        ' Auto-key insert that joins the caller's transaction. Both commands receive
        ' stTransaction, which ADO.NET requires for any command run on a connection with a pending
        ' local transaction. The row becomes permanent only when the caller commits, and a
        ' rollback removes it even though its key has already been returned.
        Using tlTimeLog As New TraceObject
            Dim intResult As Integer  ' Returned value or value of output parameter
            Try
                Dim strSql As String
                strSql = "INSERT INTO [ProductType] ([fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID]) VALUES " & _
                    "(@fldProductTypeDescription, @fldProductTypeActive, @fldProductTypeOrder, @fldProductTypeIsSubOp, @ProductExoGroupID)"
                ' Passing stTransaction to the constructor sets the command's Transaction
                ' property. scConnection must be the connection on which stTransaction was
                ' started.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldProductTypeDescription", SqlDbType.VarChar).Value = strfldProductTypeDescription
                    scCommand.Parameters.Add("@fldProductTypeActive", SqlDbType.Bit).Value = blnfldProductTypeActive
                    If Not intfldProductTypeOrder.HasValue Then
                        scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductTypeOrder", SqlDbType.Int).Value = intfldProductTypeOrder
                    End If
                    If Not blnfldProductTypeIsSubOp.HasValue Then
                        scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductTypeIsSubOp", SqlDbType.Bit).Value = blnfldProductTypeIsSubOp
                    End If
                    If Not intProductExoGroupID.HasValue Then
                        scCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductExoGroupID", SqlDbType.Int).Value = intProductExoGroupID
                    End If
                    scCommand.ExecuteNonQuery()
                End Using
                ' The identity query carries the transaction too; without it, the command would be
                ' refused on this connection. It must run in the same session as the insert to see
                ' the new key.
                Using scIdentityCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    scIdentityCommand.CommandTimeout = 60
                    ' This conversion matches the connection-less Insert: the decimal from
                    ' @@Identity is narrowed to Integer.
                    intResult = CType(scIdentityCommand.ExecuteScalar, Integer)
                End Using

            Catch exThread As Threading.ThreadAbortException
                tlTimeLog.Exception(exThread)
                Throw
            Catch Ex As Exception
                tlTimeLog.Exception(Ex)
                ' On any failure the transaction is neither rolled back nor committed here. It
                ' stays with the caller, who receives the wrapped ApplicationException.
                Throw New ApplicationException("clsDbProductType.Insert: Error inserting record to table ""ProductType"": " & Ex.Message, Ex)
            End Try
            Return intResult
        End Using
    End Function

End Class
