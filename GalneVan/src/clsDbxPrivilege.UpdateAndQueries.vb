' Reads and writes rows of the xPrivilege table through ADO.NET SqlClient. The Update overloads
' come in three shapes: an ad hoc list of SqlParameters, explicit nullable column values, or a
' typed clsDrxPrivilege row. The parameter-list shape can open its own connection from
' g_strConnectionString, or it can use a caller's connection, with or without a transaction. The
' other two shapes always run on the caller's connection. The read functions fill a
' clsDtxPrivilege table and return only its first row, or Nothing when no row comes back. Every
' method passes failures to a TraceObject first. Thread aborts are then rethrown as they are, and
' any other failure is wrapped in an ApplicationException whose message starts with a method name
' and the table.
Partial Public NotInheritable Class clsDbxPrivilege

#Region " Public Fields "

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Sets only the columns named by the passed parameters on the row whose [PrivilegeID] matches,
    ''' and leaves other columns untouched. It opens and closes its own connection from
    ''' g_strConnectionString, so it cannot join a caller's transaction. At least one parameter is
    ''' needed: with none, the SET list is empty, the server rejects the statement, and the caller
    ''' sees that as the wrapped ApplicationException below.
    ''' </summary>
    Friend Shared Sub Update( _
    ByVal guidPrivilegeID As Guid, _
    ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' The trace object encloses the whole Try, so it is still alive when either handler
        ' reports the exception, and it is disposed after any rethrow.
        Using trcTrace As New TraceObject

            ' This procedure updates a record in the "xPrivilege" table
            ' using parameter names and parameter values specified.

            Dim strSQL As String
            ' Holds one "[Column] = @Column" fragment per parameter, in the order passed; these
            ' are joined with commas into the SET list.
            Dim strParamAssignments As New List(Of String)

            ' The name check throws inside this Try, so a bad name also reaches the general
            ' handler. The caller then gets a message that begins with the Update prefix and ends
            ' with the name-check text.
            Try

                ' Check parameter names.

                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' The column name is derived from the parameter name, so requiring the '@'
                    ' prefix keeps every SET fragment bound to a parameter rather than to a bare
                    ' identifier.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' For example, a parameter named "@AccessView" with value True yields
                    ' "[AccessView] = @AccessView". TrimStart removes only leading '@' characters,
                    ' and the rest of the name is used verbatim as the column, so it must name a
                    ' real column or the server rejects the statement.
                    strParamAssignments.Add("[" & spParam.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                ' Prepare the UPDATE command.

                strSQL = _
                    "UPDATE [xPrivilege] " & _
                    "SET " & Join(strParamAssignments.ToArray, ", ") & " " & _
                    "WHERE [PrivilegeID] = @PrivilegeID"

                ' The connection lives only for this call; the Using block disposes it even when
                ' the command throws.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60 ' 60 seconds
                        ' The key parameter is added before the caller's parameters. A caller
                        ' parameter also named "@PrivilegeID" would give the command two
                        ' parameters with one name, so the key does not belong in aspParams.
                        scCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = guidPrivilegeID
                        ' AddRange attaches the caller's own SqlParameter objects, not copies; a
                        ' parameter already held by another command's collection cannot be added
                        ' and throws.
                        scCommand.Parameters.AddRange(aspParams)
                        ' The affected-row count is ignored, so an ID that matches no row
                        ' completes without error and changes nothing.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' On the success path the connection is closed here; on the exception path the
                    ' Using block's disposal closes it instead.
                    scConnection.Close()
                End Using

            Catch ta As Threading.ThreadAbortException
                ' This handler must stay ahead of the general one below, which would otherwise
                ' wrap the abort in an ApplicationException.
                trcTrace.Exception(ta)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                ' The original exception is kept as InnerException, and its message is also copied
                ' into the new text, so logs show both.
                Throw New ApplicationException("clsDbxPrivilege.Update: Error updating record in table ""xPrivilege"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Overwrites all seven non-key columns of the row matched by [PrivilegeID], using the caller's
    ''' connection. That connection must already be open, and this method neither opens nor closes
    ''' it. Because every column is in the SET list, a Nothing argument writes NULL instead of
    ''' leaving the column as it was: blnAccessView = Nothing clears [AccessView]. If the connection
    ''' has a pending local transaction, use the overload that takes the transaction, because
    ''' SqlClient refuses commands on that connection that lack it.
    ''' </summary>
    Friend Shared Sub Update( _
    ByVal scConnection As SqlClient.SqlConnection, _
    ByVal guidPrivilegeID As Guid, _
    ByVal decAccessID As Decimal?, _
    ByVal strAccessDescription As String, _
    ByVal blnAccessInsert As Boolean?, _
    ByVal blnAccessUpdate As Boolean?, _
    ByVal blnAccessDelete As Boolean?, _
    ByVal blnAccessView As Boolean?, _
    ByVal blnAccessIsActive As Boolean?)

        Using trcTrace As New TraceObject

            ' This procedure updates a record in the "xPrivilege" table
            ' using the values specified.

            Dim strSQL As String

            Try

                ' Prepare the UPDATE command.

                strSQL = _
                    "UPDATE [xPrivilege] " & _
                    "SET [AccessID] = @AccessID, [AccessDescription] = @AccessDescription, [AccessInsert] = @AccessInsert, [AccessUpdate] = @AccessUpdate, [AccessDelete] = @AccessDelete, [AccessView] = @AccessView, [AccessIsActive] = @AccessIsActive " & _
                    "WHERE [PrivilegeID] = @PrivilegeID"

                ' The command is bound to the caller's connection only and carries no transaction.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60 ' 60 seconds
                    scCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = guidPrivilegeID
                    ' Each nullable argument is mapped the same way. A missing value becomes
                    ' DBNull.Value, which SqlClient sends as SQL NULL. A present value is boxed as
                    ' its underlying type, for example 12.5D for [AccessID].
                    If Not decAccessID.HasValue Then
                        scCommand.Parameters.Add("@AccessID", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@AccessID", SqlDbType.Decimal).Value = decAccessID
                    End If
                    ' Only Nothing becomes NULL here; any other string is sent as it is.
                    If strAccessDescription Is Nothing Then
                        scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar).Value = strAccessDescription
                    End If
                    If Not blnAccessInsert.HasValue Then
                        scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit).Value = blnAccessInsert
                    End If
                    If Not blnAccessUpdate.HasValue Then
                        scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit).Value = blnAccessUpdate
                    End If
                    If Not blnAccessDelete.HasValue Then
                        scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit).Value = blnAccessDelete
                    End If
                    If Not blnAccessView.HasValue Then
                        scCommand.Parameters.Add("@AccessView", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@AccessView", SqlDbType.Bit).Value = blnAccessView
                    End If
                    If Not blnAccessIsActive.HasValue Then
                        scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit).Value = blnAccessIsActive
                    End If
                    ' A missing row is not detected; the statement simply affects zero rows.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ta As Threading.ThreadAbortException
                trcTrace.Exception(ta)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.Update: Error updating record in table ""xPrivilege"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Copies the key and seven column values from a typed row into a full UPDATE on the caller's
    ''' open connection. A DBNull field in the row is sent as NULL, just as a Nothing argument is in
    ''' the overload above. RowState is neither read nor changed here, so accepting the row's
    ''' changes afterwards is up to the caller.
    ''' </summary>
    Friend Shared Sub Update( _
    ByVal scConnection As SqlClient.SqlConnection, _
    ByVal drRow As clsDrxPrivilege)

        Using trcTrace As New TraceObject

            ' This procedure updates a record in the "xPrivilege" table
            ' using the data row specified.

            Dim strSQL As String

            Try

                ' Prepare the UPDATE command.

                strSQL = _
                    "UPDATE [xPrivilege] " & _
                    "SET [AccessID] = @AccessID, [AccessDescription] = @AccessDescription, [AccessInsert] = @AccessInsert, [AccessUpdate] = @AccessUpdate, [AccessDelete] = @AccessDelete, [AccessView] = @AccessView, [AccessIsActive] = @AccessIsActive " & _
                    "WHERE [PrivilegeID] = @PrivilegeID"
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60 ' 60 seconds
                    ' Item reads the value the row holds when this runs. If the key field was
                    ' edited after loading, the statement targets the edited ID, not the
                    ' originally loaded one.
                    scCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNamePrivilegeID)
                    ' Values are passed as Objects. SqlClient converts them to the declared
                    ' SqlDbType at execution, and a value that cannot convert fails there and is
                    ' wrapped below.
                    scCommand.Parameters.Add("@AccessID", SqlDbType.Decimal).Value = drRow.Item(FieldNameAccessID)
                    scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar).Value = drRow.Item(FieldNameAccessDescription)
                    scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit).Value = drRow.Item(FieldNameAccessInsert)
                    scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit).Value = drRow.Item(FieldNameAccessUpdate)
                    scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit).Value = drRow.Item(FieldNameAccessDelete)
                    scCommand.Parameters.Add("@AccessView", SqlDbType.Bit).Value = drRow.Item(FieldNameAccessView)
                    scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit).Value = drRow.Item(FieldNameAccessIsActive)
                    ' An unchanged row is written just the same; nothing here skips rows whose
                    ' values have not changed.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ta As Threading.ThreadAbortException
                trcTrace.Exception(ta)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.Update: Error updating record in table ""xPrivilege"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Performs the same partial update as the self-connecting overload, but on the caller's
    ''' connection, which must be open and stays open afterwards. This lets several statements share
    ''' one connection without a transaction.
    ''' </summary>
    Friend Shared Sub Update( _
    ByVal scConnection As SqlClient.SqlConnection, _
    ByVal guidPrivilegeID As Guid, _
    ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using trcTrace As New TraceObject

            ' This procedure updates a record in the "xPrivilege" table
            ' using parameter names and parameter values specified.

            Dim strSQL As String
            Dim strParamAssignments As New List(Of String)

            Try

                ' Check parameter names.

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Uses the same derivation as above: "@AccessIsActive" becomes
                    ' "[AccessIsActive] = @AccessIsActive", and a missing '@' aborts before
                    ' anything is sent.
                    strParamAssignments.Add("[" & spParam.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                ' Prepare the UPDATE command.

                strSQL = _
                    "UPDATE [xPrivilege] " & _
                    "SET " & Join(strParamAssignments.ToArray, ", ") & " " & _
                    "WHERE [PrivilegeID] = @PrivilegeID"
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60 ' 60 seconds
                    scCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = guidPrivilegeID
                    scCommand.Parameters.AddRange(aspParams)
                    ' Any server error, such as an unknown column taken from a parameter name,
                    ' raises here and is wrapped with the Update prefix.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ta As Threading.ThreadAbortException
                trcTrace.Exception(ta)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.Update: Error updating record in table ""xPrivilege"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Performs the same full overwrite as the connection-only nullable overload, with NULL for
    ''' each missing value, but enlists the command in stTransaction. The change therefore commits
    ''' or rolls back with that transaction. The transaction must belong to scConnection, and
    ''' committing or rolling back stays with the caller.
    ''' </summary>
    Friend Shared Sub Update( _
    ByVal scConnection As SqlClient.SqlConnection, _
    ByVal stTransaction As SqlClient.SqlTransaction, _
    ByVal guidPrivilegeID As Guid, _
    ByVal decAccessID As Decimal?, _
    ByVal strAccessDescription As String, _
    ByVal blnAccessInsert As Boolean?, _
    ByVal blnAccessUpdate As Boolean?, _
    ByVal blnAccessDelete As Boolean?, _
    ByVal blnAccessView As Boolean?, _
    ByVal blnAccessIsActive As Boolean?)

        Using trcTrace As New TraceObject

            ' This procedure updates a record in the "xPrivilege" table
            ' using the values specified.

            Dim strSQL As String

            Try

                ' Prepare the UPDATE command.

                strSQL = _
                    "UPDATE [xPrivilege] " & _
                    "SET [AccessID] = @AccessID, [AccessDescription] = @AccessDescription, [AccessInsert] = @AccessInsert, [AccessUpdate] = @AccessUpdate, [AccessDelete] = @AccessDelete, [AccessView] = @AccessView, [AccessIsActive] = @AccessIsActive " & _
                    "WHERE [PrivilegeID] = @PrivilegeID"

                ' Passing the transaction to the constructor is what SqlClient requires when the
                ' connection has a pending local transaction; without it, execution throws.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60 ' 60 seconds
                    scCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = guidPrivilegeID
                    If Not decAccessID.HasValue Then
                        scCommand.Parameters.Add("@AccessID", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@AccessID", SqlDbType.Decimal).Value = decAccessID
                    End If
                    If strAccessDescription Is Nothing Then
                        scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar).Value = strAccessDescription
                    End If
                    If Not blnAccessInsert.HasValue Then
                        scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit).Value = blnAccessInsert
                    End If
                    If Not blnAccessUpdate.HasValue Then
                        scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit).Value = blnAccessUpdate
                    End If
                    If Not blnAccessDelete.HasValue Then
                        scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit).Value = blnAccessDelete
                    End If
                    If Not blnAccessView.HasValue Then
                        scCommand.Parameters.Add("@AccessView", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@AccessView", SqlDbType.Bit).Value = blnAccessView
                    End If
                    If Not blnAccessIsActive.HasValue Then
                        scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit).Value = blnAccessIsActive
                    End If
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ta As Threading.ThreadAbortException
                trcTrace.Exception(ta)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.Update: Error updating record in table ""xPrivilege"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Performs the typed-row overwrite inside the caller's transaction, so several rows can be
    ''' written one after another and committed or rolled back together.
    ''' </summary>
    Friend Shared Sub Update( _
    ByVal scConnection As SqlClient.SqlConnection, _
    ByVal stTransaction As SqlClient.SqlTransaction, _
    ByVal drRow As clsDrxPrivilege)

        Using trcTrace As New TraceObject

            ' This procedure updates a record in the "xPrivilege" table
            ' using the data row specified.

            Dim strSQL As String

            Try

                ' Prepare the UPDATE command.

                strSQL = _
                    "UPDATE [xPrivilege] " & _
                    "SET [AccessID] = @AccessID, [AccessDescription] = @AccessDescription, [AccessInsert] = @AccessInsert, [AccessUpdate] = @AccessUpdate, [AccessDelete] = @AccessDelete, [AccessView] = @AccessView, [AccessIsActive] = @AccessIsActive " & _
                    "WHERE [PrivilegeID] = @PrivilegeID"
                ' The transaction must have been started on scConnection, or SqlClient throws when
                ' the command runs.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60 ' 60 seconds
                    scCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNamePrivilegeID)
                    scCommand.Parameters.Add("@AccessID", SqlDbType.Decimal).Value = drRow.Item(FieldNameAccessID)
                    scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar).Value = drRow.Item(FieldNameAccessDescription)
                    scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit).Value = drRow.Item(FieldNameAccessInsert)
                    scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit).Value = drRow.Item(FieldNameAccessUpdate)
                    scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit).Value = drRow.Item(FieldNameAccessDelete)
                    scCommand.Parameters.Add("@AccessView", SqlDbType.Bit).Value = drRow.Item(FieldNameAccessView)
                    scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit).Value = drRow.Item(FieldNameAccessIsActive)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ta As Threading.ThreadAbortException
                trcTrace.Exception(ta)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.Update: Error updating record in table ""xPrivilege"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Performs a partial update inside the caller's transaction: only the columns named by the
    ''' parameters change, and the change commits or rolls back with stTransaction.
    ''' </summary>
    Friend Shared Sub Update( _
    ByVal scConnection As SqlClient.SqlConnection, _
    ByVal stTransaction As SqlClient.SqlTransaction, _
    ByVal guidPrivilegeID As Guid, _
    ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using trcTrace As New TraceObject

            ' This procedure updates a record in the "xPrivilege" table
            ' using parameter names and parameter values specified.

            Dim strSQL As String
            Dim strParamAssignments As New List(Of String)

            Try

                ' Check parameter names.

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The column names are taken from the parameter names verbatim, so whether
                    ' "@accessview" reaches [AccessView] depends on the database collation's case
                    ' rules.
                    strParamAssignments.Add("[" & spParam.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                ' Prepare the UPDATE command.

                strSQL = _
                    "UPDATE [xPrivilege] " & _
                    "SET " & Join(strParamAssignments.ToArray, ", ") & " " & _
                    "WHERE [PrivilegeID] = @PrivilegeID"
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60 ' 60 seconds
                    scCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier).Value = guidPrivilegeID
                    scCommand.Parameters.AddRange(aspParams)
                    ' An error here leaves the transaction for the caller to roll back; this
                    ' method only wraps and rethrows.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ta As Threading.ThreadAbortException
                trcTrace.Exception(ta)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.Update: Error updating record in table ""xPrivilege"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Retrieves the first data row from the "xPrivilege" table.
    ''' </summary>
    ''' <returns>
    ''' If no records found, returns nothing,
    ''' otherwise returns the data row.
    ''' </returns>
    Friend Shared Function GetDataRow() As clsDrxPrivilege

        ' Same trace-and-wrap pattern as the Update methods; a failure never returns Nothing, it
        ' always throws.
        Using trcTrace As New TraceObject

            ' This function retrieves the first data row
            ' from the "xPrivilege" table.

            Dim strSQL As String
            ' Stays Nothing when the query returns no rows, which is what the caller then
            ' receives.
            Dim drReturn As clsDrxPrivilege = Nothing

            Try
                ' The query has no WHERE and no ORDER BY, so the whole table is read into memory,
                ' and the row kept is whichever one the server returned first. With several rows,
                ' which one that is is not defined.
                strSQL = _
                    "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] " & _
                    "FROM [xPrivilege]"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60 ' 60 seconds
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtxPrivilege
                                ' Fill leaves an already open connection open and loads every
                                ' returned row into dtTable.
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    ' DirectCast relies on clsDtxPrivilege producing
                                    ' clsDrxPrivilege rows; any other row type raises
                                    ' InvalidCastException, which is wrapped below.
                                    drReturn = DirectCast(dtTable.Rows(0), clsDrxPrivilege)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ta As Threading.ThreadAbortException
                trcTrace.Exception(ta)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataRow: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try

            ' This line is reached only when no exception escaped; every failure leaves through
            ' one of the rethrows above.
            Return drReturn

        End Using

    End Function

    ''' <summary>
    ''' Retrieves the first data row from the "xPrivilege" table
    ''' using parameter names and parameter values specified.
    ''' </summary>
    ''' <returns>
    ''' If no records found, returns nothing,
    ''' otherwise returns the first data row.
    ''' </returns>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrxPrivilege

        ' Builds an equality filter from the parameters and ANDs them together. With no
        ' parameters, no WHERE is added and it behaves like the parameterless overload.
        Using trcTrace As New TraceObject

            ' This function retrieves the first data row
            ' from the "xPrivilege" table using parameter names
            ' and parameter values specified.

            Dim strSQL As String
            Dim spParam As SqlClient.SqlParameter
            ' Holds one "[Column] = @Column" condition per parameter; an empty list means no WHERE
            ' clause at all.
            Dim strWhereConditions As New List(Of String)
            Dim drReturn As clsDrxPrivilege = Nothing

            Try
                strSQL = _
                    "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] " & _
                    "FROM [xPrivilege]"

                ' Check parameter names.

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name, while the Update overloads use
                    ' TrimStart. For example, @AccessIsActive = True and @AccessView = True give
                    ' "WHERE [AccessIsActive] = @AccessIsActive AND [AccessView] = @AccessView",
                    ' so only rows with both flags set qualify.
                    strWhereConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                ' Append WHERE clause if any conditions specified

                If strWhereConditions.Count > 0 Then strSQL &= " WHERE " & Join(strWhereConditions.ToArray, " AND ")

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60 ' 60 seconds
                        ' A parameter whose Value is DBNull produces "= NULL", which matches no
                        ' row under the default ANSI_NULLS setting, so the function then returns
                        ' Nothing.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtxPrivilege
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    ' Only the first matching row is kept, even when the filter
                                    ' matches several; the order among them is not defined.
                                    drReturn = DirectCast(dtTable.Rows(0), clsDrxPrivilege)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ta As Threading.ThreadAbortException
                trcTrace.Exception(ta)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataRow: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try

            Return drReturn

        End Using

    End Function

    ''' <summary>
    ''' Retrieves the first data row from the "xPrivilege" table
    ''' using parameter names and parameter values specified.
    ''' </summary>
    ''' <returns>
    ''' If no records found, returns nothing,
    ''' otherwise returns the first data row.
    ''' </returns>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrxPrivilege

        ' Works like the filtered GetDataRow, except that string-valued parameters are compared
        ' with LIKE, so the caller supplies any wildcards. For example, "Read%" for
        ' @AccessDescription matches any description starting with Read. A string without
        ' wildcards still matches exactly, apart from pattern characters such as '_' inside it.
        Using trcTrace As New TraceObject

            ' This function retrieves the first data row
            ' from the "xPrivilege" table using parameter names
            ' and parameter values specified.

            Dim strSQL As String
            Dim spParam As SqlClient.SqlParameter
            Dim strWhereConditions As New List(Of String)
            Dim drReturn As clsDrxPrivilege = Nothing

            Try
                strSQL = _
                    "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] " & _
                    "FROM [xPrivilege]"

                ' Check parameter names.

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice is made per parameter from the runtime type of Value. A Boolean,
                    ' Decimal or Guid value, or Nothing or DBNull, takes the '=' branch.
                    If TypeOf spParam.Value Is String Then
                        strWhereConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        strWhereConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' Append WHERE clause if any conditions specified

                If strWhereConditions.Count > 0 Then strSQL &= " WHERE " & Join(strWhereConditions.ToArray, " AND ")

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60 ' 60 seconds
                        ' Parameters are bound as they are, so LIKE receives the caller's string
                        ' unchanged; nothing escapes '%' or '_' found in it.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtxPrivilege
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    drReturn = DirectCast(dtTable.Rows(0), clsDrxPrivilege)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ta As Threading.ThreadAbortException
                trcTrace.Exception(ta)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataRow: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try

            Return drReturn

        End Using

    End Function

    ''' <summary>
    ''' Retrieves a data row from the "xPrivilege" table
    ''' using the primary key value specified.
    ''' </summary>
    ''' <returns>
    ''' If no records found, returns nothing,
    ''' otherwise returns the data row.
    ''' </returns>
    Friend Shared Function GetDataRow( _
    ByVal guidPrivilegeID As Guid _
    ) As clsDrxPrivilege

        ' Looks up a row by [PrivilegeID] and returns Nothing for an unknown ID. If several rows
        ' shared the ID, only the first one returned would be kept.
        Using trcTrace As New TraceObject

            ' This function retrieves a data row
            ' from the "xPrivilege" table using the primary key value specified.

            Dim strSQL As String
            Dim drReturn As clsDrxPrivilege = Nothing

            Try

                strSQL = _
                    "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] " & _
                    "FROM [xPrivilege] " & _
                    "WHERE [PrivilegeID] = @PrivilegeID"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60 ' 60 seconds
                        ' AddWithValue infers UniqueIdentifier from the Guid, the same type the
                        ' Update overloads declare explicitly for this parameter.
                        scCommand.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtxPrivilege
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    drReturn = DirectCast(dtTable.Rows(0), clsDrxPrivilege)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ta As Threading.ThreadAbortException
                trcTrace.Exception(ta)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataRow: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try

            ' Nothing here means the ID was not found, because query failures throw instead of
            ' returning.
            Return drReturn

        End Using

    End Function

#End Region

End Class
