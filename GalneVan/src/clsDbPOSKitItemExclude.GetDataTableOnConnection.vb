Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPOSKitItemExclude

    ''' <summary>
    ''' Return a strongly-typed data set based on values in specified table based on SqlParameters provided.
    ''' </summary>
    ''' <param name="aspParams">SQL parameters</param>
    ''' <returns>clsDsPOSKitItemExclude</returns>
	Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKitItemExclude
        ' Every exit path, including the rethrows below, leaves through this Using, so the trace
        ' object is disposed whether the query succeeds or fails.
        Using tpc As New modPerformance.TraceObject()
            Dim strSQL As String
            Try
                '   Initialize SQL command string
                Const strSELECT As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                ' Each parameter adds one "[Column] = @Column" condition. The conditions are
                ' joined with AND, so each extra parameter narrows the result further.
                Dim hshParams As New List(Of String)

                '   Build WHERE clause based on parameters passed
                strSQL = strSELECT
                ' With no parameters the loop adds nothing and the whole table is returned
                ' unfiltered.
                For Each spParam As SqlParameter In aspParams
                    ' This check runs inside the Try. The exception thrown here is caught by the
                    ' general Catch below and reaches the caller wrapped in a second
                    ' ApplicationException.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The parameter name doubles as the column name, so "@ProductCode" yields
                    ' "[ProductCode] = @ProductCode". Trim removes '@' from both ends of the name.
                    ' A name that is not a column of POSKitItemExclude passes this check and fails
                    ' only when SQL Server runs the statement.
                    hshParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Without this check an empty list would leave a trailing " WHERE " and the
                ' statement would not parse.
                If hshParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(hshParams.ToArray, " AND ")
                End If


                '   Setup the connection/command objects within Using blocks to ensure disposal
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' GetRecord opens and owns its own connection from g_strConnectionString. The
                    ' other methods use a connection supplied by the caller.
                    scConnection.Open()
                    ' The 5-second CommandTimeout applies to each query in this class. A slower
                    ' query raises a SqlException, which reaches the caller wrapped in
                    ' ApplicationException. The caller's SqlParameter objects are attached to this
                    ' command as they are. A SqlParameter can belong to only one parameter
                    ' collection, so passing the same instances to a second call raises an
                    ' ArgumentException.
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        '   Set CommandTimeout
                        scCommand.CommandTimeout = 5

                        '   Add parameters if provided
                        scCommand.Parameters.AddRange(aspParams)

                        '   Fill and return typed DataSet
                        '   We purposely do not use the SqlDataSource control or ODS objects
                        '   in order to utilize SqlParameters
                        Using sdaTableAdapter As New SqlDataAdapter(scCommand)
                            ' Fill is given the table name "POSKitItemExclude", so rows load into
                            ' the typed data set's table of that name. If the name did not match,
                            ' Fill would add a plain DataTable instead and the typed table would
                            ' stay empty.
                            Dim dsType As New clsDsPOSKitItemExclude

                            '   Fill returns the number of rows affected (may be 0) and accepts a DataSet and a table name
                            sdaTableAdapter.Fill(dsType, "POSKitItemExclude")
                            ' Returning from inside the Using blocks still disposes the adapter,
                            ' command and connection. The data set is already filled and stays
                            ' usable without the connection.
                            Return dsType
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch eX As Threading.ThreadAbortException
                '   Do not treat as an error
                '   Why? This error is generated on OLV sort
                '   Wrap any existing exception on the stack.
                tpc.Exception(eX)
                ' This Catch must stay ahead of the general one. The first matching Catch wins,
                ' and otherwise the abort would be wrapped as an ApplicationException. The bare
                ' Throw rethrows it with its stack intact.
                Throw

            Catch ex As Exception
                '   Wrap any existing exception on the stack.
                tpc.Exception(ex)
                ' The original exception is kept as InnerException and its message is copied into
                ' the new one.
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetRecord: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Return a strongly-typed data set based on values in specified table based on SqlParameters provided using 'LIKE' instead of '=' if parameter is string.
    ''' </summary>
    ''' <param name="aspParams">SQL parameters</param>
    ''' <returns>clsDsPOSKitItemExclude</returns>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKitItemExclude
        Using tpc As New modPerformance.TraceObject()
            Dim strSQL As String
            Try
                '   Initialize SQL command string
                Const strSELECT As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                Dim hshParams As New List(Of String)

                '   Build WHERE clause based on parameters passed
                strSQL = strSELECT
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only String values switch to LIKE. Guid, Boolean, DateTime and DBNull values
                    ' still compare with "=".
                    If TypeOf spParam.Value Is String Then
                        ' The value is used as a LIKE pattern, so '%' and '_' in it act as
                        ' wildcards. For example, "AB%" for ProductCode matches every code that
                        ' starts with "AB".
                        hshParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' A DBNull value here gives "= @Name". Under SQL Server's default
                        ' ANSI_NULLS setting this matches no row, not the rows whose column is
                        ' NULL.
                        hshParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If hshParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(hshParams.ToArray, " AND ")
                End If


                '   Setup the connection/command objects within Using blocks to ensure disposal
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        '   Set CommandTimeout
                        scCommand.CommandTimeout = 5

                        '   Add parameters if provided
                        scCommand.Parameters.AddRange(aspParams)

                        '   Fill and return typed DataSet
                        '   We purposely do not use the SqlDataSource control or ODS objects
                        '   in order to utilize SqlParameters
                        Using sdaTableAdapter As New SqlDataAdapter(scCommand)
                            Dim dsType As New clsDsPOSKitItemExclude

                            '   Fill returns the number of rows affected (may be 0) and accepts a DataSet and a table name
                            sdaTableAdapter.Fill(dsType, "POSKitItemExclude")
                            Return dsType
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch eX As Threading.ThreadAbortException
                '   Do not treat as an error
                '   Why? This error is generated on OLV sort
                '   Wrap any existing exception on the stack.
                tpc.Exception(eX)
                Throw

            Catch ex As Exception
                '   Wrap any existing exception on the stack.
                tpc.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetRecord: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Return a strongly-typed DataRow. Return Nothing if no row found.
    ''' </summary>
    ''' <returns>clsDbPOSKitItemExclude.clsDrPOSKitItemExclude</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude
        Using tpc As New modPerformance.TraceObject()
            Dim drReturn As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude = Nothing
            Try
                '   Initialize SQL command string
                Dim strSELECT As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                '   Setup the command object within Using block to ensure disposal
                Using scCommand As New SqlCommand(strSELECT, scConnection)
                    '   Set CommandTimeout
                    scCommand.CommandTimeout = 5

                    ' There is no WHERE or ORDER BY here, so every row of the table is read and
                    ' only the first is kept, and SQL Server does not fix which row comes first.
                    ' Fill opens the supplied connection if it is closed and closes it again
                    ' afterwards; an already open connection is left open.
                    Using sdaTableAdapter As New SqlDataAdapter(scCommand)
                        Using dtTable = New clsDbPOSKitItemExclude.clsDtPOSKitItemExclude
                            '   DataAdapter.Fill() method returns the number of rows affected (0 if none) and accepts a DataTable
                            sdaTableAdapter.Fill(dtTable)

                            '   Return the first row, if any, as a strongly-typed DataRow
                            If dtTable.Rows.Count > 0 Then
                                ' The row is taken before the table's Using block ends. If the
                                ' table's rows were not of the typed row class, CType would throw
                                ' InvalidCastException, and the general Catch would wrap it.
                                drReturn = CType(dtTable.Rows(0), clsDbPOSKitItemExclude.clsDrPOSKitItemExclude)
                            End If
                        End Using
                    End Using
                End Using

            Catch eX As Threading.ThreadAbortException
                '   Do not treat as an error
                '   Why? Closing main form interrupts DB query
                '   Wrap any existing exception on the stack.
                tpc.Exception(eX)
                ' As in GetRecord, this Catch has to stay before the general one so the abort is
                ' not wrapped.
                Throw

            Catch ex As Exception
                '   Wrap any existing exception on the stack.
                tpc.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataRow: " &
                    "Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try

            '   If no DataRow, return nothing
            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Return a strongly-typed data row based on values in specified table based on the SqlParameters provided.
    ''' Return Nothing if no row returned.
    ''' </summary>
    ''' <param name="aspParams">SQL parameters</param>
    ''' <returns>clsDbPOSKitItemExclude.clsDrPOSKitItemExclude</returns>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude
        Using tpc As New modPerformance.TraceObject()
            Dim drReturn As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude = Nothing
            Try
                '   Initialize SQL command string
                Const strSELECT As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                Dim hshParams As New List(Of String)

                '   Build WHERE clause based on parameters passed
                Dim strSQL As String = strSELECT
                ' WHERE building works as in GetRecord. No parameters means the first row of the
                ' whole table. Several matching rows still give only the first, in no guaranteed
                ' order.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    hshParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If hshParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(hshParams.ToArray, " AND ")
                End If

                '   Setup the command object within a Using block to ensure disposal
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    '   Set CommandTimeout
                    scCommand.CommandTimeout = 5

                    '   Add parameters, if any
                    scCommand.Parameters.AddRange(aspParams)

                    ' The caller's parameters are attached here, so the same SqlParameter
                    ' instances cannot be passed to another call.
                    Using sdaTableAdapter As New SqlDataAdapter(scCommand)
                        Using dtTable = New clsDbPOSKitItemExclude.clsDtPOSKitItemExclude
                            '   DataAdapter.Fill() method returns the number of rows affected (0 if none) and accepts a DataTable
                            sdaTableAdapter.Fill(dtTable)

                            '   Return the first row, if any, as a strongly-typed DataRow
                            If dtTable.Rows.Count > 0 Then
                                drReturn = CType(dtTable.Rows(0), clsDbPOSKitItemExclude.clsDrPOSKitItemExclude)
                            End If
                        End Using
                    End Using
                End Using

            Catch eX As Threading.ThreadAbortException
                '   Do not treat as an error
                '   Why? Closing main form interrupts DB query
                '   Wrap any existing exception on the stack.
                tpc.Exception(eX)
                Throw

            Catch ex As Exception
                '   Wrap any existing exception on the stack.
                tpc.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataRow: " &
                    "Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try

            '   Return DataRow.
            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Return a strongly-typed data row based on values in specified table based on the SqlParameters provided using 'LIKE' instead of '=' if parameter is string.
    ''' Return Nothing if no row returned.
    ''' </summary>
    ''' <param name="aspParams">SQL parameters</param>
    ''' <returns>clsDbPOSKitItemExclude.clsDrPOSKitItemExclude</returns>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude
        Using tpc As New modPerformance.TraceObject()
            Dim drReturn As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude = Nothing
            Try
                '   Initialize SQL command string
                Const strSELECT As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                Dim hshParams As New List(Of String)

                '   Build WHERE clause based on parameters passed
                Dim strSQL As String = strSELECT
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The LIKE rule is the same as in GetRecordLike: string values become patterns
                    ' and all other values compare with "=".
                    If TypeOf spParam.Value Is String Then
                        hshParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        hshParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If hshParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(hshParams.ToArray, " AND ")
                End If

                '   Setup the command object within a Using block to ensure disposal
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    '   Set CommandTimeout
                    scCommand.CommandTimeout = 5

                    '   Add parameters, if any
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaTableAdapter As New SqlDataAdapter(scCommand)
                        Using dtTable = New clsDbPOSKitItemExclude.clsDtPOSKitItemExclude
                            '   DataAdapter.Fill() method returns the number of rows affected (0 if none) and accepts a DataTable
                            sdaTableAdapter.Fill(dtTable)

                            '   Return the first row, if any, as a strongly-typed DataRow
                            If dtTable.Rows.Count > 0 Then
                                drReturn = CType(dtTable.Rows(0), clsDbPOSKitItemExclude.clsDrPOSKitItemExclude)
                            End If
                        End Using
                    End Using
                End Using

            Catch eX As Threading.ThreadAbortException
                '   Do not treat as an error
                '   Why? Closing main form interrupts DB query
                '   Wrap any existing exception on the stack.
                tpc.Exception(eX)
                Throw

            Catch ex As Exception
                '   Wrap any existing exception on the stack.
                tpc.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataRow: " &
                    "Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try

            '   Return DataRow.
            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Return a strongly-typed data row for a primary key defined in the table.
    ''' Return Nothing if no row returned.
    ''' </summary>
    ''' <returns>clsDbPOSKitItemExclude.clsDrPOSKitItemExclude</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal guidPOSKitItemExcludeID As Guid) As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude
        Using tpc As New modPerformance.TraceObject()
            Dim drReturn As clsDbPOSKitItemExclude.clsDrPOSKitItemExclude = Nothing
            Try
                '   Initialize SQL command string
                Const strSELECT As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"

                '   Setup the command object within Using block to ensure disposal
                Using scCommand As New SqlCommand(strSELECT, scConnection)
                    '   Set CommandTimeout
                    scCommand.CommandTimeout = 5

                    '   Add primary key parameter
                    scCommand.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)

                    ' AddWithValue infers the uniqueidentifier type from the Guid. A key with no
                    ' matching row gives Nothing, not an exception.
                    Using sdaTableAdapter As New SqlDataAdapter(scCommand)
                        Using dtTable = New clsDbPOSKitItemExclude.clsDtPOSKitItemExclude
                            '   DataAdapter.Fill() method returns the number of rows affected (0 if none) and accepts a DataTable
                            sdaTableAdapter.Fill(dtTable)

                            '   Return the DataRow
                            '   There should be one row, return it if it's there
                            '   Note: The existence of more than one row is impossible because a unique
                            '   index has been placed on this column(s)
                            If dtTable.Rows.Count > 0 Then
                                ' The search is on the key column, so the first row is the only
                                ' row the caller can expect.
                                drReturn = CType(dtTable.Rows(0), clsDbPOSKitItemExclude.clsDrPOSKitItemExclude)
                            End If
                        End Using
                    End Using
                End Using

            Catch eX As Threading.ThreadAbortException
                '   Do not treat as an error
                '   Why? Closing main form interrupts DB query
                '   Wrap any existing exception on the stack.
                tpc.Exception(eX)
                Throw

            Catch ex As Exception
                '   Wrap any existing exception on the stack.
                tpc.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataRow: " &
                    "Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try

            '   Return DataRow.
            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Return a strongly-typed datatable.
    ''' </summary>
    ''' <returns>clsDbPOSKitItemExclude.clsDtPOSKitItemExclude</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDbPOSKitItemExclude.clsDtPOSKitItemExclude
        Using tpc As New modPerformance.TraceObject()
            Try
                '   Initialize SQL command string
                Dim strSELECT As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                '   Setup the command object within Using block to ensure disposal
                Using scCommand As New SqlCommand(strSELECT, scConnection)
                    '   Set CommandTimeout
                    scCommand.CommandTimeout = 5

                    Using sdaTableAdapter As New SqlDataAdapter(scCommand)
                        ' The table is not in a Using block because it is returned, and the caller
                        ' owns it from here on.
                        Dim dtTable As New clsDbPOSKitItemExclude.clsDtPOSKitItemExclude

                        '   DataAdapter.Fill() method returns the number of rows affected (0 if none) and accepts a DataTable
                        sdaTableAdapter.Fill(dtTable)

                        '   Return the DataTable
                        Return dtTable
                    End Using
                End Using

            Catch eX As Threading.ThreadAbortException
                '   Do not treat as an error
                '   Why? Closing main form interrupts DB query
                '   Wrap any existing exception on the stack.
                tpc.Exception(eX)
                Throw

            Catch ex As Exception
                '   Wrap any existing exception on the stack.
                tpc.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: " &
                    "Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Return a strongly-typed datatable sorted as specified.
    ''' </summary>
    ''' <returns>clsDbPOSKitItemExclude.clsDtPOSKitItemExclude</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDbPOSKitItemExclude.clsDtPOSKitItemExclude
        Using tpc As New modPerformance.TraceObject()
            Try
                '   Initialize SQL command string
                Dim strSELECT As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] ORDER BY " & ValidateOrderBy(strOrderBy)

                '   Setup the command object within Using block to ensure disposal
                Using scCommand As New SqlCommand(strSELECT, scConnection)
                    '   Set CommandTimeout
                    scCommand.CommandTimeout = 5

                    ' ValidateOrderBy runs while the SQL text is built, inside the Try. A rejected
                    ' sort string, including an empty one or Nothing, reaches the caller as an
                    ' ApplicationException that wraps the one ValidateOrderBy throws.
                    Using sdaTableAdapter As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDbPOSKitItemExclude.clsDtPOSKitItemExclude

                        '   DataAdapter.Fill() method returns the number of rows affected (0 if none) and accepts a DataTable
                        sdaTableAdapter.Fill(dtTable)

                        '   Return the DataTable
                        Return dtTable
                    End Using
                End Using

            Catch eX As Threading.ThreadAbortException
                '   Do not treat as an error
                '   Why? Closing main form interrupts DB query
                '   Wrap any existing exception on the stack.
                tpc.Exception(eX)
                Throw

            Catch ex As Exception
                '   Wrap any existing exception on the stack.
                tpc.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: " &
                    "Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Return a strongly-typed datatable.
    ''' </summary>
    ''' <returns>clsDbPOSKitItemExclude.clsDtPOSKitItemExclude</returns>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPOSKitItemExclude.clsDtPOSKitItemExclude
        Using tpc As New modPerformance.TraceObject()
            Try
                '   Initialize SQL command string
                Const strSELECT As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                Dim hshParams As New List(Of String)

                '   Build WHERE clause based on parameters passed
                Dim strSQL As String = strSELECT
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' An empty parameter list returns the whole table, the same as the
                    ' single-argument overload.
                    hshParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If hshParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(hshParams.ToArray, " AND ")
                End If

                '   Setup the command object within a Using block to ensure disposal
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    '   Set CommandTimeout
                    scCommand.CommandTimeout = 5

                    '   Add parameters if provided
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaTableAdapter As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDbPOSKitItemExclude.clsDtPOSKitItemExclude

                        '   DataAdapter.Fill() method returns the number of rows affected (0 if none) and accepts a DataTable
                        sdaTableAdapter.Fill(dtTable)

                        '   Return the DataTable
                        Return dtTable
                    End Using
                End Using

            Catch eX As Threading.ThreadAbortException
                '   Do not treat as an error
                '   Why? Closing main form interrupts DB query
                '   Wrap any existing exception on the stack.
                tpc.Exception(eX)
                Throw

            Catch ex As Exception
                '   Wrap any existing exception on the stack.
                tpc.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: " &
                    "Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)


            End Try
        End Using
    End Function

    ''' <summary>
    ''' Return a strongly-typed datatable sorted as specified.
    ''' </summary>
    ''' <returns>clsDbPOSKitItemExclude.clsDtPOSKitItemExclude</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPOSKitItemExclude.clsDtPOSKitItemExclude
        Using tpc As New modPerformance.TraceObject()
            Try
                '   Initialize SQL command string
                Const strSELECT As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                Dim hshParams As New List(Of String)

                '   Build WHERE clause based on parameters passed
                Dim strSQL As String = strSELECT
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    hshParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If hshParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(hshParams.ToArray, " AND ")
                End If

                ' ORDER BY must follow the WHERE clause, so it is appended only after the
                ' conditions. Unlike the filter values, strOrderBy is concatenated into the SQL
                ' text. ValidateOrderBy limits it to this table's column names, each with an
                ' optional ASC or DESC.
                strSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)

                '   Setup the command object within a Using block to ensure disposal
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    '   Set CommandTimeout
                    scCommand.CommandTimeout = 5

                    '   Add parameters if provided
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaTableAdapter As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDbPOSKitItemExclude.clsDtPOSKitItemExclude

                        '   DataAdapter.Fill() method returns the number of rows affected (0 if none) and accepts a DataTable
                        sdaTableAdapter.Fill(dtTable)

                        '   Return the DataTable
                        Return dtTable
                    End Using
                End Using

            Catch eX As Threading.ThreadAbortException
                '   Do not treat as an error
                '   Why? Closing main form interrupts DB query
                '   Wrap any existing exception on the stack.
                tpc.Exception(eX)
                Throw

            Catch ex As Exception
                '   Wrap any existing exception on the stack.
                tpc.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: " &
                    "Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)


            End Try
        End Using
    End Function

    ''' <summary>
    ''' Return a strongly-typed datatable.
    ''' </summary>
    ''' <returns>clsDbPOSKitItemExclude.clsDtPOSKitItemExclude</returns>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPOSKitItemExclude.clsDtPOSKitItemExclude
        Using tpc As New modPerformance.TraceObject()
            Try
                '   Initialize SQL command string
                Const strSELECT As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                Dim hshParams As New List(Of String)

                '   Build WHERE clause based on parameters passed
                Dim strSQL As String = strSELECT
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only String values become LIKE patterns. For example, "%12" for ProductCode
                    ' matches codes ending in "12", while a Guid for POSKitItemID still needs an
                    ' exact match.
                    If TypeOf spParam.Value Is String Then
                        hshParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        hshParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If hshParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(hshParams.ToArray, " AND ")
                End If

                '   Setup the command object within a Using block to ensure disposal
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    '   Set CommandTimeout
                    scCommand.CommandTimeout = 5

                    '   Add parameters if provided
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaTableAdapter As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDbPOSKitItemExclude.clsDtPOSKitItemExclude

                        '   DataAdapter.Fill() method returns the number of rows affected (0 if none) and accepts a DataTable
                        sdaTableAdapter.Fill(dtTable)

                        '   Return the DataTable
                        Return dtTable
                    End Using
                End Using

            Catch eX As Threading.ThreadAbortException
                '   Do not treat as an error
                '   Why? Closing main form interrupts DB query
                '   Wrap any existing exception on the stack.
                tpc.Exception(eX)
                Throw

            Catch ex As Exception
                '   Wrap any existing exception on the stack.
                tpc.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: " &
                    "Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)


            End Try
        End Using
    End Function

    ''' <summary>
    ''' Return a strongly-typed datatable sorted as specified.
    ''' </summary>
    ''' <returns>clsDbPOSKitItemExclude.clsDtPOSKitItemExclude</returns>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPOSKitItemExclude.clsDtPOSKitItemExclude
        Using tpc As New modPerformance.TraceObject()
            Try
                '   Initialize SQL command string
                Const strSELECT As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                Dim hshParams As New List(Of String)

                '   Build WHERE clause based on parameters passed
                Dim strSQL As String = strSELECT
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The filters and patterns follow the same rules as GetDataTableLike, with the
                    ' sort appended after the WHERE clause.
                    If TypeOf spParam.Value Is String Then
                        hshParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        hshParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If hshParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(hshParams.ToArray, " AND ")
                End If

                '   Add ORDER BY
                strSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)

                '   Setup the command object within a Using block to ensure disposal
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    '   Set CommandTimeout
                    scCommand.CommandTimeout = 5

                    '   Add parameters if provided
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaTableAdapter As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDbPOSKitItemExclude.clsDtPOSKitItemExclude

                        '   DataAdapter.Fill() method returns the number of rows affected (0 if none) and accepts a DataTable
                        sdaTableAdapter.Fill(dtTable)

                        '   Return the DataTable
                        Return dtTable
                    End Using
                End Using

            Catch eX As Threading.ThreadAbortException
                '   Do not treat as an error
                '   Why? Closing main form interrupts DB query
                '   Wrap any existing exception on the stack.
                tpc.Exception(eX)
                Throw

            Catch ex As Exception
                '   Wrap any existing exception on the stack.
                tpc.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: " &
                    "Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)


            End Try
        End Using
    End Function

    ''' <summary>
    ''' Allow only columns of this table, each optionally followed by ASC or DESC, in an ORDER BY clause.
    ''' </summary>
    Private Shared Function ValidateOrderBy(ByVal strOrderBy As String) As String
        ' These are the only column names accepted. The list must stay in step with the SELECT
        ' lists if a column is added or renamed.
        Dim astrColumns() As String = {"POSKitItemExcludeID", "POSKitItemID", "ProductCode", "POSKitItemExcludeIsActive", "POSKitItemExcludeCreated", "POSKitItemExcludeModified"}
        ' Nothing becomes "", which splits into one empty part and is rejected below. An empty
        ' sort string therefore throws instead of producing "ORDER BY " with nothing after it. A
        ' trailing comma, as in "ProductCode,", also leaves an empty part and throws.
        For Each strPart As String In If(strOrderBy, "").Split(","c)
            ' Only spaces separate words. A tab between column and direction keeps them as one
            ' word, which then fails the column check. For example, "ProductCode DESC,
            ' [POSKitItemID]" splits into the parts ["ProductCode", "DESC"] and
            ' ["[POSKitItemID]"].
            Dim astrWords() As String = strPart.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            ' Each part must be one listed column, in any letter case and optionally in square
            ' brackets, followed by at most ASC or DESC in any case. For example, "productcode
            ' desc" passes, while "ProductCode DESC NULLS" (three words) and "Price" (not a
            ' column) fail.
            If astrWords.Length < 1 OrElse astrWords.Length > 2 OrElse
                Not astrColumns.Contains(astrWords(0).Trim("["c, "]"c), StringComparer.OrdinalIgnoreCase) OrElse
                (astrWords.Length = 2 AndAlso Not {"ASC", "DESC"}.Contains(astrWords(1).ToUpperInvariant())) Then
                ' The exception is caught by the calling method's general Catch and rethrown
                ' wrapped, with the rejected text kept in the message.
                Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
            End If
        Next
        ' The caller's string is returned exactly as given, with brackets, letter case and spacing
        ' unchanged. Only the check above stands between it and the SQL text.
        Return strOrderBy
    End Function


End Class
