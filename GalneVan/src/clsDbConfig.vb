' Writes rows of the SQL Server [Config] table, each picked out by its fldConfigKey column,
' through parameterized INSERT and UPDATE statements. Each operation comes in three connection
' variants. One opens and closes its own connection from g_strConnectionString, one runs on an
' open connection the caller owns, and one also enlists the command in the caller's transaction.
' Values arrive as separate strings (where Nothing becomes SQL NULL), as a clsDrConfig row read
' through the column-name constants, or as caller-built SqlParameters for partial updates. Every
' method shares one error path: the exception goes to a TraceObject, then thread aborts are
' rethrown as is and everything else is wrapped in an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbConfig

    ''' <summary>
    ''' Column names of [Config]. The FieldName constants index clsDrConfig rows in the row-based
    ''' overloads. Each FieldType constant matches the SqlDbType given to that column's parameter
    ''' below, so a schema change must update both places.
    ''' </summary>
    Public Const FieldNamefldConfigKey As String = "fldConfigKey"
    Public Const FieldTypefldConfigKey As SqlDbType = SqlDbType.VarChar
    Public Const FieldNamefldConfigValue As String = "fldConfigValue"
    Public Const FieldTypefldConfigValue As SqlDbType = SqlDbType.VarChar
    ''' <summary>
    ''' The description is the only column bound as Unicode NVarChar; the key and the value are
    ''' bound as VarChar.
    ''' </summary>
    Public Const FieldNameConfigDescription As String = "ConfigDescription"
    Public Const FieldTypeConfigDescription As SqlDbType = SqlDbType.NVarChar

    ''' <summary>
    ''' Inserts one row on a fresh connection that this method opens and closes, so the statement
    ''' commits on its own and cannot join a caller's transaction. A Nothing value or description is
    ''' stored as NULL, while an empty string is stored as an empty string.
    ''' </summary>
    Friend Shared Sub Insert( _
        ByVal strfldConfigKey As String, _
        ByVal strfldConfigValue As String, _
        ByVal strConfigDescription As String)
        ' The trace object lives for the whole call, including the catch blocks that report to it,
        ' and is disposed when the call ends either way.
        Using trace As New TraceObject

            Try
                Dim strSQL As String = "INSERT INTO [Config] ([fldConfigKey], [fldConfigValue], [ConfigDescription]) " & _
                                       "VALUES (@fldConfigKey, @fldConfigValue, @ConfigDescription)"

                ' The Using block disposes the connection even when Open or ExecuteNonQuery
                ' throws, so a failure does not leave this connection open.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCmd As New SqlCommand(strSQL, scConnection)

                        ' CommandTimeout counts seconds; a statement still running after 60 is
                        ' cancelled, and the resulting error is wrapped by the general catch
                        ' below.
                        scCmd.CommandTimeout = 60

                        ' The key gets no Nothing check, unlike the two values that follow, so a
                        ' Nothing key is not turned into DBNull.
                        scCmd.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                        ' Nothing must be turned into DBNull.Value because ADO.NET treats a
                        ' parameter whose Value is Nothing as not supplied, not as SQL NULL.
                        If strfldConfigValue Is Nothing Then
                            scCmd.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strfldConfigValue
                        End If
                        If strConfigDescription Is Nothing Then
                            scCmd.Parameters.Add("@ConfigDescription", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@ConfigDescription", SqlDbType.NVarChar).Value = strConfigDescription
                        End If

                        ' The affected-row count is not read; success is judged only by the
                        ' absence of an exception.
                        scCmd.ExecuteNonQuery()
                    End Using

                    ' Closing here releases the connection before the Using ends; if an earlier
                    ' line throws, disposal at End Using closes it instead.
                    scConnection.Close()
                End Using

            Catch Ex As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown unchanged. The runtime re-raises it at the
                ' end of the catch anyway, and wrapping it would hide the abort from callers.
                trace.Exception(Ex)
                Throw

            Catch Ex As Exception
                ' Every other failure, such as connection, timeout or server errors, is logged and
                ' rethrown as an ApplicationException whose message names the table and whose
                ' InnerException keeps the original.
                trace.Exception(Ex)
                Throw New ApplicationException("clsDbConfig.Insert: Error inserting record to " & _
                    "table ""Config"": " & Ex.Message, Ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts the three column values read from drRow by column name, on its own connection.
    ''' Whatever the row's indexer returns is bound as is, with no Nothing-to-DBNull mapping, so how
    ''' missing values are stored depends on what the row supplies.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDbConfig.clsDrConfig)
        Using trace As New TraceObject

            Try
                Dim strSQL As String = "INSERT INTO [Config] ([fldConfigKey], [fldConfigValue], [ConfigDescription]) " & _
                                       "VALUES (@fldConfigKey, @fldConfigValue, @ConfigDescription)"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCmd As New SqlCommand(strSQL, scConnection)

                        scCmd.CommandTimeout = 60

                        ' Parameter types stay fixed whatever the type of the value the row holds;
                        ' the row supplies only the values.
                        scCmd.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigKey)
                        scCmd.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigValue)
                        scCmd.Parameters.Add("@ConfigDescription", SqlDbType.NVarChar).Value = drRow(FieldNameConfigDescription)
                        scCmd.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch Ex As Threading.ThreadAbortException
                trace.Exception(Ex)
                Throw

            Catch Ex As Exception
                trace.Exception(Ex)
                Throw New ApplicationException("clsDbConfig.Insert: Error inserting record to " & _
                    "table ""Config"": " & Ex.Message, Ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same insert on a connection owned by the caller. It must already be open, it is never opened
    ''' or closed here, and it stays usable afterwards, so a caller can run several statements on
    ''' one connection. If that connection has a pending local transaction, use the transaction
    ''' overload instead, because SqlCommand refuses to execute on such a connection without its
    ''' Transaction set.
    ''' </summary>
    Friend Shared Sub Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal strfldConfigKey As String, _
        ByVal strfldConfigValue As String, _
        ByVal strConfigDescription As String)
        Using trace As New TraceObject

            Try
                Dim strSQL As String = "INSERT INTO [Config] ([fldConfigKey], [fldConfigValue], [ConfigDescription]) " & _
                                       "VALUES (@fldConfigKey, @fldConfigValue, @ConfigDescription)"

                ' Disposing the command at End Using leaves the caller's connection open.
                Using scCmd As New SqlCommand(strSQL, scConnection)

                    scCmd.CommandTimeout = 60

                    scCmd.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                    ' Same Nothing-to-DBNull mapping as the self-connecting string overload.
                    If strfldConfigValue Is Nothing Then
                        scCmd.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCmd.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strfldConfigValue
                    End If
                    If strConfigDescription Is Nothing Then
                        scCmd.Parameters.Add("@ConfigDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCmd.Parameters.Add("@ConfigDescription", SqlDbType.NVarChar).Value = strConfigDescription
                    End If

                    scCmd.ExecuteNonQuery()
                End Using

            Catch Ex As Threading.ThreadAbortException
                trace.Exception(Ex)
                Throw

            Catch Ex As Exception
                trace.Exception(Ex)
                Throw New ApplicationException("clsDbConfig.Insert: Error inserting record to " & _
                    "table ""Config"": " & Ex.Message, Ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based insert on the caller's open connection. It combines the drRow binding of the first
    ''' InsertManualKeys with the connection rules of the overload above.
    ''' </summary>
    Friend Shared Sub InsertManualKeys( _
        ByVal scConnection As SqlConnection, _
        ByVal drRow As clsDbConfig.clsDrConfig)
        Using trace As New TraceObject

            Try
                Dim strSQL As String = "INSERT INTO [Config] ([fldConfigKey], [fldConfigValue], [ConfigDescription]) " & _
                                       "VALUES (@fldConfigKey, @fldConfigValue, @ConfigDescription)"

                Using scCmd As New SqlCommand(strSQL, scConnection)

                    scCmd.CommandTimeout = 60

                    scCmd.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigKey)
                    scCmd.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigValue)
                    scCmd.Parameters.Add("@ConfigDescription", SqlDbType.NVarChar).Value = drRow(FieldNameConfigDescription)
                    scCmd.ExecuteNonQuery()
                End Using

            Catch Ex As Threading.ThreadAbortException
                trace.Exception(Ex)
                Throw

            Catch Ex As Exception
                trace.Exception(Ex)
                Throw New ApplicationException("clsDbConfig.Insert: Error inserting record to " & _
                    "table ""Config"": " & Ex.Message, Ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts inside the caller's transaction on the caller's connection, and the transaction must
    ''' belong to that connection. Nothing here commits or rolls back, so the row becomes permanent
    ''' only when the caller commits, and after a failure the caller decides on a rollback.
    ''' </summary>
    Friend Shared Sub Insert( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal strfldConfigKey As String, _
        ByVal strfldConfigValue As String, _
        ByVal strConfigDescription As String)
        Using trace As New TraceObject

            Try
                Dim strSQL As String = "INSERT INTO [Config] ([fldConfigKey], [fldConfigValue], [ConfigDescription]) " & _
                                       "VALUES (@fldConfigKey, @fldConfigValue, @ConfigDescription)"

                ' Passing stTransaction sets the command's Transaction, which SqlCommand requires
                ' whenever its connection has a pending local transaction.
                Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)

                    scCmd.CommandTimeout = 60

                    scCmd.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                    If strfldConfigValue Is Nothing Then
                        scCmd.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCmd.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strfldConfigValue
                    End If
                    If strConfigDescription Is Nothing Then
                        scCmd.Parameters.Add("@ConfigDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCmd.Parameters.Add("@ConfigDescription", SqlDbType.NVarChar).Value = strConfigDescription
                    End If

                    scCmd.ExecuteNonQuery()
                End Using


            Catch Ex As Threading.ThreadAbortException
                trace.Exception(Ex)
                Throw

            Catch Ex As Exception
                trace.Exception(Ex)
                Throw New ApplicationException("clsDbConfig.Insert: Error inserting record to " & _
                    "table ""Config"": " & Ex.Message, Ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based counterpart of the transactional insert; column values come from drRow as in the
    ''' other InsertManualKeys overloads.
    ''' </summary>
    Friend Shared Sub InsertManualKeys( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal drRow As clsDbConfig.clsDrConfig)
        Using trace As New TraceObject

            Try
                Dim strSQL As String = "INSERT INTO [Config] ([fldConfigKey], [fldConfigValue], [ConfigDescription]) " & _
                                       "VALUES (@fldConfigKey, @fldConfigValue, @ConfigDescription)"

                Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)

                    scCmd.CommandTimeout = 60

                    scCmd.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigKey)
                    scCmd.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigValue)
                    scCmd.Parameters.Add("@ConfigDescription", SqlDbType.NVarChar).Value = drRow(FieldNameConfigDescription)
                    scCmd.ExecuteNonQuery()
                End Using


            Catch Ex As Threading.ThreadAbortException
                trace.Exception(Ex)
                Throw

            Catch Ex As Exception
                trace.Exception(Ex)
                Throw New ApplicationException("clsDbConfig.Insert: Error inserting record to " & _
                    "table ""Config"": " & Ex.Message, Ex)

            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Overwrites both value and description of every row whose fldConfigKey equals the key, on a
    ''' fresh connection. A key that matches no row changes nothing and raises no error, since the
    ''' affected-row count is ignored. If several rows share the key, all of them are updated.
    ''' Nothing for the value or description writes NULL, clearing that column.
    ''' </summary>
    Friend Shared Sub Update( _
        ByVal strfldConfigKey As String, _
        ByVal strfldConfigValue As String, _
        ByVal strConfigDescription As String)
        Using trace As New TraceObject

            Try
                ' The key appears only in the WHERE clause, so this statement cannot change a
                ' row's key.
                Dim strSQL As String = "UPDATE [Config] SET [fldConfigValue] = @fldConfigValue, " & _
                    "[ConfigDescription] = @ConfigDescription WHERE [fldConfigKey] = @fldConfigKey"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCmd As New SqlCommand(strSQL, scConnection)

                        scCmd.CommandTimeout = 60

                        scCmd.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                        If strfldConfigValue Is Nothing Then
                            scCmd.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strfldConfigValue
                        End If
                        If strConfigDescription Is Nothing Then
                            scCmd.Parameters.Add("@ConfigDescription", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            scCmd.Parameters.Add("@ConfigDescription", SqlDbType.NVarChar).Value = strConfigDescription
                        End If

                        scCmd.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using


            Catch Ex As Threading.ThreadAbortException
                trace.Exception(Ex)
                Throw

            Catch Ex As Exception
                trace.Exception(Ex)
                Throw New ApplicationException("clsDbConfig.Update: Error updating record in " & _
                    "table ""Config"": " & Ex.Message, Ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based update on its own connection. The key read from drRow selects the rows, and both
    ''' other columns are overwritten from the row, so the row must carry current values for both
    ''' even when only one is meant to change.
    ''' </summary>
    Friend Shared Sub Update( _
        ByVal drRow As clsDbConfig.clsDrConfig)
        Using trace As New TraceObject

            Try
                Dim strSQL As String = "UPDATE [Config] SET [fldConfigValue] = @fldConfigValue, " & _
                    "[ConfigDescription] = @ConfigDescription WHERE [fldConfigKey] = @fldConfigKey"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCmd As New SqlCommand(strSQL, scConnection)

                        scCmd.CommandTimeout = 60

                        scCmd.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigKey)
                        scCmd.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigValue)
                        scCmd.Parameters.Add("@ConfigDescription", SqlDbType.NVarChar).Value = drRow(FieldNameConfigDescription)
                        scCmd.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using


            Catch Ex As Threading.ThreadAbortException
                trace.Exception(Ex)
                Throw

            Catch Ex As Exception
                trace.Exception(Ex)
                Throw New ApplicationException("clsDbConfig.Update: Error updating record in " & _
                    "table ""Config"": " & Ex.Message, Ex)

            End Try
        End Using
    End Sub

    Friend Shared Sub Update( _
        ByVal strfldConfigKey As String,
        ParamArray aspParams As SqlParameter())
        Using trace As New TraceObject
            Dim strSQL As String
            Dim lstUpdateFields As New List(Of String)

            Try
                ' The SET list is built before any connection opens, so a bad parameter name fails
                ' without touching the database.
                For Each sp As SqlParameter In aspParams
                    ' This exception is thrown inside the Try, so callers receive it wrapped again
                    ' by the general catch, with the Update error text in front of this message.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' TrimStart strips every leading '@' for the bracketed column name, while the
                    ' right-hand side keeps the parameter's full name; for example @fldConfigValue
                    ' gives [fldConfigValue] = @fldConfigValue.
                    lstUpdateFields.Add("[" & sp.ParameterName.TrimStart("@"c) & "] = " & sp.ParameterName)
                Next

                ' With an empty aspParams the join yields nothing, giving UPDATE [Config] SET
                ' WHERE ..., which the server rejects as a syntax error; callers see it through
                ' the wrapped ApplicationException.
                strSQL = "UPDATE [Config] SET " & String.Join(", ", lstUpdateFields.ToArray()) & _
                        " WHERE [fldConfigKey] = @fldConfigKey"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCmd As New SqlCommand(strSQL, scConnection)

                        scCmd.CommandTimeout = 60

                        ' The key is bound separately from aspParams, so it only filters rows and
                        ' never appears in the SET list built above.
                        scCmd.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                        ' AddRange attaches the caller's own SqlParameter objects, with whatever
                        ' type, size and value the caller gave. ADO.NET rejects a parameter object
                        ' that already belongs to another command's collection.
                        scCmd.Parameters.AddRange(aspParams)
                        scCmd.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using


            Catch Ex As Threading.ThreadAbortException
                trace.Exception(Ex)
                Throw

            Catch Ex As Exception
                trace.Exception(Ex)
                Throw New ApplicationException("clsDbConfig.Update: Error updating record in " & _
                    "table ""Config"": " & Ex.Message, Ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Full update of value and description on the caller's open connection, which stays open
    ''' afterwards. Matching and NULL rules are the same as in the self-connecting string overload.
    ''' </summary>
    Friend Shared Sub Update( _
        ByVal scConnection As SqlConnection, _
        ByVal strfldConfigKey As String, _
        ByVal strfldConfigValue As String, _
        ByVal strConfigDescription As String)
        Using trace As New TraceObject

            Try
                Dim strSQL As String = "UPDATE [Config] SET [fldConfigValue] = @fldConfigValue, " & _
                    "[ConfigDescription] = @ConfigDescription WHERE [fldConfigKey] = @fldConfigKey"


                Using scCmd As New SqlCommand(strSQL, scConnection)

                    scCmd.CommandTimeout = 60

                    scCmd.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                    If strfldConfigValue Is Nothing Then
                        scCmd.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCmd.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strfldConfigValue
                    End If
                    If strConfigDescription Is Nothing Then
                        scCmd.Parameters.Add("@ConfigDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCmd.Parameters.Add("@ConfigDescription", SqlDbType.NVarChar).Value = strConfigDescription
                    End If

                    scCmd.ExecuteNonQuery()
                End Using


            Catch Ex As Threading.ThreadAbortException
                trace.Exception(Ex)
                Throw

            Catch Ex As Exception
                trace.Exception(Ex)
                Throw New ApplicationException("clsDbConfig.Update: Error updating record in " & _
                    "table ""Config"": " & Ex.Message, Ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based full update on the caller's open connection. No Transaction is set on the command,
    ''' so the connection must not have a pending local transaction.
    ''' </summary>
    Friend Shared Sub Update( _
        ByVal scConnection As SqlConnection, _
        ByVal drRow As clsDbConfig.clsDrConfig)
        Using trace As New TraceObject

            Try
                Dim strSQL As String = "UPDATE [Config] SET [fldConfigValue] = @fldConfigValue, " & _
                    "[ConfigDescription] = @ConfigDescription WHERE [fldConfigKey] = @fldConfigKey"


                Using scCmd As New SqlCommand(strSQL, scConnection)

                    scCmd.CommandTimeout = 60

                    scCmd.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigKey)
                    scCmd.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigValue)
                    scCmd.Parameters.Add("@ConfigDescription", SqlDbType.NVarChar).Value = drRow(FieldNameConfigDescription)
                    scCmd.ExecuteNonQuery()
                End Using


            Catch Ex As Threading.ThreadAbortException
                trace.Exception(Ex)
                Throw

            Catch Ex As Exception
                trace.Exception(Ex)
                Throw New ApplicationException("clsDbConfig.Update: Error updating record in " & _
                    "table ""Config"": " & Ex.Message, Ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Partial update on the caller's open connection; the SET list is built from parameter names
    ''' exactly as in the self-connecting ParamArray overload.
    ''' </summary>
    Friend Shared Sub Update( _
        ByVal scConnection As SqlConnection, _
        ByVal strfldConfigKey As String,
        ParamArray aspParams As SqlParameter())
        Using trace As New TraceObject
            Dim strSQL As String
            Dim lstUpdateFields As New List(Of String)

            Try
                ' Names are checked before the command exists, so nothing is sent on the caller's
                ' connection when a name is rejected.
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    lstUpdateFields.Add("[" & sp.ParameterName.TrimStart("@"c) & "] = " & sp.ParameterName)
                Next

                strSQL = "UPDATE [Config] SET " & String.Join(", ", lstUpdateFields.ToArray()) & _
                        " WHERE [fldConfigKey] = @fldConfigKey"

                Using scCmd As New SqlCommand(strSQL, scConnection)

                    scCmd.CommandTimeout = 60

                    scCmd.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                    scCmd.Parameters.AddRange(aspParams)
                    scCmd.ExecuteNonQuery()
                End Using

            Catch Ex As Threading.ThreadAbortException
                trace.Exception(Ex)
                Throw

            Catch Ex As Exception
                trace.Exception(Ex)
                Throw New ApplicationException("clsDbConfig.Update: Error updating record in " & _
                    "table ""Config"": " & Ex.Message, Ex)

            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Full update inside the caller's transaction. This method never commits or rolls back,
    ''' whatever the outcome, so the change stands or falls with the caller's commit.
    ''' </summary>
    Friend Shared Sub Update( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal strfldConfigKey As String, _
        ByVal strfldConfigValue As String, _
        ByVal strConfigDescription As String)
        Using trace As New TraceObject

            Try
                Dim strSQL As String = "UPDATE [Config] SET [fldConfigValue] = @fldConfigValue, " & _
                    "[ConfigDescription] = @ConfigDescription WHERE [fldConfigKey] = @fldConfigKey"


                Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)

                    scCmd.CommandTimeout = 60

                    scCmd.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                    If strfldConfigValue Is Nothing Then
                        scCmd.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCmd.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strfldConfigValue
                    End If
                    If strConfigDescription Is Nothing Then
                        scCmd.Parameters.Add("@ConfigDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCmd.Parameters.Add("@ConfigDescription", SqlDbType.NVarChar).Value = strConfigDescription
                    End If

                    scCmd.ExecuteNonQuery()
                End Using


            Catch Ex As Threading.ThreadAbortException
                trace.Exception(Ex)
                Throw

            Catch Ex As Exception
                trace.Exception(Ex)
                Throw New ApplicationException("clsDbConfig.Update: Error updating record in " & _
                    "table ""Config"": " & Ex.Message, Ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based full update inside the caller's transaction; the key and both values come from
    ''' drRow by column name.
    ''' </summary>
    Friend Shared Sub Update( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal drRow As clsDbConfig.clsDrConfig)
        Using trace As New TraceObject

            Try
                Dim strSQL As String = "UPDATE [Config] SET [fldConfigValue] = @fldConfigValue, " & _
                    "[ConfigDescription] = @ConfigDescription WHERE [fldConfigKey] = @fldConfigKey"


                Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)

                    scCmd.CommandTimeout = 60

                    scCmd.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigKey)
                    scCmd.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigValue)
                    scCmd.Parameters.Add("@ConfigDescription", SqlDbType.NVarChar).Value = drRow(FieldNameConfigDescription)
                    scCmd.ExecuteNonQuery()
                End Using


            Catch Ex As Threading.ThreadAbortException
                trace.Exception(Ex)
                Throw

            Catch Ex As Exception
                trace.Exception(Ex)
                Throw New ApplicationException("clsDbConfig.Update: Error updating record in " & _
                    "table ""Config"": " & Ex.Message, Ex)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Partial update inside the caller's transaction, joining the dynamic SET list to the
    ''' transactional command. An invalid parameter name is rejected before the command is created,
    ''' so nothing reaches the transaction.
    ''' </summary>
    Friend Shared Sub Update( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal strfldConfigKey As String,
        ParamArray aspParams As SqlParameter())
        Using trace As New TraceObject
            Dim strSQL As String
            Dim lstUpdateFields As New List(Of String)

            Try
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    lstUpdateFields.Add("[" & sp.ParameterName.TrimStart("@"c) & "] = " & sp.ParameterName)
                Next

                strSQL = "UPDATE [Config] SET " & String.Join(", ", lstUpdateFields.ToArray()) & _
                        " WHERE [fldConfigKey] = @fldConfigKey"

                ' Enlisting in stTransaction is the only difference from the connection-only
                ' partial update.
                Using scCmd As New SqlCommand(strSQL, scConnection, stTransaction)

                    scCmd.CommandTimeout = 60

                    scCmd.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                    scCmd.Parameters.AddRange(aspParams)
                    scCmd.ExecuteNonQuery()
                End Using

            Catch Ex As Threading.ThreadAbortException
                trace.Exception(Ex)
                Throw

            Catch Ex As Exception
                trace.Exception(Ex)
                Throw New ApplicationException("clsDbConfig.Update: Error updating record in " & _
                    "table ""Config"": " & Ex.Message, Ex)

            End Try
        End Using
    End Sub

End Class
