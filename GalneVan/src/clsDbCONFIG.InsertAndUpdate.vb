' Inserts and updates rows of the CONFIG table, which is keyed by fldConfigKey, running each
' statement through a parameterized SqlCommand and ExecuteNonQuery. Each operation comes in three
' connection modes. It can open and dispose its own connection from g_strConnectionString, run on
' a connection the caller supplies, or run on a supplied connection inside a supplied transaction;
' the last two never open, close, commit or roll back anything. Values arrive either as separate
' strings, where Nothing becomes SQL NULL, or read from a clsDrCONFIG row, and the ParamArray
' updates build their SET list from the caller's parameter names. Every method reports failures to
' a TraceObject, rethrows ThreadAbortException unchanged and wraps any other exception in an
' ApplicationException that carries the original as InnerException.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCONFIG

    ''' <summary>
    ''' None of the parameter lines in this file read this constant; each passes SqlDbType.VarChar
    ''' directly, so changing the constant does not change how ConfigDescription is sent.
    ''' </summary>
    Public Const FieldTypeConfigDescription As SqlDbType = SqlDbType.VarChar

    ''' <summary>Creates and closes its own database connection.</summary>
    Friend Shared Sub Insert(ByVal strfldConfigKey As String, ByVal strfldConfigValue As String, ByVal strConfigDescription As String)
        ' The trace object is created outside the Try so both catch handlers can report to it, and
        ' the Using disposes it only after the handler has run and the exception has left the
        ' block.
        Using objTrace As New TraceObject
            Try
                ' All values travel as parameters rather than being joined into the text, so
                ' quotes or other SQL characters in a key or value are stored literally.
                Const strSQL As String _
                    = "INSERT INTO [CONFIG] ([fldConfigKey], [fldConfigValue], [ConfigDescription])" _
                    & " VALUES (@fldConfigKey, @fldConfigValue, @ConfigDescription)"
                ' Each call gets a fresh connection, and the Using disposes it even when Open or
                ' ExecuteNonQuery throws, so a failure leaves no connection open.
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using command As New SqlCommand(strSQL, cn)
                        ' The timeout is five seconds; a statement that waits longer, for example
                        ' on a lock held by another session, raises a timeout SqlException that
                        ' the general handler below wraps.
                        command.CommandTimeout = 5

                        ' The key is assigned as given, with no Nothing check; only the two
                        ' columns below get the mapping to DBNull.
                        command.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                        ' SqlClient does not send a parameter whose Value is Nothing, so Nothing
                        ' must become DBNull.Value for the statement to run. For example,
                        ' Insert("Mode", Nothing, Nothing) stores NULL in both fldConfigValue and
                        ' ConfigDescription, while an empty string is not Nothing and is stored as
                        ' an empty string.
                        If strfldConfigValue Is Nothing Then
                            command.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            command.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strfldConfigValue
                        End If
                        If strConfigDescription Is Nothing Then
                            command.Parameters.Add("@ConfigDescription", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            command.Parameters.Add("@ConfigDescription", SqlDbType.VarChar).Value = strConfigDescription
                        End If
                        ' The affected-row count is discarded; any rejection by the server, such
                        ' as a constraint violation, surfaces as a SqlException caught below.
                        command.ExecuteNonQuery()
                    End Using

                    ' The connection is closed explicitly here; if an exception skips this line,
                    ' End Using still closes it.
                    cn.Close()
                End Using
            Catch eX As System.Threading.ThreadAbortException
                ' This handler comes before the general one so that a thread abort keeps its own
                ' type instead of being wrapped as an ApplicationException.
                objTrace.Exception(eX)
                ' A bare Throw rethrows the same exception object with its original stack trace.
                Throw
            Catch eX As Exception
                objTrace.Exception(eX)
                ' Callers see a single ApplicationException whose message starts with the method
                ' and table names and whose InnerException is the original, for example a
                ' SqlException from the server.
                Throw New ApplicationException("clsDbCONFIG.Insert: Error inserting record to table ""CONFIG"": " & eX.Message, eX)
            End Try
        End Using
    End Sub 'Insert

    ''' <summary>Creates and closes its own database connection.</summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrCONFIG)
        ' This runs the same statement as the string-based Insert, but every column value,
        ' including the key, comes from the row passed in.
        Using objTrace As New TraceObject
            Try
                Const strSQL As String _
                    = "INSERT INTO [CONFIG] ([fldConfigKey], [fldConfigValue], [ConfigDescription])" _
                    & " VALUES (@fldConfigKey, @fldConfigValue, @ConfigDescription)"
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using command As New SqlCommand(strSQL, cn)
                        command.CommandTimeout = 5

                        ' Row values are assigned exactly as the indexer returns them, without the
                        ' Nothing-to-DBNull step the string overloads apply, so null handling
                        ' depends on what the row holds.
                        command.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigKey)
                        command.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigValue)
                        command.Parameters.Add("@ConfigDescription", SqlDbType.VarChar).Value = drRow(FieldNameConfigDescription)
                        command.ExecuteNonQuery()
                    End Using

                    cn.Close()
                End Using
            Catch eX As System.Threading.ThreadAbortException
                objTrace.Exception(eX)
                Throw
            Catch eX As Exception
                objTrace.Exception(eX)
                Throw New ApplicationException("clsDbCONFIG.Insert: Error inserting record to table ""CONFIG"": " & eX.Message, eX)
            End Try
        End Using
    End Sub 'InsertManualKeys

    ''' <summary>Uses the supplied database connection but does not create it.</summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal strfldConfigKey As String, ByVal strfldConfigValue As String, ByVal strConfigDescription As String)
        ' This overload runs on a connection it borrows from the caller and does not dispose.
        Using objTrace As New TraceObject
            Try
                Const strSQL As String _
                    = "INSERT INTO [CONFIG] ([fldConfigKey], [fldConfigValue], [ConfigDescription])" _
                    & " VALUES (@fldConfigKey, @fldConfigValue, @ConfigDescription)"
                ' The connection must already be open, and this method neither opens nor closes
                ' it, so the caller keeps ownership and can run several statements on it. If the
                ' caller has begun a transaction on this connection, the transaction overload must
                ' be used, because SqlClient rejects a command on that connection whose
                ' Transaction is not set.
                Using command As New SqlCommand(strSQL, scConnection)
                    command.CommandTimeout = 5

                    command.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                    If strfldConfigValue Is Nothing Then
                        command.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        command.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strfldConfigValue
                    End If
                    If strConfigDescription Is Nothing Then
                        command.Parameters.Add("@ConfigDescription", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        command.Parameters.Add("@ConfigDescription", SqlDbType.VarChar).Value = strConfigDescription
                    End If
                    ' There is no Close here: the connection outlives the call and stays open for
                    ' the caller.
                    command.ExecuteNonQuery()
                End Using
            Catch eX As System.Threading.ThreadAbortException
                objTrace.Exception(eX)
                Throw
            Catch eX As Exception
                objTrace.Exception(eX)
                Throw New ApplicationException("clsDbCONFIG.Insert: Error inserting record to table ""CONFIG"": " & eX.Message, eX)
            End Try
        End Using
    End Sub 'Insert

    ''' <summary>Uses the supplied database connection but does not create it.</summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrCONFIG)
        Using objTrace As New TraceObject
            Try
                Const strSQL As String _
                    = "INSERT INTO [CONFIG] ([fldConfigKey], [fldConfigValue], [ConfigDescription])" _
                    & " VALUES (@fldConfigKey, @fldConfigValue, @ConfigDescription)"
                ' The same ownership rule applies as in the Insert overload above: the open
                ' connection is borrowed, not closed.
                Using command As New SqlCommand(strSQL, scConnection)
                    command.CommandTimeout = 5

                    command.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigKey)
                    command.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigValue)
                    command.Parameters.Add("@ConfigDescription", SqlDbType.VarChar).Value = drRow(FieldNameConfigDescription)
                    command.ExecuteNonQuery()
                End Using
            Catch eX As System.Threading.ThreadAbortException
                objTrace.Exception(eX)
                Throw
            Catch eX As Exception
                objTrace.Exception(eX)
                Throw New ApplicationException("clsDbCONFIG.Insert: Error inserting record to table ""CONFIG"": " & eX.Message, eX)
            End Try
        End Using
    End Sub 'InsertManualKeys

    ''' <summary>Uses the supplied database connection and database transaction but does not create them.</summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldConfigKey As String, ByVal strfldConfigValue As String, ByVal strConfigDescription As String)
        Using objTrace As New TraceObject
            Try
                Const strSQL As String _
                    = "INSERT INTO [CONFIG] ([fldConfigKey], [fldConfigValue], [ConfigDescription])" _
                    & " VALUES (@fldConfigKey, @fldConfigValue, @ConfigDescription)"
                ' The command joins stTransaction, which must belong to scConnection; the insert
                ' becomes permanent only when the caller commits.
                Using command As New SqlCommand(strSQL, scConnection, stTransaction)
                    command.CommandTimeout = 5

                    command.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                    If strfldConfigValue Is Nothing Then
                        command.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        command.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strfldConfigValue
                    End If
                    If strConfigDescription Is Nothing Then
                        command.Parameters.Add("@ConfigDescription", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        command.Parameters.Add("@ConfigDescription", SqlDbType.VarChar).Value = strConfigDescription
                    End If
                    command.ExecuteNonQuery()
                End Using
            Catch eX As System.Threading.ThreadAbortException
                objTrace.Exception(eX)
                Throw
            Catch eX As Exception
                ' Nothing is rolled back here; after this exception the caller decides whether to
                ' roll back the transaction.
                objTrace.Exception(eX)
                Throw New ApplicationException("clsDbCONFIG.Insert: Error inserting record to table ""CONFIG"": " & eX.Message, eX)
            End Try
        End Using
    End Sub 'Insert

    ''' <summary>Uses the supplied database connection and database transaction but does not create them.</summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrCONFIG)
        Using objTrace As New TraceObject
            Try
                Const strSQL As String _
                    = "INSERT INTO [CONFIG] ([fldConfigKey], [fldConfigValue], [ConfigDescription])" _
                    & " VALUES (@fldConfigKey, @fldConfigValue, @ConfigDescription)"
                ' Connection and transaction are borrowed as in the transactional Insert, and
                ' commit or rollback stays with the caller.
                Using command As New SqlCommand(strSQL, scConnection, stTransaction)
                    command.CommandTimeout = 5

                    command.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigKey)
                    command.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigValue)
                    command.Parameters.Add("@ConfigDescription", SqlDbType.VarChar).Value = drRow(FieldNameConfigDescription)
                    command.ExecuteNonQuery()
                End Using
            Catch eX As System.Threading.ThreadAbortException
                objTrace.Exception(eX)
                Throw
            Catch eX As Exception
                objTrace.Exception(eX)
                Throw New ApplicationException("clsDbCONFIG.Insert: Error inserting record to table ""CONFIG"": " & eX.Message, eX)
            End Try
        End Using
    End Sub 'InsertManualKeys

    ''' <summary>Creates and closes its own database connection.</summary>
    Friend Shared Sub Update(ByVal strfldConfigKey As String, ByVal strfldConfigValue As String, ByVal strConfigDescription As String)
        Using objTrace As New TraceObject
            Try
                ' Only the value and description are set; the key appears only in WHERE, so this
                ' method cannot rename a key. The row count from ExecuteNonQuery is ignored, so an
                ' unknown key updates zero rows and raises no error.
                Const strSQL As String _
                    = "UPDATE [CONFIG]" _
                    & " SET [fldConfigValue] = @fldConfigValue, [ConfigDescription] = @ConfigDescription" _
                    & " WHERE [fldConfigKey] = @fldConfigKey"
                ' The connection is opened and disposed within this call, as in the first Insert.
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using command As New SqlCommand(strSQL, cn)
                        command.CommandTimeout = 5

                        ' @fldConfigKey is added first here, but parameters bind by name, so their
                        ' order in the collection does not matter.
                        command.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                        ' As in Insert, Nothing clears the column to NULL, while an empty string
                        ' is written as an empty string.
                        If strfldConfigValue Is Nothing Then
                            command.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            command.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strfldConfigValue
                        End If
                        If strConfigDescription Is Nothing Then
                            command.Parameters.Add("@ConfigDescription", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            command.Parameters.Add("@ConfigDescription", SqlDbType.VarChar).Value = strConfigDescription
                        End If
                        command.ExecuteNonQuery()
                    End Using

                    cn.Close()
                End Using
            Catch eX As System.Threading.ThreadAbortException
                objTrace.Exception(eX)
                Throw
            Catch eX As Exception
                objTrace.Exception(eX)
                Throw New ApplicationException("clsDbCONFIG.Update: Error updating record in table ""CONFIG"": " & eX.Message, eX)
            End Try
        End Using
    End Sub 'Update

    ''' <summary>Creates and closes its own database connection.</summary>
    Friend Shared Sub Update(ByVal drRow As clsDrCONFIG)
        Using objTrace As New TraceObject
            Try
                Const strSQL As String _
                    = "UPDATE [CONFIG]" _
                    & " SET [fldConfigValue] = @fldConfigValue, [ConfigDescription] = @ConfigDescription" _
                    & " WHERE [fldConfigKey] = @fldConfigKey"
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using command As New SqlCommand(strSQL, cn)
                        command.CommandTimeout = 5

                        ' The key read from the row selects which record changes; the other two
                        ' columns are overwritten with the row's values.
                        command.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigKey)
                        command.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigValue)
                        command.Parameters.Add("@ConfigDescription", SqlDbType.VarChar).Value = drRow(FieldNameConfigDescription)
                        command.ExecuteNonQuery()
                    End Using

                    cn.Close()
                End Using
            Catch eX As System.Threading.ThreadAbortException
                objTrace.Exception(eX)
                Throw
            Catch eX As Exception
                objTrace.Exception(eX)
                Throw New ApplicationException("clsDbCONFIG.Update: Error updating record in table ""CONFIG"": " & eX.Message, eX)
            End Try
        End Using
    End Sub 'Update

    ''' <summary>Creates and closes its own database connection.</summary>
    Friend Shared Sub Update(ByVal strfldConfigKey As String, ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New TraceObject
            Dim strSQL As String
            ' This list collects one SET fragment per caller parameter, in the order the
            ' parameters were given.
            Dim aList As New List(Of String)
            Try
                For Each asp As SqlParameter In aspParams
                    ' The throw happens inside the Try, so this error also reaches the general
                    ' handler and arrives wrapped in an ApplicationException with the Update
                    ' prefix.
                    If Not asp.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    ' The column name is the parameter name with its leading @ characters removed,
                    ' so each parameter must be named after a CONFIG column; for example,
                    ' @fldConfigValue yields [fldConfigValue] = @fldConfigValue.
                    aList.Add("[" & asp.ParameterName.TrimStart("@"c) & "] = " & asp.ParameterName)
                Next

                ' With parameters @fldConfigValue and @ConfigDescription, this builds UPDATE
                ' [CONFIG] SET [fldConfigValue] = @fldConfigValue, [ConfigDescription] =
                ' @ConfigDescription WHERE [fldConfigKey] = @fldConfigKey. With no parameters the
                ' SET list is empty, the server rejects the statement, and the error surfaces
                ' wrapped.
                strSQL = "UPDATE [CONFIG]" _
                    & " SET " & String.Join(", ", aList.ToArray) _
                    & " WHERE [fldConfigKey] = @fldConfigKey"
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()

                    Using command As New SqlCommand(strSQL, cn)
                        command.CommandTimeout = 5

                        ' This method adds the key itself, so callers supply it only through
                        ' strfldConfigKey.
                        command.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                        ' The caller's SqlParameter objects join this command's collection and are
                        ' sent with their own types and values. A SqlParameter can belong to only
                        ' one collection, so the same instances cannot be passed to a second call.
                        command.Parameters.AddRange(aspParams)
                        command.ExecuteNonQuery()
                    End Using

                    cn.Close()
                End Using
            Catch eX As System.Threading.ThreadAbortException
                objTrace.Exception(eX)
                Throw
            Catch eX As Exception
                objTrace.Exception(eX)
                Throw New ApplicationException("clsDbCONFIG.Update: Error updating record in table ""CONFIG"": " & eX.Message, eX)
            End Try
        End Using
    End Sub 'Update

    ''' <summary>Uses the supplied database connection but does not create it.</summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal strfldConfigKey As String, ByVal strfldConfigValue As String, ByVal strConfigDescription As String)
        Using objTrace As New TraceObject
            Try
                Const strSQL As String _
                    = "UPDATE [CONFIG]" _
                    & " SET [fldConfigValue] = @fldConfigValue, [ConfigDescription] = @ConfigDescription" _
                    & " WHERE [fldConfigKey] = @fldConfigKey"
                ' This is the connection-borrowing form of the three-value Update; the caller must
                ' have opened scConnection and closes it later.
                Using command As New SqlCommand(strSQL, scConnection)
                    command.CommandTimeout = 5

                    command.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                    If strfldConfigValue Is Nothing Then
                        command.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        command.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strfldConfigValue
                    End If
                    If strConfigDescription Is Nothing Then
                        command.Parameters.Add("@ConfigDescription", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        command.Parameters.Add("@ConfigDescription", SqlDbType.VarChar).Value = strConfigDescription
                    End If
                    command.ExecuteNonQuery()
                End Using
            Catch eX As System.Threading.ThreadAbortException
                objTrace.Exception(eX)
                Throw
            Catch eX As Exception
                objTrace.Exception(eX)
                Throw New ApplicationException("clsDbCONFIG.Update: Error updating record in table ""CONFIG"": " & eX.Message, eX)
            End Try
        End Using
    End Sub 'Update

    ''' <summary>Uses the supplied database connection but does not create it.</summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrCONFIG)
        Using objTrace As New TraceObject
            Try
                Const strSQL As String _
                    = "UPDATE [CONFIG]" _
                    & " SET [fldConfigValue] = @fldConfigValue, [ConfigDescription] = @ConfigDescription" _
                    & " WHERE [fldConfigKey] = @fldConfigKey"
                ' This row-based update runs on a borrowed connection, and its values come from
                ' the row without any Nothing-to-DBNull step.
                Using command As New SqlCommand(strSQL, scConnection)
                    command.CommandTimeout = 5

                    command.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigKey)
                    command.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigValue)
                    command.Parameters.Add("@ConfigDescription", SqlDbType.VarChar).Value = drRow(FieldNameConfigDescription)
                    command.ExecuteNonQuery()
                End Using
            Catch eX As System.Threading.ThreadAbortException
                objTrace.Exception(eX)
                Throw
            Catch eX As Exception
                objTrace.Exception(eX)
                Throw New ApplicationException("clsDbCONFIG.Update: Error updating record in table ""CONFIG"": " & eX.Message, eX)
            End Try
        End Using
    End Sub 'Update

    ''' <summary>Does not create the database connection.</summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal strfldConfigKey As String, ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New TraceObject
            Dim strSQL As String
            Dim aList As New List(Of String)
            Try
                ' Validation and SET-list construction match the self-connecting ParamArray
                ' Update, so the same parameter-naming rule applies.
                For Each asp As SqlParameter In aspParams
                    If Not asp.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    aList.Add("[" & asp.ParameterName.TrimStart("@"c) & "] = " & asp.ParameterName)
                Next

                strSQL = "UPDATE [CONFIG]" _
                    & " SET " & String.Join(", ", aList.ToArray) _
                    & " WHERE [fldConfigKey] = @fldConfigKey"
                ' The command runs on the caller's open connection without a transaction, under
                ' the same ownership rules as the other borrowed-connection overloads.
                Using command As New SqlCommand(strSQL, scConnection)
                    command.CommandTimeout = 5

                    command.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                    ' As above, the caller's parameters stay attached to this command's collection
                    ' after the call.
                    command.Parameters.AddRange(aspParams)
                    command.ExecuteNonQuery()
                End Using
            Catch eX As System.Threading.ThreadAbortException
                objTrace.Exception(eX)
                Throw
            Catch eX As Exception
                objTrace.Exception(eX)
                Throw New ApplicationException("clsDbCONFIG.Update: Error updating record in table ""CONFIG"": " & eX.Message, eX)
            End Try
        End Using
    End Sub 'Update

    ''' <summary>Uses the supplied database connection and database transaction but does not create them.</summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldConfigKey As String, ByVal strfldConfigValue As String, ByVal strConfigDescription As String)
        Using objTrace As New TraceObject
            Try
                Const strSQL As String _
                    = "UPDATE [CONFIG]" _
                    & " SET [fldConfigValue] = @fldConfigValue, [ConfigDescription] = @ConfigDescription" _
                    & " WHERE [fldConfigKey] = @fldConfigKey"
                ' The command is enlisted in the caller's transaction, so a later rollback by the
                ' caller undoes this update.
                Using command As New SqlCommand(strSQL, scConnection, stTransaction)
                    command.CommandTimeout = 5

                    command.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                    If strfldConfigValue Is Nothing Then
                        command.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        command.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = strfldConfigValue
                    End If
                    If strConfigDescription Is Nothing Then
                        command.Parameters.Add("@ConfigDescription", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        command.Parameters.Add("@ConfigDescription", SqlDbType.VarChar).Value = strConfigDescription
                    End If
                    ' Zero matching rows is not an error here either, and the transaction simply
                    ' continues.
                    command.ExecuteNonQuery()
                End Using
            Catch eX As System.Threading.ThreadAbortException
                objTrace.Exception(eX)
                Throw
            Catch eX As Exception
                objTrace.Exception(eX)
                Throw New ApplicationException("clsDbCONFIG.Update: Error updating record in table ""CONFIG"": " & eX.Message, eX)
            End Try
        End Using
    End Sub 'Update

    ''' <summary>Uses the supplied database connection and database transaction but does not create them.</summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrCONFIG)
        Using objTrace As New TraceObject
            Try
                Const strSQL As String _
                    = "UPDATE [CONFIG]" _
                    & " SET [fldConfigValue] = @fldConfigValue, [ConfigDescription] = @ConfigDescription" _
                    & " WHERE [fldConfigKey] = @fldConfigKey"
                ' This row-based update runs inside the caller's transaction, taking values from
                ' the row without any Nothing-to-DBNull step.
                Using command As New SqlCommand(strSQL, scConnection, stTransaction)
                    command.CommandTimeout = 5

                    command.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigKey)
                    command.Parameters.Add("@fldConfigValue", SqlDbType.VarChar).Value = drRow(FieldNamefldConfigValue)
                    command.Parameters.Add("@ConfigDescription", SqlDbType.VarChar).Value = drRow(FieldNameConfigDescription)
                    command.ExecuteNonQuery()
                End Using
            Catch eX As System.Threading.ThreadAbortException
                objTrace.Exception(eX)
                Throw
            Catch eX As Exception
                objTrace.Exception(eX)
                Throw New ApplicationException("clsDbCONFIG.Update: Error updating record in table ""CONFIG"": " & eX.Message, eX)
            End Try
        End Using
    End Sub 'Update

    ''' <summary>Uses the supplied database connection and database transaction but does not create them.</summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldConfigKey As String, ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New TraceObject
            Dim strSQL As String
            Dim aList As New List(Of String)
            Try
                ' SET construction is identical to the other ParamArray overloads, so every
                ' parameter name must again start with @ and match a column.
                For Each asp As SqlParameter In aspParams
                    If Not asp.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    aList.Add("[" & asp.ParameterName.TrimStart("@"c) & "] = " & asp.ParameterName)
                Next

                strSQL = "UPDATE [CONFIG]" _
                    & " SET " & String.Join(", ", aList.ToArray) _
                    & " WHERE [fldConfigKey] = @fldConfigKey"
                ' Both the connection and the transaction are borrowed, and this method does not
                ' roll back on failure; that decision stays with the caller.
                Using command As New SqlCommand(strSQL, scConnection, stTransaction)
                    command.CommandTimeout = 5

                    command.Parameters.Add("@fldConfigKey", SqlDbType.VarChar).Value = strfldConfigKey
                    command.Parameters.AddRange(aspParams)
                    command.ExecuteNonQuery()
                End Using
            Catch eX As System.Threading.ThreadAbortException
                objTrace.Exception(eX)
                Throw
            Catch eX As Exception
                objTrace.Exception(eX)
                Throw New ApplicationException("clsDbCONFIG.Update: Error updating record in table ""CONFIG"": " & eX.Message, eX)
            End Try
        End Using
    End Sub 'Update

End Class 'clsDbCONFIG
