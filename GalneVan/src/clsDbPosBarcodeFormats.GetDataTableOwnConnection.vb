' Reads and writes rows of the PosBarcodeFormats table, whose columns are ID, PrefixMatch and
' DataFormat, through shared methods that each build one SQL statement and run it with a 60-second
' command timeout. The Update overloads run on a connection, and in some overloads a transaction,
' that the caller has already opened and still owns. Every load method instead opens and disposes
' its own connection from g_strConnectionString. The ParamArray overloads turn each SqlParameter
' name into a bracketed column name, so a parameter called "@PrefixMatch" both carries a value and
' picks the column. Failures are logged on a TraceObject and rethrown as ApplicationException,
' except thread aborts, which pass through with their own type.
Imports System.Data.SqlClient 

''' <summary>Database implementation of the Pos Barcode Formats class that provides functionality to load and save records to the PosBarcodeFormats table.</summary>

Partial Public NotInheritable Class clsDbPosBarcodeFormats

#Region "Constants"

#End Region

#Region "Save Methods"

    ''' <summary>Updates a setting in the PosBarcodeFormats table.</summary>
    ''' <param name="scConnection">Database connection object.</param>
    ''' <param name="drRow">Pos Barcode Formats settings object.</param>
    ''' <remarks>Update Pos Barcode Formats settings in the database.</remarks>
    Friend Shared Sub Update(scConnection As SqlConnection, drRow As clsDrPosBarcodeFormats)
        ' The trace object encloses the whole Try block, so it is still alive in both Catch
        ' handlers. The Using disposes it on every exit, whether the update succeeds or throws.
        Using otFunctionTrace As New TraceObject
            Try
                ' The statement always rewrites both PrefixMatch and DataFormat together. The
                ' row's ID only selects the target row and is never changed by this update.
                Const strSQL As String = "UPDATE [PosBarcodeFormats] SET [PrefixMatch] = @PrefixMatch, [DataFormat] = @DataFormat WHERE [ID] = @ID"
                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 60
                    ' Values are read straight from the typed row through its field-name
                    ' constants. A DBNull held in the row is therefore sent to the server as a SQL
                    ' NULL.
                    cmdCommand.Parameters.Add("@ID", SqlDbType.Int).Value = drRow.Item(FieldNameID)
                    cmdCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar).Value = drRow.Item(FieldNamePrefixMatch)
                    cmdCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar).Value = drRow.Item(FieldNameDataFormat)
                    ' The affected-row count is discarded, so an ID that matches no row finishes
                    ' without error and without any change. The connection must already be open,
                    ' because this method neither opens nor closes it.
                    cmdCommand.ExecuteNonQuery()
                End Using   ' CmdCommand
            Catch ex As Threading.ThreadAbortException
                ' The abort is traced and then rethrown with a bare Throw. This keeps its type and
                ' stack trace instead of wrapping it like the general errors below.
                otFunctionTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otFunctionTrace.Exception(ex)
                ' Wrapping puts the method name and table name in front of the original message.
                ' The original exception is kept as InnerException, so SqlException details such
                ' as error numbers can still be reached.
                Throw New ApplicationException("clsDbPosBarcodeFormats.Update: " & _
                                               "Error updating record in table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using ' otFunctionTrace
    End Sub

    ''' <summary>Updates a setting in the PosBarcodeFormats table.</summary>
    ''' <param name="scConnection">Database connection object.</param>
    ''' <param name="intID">Identifier.</param>
    ''' <remarks>Update Pos Barcode Formats settings in the database.</remarks>
    Friend Shared Sub Update(scConnection As SqlConnection, intID As Integer, ParamArray aspParams() As SqlParameter)
        ' Builds the SET list at run time from whichever parameters are passed. A caller can
        ' therefore update any subset of columns, for example only PrefixMatch, in a single
        ' statement.
        Using otFunctionTrace As New TraceObject
            Dim strSQL As String
            Dim lstParams As New List(Of String)
            Try
                For Each spParam As SqlParameter In aspParams
                    ' The leading '@' is required because one name serves twice: as the SQL
                    ' placeholder, and, with the '@' removed, as the column name. This exception
                    ' is raised inside the Try, so the caller receives it wrapped by the general
                    ' handler below.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Example: a parameter named "@DataFormat" yields the fragment
                        ' "[DataFormat] = @DataFormat", and fragments are later joined with
                        ' commas.
                        lstParams.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' With "@PrefixMatch" and "@DataFormat" this gives "UPDATE [PosBarcodeFormats] SET
                ' [PrefixMatch] = @PrefixMatch, [DataFormat] = @DataFormat WHERE [ID] = @ID". With
                ' no parameters the SET list is empty, so the server rejects the statement and the
                ' error comes back wrapped in ApplicationException.
                strSQL = "UPDATE [PosBarcodeFormats] SET " & String.Join(", ", lstParams.ToArray) & " WHERE [ID] = @ID"
                Using cmdCommand As New SqlCommand(strSQL, scConnection)
                    cmdCommand.CommandTimeout = 60
                    ' @ID is added by the method itself from intID. It is kept apart from the
                    ' caller's parameters, which only feed the SET list.
                    cmdCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                    ' The caller's SqlParameter objects are attached as they are, so their own
                    ' SqlDbType, size and value are what reach the server.
                    cmdCommand.Parameters.AddRange(aspParams)
                    cmdCommand.ExecuteNonQuery()
                End Using   ' CmdCommand
            Catch ex As Threading.ThreadAbortException
                otFunctionTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otFunctionTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.Update: " & _
                                               "Error updating record in table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using ' otFunctionTrace
    End Sub

    ''' <summary>Updates a setting in the PosBarcodeFormats table.</summary>
    ''' <param name="scConnection">Database connection object.</param>
    ''' <param name="stTransaction">Database transaction object.</param>
    ''' <param name="intID">Identifier.</param>
    ''' <param name="strPrefixMatch">Barcode Prefix.</param>
    ''' <param name="strDataFormat">Format of Barcode Data.</param>
    ''' <remarks>Update Pos Barcode Formats settings in the database.</remarks>
    Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, intID As Integer, strPrefixMatch As String,
        strDataFormat As String)
        ' Runs the same fixed statement as the row-based overload. Here the values come from
        ' explicit arguments, and the command runs inside the caller's transaction.
        Using otFunctionTrace As New TraceObject
            Try
                Const strSQL As String = "UPDATE [PosBarcodeFormats] SET [PrefixMatch] = @PrefixMatch, [DataFormat] = @DataFormat WHERE [ID] = @ID"
                ' The transaction is handed to the command because SqlClient will not run a
                ' command on a connection with a pending local transaction unless the command is
                ' enlisted in it. Committing or rolling back stays with the caller.
                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                    ' A Nothing string leaves the parameter without a value. SqlClient then
                    ' reports the parameter as not supplied rather than writing NULL.
                    cmdCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar).Value = strPrefixMatch
                    cmdCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar).Value = strDataFormat
                    ' As in the other overloads, an ID with no matching row updates nothing and
                    ' raises no error. The caller still decides whether to commit the transaction.
                    cmdCommand.ExecuteNonQuery()
                End Using   ' CmdCommand
            Catch ex As Threading.ThreadAbortException
                otFunctionTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otFunctionTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.Update: " & _
                                               "Error updating record in table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using ' otFunctionTrace
    End Sub

    ''' <summary>Updates a setting in the PosBarcodeFormats table.</summary>
    ''' <param name="scConnection">Database connection object.</param>
    ''' <param name="stTransaction">Database transaction object.</param>
    ''' <param name="drRow">Pos Barcode Formats settings object.</param>
    ''' <remarks>Update Pos Barcode Formats settings in the database.</remarks>
    Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDrPosBarcodeFormats)
        ' Combines the row-based values of the first overload with the transaction enlistment of
        ' the explicit-value overload. The statement text is identical in both.
        Using otFunctionTrace As New TraceObject
            Try
                Const strSQL As String = "UPDATE [PosBarcodeFormats] SET [PrefixMatch] = @PrefixMatch, [DataFormat] = @DataFormat WHERE [ID] = @ID"
                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    ' The ID, PrefixMatch and DataFormat values all come from the same typed row.
                    ' The WHERE clause therefore targets the row's own ID.
                    cmdCommand.Parameters.Add("@ID", SqlDbType.Int).Value = drRow.Item(FieldNameID)
                    cmdCommand.Parameters.Add("@PrefixMatch", SqlDbType.VarChar).Value = drRow.Item(FieldNamePrefixMatch)
                    cmdCommand.Parameters.Add("@DataFormat", SqlDbType.VarChar).Value = drRow.Item(FieldNameDataFormat)
                    cmdCommand.ExecuteNonQuery()
                End Using   ' CmdCommand
            Catch ex As Threading.ThreadAbortException
                otFunctionTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otFunctionTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.Update: " & _
                                               "Error updating record in table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using ' otFunctionTrace
    End Sub

    ''' <summary>Updates a setting in the PosBarcodeFormats table.</summary>
    ''' <param name="scConnection">Database connection object.</param>
    ''' <param name="stTransaction">Database transaction object.</param>
    ''' <param name="intID">Identifier.</param>
    ''' <remarks>Update Pos Barcode Formats settings in the database.</remarks>
    Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, intID As Integer, ParamArray aspParams() As SqlParameter)
        ' Transaction-enlisted form of the dynamic update. The SET list comes from the parameter
        ' names, and @ID is added from intID.
        Using otFunctionTrace As New TraceObject
            Dim strSQL As String
            Dim lstParams As New List(Of String)
            Try
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Each "@Name" parameter becomes "[Name] = @Name". The same '@' rule and
                        ' wrapped error apply as in the non-transaction overload.
                        lstParams.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' The empty-list rule holds here too: without parameters the SET clause is empty
                ' and the statement fails on the server.
                strSQL = "UPDATE [PosBarcodeFormats] SET " & String.Join(", ", lstParams.ToArray) & " WHERE [ID] = @ID"
                ' The command is enlisted in the caller's transaction. Its change becomes
                ' permanent only when that transaction commits.
                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.Add("@ID", SqlDbType.Int).Value = intID
                    cmdCommand.Parameters.AddRange(aspParams)
                    cmdCommand.ExecuteNonQuery()
                End Using   ' CmdCommand
            Catch ex As Threading.ThreadAbortException
                otFunctionTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otFunctionTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.Update: " & _
                                               "Error updating record in table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using ' otFunctionTrace
    End Sub

