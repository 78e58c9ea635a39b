' Reads and updates rows of the TransactionState table through SqlClient and returns them as the
' typed row and table classes clsDrTransactionState and clsDtTransactionState. The Update
' overloads run on a connection the caller supplies, and some of them also join the caller's
' transaction. Every read opens and closes its own connection from g_strConnectionString.
' Parameter-array overloads turn each SqlParameter name, minus its '@', into a column name,
' building SET lists for updates and AND-joined WHERE clauses for reads. Every method runs inside
' a modPerformance.TraceObject scope and reports failures to it, then rewraps them as
' ApplicationException, except thread aborts, which are rethrown unchanged.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbTransactionState

    ''' <summary>
    ''' Writes the description and active flag of the row whose ID matches, on a connection the
    ''' caller owns and must already have opened; this method neither opens nor closes it. The
    ''' affected-row count from ExecuteNonQuery is discarded, so an ID that matches no row completes
    ''' without error.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal lngfldTransactionStateID As Long,
        ByVal strfldTransactionStateDescription As String, ByVal blnfldTransactionStateActive As Boolean)

        ' The trace object is disposed when the Using ends, on success or failure, so its scope
        ' covers the whole command including exception reporting.
        Using cls As New modPerformance.TraceObject
            Try
                ' The column list is fixed, so this overload always overwrites both description
                ' and active flag; the parameter-array overload changes only the columns it is
                ' given.
                Dim strSQL As String = "UPDATE [TransactionState] SET " _
                    & "[fldTransactionStateDescription] = @fldTransactionStateDescription, " _
                        & "[fldTransactionStateActive] = @fldTransactionStateActive " _
                    & "WHERE [fldTransactionStateID] = @fldTransactionStateID"

                ' The command is disposed at End Using, but the connection is not, because the
                ' caller passed it in and keeps ownership of it.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Allows up to 60 seconds before SqlClient abandons the statement with a
                    ' timeout error, which then surfaces through the general catch below.
                    scCommand.CommandTimeout = 60
                    ' Explicit SqlDbType values stop SqlClient from inferring types; the Long maps
                    ' onto BigInt, and the Boolean goes out as Bit with True sent as 1 and False
                    ' as 0.
                    scCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
                    scCommand.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = strfldTransactionStateDescription
                    scCommand.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = blnfldTransactionStateActive
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' Thread aborts are caught ahead of the general handler so they are only logged
                ' and rethrown with Throw, keeping the original exception and stack instead of
                ' being wrapped.
                cls.Exception(ex)
                Throw
            Catch ex As Exception
                ' Any other failure, such as a closed connection or a constraint violation, is
                ' logged and rewrapped; the message names the method and table, and the original
                ' stays available as InnerException.
                cls.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Update: Error updating record in table ""TransactionState"": " _
                    & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Same statement as the value overload, but all three values are read from the typed row
    ''' through the FieldName constants, so whatever ID the row holds decides which record is
    ''' written.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrTransactionState)

        Using cls As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "UPDATE [TransactionState] SET " _
                    & "[fldTransactionStateDescription] = @fldTransactionStateDescription, " _
                        & "[fldTransactionStateActive] = @fldTransactionStateActive " _
                    & "WHERE [fldTransactionStateID] = @fldTransactionStateID"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Row values come out as Object and are assigned without conversion; SqlClient
                    ' converts them to BigInt, VarChar and Bit when the command runs, so a value
                    ' that cannot convert fails at execution.
                    scCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionStateID)
                    scCommand.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionStateDescription)
                    scCommand.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionStateActive)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                cls.Exception(ex)
                Throw
            Catch ex As Exception
                cls.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Update: Error updating record in table ""TransactionState"": " _
                    & ex.Message, ex)
            End Try
        End Using

    End Sub

    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal lngfldTransactionStateID As Long,
        ByVal ParamArray aspParams As SqlParameter())

        Using cls As New modPerformance.TraceObject
            Dim strSQLUpdate As String
            ' Collects one "[column] = @param" assignment per parameter, in the order the
            ' parameters were passed.
            Dim lstParamNames As New List(Of String)

            Try
                For Each spParam As SqlParameter In aspParams
                    ' Names must start with '@' because the same name serves as the placeholder
                    ' and, once stripped, as the column. The ApplicationException raised here is
                    ' caught by the general handler below and rewrapped with the method prefix.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                            & spParam.ParameterName)
                    End If
                    ' TrimStart removes every leading '@', so "@fldTransactionStateActive" becomes
                    ' the column [fldTransactionStateActive].
                    lstParamNames.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With an empty parameter array the SET list is empty and the server rejects the
                ' statement, which reaches the caller as the wrapped ApplicationException.
                strSQLUpdate = "UPDATE [TransactionState] SET " _
                    & String.Join(", ", lstParamNames.ToArray) _
                    & " WHERE [fldTransactionStateID] = @fldTransactionStateID"

                Using scCommand As New SqlCommand(strSQLUpdate, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The ID is always bound as its own BigInt parameter ahead of the caller's
                    ' ones, so the WHERE condition does not depend on what the array contains.
                    scCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
                    ' Caller-supplied types, sizes and values are used as given; only the ID
                    ' parameter's type is fixed here.
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                cls.Exception(ex)
                Throw
            Catch ex As Exception
                cls.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Update: Error updating record in table ""TransactionState"": " _
                    & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Transaction-bound twin of the value overload: the command joins stTransaction, so the write
    ''' commits or rolls back with the caller's other work. SqlClient requires that transaction to
    ''' belong to scConnection. This method neither commits nor rolls back.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction,
        ByVal lngfldTransactionStateID As Long, ByVal strfldTransactionStateDescription As String,
            ByVal blnfldTransactionStateActive As Boolean)

        Using cls As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "UPDATE [TransactionState] SET " _
                    & "[fldTransactionStateDescription] = @fldTransactionStateDescription, " _
                        & "[fldTransactionStateActive] = @fldTransactionStateActive " _
                    & "WHERE [fldTransactionStateID] = @fldTransactionStateID"

                ' Passing the transaction to the constructor is what enlists the command; on a
                ' connection with an open local transaction, SqlClient refuses to execute a
                ' command created without it.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
                    scCommand.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = strfldTransactionStateDescription
                    scCommand.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = blnfldTransactionStateActive
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                cls.Exception(ex)
                Throw
            Catch ex As Exception
                cls.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Update: Error updating record in table ""TransactionState"": " _
                    & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Row-based form of the transactional update; the ID and both columns are read from drRow
    ''' exactly as in the non-transactional row overload.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction,
        ByVal drRow As clsDrTransactionState)

        Using cls As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "UPDATE [TransactionState] SET " _
                    & "[fldTransactionStateDescription] = @fldTransactionStateDescription, " _
                        & "[fldTransactionStateActive] = @fldTransactionStateActive " _
                    & "WHERE [fldTransactionStateID] = @fldTransactionStateID"

                ' The row's values and the caller's transaction go into one command, so the row's
                ' ID selects the target record within that transaction.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = drRow(FieldNamefldTransactionStateID)
                    scCommand.Parameters.Add("@fldTransactionStateDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldTransactionStateDescription)
                    scCommand.Parameters.Add("@fldTransactionStateActive", SqlDbType.Bit).Value = drRow(FieldNamefldTransactionStateActive)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                cls.Exception(ex)
                Throw
            Catch ex As Exception
                cls.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Update: Error updating record in table ""TransactionState"": " _
                    & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Transactional form of the column-list update: only the columns named by the parameters are
    ''' set, inside stTransaction. It follows the same '@' rule and behaves the same way on an empty
    ''' array.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction,
        ByVal lngfldTransactionStateID As Long, ByVal ParamArray aspParams As SqlParameter())

        Using cls As New modPerformance.TraceObject
            Dim strSQLUpdate As String
            Dim lstParamNames As New List(Of String)

            Try
                For Each spParam As SqlParameter In aspParams
                    ' The check runs on every parameter before any command is built, so one bad
                    ' name aborts the whole update and nothing is sent to the server.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                            & spParam.ParameterName)
                    End If
                    lstParamNames.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                strSQLUpdate = "UPDATE [TransactionState] SET " _
                    & String.Join(", ", lstParamNames.ToArray) _
                    & " WHERE [fldTransactionStateID] = @fldTransactionStateID"

                Using scCommand As New SqlCommand(strSQLUpdate, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The ID parameter is added first and the caller's parameters after it,
                    ' matching the non-transactional column-list overload.
                    scCommand.Parameters.Add("@fldTransactionStateID", SqlDbType.BigInt).Value = lngfldTransactionStateID
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                cls.Exception(ex)
                Throw
            Catch ex As Exception
                cls.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.Update: Error updating record in table ""TransactionState"": " _
                    & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Returns the first row the server yields for an unfiltered SELECT of the whole table, or
    ''' Nothing when the table is empty. With no ORDER BY, which row comes first is left to the
    ''' server.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrTransactionState

        Using cls As New modPerformance.TraceObject
            ' Stays Nothing unless Fill produced at least one row, which is how an empty result
            ' reaches the caller.
            Dim drRow As clsDrTransactionState = Nothing

            Try
                Dim strSQL As String = "SELECT " _
                    & "[fldTransactionStateID], " _
                    & "[fldTransactionStateDescription], " _
                    & "[fldTransactionStateActive] " _
                & "FROM [TransactionState]"

                ' Each read opens its own connection from g_strConnectionString, so it runs
                ' outside any transaction a caller holds on another connection.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        Using sdAd As New SqlDataAdapter(scCommand)
                            Using dt As New clsDtTransactionState
                                ' Fill loads every returned row into the typed table even though
                                ' only the first one is kept.
                                sdAd.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    ' The row reference is held past the table's Using block and
                                    ' returned to the caller.
                                    drRow = dt.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    ' Close runs only on the success path; if Open or Fill throws, End Using still
                    ' disposes the connection.
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                cls.Exception(ex)
                Throw
            Catch ex As Exception
                cls.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.GetDataRow: Error retrieving data from table ""TransactionState"": " _
                    & ex.Message, ex)
            End Try

            ' Sits after the Try block, so it is reached only when no exception escaped.
            Return drRow
        End Using

    End Function

    Friend Shared Function GetDataRow(ByVal ParamArray aspParams As SqlParameter()) As clsDrTransactionState

        Using cls As New modPerformance.TraceObject
            Dim drRow As clsDrTransactionState = Nothing

            Try
                Dim strSQL As String = "SELECT " _
                    & "[fldTransactionStateID], " _
                    & "[fldTransactionStateDescription], " _
                    & "[fldTransactionStateActive] " _
                & "FROM [TransactionState]"
                Dim lstWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                            & spParam.ParameterName)
                    End If
                    ' Trim strips '@' from both ends of the name, so "@fldTransactionStateID"
                    ' gives the column [fldTransactionStateID].
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    ' Example: parameters "@fldTransactionStateActive" and
                    ' "@fldTransactionStateDescription" give WHERE [fldTransactionStateActive] =
                    ' @fldTransactionStateActive AND [fldTransactionStateDescription] =
                    ' @fldTransactionStateDescription.
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The parameters are bound after the SQL text is final, under the same
                        ' names the placeholders use.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdAd As New SqlDataAdapter(scCommand)
                            Using dt As New clsDtTransactionState
                                ' All matching rows are loaded, but only the first reaches the
                                ' caller.
                                sdAd.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    drRow = dt.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                cls.Exception(ex)
                Throw
            Catch ex As Exception
                cls.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.GetDataRow: Error retrieving data from table ""TransactionState"": " _
                    & ex.Message, ex)
            End Try

            Return drRow
        End Using

    End Function

    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams As SqlParameter()) As clsDrTransactionState

        Using cls As New modPerformance.TraceObject
            Dim drRow As clsDrTransactionState = Nothing

            Try
                Dim strSQL As String = "SELECT " _
                    & "[fldTransactionStateID], " _
                    & "[fldTransactionStateDescription], " _
                    & "[fldTransactionStateActive] " _
                & "FROM [TransactionState]"
                Dim lstWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                            & spParam.ParameterName)
                    End If
                    ' The test is on the runtime type of Value, so Nothing, DBNull, numbers and
                    ' Booleans all fall through to the '=' form.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdAd As New SqlDataAdapter(scCommand)
                            Using dt As New clsDtTransactionState
                                ' Every row matching all conditions is loaded, yet only the first
                                ' is returned, so a broad pattern such as "%" yields whichever row
                                ' the server sends first.
                                sdAd.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    drRow = dt.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                cls.Exception(ex)
                Throw
            Catch ex As Exception
                cls.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.GetDataRow: Error retrieving data from table ""TransactionState"": " _
                    & ex.Message, ex)
            End Try

            Return drRow
        End Using

    End Function

    ''' <summary>
    ''' Fetches by ID value and returns the first row with that ID, or Nothing when none matches.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal lngfldTransactionStateID As Long) As clsDrTransactionState

        Using cls As New modPerformance.TraceObject
            Dim drRow As clsDrTransactionState = Nothing

            Try
                Dim strSQL As String = "SELECT " _
                    & "[fldTransactionStateID], " _
                    & "[fldTransactionStateDescription], " _
                    & "[fldTransactionStateActive] " _
                & "FROM [TransactionState] " _
                & "WHERE [fldTransactionStateID] = @fldTransactionStateID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Long, which SqlClient maps to
                        ' BigInt, the same type the Update overloads set explicitly.
                        scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

                        Using sdAd As New SqlDataAdapter(scCommand)
                            Using dt As New clsDtTransactionState
                                sdAd.Fill(dt)
                                ' The row count decides between returning a row and leaving drRow
                                ' as Nothing.
                                If dt.Rows.Count > 0 Then
                                    drRow = dt.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                cls.Exception(ex)
                Throw
            Catch ex As Exception
                cls.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.GetDataRow: Error retrieving data from table ""TransactionState"": " _
                    & ex.Message, ex)
            End Try

            Return drRow
        End Using

    End Function

    ''' <summary>
    ''' Returns every row of the table in a fresh typed table; an empty table gives an empty
    ''' clsDtTransactionState, not Nothing, because the table is created before Fill.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtTransactionState

        Using cls As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT " _
                    & "[fldTransactionStateID], " _
                    & "[fldTransactionStateDescription], " _
                    & "[fldTransactionStateActive] " _
                & "FROM [TransactionState]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        Using sdAd As New SqlDataAdapter(scCommand)
                            ' The function name serves as the return variable. It is assigned
                            ' before Fill, and it is not in a Using because the caller receives
                            ' and owns the table.
                            GetDataTable = New clsDtTransactionState
                            sdAd.Fill(GetDataTable)
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                cls.Exception(ex)
                Throw
            Catch ex As Exception
                cls.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " _
                    & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Returns the whole table ordered by the caller's ORDER BY text, which is spliced into the SQL
    ''' only after the pattern check. Nothing or an empty string gives ORDER BY (SELECT NULL), which
    ''' keeps the syntax valid while imposing no particular order.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtTransactionState

        Using cls As New modPerformance.TraceObject
            Try
                ' Only comma-separated column names, optionally bracketed or dotted and each
                ' optionally followed by ASC or DESC, pass, so
                ' "[fldTransactionStateDescription] DESC, fldTransactionStateID" is accepted and
                ' anything containing a semicolon, quote or parenthesis is refused.
                If Not Regex.IsMatch(If(strOrderBy, ""), "^\s*(?:(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?:ASC|DESC))?(?:\s*,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?:ASC|DESC))?)*)?\s*$", RegexOptions.IgnoreCase) Then
                    ' Throwing inside the Try sends the rejection through the general handler, so
                    ' the caller receives it wrapped with the method prefix.
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                Dim strSQL As String = "SELECT " _
                    & "[fldTransactionStateID], " _
                    & "[fldTransactionStateDescription], " _
                    & "[fldTransactionStateActive] " _
                & "FROM [TransactionState] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        Using sdAd As New SqlDataAdapter(scCommand)
                            ' A new table is created on every call and handed to the caller
                            ' undisposed, unlike the per-lookup tables in the GetDataRow methods.
                            GetDataTableSort = New clsDtTransactionState
                            sdAd.Fill(GetDataTableSort)
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                cls.Exception(ex)
                Throw
            Catch ex As Exception
                cls.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " _
                    & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Equality-filtered table: the WHERE is built as in the filtered GetDataRow, but every
    ''' matching row is returned; with no parameters, the result is all rows.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams As SqlParameter()) As clsDtTransactionState

        Using cls As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT " _
                    & "[fldTransactionStateID], " _
                    & "[fldTransactionStateDescription], " _
                    & "[fldTransactionStateActive] " _
                & "FROM [TransactionState]"
                Dim lstWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                            & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdAd As New SqlDataAdapter(scCommand)
                            GetDataTable = New clsDtTransactionState
                            sdAd.Fill(GetDataTable)
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                cls.Exception(ex)
                Throw
            Catch ex As Exception
                cls.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " _
                    & ex.Message, ex)
            End Try
        End Using

    End Function

    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String,
                                            ByVal ParamArray aspParams As SqlParameter()) As clsDtTransactionState

        Using cls As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT " _
                    & "[fldTransactionStateID], " _
                    & "[fldTransactionStateDescription], " _
                    & "[fldTransactionStateActive] " _
                & "FROM [TransactionState]"
                Dim lstWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                            & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' Same pattern check as the single-argument GetDataTableSort; it runs before any
                ' connection is opened, so an invalid sort is rejected without a round trip to the
                ' server.
                If Not Regex.IsMatch(If(strOrderBy, ""), "^\s*(?:(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?:ASC|DESC))?(?:\s*,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?:ASC|DESC))?)*)?\s*$", RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                ' Appending after the WHERE keeps the clauses in valid order; an empty sort again
                ' falls back to (SELECT NULL).
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Only the filter parameters are bound; the sort text carries no
                        ' parameters and goes in as literal SQL.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdAd As New SqlDataAdapter(scCommand)
                            GetDataTableSort = New clsDtTransactionState
                            sdAd.Fill(GetDataTableSort)
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                cls.Exception(ex)
                Throw
            Catch ex As Exception
                cls.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState"": " _
                    & ex.Message, ex)
            End Try
        End Using

    End Function

End Class
