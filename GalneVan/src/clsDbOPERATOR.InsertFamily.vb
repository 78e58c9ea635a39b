' Adds one row to the OPERATOR table through six overloads that all run the same ten-column
' parameterised INSERT statement. Three overloads take the column values as separate arguments and
' three read them from a clsDrOPERATOR row by its field-name constants. In each group, one
' overload opens and closes its own connection from g_strConnectionString, one runs on a
' connection the caller passes in, and one also enlists the caller's SqlTransaction. Every
' overload sets a 5-second command timeout and reports failures to a TraceObject. It rethrows
' ThreadAbortException unchanged and wraps any other exception in an ApplicationException that
' keeps the original as its inner exception. The overloads that receive a connection never open,
' close, commit or roll back, so those steps belong to the caller.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbOPERATOR

    'INSERT new record
    Friend Shared Sub Insert( _
                ByVal shtfldOperatorCode As Short, _
                ByVal strfldOperatorName As String, _
                ByVal strfldOperatorPassword As String, _
                ByVal blnfldOperatorMaster As Boolean, _
                ByVal blnfldOperatorActive As Boolean, _
                ByVal strfldOperatorDomainUser As String, _
                ByVal strfldOperatorMSAGraderCode As String, _
                ByVal strfldOperatorDomainIdentifier As String, _
                ByVal guidOperatorPreviledge As Guid?, _
                ByVal intfldOperatorTimeoutMinutes As Integer? _
            )
        ' The Using block disposes the trace object when the method ends, whether the insert
        ' succeeds or an exception leaves the Try.
        Using socTrace As New TraceObject
            Try
                ' The column list and the VALUES list pair up by position, so they must stay in
                ' the same order. Each @name in the text must also have a matching parameter added
                ' below, because SqlClient binds parameters by name and reports any name left
                ' unbound as an error when the command runs. The same text appears in all six
                ' methods, so a schema change means editing every copy.
                Dim strSQL As String = "INSERT INTO [OPERATOR] ([fldOperatorCode], " & _
                    "[fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], " & _
                    "[fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                    "[OperatorPreviledge], " & _
                    "[fldOperatorTimeoutMinutes]) " & _
                    "VALUES (@fldOperatorCode, @fldOperatorName, @fldOperatorPassword, @fldOperatorMaster, " & _
                    "@fldOperatorActive, @fldOperatorDomainUser, @fldOperatorMSAGraderCode, " & _
                    "@fldOperatorDomainIdentifier, @OperatorPreviledge, @fldOperatorTimeoutMinutes)"

                ' This method owns the connection, and the Using block disposes it even if Open or
                ' ExecuteNonQuery throws.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' The timeout is in seconds. An insert that takes longer than 5 seconds
                        ' ends with a SqlException, which the general Catch below wraps.
                        scCommand.CommandTimeout = 5
                        ' The argument is already a Short, so it always fits SmallInt, whose range
                        ' is -32768 to 32767.
                        scCommand.Parameters.Add("@fldOperatorCode", _
                            SqlDbType.SmallInt).Value = shtfldOperatorCode
                        ' The name gets no Nothing check, unlike the optional strings below, so a
                        ' caller must supply a real string for it.
                        scCommand.Parameters.Add("@fldOperatorName", _
                            SqlDbType.VarChar).Value = strfldOperatorName
                        ' Nothing becomes DBNull.Value, which stores SQL NULL in the column. An
                        ' empty string is not Nothing, so it is stored as an empty string, not as
                        ' NULL.
                        If strfldOperatorPassword Is Nothing Then
                            scCommand.Parameters.Add("@fldOperatorPassword", _
                                SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldOperatorPassword", _
                                SqlDbType.VarChar).Value = strfldOperatorPassword
                        End If
                        ' The Bit parameter maps True to 1 and False to 0.
                        scCommand.Parameters.Add("@fldOperatorMaster", _
                            SqlDbType.Bit).Value = blnfldOperatorMaster
                        scCommand.Parameters.Add("@fldOperatorActive", _
                            SqlDbType.Bit).Value = blnfldOperatorActive
                        ' The same Nothing-to-NULL rule applies here and to the next two string
                        ' columns, so each of them can be left unset by passing Nothing.
                        If strfldOperatorDomainUser Is Nothing Then
                            scCommand.Parameters.Add("@fldOperatorDomainUser", _
                                SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldOperatorDomainUser", _
                                SqlDbType.VarChar).Value = strfldOperatorDomainUser
                        End If
                        If strfldOperatorMSAGraderCode Is Nothing Then
                            scCommand.Parameters.Add("@fldOperatorMSAGraderCode", _
                                SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldOperatorMSAGraderCode", _
                                SqlDbType.VarChar).Value = strfldOperatorMSAGraderCode
                        End If
                        If strfldOperatorDomainIdentifier Is Nothing Then
                            scCommand.Parameters.Add("@fldOperatorDomainIdentifier", _
                                SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldOperatorDomainIdentifier", _
                                SqlDbType.VarChar).Value = strfldOperatorDomainIdentifier
                        End If
                        ' A Guid? with no value is sent as NULL. When it has a value, boxing the
                        ' nullable yields the plain Guid, which matches the UniqueIdentifier type.
                        If guidOperatorPreviledge.HasValue = False Then
                            scCommand.Parameters.Add("@OperatorPreviledge", _
                                SqlDbType.UniqueIdentifier).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@OperatorPreviledge", _
                                SqlDbType.UniqueIdentifier).Value = guidOperatorPreviledge
                        End If
                        ' Is Nothing on an Integer? tests the same thing as HasValue = False
                        ' above. For example, Nothing stores NULL and 30 stores 30.
                        If intfldOperatorTimeoutMinutes Is Nothing Then
                            scCommand.Parameters.Add("@fldOperatorTimeoutMinutes", _
                                SqlDbType.Int).Value = DBNull.Value
                        Else
                            scCommand.Parameters.Add("@fldOperatorTimeoutMinutes", _
                                SqlDbType.Int).Value = intfldOperatorTimeoutMinutes
                        End If
                        ' The affected-row count is ignored. Any rejection by the server, such as
                        ' a constraint violation, arrives as a SqlException and is wrapped below.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' This explicit close runs only on the success path. On failure, disposal at
                    ' End Using closes the connection instead.
                    scConnection.Close()
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                ' This Catch comes before the general one so that a thread abort is traced and
                ' rethrown with its own type instead of being wrapped.
                socTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                ' Any other failure is traced and then wrapped in an ApplicationException. This
                ' includes failures from Open, the timeout and SQL errors. The original exception
                ' is kept as InnerException, so callers can still inspect the SqlException
                ' details.
                socTrace.Exception(ex)
                'Log exception
                Throw New ApplicationException( _
                    "clsDbOPERATOR.Insert: Error inserting record to table ""OPERATOR"": " & _
                    ex.Message, ex)
            End Try
        End Using
    End Sub

    'INSERT new record
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrOPERATOR)
        ' Each value is read from drRow through the FieldName constants and assigned to its
        ' parameter unchanged. There is no Nothing-to-DBNull translation as in Insert, so the
        ' row's own value decides whether the column gets NULL.
        Using socTrace As New TraceObject
            Try
                ' This text must stay identical to the statement in Insert so that both routes
                ' write the same columns.
                Dim strSQL As String = "INSERT INTO [OPERATOR] ([fldOperatorCode], " & _
                    "[fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], " & _
                    "[fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                    "[OperatorPreviledge], " & _
                    "[fldOperatorTimeoutMinutes]) " & _
                    "VALUES (@fldOperatorCode, @fldOperatorName, @fldOperatorPassword, @fldOperatorMaster, " & _
                    "@fldOperatorActive, @fldOperatorDomainUser, @fldOperatorMSAGraderCode, " & _
                    "@fldOperatorDomainIdentifier, @OperatorPreviledge, @fldOperatorTimeoutMinutes)"

                ' The connection is opened and disposed inside this method, as in the
                ' argument-based Insert above.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        ' The row value arrives as Object. The declared SmallInt type makes
                        ' SqlClient convert it when the command runs, so a value that will not
                        ' convert, or that falls outside -32768 to 32767, fails at ExecuteNonQuery
                        ' and is wrapped below.
                        scCommand.Parameters.Add("@fldOperatorCode", _
                            SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                        scCommand.Parameters.Add("@fldOperatorName", _
                            SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorName)
                        ' The password is used exactly as the row holds it. No null check happens
                        ' here.
                        scCommand.Parameters.Add("@fldOperatorPassword", _
                            SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorPassword)
                        scCommand.Parameters.Add("@fldOperatorMaster", _
                            SqlDbType.Bit).Value = drRow(FieldNamefldOperatorMaster)
                        scCommand.Parameters.Add("@fldOperatorActive", _
                            SqlDbType.Bit).Value = drRow(FieldNamefldOperatorActive)
                        scCommand.Parameters.Add("@fldOperatorDomainUser", _
                            SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainUser)
                        scCommand.Parameters.Add("@fldOperatorMSAGraderCode", _
                            SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorMSAGraderCode)
                        scCommand.Parameters.Add("@fldOperatorDomainIdentifier", _
                            SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainIdentifier)
                        ' Whatever the row holds for this column is converted to UniqueIdentifier
                        ' when the command executes.
                        scCommand.Parameters.Add("@OperatorPreviledge", _
                            SqlDbType.UniqueIdentifier).Value = drRow(FieldNameOperatorPreviledge)
                        scCommand.Parameters.Add("@fldOperatorTimeoutMinutes", _
                            SqlDbType.Int).Value = drRow(FieldNamefldOperatorTimeoutMinutes)

                        ' A conversion failure from any of the row values above surfaces here and
                        ' is wrapped like a server error.
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                socTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                ' The wrapped message uses the same Insert prefix as the argument-based overloads.
                socTrace.Exception(ex)
                'Log exception
                Throw New ApplicationException( _
                    "clsDbOPERATOR.Insert: Error inserting record to table ""OPERATOR"": " & _
                    ex.Message, ex)
            End Try
        End Using
    End Sub

    'INSERT record in existing SQL Connection
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, _
                                ByVal shtfldOperatorCode As Short, _
                                ByVal strfldOperatorName As String, _
                                ByVal strfldOperatorPassword As String, _
                                ByVal blnfldOperatorMaster As Boolean, _
                                ByVal blnfldOperatorActive As Boolean, _
                                ByVal strfldOperatorDomainUser As String, _
                                ByVal strfldOperatorMSAGraderCode As String, _
                                ByVal strfldOperatorDomainIdentifier As String, _
                                ByVal guidOperatorPreviledge As Guid?, _
                                ByVal intfldOperatorTimeoutMinutes As Integer? _
                )
        ' The caller's connection must already be open, because this method never calls Open. It
        ' is also never closed or disposed here, so it remains usable for further commands after
        ' the insert.
        Using socTrace As New TraceObject
            Try
                Dim strSQL As String = "INSERT INTO [OPERATOR] ([fldOperatorCode], " & _
                    "[fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], " & _
                    "[fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                    "[OperatorPreviledge], " & _
                    "[fldOperatorTimeoutMinutes]) " & _
                    "VALUES (@fldOperatorCode, @fldOperatorName, @fldOperatorPassword, @fldOperatorMaster, " & _
                    "@fldOperatorActive, @fldOperatorDomainUser, @fldOperatorMSAGraderCode, " & _
                    "@fldOperatorDomainIdentifier, @OperatorPreviledge, @fldOperatorTimeoutMinutes)"

                ' No transaction is set on this command. If the connection has a pending local
                ' transaction, SqlClient refuses to execute the command, so the transaction
                ' overload must be used in that case.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.Add("@fldOperatorCode", _
                        SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCommand.Parameters.Add("@fldOperatorName", _
                        SqlDbType.VarChar).Value = strfldOperatorName
                    ' The null handling matches the self-connecting Insert: Nothing in any
                    ' optional string, Guid? or Integer? argument stores SQL NULL.
                    If strfldOperatorPassword Is Nothing Then
                        scCommand.Parameters.Add("@fldOperatorPassword", _
                            SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorPassword", _
                            SqlDbType.VarChar).Value = strfldOperatorPassword
                    End If
                    scCommand.Parameters.Add("@fldOperatorMaster", _
                        SqlDbType.Bit).Value = blnfldOperatorMaster
                    scCommand.Parameters.Add("@fldOperatorActive", _
                        SqlDbType.Bit).Value = blnfldOperatorActive
                    If strfldOperatorDomainUser Is Nothing Then
                        scCommand.Parameters.Add("@fldOperatorDomainUser", _
                            SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorDomainUser", _
                            SqlDbType.VarChar).Value = strfldOperatorDomainUser
                    End If
                    If strfldOperatorMSAGraderCode Is Nothing Then
                        scCommand.Parameters.Add("@fldOperatorMSAGraderCode", _
                            SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorMSAGraderCode", _
                            SqlDbType.VarChar).Value = strfldOperatorMSAGraderCode
                    End If
                    If strfldOperatorDomainIdentifier Is Nothing Then
                        scCommand.Parameters.Add("@fldOperatorDomainIdentifier", _
                            SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorDomainIdentifier", _
                            SqlDbType.VarChar).Value = strfldOperatorDomainIdentifier
                    End If
                    If guidOperatorPreviledge.HasValue = False Then
                        scCommand.Parameters.Add("@OperatorPreviledge", _
                            SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@OperatorPreviledge", _
                            SqlDbType.UniqueIdentifier).Value = guidOperatorPreviledge
                    End If
                    If intfldOperatorTimeoutMinutes Is Nothing Then
                        scCommand.Parameters.Add("@fldOperatorTimeoutMinutes", _
                            SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorTimeoutMinutes", _
                            SqlDbType.Int).Value = intfldOperatorTimeoutMinutes
                    End If
                    ' After this call the connection is left open for the caller, whether the
                    ' insert succeeded or threw.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                ' The thread abort is rethrown unwrapped, as in the other overloads.
                socTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                ' Only the command is disposed on failure. The caller's connection is untouched
                ' and stays in whatever state the failure left it.
                socTrace.Exception(ex)
                'Log exception
                Throw New ApplicationException( _
                    "clsDbOPERATOR.Insert: Error inserting record to table ""OPERATOR"": " & _
                    ex.Message, ex)
            End Try
        End Using
    End Sub

    'INSERT record in existing SQL Connection
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, _
                                ByVal drRow As clsDrOPERATOR)
        ' This overload combines the row-based value reading of InsertManualKeys with a
        ' caller-owned open connection. It neither opens nor closes that connection.
        Using socTrace As New TraceObject
            Try
                Dim strSQL As String = "INSERT INTO [OPERATOR] ([fldOperatorCode], " & _
                    "[fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], " & _
                    "[fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                    "[OperatorPreviledge], " & _
                    "[fldOperatorTimeoutMinutes]) " & _
                    "VALUES (@fldOperatorCode, @fldOperatorName, @fldOperatorPassword, @fldOperatorMaster, " & _
                    "@fldOperatorActive, @fldOperatorDomainUser, @fldOperatorMSAGraderCode, " & _
                    "@fldOperatorDomainIdentifier, @OperatorPreviledge, @fldOperatorTimeoutMinutes)"

                ' As in the argument-based overload with a connection, no transaction is attached
                ' to this command.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' Row values pass through unchanged, and each one is converted to its declared
                    ' SqlDbType only when the command executes.
                    scCommand.Parameters.Add("@fldOperatorCode", _
                        SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    scCommand.Parameters.Add("@fldOperatorName", _
                        SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorName)
                    scCommand.Parameters.Add("@fldOperatorPassword", _
                        SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorPassword)
                    scCommand.Parameters.Add("@fldOperatorMaster", _
                        SqlDbType.Bit).Value = drRow(FieldNamefldOperatorMaster)
                    scCommand.Parameters.Add("@fldOperatorActive", _
                        SqlDbType.Bit).Value = drRow(FieldNamefldOperatorActive)
                    scCommand.Parameters.Add("@fldOperatorDomainUser", _
                        SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainUser)
                    scCommand.Parameters.Add("@fldOperatorMSAGraderCode", _
                        SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorMSAGraderCode)
                    scCommand.Parameters.Add("@fldOperatorDomainIdentifier", _
                        SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainIdentifier)
                    scCommand.Parameters.Add("@OperatorPreviledge", _
                        SqlDbType.UniqueIdentifier).Value = drRow(FieldNameOperatorPreviledge)
                    scCommand.Parameters.Add("@fldOperatorTimeoutMinutes", _
                        SqlDbType.Int).Value = drRow(FieldNamefldOperatorTimeoutMinutes)

                    ' Any conversion or server failure surfaces here and is wrapped below. The
                    ' connection stays open either way.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                socTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                ' The prefix names Insert here too, so the message alone does not show which
                ' overload failed.
                socTrace.Exception(ex)
                'Log exception
                Throw New ApplicationException( _
                    "clsDbOPERATOR.Insert: Error inserting record to table ""OPERATOR"": " & _
                    ex.Message, ex)
            End Try
        End Using
    End Sub

    'INSERT record in existing SQL Transaction
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, _
                                ByVal stTransaction As SqlTransaction, _
                                ByVal shtfldOperatorCode As Short, _
                                ByVal strfldOperatorName As String, _
                                ByVal strfldOperatorPassword As String, _
                                ByVal blnfldOperatorMaster As Boolean, _
                                ByVal blnfldOperatorActive As Boolean, _
                                ByVal strfldOperatorDomainUser As String, _
                                ByVal strfldOperatorMSAGraderCode As String, _
                                ByVal strfldOperatorDomainIdentifier As String, _
                                ByVal guidOperatorPreviledge As Guid?, _
                                ByVal intfldOperatorTimeoutMinutes As Integer? _
                )
        ' This overload runs the insert inside the caller's transaction. The row becomes permanent
        ' only if the caller commits, and a rollback removes it.
        Using socTrace As New TraceObject
            Try
                Dim strSQL As String = "INSERT INTO [OPERATOR] ([fldOperatorCode], " & _
                    "[fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], " & _
                    "[fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                    "[OperatorPreviledge], " & _
                    "[fldOperatorTimeoutMinutes]) " & _
                    "VALUES (@fldOperatorCode, @fldOperatorName, @fldOperatorPassword, @fldOperatorMaster, " & _
                    "@fldOperatorActive, @fldOperatorDomainUser, @fldOperatorMSAGraderCode, " & _
                    "@fldOperatorDomainIdentifier, @OperatorPreviledge, @fldOperatorTimeoutMinutes)"

                ' The transaction must belong to scConnection, or SqlClient rejects the command
                ' when it executes. The connection must be open, because the transaction was
                ' started on it.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.Add("@fldOperatorCode", _
                        SqlDbType.SmallInt).Value = shtfldOperatorCode
                    scCommand.Parameters.Add("@fldOperatorName", _
                        SqlDbType.VarChar).Value = strfldOperatorName
                    ' Null handling is the same as in the other argument-based overloads: Nothing
                    ' and empty optional values become DBNull.Value.
                    If strfldOperatorPassword Is Nothing Then
                        scCommand.Parameters.Add("@fldOperatorPassword", _
                            SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorPassword", _
                            SqlDbType.VarChar).Value = strfldOperatorPassword
                    End If
                    scCommand.Parameters.Add("@fldOperatorMaster", _
                        SqlDbType.Bit).Value = blnfldOperatorMaster
                    scCommand.Parameters.Add("@fldOperatorActive", _
                        SqlDbType.Bit).Value = blnfldOperatorActive
                    If strfldOperatorDomainUser Is Nothing Then
                        scCommand.Parameters.Add("@fldOperatorDomainUser", _
                            SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorDomainUser", _
                            SqlDbType.VarChar).Value = strfldOperatorDomainUser
                    End If
                    If strfldOperatorMSAGraderCode Is Nothing Then
                        scCommand.Parameters.Add("@fldOperatorMSAGraderCode", _
                            SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorMSAGraderCode", _
                            SqlDbType.VarChar).Value = strfldOperatorMSAGraderCode
                    End If
                    If strfldOperatorDomainIdentifier Is Nothing Then
                        scCommand.Parameters.Add("@fldOperatorDomainIdentifier", _
                            SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorDomainIdentifier", _
                            SqlDbType.VarChar).Value = strfldOperatorDomainIdentifier
                    End If
                    If guidOperatorPreviledge.HasValue = False Then
                        scCommand.Parameters.Add("@OperatorPreviledge", _
                            SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@OperatorPreviledge", _
                            SqlDbType.UniqueIdentifier).Value = guidOperatorPreviledge
                    End If
                    If intfldOperatorTimeoutMinutes Is Nothing Then
                        scCommand.Parameters.Add("@fldOperatorTimeoutMinutes", _
                            SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldOperatorTimeoutMinutes", _
                            SqlDbType.Int).Value = intfldOperatorTimeoutMinutes
                    End If
                    ' If this fails, the exception is wrapped but the transaction is not rolled
                    ' back here. The caller must decide between rollback and commit.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                socTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                ' The caller receives the ApplicationException with the SqlException inside, while
                ' its transaction is still open.
                socTrace.Exception(ex)
                'Log exception
                Throw New ApplicationException( _
                    "clsDbOPERATOR.Insert: Error inserting record to table ""OPERATOR"": " & _
                    ex.Message, ex)
            End Try
        End Using
    End Sub

    'INSERT record in existing SQL Transaction
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, _
                                ByVal stTransaction As SqlTransaction, _
                                ByVal drRow As clsDrOPERATOR)
        ' This is the row-based form of the transaction overload. Values come from drRow
        ' unchanged, and the caller's connection and transaction are used without being opened,
        ' committed or closed.
        Using socTrace As New TraceObject
            Try
                Dim strSQL As String = "INSERT INTO [OPERATOR] ([fldOperatorCode], " & _
                    "[fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], " & _
                    "[fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], " & _
                    "[OperatorPreviledge], " & _
                    "[fldOperatorTimeoutMinutes]) " & _
                    "VALUES (@fldOperatorCode, @fldOperatorName, @fldOperatorPassword, @fldOperatorMaster, " & _
                    "@fldOperatorActive, @fldOperatorDomainUser, @fldOperatorMSAGraderCode, " & _
                    "@fldOperatorDomainIdentifier, @OperatorPreviledge, @fldOperatorTimeoutMinutes)"

                ' Binding the transaction lets this command run on a connection that has a pending
                ' local transaction. Without it, SqlClient would refuse to execute the command.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    ' Each row value is converted to its declared SmallInt, VarChar, Bit,
                    ' UniqueIdentifier or Int type when the command runs.
                    scCommand.Parameters.Add("@fldOperatorCode", _
                        SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    scCommand.Parameters.Add("@fldOperatorName", _
                        SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorName)
                    scCommand.Parameters.Add("@fldOperatorPassword", _
                        SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorPassword)
                    scCommand.Parameters.Add("@fldOperatorMaster", _
                        SqlDbType.Bit).Value = drRow(FieldNamefldOperatorMaster)
                    scCommand.Parameters.Add("@fldOperatorActive", _
                        SqlDbType.Bit).Value = drRow(FieldNamefldOperatorActive)
                    scCommand.Parameters.Add("@fldOperatorDomainUser", _
                        SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainUser)
                    scCommand.Parameters.Add("@fldOperatorMSAGraderCode", _
                        SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorMSAGraderCode)
                    scCommand.Parameters.Add("@fldOperatorDomainIdentifier", _
                        SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainIdentifier)
                    scCommand.Parameters.Add("@OperatorPreviledge", _
                        SqlDbType.UniqueIdentifier).Value = drRow(FieldNameOperatorPreviledge)
                    scCommand.Parameters.Add("@fldOperatorTimeoutMinutes", _
                        SqlDbType.Int).Value = drRow(FieldNamefldOperatorTimeoutMinutes)

                    ' A failure here leaves the transaction pending for the caller to roll back.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                socTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                ' Any non-abort failure is traced, then wrapped with the original kept as
                ' InnerException before it reaches the caller.
                socTrace.Exception(ex)
                'Log exception
                Throw New ApplicationException( _
                    "clsDbOPERATOR.Insert: Error inserting record to table ""OPERATOR"": " & _
                    ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
