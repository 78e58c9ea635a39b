' Reads rows of the SalesPayments table into the typed classes clsDsSalesPayments,
' clsDtSalesPayments and clsDrSalesPayments. Every method selects the same three columns and
' builds its WHERE clause in one of two ways: from a fixed pair of key parameters, or from
' caller-supplied SqlParameters whose names double as column names. Some methods then append a
' checked ORDER BY, and each fills the result through a SqlDataAdapter with a 60-second timeout.
' The GetRecord methods run without a transaction and return a data set, the GetDataRow methods
' take a transaction and return the first row or Nothing, and the GetDataTable methods take a
' transaction and return every matching row. Each call is wrapped in a modPerformance.TraceObject
' that is handed any exception; thread aborts are then rethrown as-is, and everything else is
' rethrown as an ApplicationException carrying the method name and the original exception.
Partial Public NotInheritable Class clsDbSalesPayments

#Region "Select Functions"

    ''' <summary>
    ''' Looks up payments by the two-part key on the given connection without enlisting a
    ''' transaction, so it cannot be used on a connection that has a pending local transaction. The
    ''' result is a new clsDsSalesPayments holding every row that matches both IDs; no match yields
    ''' an empty table rather than Nothing.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldSaleID As Int64, ByVal lngfldPaymentID As Int64) As clsDsSalesPayments

        ' The trace object lives for the whole call and is disposed on every exit path, including
        ' the Return from inside the inner Using blocks.
        Using pt As New modPerformance.TraceObject
            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"
                Using scCmd As New SqlClient.SqlCommand(strSql, scConnection)
                    ' Sixty seconds, overriding the SqlCommand default of 30; every method here
                    ' uses the same value.
                    scCmd.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Int64 argument, so both keys are
                    ' sent as bigint parameters.
                    scCmd.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    scCmd.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        Dim ds As New clsDsSalesPayments
                        ' Naming the table makes the adapter load into the data set table called
                        ' "SalesPayments", creating one only if the data set lacks it. Fill also
                        ' opens the connection if it is closed and closes it again afterwards.
                        sdaAdapter.Fill(ds, "SalesPayments")
                        Return ds
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                ' Thread aborts are reported to the trace object and then rethrown unchanged
                ' rather than wrapped, so the abort keeps its own type as it propagates.
                pt.Exception(tax)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                ' Any other failure, such as a closed connection or a timeout, is reported and
                ' then wrapped. The original exception stays available as InnerException, and its
                ' message is appended to the new text.
                Throw New ApplicationException("clsDbSalesPayments.GetRecord: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSalesPayments

        Using pt As New modPerformance.TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' Names without a leading '@' are rejected before any SQL is sent. Because the
                    ' throw sits inside the Try, the caller receives it wrapped in the
                    ' ApplicationException from the outer Catch.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim('@'c) strips '@' from both ends of the name, so "@fldSaleID" becomes
                    ' the bracketed column [fldSaleID] while the untouched name stays as the
                    ' placeholder. The column must exist in SalesPayments or the server rejects
                    ' the query.
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' String.Join puts " AND " only between conditions, so a single parameter yields a
                ' WHERE with one test.
                If lstWhere.Count > 0 Then strSql &= " WHERE " & String.Join(" AND ", lstWhere.ToArray)
                Using scCmd As New SqlClient.SqlCommand(strSql, scConnection)
                    scCmd.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are attached, so their names match the
                    ' placeholders written into the WHERE text above.
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        Dim ds As New clsDsSalesPayments
                        sdaAdapter.Fill(ds, "SalesPayments")
                        Return ds
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                pt.Exception(tax)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetRecord: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Works like the filtered GetRecord, except that any parameter whose Value is a String is
    ''' compared with LIKE. The caller therefore puts wildcards such as '%' in the value itself;
    ''' without wildcards, LIKE matches only the literal text.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSalesPayments

        Using pt As New modPerformance.TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The test checks the runtime type of Value: a number, DBNull or Nothing takes
                    ' the equality branch. For example, a String value of "12%" under @fldSaleID
                    ' gives [fldSaleID] LIKE @fldSaleID, while 7L gives [fldSaleID] = @fldSaleID.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then strSql &= " WHERE " & String.Join(" AND ", lstWhere.ToArray)
                Using scCmd As New SqlClient.SqlCommand(strSql, scConnection)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        Dim ds As New clsDsSalesPayments
                        sdaAdapter.Fill(ds, "SalesPayments")
                        Return ds
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                pt.Exception(tax)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetRecord: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Runs inside the caller's transaction and returns the first row of the unfiltered table, or
    ''' Nothing when the table is empty. With no WHERE or ORDER BY, the first row is whichever one
    ''' the server returns first.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDrSalesPayments

        Using pt As New modPerformance.TraceObject
            ' Starts as Nothing so that an empty result reaches the Return below unchanged.
            Dim drSalesPayments As clsDrSalesPayments = Nothing
            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                ' When the connection has a pending local transaction, ADO.NET refuses to execute
                ' a command that does not carry it, so the transaction is passed here. Nothing is
                ' accepted when no transaction is open.
                Using scCmd As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        Using dtSalesPayments As New clsDtSalesPayments
                            ' Fill with no table name loads straight into the typed table rather
                            ' than into a data set.
                            sdaAdapter.Fill(dtSalesPayments)
                            ' Only the first row is kept. Rows(0) is a DataRow narrowed to
                            ' clsDrSalesPayments at run time, which succeeds only if the typed
                            ' table builds its rows as that type.
                            If dtSalesPayments.Rows.Count > 0 Then drSalesPayments = dtSalesPayments.Rows(0)
                        End Using
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                pt.Exception(tax)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataRow: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
            ' Returned after the Try so that the found-row and no-row paths leave through a single
            ' point.
            Return drSalesPayments
        End Using

    End Function

    ''' <summary>
    ''' Filtered form of GetDataRow: parameters become AND-ed equality conditions exactly as in
    ''' GetRecord, and only the first matching row, or Nothing, comes back.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrSalesPayments

        Using pt As New modPerformance.TraceObject
            Dim drSalesPayments As clsDrSalesPayments = Nothing
            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then strSql &= " WHERE " & String.Join(" AND ", lstWhere.ToArray)
                Using scCmd As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        Using dtSalesPayments As New clsDtSalesPayments
                            sdaAdapter.Fill(dtSalesPayments)
                            ' Matches beyond the first are read from the server but dropped, so
                            ' the filter decides whether the returned row is a specific one.
                            If dtSalesPayments.Rows.Count > 0 Then drSalesPayments = dtSalesPayments.Rows(0)
                        End Using
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                pt.Exception(tax)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataRow: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
            Return drSalesPayments
        End Using

    End Function

    ''' <summary>
    ''' Same as the filtered GetDataRow but with LIKE for String-valued parameters, so a pattern
    ''' such as "%5" can match several rows, of which only the first is returned.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrSalesPayments

        Using pt As New modPerformance.TraceObject
            Dim drSalesPayments As clsDrSalesPayments = Nothing
            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then strSql &= " WHERE " & String.Join(" AND ", lstWhere.ToArray)
                Using scCmd As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        Using dtSalesPayments As New clsDtSalesPayments
                            sdaAdapter.Fill(dtSalesPayments)
                            If dtSalesPayments.Rows.Count > 0 Then drSalesPayments = dtSalesPayments.Rows(0)
                        End Using
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                pt.Exception(tax)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataRow: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
            Return drSalesPayments
        End Using

    End Function

    ''' <summary>
    ''' Key lookup inside the caller's transaction; returns the first row matching both IDs, or
    ''' Nothing when none does.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldSaleID As Int64, ByVal lngfldPaymentID As Int64) As clsDrSalesPayments

        Using pt As New modPerformance.TraceObject
            Dim drSalesPayments As clsDrSalesPayments = Nothing
            Try
                ' The key columns are fixed here, so unlike the ParamArray overloads there are no
                ' names to check and both placeholders are always filled.
                Dim strSql As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"
                Using scCmd As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    scCmd.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        Using dtSalesPayments As New clsDtSalesPayments
                            sdaAdapter.Fill(dtSalesPayments)
                            If dtSalesPayments.Rows.Count > 0 Then drSalesPayments = dtSalesPayments.Rows(0)
                        End Using
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                pt.Exception(tax)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataRow: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
            Return drSalesPayments
        End Using

    End Function

    ''' <summary>
    ''' Returns every row of SalesPayments, unfiltered and in server order, read within the given
    ''' transaction. An empty table gives an empty clsDtSalesPayments, never Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDtSalesPayments

        Using pt As New modPerformance.TraceObject
            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                Using scCmd As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        Dim dt As New clsDtSalesPayments
                        ' The new table is handed to the caller, who owns it from here on; only
                        ' the command and adapter are disposed in this method.
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                pt.Exception(tax)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Returns the whole table sorted by caller-supplied text. That text is concatenated into the
    ''' SQL rather than sent as a parameter, so it is pattern-checked first.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDtSalesPayments

        Using pt As New modPerformance.TraceObject
            Try
                ' Accepts a comma-separated list of column references made of word characters,
                ' dots and square brackets, each optionally followed by ASC or DESC in any case,
                ' with surrounding whitespace allowed. For example, "[fldSaleID] desc,
                ' fldPaymentID" passes, "fldSaleID DESC; x" fails on the ';', and an empty string
                ' fails because at least one column is required.
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    ' Thrown inside the Try, so callers see this ArgumentException as the
                    ' InnerException of an ApplicationException.
                    Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy, "strOrderBy")
                End If
                Dim strSql As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments] ORDER BY " & strOrderBy
                Using scCmd As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        Dim dt As New clsDtSalesPayments
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                pt.Exception(tax)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Filtered full-table read inside a transaction: parameters become AND-ed equality conditions
    ''' as in GetRecord, and no parameters means every row.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSalesPayments

        Using pt As New modPerformance.TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then strSql &= " WHERE " & String.Join(" AND ", lstWhere.ToArray)
                Using scCmd As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        Dim dt As New clsDtSalesPayments
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                pt.Exception(tax)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Combines the equality filter with a checked ORDER BY. The WHERE text is built first because
    ''' SQL requires it before ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSalesPayments

        Using pt As New modPerformance.TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then strSql &= " WHERE " & String.Join(" AND ", lstWhere.ToArray)
                ' Checked after the parameter loop, so a bad parameter name is reported before a
                ' bad sort expression; the pattern is the one GetDataTableSort uses.
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy, "strOrderBy")
                End If
                ' For example, with @fldSaleID and the sort "fldPaymentID DESC", the final text
                ' ends "WHERE [fldSaleID] = @fldSaleID ORDER BY fldPaymentID DESC".
                strSql &= " ORDER BY " & strOrderBy
                Using scCmd As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        Dim dt As New clsDtSalesPayments
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                pt.Exception(tax)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Returns every row matching the parameters inside the given transaction, using LIKE for
    ''' String values and equality for all others; no parameters returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSalesPayments

        Using pt As New modPerformance.TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then strSql &= " WHERE " & String.Join(" AND ", lstWhere.ToArray)
                Using scCmd As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        Dim dt As New clsDtSalesPayments
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                pt.Exception(tax)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Applies the LIKE filter of GetDataTableLike and then the ORDER BY handling of
    ''' GetDataTableSort, in that order.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSalesPayments

        Using pt As New modPerformance.TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSql As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then strSql &= " WHERE " & String.Join(" AND ", lstWhere.ToArray)
                ' Same pattern as the other sort methods; it is checked only after every parameter
                ' name has passed.
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy, "strOrderBy")
                End If
                strSql &= " ORDER BY " & strOrderBy
                Using scCmd As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCmd.CommandTimeout = 60
                    scCmd.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCmd)
                        Dim dt As New clsDtSalesPayments
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch tax As Threading.ThreadAbortException
                pt.Exception(tax)
                Throw
            Catch ex As Exception
                pt.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using

    End Function

#End Region

End Class
