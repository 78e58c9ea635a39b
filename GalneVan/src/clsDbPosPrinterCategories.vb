' Writes rows of the [PosPrinterCategories] table through parameterized INSERT and UPDATE
' commands. Each row links a PosPrinterCategoryID key to a PosPrinterID and an integer CategoryID.
' Each operation comes in up to three connection modes: one opens and closes its own connection
' from g_strConnectionString, one runs on a connection the caller has already opened, and one also
' enlists the command in the caller's SqlTransaction so that the caller decides when it commits.
' Values arrive either as separate typed arguments or are read by column name from a
' clsDrPosPrinterCategories row through the FieldName constants. Every method logs failures
' through a TraceObject and rethrows them as ApplicationException with the original as inner
' exception, except a thread abort, which passes through unwrapped.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPrinterCategories

    ''' <summary>The name of the [PosPrinterCategoryID] field.</summary>
    Public Const FieldNamePosPrinterCategoryID As String = "PosPrinterCategoryID"

    ''' <summary>The type of the [PosPrinterCategoryID] field.</summary>
    Public Const FieldTypePosPrinterCategoryID As SqlDbType = SqlDbType.UniqueIdentifier

    ''' <summary>The name of the [PosPrinterID] field.</summary>
    Public Const FieldNamePosPrinterID As String = "PosPrinterID"

    ''' <summary>The type of the [PosPrinterID] field.</summary>
    Public Const FieldTypePosPrinterID As SqlDbType = SqlDbType.UniqueIdentifier

    ''' <summary>The name of the [CategoryID] field.</summary>
    Public Const FieldNameCategoryID As String = "CategoryID"

    ''' <summary>The type of the [CategoryID] field.</summary>
    Public Const FieldTypeCategoryID As SqlDbType = SqlDbType.Int

