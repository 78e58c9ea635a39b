' Data-access routines for the [Access] table, each following one pattern: build a SQL string,
' attach typed parameters, run it, then hand back a typed row, a typed table or nothing. The
' Update overloads run on a connection the caller supplies, and optionally inside the caller's
' transaction; the GetDataRow and GetDataTable families each open and close their own connection
' from g_strConnectionString. The ParamArray overloads turn each SqlParameter name into a column
' name, so the caller's parameter names decide which columns are set or filtered. Every method
' wraps its work in a modPerformance.TraceObject, reports failures to it, and rethrows them.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbAccess

#Region "Database Schema"

#End Region

#Region "Update Methods"

    ''' <summary>
    ''' Writes the description and active flag of the row whose fldAccessID matches, using explicit
    ''' values. The connection is used as given, so it must already be open; ExecuteNonQuery's row
    ''' count is discarded, so an ID that matches no row changes nothing and raises no error.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlConnection, lngfldAccessID As Int64, strfldAccessDescription As String, blnfldAccessActive As Boolean?)
        ' The trace object spans the whole call, and its Using block disposes it even when an
        ' exception leaves the method.
        Using objTraceObject As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "UPDATE [Access] SET [fldAccessDescription] = @fldAccessDescription, [fldAccessActive] = @fldAccessActive WHERE [fldAccessID] = @fldAccessID"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Timeout is in seconds, so a blocked UPDATE fails after one minute rather
                    ' than the provider's default.
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = strfldAccessDescription
                    ' The flag is Boolean?, so Nothing has to be sent as DBNull.Value to store SQL
                    ' NULL; a Nothing passed to the parameter directly would not give NULL.
                    If blnfldAccessActive Is Nothing Then
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = blnfldAccessActive
                    End If
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                ' Every other failure, whether a SqlException or a bad argument, is wrapped in an
                ' ApplicationException whose message names the method and table; the original is
                ' kept as InnerException.
                Throw New ApplicationException("clsDbAccess.Update: Error updating record in table ""Access"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same UPDATE as the explicit-value overload, but the values come from a typed row by the
    ''' FieldName column-name constants. A value held as DBNull in the row passes straight through
    ''' to the parameter, so no null check is needed here.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlConnection, drRow As clsDrAccess)
        Using objTraceObject As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "UPDATE [Access] SET [fldAccessDescription] = @fldAccessDescription, [fldAccessActive] = @fldAccessActive WHERE [fldAccessID] = @fldAccessID"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The row's fldAccessID picks the target record, so changing the key inside
                    ' the row redirects the update to a different record.
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldAccessDescription)
                    scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = drRow(FieldNamefldAccessActive)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.Update: Error updating record in table ""Access"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Update(scConnection As SqlConnection, lngfldAccessID As Int64, ParamArray aspParams() As SqlParameter)
        Using objTraceObject As New modPerformance.TraceObject
            Dim strSQL As String
            Dim lstrCols As New List(Of String)
            Try
                For Each spParam As SqlParameter In aspParams
                    ' The "@" check runs before any SQL is built, so a badly named parameter stops
                    ' the call early; the ApplicationException it throws is caught below and
                    ' wrapped again.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Example: parameters "@fldAccessDescription" and "@fldAccessActive" give
                    ' "[fldAccessDescription] = @fldAccessDescription" and "[fldAccessActive] =
                    ' @fldAccessActive", which are joined with commas into the SET list.
                    lstrCols.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                ' The key comparison always uses @fldAccessID, which is added separately from
                ' lngfldAccessID, so callers pass only the columns they want to change.
                strSQL = "UPDATE [Access] SET " & String.Join(", ", lstrCols.ToArray) & " WHERE [fldAccessID] = @fldAccessID"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                    ' The caller's SqlParameter objects are added to this command as they are, so
                    ' their types, sizes and values are whatever the caller set.
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.Update: Error updating record in table ""Access"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Transactional form of the explicit-value update; the command is enlisted in stTransaction,
    ''' which must belong to scConnection. Commit or rollback is left to the caller.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldAccessID As Int64, strfldAccessDescription As String, blnfldAccessActive As Boolean?)
        Using objTraceObject As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "UPDATE [Access] SET [fldAccessDescription] = @fldAccessDescription, [fldAccessActive] = @fldAccessActive WHERE [fldAccessID] = @fldAccessID"
                ' Passing the transaction to the SqlCommand constructor is what lets the command
                ' run on a connection that has a pending local transaction.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = strfldAccessDescription
                    ' Same Nothing-to-DBNull mapping as the non-transactional overload.
                    If blnfldAccessActive Is Nothing Then
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = blnfldAccessActive
                    End If
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.Update: Error updating record in table ""Access"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Transactional form of the row-based update; values come from the row's columns, and the
    ''' command joins the caller's transaction.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDrAccess)
        Using objTraceObject As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "UPDATE [Access] SET [fldAccessDescription] = @fldAccessDescription, [fldAccessActive] = @fldAccessActive WHERE [fldAccessID] = @fldAccessID"
                ' Without the transaction argument, a command on a connection with an open
                ' transaction would fail when executed.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = drRow(FieldNamefldAccessID)
                    scCommand.Parameters.Add("@fldAccessDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldAccessDescription)
                    scCommand.Parameters.Add("@fldAccessActive", SqlDbType.Bit).Value = drRow(FieldNamefldAccessActive)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.Update: Error updating record in table ""Access"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Transactional form of the partial-column update; the SET list is built from parameter names
    ''' exactly as in the non-transactional overload.
    ''' </summary>
    Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldAccessID As Int64, ParamArray aspParams() As SqlParameter)
        Using objTraceObject As New modPerformance.TraceObject
            Dim strSQL As String
            Dim lstrCols As New List(Of String)
            Try
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' TrimStart strips only leading "@" characters, so "@fldAccessActive" becomes
                    ' the column [fldAccessActive].
                    lstrCols.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next
                strSQL = "UPDATE [Access] SET " & String.Join(", ", lstrCols.ToArray) & " WHERE [fldAccessID] = @fldAccessID"
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.Add("@fldAccessID", SqlDbType.BigInt).Value = lngfldAccessID
                    ' The ID parameter goes in first, and the caller's parameters are added after
                    ' it in the order they were given.
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.Update: Error updating record in table ""Access"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Get Data Row Methods"

    ''' <summary>
    ''' Reads the whole table and returns its first row, or Nothing when the table is empty. The
    ''' query has no ORDER BY, so the database decides which row comes first.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrAccess
        Using objTraceObject As New modPerformance.TraceObject
            Dim drReturn As clsDrAccess = Nothing
            Try
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
                ' Each read opens its own connection from the shared connection string, so it
                ' never joins a caller's transaction and sees only committed data as the server's
                ' isolation level allows.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdpAdapter As New SqlDataAdapter(scCommand)
                            Using dtAccess As New clsDtAccess
                                ' Fill loads every row into the typed table even though only the
                                ' first is kept.
                                sdpAdapter.Fill(dtAccess)
                                If dtAccess.Rows.Count > 0 Then
                                    ' With no rows, drReturn stays Nothing, and that is what the
                                    ' caller receives.
                                    drReturn = dtAccess.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    ' Close runs only on the success path; on an exception the Using block still
                    ' disposes the connection.
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataRow: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            ' Reached only when no exception escaped, because each handler above rethrows.
            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row whose columns equal every supplied parameter's value, joined with AND.
    ''' With no parameters there is no WHERE clause, and it acts like the parameterless GetDataRow.
    ''' </summary>
    Friend Shared Function GetDataRow(ParamArray aspParams() As SqlParameter) As clsDrAccess
        Using objTraceObject As New modPerformance.TraceObject
            Dim drReturn As clsDrAccess = Nothing
            Try
                Dim strSQL As String
                Dim lstrCols As New List(Of String)
                strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim removes "@" from both ends of the name, so "@fldAccessActive" gives
                    ' "[fldAccessActive] = @fldAccessActive".
                    lstrCols.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Example: @fldAccessActive = True and @fldAccessDescription = "Admin" produce
                ' "WHERE [fldAccessActive] = @fldAccessActive AND [fldAccessDescription] =
                ' @fldAccessDescription".
                If lstrCols.Count > 0 Then strSQL &= " WHERE " & Join(lstrCols.ToArray, " AND ")
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The parameters are added after the SQL text is fixed; their names must
                        ' match the placeholders written above, and they do, because both come
                        ' from the same names.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdpAdapter As New SqlDataAdapter(scCommand)
                            Using dtAccess As New clsDtAccess
                                sdpAdapter.Fill(dtAccess)
                                If dtAccess.Rows.Count > 0 Then
                                    drReturn = dtAccess.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataRow: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Like the filtered GetDataRow, but a parameter whose value is a String is matched with LIKE,
    ''' so the caller puts any wildcards in the value, for example "Adm%". Values of other types,
    ''' including DBNull, keep the equality test.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ParamArray aspParams() As SqlParameter) As clsDrAccess
        Using objTraceObject As New modPerformance.TraceObject
            Dim drReturn As clsDrAccess = Nothing
            Try
                Dim strSQL As String
                Dim lstrCols As New List(Of String)
                strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The choice of operator depends on the runtime type of Value, not on
                    ' SqlDbType; a parameter typed VarChar but holding DBNull.Value gets "=".
                    If TypeOf spParam.Value Is String Then
                        lstrCols.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Under SQL Server's default ANSI_NULLS setting, "= NULL" matches no row,
                        ' so a DBNull filter value returns Nothing.
                        lstrCols.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstrCols.Count > 0 Then strSQL &= " WHERE " & Join(lstrCols.ToArray, " AND ")
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdpAdapter As New SqlDataAdapter(scCommand)
                            Using dtAccess As New clsDtAccess
                                sdpAdapter.Fill(dtAccess)
                                If dtAccess.Rows.Count > 0 Then
                                    drReturn = dtAccess.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataRow: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Looks up one record by key and returns it, or Nothing when no row has that ID.
    ''' </summary>
    Friend Shared Function GetDataRow(lngfldAccessID As Int64) As clsDrAccess
        Using objTraceObject As New modPerformance.TraceObject
            Dim drReturn As clsDrAccess = Nothing
            Try
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] WHERE [fldAccessID] = @fldAccessID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the parameter type from the Int64 argument, which
                        ' maps to BigInt, the same type the Update overloads set explicitly.
                        scCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                        Using sdpAdapter As New SqlDataAdapter(scCommand)
                            Using dtAccess As New clsDtAccess
                                sdpAdapter.Fill(dtAccess)
                                If dtAccess.Rows.Count > 0 Then
                                    drReturn = dtAccess.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataRow: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return drReturn
        End Using
    End Function