#End Region

#Region "Load Methods"

    ''' <summary>Gets Pos Barcode Formats settings from the database.</summary>
    ''' <returns>New DataRow with information about the request object.</returns>
    ''' <remarks>Retrieve Pos Barcode Formats settings from the database.</remarks>
    Friend Shared Function GetDataRow() As clsDrPosBarcodeFormats
        ' Returns the first row of an unfiltered query, or Nothing when the table is empty. With
        ' no ORDER BY the server may return rows in any order, so which row comes first is not
        ' fixed once the table holds more than one.
        Using otFunctionTrace As New TraceObject
            Dim objInfo As clsDrPosBarcodeFormats = Nothing ' new data row object to be returned
            Try
                Const strSQL As String = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"
                ' The load methods open a connection of their own and so are never part of a
                ' caller's transaction.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(cmdCommand)
                            Using dtTable As New clsDtPosBarcodeFormats
                                ' Fill reads every returned row into the typed table, even though
                                ' only the first is kept.
                                sdaAdapter.Fill(dtTable)
                                ' When no rows come back objInfo stays Nothing, and that is what
                                ' the caller receives.
                                If dtTable.Rows.Count > 0 Then
                                    objInfo = dtTable.Rows(0)
                                End If
                            End Using   ' dtTable
                        End Using   ' SdaAdapter
                    End Using   ' CmdCommand
                    scConnection.Close()
                End Using   ' scConnection

            Catch ex As Threading.ThreadAbortException
                otFunctionTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otFunctionTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataRow: " & _
                                               "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
            ' Returned after the Try, so the found and not-found cases share one exit point. Any
            ' failure has already been rethrown before this line.
            Return objInfo
        End Using ' otFunctionTrace
    End Function

    ''' <summary>Gets Pos Barcode Formats settings from the database.</summary>
    ''' <returns>New DataRow with information about the request object.</returns>
    ''' <remarks>Retrieve Pos Barcode Formats settings from the database.</remarks>
    Friend Shared Function GetDataRow(ParamArray aspParams() As SqlParameter) As clsDrPosBarcodeFormats
        ' Filters by equality on every parameter, joining the conditions with AND. With no
        ' parameters it behaves like the parameterless GetDataRow and returns the first row of the
        ' whole table.
        Using otFunctionTrace As New TraceObject
            Dim objInfo As clsDrPosBarcodeFormats = Nothing ' new data row object to be returned
            Try
                Dim strSQL As String
                Dim lstParams As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Trim removes '@' from both ends of the name, so "@PrefixMatch" becomes
                        ' the column "[PrefixMatch]".
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstParams.Count > 0 Then
                    ' Example: "@PrefixMatch" = "99" and "@ID" = 4 give "... FROM
                    ' [PosBarcodeFormats] WHERE [PrefixMatch] = @PrefixMatch AND [ID] = @ID".
                    strSQL = strSQL & " WHERE " & String.Join(" AND ", lstParams.ToArray)
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        ' These are the same SqlParameter objects named in the WHERE text, so each
                        ' placeholder in the statement has a matching value.
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(cmdCommand)
                            Using dtTable As New clsDtPosBarcodeFormats
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    ' Several rows can satisfy a filter. Only the first one
                                    ' returned is kept, and nothing signals to the caller that
                                    ' others existed.
                                    objInfo = dtTable.Rows(0)
                                End If
                            End Using   ' dtTable
                        End Using   ' SdaAdapter
                    End Using   ' CmdCommand
                    scConnection.Close()
                End Using   ' scConnection
            Catch ex As Threading.ThreadAbortException
                otFunctionTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otFunctionTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataRow: " & _
                                               "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
            Return objInfo
        End Using ' otFunctionTrace
    End Function

    ''' <summary>Gets Pos Barcode Formats settings from the database.</summary>
    ''' <returns>New DataRow with information about the request object.</returns>
    ''' <remarks>Retrieve Pos Barcode Formats settings from the database.</remarks>
    Friend Shared Function GetDataRowLike(ParamArray aspParams() As SqlParameter) As clsDrPosBarcodeFormats
        ' Works like the filtered GetDataRow, except that String parameter values are matched with
        ' LIKE. The caller puts any wildcards, such as '%' or '_', into the value itself.
        Using otFunctionTrace As New TraceObject
            Dim objInfo As clsDrPosBarcodeFormats = Nothing ' new data row object to be returned
            Try
                Dim strSQL As String
                Dim lstParams As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' The operator is chosen from the runtime type of Value, not from the
                        ' parameter's SqlDbType. A String value gets LIKE, and any other value,
                        ' including DBNull, gets '='.
                        If TypeOf spParam.Value Is String Then
                            lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            ' Example: "@PrefixMatch" = "97%" and "@ID" = 2 produce "WHERE
                            ' [PrefixMatch] LIKE @PrefixMatch AND [ID] = @ID". This matches row 2
                            ' only if its prefix starts with "97".
                            lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                ' With no parameters no WHERE clause is added, and the first row of the whole
                ' table is returned.
                If lstParams.Count > 0 Then
                    strSQL = strSQL & " WHERE " & String.Join(" AND ", lstParams.ToArray)
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(cmdCommand)
                            Using dtTable As New clsDtPosBarcodeFormats
                                sdaAdapter.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    objInfo = dtTable.Rows(0)
                                End If
                            End Using   ' dtTable
                        End Using   ' SdaAdapter
                    End Using   ' CmdCommand
                    scConnection.Close()
                End Using   ' scConnection
            Catch ex As Threading.ThreadAbortException
                otFunctionTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otFunctionTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataRow: " & _
                                               "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
            Return objInfo
        End Using ' otFunctionTrace
    End Function

    ''' <summary>Gets Pos Barcode Formats settings from the database.</summary>
    ''' <param name="intID">Identifier.</param>
    ''' <returns>New DataRow with information about the request object.</returns>
    ''' <remarks>Retrieve Pos Barcode Formats settings from the database.</remarks>
    Friend Shared Function GetDataRow(intID As Integer) As clsDrPosBarcodeFormats
        ' Looks up a row by its ID and returns Nothing when no row has that ID.
        Using otFunctionTrace As New TraceObject
            Dim objInfo As clsDrPosBarcodeFormats = Nothing ' new data row object to be returned
            Try
                ' The ID is always passed as a parameter, never concatenated into the text.
                Const strSQL As String = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Integer argument. This gives
                        ' an int parameter, matching the SqlDbType.Int used by the Update methods.
                        cmdCommand.Parameters.AddWithValue("@ID", intID)
                        Using sdaAdapter As New SqlDataAdapter(cmdCommand)
                            Using dtTable As New clsDtPosBarcodeFormats
                                sdaAdapter.Fill(dtTable)
                                ' A zero-row result leaves objInfo as Nothing. Otherwise the first
                                ' returned row is kept.
                                If dtTable.Rows.Count > 0 Then
                                    objInfo = dtTable.Rows(0)
                                End If
                            End Using   ' dtTable
                        End Using   ' SdaAdapter
                    End Using   ' CmdCommand
                    scConnection.Close()
                End Using   ' scConnection

            Catch ex As Threading.ThreadAbortException
                otFunctionTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otFunctionTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataRow: " & _
                                               "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
            Return objInfo
        End Using ' otFunctionTrace
    End Function

    ''' <summary>Gets Pos Barcode Formats settings from the database.</summary>
    ''' <returns>New DataTable with information about the request object.</returns>
    ''' <remarks>Retrieve Pos Barcode Formats settings from the database.</remarks>
    Friend Shared Function GetDataTable() As clsDtPosBarcodeFormats
        ' Returns every row of the table in a new typed table. An empty table gives a table with
        ' no rows rather than Nothing.
        Using otFunctionTrace As New TraceObject
            Dim tblResult As clsDtPosBarcodeFormats ' new data table object to be returned
            Try
                ' No ORDER BY is given, so the row order in the result is whatever the server
                ' returns.
                Const strSQL As String = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(cmdCommand)
                            ' The table is created inside the adapter block and returned without
                            ' being disposed, so the caller owns it.
                            tblResult = New clsDtPosBarcodeFormats
                            sdaAdapter.Fill(tblResult)
                        End Using   ' SdaAdapter
                    End Using   ' CmdCommand
                    scConnection.Close()
                End Using   ' scConnection

            Catch ex As Threading.ThreadAbortException
                otFunctionTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otFunctionTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataTable: " & _
                                               "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
            ' Both handlers rethrow, so this line is reached only after Fill succeeds, and the
            ' returned table is never Nothing.
            Return tblResult
        End Using ' otFunctionTrace
    End Function

    ''' <summary>Gets Pos Barcode Formats settings from the database.</summary>
    ''' <param name="strOrderBy">Order By statement to sort the results, without the preceding "Order By".</param>
    ''' <returns>New DataTable with information about the request object.</returns>
    ''' <remarks>Retrieve Pos Barcode Formats settings from the database.</remarks>
    Friend Shared Function GetDataTableSort(strOrderBy As String) As clsDtPosBarcodeFormats
        ' Returns all rows sorted by the caller's ordering text. An empty or Nothing strOrderBy
        ' falls back to ORDER BY (SELECT NULL).
        Using otFunctionTrace As New TraceObject
            Dim tblResult As clsDtPosBarcodeFormats ' new data table object to be returned
            Try
                ' The constant ends in "ORDER BY ", so some expression must always follow it.
                ' "(SELECT NULL)" fills that slot while imposing no particular order on the rows.
                Const strSQL As String = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] ORDER BY "
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    ' strOrderBy is appended to the statement exactly as given, so it must be a
                    ' column ordering such as "[PrefixMatch] DESC".
                    Using cmdCommand As New SqlCommand(strSQL & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy), scConnection)
                        cmdCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(cmdCommand)
                            tblResult = New clsDtPosBarcodeFormats
                            ' The table is filled only after the full statement text, including
                            ' the ordering, has been built.
                            sdaAdapter.Fill(tblResult)
                        End Using   ' SdaAdapter
                    End Using   ' CmdCommand
                    scConnection.Close()
                End Using   ' scConnection

            Catch ex As Threading.ThreadAbortException
                otFunctionTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otFunctionTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataTable: " & _
                                               "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
            ' This line is reached only after a successful Fill, because both handlers rethrow.
            Return tblResult
        End Using ' otFunctionTrace
    End Function

    ''' <summary>Gets Pos Barcode Formats settings from the database.</summary>
    ''' <returns>New DataTable with information about the request object.</returns>
    ''' <remarks>Retrieve Pos Barcode Formats settings from the database.</remarks>
    Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtPosBarcodeFormats
        ' Returns every row whose columns equal the given parameter values, with the conditions
        ' joined by AND. With no parameters the whole table comes back.
        Using otFunctionTrace As New TraceObject
            Dim tblResult As clsDtPosBarcodeFormats ' new data table object to be returned
            Try
                Dim strSQL As String
                Dim lstParams As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Each "@Name" becomes "[Name] = @Name". Trim strips '@' from both ends of
                        ' the name.
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstParams.Count > 0 Then
                    ' Example: "@DataFormat" = "A" alone gives "... FROM [PosBarcodeFormats] WHERE
                    ' [DataFormat] = @DataFormat".
                    strSQL = strSQL & " WHERE " & String.Join(" AND ", lstParams.ToArray)
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        ' The parameter objects are attached after the text is built, and their
                        ' names must match the placeholders written above.
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(cmdCommand)
                            tblResult = New clsDtPosBarcodeFormats
                            sdaAdapter.Fill(tblResult)
                        End Using   ' SdaAdapter
                    End Using   ' CmdCommand
                    scConnection.Close()
                End Using   ' scConnection

            Catch ex As Threading.ThreadAbortException
                otFunctionTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otFunctionTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataTable: " & _
                                               "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
            Return tblResult
        End Using ' otFunctionTrace
    End Function

    ''' <summary>Gets Pos Barcode Formats settings from the database.</summary>
    ''' <param name="strOrderBy">Order By statement to sort the results, without the preceding "Order By".</param>
    ''' <returns>New DataTable with information about the request object.</returns>
    ''' <remarks>Retrieve Pos Barcode Formats settings from the database.</remarks>
    Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtPosBarcodeFormats
        ' Combines the equality filter with a sort. The WHERE clause is built first and ORDER BY
        ' is appended after it, the order SQL requires.
        Using otFunctionTrace As New TraceObject
            Dim tblResult As clsDtPosBarcodeFormats ' new data table object to be returned
            Try
                Dim strSQL As String
                Dim lstParams As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Without parameters the WHERE clause is skipped, and the statement goes straight
                ' from the FROM clause to ORDER BY.
                If lstParams.Count > 0 Then
                    strSQL = strSQL & " WHERE " & String.Join(" AND ", lstParams.ToArray)
                End If

                ' Example: strOrderBy "[PrefixMatch] DESC" with "@DataFormat" = "X" gives "...
                ' WHERE [DataFormat] = @DataFormat ORDER BY [PrefixMatch] DESC". The ordering is
                ' inserted as text, not as a parameter.
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        ' Only the filter values travel as parameters. The sort text is already
                        ' part of the statement at this point.
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(cmdCommand)
                            tblResult = New clsDtPosBarcodeFormats
                            sdaAdapter.Fill(tblResult)
                        End Using   ' SdaAdapter
                    End Using   ' CmdCommand
                    scConnection.Close()
                End Using   ' scConnection

            Catch ex As Threading.ThreadAbortException
                otFunctionTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otFunctionTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataTable: " & _
                                               "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
            Return tblResult
        End Using ' otFunctionTrace
    End Function

    ''' <summary>Gets Pos Barcode Formats settings from the database.</summary>
    ''' <returns>New DataTable with information about the request object.</returns>
    ''' <remarks>Retrieve Pos Barcode Formats settings from the database.</remarks>
    Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtPosBarcodeFormats
        ' Table form of GetDataRowLike: String values use LIKE and all other values use '='. Every
        ' matching row is returned, not only the first.
        Using otFunctionTrace As New TraceObject
            Dim tblResult As clsDtPosBarcodeFormats ' new data table object to be returned
            Try
                Dim strSQL As String
                Dim lstParams As New List(Of String)
                Dim spParam As SqlParameter

                strSQL = "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' A String value with no wildcards still goes through LIKE. Any '%', '_'
                        ' or '[' inside the value is treated as a pattern character rather than a
                        ' literal.
                        If TypeOf spParam.Value Is String Then
                            lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            ' Non-string values, such as an Integer ID, keep exact equality even
                            ' in this LIKE search.
                            lstParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                ' Example: "@PrefixMatch" = "%5" returns every row whose PrefixMatch ends in "5".
                ' With no parameters the whole table is returned.
                If lstParams.Count > 0 Then
                    strSQL = strSQL & " WHERE " & String.Join(" AND ", lstParams.ToArray)
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        ' Each LIKE or '=' placeholder written above receives its value from these
                        ' same parameter objects.
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(cmdCommand)
                            tblResult = New clsDtPosBarcodeFormats
                            sdaAdapter.Fill(tblResult)
                        End Using   ' SdaAdapter
                    End Using   ' CmdCommand
                    scConnection.Close()
                End Using   ' scConnection

            Catch ex As Threading.ThreadAbortException
                otFunctionTrace.Exception(ex)
                Throw
            Catch ex As Exception
                otFunctionTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosBarcodeFormats.GetDataTable: " & _
                                               "Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
            ' Both handlers rethrow, so the table returned here is always the filled one, never
            ' Nothing.
            Return tblResult
        End Using ' otFunctionTrace
    End Function

#End Region

End Class