#Region "Insert"
    ''' <summary>
    ''' Inserts one row with all three columns, including the key, so the caller must supply the
    ''' PosPrinterCategoryID; no key is generated here. If the database rejects the row, for example
    ''' on a constraint, the error surfaces as the wrapped ApplicationException built in the final
    ''' Catch.
    ''' </summary>
    Friend Shared Sub Insert(ByVal guidPosPrinterCategoryID As Guid, ByVal guidPosPrinterID As Guid, ByVal intCategoryID As Integer)
        ' The trace object spans the whole Try, so it is still alive when either Catch logs
        ' through it, and it is disposed only after the exception has left the block.
        Using poTrace As New TraceObject
            Try
                ' The column list and the VALUES list must stay in the same order. Each
                ' placeholder is bound by name below, so the order in which parameters are added
                ' does not matter.
                Dim strCmd As String = "INSERT INTO [PosPrinterCategories] (" & _
                    "[PosPrinterCategoryID], [PosPrinterID], [CategoryID]" & _
                    ") VALUES (@PosPrinterCategoryID, @PosPrinterID, @CategoryID)"
                ' The connection is created, opened and disposed inside this call, so this
                ' overload cannot take part in a caller's transaction.
                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlCommand(strCmd, objConnection)
                        ' Sixty seconds, double the SqlCommand default of 30, before the command
                        ' is abandoned with a timeout error.
                        objCommand.CommandTimeout = 60
                        ' Parameter types are fixed to match the FieldType constants:
                        ' UniqueIdentifier for both GUID columns and Int for CategoryID.
                        objCommand.Parameters.Add("@PosPrinterCategoryID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterCategoryID
                        objCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterID
                        objCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = intCategoryID
                        ' The affected-row count is discarded, so a normal return only means the
                        ' statement ran without error.
                        objCommand.ExecuteNonQuery()
                    End Using
                    ' Close runs only when the insert succeeded; on an exception, the Using
                    ' block's disposal closes the connection instead.
                    objConnection.Close()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' A thread abort is logged and then rethrown as is with Throw, which keeps its
                ' stack trace. Without this clause the general Catch below would wrap it, and the
                ' runtime would raise the abort again at the end of that handler anyway.
                poTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                poTrace.Exception(ex)
                ' Every other failure, including SqlException, is replaced by an
                ' ApplicationException whose message names the method and table and then appends
                ' the original text. The original stays reachable as InnerException.
                Throw New System.ApplicationException("clsDbPosPrinterCategories.Insert: Error inserting record to table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the same INSERT as Insert, but all three values, including the key, are read from the
    ''' row by the column names held in the FieldName constants. Failures are reported under the
    ''' same message text as Insert.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPosPrinterCategories)
        Using poTrace As New TraceObject
            Try
                Dim strCmd As String = "INSERT INTO [PosPrinterCategories] (" & _
                    "[PosPrinterCategoryID], [PosPrinterID], [CategoryID]" & _
                    ") VALUES (@PosPrinterCategoryID, @PosPrinterID, @CategoryID)"
                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlCommand(strCmd, objConnection)
                        objCommand.CommandTimeout = 60
                        ' Item is looked up by column name, so the row must carry columns with
                        ' exactly these names. Each value is passed as an Object, and a value that
                        ' cannot convert to the fixed SqlDbType makes the command fail.
                        objCommand.Parameters.Add("@PosPrinterCategoryID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNamePosPrinterCategoryID)
                        objCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNamePosPrinterID)
                        objCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = drRow.Item(FieldNameCategoryID)
                        objCommand.ExecuteNonQuery()
                    End Using
                    objConnection.Close()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                poTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                poTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPrinterCategories.Insert: Error inserting record to table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs on a connection owned by the caller. It is neither opened nor closed here, so it must
    ''' already be open, and several calls can share it. If that connection has a pending local
    ''' transaction, SqlClient refuses a command with no transaction set, so the stTransaction
    ''' overload must be used instead.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal guidPosPrinterCategoryID As Guid, ByVal guidPosPrinterID As Guid, ByVal intCategoryID As Integer)
        Using poTrace As New TraceObject
            Try
                Dim strCmd As String = "INSERT INTO [PosPrinterCategories] (" & _
                    "[PosPrinterCategoryID], [PosPrinterID], [CategoryID]" & _
                    ") VALUES (@PosPrinterCategoryID, @PosPrinterID, @CategoryID)"
                ' Only the command is disposed at the end of this Using; the connection stays open
                ' for the caller's next statement.
                Using objCommand As New SqlCommand(strCmd, scConnection)
                    objCommand.CommandTimeout = 60
                    objCommand.Parameters.Add("@PosPrinterCategoryID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterCategoryID
                    objCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterID
                    objCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = intCategoryID
                    objCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                poTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                ' The failure is still wrapped, but the connection is left open and remains the
                ' caller's to close or reuse.
                poTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPrinterCategories.Insert: Error inserting record to table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the caller-owned, already open connection of the previous overload with reading the
    ''' key and both values from the row by field name.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosPrinterCategories)
        Using poTrace As New TraceObject
            Try
                Dim strCmd As String = "INSERT INTO [PosPrinterCategories] (" & _
                    "[PosPrinterCategoryID], [PosPrinterID], [CategoryID]" & _
                    ") VALUES (@PosPrinterCategoryID, @PosPrinterID, @CategoryID)"
                Using objCommand As New SqlCommand(strCmd, scConnection)
                    objCommand.CommandTimeout = 60
                    objCommand.Parameters.Add("@PosPrinterCategoryID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNamePosPrinterCategoryID)
                    objCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNamePosPrinterID)
                    objCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = drRow.Item(FieldNameCategoryID)
                    objCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                poTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                poTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPrinterCategories.Insert: Error inserting record to table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Enlists the insert in stTransaction, which must have been begun on scConnection, because
    ''' SqlClient rejects a transaction from another connection. This method never calls Commit or
    ''' Rollback, so the row becomes permanent only when the caller commits.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosPrinterCategoryID As Guid, ByVal guidPosPrinterID As Guid, ByVal intCategoryID As Integer)
        Using poTrace As New TraceObject
            Try
                Dim strCmd As String = "INSERT INTO [PosPrinterCategories] (" & _
                    "[PosPrinterCategoryID], [PosPrinterID], [CategoryID]" & _
                    ") VALUES (@PosPrinterCategoryID, @PosPrinterID, @CategoryID)"
                ' Passing the transaction to the constructor sets it before execution. This is
                ' required whenever the connection has a pending local transaction.
                Using objCommand As New SqlCommand(strCmd, scConnection, stTransaction)
                    objCommand.CommandTimeout = 60
                    objCommand.Parameters.Add("@PosPrinterCategoryID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterCategoryID
                    objCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterID
                    objCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = intCategoryID
                    objCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                poTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                ' Logging and wrapping leave the transaction open; the caller must still decide
                ' whether to roll it back.
                poTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPrinterCategories.Insert: Error inserting record to table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Transactional variant that reads all three values from the row. The same rules apply: an
    ''' open connection, and a transaction begun on that connection.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosPrinterCategories)
        Using poTrace As New TraceObject
            Try
                Dim strCmd As String = "INSERT INTO [PosPrinterCategories] (" & _
                    "[PosPrinterCategoryID], [PosPrinterID], [CategoryID]" & _
                    ") VALUES (@PosPrinterCategoryID, @PosPrinterID, @CategoryID)"
                Using objCommand As New SqlCommand(strCmd, scConnection, stTransaction)
                    objCommand.CommandTimeout = 60
                    objCommand.Parameters.Add("@PosPrinterCategoryID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNamePosPrinterCategoryID)
                    objCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNamePosPrinterID)
                    objCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = drRow.Item(FieldNameCategoryID)
                    objCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                poTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                poTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPrinterCategories.Insert: Error inserting record to table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region "Update"
    ''' <summary>
    ''' Overwrites both non-key columns of the row whose PosPrinterCategoryID equals the given key.
    ''' If no row has that key, nothing changes and no error is raised, because the row count from
    ''' ExecuteNonQuery is ignored.
    ''' </summary>
    Friend Shared Sub Update(ByVal guidPosPrinterCategoryID As Guid, ByVal guidPosPrinterID As Guid, ByVal intCategoryID As Integer)
        Using poTrace As New TraceObject
            Try
                ' The key appears only in WHERE, never in SET, so it selects the row and cannot
                ' itself be changed through this statement.
                Dim strCmd As String = "UPDATE [PosPrinterCategories] SET " & _
                    "[PosPrinterID] = @PosPrinterID, [CategoryID] = @CategoryID" & _
                    " WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"
                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlCommand(strCmd, objConnection)
                        objCommand.CommandTimeout = 60
                        objCommand.Parameters.Add("@PosPrinterCategoryID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterCategoryID
                        objCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterID
                        objCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = intCategoryID
                        objCommand.ExecuteNonQuery()
                    End Using
                    ' As in Insert, Close runs only on success, and disposal closes the connection
                    ' on the failure path.
                    objConnection.Close()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                poTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                poTrace.Exception(ex)
                ' The wrapped message carries the Update prefix, which tells a failed update apart
                ' from a failed insert by message alone.
                Throw New System.ApplicationException("clsDbPosPrinterCategories.Update: Error updating record in table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based full update. The WHERE key and both new values come from the row by field name, so
    ''' the row must hold the key of an existing record for anything to change.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrPosPrinterCategories)
        Using poTrace As New TraceObject
            Try
                Dim strCmd As String = "UPDATE [PosPrinterCategories] SET " & _
                    "[PosPrinterID] = @PosPrinterID, [CategoryID] = @CategoryID" & _
                    " WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"
                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlCommand(strCmd, objConnection)
                        objCommand.CommandTimeout = 60
                        objCommand.Parameters.Add("@PosPrinterCategoryID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNamePosPrinterCategoryID)
                        objCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNamePosPrinterID)
                        objCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = drRow.Item(FieldNameCategoryID)
                        objCommand.ExecuteNonQuery()
                    End Using
                    objConnection.Close()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                poTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                poTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPrinterCategories.Update: Error updating record in table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Updates only the columns named by the supplied parameters and leaves the others as they are.
    ''' Each parameter name, minus its '@', is used as the column name, so every parameter must be
    ''' named exactly like its column, with an '@' prefix, and must already carry its value and
    ''' type.
    ''' </summary>
    Friend Shared Sub Update(ByVal guidPosPrinterCategoryID As Guid, ByVal ParamArray aspParams() As SqlParameter)
        Using poTrace As New TraceObject
            Try
                ' Example: parameters named @CategoryID and @PosPrinterID yield "[CategoryID] =
                ' @CategoryID" and "[PosPrinterID] = @PosPrinterID", which are joined with ", " in
                ' the order they were passed.
                Dim lstColumns As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    ' This throw happens inside the Try, so the caller receives it wrapped again
                    ' by the Catch below, with the Update prefix placed in front of this message.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' TrimStart removes every leading '@', so the bracketed column name has none,
                    ' while the right-hand side keeps the parameter name exactly as given.
                    lstColumns.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters, the SET list is empty and the text becomes "UPDATE
                ' [PosPrinterCategories] SET  WHERE ...". The server rejects this as a syntax
                ' error, which comes back wrapped like any other failure.
                Dim strCmd As String = "UPDATE [PosPrinterCategories] SET " & String.Join(", ", lstColumns.ToArray) & " WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"
                Using objConnection As New SqlConnection(g_strConnectionString)
                    objConnection.Open()
                    Using objCommand As New SqlCommand(strCmd, objConnection)
                        objCommand.CommandTimeout = 60
                        ' The key parameter is added separately and first, so the WHERE
                        ' placeholder is bound whatever aspParams contains.
                        objCommand.Parameters.Add("@PosPrinterCategoryID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterCategoryID
                        ' The caller's parameters are bound by the same names used to build the
                        ' SET list, so each one matches its placeholder.
                        objCommand.Parameters.AddRange(aspParams)
                        objCommand.ExecuteNonQuery()
                    End Using
                    objConnection.Close()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                poTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                poTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPrinterCategories.Update: Error updating record in table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Full update on the caller's connection, which must already be open and stays open
    ''' afterwards. If the connection has a pending transaction, the stTransaction overload must be
    ''' used instead.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidPosPrinterCategoryID As Guid, ByVal guidPosPrinterID As Guid, ByVal intCategoryID As Integer)
        Using poTrace As New TraceObject
            Try
                Dim strCmd As String = "UPDATE [PosPrinterCategories] SET " & _
                    "[PosPrinterID] = @PosPrinterID, [CategoryID] = @CategoryID" & _
                    " WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"
                Using objCommand As New SqlCommand(strCmd, scConnection)
                    objCommand.CommandTimeout = 60
                    objCommand.Parameters.Add("@PosPrinterCategoryID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterCategoryID
                    objCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterID
                    objCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = intCategoryID
                    ' As in every Update overload, a key that matches no row ends here without any
                    ' error.
                    objCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                poTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                poTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPrinterCategories.Update: Error updating record in table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based full update on the caller's open connection, with the key and both values read by
    ''' field name.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrPosPrinterCategories)
        Using poTrace As New TraceObject
            Try
                Dim strCmd As String = "UPDATE [PosPrinterCategories] SET " & _
                    "[PosPrinterID] = @PosPrinterID, [CategoryID] = @CategoryID" & _
                    " WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"
                Using objCommand As New SqlCommand(strCmd, scConnection)
                    objCommand.CommandTimeout = 60
                    objCommand.Parameters.Add("@PosPrinterCategoryID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNamePosPrinterCategoryID)
                    objCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNamePosPrinterID)
                    objCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = drRow.Item(FieldNameCategoryID)
                    objCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                poTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                poTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPrinterCategories.Update: Error updating record in table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Partial-column update on the caller's connection. The SET list is built from the parameter
    ''' names exactly as in the self-connecting overload, so the '@' rule and the empty-list failure
    ''' apply here too.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal guidPosPrinterCategoryID As Guid, ByVal ParamArray aspParams() As SqlParameter)
        Using poTrace As New TraceObject
            Try
                Dim lstColumns As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstColumns.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Example with a single parameter @CategoryID: "UPDATE [PosPrinterCategories] SET
                ' [CategoryID] = @CategoryID WHERE [PosPrinterCategoryID] =
                ' @PosPrinterCategoryID".
                Dim strCmd As String = "UPDATE [PosPrinterCategories] SET " & String.Join(", ", lstColumns.ToArray) & " WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"
                Using objCommand As New SqlCommand(strCmd, scConnection)
                    objCommand.CommandTimeout = 60
                    objCommand.Parameters.Add("@PosPrinterCategoryID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterCategoryID
                    objCommand.Parameters.AddRange(aspParams)
                    objCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                poTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                poTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPrinterCategories.Update: Error updating record in table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Full update inside stTransaction, which must have been begun on scConnection. The change
    ''' becomes permanent only when the caller commits, and a rollback by the caller undoes it.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosPrinterCategoryID As Guid, ByVal guidPosPrinterID As Guid, ByVal intCategoryID As Integer)
        Using poTrace As New TraceObject
            Try
                Dim strCmd As String = "UPDATE [PosPrinterCategories] SET " & _
                    "[PosPrinterID] = @PosPrinterID, [CategoryID] = @CategoryID" & _
                    " WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"
                ' The transaction is set on the command before it runs, which the connection
                ' requires while that transaction is pending.
                Using objCommand As New SqlCommand(strCmd, scConnection, stTransaction)
                    objCommand.CommandTimeout = 60
                    objCommand.Parameters.Add("@PosPrinterCategoryID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterCategoryID
                    objCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterID
                    objCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = intCategoryID
                    objCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                poTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                poTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPrinterCategories.Update: Error updating record in table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based full update inside the caller's transaction, with the key and both values read
    ''' from the row by field name.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosPrinterCategories)
        Using poTrace As New TraceObject
            Try
                Dim strCmd As String = "UPDATE [PosPrinterCategories] SET " & _
                    "[PosPrinterID] = @PosPrinterID, [CategoryID] = @CategoryID" & _
                    " WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"
                Using objCommand As New SqlCommand(strCmd, scConnection, stTransaction)
                    objCommand.CommandTimeout = 60
                    objCommand.Parameters.Add("@PosPrinterCategoryID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNamePosPrinterCategoryID)
                    objCommand.Parameters.Add("@PosPrinterID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNamePosPrinterID)
                    objCommand.Parameters.Add("@CategoryID", SqlDbType.Int).Value = drRow.Item(FieldNameCategoryID)
                    objCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                poTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                poTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPrinterCategories.Update: Error updating record in table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Partial-column update inside the caller's transaction. It builds SET from the parameter
    ''' names the same way, so the '@' check and the empty-list failure behave as in the other
    ''' ParamArray overloads.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosPrinterCategoryID As Guid, ByVal ParamArray aspParams() As SqlParameter)
        Using poTrace As New TraceObject
            Try
                Dim lstColumns As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstColumns.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                Dim strCmd As String = "UPDATE [PosPrinterCategories] SET " & String.Join(", ", lstColumns.ToArray) & " WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"
                Using objCommand As New SqlCommand(strCmd, scConnection, stTransaction)
                    objCommand.CommandTimeout = 60
                    objCommand.Parameters.Add("@PosPrinterCategoryID", SqlDbType.UniqueIdentifier).Value = guidPosPrinterCategoryID
                    ' The key parameter is already in the collection before the caller's
                    ' parameters are added, so WHERE always binds to guidPosPrinterCategoryID.
                    objCommand.Parameters.AddRange(aspParams)
                    objCommand.ExecuteNonQuery()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                poTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                poTrace.Exception(ex)
                ' This method never calls Commit or Rollback, so after this wrapped exception the
                ' transaction is still the caller's to resolve.
                Throw New System.ApplicationException("clsDbPosPrinterCategories.Update: Error updating record in table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

End Class
