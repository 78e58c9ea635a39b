' Writes one OPERATOR row back to SQL Server, matched on fldOperatorCode, through eight Update
' overloads that differ only in where the connection and the values come from. Values arrive as
' typed arguments, as a clsDrOPERATOR row, or as caller-built SqlParameter objects whose names
' pick the columns to set. The first three overloads open and close their own connection from
' g_strConnectionString. The other five run on a caller's open connection, and two of those also
' enlist the caller's transaction, leaving commit or rollback to the caller. Every overload uses a
' 5-second command timeout, reports failures to a TraceObject, and rethrows them as
' ApplicationException with the original as inner exception; ThreadAbortException is the exception
' to this and passes through unwrapped.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbOPERATOR

#Region "Fields"

#End Region

    ''' <summary>
    ''' Updates every non-key column of the operator whose fldOperatorCode equals
    ''' shtfldOperatorCode, opening a private connection for the single statement. Optional strings
    ''' and nullable arguments set to Nothing are written as SQL NULL. strfldOperatorName has no
    ''' such mapping, so a caller must supply a string for it. The update count is not read, so a
    ''' code that matches no row completes silently with nothing changed.
    ''' </summary>
    Friend Shared Sub Update(ByVal shtfldOperatorCode As Short, _
                ByVal strfldOperatorName As String, _
                ByVal strfldOperatorPassword As String, _
                ByVal blnfldOperatorMaster As Boolean, _
                ByVal blnfldOperatorActive As Boolean, _
                ByVal strfldOperatorDomainUser As String, _
                ByVal strfldOperatorMSAGraderCode As String, _
                ByVal strfldOperatorDomainIdentifier As String, _
                ByVal guidOperatorPreviledge As System.Guid?, _
                ByVal intfldOperatorTimeoutMinutes As Integer?)
        Using objTrace As New TraceObject()
            Try
                ' The SET list names all nine writable columns, so a call overwrites each of them.
                ' The key is used only in WHERE and is never changed.
                Dim strSqlStmt As String = "UPDATE [OPERATOR] " & _
                                "SET [fldOperatorName] = @fldOperatorName" & _
                                ", [fldOperatorPassword] = @fldOperatorPassword" & _
                                ", [fldOperatorMaster] = @fldOperatorMaster" & _
                                ", [fldOperatorActive] = @fldOperatorActive" & _
                                ", [fldOperatorDomainUser] = @fldOperatorDomainUser" & _
                                ", [fldOperatorMSAGraderCode] = @fldOperatorMSAGraderCode" & _
                                ", [fldOperatorDomainIdentifier] = @fldOperatorDomainIdentifier" & _
                                ", [OperatorPreviledge] = @OperatorPreviledge" & _
                                ", [fldOperatorTimeoutMinutes] = @fldOperatorTimeoutMinutes " & _
                                "WHERE [fldOperatorCode] = @fldOperatorCode"

                ' The connection lives only for this call. If anything below throws, the Using
                ' still disposes it, even though the explicit Close further down is skipped.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSqlStmt, scConnection)
                        ' CommandTimeout is in seconds. An UPDATE that is blocked or runs past 5
                        ' seconds raises a SqlException, which the general Catch below wraps like
                        ' any other failure.
                        cmdCommand.CommandTimeout = 5

                        ' SmallInt matches the Short key, so codes range from -32768 to 32767 with
                        ' no conversion on the way.
                        cmdCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        cmdCommand.Parameters.Add("@fldOperatorName", SqlDbType.VarChar).Value = strfldOperatorName
                        ' SqlClient treats a parameter whose Value is Nothing as not supplied, and
                        ' the statement then fails. Nothing is therefore swapped for DBNull.Value
                        ' so that NULL is stored instead. The same pattern repeats for each
                        ' optional string below.
                        If strfldOperatorPassword Is Nothing Then
                            cmdCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = strfldOperatorPassword
                        End If
                        cmdCommand.Parameters.Add("@fldOperatorMaster", SqlDbType.Bit).Value = blnfldOperatorMaster
                        cmdCommand.Parameters.Add("@fldOperatorActive", SqlDbType.Bit).Value = blnfldOperatorActive
                        If strfldOperatorDomainUser Is Nothing Then
                            cmdCommand.Parameters.Add("@fldOperatorDomainUser", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdCommand.Parameters.Add("@fldOperatorDomainUser", SqlDbType.VarChar).Value = strfldOperatorDomainUser
                        End If
                        If strfldOperatorMSAGraderCode Is Nothing Then
                            cmdCommand.Parameters.Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdCommand.Parameters.Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar).Value = strfldOperatorMSAGraderCode
                        End If
                        If strfldOperatorDomainIdentifier Is Nothing Then
                            cmdCommand.Parameters.Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdCommand.Parameters.Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar).Value = strfldOperatorDomainIdentifier
                        End If

                        ' For nullable arguments, HasValue decides the branch. With a value,
                        ' boxing the Guid? yields a plain Guid, which the UniqueIdentifier
                        ' parameter accepts. For example, Nothing gives NULL in
                        ' OperatorPreviledge, and a Guid gives that Guid.
                        If Not guidOperatorPreviledge.HasValue Then
                            cmdCommand.Parameters.Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                        Else
                            cmdCommand.Parameters.Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier).Value = guidOperatorPreviledge
                        End If

                        ' The timeout follows the same rule: an empty Integer? writes NULL, while
                        ' 30 writes 30. No range check is made here, so any Int32 reaches the
                        ' column.
                        If Not intfldOperatorTimeoutMinutes.HasValue Then
                            cmdCommand.Parameters.Add("@fldOperatorTimeoutMinutes", SqlDbType.Int).Value = DBNull.Value
                        Else
                            cmdCommand.Parameters.Add("@fldOperatorTimeoutMinutes", SqlDbType.Int).Value = intfldOperatorTimeoutMinutes
                        End If

                        ' ExecuteNonQuery returns the affected row count, which is discarded; zero
                        ' rows is not treated as an error.
                        cmdCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch eThreadEx As System.Threading.ThreadAbortException
                ' This handler must stay ahead of the general Catch, which would otherwise match
                ' the abort first and wrap it. Here the abort is traced and rethrown unchanged,
                ' keeping its original stack.
                objTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Every other failure is traced and then replaced by an ApplicationException whose
                ' message carries the original text. For example, a timeout becomes the
                ' "clsDbOPERATOR.Update: Error updating record in table "OPERATOR": " prefix
                ' followed by the SqlException message. The original stays in InnerException for
                ' callers that need the SQL error details.
                Throw New ApplicationException("clsDbOPERATOR.Update: Error updating record in table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Performs the same full-row UPDATE as the typed overload, but every value, the key included,
    ''' is read from drRow by its field-name constant. Each value is passed exactly as the row
    ''' returns it. There is no Nothing-to-DBNull step here, so whatever the row yields for an empty
    ''' column is sent unchanged.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrOPERATOR)
        Using objTrace As New TraceObject()
            Try
                Dim strSqlStmt As String = "UPDATE [OPERATOR] " & _
                                "SET [fldOperatorName] = @fldOperatorName" & _
                                ", [fldOperatorPassword] = @fldOperatorPassword" & _
                                ", [fldOperatorMaster] = @fldOperatorMaster" & _
                                ", [fldOperatorActive] = @fldOperatorActive" & _
                                ", [fldOperatorDomainUser] = @fldOperatorDomainUser" & _
                                ", [fldOperatorMSAGraderCode] = @fldOperatorMSAGraderCode" & _
                                ", [fldOperatorDomainIdentifier] = @fldOperatorDomainIdentifier" & _
                                ", [OperatorPreviledge] = @OperatorPreviledge" & _
                                ", [fldOperatorTimeoutMinutes] = @fldOperatorTimeoutMinutes " & _
                                "WHERE [fldOperatorCode] = @fldOperatorCode"

                ' Opens a private connection per call, which the Using disposes even when a step
                ' below throws.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSqlStmt, scConnection)
                        cmdCommand.CommandTimeout = 5

                        ' The parameter types are fixed here while the values come untyped from
                        ' the row. A value that cannot convert to SmallInt, VarChar, Bit,
                        ' UniqueIdentifier or Int therefore fails at ExecuteNonQuery and surfaces
                        ' as the wrapped ApplicationException.
                        cmdCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                        cmdCommand.Parameters.Add("@fldOperatorName", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorName)
                        cmdCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorPassword)
                        cmdCommand.Parameters.Add("@fldOperatorMaster", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorMaster)
                        cmdCommand.Parameters.Add("@fldOperatorActive", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorActive)
                        cmdCommand.Parameters.Add("@fldOperatorDomainUser", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainUser)
                        cmdCommand.Parameters.Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorMSAGraderCode)
                        cmdCommand.Parameters.Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainIdentifier)
                        cmdCommand.Parameters.Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameOperatorPreviledge)
                        cmdCommand.Parameters.Add("@fldOperatorTimeoutMinutes", SqlDbType.Int).Value = drRow(FieldNamefldOperatorTimeoutMinutes)

                        ' As in the typed overload, a row whose code matches nothing updates zero
                        ' records without error.
                        cmdCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch eThreadEx As System.Threading.ThreadAbortException
                objTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.Update: Error updating record in table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Update(ByVal shtfldOperatorCode As Short, ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New TraceObject()
            Dim strSqlStmt As String
            Dim lstSqlSetParts As New List(Of String)
            Try
                ' Each parameter is checked and turned into one "column = parameter" pair, in the
                ' order given, which is also the order of the SET list.
                For Each spParam As SqlParameter In aspParams
                    ' Names without '@' are rejected before any SQL is built. Because this Throw
                    ' sits inside the Try, the general Catch rewraps it, so the caller sees the
                    ' Update prefix followed by the "missing leading '@'" text.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' The column name comes straight from the parameter name and is only
                        ' bracketed, so each name must be an existing OPERATOR column or the
                        ' server rejects the statement.
                        lstSqlSetParts.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' With an empty aspParams the SET list is empty and the text reads "SET  WHERE",
                ' which SQL Server rejects at execution. At least one parameter is therefore
                ' required.
                strSqlStmt = "UPDATE [OPERATOR] " & _
                             "SET " & String.Join(", ", lstSqlSetParts.ToArray) & " " & _
                             "WHERE [fldOperatorCode] = @fldOperatorCode"

                ' Validation and SQL building above finish before this connection is opened, so a
                ' bad parameter name never touches the database.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSqlStmt, scConnection)
                        cmdCommand.CommandTimeout = 5
                        ' The method adds the key parameter itself. A caller's parameter also
                        ' named @fldOperatorCode would be declared twice and the batch rejected,
                        ' so the key cannot be changed through this overload.
                        cmdCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                        ' AddRange attaches the caller's SqlParameter objects themselves. A
                        ' SqlParameter can belong to only one command's collection, so each call
                        ' needs fresh instances rather than ones already added to another command.
                        cmdCommand.Parameters.AddRange(aspParams)
                        cmdCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using

            Catch eThreadEx As System.Threading.ThreadAbortException
                objTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.Update: Error updating record in table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Performs the same typed full-row update as the first overload, but on the caller's
    ''' connection, which must already be open. This method neither opens, closes nor disposes it,
    ''' so the connection stays usable for further calls.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                ByVal shtfldOperatorCode As Short, _
                ByVal strfldOperatorName As String, _
                ByVal strfldOperatorPassword As String, _
                ByVal blnfldOperatorMaster As Boolean, _
                ByVal blnfldOperatorActive As Boolean, _
                ByVal strfldOperatorDomainUser As String, _
                ByVal strfldOperatorMSAGraderCode As String, _
                ByVal strfldOperatorDomainIdentifier As String, _
                ByVal guidOperatorPreviledge As System.Guid?, _
                ByVal intfldOperatorTimeoutMinutes As Integer?)
        Using objTrace As New TraceObject()
            Try
                Dim strSqlStmt As String = "UPDATE [OPERATOR] " & _
                                "SET [fldOperatorName] = @fldOperatorName" & _
                                ", [fldOperatorPassword] = @fldOperatorPassword" & _
                                ", [fldOperatorMaster] = @fldOperatorMaster" & _
                                ", [fldOperatorActive] = @fldOperatorActive" & _
                                ", [fldOperatorDomainUser] = @fldOperatorDomainUser" & _
                                ", [fldOperatorMSAGraderCode] = @fldOperatorMSAGraderCode" & _
                                ", [fldOperatorDomainIdentifier] = @fldOperatorDomainIdentifier" & _
                                ", [OperatorPreviledge] = @OperatorPreviledge" & _
                                ", [fldOperatorTimeoutMinutes] = @fldOperatorTimeoutMinutes " & _
                                "WHERE [fldOperatorCode] = @fldOperatorCode"

                ' Only the command is disposed here. A closed connection makes ExecuteNonQuery
                ' throw InvalidOperationException, which is wrapped like any other error. If the
                ' connection has a pending local transaction, SqlClient refuses a command without
                ' it, so such callers need the overload that takes stTransaction.
                Using cmdCommand As New SqlCommand(strSqlStmt, scConnection)
                    cmdCommand.CommandTimeout = 5

                    cmdCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    cmdCommand.Parameters.Add("@fldOperatorName", SqlDbType.VarChar).Value = strfldOperatorName
                    ' The Nothing-to-DBNull rule is the same as in the first overload, so both
                    ' store NULL for an omitted value.
                    If strfldOperatorPassword Is Nothing Then
                        cmdCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = strfldOperatorPassword
                    End If
                    cmdCommand.Parameters.Add("@fldOperatorMaster", SqlDbType.Bit).Value = blnfldOperatorMaster
                    cmdCommand.Parameters.Add("@fldOperatorActive", SqlDbType.Bit).Value = blnfldOperatorActive
                    If strfldOperatorDomainUser Is Nothing Then
                        cmdCommand.Parameters.Add("@fldOperatorDomainUser", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@fldOperatorDomainUser", SqlDbType.VarChar).Value = strfldOperatorDomainUser
                    End If
                    If strfldOperatorMSAGraderCode Is Nothing Then
                        cmdCommand.Parameters.Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar).Value = strfldOperatorMSAGraderCode
                    End If
                    If strfldOperatorDomainIdentifier Is Nothing Then
                        cmdCommand.Parameters.Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar).Value = strfldOperatorDomainIdentifier
                    End If

                    If Not guidOperatorPreviledge.HasValue Then
                        cmdCommand.Parameters.Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier).Value = guidOperatorPreviledge
                    End If

                    If Not intfldOperatorTimeoutMinutes.HasValue Then
                        cmdCommand.Parameters.Add("@fldOperatorTimeoutMinutes", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@fldOperatorTimeoutMinutes", SqlDbType.Int).Value = intfldOperatorTimeoutMinutes
                    End If

                    ' The affected count is ignored, so an unknown code leaves the table untouched
                    ' without error.
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch eThreadEx As System.Threading.ThreadAbortException
                objTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.Update: Error updating record in table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Performs a row-driven update on the caller's open connection. Values come from drRow as in
    ''' the second overload, and the connection's lifetime stays with the caller as in the previous
    ''' overload.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                ByVal drRow As clsDrOPERATOR)
        Using objTrace As New TraceObject()
            Try
                Dim strSqlStmt As String = "UPDATE [OPERATOR] " & _
                                "SET [fldOperatorName] = @fldOperatorName" & _
                                ", [fldOperatorPassword] = @fldOperatorPassword" & _
                                ", [fldOperatorMaster] = @fldOperatorMaster" & _
                                ", [fldOperatorActive] = @fldOperatorActive" & _
                                ", [fldOperatorDomainUser] = @fldOperatorDomainUser" & _
                                ", [fldOperatorMSAGraderCode] = @fldOperatorMSAGraderCode" & _
                                ", [fldOperatorDomainIdentifier] = @fldOperatorDomainIdentifier" & _
                                ", [OperatorPreviledge] = @OperatorPreviledge" & _
                                ", [fldOperatorTimeoutMinutes] = @fldOperatorTimeoutMinutes " & _
                                "WHERE [fldOperatorCode] = @fldOperatorCode"

                Using cmdCommand As New SqlCommand(strSqlStmt, scConnection)
                    cmdCommand.CommandTimeout = 5

                    ' The key comes from the row as well, so the row's own fldOperatorCode decides
                    ' which record is overwritten. Values pass through without a Nothing check.
                    cmdCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    cmdCommand.Parameters.Add("@fldOperatorName", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorName)
                    cmdCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorPassword)
                    cmdCommand.Parameters.Add("@fldOperatorMaster", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorMaster)
                    cmdCommand.Parameters.Add("@fldOperatorActive", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorActive)
                    cmdCommand.Parameters.Add("@fldOperatorDomainUser", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainUser)
                    cmdCommand.Parameters.Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorMSAGraderCode)
                    cmdCommand.Parameters.Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainIdentifier)
                    cmdCommand.Parameters.Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameOperatorPreviledge)
                    cmdCommand.Parameters.Add("@fldOperatorTimeoutMinutes", SqlDbType.Int).Value = drRow(FieldNamefldOperatorTimeoutMinutes)

                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch eThreadEx As System.Threading.ThreadAbortException
                objTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.Update: Error updating record in table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                ByVal shtfldOperatorCode As Short, _
                ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New TraceObject()
            Dim strSqlStmt As String
            Dim lstSqlSetParts As New List(Of String)
            Try
                ' Validation runs before the command exists, so a bad name fails without sending
                ' anything over the caller's connection.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstSqlSetParts.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                strSqlStmt = "UPDATE [OPERATOR] " & _
                             "SET " & String.Join(", ", lstSqlSetParts.ToArray) & " " & _
                             "WHERE [fldOperatorCode] = @fldOperatorCode"

                ' The command is created on the caller's connection without a transaction, so this
                ' overload cannot run while that connection has a pending local transaction.
                Using cmdCommand As New SqlCommand(strSqlStmt, scConnection)
                    cmdCommand.CommandTimeout = 5
                    cmdCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    cmdCommand.Parameters.AddRange(aspParams)
                    ' No row count is read; a code that matches no row changes nothing and raises
                    ' no error.
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch eThreadEx As System.Threading.ThreadAbortException
                objTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.Update: Error updating record in table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Performs the typed full-row update inside the caller's transaction on its connection, and
    ''' stTransaction must belong to scConnection. This method never commits or rolls back. A
    ''' failure here leaves the transaction for the caller to roll back, and the change becomes
    ''' permanent only when the caller commits.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ByVal shtfldOperatorCode As Short, _
                ByVal strfldOperatorName As String, _
                ByVal strfldOperatorPassword As String, _
                ByVal blnfldOperatorMaster As Boolean, _
                ByVal blnfldOperatorActive As Boolean, _
                ByVal strfldOperatorDomainUser As String, _
                ByVal strfldOperatorMSAGraderCode As String, _
                ByVal strfldOperatorDomainIdentifier As String, _
                ByVal guidOperatorPreviledge As System.Guid?, _
                ByVal intfldOperatorTimeoutMinutes As Integer?)
        Using objTrace As New TraceObject()
            Try
                Dim strSqlStmt As String = "UPDATE [OPERATOR] " & _
                                "SET [fldOperatorName] = @fldOperatorName" & _
                                ", [fldOperatorPassword] = @fldOperatorPassword" & _
                                ", [fldOperatorMaster] = @fldOperatorMaster" & _
                                ", [fldOperatorActive] = @fldOperatorActive" & _
                                ", [fldOperatorDomainUser] = @fldOperatorDomainUser" & _
                                ", [fldOperatorMSAGraderCode] = @fldOperatorMSAGraderCode" & _
                                ", [fldOperatorDomainIdentifier] = @fldOperatorDomainIdentifier" & _
                                ", [OperatorPreviledge] = @OperatorPreviledge" & _
                                ", [fldOperatorTimeoutMinutes] = @fldOperatorTimeoutMinutes " & _
                                "WHERE [fldOperatorCode] = @fldOperatorCode"

                ' Passing stTransaction to the constructor enlists the command. SqlClient refuses
                ' a command that has no Transaction set when its connection has a pending
                ' transaction.
                Using cmdCommand As New SqlCommand(strSqlStmt, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 5

                    cmdCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    cmdCommand.Parameters.Add("@fldOperatorName", SqlDbType.VarChar).Value = strfldOperatorName
                    If strfldOperatorPassword Is Nothing Then
                        cmdCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = strfldOperatorPassword
                    End If
                    cmdCommand.Parameters.Add("@fldOperatorMaster", SqlDbType.Bit).Value = blnfldOperatorMaster
                    cmdCommand.Parameters.Add("@fldOperatorActive", SqlDbType.Bit).Value = blnfldOperatorActive
                    If strfldOperatorDomainUser Is Nothing Then
                        cmdCommand.Parameters.Add("@fldOperatorDomainUser", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@fldOperatorDomainUser", SqlDbType.VarChar).Value = strfldOperatorDomainUser
                    End If
                    If strfldOperatorMSAGraderCode Is Nothing Then
                        cmdCommand.Parameters.Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar).Value = strfldOperatorMSAGraderCode
                    End If
                    If strfldOperatorDomainIdentifier Is Nothing Then
                        cmdCommand.Parameters.Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar).Value = strfldOperatorDomainIdentifier
                    End If

                    If Not guidOperatorPreviledge.HasValue Then
                        cmdCommand.Parameters.Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier).Value = guidOperatorPreviledge
                    End If

                    If Not intfldOperatorTimeoutMinutes.HasValue Then
                        cmdCommand.Parameters.Add("@fldOperatorTimeoutMinutes", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@fldOperatorTimeoutMinutes", SqlDbType.Int).Value = intfldOperatorTimeoutMinutes
                    End If

                    ' The 5-second timeout applies here as well. A timeout inside the transaction
                    ' is wrapped and rethrown, and the caller decides whether to roll back.
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch eThreadEx As System.Threading.ThreadAbortException
                objTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.Update: Error updating record in table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Performs a row-driven update inside the caller's transaction. It combines the drRow value
    ''' handling of the second overload with the connection and transaction rules of the previous
    ''' overload.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ByVal drRow As clsDrOPERATOR)
        Using objTrace As New TraceObject()
            Try
                Dim strSqlStmt As String = "UPDATE [OPERATOR] " & _
                                "SET [fldOperatorName] = @fldOperatorName" & _
                                ", [fldOperatorPassword] = @fldOperatorPassword" & _
                                ", [fldOperatorMaster] = @fldOperatorMaster" & _
                                ", [fldOperatorActive] = @fldOperatorActive" & _
                                ", [fldOperatorDomainUser] = @fldOperatorDomainUser" & _
                                ", [fldOperatorMSAGraderCode] = @fldOperatorMSAGraderCode" & _
                                ", [fldOperatorDomainIdentifier] = @fldOperatorDomainIdentifier" & _
                                ", [OperatorPreviledge] = @OperatorPreviledge" & _
                                ", [fldOperatorTimeoutMinutes] = @fldOperatorTimeoutMinutes " & _
                                "WHERE [fldOperatorCode] = @fldOperatorCode"

                Using cmdCommand As New SqlCommand(strSqlStmt, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 5

                    ' Row values, key included, pass through unchanged, so the row's
                    ' fldOperatorCode selects the record within the transaction.
                    cmdCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    cmdCommand.Parameters.Add("@fldOperatorName", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorName)
                    cmdCommand.Parameters.Add("@fldOperatorPassword", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorPassword)
                    cmdCommand.Parameters.Add("@fldOperatorMaster", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorMaster)
                    cmdCommand.Parameters.Add("@fldOperatorActive", SqlDbType.Bit).Value = drRow(FieldNamefldOperatorActive)
                    cmdCommand.Parameters.Add("@fldOperatorDomainUser", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainUser)
                    cmdCommand.Parameters.Add("@fldOperatorMSAGraderCode", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorMSAGraderCode)
                    cmdCommand.Parameters.Add("@fldOperatorDomainIdentifier", SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainIdentifier)
                    cmdCommand.Parameters.Add("@OperatorPreviledge", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameOperatorPreviledge)
                    cmdCommand.Parameters.Add("@fldOperatorTimeoutMinutes", SqlDbType.Int).Value = drRow(FieldNamefldOperatorTimeoutMinutes)

                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch eThreadEx As System.Threading.ThreadAbortException
                objTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Wrapping keeps the inner exception but leaves stTransaction untouched, so
                ' rollback must happen in the caller's own Catch.
                Throw New ApplicationException("clsDbOPERATOR.Update: Error updating record in table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
