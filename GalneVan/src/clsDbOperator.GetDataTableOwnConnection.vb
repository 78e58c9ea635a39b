' Reads and updates rows of the SQL Server [Operator] table and returns them as clsDtOperator
' tables or single clsDrOperator rows. Each read method opens its own connection from
' modGlobals.g_strConnectionString, builds a SELECT over the same eleven columns, fills a fresh
' clsDtOperator through a SqlDataAdapter and closes the connection before returning. The two
' Update overloads instead run on a connection and transaction the caller supplies. The ParamArray
' overloads turn each SqlParameter name, minus its leading "@", into a column name in the
' generated SET or WHERE text. Every method reports failures to a TraceObject and rethrows them
' wrapped in ApplicationException, except ThreadAbortException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Threading

Partial Public NotInheritable Class clsDbOperator

#Region "Field name constants"

#End Region

    ''' <summary>
    ''' Accepts one or more comma-separated sort terms, each a run of word characters with optional
    ''' square brackets and an optional ASC or DESC. For example "fldOperatorName DESC,
    ''' [fldOperatorCode]" matches, while text holding a semicolon, a quote, parentheses or a second
    ''' word such as "Name; DELETE" does not. Because the ORDER BY text is concatenated into the SQL
    ''' rather than parameterised, this match is the only check on it. Callers use
    ''' RegexOptions.IgnoreCase, so "asc" and "desc" are accepted too.
    ''' </summary>
    Private Const strOrderByPattern As String = "^\s*\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*\[?\w+\]?(\s+(ASC|DESC))?)*\s*$"

    ''' <summary>
    ''' Update the table record with the data from the passed parameters data row.
    ''' </summary>
    ''' <param name="scConnection">The connection to use for the database operation.</param>
    ''' <param name="stTransaction">The transaction to use for the database operation.</param>
    ''' <param name="drRow">Operator data row.</param>
    ''' <exception cref="ApplicationException">Thrown if any error occurs.</exception>
    Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, _
        ByVal drRow As clsDrOperator)

        ' The TraceObject is disposed when this block ends, including when the Catch clauses
        ' rethrow.
        Using tmrTimer As New TraceObject
            Try
                ' Writes every column except the key and selects the row by its code. This means
                ' the code itself can't be changed through this overload.
                Dim strSQL As String = "UPDATE " _
                        & "[Operator] SET" _
                        & " [" & FieldNamefldOperatorName & "] = @" & FieldNamefldOperatorName & "," _
                        & " [" & FieldNamefldOperatorPassword & "] = @" & FieldNamefldOperatorPassword & "," _
                        & " [" & FieldNamefldOperatorMaster & "] = @" & FieldNamefldOperatorMaster & "," _
                        & " [" & FieldNamefldOperatorActive & "] = @" & FieldNamefldOperatorActive & "," _
                        & " [" & FieldNamefldOperatorDomainUser & "] = @" & FieldNamefldOperatorDomainUser & "," _
                        & " [" & FieldNamefldOperatorMSAGraderCode & "] = @" & FieldNamefldOperatorMSAGraderCode & "," _
                        & " [" & FieldNamefldOperatorDomainIdentifier & "] = @" & FieldNamefldOperatorDomainIdentifier & "," _
                        & " [" & FieldNamefldOperatorTimeoutMinutes & "] = @" & FieldNamefldOperatorTimeoutMinutes & "," _
                        & " [" & FieldNameOperatorPreviledge & "] = @" & FieldNameOperatorPreviledge & "," _
                        & " [" & FieldNameOperatorBarcode & "] = @" & FieldNameOperatorBarcode _
                        & " WHERE" _
                        & " [" & FieldNamefldOperatorCode & "] = @" & FieldNamefldOperatorCode

                ' Runs on the caller's connection and transaction, so the caller must already have
                ' opened the connection. If the connection has a pending local transaction,
                ' ADO.NET requires it to be passed here.
                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' The timeout is in seconds.
                    cmdCommand.CommandTimeout = 60
                    ' Each value is read from the row by column name, so a DBNull in the row is
                    ' sent as SQL NULL. The SqlDbType given for each parameter has to match the
                    ' column: SmallInt for the Short key, Bit for the two flags, Int for the
                    ' timeout minutes and UniqueIdentifier for the privilege column.
                    cmdCommand.Parameters.Add("@" & FieldNamefldOperatorCode, SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    cmdCommand.Parameters.Add("@" & FieldNamefldOperatorName, SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorName)
                    cmdCommand.Parameters.Add("@" & FieldNamefldOperatorPassword, SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorPassword)
                    cmdCommand.Parameters.Add("@" & FieldNamefldOperatorMaster, SqlDbType.Bit).Value = drRow(FieldNamefldOperatorMaster)
                    cmdCommand.Parameters.Add("@" & FieldNamefldOperatorActive, SqlDbType.Bit).Value = drRow(FieldNamefldOperatorActive)
                    cmdCommand.Parameters.Add("@" & FieldNamefldOperatorDomainUser, SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainUser)
                    cmdCommand.Parameters.Add("@" & FieldNamefldOperatorMSAGraderCode, SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorMSAGraderCode)
                    cmdCommand.Parameters.Add("@" & FieldNamefldOperatorDomainIdentifier, SqlDbType.VarChar).Value = drRow(FieldNamefldOperatorDomainIdentifier)
                    cmdCommand.Parameters.Add("@" & FieldNamefldOperatorTimeoutMinutes, SqlDbType.Int).Value = drRow(FieldNamefldOperatorTimeoutMinutes)
                    cmdCommand.Parameters.Add("@" & FieldNameOperatorPreviledge, SqlDbType.UniqueIdentifier).Value = drRow(FieldNameOperatorPreviledge)
                    cmdCommand.Parameters.Add("@" & FieldNameOperatorBarcode, SqlDbType.VarChar).Value = drRow(FieldNameOperatorBarcode)
                    ' The affected-row count is not checked. When no row has the given code, the
                    ' statement changes nothing and no error is raised.
                    cmdCommand.ExecuteNonQuery()
                End Using
            Catch ex As ThreadAbortException
                ' ThreadAbortException is caught first and rethrown unchanged. Without this
                ' clause, the general clause below would wrap it in ApplicationException.
                tmrTimer.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTimer.Exception(ex)
                ' The original exception is kept as InnerException, and its message is appended
                ' for callers that only log the outer message.
                Throw New ApplicationException("clsDbOperator.Update: Error updating record in table ""Operator"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Update the table record with the data from the passed parameters.
    ''' only update the columns which are assigned with values.
    ''' </summary>
    ''' <param name="scConnection">The connection to use for the database operation.</param>
    ''' <param name="stTransaction">The transaction to use for the database operation.</param>
    ''' <param name="shtfldOperatorCode">The key value used to update the record.</param>
    ''' <exception cref="ApplicationException">Thrown if any error occurs.</exception>
    Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, _
        ByVal shtfldOperatorCode As Short, _
        ByVal ParamArray aspParams() As SqlParameter)

        ' This overload only changes the columns named by the supplied parameters. For example,
        ' New SqlParameter("@fldOperatorActive", False) gives "UPDATE [Operator] SET
        ' [fldOperatorActive] = @fldOperatorActive WHERE [fldOperatorCode] = @fldOperatorCode".
        Using tmrTimer As New TraceObject
            Try
                Dim lstColumns As New List(Of String)
                For Each spParam In aspParams
                    ' The name check runs before anything touches the database, so a badly named
                    ' parameter fails without opening a command. It is still wrapped by the
                    ' general Catch below.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The parameter name doubles as the column name, so each name must be "@"
                    ' followed by an exact column name of [Operator]. A misspelt name produces an
                    ' invalid-column error from SQL Server, not from here.
                    lstColumns.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters the SET list is empty and the statement is not valid SQL. The
                ' resulting SqlException reaches the caller as an ApplicationException.
                Dim strSQL As String = "UPDATE [Operator] SET " _
                        & String.Join(", ", lstColumns.ToArray()) _
                        & " WHERE [" & FieldNamefldOperatorCode & "] = @" & FieldNamefldOperatorCode

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    ' The key parameter is added separately from the caller's list. Its value
                    ' comes from shtfldOperatorCode, not from aspParams.
                    cmdCommand.Parameters.Add("@" & FieldNamefldOperatorCode, SqlDbType.SmallInt).Value = shtfldOperatorCode
                    ' AddRange attaches the caller's SqlParameter objects themselves. ADO.NET
                    ' rejects a parameter that already belongs to another command's collection, so
                    ' each call needs parameter objects that have not been added to another
                    ' command.
                    cmdCommand.Parameters.AddRange(aspParams)

                    ' As in the row-based overload, the affected-row count is ignored, so an
                    ' unknown code is not reported.
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch ex As ThreadAbortException
                tmrTimer.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTimer.Exception(ex)
                Throw New ApplicationException("clsDbOperator.Update: Error updating record in table ""Operator"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Get a single record from the table.
    ''' extract the first row.
    ''' </summary>
    ''' <returns>The Operator data row or null.</returns>
    ''' <exception cref="ApplicationException">Thrown if any error occurs.</exception>
    Friend Shared Function GetDataRow() As clsDrOperator

        Using tmrTimer As New TraceObject
            Dim drRow As clsDrOperator = Nothing
            Try
                ' There is no WHERE or ORDER BY, so every row is read. Which row ends up first is
                ' whatever order SQL Server returns.
                Dim strSQL As String = "SELECT" _
                        & " [" & FieldNamefldOperatorCode & "]," _
                        & " [" & FieldNamefldOperatorName & "]," _
                        & " [" & FieldNamefldOperatorPassword & "]," _
                        & " [" & FieldNamefldOperatorMaster & "]," _
                        & " [" & FieldNamefldOperatorActive & "]," _
                        & " [" & FieldNamefldOperatorDomainUser & "]," _
                        & " [" & FieldNamefldOperatorMSAGraderCode & "]," _
                        & " [" & FieldNamefldOperatorDomainIdentifier & "]," _
                        & " [" & FieldNamefldOperatorTimeoutMinutes & "]," _
                        & " [" & FieldNameOperatorPreviledge & "]," _
                        & " [" & FieldNameOperatorBarcode & "]" _
                        & " FROM [Operator]"
                ' Unlike Update, each read opens and owns its own connection, so it never joins a
                ' caller's transaction.
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)

                    scConnection.Open()

                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        Using daAdapter As New SqlDataAdapter(cmdCommand)
                            Using tblTable As New clsDtOperator()
                                ' Fill adds the result rows to a typed clsDtOperator table. That
                                ' is why the first row can be cast to clsDrOperator on the next
                                ' lines.
                                daAdapter.Fill(tblTable)
                                If tblTable.Rows.Count > 0 Then
                                    ' Only the first row is kept. When the table is empty, drRow
                                    ' stays Nothing and the caller receives Nothing.
                                    drRow = CType(tblTable.Rows(0), clsDrOperator)
                                End If
                            End Using
                        End Using
                    End Using

                    ' This closes the connection on the normal path. On an exception, the
                    ' enclosing Using still closes and disposes it.
                    scConnection.Close()
                End Using
            Catch ex As ThreadAbortException
                tmrTimer.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTimer.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataRow: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
            ' Reached only when no exception was thrown, so the caller gets either a row or
            ' Nothing, never a partial result.
            Return drRow
        End Using

    End Function

    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) _
        As clsDrOperator

        Using tmrTimer As New TraceObject
            Dim drRow As clsDrOperator = Nothing
            Try
                Dim lstColumns As New List(Of String)
                Dim strSQL As String = "SELECT" _
                        & " [" & FieldNamefldOperatorCode & "]," _
                        & " [" & FieldNamefldOperatorName & "]," _
                        & " [" & FieldNamefldOperatorPassword & "]," _
                        & " [" & FieldNamefldOperatorMaster & "]," _
                        & " [" & FieldNamefldOperatorActive & "]," _
                        & " [" & FieldNamefldOperatorDomainUser & "]," _
                        & " [" & FieldNamefldOperatorMSAGraderCode & "]," _
                        & " [" & FieldNamefldOperatorDomainIdentifier & "]," _
                        & " [" & FieldNamefldOperatorTimeoutMinutes & "]," _
                        & " [" & FieldNameOperatorPreviledge & "]," _
                        & " [" & FieldNameOperatorBarcode & "]" _
                        & " FROM [Operator]"
                For Each spParam In aspParams
                    ' A name without the leading "@" would produce an unbound column reference, so
                    ' it is rejected before the SQL is built.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The column name is the parameter name with "@" removed from both ends. For a
                    ' name like "@fldOperatorCode", this gives "[fldOperatorCode] =
                    ' @fldOperatorCode".
                    lstColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' The WHERE clause is added only when at least one condition exists, so an empty
                ' parameter list yields a valid unfiltered SELECT.
                If lstColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstColumns.ToArray, " AND ")
                End If
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)

                    scConnection.Open()

                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        ' The same parameter objects that named the columns also supply the
                        ' values. The names in the SQL text therefore always line up with the
                        ' parameters sent.
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdCommand)
                            Using tblTable As New clsDtOperator()
                                daAdapter.Fill(tblTable)
                                If tblTable.Rows.Count > 0 Then
                                    drRow = CType(tblTable.Rows(0), clsDrOperator)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As ThreadAbortException
                tmrTimer.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTimer.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataRow: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
            Return drRow
        End Using
    End Function

    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) _
        As clsDrOperator

        Using tmrTimer As New TraceObject
            Dim drRow As clsDrOperator = Nothing
            Try
                Dim lstColumns As New List(Of String)
                Dim strSQL As String = "SELECT" _
                        & " [" & FieldNamefldOperatorCode & "]," _
                        & " [" & FieldNamefldOperatorName & "]," _
                        & " [" & FieldNamefldOperatorPassword & "]," _
                        & " [" & FieldNamefldOperatorMaster & "]," _
                        & " [" & FieldNamefldOperatorActive & "]," _
                        & " [" & FieldNamefldOperatorDomainUser & "]," _
                        & " [" & FieldNamefldOperatorMSAGraderCode & "]," _
                        & " [" & FieldNamefldOperatorDomainIdentifier & "]," _
                        & " [" & FieldNamefldOperatorTimeoutMinutes & "]," _
                        & " [" & FieldNameOperatorPreviledge & "]," _
                        & " [" & FieldNameOperatorBarcode & "]" _
                        & " FROM [Operator]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The test is on the runtime type of Value, not on SqlDbType. A DBNull,
                    ' Nothing or numeric value therefore takes the equality branch below.
                    If TypeOf spParam.Value Is String Then
                        ' LIKE also treats "_" and "[" in the value as pattern characters. A
                        ' literal underscore in a search string has to be escaped by the caller.
                        lstColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstColumns.ToArray, " AND ")
                End If
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)

                    scConnection.Open()

                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdCommand)
                            Using tblTable As New clsDtOperator()
                                daAdapter.Fill(tblTable)
                                If tblTable.Rows.Count > 0 Then
                                    drRow = CType(tblTable.Rows(0), clsDrOperator)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As ThreadAbortException
                tmrTimer.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTimer.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataRow: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
            Return drRow
        End Using
    End Function

    ''' <summary>
    ''' Looks up one operator by its key code. It returns Nothing when no row has that code.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal shtfldOperatorCode As Short) _
        As clsDrOperator

        Using tmrTimer As New TraceObject
            Dim drRow As clsDrOperator = Nothing
            Try
                Dim strSQL As String = "SELECT" _
                        & " [" & FieldNamefldOperatorCode & "]," _
                        & " [" & FieldNamefldOperatorName & "]," _
                        & " [" & FieldNamefldOperatorPassword & "]," _
                        & " [" & FieldNamefldOperatorMaster & "]," _
                        & " [" & FieldNamefldOperatorActive & "]," _
                        & " [" & FieldNamefldOperatorDomainUser & "]," _
                        & " [" & FieldNamefldOperatorMSAGraderCode & "]," _
                        & " [" & FieldNamefldOperatorDomainIdentifier & "]," _
                        & " [" & FieldNamefldOperatorTimeoutMinutes & "]," _
                        & " [" & FieldNameOperatorPreviledge & "]," _
                        & " [" & FieldNameOperatorBarcode & "]" _
                        & " FROM [Operator]" _
                        & " WHERE" _
                        & " [" & FieldNamefldOperatorCode & "] = @" & FieldNamefldOperatorCode
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)

                    scConnection.Open()

                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        ' AddWithValue infers SmallInt from the Short argument, which matches the
                        ' type used for the key in the Update overloads.
                        cmdCommand.Parameters.AddWithValue("@" & FieldNamefldOperatorCode, shtfldOperatorCode)
                        Using daAdapter As New SqlDataAdapter(cmdCommand)
                            Using tblTable As New clsDtOperator()
                                daAdapter.Fill(tblTable)
                                If tblTable.Rows.Count > 0 Then
                                    drRow = CType(tblTable.Rows(0), clsDrOperator)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As ThreadAbortException
                tmrTimer.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTimer.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataRow: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
            Return drRow
        End Using

    End Function

    ''' <summary>
    ''' Populate the data table with all data from the table.
    ''' </summary>
    ''' <returns>The Operator data table.</returns>
    ''' <exception cref="ApplicationException">Thrown if any error occurs.</exception>
    Friend Shared Function GetDataTable() As clsDtOperator

        Using tmrTimer As New TraceObject
            Dim tblTable As clsDtOperator
            Try
                Dim strSQL As String = "SELECT" _
                        & " [" & FieldNamefldOperatorCode & "]," _
                        & " [" & FieldNamefldOperatorName & "]," _
                        & " [" & FieldNamefldOperatorPassword & "]," _
                        & " [" & FieldNamefldOperatorMaster & "]," _
                        & " [" & FieldNamefldOperatorActive & "]," _
                        & " [" & FieldNamefldOperatorDomainUser & "]," _
                        & " [" & FieldNamefldOperatorMSAGraderCode & "]," _
                        & " [" & FieldNamefldOperatorDomainIdentifier & "]," _
                        & " [" & FieldNamefldOperatorTimeoutMinutes & "]," _
                        & " [" & FieldNameOperatorPreviledge & "]," _
                        & " [" & FieldNameOperatorBarcode & "]" _
                        & " FROM [Operator]"
                ' The whole table is read in one round trip on a connection owned by this call.
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)

                    scConnection.Open()

                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        Using daAdapter As New SqlDataAdapter(cmdCommand)
                            ' The table is created inside the adapter block but is not disposed,
                            ' because it is handed back to the caller.
                            tblTable = New clsDtOperator()
                            daAdapter.Fill(tblTable)
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As ThreadAbortException
                tmrTimer.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTimer.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
            ' The result can be an empty table, but it is never Nothing: any failure before this
            ' point throws instead.
            Return tblTable
        End Using

    End Function

    ''' <summary>
    ''' Returns all rows ordered by strOrderBy, which must be column names with optional ASC or
    ''' DESC, such as "fldOperatorName, fldOperatorCode DESC".
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtOperator

        Using tmrTimer As New TraceObject
            Dim tblTable As clsDtOperator
            Try
                ' Validation runs before any SQL is built or any connection opened. An empty
                ' string fails the pattern because at least one word character is required.
                ' Nothing makes Regex.IsMatch throw ArgumentNullException. Both cases reach the
                ' caller as ApplicationException.
                If Not Regex.IsMatch(strOrderBy, strOrderByPattern, RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                ' The validated text is concatenated directly after ORDER BY. Changing the pattern
                ' changes what SQL can reach the server through this argument.
                Dim strSQL As String = "SELECT" _
                        & " [" & FieldNamefldOperatorCode & "]," _
                        & " [" & FieldNamefldOperatorName & "]," _
                        & " [" & FieldNamefldOperatorPassword & "]," _
                        & " [" & FieldNamefldOperatorMaster & "]," _
                        & " [" & FieldNamefldOperatorActive & "]," _
                        & " [" & FieldNamefldOperatorDomainUser & "]," _
                        & " [" & FieldNamefldOperatorMSAGraderCode & "]," _
                        & " [" & FieldNamefldOperatorDomainIdentifier & "]," _
                        & " [" & FieldNamefldOperatorTimeoutMinutes & "]," _
                        & " [" & FieldNameOperatorPreviledge & "]," _
                        & " [" & FieldNameOperatorBarcode & "]" _
                        & " FROM [Operator]" _
                        & " ORDER BY " & strOrderBy
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)

                    scConnection.Open()

                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        Using daAdapter As New SqlDataAdapter(cmdCommand)
                            tblTable = New clsDtOperator()
                            daAdapter.Fill(tblTable)
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As ThreadAbortException
                tmrTimer.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTimer.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
            Return tblTable
        End Using

    End Function

    ''' <summary>
    ''' Returns every row that matches all supplied parameters with equality, combined with AND.
    ''' With no parameters it returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) _
        As clsDtOperator

        Using tmrTimer As New TraceObject
            Dim tblTable As clsDtOperator
            Try
                Dim lstColumns As New List(Of String)
                Dim strSQL As String = "SELECT" _
                        & " [" & FieldNamefldOperatorCode & "]," _
                        & " [" & FieldNamefldOperatorName & "]," _
                        & " [" & FieldNamefldOperatorPassword & "]," _
                        & " [" & FieldNamefldOperatorMaster & "]," _
                        & " [" & FieldNamefldOperatorActive & "]," _
                        & " [" & FieldNamefldOperatorDomainUser & "]," _
                        & " [" & FieldNamefldOperatorMSAGraderCode & "]," _
                        & " [" & FieldNamefldOperatorDomainIdentifier & "]," _
                        & " [" & FieldNamefldOperatorTimeoutMinutes & "]," _
                        & " [" & FieldNameOperatorPreviledge & "]," _
                        & " [" & FieldNameOperatorBarcode & "]" _
                        & " FROM [Operator]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' As in GetDataRow, an empty parameter list leaves the SELECT unfiltered, so all
                ' rows are returned rather than none.
                If lstColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstColumns.ToArray, " AND ")
                End If
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)

                    scConnection.Open()

                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdCommand)
                            tblTable = New clsDtOperator()
                            daAdapter.Fill(tblTable)
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As ThreadAbortException
                tmrTimer.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTimer.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
            Return tblTable
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter of the parameterised GetDataTable with the checked ORDER BY of
    ''' the single-argument GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) _
        As clsDtOperator

        Using tmrTimer As New TraceObject
            Dim tblTable As clsDtOperator
            Try
                Dim lstColumns As New List(Of String)
                Dim strSQL As String = "SELECT" _
                        & " [" & FieldNamefldOperatorCode & "]," _
                        & " [" & FieldNamefldOperatorName & "]," _
                        & " [" & FieldNamefldOperatorPassword & "]," _
                        & " [" & FieldNamefldOperatorMaster & "]," _
                        & " [" & FieldNamefldOperatorActive & "]," _
                        & " [" & FieldNamefldOperatorDomainUser & "]," _
                        & " [" & FieldNamefldOperatorMSAGraderCode & "]," _
                        & " [" & FieldNamefldOperatorDomainIdentifier & "]," _
                        & " [" & FieldNamefldOperatorTimeoutMinutes & "]," _
                        & " [" & FieldNameOperatorPreviledge & "]," _
                        & " [" & FieldNameOperatorBarcode & "]" _
                        & " FROM [Operator]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstColumns.ToArray, " AND ")
                End If
                ' The sort text is checked only after the WHERE list is built, but still before a
                ' connection is opened. An invalid sort or a badly named parameter therefore fails
                ' without touching the database.
                If Not Regex.IsMatch(strOrderBy, strOrderByPattern, RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                ' ORDER BY is appended after the optional WHERE because SQL requires that order.
                ' Moving this line above the filter step would produce invalid SQL whenever
                ' parameters are given.
                strSQL &= " ORDER BY " & strOrderBy
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)

                    scConnection.Open()

                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdCommand)
                            tblTable = New clsDtOperator()
                            daAdapter.Fill(tblTable)
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As ThreadAbortException
                tmrTimer.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTimer.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
            Return tblTable
        End Using
    End Function

    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) _
        As clsDtOperator

        Using tmrTimer As New TraceObject
            Dim tblTable As clsDtOperator
            Try
                Dim lstColumns As New List(Of String)
                Dim strSQL As String = "SELECT" _
                        & " [" & FieldNamefldOperatorCode & "]," _
                        & " [" & FieldNamefldOperatorName & "]," _
                        & " [" & FieldNamefldOperatorPassword & "]," _
                        & " [" & FieldNamefldOperatorMaster & "]," _
                        & " [" & FieldNamefldOperatorActive & "]," _
                        & " [" & FieldNamefldOperatorDomainUser & "]," _
                        & " [" & FieldNamefldOperatorMSAGraderCode & "]," _
                        & " [" & FieldNamefldOperatorDomainIdentifier & "]," _
                        & " [" & FieldNamefldOperatorTimeoutMinutes & "]," _
                        & " [" & FieldNameOperatorPreviledge & "]," _
                        & " [" & FieldNameOperatorBarcode & "]" _
                        & " FROM [Operator]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' As in GetDataRowLike, the operator is chosen from the runtime type of each
                    ' value. A string parameter without wildcards therefore behaves like an exact
                    ' match, apart from LIKE's own pattern characters.
                    If TypeOf spParam.Value Is String Then
                        lstColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstColumns.ToArray, " AND ")
                End If
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)

                    scConnection.Open()

                    Using cmdCommand As New SqlCommand(strSQL, scConnection)
                        cmdCommand.CommandTimeout = 60
                        ' The parameters are attached only after the WHERE text is built from
                        ' their names. Each one must not already belong to another command's
                        ' collection.
                        cmdCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdCommand)
                            tblTable = New clsDtOperator()
                            daAdapter.Fill(tblTable)
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As ThreadAbortException
                tmrTimer.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTimer.Exception(ex)
                Throw New ApplicationException("clsDbOperator.GetDataTable: Error retrieving data from table ""Operator"": " & ex.Message, ex)
            End Try
            ' The caller receives a filled table, possibly with no rows. When a failure occurs,
            ' the caller gets an ApplicationException and no table.
            Return tblTable
        End Using
    End Function

End Class
