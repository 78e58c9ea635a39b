' Runs read-only SELECT queries against the SaleProductRefunds table and returns the four columns
' SaleProductRefundID, SaleID, SaleProductID and RefundReason. Results come back either as a
' clsDtSaleProductRefunds table or inside a clsDsSaleProductRefunds set under the table name
' "SaleProductRefunds". Each method builds one SQL string, opens its own connection from
' g_strConnectionString, fills the result through a SqlDataAdapter with a 60-second timeout, and
' disposes connection, command and adapter before returning. The variants differ only in filtering
' (none, a fixed SaleProductRefundID match, equality per SqlParameter, or LIKE for string-valued
' parameters) and in whether an ORDER BY is appended. Every method reports exceptions to a
' modPerformance.TraceObject and rethrows them, so a caller gets either a filled result or an
' exception, never Nothing.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSaleProductRefunds

    Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtSaleProductRefunds
        ' The trace object spans the whole call, including the Return, and receives any exception
        ' before it propagates.
        Using objTrace As New modPerformance.TraceObject

            Dim oSaleProductRefunds As clsDtSaleProductRefunds

            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                For Each spParam As SqlParameter In aspParams
                    ' Names are checked before any connection is opened. Because this Throw sits
                    ' inside the Try, the general Catch below wraps this exception a second time.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Trim strips '@' from both ends of the name, so the parameter name minus
                        ' '@' must equal a real column name. For example, "@RefundReason" becomes
                        ' "[RefundReason] = @RefundReason".
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' Conditions are joined with AND, so a row must satisfy every parameter to be
                ' returned.
                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' With a Nothing or empty strOrderBy, "(SELECT NULL)" keeps the ORDER BY clause
                ' valid without imposing any order. Otherwise the text must be a valid ORDER BY
                ' list, for example "[SaleID] DESC".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    ' The connection is opened before Fill. An adapter given an already-open
                    ' connection leaves it open, so the Close and the Using below are what release
                    ' it.
                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSql, scnConnection)

                        ' Raises the command timeout from the 30-second default to 60 seconds.
                        scmCommand.CommandTimeout = 60

                        ' The caller's own SqlParameter objects are attached here, so the
                        ' placeholders written into the WHERE clause always match the supplied
                        ' names. SqlParameterCollection rejects a parameter already held by
                        ' another collection, so each call needs fresh parameter objects.
                        scmCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)

                            ' The typed table is created just before Fill, and the adapter maps
                            ' the selected columns onto it by column name.
                            oSaleProductRefunds = New clsDtSaleProductRefunds

                            sdaDataAdaptor.Fill(oSaleProductRefunds)

                        End Using
                    End Using

                    scnConnection.Close()

                End Using
            Catch exThread As Threading.ThreadAbortException

                ' A thread abort is traced and rethrown unchanged rather than being wrapped in an
                ' ApplicationException.
                objTrace.Exception(exThread)

                Throw

            Catch exError As Exception

                objTrace.Exception(exError)

                ' Any other failure, including the missing-'@' check above, is wrapped with the
                ' table name and the original message. The original exception is kept as
                ' InnerException.
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data from table ""SaleProductRefunds"": " & exError.Message, exError)

            End Try

            ' Reached only when Fill completed, because both Catch blocks rethrow, so the result
            ' is always assigned here.
            Return oSaleProductRefunds
        End Using
    End Function

    Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtSaleProductRefunds
        Using objTrace As New modPerformance.TraceObject

            Dim oSaleProductRefunds As clsDtSaleProductRefunds

            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' The type test looks at the value itself. Nothing, DBNull and numeric
                        ' values all fall to "=", and under the default ANSI null handling a
                        ' DBNull compared with "=" matches no rows.
                        If TypeOf spParam.Value Is String Then
                            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                        Else
                            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next

                ' When no parameters are given, the query returns the whole table.
                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' From here on the steps match the equality variant: one connection per call, a
                ' 60-second timeout and a typed table filled by the adapter.
                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSql, scnConnection)

                        scmCommand.CommandTimeout = 60

                        ' The same parameter objects supply both the LIKE patterns and the
                        ' equality values, so names in the SQL and in the collection cannot
                        ' diverge.
                        scmCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)

                            oSaleProductRefunds = New clsDtSaleProductRefunds

                            sdaDataAdaptor.Fill(oSaleProductRefunds)

                        End Using
                    End Using

                    scnConnection.Close()

                End Using
            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)

                Throw

            Catch exError As Exception

                objTrace.Exception(exError)

                ' The failure message is built the same way as in the other table-returning
                ' methods and keeps the original exception as InnerException.
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data from table ""SaleProductRefunds"": " & exError.Message, exError)

            End Try

            Return oSaleProductRefunds
        End Using
    End Function

    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtSaleProductRefunds
        Using objTrace As New modPerformance.TraceObject

            Dim oSaleProductRefunds As clsDtSaleProductRefunds

            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' String values become LIKE conditions and all other values become
                        ' equality conditions, decided per parameter, so both kinds can be mixed
                        ' in one call.
                        If TypeOf spParam.Value Is String Then
                            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                        Else
                            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next

                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' ORDER BY is appended after WHERE, which is the order T-SQL requires. An empty
                ' strOrderBy falls back to "(SELECT NULL)".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSql, scnConnection)

                        scmCommand.CommandTimeout = 60

                        ' Parameters are added only after the SQL text is complete, and they are
                        ' the same objects used to build the WHERE clause.
                        scmCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)

                            oSaleProductRefunds = New clsDtSaleProductRefunds

                            sdaDataAdaptor.Fill(oSaleProductRefunds)

                        End Using
                    End Using

                    scnConnection.Close()

                End Using
            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)

                Throw

            Catch exError As Exception

                objTrace.Exception(exError)

                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data from table ""SaleProductRefunds"": " & exError.Message, exError)

            End Try

            Return oSaleProductRefunds
        End Using
    End Function

    ''' <summary>
    ''' Looks up rows by SaleProductRefundID using a fixed query text. If nothing matches, the
    ''' returned table is empty rather than Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(intSaleProductRefundID As Integer) As clsDtSaleProductRefunds
        Using objTrace As New modPerformance.TraceObject

            Dim oSaleProductRefunds As clsDtSaleProductRefunds

            Try
                ' The filter is hard-coded, so only the ID value varies between calls and no
                ' caller-supplied text enters the SQL.
                Dim strSql As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds] WHERE [SaleProductRefundID] = @SaleProductRefundID"

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSql, scnConnection)

                        scmCommand.CommandTimeout = 60

                        ' AddWithValue infers the SQL type from the Integer argument, so the
                        ' parameter is sent as an int.
                        scmCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

                        Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)

                            oSaleProductRefunds = New clsDtSaleProductRefunds

                            sdaDataAdaptor.Fill(oSaleProductRefunds)

                        End Using
                    End Using

                    scnConnection.Close()

                End Using
            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)

                Throw

            Catch exError As Exception

                objTrace.Exception(exError)

                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data from table ""SaleProductRefunds"": " & exError.Message, exError)

            End Try

            Return oSaleProductRefunds
        End Using
    End Function

    ''' <summary>
    ''' This is the ID-lookup query with an ORDER BY appended, which only matters if more than one
    ''' row carries the ID. Calling GetDataTableSort with an Integer second argument selects this
    ''' overload rather than the ParamArray one.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, intSaleProductRefundID As Integer) As clsDtSaleProductRefunds
        Using objTrace As New modPerformance.TraceObject

            Dim oSaleProductRefunds As clsDtSaleProductRefunds

            Try
                ' The ORDER BY text is concatenated after the fixed WHERE clause. An empty or
                ' Nothing strOrderBy yields "ORDER BY (SELECT NULL)".
                Dim strSql As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds] WHERE [SaleProductRefundID] = @SaleProductRefundID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSql, scnConnection)

                        scmCommand.CommandTimeout = 60

                        ' Only the ID is parameterised here. The ordering text is not a parameter,
                        ' because it is already part of the command text.
                        scmCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

                        Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)

                            oSaleProductRefunds = New clsDtSaleProductRefunds

                            sdaDataAdaptor.Fill(oSaleProductRefunds)

                        End Using
                    End Using

                    scnConnection.Close()

                End Using
            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)

                Throw

            Catch exError As Exception

                objTrace.Exception(exError)

                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data from table ""SaleProductRefunds"": " & exError.Message, exError)

            End Try

            Return oSaleProductRefunds
        End Using
    End Function

    ''' <summary>
    ''' Returns every row, unfiltered and unordered, inside a typed data set instead of a bare
    ''' table.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsSaleProductRefunds
        Using objTrace As New modPerformance.TraceObject

            Dim oSaleProductRefunds As clsDsSaleProductRefunds

            Try
                Dim strSql As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSql, scnConnection)

                        scmCommand.CommandTimeout = 60

                        Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)

                            oSaleProductRefunds = New clsDsSaleProductRefunds

                            ' Passing "SaleProductRefunds" as the source table name makes the
                            ' adapter load rows into the data set table of that name, creating the
                            ' table if the set does not already have one.
                            sdaDataAdaptor.Fill(oSaleProductRefunds, "SaleProductRefunds")

                        End Using
                    End Using

                    scnConnection.Close()

                End Using
            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)

                Throw

            Catch exError As Exception

                objTrace.Exception(exError)

                ' Data set methods use their own message prefix, and the original exception is
                ' kept as InnerException.
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds"": " & exError.Message, exError)

            End Try

            Return oSaleProductRefunds
        End Using
    End Function

    ''' <summary>
    ''' All rows, ordered by strOrderBy inserted verbatim.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsSaleProductRefunds
        Using objTrace As New modPerformance.TraceObject

            Dim oSaleProductRefunds As clsDsSaleProductRefunds

            Try
                ' With no filter, the ORDER BY attaches directly to the FROM clause. A blank
                ' strOrderBy gives the same unordered result as GetDataSet().
                Dim strSql As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSql, scnConnection)

                        scmCommand.CommandTimeout = 60

                        Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)

                            oSaleProductRefunds = New clsDsSaleProductRefunds

                            ' Rows are loaded into the "SaleProductRefunds" table of the typed
                            ' data set, as in the other data set methods.
                            sdaDataAdaptor.Fill(oSaleProductRefunds, "SaleProductRefunds")

                        End Using
                    End Using

                    scnConnection.Close()

                End Using
            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)

                Throw

            Catch exError As Exception

                objTrace.Exception(exError)

                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds"": " & exError.Message, exError)

            End Try

            Return oSaleProductRefunds
        End Using
    End Function

    Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsSaleProductRefunds
        Using objTrace As New modPerformance.TraceObject

            Dim oSaleProductRefunds As clsDsSaleProductRefunds

            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' The column name is the parameter name with '@' trimmed, so a misspelled
                        ' name reaches SQL Server as an unknown column and surfaces as the wrapped
                        ' ApplicationException.
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSql, scnConnection)

                        scmCommand.CommandTimeout = 60

                        ' The caller's parameter objects become owned by this command's collection
                        ' for the rest of the call.
                        scmCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)

                            oSaleProductRefunds = New clsDsSaleProductRefunds

                            sdaDataAdaptor.Fill(oSaleProductRefunds, "SaleProductRefunds")

                        End Using
                    End Using

                    scnConnection.Close()

                End Using
            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)

                Throw

            Catch exError As Exception

                objTrace.Exception(exError)

                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds"": " & exError.Message, exError)

            End Try

            Return oSaleProductRefunds
        End Using
    End Function

    Friend Shared Function GetDataSetSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsSaleProductRefunds
        Using objTrace As New modPerformance.TraceObject

            Dim oSaleProductRefunds As clsDsSaleProductRefunds

            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' An empty strOrderBy falls back to "(SELECT NULL)", so callers can pass "" when
                ' only filtering is wanted.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSql, scnConnection)

                        scmCommand.CommandTimeout = 60

                        scmCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)

                            oSaleProductRefunds = New clsDsSaleProductRefunds

                            ' The filtered and sorted rows are added to the typed set's
                            ' "SaleProductRefunds" table, in the order SQL Server returns them.
                            sdaDataAdaptor.Fill(oSaleProductRefunds, "SaleProductRefunds")

                        End Using
                    End Using

                    scnConnection.Close()

                End Using
            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)

                Throw

            Catch exError As Exception

                objTrace.Exception(exError)

                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds"": " & exError.Message, exError)

            End Try

            Return oSaleProductRefunds
        End Using
    End Function

    ''' <summary>
    ''' This is the LIKE variant returning a data set. String-valued parameters match by pattern,
    ''' for example "%wrong size%". Every other value must be equal, and rows come back in no
    ''' particular order.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsSaleProductRefunds
        Using objTrace As New modPerformance.TraceObject

            Dim oSaleProductRefunds As clsDsSaleProductRefunds

            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' The choice between LIKE and "=" depends only on the runtime type of
                        ' Value, not on the parameter's declared SqlDbType.
                        If TypeOf spParam.Value Is String Then
                            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                        Else
                            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next

                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSql, scnConnection)

                        scmCommand.CommandTimeout = 60

                        ' The same parameters feed both the WHERE text and the command, so adding,
                        ' removing or renaming one in the caller changes both together.
                        scmCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)

                            oSaleProductRefunds = New clsDsSaleProductRefunds

                            sdaDataAdaptor.Fill(oSaleProductRefunds, "SaleProductRefunds")

                        End Using
                    End Using

                    scnConnection.Close()

                End Using
            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)

                Throw

            Catch exError As Exception

                objTrace.Exception(exError)

                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds"": " & exError.Message, exError)

            End Try

            Return oSaleProductRefunds
        End Using
    End Function

    ''' <summary>
    ''' Combines LIKE-or-equality filtering with a caller-given ORDER BY, returning a data set. With
    ''' no parameters and an empty strOrderBy, it returns every row in no particular order.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsSaleProductRefunds
        Using objTrace As New modPerformance.TraceObject

            Dim oSaleProductRefunds As clsDsSaleProductRefunds

            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Each string parameter becomes a LIKE condition, so a value with no
                        ' wildcards matches only text that LIKE treats as equal.
                        If TypeOf spParam.Value Is String Then
                            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                        Else
                            lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next

                If lstWhere.Count > 0 Then
                    strSql &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' The ordering text is appended last, and "(SELECT NULL)" stands in when it is
                ' empty.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSql, scnConnection)

                        scmCommand.CommandTimeout = 60

                        scmCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)

                            oSaleProductRefunds = New clsDsSaleProductRefunds

                            sdaDataAdaptor.Fill(oSaleProductRefunds, "SaleProductRefunds")

                        End Using
                    End Using

                    scnConnection.Close()

                End Using
            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)

                Throw

            Catch exError As Exception

                objTrace.Exception(exError)

                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds"": " & exError.Message, exError)

            End Try

            Return oSaleProductRefunds
        End Using
    End Function

    ''' <summary>
    ''' Loads the rows for one SaleProductRefundID into a typed data set. If no row has the ID, the
    ''' table in the set stays empty.
    ''' </summary>
    Friend Shared Function GetDataSet(intSaleProductRefundID As Integer) As clsDsSaleProductRefunds
        Using objTrace As New modPerformance.TraceObject

            Dim oSaleProductRefunds As clsDsSaleProductRefunds

            Try
                Dim strSql As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds] WHERE [SaleProductRefundID] = @SaleProductRefundID"

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSql, scnConnection)

                        scmCommand.CommandTimeout = 60

                        ' The ID is passed as an int parameter rather than being concatenated into
                        ' the SQL text.
                        scmCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

                        Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)

                            oSaleProductRefunds = New clsDsSaleProductRefunds

                            sdaDataAdaptor.Fill(oSaleProductRefunds, "SaleProductRefunds")

                        End Using
                    End Using

                    scnConnection.Close()

                End Using
            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)

                Throw

            Catch exError As Exception

                objTrace.Exception(exError)

                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds"": " & exError.Message, exError)

            End Try

            Return oSaleProductRefunds
        End Using
    End Function

    ''' <summary>
    ''' This is the ID lookup with a caller-given ORDER BY, returning a data set. An Integer second
    ''' argument selects this overload over the ParamArray one.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, intSaleProductRefundID As Integer) As clsDsSaleProductRefunds
        Using objTrace As New modPerformance.TraceObject

            Dim oSaleProductRefunds As clsDsSaleProductRefunds

            Try
                ' The ORDER BY follows the fixed WHERE clause. An empty strOrderBy becomes
                ' "(SELECT NULL)", so the statement stays valid.
                Dim strSql As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds] WHERE [SaleProductRefundID] = @SaleProductRefundID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scnConnection.Open()

                    Using scmCommand As New SqlClient.SqlCommand(strSql, scnConnection)

                        scmCommand.CommandTimeout = 60

                        scmCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

                        Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)

                            oSaleProductRefunds = New clsDsSaleProductRefunds

                            ' As in every data set method, rows go into the "SaleProductRefunds"
                            ' table of the newly created set, which is returned only after Fill
                            ' succeeds.
                            sdaDataAdaptor.Fill(oSaleProductRefunds, "SaleProductRefunds")

                        End Using
                    End Using

                    scnConnection.Close()

                End Using
            Catch exThread As Threading.ThreadAbortException

                objTrace.Exception(exThread)

                Throw

            Catch exError As Exception

                objTrace.Exception(exError)

                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds"": " & exError.Message, exError)

            End Try

            Return oSaleProductRefunds
        End Using
    End Function

End Class
