' Inserts and updates rows of the PosReceiptOptions table, where a row is found by its ReceiptName
' and ReceiptOptionName pair. Each method builds a parameterized INSERT or UPDATE, runs it with
' ExecuteNonQuery and ignores the row count. The overloads differ in how they get a connection:
' some open their own from g_strConnectionString, some use an open connection the caller passes
' in, and some also enlist a transaction the caller passes in. Every method records failures on
' its TraceObject. Thread aborts are rethrown as they are, and any other exception is wrapped in
' an ApplicationException that keeps the original as its inner exception.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosReceiptOptions
    ''' <summary>
    ''' The FieldName constants are the column names, and they are also the keys used to index the
    ''' clsDrPosReceiptOptions row in the ManualKeys and Update(drRow) overloads, so renaming a
    ''' column means changing both.
    ''' </summary>
    Public Const FieldNameReceiptName As String = "ReceiptName"
    ''' <summary>
    ''' The FieldType constants are not read by any method here; each parameter repeats its
    ''' SqlDbType as a literal, so a type change has to be made in both places.
    ''' </summary>
    Public Const FieldTypeReceiptName As SqlDbType = SqlDbType.VarChar

    Public Const FieldNameReceiptOptionName As String = "ReceiptOptionName"
    Public Const FieldTypeReceiptOptionName As SqlDbType = SqlDbType.VarChar

    ''' <summary>
    ''' Sort order is the only column the field-wise overloads take as nullable (Integer?), so it is
    ''' the only one they can write as NULL.
    ''' </summary>
    Public Const FieldNameReceiptOptionSortOrder As String = "ReceiptOptionSortOrder"
    Public Const FieldTypeReceiptOptionSortOrder As SqlDbType = SqlDbType.Int

    Public Const FieldNameReceiptOptionValue As String = "ReceiptOptionValue"
    ''' <summary>
    ''' A Boolean argument or row value is sent as SQL bit, which stores True as 1 and False as 0.
    ''' </summary>
    Public Const FieldTypeReceiptOptionValue As SqlDbType = SqlDbType.Bit

    ''' <summary>
    ''' Opens a new connection for one INSERT and closes it before returning, so the row is
    ''' committed on its own and cannot join a caller's transaction.
    ''' </summary>
    Friend Shared Sub Insert(ByVal strReceiptName As String, _
        ByVal strReceiptOptionName As String, _
        ByVal intReceiptOptionSortOrder As Integer?, _
        ByVal blnReceiptOptionValue As Boolean)
        Using tmrTrace As New TraceObject
            Try
                ' All four columns are named and supplied, so the statement does not depend on the
                ' table's column order and no column default is used.
                Const strSql As String = "INSERT INTO [PosReceiptOptions] ([ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]) VALUES (@ReceiptName, @ReceiptOptionName, @ReceiptOptionSortOrder, @ReceiptOptionValue)"
                ' The Using block disposes the connection even when the insert throws, so a
                ' failure cannot leak a pooled connection.
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmdInsert As New SqlCommand(strSql, cn)
                        ' The value is in seconds, so the statement may run for up to a minute
                        ' before SqlClient gives up.
                        cmdInsert.CommandTimeout = 60
                        cmdInsert.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
                        cmdInsert.Parameters.Add("@ReceiptOptionName", SqlDbType.VarChar).Value = strReceiptOptionName
                        ' A parameter whose Value is Nothing is not sent as SQL NULL, so an empty
                        ' Integer? has to become DBNull.Value explicitly.
                        If Not intReceiptOptionSortOrder.HasValue Then
                            cmdInsert.Parameters.Add("@ReceiptOptionSortOrder", SqlDbType.Int).Value = DBNull.Value
                        Else
                            ' The nullable is boxed to its Integer, so for example 3 is sent as
                            ' int 3.
                            cmdInsert.Parameters.Add("@ReceiptOptionSortOrder", SqlDbType.Int).Value = intReceiptOptionSortOrder
                        End If
                        cmdInsert.Parameters.Add("@ReceiptOptionValue", SqlDbType.Bit).Value = blnReceiptOptionValue
                        ' The affected-row count is discarded; a server error such as a constraint
                        ' violation arrives as a SqlException and is wrapped by the general Catch
                        ' below.
                        cmdInsert.ExecuteNonQuery()
                    End Using
                    ' Close returns the connection to the pool on the success path; on an
                    ' exception the end of the Using block does the same.
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' This clause must stay ahead of the general one, because VB tests Catch clauses
                ' in order and the general clause would otherwise wrap the abort in an
                ' ApplicationException.
                tmrTrace.Exception(ex) 'Normal
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                ' The message gains a method and table prefix, and the original exception is kept
                ' as InnerException, so the SqlException details stay reachable.
                Throw New System.ApplicationException("clsDbPosReceiptOptions.Insert: Error inserting record to table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Takes all four values from the row by column name and passes them as the row returns them,
    ''' with no HasValue test; a DBNull in the row is sent as NULL.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPosReceiptOptions)
        Using tmrTrace As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosReceiptOptions] ([ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]) VALUES (@ReceiptName, @ReceiptOptionName, @ReceiptOptionSortOrder, @ReceiptOptionValue)"
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmdInsert As New SqlCommand(strSql, cn)
                        cmdInsert.CommandTimeout = 60
                        ' The key values come from the row as well, so the row's indexer has to
                        ' return usable values for all four FieldName keys.
                        cmdInsert.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptName)
                        cmdInsert.Parameters.Add("@ReceiptOptionName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptOptionName)
                        cmdInsert.Parameters.Add("@ReceiptOptionSortOrder", SqlDbType.Int).Value = drRow(FieldNameReceiptOptionSortOrder)
                        cmdInsert.Parameters.Add("@ReceiptOptionValue", SqlDbType.Bit).Value = drRow(FieldNameReceiptOptionValue)
                        cmdInsert.ExecuteNonQuery()
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                tmrTrace.Exception(ex) 'Normal
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosReceiptOptions.Insert: Error inserting record to table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The caller owns scConnection: it must already be open, and it is neither opened nor closed
    ''' here, so several calls can share one connection.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal strReceiptName As String, _
        ByVal strReceiptOptionName As String, _
        ByVal intReceiptOptionSortOrder As Integer?, _
        ByVal blnReceiptOptionValue As Boolean)

        Using tmrTrace As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosReceiptOptions] ([ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]) VALUES (@ReceiptName, @ReceiptOptionName, @ReceiptOptionSortOrder, @ReceiptOptionValue)"
                ' No transaction is attached; if the connection has a pending local transaction,
                ' SqlClient refuses to run the command, and the overload that takes stTransaction
                ' should be used instead.
                Using cmdInsert As New SqlCommand(strSql, scConnection)
                    cmdInsert.CommandTimeout = 60
                    cmdInsert.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
                    cmdInsert.Parameters.Add("@ReceiptOptionName", SqlDbType.VarChar).Value = strReceiptOptionName
                    If Not intReceiptOptionSortOrder.HasValue Then
                        cmdInsert.Parameters.Add("@ReceiptOptionSortOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@ReceiptOptionSortOrder", SqlDbType.Int).Value = intReceiptOptionSortOrder
                    End If
                    cmdInsert.Parameters.Add("@ReceiptOptionValue", SqlDbType.Bit).Value = blnReceiptOptionValue
                    ' Unlike the own-connection overloads, nothing is closed afterwards; the
                    ' connection stays open for the caller's next command.
                    cmdInsert.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tmrTrace.Exception(ex) 'Normal
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosReceiptOptions.Insert: Error inserting record to table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based insert on a caller-owned open connection; values pass through from the row exactly
    ''' as in the connection-less InsertManualKeys.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosReceiptOptions)
        Using tmrTrace As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosReceiptOptions] ([ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]) VALUES (@ReceiptName, @ReceiptOptionName, @ReceiptOptionSortOrder, @ReceiptOptionValue)"
                Using cmdInsert As New SqlCommand(strSql, scConnection)
                    cmdInsert.CommandTimeout = 60
                    cmdInsert.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptName)
                    cmdInsert.Parameters.Add("@ReceiptOptionName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptOptionName)
                    ' A sort order held in the row is used as it stands, with no conversion from a
                    ' nullable as in Insert.
                    cmdInsert.Parameters.Add("@ReceiptOptionSortOrder", SqlDbType.Int).Value = drRow(FieldNameReceiptOptionSortOrder)
                    cmdInsert.Parameters.Add("@ReceiptOptionValue", SqlDbType.Bit).Value = drRow(FieldNameReceiptOptionValue)
                    cmdInsert.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tmrTrace.Exception(ex) 'Normal
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosReceiptOptions.Insert: Error inserting record to table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Enlists the insert in stTransaction, so it becomes permanent only when the caller commits,
    ''' and a rollback removes it.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strReceiptName As String, _
        ByVal strReceiptOptionName As String, _
        ByVal intReceiptOptionSortOrder As Integer?, _
        ByVal blnReceiptOptionValue As Boolean)

        Using tmrTrace As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosReceiptOptions] ([ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]) VALUES (@ReceiptName, @ReceiptOptionName, @ReceiptOptionSortOrder, @ReceiptOptionValue)"
                ' stTransaction must have been started on scConnection; SqlClient rejects a
                ' command whose transaction belongs to a different connection.
                Using cmdInsert As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdInsert.CommandTimeout = 60
                    cmdInsert.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
                    cmdInsert.Parameters.Add("@ReceiptOptionName", SqlDbType.VarChar).Value = strReceiptOptionName
                    If Not intReceiptOptionSortOrder.HasValue Then
                        cmdInsert.Parameters.Add("@ReceiptOptionSortOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdInsert.Parameters.Add("@ReceiptOptionSortOrder", SqlDbType.Int).Value = intReceiptOptionSortOrder
                    End If
                    cmdInsert.Parameters.Add("@ReceiptOptionValue", SqlDbType.Bit).Value = blnReceiptOptionValue
                    cmdInsert.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tmrTrace.Exception(ex) 'Normal
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosReceiptOptions.Insert: Error inserting record to table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based insert inside the caller's transaction; the caller owns the connection and the
    ''' transaction and must commit or roll back.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosReceiptOptions)
        Using tmrTrace As New TraceObject
            Try
                Const strSql As String = "INSERT INTO [PosReceiptOptions] ([ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]) VALUES (@ReceiptName, @ReceiptOptionName, @ReceiptOptionSortOrder, @ReceiptOptionValue)"
                ' The command is bound to both connection and transaction, so it sees the
                ' transaction's uncommitted work and is undone with it.
                Using cmdInsert As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdInsert.CommandTimeout = 60
                    cmdInsert.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptName)
                    cmdInsert.Parameters.Add("@ReceiptOptionName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptOptionName)
                    cmdInsert.Parameters.Add("@ReceiptOptionSortOrder", SqlDbType.Int).Value = drRow(FieldNameReceiptOptionSortOrder)
                    cmdInsert.Parameters.Add("@ReceiptOptionValue", SqlDbType.Bit).Value = drRow(FieldNameReceiptOptionValue)
                    cmdInsert.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tmrTrace.Exception(ex) 'Normal
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosReceiptOptions.Insert: Error inserting record to table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Finds the row by the name pair and rewrites only sort order and value; the two key columns
    ''' are never changed by this statement.
    ''' </summary>
    Friend Shared Sub Update(ByVal strReceiptName As String, ByVal strReceiptOptionName As String, _
        ByVal intReceiptOptionSortOrder As Integer?, _
        ByVal blnReceiptOptionValue As Boolean)

        Using tmrTrace As New TraceObject
            Try
                ' If no row matches both keys, the UPDATE affects zero rows and, since the count
                ' is ignored, the call returns without error.
                Const strSql As String = "UPDATE [PosReceiptOptions] SET [ReceiptOptionSortOrder] = @ReceiptOptionSortOrder, [ReceiptOptionValue] = @ReceiptOptionValue WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmdUpdate As New SqlCommand(strSql, cn)
                        cmdUpdate.CommandTimeout = 60
                        cmdUpdate.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
                        cmdUpdate.Parameters.Add("@ReceiptOptionName", SqlDbType.VarChar).Value = strReceiptOptionName
                        ' As in Insert, an empty sort order becomes DBNull.Value, which writes
                        ' NULL over any stored sort order.
                        If Not intReceiptOptionSortOrder.HasValue Then
                            cmdUpdate.Parameters.Add("@ReceiptOptionSortOrder", SqlDbType.Int).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@ReceiptOptionSortOrder", SqlDbType.Int).Value = intReceiptOptionSortOrder
                        End If
                        cmdUpdate.Parameters.Add("@ReceiptOptionValue", SqlDbType.Bit).Value = blnReceiptOptionValue
                        ' The row count is not checked, so callers cannot tell from this method
                        ' whether a row existed.
                        cmdUpdate.ExecuteNonQuery()
                    End Using
                    cn.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tmrTrace.Exception(ex) 'Normal
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosReceiptOptions.Update: Error updating record in table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates from a row object on a new connection; the row's name values select the target and
    ''' its other two values overwrite the stored ones.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrPosReceiptOptions)
        Using tmrTrace As New TraceObject
            Try
                Const strSql As String = "UPDATE [PosReceiptOptions] SET [ReceiptOptionSortOrder] = @ReceiptOptionSortOrder, [ReceiptOptionValue] = @ReceiptOptionValue WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmdUpdate As New SqlCommand(strSql, cn)
                        cmdUpdate.CommandTimeout = 60
                        ' Both key values come from the row, so a row whose names differ from the
                        ' stored row updates a different record or none.
                        cmdUpdate.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptName)
                        cmdUpdate.Parameters.Add("@ReceiptOptionName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptOptionName)
                        ' Whatever the row holds for sort order, including DBNull, is written with
                        ' no conversion.
                        cmdUpdate.Parameters.Add("@ReceiptOptionSortOrder", SqlDbType.Int).Value = drRow(FieldNameReceiptOptionSortOrder)
                        cmdUpdate.Parameters.Add("@ReceiptOptionValue", SqlDbType.Bit).Value = drRow(FieldNameReceiptOptionValue)
                        cmdUpdate.ExecuteNonQuery()
                    End Using
                    cn.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tmrTrace.Exception(ex) 'Normal
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosReceiptOptions.Update: Error updating record in table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates only the columns the caller names through aspParams, which lets a caller change one
    ''' column without supplying the other.
    ''' </summary>
    Friend Shared Sub Update(ByVal strReceiptName As String, ByVal strReceiptOptionName As String, ByVal ParamArray aspParams() As SqlParameter)
        Using tmrTrace As New TraceObject
            Try
                Dim slstColumns As New List(Of String)
                ' Each parameter name is checked before any connection opens, so a badly named
                ' parameter fails without a database round trip.
                For Each spParam As SqlParameter In aspParams
                    ' This exception is caught by the general Catch below and wrapped again, so
                    ' callers find this message in the InnerException.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The column is the parameter name without its leading at sign; for example,
                    ' @ReceiptOptionValue yields "[ReceiptOptionValue] = @ReceiptOptionValue".
                    slstColumns.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next spParam
                ' With @ReceiptOptionSortOrder and @ReceiptOptionValue passed, the SET list reads
                ' "[ReceiptOptionSortOrder] = @ReceiptOptionSortOrder, [ReceiptOptionValue] =
                ' @ReceiptOptionValue". With no parameters the SET list is empty, the server
                ' rejects the statement, and the error comes back wrapped.
                Dim strSql As String = "UPDATE [PosReceiptOptions] SET " & String.Join(", ", slstColumns.ToArray()) & " WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmdUpdate As New SqlCommand(strSql, cn)
                        cmdUpdate.CommandTimeout = 60
                        ' The key parameters are added here, so a caller parameter named
                        ' @ReceiptName or @ReceiptOptionName would give the command two parameters
                        ' with the same name.
                        cmdUpdate.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
                        cmdUpdate.Parameters.Add("@ReceiptOptionName", SqlDbType.VarChar).Value = strReceiptOptionName
                        ' The caller's parameters keep their own SqlDbType and Value, so their
                        ' types must match the columns their names produce.
                        cmdUpdate.Parameters.AddRange(aspParams)
                        cmdUpdate.ExecuteNonQuery()
                    End Using
                    cn.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tmrTrace.Exception(ex) 'Normal
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosReceiptOptions.Update: Error updating record in table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The same fixed two-column update, run on a caller-owned open connection that is left open
    ''' afterwards.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal strReceiptName As String, ByVal strReceiptOptionName As String, _
        ByVal intReceiptOptionSortOrder As Integer?, _
        ByVal blnReceiptOptionValue As Boolean)

        Using tmrTrace As New TraceObject
            Try
                Const strSql As String = "UPDATE [PosReceiptOptions] SET [ReceiptOptionSortOrder] = @ReceiptOptionSortOrder, [ReceiptOptionValue] = @ReceiptOptionValue WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"
                Using cmdUpdate As New SqlCommand(strSql, scConnection)
                    cmdUpdate.CommandTimeout = 60
                    cmdUpdate.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
                    cmdUpdate.Parameters.Add("@ReceiptOptionName", SqlDbType.VarChar).Value = strReceiptOptionName
                    ' An empty sort order is still converted to DBNull.Value, so NULL is stored.
                    If Not intReceiptOptionSortOrder.HasValue Then
                        cmdUpdate.Parameters.Add("@ReceiptOptionSortOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@ReceiptOptionSortOrder", SqlDbType.Int).Value = intReceiptOptionSortOrder
                    End If
                    cmdUpdate.Parameters.Add("@ReceiptOptionValue", SqlDbType.Bit).Value = blnReceiptOptionValue
                    cmdUpdate.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tmrTrace.Exception(ex) 'Normal
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosReceiptOptions.Update: Error updating record in table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based update on a caller-owned open connection; the row supplies both the keys and the
    ''' new values.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosReceiptOptions)
        Using tmrTrace As New TraceObject
            Try
                Const strSql As String = "UPDATE [PosReceiptOptions] SET [ReceiptOptionSortOrder] = @ReceiptOptionSortOrder, [ReceiptOptionValue] = @ReceiptOptionValue WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"
                Using cmdUpdate As New SqlCommand(strSql, scConnection)
                    cmdUpdate.CommandTimeout = 60
                    cmdUpdate.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptName)
                    cmdUpdate.Parameters.Add("@ReceiptOptionName", SqlDbType.VarChar).Value = drRow(FieldNameReceiptOptionName)
                    cmdUpdate.Parameters.Add("@ReceiptOptionSortOrder", SqlDbType.Int).Value = drRow(FieldNameReceiptOptionSortOrder)
                    cmdUpdate.Parameters.Add("@ReceiptOptionValue", SqlDbType.Bit).Value = drRow(FieldNameReceiptOptionValue)
                    cmdUpdate.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tmrTrace.Exception(ex) 'Normal
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosReceiptOptions.Update: Error updating record in table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The column-list update on a caller-owned connection; it builds the SQL the same way, so the
    ''' same naming rules for aspParams apply.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal strReceiptName As String, ByVal strReceiptOptionName As String, ByVal ParamArray aspParams() As SqlParameter)
        Using tmrTrace As New TraceObject
            Try
                Dim slstColumns As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' For example, a parameter named @ReceiptOptionSortOrder turns into the clause
                    ' "[ReceiptOptionSortOrder] = @ReceiptOptionSortOrder".
                    slstColumns.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next spParam
                Dim strSql As String = "UPDATE [PosReceiptOptions] SET " & String.Join(", ", slstColumns.ToArray()) & " WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"
                Using cmdUpdate As New SqlCommand(strSql, scConnection)
                    cmdUpdate.CommandTimeout = 60
                    cmdUpdate.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
                    cmdUpdate.Parameters.Add("@ReceiptOptionName", SqlDbType.VarChar).Value = strReceiptOptionName
                    ' The parameters are added after the two key parameters; their position in the
                    ' collection does not matter because SqlClient binds by name.
                    cmdUpdate.Parameters.AddRange(aspParams)
                    cmdUpdate.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tmrTrace.Exception(ex) 'Normal
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosReceiptOptions.Update: Error updating record in table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the fixed two-column update inside the caller's transaction, so the change becomes
    ''' permanent only when the caller commits.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strReceiptName As String, ByVal strReceiptOptionName As String, _
        ByVal intReceiptOptionSortOrder As Integer?, _
        ByVal blnReceiptOptionValue As Boolean)

        Using tmrTrace As New TraceObject
            Try
                Const strSql As String = "UPDATE [PosReceiptOptions] SET [ReceiptOptionSortOrder] = @ReceiptOptionSortOrder, [ReceiptOptionValue] = @ReceiptOptionValue WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"
                ' The transaction must belong to scConnection; otherwise SqlClient refuses to run
                ' the command and the error comes back wrapped.
                Using cmdUpdate As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdUpdate.CommandTimeout = 60
                    cmdUpdate.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
                    cmdUpdate.Parameters.Add("@ReceiptOptionName", SqlDbType.VarChar).Value = strReceiptOptionName
                    If Not intReceiptOptionSortOrder.HasValue Then
                        cmdUpdate.Parameters.Add("@ReceiptOptionSortOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdUpdate.Parameters.Add("@ReceiptOptionSortOrder", SqlDbType.Int).Value = intReceiptOptionSortOrder
                    End If
                    cmdUpdate.Parameters.Add("@ReceiptOptionValue", SqlDbType.Bit).Value = blnReceiptOptionValue
                    ' As in the other overloads, zero matched rows is not treated as an error.
                    cmdUpdate.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tmrTrace.Exception(ex) 'Normal
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosReceiptOptions.Update: Error updating record in table ""PosReceiptOptions"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