#End Region

#Region "Get Data Table Methods"

    ''' <summary>
    ''' Returns every row of the table as a typed DataTable; with no rows the result is an empty
    ''' table, never Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtAccess
        Using objTraceObject As New modPerformance.TraceObject
            Dim dtReturn As clsDtAccess
            Try
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdpAdapter As New SqlDataAdapter(scCommand)
                            ' The table is created inside the Using blocks and is not disposed
                            ' here, so ownership passes to the caller.
                            dtReturn = New clsDtAccess
                            sdpAdapter.Fill(dtReturn)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            ' dtReturn is always assigned before this point, because any failure before the
            ' assignment leaves the method through a handler's Throw.
            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns every row, ordered by strOrderBy. That text is pasted into the SQL as is, so it must
    ''' be a valid ORDER BY list such as "[fldAccessDescription] DESC".
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String) As clsDtAccess
        Using objTraceObject As New modPerformance.TraceObject
            Dim dtReturn As clsDtAccess
            Try
                ' A Nothing or empty strOrderBy becomes "(SELECT NULL)", which keeps the ORDER BY
                ' clause valid while imposing no particular order.
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdpAdapter As New SqlDataAdapter(scCommand)
                            dtReturn = New clsDtAccess
                            sdpAdapter.Fill(dtReturn)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows whose columns equal every supplied parameter's value, joined with AND; with
    ''' no parameters it returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtAccess
        Using objTraceObject As New modPerformance.TraceObject
            Dim dtReturn As clsDtAccess
            Try
                Dim strSQL As String
                Dim lstrCols As New List(Of String)
                strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The column name is the parameter name with "@" trimmed from both ends, so
                    ' each parameter must be named after an existing column of [Access].
                    lstrCols.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstrCols.Count > 0 Then strSQL &= " WHERE " & Join(lstrCols.ToArray, " AND ")
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdpAdapter As New SqlDataAdapter(scCommand)
                            dtReturn = New clsDtAccess
                            sdpAdapter.Fill(dtReturn)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter and the caller-supplied ordering. The WHERE clause is built
    ''' first and ORDER BY is appended after it, because SQL requires that order.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtAccess
        Using objTraceObject As New modPerformance.TraceObject
            Dim dtReturn As clsDtAccess
            Try
                Dim strSQL As String
                Dim lstrCols As New List(Of String)
                strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstrCols.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters the WHERE clause is left out, and only the ordering applies.
                If lstrCols.Count > 0 Then strSQL &= " WHERE " & Join(lstrCols.ToArray, " AND ")
                ' Example: strOrderBy "[fldAccessID]" with @fldAccessActive = True gives "...
                ' WHERE [fldAccessActive] = @fldAccessActive ORDER BY [fldAccessID]"; an empty
                ' strOrderBy gives "ORDER BY (SELECT NULL)".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdpAdapter As New SqlDataAdapter(scCommand)
                            dtReturn = New clsDtAccess
                            sdpAdapter.Fill(dtReturn)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return dtReturn
        End Using
    End Function

    ''' <summary>
    ''' Table form of GetDataRowLike: string-valued parameters filter with LIKE, all others with
    ''' equality, and every condition must hold. The caller supplies any % or _ wildcards inside the
    ''' string value.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtAccess
        Using objTraceObject As New modPerformance.TraceObject
            Dim dtReturn As clsDtAccess
            Try
                Dim strSQL As String
                Dim lstrCols As New List(Of String)
                strSQL = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A string value without wildcards still goes through LIKE, so it matches
                    ' exactly, apart from any [ ] characters in it, which LIKE treats as pattern
                    ' syntax.
                    If TypeOf spParam.Value Is String Then
                        lstrCols.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstrCols.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstrCols.Count > 0 Then strSQL &= " WHERE " & Join(lstrCols.ToArray, " AND ")
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The same parameter objects both name the columns and carry the filter
                        ' values, so they must not already belong to another SqlCommand's
                        ' parameter collection.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdpAdapter As New SqlDataAdapter(scCommand)
                            dtReturn = New clsDtAccess
                            sdpAdapter.Fill(dtReturn)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return dtReturn
        End Using
    End Function

#End Region

End Class
