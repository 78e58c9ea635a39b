' Writes a ProductCategory row back to SQL Server, keyed by fldProductCategoryID, and reads one
' row back out. The Update overloads take the new data in one of three shapes: a typed data row,
' explicit column values, or a set of SqlParameters the caller builds. Each shape runs in one of
' three connection modes: a fresh connection from g_strConnectionString, a caller's open
' connection, or a caller's connection plus a transaction. Every method runs its statement under a
' TraceObject, rethrows ThreadAbortException unchanged and wraps any other failure in an
' ApplicationException that keeps the original as its inner exception. The only inputs the methods
' share are the global connection string and the FieldName column-name constants.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductCategory

    '-----------------------------------------------------------------------
    'Field names
    '-----------------------------------------------------------------------

    '-----------------------------------------------------------------------
    'UPDATE stored procedures
    '-----------------------------------------------------------------------
    'Updates the specified row in the ProductCategory table in the database
    Friend Shared Sub Update(ByVal drRow As clsDrProductCategory)
        ' Full-row update on its own connection. Every column except the key is overwritten from
        ' drRow, so any column the caller left untouched is written back with whatever the row
        ' holds. The trace object spans the catch blocks too, so an exception reaches it before it
        ' is disposed.
        Using ptTrace As New modPerformance.TraceObject
            Try
                ' All nine non-key columns are set, and fldProductCategoryID appears only in the
                ' WHERE clause, so this statement never changes the key itself.
                Dim strSql As String =
                    "UPDATE [ProductCategory] SET " &
                    "[fldProductCategoryDescription] = @fldProductCategoryDescription, " &
                    "[fldProductCategoryActive] = @fldProductCategoryActive, " &
                    "[ProductCategoryForeColor] = @ProductCategoryForeColor, " &
                    "[ProductCategoryBackColor] = @ProductCategoryBackColor, " &
                    "[ProductCategorySortOrder] = @ProductCategorySortOrder, " &
                    "[ProductCategoryDescription] = @ProductCategoryDescription, " &
                    "[ProductID] = @ProductID, " &
                    "[ProductCategoryActive] = @ProductCategoryActive, " &
                    "[fldProductCategoryGroup] = @fldProductCategoryGroup " &
                    "WHERE [fldProductCategoryID] = @fldProductCategoryID"

                ' A new connection is made for each call and released by the Using block even when
                ' the command throws. Because it is separate, it cannot take part in a caller's
                ' transaction.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                        ' The server may spend up to 60 seconds on the statement. After that the
                        ' client aborts it and ExecuteNonQuery throws, and the general catch below
                        ' wraps the error.
                        scCommand.CommandTimeout = 60
                        ' Values come straight from the row's columns, where a null column already
                        ' holds DBNull.Value, so no Nothing-to-DBNull mapping is needed here. Each
                        ' SqlDbType fixes how a value is sent: for example, ProductID goes as
                        ' Decimal, and the two description columns differ as VarChar and NVarChar.
                        scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductCategoryID)
                        scCommand.Parameters.Add("@fldProductCategoryDescription", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCategoryDescription)
                        scCommand.Parameters.Add("@fldProductCategoryActive", SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductCategoryActive)
                        scCommand.Parameters.Add("@ProductCategoryForeColor", SqlDbType.Char).Value = drRow.Item(FieldNameProductCategoryForeColor)
                        scCommand.Parameters.Add("@ProductCategoryBackColor", SqlDbType.Char).Value = drRow.Item(FieldNameProductCategoryBackColor)
                        scCommand.Parameters.Add("@ProductCategorySortOrder", SqlDbType.Int).Value = drRow.Item(FieldNameProductCategorySortOrder)
                        scCommand.Parameters.Add("@ProductCategoryDescription", SqlDbType.NVarChar).Value = drRow.Item(FieldNameProductCategoryDescription)
                        scCommand.Parameters.Add("@ProductID", SqlDbType.Decimal).Value = drRow.Item(FieldNameProductID)
                        scCommand.Parameters.Add("@ProductCategoryActive", SqlDbType.Bit).Value = drRow.Item(FieldNameProductCategoryActive)
                        scCommand.Parameters.Add("@fldProductCategoryGroup", SqlDbType.Int).Value = drRow.Item(FieldNamefldProductCategoryGroup)
                        ' The affected-row count is discarded, so an ID that matches no row
                        ' completes silently with nothing changed.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' The connection is closed explicitly here; if an exception skips this line,
                    ' the enclosing Using still closes it.
                    scConnection.Close()
                End Using
            Catch exx As System.Threading.ThreadAbortException
                ' A thread abort is caught separately so it can be passed to the trace and
                ' rethrown with Throw. This keeps its type and stack rather than letting the
                ' handler below wrap it.
                ptTrace.Exception(exx)
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                ' Any other failure, such as a timeout, a conversion error or a column missing
                ' from drRow, becomes an ApplicationException. Its message names the method and
                ' table, and its InnerException keeps the original SQL error details.
                Throw New ApplicationException("clsDbProductCategory.Update: Error updating record in table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    'Updates selected fields in the specified row in the ProductCategory table in the database
    Friend Shared Sub Update(ByVal lngfldProductCategoryID As Long, ByVal ParamArray aspParams() As SqlParameter)
        ' Partial update on its own connection: only the columns named in aspParams are written,
        ' and each parameter's name doubles as its column name. Callers choose each type and value
        ' themselves and must use DBNull.Value, not Nothing, to write NULL.
        Using ptTrace As New modPerformance.TraceObject
            Dim strSql As String

            ' Collects one "column = @parameter" fragment for each supplied parameter, in the
            ' order given.
            Dim lstSql As New List(Of String)
            Try
                For Each sp As SqlParameter In aspParams
                    ' Every name is checked before any SQL is built or any connection is opened,
                    ' so a bad name fails before the database is touched. That throw is caught
                    ' below and re-wrapped, so the caller sees this message nested inside the
                    ' generic update error.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' TrimStart removes the leading @ to form the bracketed column name, so
                    ' "@ProductCategorySortOrder" yields "[ProductCategorySortOrder] =
                    ' @ProductCategorySortOrder".
                    lstSql.Add("[" & sp.ParameterName.TrimStart("@"c) & "] = " & sp.ParameterName)
                Next
                ' Fragments are joined with commas, so the parameters "@ProductID" and
                ' "@ProductCategoryActive" give "SET [ProductID] = @ProductID,
                ' [ProductCategoryActive] = @ProductCategoryActive WHERE ...".
                strSql = "UPDATE [ProductCategory] SET " & String.Join(", ", lstSql.ToArray()) & " WHERE [fldProductCategoryID] = @fldProductCategoryID"

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The method adds the key parameter itself, so callers pass the ID
                        ' separately and must not also put @fldProductCategoryID in aspParams,
                        ' where it would be declared twice.
                        scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = lngfldProductCategoryID
                        ' AddRange attaches the caller's own SqlParameter objects rather than
                        ' copies. A SqlParameter can belong to only one SqlParameterCollection at
                        ' a time.
                        scCommand.Parameters.AddRange(aspParams)
                        ' The affected-row count is ignored, so an unknown ID updates nothing and
                        ' raises no error.
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch exx As System.Threading.ThreadAbortException
                ' A thread abort is rethrown as is after tracing, so it is not wrapped in the
                ' ApplicationException below.
                ptTrace.Exception(exx)
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                ' Both the name-check error above and any SQL failure are wrapped here, with the
                ' original kept as InnerException.
                Throw New ApplicationException("clsDbProductCategory.Update: Error updating record in table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    'Updates the specified row in the ProductCategory table in the database
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
                             ByVal lngfldProductCategoryID As Long,
                             ByVal strfldProductCategoryDescription As String,
                             ByVal blnfldProductCategoryActive As Boolean,
                             ByVal strProductCategoryForeColor As String,
                             ByVal strProductCategoryBackColor As String,
                             ByVal intProductCategorySortOrder As Integer?,
                             ByVal strProductCategoryDescription As String,
                             ByVal decProductID As Decimal?,
                             ByVal blnProductCategoryActive As Boolean?,
                             ByVal intfldProductCategoryGroup As Integer?)
        ' Full update from explicit values, on a connection the caller supplies. The connection
        ' must already be open, and the method neither opens nor closes it, so several statements
        ' can share one connection.
        Using ptTrace As New modPerformance.TraceObject
            Try
                Dim strSql As String =
                    "UPDATE [ProductCategory] SET " &
                    "[fldProductCategoryDescription] = @fldProductCategoryDescription, " &
                    "[fldProductCategoryActive] = @fldProductCategoryActive, " &
                    "[ProductCategoryForeColor] = @ProductCategoryForeColor, " &
                    "[ProductCategoryBackColor] = @ProductCategoryBackColor, " &
                    "[ProductCategorySortOrder] = @ProductCategorySortOrder, " &
                    "[ProductCategoryDescription] = @ProductCategoryDescription, " &
                    "[ProductID] = @ProductID, " &
                    "[ProductCategoryActive] = @ProductCategoryActive, " &
                    "[fldProductCategoryGroup] = @fldProductCategoryGroup " &
                    "WHERE [fldProductCategoryID] = @fldProductCategoryID"

                ' No transaction is given to the command. If the caller's connection has a pending
                ' SqlTransaction, ExecuteNonQuery throws InvalidOperationException; the
                ' transaction overloads exist for that case.
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The key and the first active flag are non-nullable value types, so they are
                    ' assigned directly, with no DBNull mapping. The first description is also
                    ' passed exactly as given.
                    scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = lngfldProductCategoryID
                    scCommand.Parameters.Add("@fldProductCategoryDescription", SqlDbType.VarChar).Value = strfldProductCategoryDescription
                    scCommand.Parameters.Add("@fldProductCategoryActive", SqlDbType.Bit).Value = blnfldProductCategoryActive
                    ' A parameter whose Value is Nothing counts as not supplied, and the statement
                    ' fails. Each optional argument that is Nothing, or a nullable with no value,
                    ' is therefore mapped to DBNull.Value, which writes SQL NULL.
                    If strProductCategoryForeColor Is Nothing Then
                        scCommand.Parameters.Add("@ProductCategoryForeColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategoryForeColor", SqlDbType.Char).Value = strProductCategoryForeColor
                    End If
                    If strProductCategoryBackColor Is Nothing Then
                        scCommand.Parameters.Add("@ProductCategoryBackColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategoryBackColor", SqlDbType.Char).Value = strProductCategoryBackColor
                    End If
                    If Not intProductCategorySortOrder.HasValue Then
                        scCommand.Parameters.Add("@ProductCategorySortOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        ' An Integer? that has a value is boxed as its underlying Integer, so
                        ' HasValue with 5 is sent as Int 5, while no value sends NULL.
                        scCommand.Parameters.Add("@ProductCategorySortOrder", SqlDbType.Int).Value = intProductCategorySortOrder
                    End If
                    If strProductCategoryDescription Is Nothing Then
                        scCommand.Parameters.Add("@ProductCategoryDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategoryDescription", SqlDbType.NVarChar).Value = strProductCategoryDescription
                    End If
                    If Not decProductID.HasValue Then
                        scCommand.Parameters.Add("@ProductID", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductID", SqlDbType.Decimal).Value = decProductID
                    End If
                    If Not blnProductCategoryActive.HasValue Then
                        scCommand.Parameters.Add("@ProductCategoryActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategoryActive", SqlDbType.Bit).Value = blnProductCategoryActive
                    End If
                    If Not intfldProductCategoryGroup.HasValue Then
                        scCommand.Parameters.Add("@fldProductCategoryGroup", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductCategoryGroup", SqlDbType.Int).Value = intfldProductCategoryGroup
                    End If
                    ' The caller's connection stays open after this call; only the command is
                    ' disposed.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exx As System.Threading.ThreadAbortException
                ' A thread abort is traced and rethrown with its own type and stack.
                ptTrace.Exception(exx)
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                ' Other failures are wrapped, with the SQL exception kept as InnerException; the
                ' caller's connection is left as it was.
                Throw New ApplicationException("clsDbProductCategory.Update: Error updating record in table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    'Updates the specified row in the ProductCategory table in the database
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
                             ByVal drRow As clsDrProductCategory)
        ' Full-row update over a caller's open connection, without a transaction. The connection's
        ' lifetime and state stay with the caller.
        Using ptTrace As New modPerformance.TraceObject
            Try
                Dim strSql As String =
                    "UPDATE [ProductCategory] SET " &
                    "[fldProductCategoryDescription] = @fldProductCategoryDescription, " &
                    "[fldProductCategoryActive] = @fldProductCategoryActive, " &
                    "[ProductCategoryForeColor] = @ProductCategoryForeColor, " &
                    "[ProductCategoryBackColor] = @ProductCategoryBackColor, " &
                    "[ProductCategorySortOrder] = @ProductCategorySortOrder, " &
                    "[ProductCategoryDescription] = @ProductCategoryDescription, " &
                    "[ProductID] = @ProductID, " &
                    "[ProductCategoryActive] = @ProductCategoryActive, " &
                    "[fldProductCategoryGroup] = @fldProductCategoryGroup " &
                    "WHERE [fldProductCategoryID] = @fldProductCategoryID"

                ' The command borrows scConnection, and disposing the command does not close it.
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Each value comes from the row column named by the matching FieldName
                    ' constant, so DBNull in a column writes NULL.
                    scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductCategoryID)
                    scCommand.Parameters.Add("@fldProductCategoryDescription", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCategoryDescription)
                    scCommand.Parameters.Add("@fldProductCategoryActive", SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductCategoryActive)
                    scCommand.Parameters.Add("@ProductCategoryForeColor", SqlDbType.Char).Value = drRow.Item(FieldNameProductCategoryForeColor)
                    scCommand.Parameters.Add("@ProductCategoryBackColor", SqlDbType.Char).Value = drRow.Item(FieldNameProductCategoryBackColor)
                    scCommand.Parameters.Add("@ProductCategorySortOrder", SqlDbType.Int).Value = drRow.Item(FieldNameProductCategorySortOrder)
                    scCommand.Parameters.Add("@ProductCategoryDescription", SqlDbType.NVarChar).Value = drRow.Item(FieldNameProductCategoryDescription)
                    scCommand.Parameters.Add("@ProductID", SqlDbType.Decimal).Value = drRow.Item(FieldNameProductID)
                    scCommand.Parameters.Add("@ProductCategoryActive", SqlDbType.Bit).Value = drRow.Item(FieldNameProductCategoryActive)
                    scCommand.Parameters.Add("@fldProductCategoryGroup", SqlDbType.Int).Value = drRow.Item(FieldNamefldProductCategoryGroup)
                    ' Zero matched rows are not reported, because the count returned here is
                    ' discarded.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exx As System.Threading.ThreadAbortException
                ptTrace.Exception(exx)
                ' A thread abort is rethrown unchanged after tracing.
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                ' Other errors are wrapped with the original kept inside.
                Throw New ApplicationException("clsDbProductCategory.Update: Error updating record in table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    'Updates selected fields in the specified row in the ProductCategory table in the database
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
                             ByVal lngfldProductCategoryID As Long,
                             ByVal ParamArray aspParams() As SqlParameter)
        ' Partial update over a caller's open connection. It builds the same SET list from
        ' parameter names as the standalone partial overload, but leaves the connection to the
        ' caller.
        Using ptTrace As New modPerformance.TraceObject
            Dim strSql As String

            Dim lstSql As New List(Of String)
            Try
                For Each sp As SqlParameter In aspParams
                    ' All names are validated before the command is created, so one bad parameter
                    ' stops the whole update and no column is written.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' For example, "@fldProductCategoryGroup" becomes "[fldProductCategoryGroup] =
                    ' @fldProductCategoryGroup".
                    lstSql.Add("[" & sp.ParameterName.TrimStart("@"c) & "] = " & sp.ParameterName)
                Next
                ' With a single parameter there is no comma: "SET [ProductCategoryActive] =
                ' @ProductCategoryActive WHERE [fldProductCategoryID] = @fldProductCategoryID".
                strSql = "UPDATE [ProductCategory] SET " & String.Join(", ", lstSql.ToArray()) & " WHERE [fldProductCategoryID] = @fldProductCategoryID"

                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The method adds the key itself, so aspParams must not contain
                    ' @fldProductCategoryID.
                    scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = lngfldProductCategoryID
                    ' The caller's parameter objects are attached directly, with their own
                    ' SqlDbType and value.
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exx As System.Threading.ThreadAbortException
                ptTrace.Exception(exx)
                ' A thread abort is passed through unchanged.
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                ' Validation errors and SQL errors both arrive here wrapped, with the original as
                ' InnerException.
                Throw New ApplicationException("clsDbProductCategory.Update: Error updating record in table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    'Updates the specified row in the ProductCategory table in the database
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
                             ByVal stTransaction As SqlTransaction,
                             ByVal lngfldProductCategoryID As Long,
                             ByVal strfldProductCategoryDescription As String,
                             ByVal blnfldProductCategoryActive As Boolean,
                             ByVal strProductCategoryForeColor As String,
                             ByVal strProductCategoryBackColor As String,
                             ByVal intProductCategorySortOrder As Integer?,
                             ByVal strProductCategoryDescription As String,
                             ByVal decProductID As Decimal?,
                             ByVal blnProductCategoryActive As Boolean?,
                             ByVal intfldProductCategoryGroup As Integer?)
        ' Full value-list update enlisted in a caller's transaction. stTransaction must have been
        ' started on scConnection. Commit or rollback is left to the caller, so the change is not
        ' permanent until the caller commits.
        Using ptTrace As New modPerformance.TraceObject
            Try
                Dim strSql As String =
                    "UPDATE [ProductCategory] SET " &
                    "[fldProductCategoryDescription] = @fldProductCategoryDescription, " &
                    "[fldProductCategoryActive] = @fldProductCategoryActive, " &
                    "[ProductCategoryForeColor] = @ProductCategoryForeColor, " &
                    "[ProductCategoryBackColor] = @ProductCategoryBackColor, " &
                    "[ProductCategorySortOrder] = @ProductCategorySortOrder, " &
                    "[ProductCategoryDescription] = @ProductCategoryDescription, " &
                    "[ProductID] = @ProductID, " &
                    "[ProductCategoryActive] = @ProductCategoryActive, " &
                    "[fldProductCategoryGroup] = @fldProductCategoryGroup " &
                    "WHERE [fldProductCategoryID] = @fldProductCategoryID"

                ' While the connection has a pending transaction, the command must carry it. A
                ' transaction that belongs to another connection, or one already completed, makes
                ' ExecuteNonQuery throw.
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The key and the first two data columns are bound directly, and the optional
                    ' ones below are mapped to DBNull when absent.
                    scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = lngfldProductCategoryID
                    scCommand.Parameters.Add("@fldProductCategoryDescription", SqlDbType.VarChar).Value = strfldProductCategoryDescription
                    scCommand.Parameters.Add("@fldProductCategoryActive", SqlDbType.Bit).Value = blnfldProductCategoryActive
                    ' If the colour, sort-order, description, product, flag or group arguments are
                    ' Nothing or have no value, they become DBNull.Value and write NULL, as in the
                    ' connection-only overload.
                    If strProductCategoryForeColor Is Nothing Then
                        scCommand.Parameters.Add("@ProductCategoryForeColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategoryForeColor", SqlDbType.Char).Value = strProductCategoryForeColor
                    End If
                    If strProductCategoryBackColor Is Nothing Then
                        scCommand.Parameters.Add("@ProductCategoryBackColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategoryBackColor", SqlDbType.Char).Value = strProductCategoryBackColor
                    End If
                    If Not intProductCategorySortOrder.HasValue Then
                        scCommand.Parameters.Add("@ProductCategorySortOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategorySortOrder", SqlDbType.Int).Value = intProductCategorySortOrder
                    End If
                    If strProductCategoryDescription Is Nothing Then
                        scCommand.Parameters.Add("@ProductCategoryDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategoryDescription", SqlDbType.NVarChar).Value = strProductCategoryDescription
                    End If
                    If Not decProductID.HasValue Then
                        scCommand.Parameters.Add("@ProductID", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductID", SqlDbType.Decimal).Value = decProductID
                    End If
                    If Not blnProductCategoryActive.HasValue Then
                        scCommand.Parameters.Add("@ProductCategoryActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductCategoryActive", SqlDbType.Bit).Value = blnProductCategoryActive
                    End If
                    If Not intfldProductCategoryGroup.HasValue Then
                        scCommand.Parameters.Add("@fldProductCategoryGroup", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductCategoryGroup", SqlDbType.Int).Value = intfldProductCategoryGroup
                    End If
                    ' On failure the method does not roll back; it traces, wraps and rethrows, and
                    ' leaves the transaction to the caller.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exx As System.Threading.ThreadAbortException
                ptTrace.Exception(exx)
                ' A thread abort is rethrown as is.
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                ' Other errors are wrapped; the caller decides whether to roll back.
                Throw New ApplicationException("clsDbProductCategory.Update: Error updating record in table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    'Updates the specified row in the ProductCategory table in the database
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
                             ByVal stTransaction As SqlTransaction,
                             ByVal drRow As clsDrProductCategory)
        ' Full-row update from a typed row inside the caller's transaction, on the caller's
        ' connection.
        Using ptTrace As New modPerformance.TraceObject
            Try
                Dim strSql As String =
                    "UPDATE [ProductCategory] SET " &
                    "[fldProductCategoryDescription] = @fldProductCategoryDescription, " &
                    "[fldProductCategoryActive] = @fldProductCategoryActive, " &
                    "[ProductCategoryForeColor] = @ProductCategoryForeColor, " &
                    "[ProductCategoryBackColor] = @ProductCategoryBackColor, " &
                    "[ProductCategorySortOrder] = @ProductCategorySortOrder, " &
                    "[ProductCategoryDescription] = @ProductCategoryDescription, " &
                    "[ProductID] = @ProductID, " &
                    "[ProductCategoryActive] = @ProductCategoryActive, " &
                    "[fldProductCategoryGroup] = @fldProductCategoryGroup " &
                    "WHERE [fldProductCategoryID] = @fldProductCategoryID"

                ' Binding the transaction here lets the update take part in the caller's unit of
                ' work.
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' Row values, including DBNull for null columns, are sent unchanged.
                    scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductCategoryID)
                    scCommand.Parameters.Add("@fldProductCategoryDescription", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCategoryDescription)
                    scCommand.Parameters.Add("@fldProductCategoryActive", SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductCategoryActive)
                    scCommand.Parameters.Add("@ProductCategoryForeColor", SqlDbType.Char).Value = drRow.Item(FieldNameProductCategoryForeColor)
                    scCommand.Parameters.Add("@ProductCategoryBackColor", SqlDbType.Char).Value = drRow.Item(FieldNameProductCategoryBackColor)
                    scCommand.Parameters.Add("@ProductCategorySortOrder", SqlDbType.Int).Value = drRow.Item(FieldNameProductCategorySortOrder)
                    scCommand.Parameters.Add("@ProductCategoryDescription", SqlDbType.NVarChar).Value = drRow.Item(FieldNameProductCategoryDescription)
                    scCommand.Parameters.Add("@ProductID", SqlDbType.Decimal).Value = drRow.Item(FieldNameProductID)
                    scCommand.Parameters.Add("@ProductCategoryActive", SqlDbType.Bit).Value = drRow.Item(FieldNameProductCategoryActive)
                    scCommand.Parameters.Add("@fldProductCategoryGroup", SqlDbType.Int).Value = drRow.Item(FieldNamefldProductCategoryGroup)
                    ' The count is discarded, so a missing ID does not fail the transaction.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exx As System.Threading.ThreadAbortException
                ptTrace.Exception(exx)
                ' A thread abort is traced and rethrown unchanged.
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                ' Other errors are wrapped without rolling back the caller's transaction.
                Throw New ApplicationException("clsDbProductCategory.Update: Error updating record in table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    'Updates selected fields in the specified row in the ProductCategory table in the database
    Friend Shared Sub Update(ByVal scConnection As SqlConnection,
                             ByVal stTransaction As SqlTransaction,
                             ByVal lngfldProductCategoryID As Long,
                             ByVal ParamArray aspParams() As SqlParameter)
        ' Partial update inside the caller's transaction: only the columns named by aspParams
        ' change, and commit or rollback stays with the caller.
        Using ptTrace As New modPerformance.TraceObject
            Dim strSql As String

            Dim lstSql As New List(Of String)
            Try
                For Each sp As SqlParameter In aspParams
                    ' A name without a leading @ aborts the call before the command is created, so
                    ' nothing is sent to the server.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' The column name is the parameter name without its @, so the parameter names
                    ' must match real ProductCategory columns.
                    lstSql.Add("[" & sp.ParameterName.TrimStart("@"c) & "] = " & sp.ParameterName)
                Next
                ' The key always goes in the WHERE clause, and the caller's parameters form only
                ' the SET list.
                strSql = "UPDATE [ProductCategory] SET " & String.Join(", ", lstSql.ToArray()) & " WHERE [fldProductCategoryID] = @fldProductCategoryID"

                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The key is bound by the method, never taken from aspParams.
                    scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = lngfldProductCategoryID
                    ' The caller's SqlParameter instances join this command's collection directly.
                    scCommand.Parameters.AddRange(aspParams)
                    ' The row count is ignored, so no match means no change and no error.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch exx As System.Threading.ThreadAbortException
                ptTrace.Exception(exx)
                ' A thread abort is rethrown unchanged.
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                ' Other errors are wrapped; the transaction stays open for the caller to resolve.
                Throw New ApplicationException("clsDbProductCategory.Update: Error updating record in table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '-----------------------------------------------------------------------
    'GetData
    '-----------------------------------------------------------------------
    'Returns the first row of the ProductCategory table in the database
    Friend Shared Function GetDataRow() As clsDrProductCategory
        ' Reads the ProductCategory table and returns its first row as a typed row, or Nothing
        ' when the table is empty.
        Using ptTrace As New modPerformance.TraceObject
            Dim drRow As clsDrProductCategory = Nothing
            Try
                ' With no WHERE or ORDER BY, every row is fetched, and "first" is whatever row the
                ' server returns first. It is not tied to the lowest ID or to the sort-order
                ' column.
                Dim strSql As String =
                    "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], " &
                    "[ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], " &
                    "[ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] " &
                    "FROM [ProductCategory]"

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                            ' Filling the typed table makes each row a clsDrProductCategory, which
                            ' the CType below depends on.
                            Using dtTable As New clsDtProductCategory
                                ' The adapter loads the whole result into the table, even though
                                ' only one row is kept.
                                sdaAdapter.Fill(dtTable)
                                ' If the result is empty, the check fails and drRow stays Nothing.
                                If dtTable.Rows.Count > 0 Then
                                    drRow = CType(dtTable.Rows(0), clsDrProductCategory)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exx As System.Threading.ThreadAbortException
                ptTrace.Exception(exx)
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                ' Errors are wrapped with this method's name and the table, keeping the original
                ' as InnerException.
                Throw New ApplicationException("clsDbProductCategory.GetDataRow: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
            ' This is reached only when no exception escaped, since both catch blocks rethrow, and
            ' it returns either the first row or Nothing.
            Return drRow
        End Using
    End Function

End Class
