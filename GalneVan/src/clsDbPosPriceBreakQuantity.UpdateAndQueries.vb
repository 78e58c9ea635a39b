' Reads and updates rows of the PosPriceBreakQuantity table with ADO.NET, each method building one
' SQL statement over the same five columns. The Update overloads run on a connection and
' transaction supplied by the caller, so several writes can share one transaction. Every read
' opens its own connection from g_strConnectionString and closes it before returning. The
' overloads that take a SqlParameter array turn each parameter name into a column name, so those
' names must match columns and begin with '@'. Every method passes a failure to the trace object
' first, then rethrows a ThreadAbortException unchanged and wraps any other exception in an
' ApplicationException whose message names the table.
Partial Public NotInheritable Class clsDbPosPriceBreakQuantity

    ''' <summary>
    ''' Updates a record in the database with the supplied values
    ''' </summary>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <param name="guidPriceBreakQuantityID"></param>
    ''' <param name="guidPriceBreakID"></param>
    ''' <param name="decBreakQuantity"></param>
    ''' <param name="decPriceEachIncGst"></param>
    ''' <param name="blnActive"></param>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidPriceBreakQuantityID As System.Guid, ByVal guidPriceBreakID As System.Guid, ByVal decBreakQuantity As Decimal, ByVal decPriceEachIncGst As Decimal, ByVal blnActive As Boolean)

        ' The trace object is disposed when the method ends, whether it returns or throws, and
        ' both catch blocks hand it the exception before rethrowing.
        Using oTrace = New TraceObject
            Try

                ' All four non-key columns are written on every call, so a caller changing one
                ' field must still pass the current values of the others; the row to change is
                ' chosen only by its key.
                Dim strSql As String = _
                    "UPDATE [PosPriceBreakQuantity] " & _
                    "SET " & _
                    "[PriceBreakID] = @PriceBreakID, " & _
                    "[BreakQuantity] = @BreakQuantity, " & _
                    "[PriceEachIncGst] = @PriceEachIncGst, " & _
                    "[Active] = @Active " & _
                    "WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"
                ' The command runs on the caller's connection inside the caller's transaction and
                ' never opens or closes that connection, so it must already be open; committing or
                ' rolling back is left to the caller.
                Using cmd As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    ' This 60-second limit is set on every command here; a statement that runs
                    ' longer raises a SqlException, which the generic catch wraps.
                    cmd.CommandTimeout = 60
                    ' Typed parameters send the values as data rather than as SQL text; the key
                    ' appears only in the WHERE clause.
                    cmd.Parameters.Add("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakQuantityID
                    cmd.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakID
                    cmd.Parameters.Add("@BreakQuantity", SqlDbType.Decimal).Value = decBreakQuantity
                    cmd.Parameters.Add("@PriceEachIncGst", SqlDbType.Decimal).Value = decPriceEachIncGst
                    cmd.Parameters.Add("@Active", SqlDbType.Bit).Value = blnActive
                    ' The affected-row count is discarded, so a key that matches no row completes
                    ' without error and changes nothing.
                    cmd.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Caught separately so a thread abort is rethrown unchanged rather than wrapped;
                ' the runtime would re-raise it at the end of the catch block in any case.
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                ' Any other failure, such as a SQL error, a timeout or a closed connection,
                ' becomes an ApplicationException whose message ends with the original message,
                ' and the original is kept as InnerException.
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Update: Error updating record in table ""PosPriceBreakQuantity"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Updates a record in the database with values from the supplied data row
    ''' </summary>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <param name="drRow">clsDrPosPriceBreakQuantity data row containing the values to update the database with</param>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal drRow As clsDrPosPriceBreakQuantity)

        Using oTrace = New TraceObject

            Try
                Dim strSql As String = _
                    "UPDATE [PosPriceBreakQuantity] " & _
                    "SET " & _
                    "[PriceBreakID] = @PriceBreakID, " & _
                    "[BreakQuantity] = @BreakQuantity, " & _
                    "[PriceEachIncGst] = @PriceEachIncGst, " & _
                    "[Active] = @Active " & _
                    "WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"
                ' Runs on the caller's connection and transaction, as the value overload does; the
                ' row's key column selects the database record to overwrite.
                Using cmd As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    ' The row's indexer returns Object, so whatever the row holds, including
                    ' DBNull for a null column, is sent as the parameter value; a value that does
                    ' not fit the declared SqlDbType only fails when the command executes.
                    cmd.Parameters.Add("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePriceBreakQuantityID)
                    cmd.Parameters.Add("@PriceBreakID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePriceBreakID)
                    cmd.Parameters.Add("@BreakQuantity", SqlDbType.Decimal).Value = drRow(FieldNameBreakQuantity)
                    cmd.Parameters.Add("@PriceEachIncGst", SqlDbType.Decimal).Value = drRow(FieldNamePriceEachIncGst)
                    cmd.Parameters.Add("@Active", SqlDbType.Bit).Value = drRow(FieldNameActive)
                    cmd.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Update: Error updating record in table ""PosPriceBreakQuantity"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Updates a record in the database with values from the supplied parameter array
    ''' </summary>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <param name="guidPriceBreakQuantityID"></param>
    ''' <param name="aspParams">SqlParameter array containing columns and values to update</param>
    ''' <remarks>Do not include @PriceBreakQuantityID in the SqlParameter array.</remarks>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidPriceBreakQuantityID As Guid, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using oTrace = New TraceObject

            Dim strSql As String
            ' Collects one "column = @parameter" fragment per supplied parameter, in the order the
            ' caller passed them.
            Dim lstrUpdateFields As New List(Of String)

            ' With an empty parameter array the SET list is empty and the text reads "SET  WHERE",
            ' which SQL Server rejects; that error reaches the caller wrapped by the generic
            ' catch.
            Try
                ' CREATE SET SECTION & APPEND PARAMS
                For Each pParam As SqlClient.SqlParameter In aspParams
                    ' This check throws inside the Try, so the generic catch wraps it a second
                    ' time: the caller sees "clsDbPosPriceBreakQuantity.Update: Error updating
                    ' record in table ..." followed by "Parameter name missing leading '@'.
                    ' Parameter: Active".
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    ' The column name is the parameter name with its leading '@' characters
                    ' removed, e.g. "@BreakQuantity" gives "[BreakQuantity] = @BreakQuantity"; a
                    ' name that is not a column of the table makes SQL Server reject the whole
                    ' statement.
                    lstrUpdateFields.Add("[" & pParam.ParameterName.TrimStart("@"c) & "] = " & pParam.ParameterName)
                Next
                ' CREATE SQL STATEMENT
                strSql = "UPDATE [PosPriceBreakQuantity] SET " & String.Join(", ", lstrUpdateFields.ToArray()) & " WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"
                ' CREATE COMMAND
                Using cmd As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    ' This method adds the key parameter itself, which is why the array must not
                    ' contain @PriceBreakQuantityID: a second parameter with that name would be
                    ' declared twice and the statement would fail.
                    cmd.Parameters.Add("@PriceBreakQuantityID", SqlDbType.UniqueIdentifier).Value = guidPriceBreakQuantityID
                    ' The caller's SqlParameter objects are attached as they are, so their types,
                    ' sizes and values are used unchanged; a parameter object can belong to only
                    ' one command's collection at a time.
                    cmd.Parameters.AddRange(aspParams)
                    cmd.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.Update: Error updating record in table ""PosPriceBreakQuantity"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Returns a clsDrPosPriceBreakQuantity data row for the first database row, or Nothing if the table is empty
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrPosPriceBreakQuantity

        Using oTrace = New TraceObject

            ' Stays Nothing unless a row is found; the Return below is reached only on success,
            ' because both catch blocks rethrow.
            Dim oResults As clsDrPosPriceBreakQuantity = Nothing

            Try

                ' There is no WHERE or ORDER BY, so every row is loaded into the table, and which
                ' one comes first is left to SQL Server.
                Dim strSql As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
                ' Reads open a fresh connection instead of taking one from the caller, so they run
                ' outside any transaction the caller holds.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        Using da As New SqlClient.SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtPosPriceBreakQuantity
                                ' The connection is already open, so Fill leaves it open; Fill
                                ' adds one row to the table for each record returned.
                                da.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    ' Rows(0) is typed as DataRow; if the row is not a
                                    ' clsDrPosPriceBreakQuantity the cast throws
                                    ' InvalidCastException, which the generic catch wraps.
                                    oResults = CType(dtTable.Rows(0), clsDrPosPriceBreakQuantity)
                                End If
                            End Using
                        End Using
                    End Using
                    ' Disposing at End Using would also close the connection, which matters when
                    ' an exception skips this line.
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataRow: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
            End Try

            Return oResults

        End Using

    End Function

    ''' <summary>
    ''' Returns a clsDrPosPriceBreakQuantity dataset for the first database row that matches the specified search values
    ''' </summary>
    ''' <param name="aspParams">SqlParameter array containing columns and values to filter database records by</param>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrPosPriceBreakQuantity

        Using oTrace = New TraceObject

            Dim lstrWhereFields As New List(Of String)
            Dim oResults As clsDrPosPriceBreakQuantity = Nothing

            Try

                Dim strSql As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

                ' CREATE WHERE SECTION & APPEND PARAMS
                For Each pParam As SqlClient.SqlParameter In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends, e.g. "@PriceBreakID" becomes
                    ' "[PriceBreakID] = @PriceBreakID"; several parameters are joined with AND, so
                    ' a row must match all of them to be returned.
                    lstrWhereFields.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                Next
                ' With no parameters the WHERE clause is left out and the method returns the same
                ' row as the parameterless GetDataRow.
                If lstrWhereFields.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(lstrWhereFields.ToArray(), " AND ")
                End If

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Values are compared with '=', so a parameter whose value is DBNull
                        ' matches no row under SQL Server's default ANSI_NULLS setting.
                        scCommand.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtPosPriceBreakQuantity
                                da.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    ' Only the first filtered row is returned even when several
                                    ' match, and with no ORDER BY which one comes first is not
                                    ' fixed.
                                    oResults = CType(dtTable.Rows(0), clsDrPosPriceBreakQuantity)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataRow: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
            End Try

            Return oResults

        End Using

    End Function

    ''' <summary>
    ''' Returns a clsDrPosPriceBreakQuantity dataset for the first database row that matches the specified search values
    ''' </summary>
    ''' <param name="aspParams">SqlParameter array containing columns and values to filter database records by</param>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrPosPriceBreakQuantity

        Using oTrace = New TraceObject

            Dim lstrWhereFields As New List(Of String)
            Dim oResults As clsDrPosPriceBreakQuantity = Nothing

            Try

                Dim strSql As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

                ' CREATE WHERE SECTION & APPEND PARAMS
                For Each pParam As SqlClient.SqlParameter In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    ' Only string values get LIKE, so the caller places wildcards in the value
                    ' itself, e.g. a value of "10%" matches any text beginning with 10, while a
                    ' string without wildcards behaves much like equality; every other value uses
                    ' '='.
                    If TypeOf pParam.Value Is String Then
                        lstrWhereFields.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
                    Else
                        lstrWhereFields.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                    End If
                Next
                If lstrWhereFields.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(lstrWhereFields.ToArray(), " AND ")
                End If

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Each parameter name appears once in the WHERE text, so each value in the
                        ' array is bound to exactly one condition.
                        scCommand.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtPosPriceBreakQuantity
                                da.Fill(dtTable)
                                If dtTable.Rows.Count > 0 Then
                                    oResults = CType(dtTable.Rows(0), clsDrPosPriceBreakQuantity)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataRow: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
            End Try

            Return oResults

        End Using

    End Function

    ''' <summary>
    ''' Returns a clsDrPosPriceBreakQuantity dataset for the specified database key
    ''' </summary>
    ''' <param name="guidPriceBreakQuantityID">The PriceBreakQuantityID of the PosPriceBreakQuantity record to be returned.</param>
    ''' <returns>clsDrPosPriceBreakQuantity dataset containing requested database record.</returns>
    Friend Shared Function GetDataRow(ByVal guidPriceBreakQuantityID As System.Guid) As clsDrPosPriceBreakQuantity

        Using oTrace = New TraceObject

            Dim oResults As clsDrPosPriceBreakQuantity = Nothing

            Try

                ' The key lookup uses a fixed WHERE clause, and no caller-supplied names are built
                ' into the text.
                Dim strSql As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the UniqueIdentifier type from the Guid argument, so
                        ' no SqlDbType is given here.
                        scCommand.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)
                        Using da As New SqlClient.SqlDataAdapter(scCommand)
                            Using dtTable As New clsDtPosPriceBreakQuantity
                                da.Fill(dtTable)
                                ' A key with no matching row leaves oResults as Nothing, so
                                ' callers must test for Nothing rather than expect an exception.
                                If dtTable.Rows.Count > 0 Then
                                    oResults = CType(dtTable.Rows(0), clsDrPosPriceBreakQuantity)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataRow: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
            End Try

            Return oResults

        End Using

    End Function

    ''' <summary>
    ''' Returns a clsDtPosPriceBreakQuantity dataset containing all database rows
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtPosPriceBreakQuantity

        Using oTrace = New TraceObject

            Try
                ' Loads the whole table in one round trip, with no filter and no order.
                Dim strSql As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        Using da As New SqlClient.SqlDataAdapter(scCommand)
                            ' Assigning to the function name sets the return value; the table is
                            ' returned without being disposed, so the caller owns it.
                            GetDataTable = New clsDtPosPriceBreakQuantity
                            da.Fill(GetDataTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Returns a clsDtPosPriceBreakQuantity dataset containing all database rows in the specified order
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPosPriceBreakQuantity

        Using oTrace = New TraceObject

            Try
                ' Nothing skips the pattern check and falls back to (SELECT NULL), while an empty
                ' string is still tested against g_strOrderByListPattern before taking the same
                ' fallback. A rejected value throws inside the Try and reaches the caller wrapped
                ' by the generic catch.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                ' strOrderBy is appended verbatim, so it must be a valid ORDER BY list such as
                ' "[BreakQuantity] DESC".
                Dim strSql As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' "(SELECT NULL)" gives ORDER BY a constant expression, which SQL Server accepts
                ' but which sorts nothing, so rows come back as they would with no ORDER BY.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        Using da As New SqlClient.SqlDataAdapter(scCommand)
                            ' The caller owns the returned table; it holds every row in the
                            ' requested order.
                            GetDataTableSort = New clsDtPosPriceBreakQuantity
                            da.Fill(GetDataTableSort)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Returns a clsDtPosPriceBreakQuantity dataset with pre-filled where conditions based on the supplied parameters
    ''' </summary>
    ''' <param name="aspParams">SqlParameter array containing columns and values to preset and filter database records by</param>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosPriceBreakQuantity

        Using oTrace = New TraceObject

            Try
                Dim lstrWhereFields As New List(Of String)
                Dim strSql As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
                ' CREATE WHERE SECTION & APPEND PARAMS
                For Each pParam As SqlClient.SqlParameter In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    ' This is the same AND-joined equality filter as the filtered GetDataRow,
                    ' except that every matching row is kept.
                    lstrWhereFields.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                Next
                ' With no parameters there is no WHERE clause, and all rows are returned, as with
                ' the parameterless overload.
                If lstrWhereFields.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(lstrWhereFields.ToArray(), " AND ")
                End If
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The command carries exactly the parameters named in the WHERE text, so
                        ' no value is left without a placeholder.
                        scCommand.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(scCommand)
                            ' Returned without being disposed; the caller owns the filled table.
                            GetDataTable = New clsDtPosPriceBreakQuantity
                            da.Fill(GetDataTable)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Returns a clsDtPosPriceBreakQuantity dataset with pre-filled where conditions based on the supplied parameters
    ''' </summary>
    ''' <param name="aspParams">SqlParameter array containing columns and values to preset and filter database records by</param>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosPriceBreakQuantity

        Using oTrace = New TraceObject

            Try
                Dim lstrWhereFields As New List(Of String)
                Dim strSql As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
                ' CREATE WHERE SECTION & APPEND PARAMS
                For Each pParam As SqlClient.SqlParameter In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    lstrWhereFields.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                Next
                ' The WHERE text is built before ORDER BY is appended, as SQL requires; "@Active"
                ' with "[BreakQuantity] DESC" yields "... WHERE [Active] = @Active ORDER BY
                ' [BreakQuantity] DESC", provided the pattern accepts that text.
                If lstrWhereFields.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(lstrWhereFields.ToArray(), " AND ")
                End If
                ' Validation runs after the WHERE text is built but before any connection opens,
                ' so a rejected ORDER BY never reaches the database.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The parameters bind only to the WHERE conditions; the ORDER BY text
                        ' carries no placeholders.
                        scCommand.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(scCommand)
                            GetDataTableSort = New clsDtPosPriceBreakQuantity
                            da.Fill(GetDataTableSort)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Returns a clsDtPosPriceBreakQuantity dataset with pre-filled where (LIKE) conditions based on the supplied parameters
    ''' </summary>
    ''' <param name="aspParams">SqlParameter array containing columns and values to preset and filter database records by</param>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosPriceBreakQuantity

        Using oTrace = New TraceObject

            Try
                Dim lstrWhereFields As New List(Of String)
                Dim strSql As String = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
                ' CREATE WHERE SECTION & APPEND PARAMS
                For Each pParam As SqlClient.SqlParameter In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    End If
                    ' The same LIKE-for-strings rule as GetDataRowLike, except that every matching
                    ' row is kept; a value of "%" alone matches any non-null text in that column.
                    If TypeOf pParam.Value Is String Then
                        lstrWhereFields.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
                    Else
                        lstrWhereFields.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
                    End If
                Next
                If lstrWhereFields.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(lstrWhereFields.ToArray(), " AND ")
                End If
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(scCommand)
                            ' Returned without being disposed, holding every row that satisfies
                            ' all the conditions, in no fixed order.
                            GetDataTableLike = New clsDtPosPriceBreakQuantity
                            da.Fill(GetDataTableLike)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
            End Try

        End Using

    End Function

End Class
