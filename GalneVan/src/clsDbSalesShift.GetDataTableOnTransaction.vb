' Reads rows of the SalesShift table through a connection and transaction supplied by the caller,
' and returns them as one typed row, a typed table or a typed data set. Each read method builds a
' fixed seven-column SELECT. It may add a WHERE clause, taken from the record ID or from
' SqlParameter names, and an ORDER BY produced by BuildOrderBy. It then runs the query through a
' SqlDataAdapter with a 60-second timeout. Sort text from callers never enters the SQL directly,
' because BuildOrderBy checks each term against astrSortColumns and rewrites it. Each method
' traces through a TraceObject, rethrows a ThreadAbortException unchanged, and wraps any other
' failure in an ApplicationException whose inner exception is the original, including validation
' errors thrown inside the Try.
Partial Public NotInheritable Class clsDbSalesShift

    ''' <summary>
    ''' Looks up one shift by its ID and returns the first matching row as a typed row, or Nothing
    ''' when no row has that ID. stTransaction may be Nothing for a read outside a transaction. When
    ''' a transaction is passed, the connection it belongs to is already open.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, lngfldSalesShiftID As Long) As clsDrSalesShift
        ' The trace object lives for the whole call and receives every caught exception before
        ' that exception is rethrown or wrapped.
        Using tClass = New TraceObject
            ' Stays Nothing unless the query returns at least one row, which lets the caller tell
            ' "not found" apart from a result.
            Dim drDataRow As clsDrSalesShift = Nothing

            Try
                Dim strSQL As String
                strSQL = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], " _
                       & "[fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift] " _
                       & "WHERE [fldSalesShiftID] = @fldSalesShiftID"
                ' SqlClient requires the command to carry the transaction whenever the connection
                ' has a pending local transaction. Without it the command would fail instead of
                ' reading inside that transaction.
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' Sixty seconds, twice the SqlCommand default of 30, before the read gives up
                    ' with a timeout exception that the Catch below wraps.
                    cmdCommand.CommandTimeout = 60
                    ' The ID is sent as a parameter, so its value never becomes part of the SQL
                    ' text. AddWithValue infers bigint from the Long.
                    cmdCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                    Using daDataAdaptor As New SqlClient.SqlDataAdapter(cmdCommand)
                        Using dtDataTable As New clsDtSalesShift
                            ' Fill opens a closed connection and closes it again afterwards, and
                            ' leaves an already open connection open. The rows are loaded into the
                            ' typed table, and the cast below depends on that table's row type.
                            daDataAdaptor.Fill(dtDataTable)
                            ' An empty result leaves drDataRow as Nothing. If several rows
                            ' matched, only the first is kept.
                            If dtDataTable.Rows.Count > 0 Then
                                ' The cast relies on clsDtSalesShift creating its rows as
                                ' clsDrSalesShift. A row of any other type would raise
                                ' InvalidCastException, which the Catch below wraps.
                                drDataRow = CType(dtDataTable.Rows(0), clsDrSalesShift)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                ' Thread aborts are traced but rethrown as they are, not wrapped, so the abort
                ' keeps propagating as a ThreadAbortException.
                tClass.Exception(ex1)
                Throw
            Catch ex As Exception
                tClass.Exception(ex)
                ' Any other failure reaches the caller as an ApplicationException that names this
                ' method and the table, with the original kept as InnerException. This covers SQL
                ' errors, timeouts and the cast above.
                Throw New ApplicationException("clsDbSalesShift.GetDataRow: Error retrieving data from table ""SalesShift"": " _
                    + ex.Message, ex)
            End Try

            ' Reached only when no exception escaped the Try.
            Return drDataRow
        End Using
    End Function

    ''' <summary>
    ''' Returns every row of SalesShift as a new typed table, unfiltered and in no guaranteed order.
    ''' The result is an empty table, not Nothing, when SalesShift has no rows.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As clsDtSalesShift
        Using tClass = New TraceObject
            Dim dtDataTable As clsDtSalesShift

            Try
                Dim strSQL As String
                strSQL = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], " _
                       & "[fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    Using daDataAdaptor As New SqlClient.SqlDataAdapter(cmdCommand)
                        ' The table is created inside the Try, and every path to the Return below
                        ' passes through this assignment, so a returned value is never Nothing.
                        dtDataTable = New clsDtSalesShift
                        daDataAdaptor.Fill(dtDataTable)
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                tClass.Exception(ex1)
                Throw
            Catch ex As Exception
                tClass.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " _
                    + ex.Message, ex)
            End Try

            Return dtDataTable
        End Using
    End Function

    ''' <summary>
    ''' Same as the unfiltered GetDataTable, but sorted by strOrderBy. strOrderBy must name one or
    ''' more columns of this table in a form BuildOrderBy accepts, for example
    ''' "fldSalesShiftOpenDate DESC".
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As clsDtSalesShift
        Using tClass = New TraceObject
            Dim dtDataTable As clsDtSalesShift

            Try
                Dim strSQL As String
                ' Validation runs before any SQL is built. A sort that is invalid, empty or
                ' Nothing throws an ArgumentException, which the Catch below turns into an
                ' ApplicationException, and the database is never contacted.
                strOrderBy = BuildOrderBy(strOrderBy)
                ' Only the rewritten order string from BuildOrderBy is joined into the SQL; the
                ' caller's raw text never is.
                strSQL = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], " _
                       & "[fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift] " _
                       & "ORDER BY " & strOrderBy
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    Using daDataAdaptor As New SqlClient.SqlDataAdapter(cmdCommand)
                        dtDataTable = New clsDtSalesShift
                        daDataAdaptor.Fill(dtDataTable)
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                tClass.Exception(ex1)
                Throw
            Catch ex As Exception
                tClass.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " _
                    + ex.Message, ex)
            End Try

            Return dtDataTable
        End Using
    End Function

    Friend Shared Function GetDataTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSalesShift
        Using tClass = New TraceObject
            Dim dtDataTable As clsDtSalesShift

            Try
                Dim strSQL As String
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], " _
                       & "[fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] " _
                       & "FROM [SalesShift]"
                ' The WHERE text is built from the parameter names only. The values travel
                ' separately, once the parameters are attached to the command below.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' The name is reused verbatim as the placeholder in the SQL text, so it must
                    ' start with '@'. Otherwise this throws, and the Catch below wraps it in an
                    ' ApplicationException naming the table.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Trim strips '@' from both ends of the name, so "@fldSalesShiftNote"
                        ' becomes the column [fldSalesShiftNote]. That column must exist, or SQL
                        ' Server rejects the query and the error is wrapped below.
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Skipped for an empty ParamArray, which leaves an unfiltered SELECT.
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    ' The caller's parameter objects are attached with their own types and values.
                    ' Their names must match the placeholders written into the WHERE text above.
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daDataAdaptor As New SqlClient.SqlDataAdapter(cmdCommand)
                        dtDataTable = New clsDtSalesShift
                        daDataAdaptor.Fill(dtDataTable)
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                tClass.Exception(ex1)
                Throw
            Catch ex As Exception
                tClass.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " _
                    + ex.Message, ex)
            End Try

            Return dtDataTable
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter of the ParamArray GetDataTable with the validated sort of
    ''' GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSalesShift
        Using tClass = New TraceObject
            Dim dtDataTable As clsDtSalesShift

            Try
                Dim strSQL As String
                ' The sort is validated first, so a bad sort throws before any parameter name is
                ' checked.
                strOrderBy = BuildOrderBy(strOrderBy)
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], " _
                       & "[fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] " _
                       & "FROM [SalesShift]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' Appended after the WHERE clause because SQL requires WHERE to come before ORDER
                ' BY. With no parameters the text is just the SELECT followed by ORDER BY.
                strSQL &= " ORDER BY " & strOrderBy
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daDataAdaptor As New SqlClient.SqlDataAdapter(cmdCommand)
                        dtDataTable = New clsDtSalesShift
                        daDataAdaptor.Fill(dtDataTable)
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                tClass.Exception(ex1)
                Throw
            Catch ex As Exception
                tClass.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " _
                    + ex.Message, ex)
            End Try

            Return dtDataTable
        End Using
    End Function

    ''' <summary>
    ''' Like the ParamArray GetDataTable, except that string-valued parameters are matched with
    ''' LIKE, so '%' and '_' in the value act as wildcards. All other values, including Nothing and
    ''' DBNull, still use '='.
    ''' </summary>
    Friend Shared Function GetDataTableLike(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSalesShift
        Using tClass = New TraceObject
            Dim dtDataTable As clsDtSalesShift

            Try
                Dim strSQL As String
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], " _
                       & "[fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] " _
                       & "FROM [SalesShift]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' The choice depends on the runtime type of the value, not on the
                        ' parameter's SqlDbType. A string value "PC%" on
                        ' "@fldSalesShiftComputerName" gives "[fldSalesShiftComputerName] LIKE
                        ' @fldSalesShiftComputerName", which matches every name starting with
                        ' "PC".
                        If TypeOf spParam.Value Is String Then
                            lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                        Else
                            lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daDataAdaptor As New SqlClient.SqlDataAdapter(cmdCommand)
                        dtDataTable = New clsDtSalesShift
                        daDataAdaptor.Fill(dtDataTable)
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                tClass.Exception(ex1)
                Throw
            Catch ex As Exception
                tClass.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " _
                    + ex.Message, ex)
            End Try

            Return dtDataTable
        End Using
    End Function

    ''' <summary>
    ''' LIKE filtering as in GetDataTableLike, followed by the validated ORDER BY from BuildOrderBy.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSalesShift
        Using tClass = New TraceObject
            Dim dtDataTable As clsDtSalesShift

            Try
                Dim strSQL As String
                strOrderBy = BuildOrderBy(strOrderBy)
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], " _
                       & "[fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] " _
                       & "FROM [SalesShift]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' String values become LIKE patterns here as well, and the caller supplies
                        ' any wildcards.
                        If TypeOf spParam.Value Is String Then
                            lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                        Else
                            lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                strSQL &= " ORDER BY " & strOrderBy
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daDataAdaptor As New SqlClient.SqlDataAdapter(cmdCommand)
                        dtDataTable = New clsDtSalesShift
                        daDataAdaptor.Fill(dtDataTable)
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                tClass.Exception(ex1)
                Throw
            Catch ex As Exception
                tClass.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " _
                    + ex.Message, ex)
            End Try

            Return dtDataTable
        End Using
    End Function

    ''' <summary>
    ''' Same query as GetDataRow, but returns the whole typed table, which is empty rather than
    ''' Nothing when the ID is not found.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, lngfldSalesShiftID As Long) As clsDtSalesShift
        Using tClass = New TraceObject
            Dim dtDataTable As clsDtSalesShift

            Try
                Dim strSQL As String
                strSQL = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], " _
                       & "[fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift] " _
                       & "WHERE [fldSalesShiftID] = @fldSalesShiftID"
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                    Using daDataAdaptor As New SqlClient.SqlDataAdapter(cmdCommand)
                        dtDataTable = New clsDtSalesShift
                        daDataAdaptor.Fill(dtDataTable)
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                tClass.Exception(ex1)
                Throw
            Catch ex As Exception
                tClass.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " _
                    + ex.Message, ex)
            End Try

            Return dtDataTable
        End Using
    End Function

    ''' <summary>
    ''' ID lookup with a validated sort. The ORDER BY only changes the result when more than one row
    ''' carries the ID.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, lngfldSalesShiftID As Long) As clsDtSalesShift
        Using tClass = New TraceObject
            Dim dtDataTable As clsDtSalesShift

            Try
                Dim strSQL As String
                strOrderBy = BuildOrderBy(strOrderBy)
                strSQL = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], " _
                       & "[fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift] " _
                       & "WHERE [fldSalesShiftID] = @fldSalesShiftID ORDER BY " & strOrderBy
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                    Using daDataAdaptor As New SqlClient.SqlDataAdapter(cmdCommand)
                        dtDataTable = New clsDtSalesShift
                        daDataAdaptor.Fill(dtDataTable)
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                tClass.Exception(ex1)
                Throw
            Catch ex As Exception
                tClass.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " _
                    + ex.Message, ex)
            End Try

            Return dtDataTable
        End Using
    End Function

    ''' <summary>
    ''' Data-set counterpart of the unfiltered GetDataTable. The rows are loaded into a new
    ''' clsDsSalesShift instead of a standalone table.
    ''' </summary>
    Friend Shared Function GetDataSet(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As clsDsSalesShift
        Using tClass = New TraceObject
            Dim dsDataSet As clsDsSalesShift

            Try
                Dim strSQL As String
                strSQL = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], " _
                       & "[fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    Using daDataAdaptor As New SqlClient.SqlDataAdapter(cmdCommand)
                        dsDataSet = New clsDsSalesShift
                        ' Fill targets the data-set table named "SalesShift" and creates it if the
                        ' data set has no table of that name. This name must therefore match the
                        ' typed data set's table for that table's schema to be used.
                        daDataAdaptor.Fill(dsDataSet, "SalesShift")
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                tClass.Exception(ex1)
                Throw
            Catch ex As Exception
                tClass.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " _
                    + ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' Sorted data-set read. The order string goes through BuildOrderBy exactly as in
    ''' GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As clsDsSalesShift
        Using tClass = New TraceObject
            Dim dsDataSet As clsDsSalesShift

            Try
                Dim strSQL As String
                strOrderBy = BuildOrderBy(strOrderBy)
                strSQL = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], " _
                       & "[fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift] " _
                       & "ORDER BY " & strOrderBy
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    Using daDataAdaptor As New SqlClient.SqlDataAdapter(cmdCommand)
                        dsDataSet = New clsDsSalesShift
                        daDataAdaptor.Fill(dsDataSet, "SalesShift")
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                tClass.Exception(ex1)
                Throw
            Catch ex As Exception
                tClass.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " _
                    + ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' Equality-filtered data-set read. Parameter names become column names as in the ParamArray
    ''' GetDataTable.
    ''' </summary>
    Friend Shared Function GetDataSet(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSalesShift
        Using tClass = New TraceObject
            Dim dsDataSet As clsDsSalesShift

            Try
                Dim strSQL As String
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], " _
                       & "[fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] " _
                       & "FROM [SalesShift]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daDataAdaptor As New SqlClient.SqlDataAdapter(cmdCommand)
                        dsDataSet = New clsDsSalesShift
                        daDataAdaptor.Fill(dsDataSet, "SalesShift")
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                tClass.Exception(ex1)
                Throw
            Catch ex As Exception
                tClass.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " _
                    + ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' Equality filter plus validated sort, loaded into a data set.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSalesShift
        Using tClass = New TraceObject
            Dim dsDataSet As clsDsSalesShift

            Try
                Dim strSQL As String
                strOrderBy = BuildOrderBy(strOrderBy)
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], " _
                       & "[fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] " _
                       & "FROM [SalesShift]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                strSQL &= " ORDER BY " & strOrderBy
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daDataAdaptor As New SqlClient.SqlDataAdapter(cmdCommand)
                        dsDataSet = New clsDsSalesShift
                        daDataAdaptor.Fill(dsDataSet, "SalesShift")
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                tClass.Exception(ex1)
                Throw
            Catch ex As Exception
                tClass.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " _
                    + ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' Data-set read that matches string values with LIKE and all other values with '='. No sort is
    ''' applied.
    ''' </summary>
    Friend Shared Function GetDataSetLike(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSalesShift
        Using tClass = New TraceObject
            Dim dsDataSet As clsDsSalesShift

            Try
                Dim strSQL As String
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], " _
                       & "[fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] " _
                       & "FROM [SalesShift]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        If TypeOf spParam.Value Is String Then
                            lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                        Else
                            lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daDataAdaptor As New SqlClient.SqlDataAdapter(cmdCommand)
                        dsDataSet = New clsDsSalesShift
                        daDataAdaptor.Fill(dsDataSet, "SalesShift")
                    End Using
                End Using
            Catch ex1 As Threading.ThreadAbortException
                tClass.Exception(ex1)
                Throw
            Catch ex As Exception
                tClass.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " _
                    + ex.Message, ex)
            End Try

            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' Whitelist of sortable columns, in the order they are selected. BuildOrderBy emits the
    ''' spelling stored here, not the caller's, so a column added to the SELECT lists is not
    ''' sortable until it is also added here.
    ''' </summary>
    Private Shared ReadOnly astrSortColumns() As String = {"fldSalesShiftID", "fldSalesShiftOpenDate", "fldSalesShiftCloseDate",
        "fldSalesShiftClosed", "fldSalesShiftComputerName", "fldSalesShiftNote", "fldSalesShiftExported"}

    ''' <summary>
    ''' Turns a caller's comma-separated sort list into ORDER BY text built only from whitelisted
    ''' column names and ASC or DESC. A term is one column, optionally prefixed by "SalesShift." or
    ''' "[SalesShift]." and optionally bracketed, then an optional direction. For example,
    ''' "salesshift.[fldSalesShiftNote] desc, fldSalesShiftID" becomes "[fldSalesShiftNote] DESC,
    ''' [fldSalesShiftID]". Any failing term throws ArgumentException quoting the whole input.
    ''' </summary>
    Private Shared Function BuildOrderBy(strOrderBy As String) As String
        Dim lstTerms As New List(Of String)
        ' Nothing is treated as an empty string, which splits into one empty term and then fails
        ' the part count below. An empty sort or a trailing comma such as "fldSalesShiftID," is
        ' therefore rejected.
        For Each strTerm As String In If(strOrderBy, String.Empty).Split(","c)
            ' Splitting on spaces, tabs and line breaks, with empty entries removed, tolerates
            ' extra whitespace, so "  fldSalesShiftID   DESC " yields exactly two parts.
            Dim astrParts() As String = strTerm.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            ' Zero parts means an empty term. Three or more means something beyond a column and a
            ' direction, such as "fldSalesShiftID DESC NULLS". Both are refused.
            If astrParts.Length < 1 OrElse astrParts.Length > 2 Then
                Throw New ArgumentException("Invalid sort order: " & strOrderBy)
            End If
            Dim strColumn As String = astrParts(0)
            ' At most one table prefix is removed, matched regardless of case. Any other
            ' qualifier, such as a schema name, leaves a name that fails the whitelist.
            For Each strPrefix As String In {"[SalesShift].", "SalesShift."}
                If strColumn.StartsWith(strPrefix, StringComparison.OrdinalIgnoreCase) Then
                    strColumn = strColumn.Substring(strPrefix.Length)
                    Exit For
                End If
            Next
            ' One pair of surrounding brackets is removed, so "[fldSalesShiftID]" and
            ' "fldSalesShiftID" compare the same. "[]" becomes an empty name, which then fails the
            ' whitelist.
            If strColumn.Length >= 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then
                strColumn = strColumn.Substring(1, strColumn.Length - 2)
            End If
            ' Copied into its own local so the lambda below captures it.
            Dim strName As String = strColumn
            ' The lookup ignores case, so "FLDSALESSHIFTID" matches, and strMatch takes the
            ' whitelist's spelling. An unknown name returns Nothing.
            Dim strMatch As String = Array.Find(astrSortColumns, Function(s) String.Equals(s, strName, StringComparison.OrdinalIgnoreCase))
            If strMatch Is Nothing Then
                Throw New ArgumentException("Invalid sort order: " & strOrderBy)
            End If
            ' A term without a direction gets none, leaving SQL Server's default ascending order.
            Dim strDirection As String = String.Empty
            ' The second part may only be ASC or DESC, in any letter case, and is rewritten in
            ' upper case.
            If astrParts.Length = 2 Then
                If String.Equals(astrParts(1), "ASC", StringComparison.OrdinalIgnoreCase) Then
                    strDirection = " ASC"
                ElseIf String.Equals(astrParts(1), "DESC", StringComparison.OrdinalIgnoreCase) Then
                    strDirection = " DESC"
                Else
                    Throw New ArgumentException("Invalid sort order: " & strOrderBy)
                End If
            End If
            ' Built only from the whitelisted name and a fixed direction, so no character of the
            ' caller's text reaches the SQL.
            lstTerms.Add("[" & strMatch & "]" & strDirection)
        Next
        ' Terms keep the caller's order, which sets sort priority. Duplicates are not removed
        ' here, so "fldSalesShiftID, fldSalesShiftID" gives "[fldSalesShiftID],
        ' [fldSalesShiftID]".
        Return Join(lstTerms.ToArray, ", ")
    End Function

End Class
