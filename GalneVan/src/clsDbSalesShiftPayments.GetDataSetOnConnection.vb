' Reads rows of the SalesShiftPayments table over a caller-supplied SqlConnection and returns them
' either in a typed table (clsDtSalesShiftPayments) or in a typed data set
' (clsDsSalesShiftPayments) whose table is named "SalesShiftPayments". Each method builds one
' SELECT of the same six columns. It may add a WHERE clause, built from the names of the caller's
' parameters or from the two ID arguments, and it may append an ORDER BY. It then runs the
' statement through a SqlDataAdapter with a 60-second timeout. The "Like" variants differ only in
' matching string-valued parameters with LIKE instead of =. Every method runs inside a trace
' object, reports any failure to it, and rethrows: thread aborts unchanged, everything else
' wrapped in an ApplicationException that keeps the original as InnerException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesShiftPayments


	Friend Shared Function GetDataTableSort(strOrderBy As String, ByVal scConnection As Data.SqlClient.SqlConnection, ParamArray aspParams As Data.SqlClient.SqlParameter()) As clsDtSalesShiftPayments
        ' The trace object spans the whole call, and Using disposes it on both the success and the
        ' failure path.
        Using objPerformance As New modPerformance.TraceObject
            Try

                Dim strSelect, strWhere As String
                Dim prmParam As Data.SqlClient.SqlParameter
                Dim strWhereParams As New List(Of String)

                ' The column list is explicit, so the result always has these six columns in this
                ' order, whatever else the table holds.
                strSelect = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                ' Validation runs for each parameter before any SQL is sent, so one badly named
                ' parameter aborts the whole call. The ApplicationException thrown here is caught
                ' by the general handler below and wrapped a second time.
                For Each prmParam In aspParams
                    If (Not prmParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParam.ParameterName)
                    End If

                    ' Trim strips '@' from both ends of the name, so "@fldPaymentID" becomes the
                    ' bracketed column [fldPaymentID]. The placeholder keeps its '@', so it binds
                    ' to the same SqlParameter.
                    strWhereParams.Add("[" & prmParam.ParameterName.Trim(CChar("@")) & "] = " & prmParam.ParameterName)
                Next

                If (strWhereParams.Count > 0) Then
                    ' Conditions are joined with AND, so a row must satisfy all of them. WHERE is
                    ' added only when at least one condition exists, because a bare " WHERE "
                    ' would not parse.
                    strWhere = " WHERE " & Join(strWhereParams.ToArray, " AND ")
                    strSelect = strSelect & strWhere
                End If

                ' strOrderBy is added to the SQL text as it stands, after the WHERE clause as SQL
                ' requires. It must be an ORDER BY list such as "[fldPaymentID] DESC".
                strSelect = strSelect & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdGetDataTable As New SqlClient.SqlCommand(strSelect, scConnection)
                    ' The timeout is in seconds. A query that runs longer raises a SqlException,
                    ' which the general handler wraps.
                    cmdGetDataTable.CommandTimeout = 60

                    ' The caller's SqlParameter objects are attached to this command directly. A
                    ' parameter already held by another command's collection makes AddRange throw,
                    ' and that surfaces as the wrapped ApplicationException.
                    cmdGetDataTable.Parameters.AddRange(aspParams)
                    ' Fill opens scConnection if it is closed and closes it again afterward. An
                    ' already open connection is left open, so the caller keeps control of its
                    ' state.
                    Using daGetDataTable As New SqlClient.SqlDataAdapter(cmdGetDataTable)
                        ' Assigning to the function name sets the return value. The new typed
                        ' table is filled in place and is returned only if Fill completes.
                        GetDataTableSort = New clsDtSalesShiftPayments
                        daGetDataTable.Fill(GetDataTableSort)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is reported and rethrown unwrapped, so it keeps its type. This
                ' handler must stay before the general one, which would otherwise wrap it.
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                ' The original exception is kept as InnerException, and its message is appended,
                ' so callers see both this context and the underlying cause.
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
	Friend Shared Function GetDataTableLike(ByVal scConnection As Data.SqlClient.SqlConnection, ParamArray aspParams As Data.SqlClient.SqlParameter()) As clsDtSalesShiftPayments
        Using objPerformance As New modPerformance.TraceObject
            Try

                Dim strSelect, strWhere As String
                Dim prmParam As Data.SqlClient.SqlParameter
                Dim strWhereParams As New List(Of String)

                strSelect = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each prmParam In aspParams
                    If (Not prmParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParam.ParameterName)
                    End If

                    ' The test looks at the runtime type of Value, not at DbType, so a parameter
                    ' whose Value is Nothing or DBNull.Value falls to the = branch.
                    If TypeOf prmParam.Value Is String Then
                        strWhereParams.Add("[" & prmParam.ParameterName.Trim(CChar("@")) & "] LIKE " & prmParam.ParameterName)
                    Else
                        strWhereParams.Add("[" & prmParam.ParameterName.Trim(CChar("@")) & "] = " & prmParam.ParameterName)
                    End If
                Next

                ' With an empty aspParams, the statement has neither WHERE nor ORDER BY, so all
                ' rows come back in whatever order the server produces.
                If (strWhereParams.Count > 0) Then
                    strWhere = " WHERE " & Join(strWhereParams.ToArray, " AND ")
                    strSelect = strSelect & strWhere
                End If


                Using cmdGetDataTable As New SqlClient.SqlCommand(strSelect, scConnection)
                    cmdGetDataTable.CommandTimeout = 60

                    cmdGetDataTable.Parameters.AddRange(aspParams)
                    Using daGetDataTable As New SqlClient.SqlDataAdapter(cmdGetDataTable)
                        GetDataTableLike = New clsDtSalesShiftPayments
                        ' The adapter maps each result column to the typed table's column of the
                        ' same name.
                        daGetDataTable.Fill(GetDataTableLike)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
	''' <summary>
	''' Combines the LIKE-or-= choice of GetDataTableLike with the ORDER BY handling of
	''' GetDataTableSort. The ORDER BY is appended only after the WHERE clause is complete, which
	''' SQL requires.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ByVal scConnection As Data.SqlClient.SqlConnection, ParamArray aspParams As Data.SqlClient.SqlParameter()) As clsDtSalesShiftPayments
        Using objPerformance As New modPerformance.TraceObject
            Try

                Dim strSelect, strWhere As String
                Dim prmParam As Data.SqlClient.SqlParameter
                Dim strWhereParams As New List(Of String)

                strSelect = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each prmParam In aspParams
                    If (Not prmParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParam.ParameterName)
                    End If

                    ' Given one Integer parameter 4 and one String parameter "%x", the first
                    ' yields "= @name" and the second "LIKE @name", and the two are joined by AND.
                    If TypeOf prmParam.Value Is String Then
                        strWhereParams.Add("[" & prmParam.ParameterName.Trim(CChar("@")) & "] LIKE " & prmParam.ParameterName)
                    Else
                        strWhereParams.Add("[" & prmParam.ParameterName.Trim(CChar("@")) & "] = " & prmParam.ParameterName)
                    End If
                Next

                If (strWhereParams.Count > 0) Then
                    strWhere = " WHERE " & Join(strWhereParams.ToArray, " AND ")
                    strSelect = strSelect & strWhere
                End If

                ' Only the sort text is spliced into the command; filter values travel as
                ' parameters.
                strSelect = strSelect & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdGetDataTable As New SqlClient.SqlCommand(strSelect, scConnection)
                    cmdGetDataTable.CommandTimeout = 60

                    cmdGetDataTable.Parameters.AddRange(aspParams)
                    Using daGetDataTable As New SqlClient.SqlDataAdapter(cmdGetDataTable)
                        GetDataTableLikeSort = New clsDtSalesShiftPayments
                        daGetDataTable.Fill(GetDataTableLikeSort)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
	''' <summary>
	''' Returns the rows whose fldSalesShiftID and fldPaymentID both equal the given values, zero or
	''' more rows in a typed table. The names are fixed in the text, so no parameter-name validation
	''' is needed.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As Data.SqlClient.SqlConnection, ByVal lngfldSalesShiftID As Long, ByVal lngfldPaymentID As Long) As clsDtSalesShiftPayments
        Using objPerformance As New modPerformance.TraceObject
            Try

                Dim strSelect As String

                strSelect = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

                Using cmdGetDataTable As New SqlClient.SqlCommand(strSelect, scConnection)
                    cmdGetDataTable.CommandTimeout = 60

                    ' AddWithValue infers the SQL type from the Long argument, so both IDs are
                    ' sent as bigint values.
                    cmdGetDataTable.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                    cmdGetDataTable.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using daGetDataTable As New SqlClient.SqlDataAdapter(cmdGetDataTable)
                        GetDataTable = New clsDtSalesShiftPayments
                        ' When no row matches, Fill leaves the typed table empty rather than
                        ' returning Nothing, so callers check Rows.Count.
                        daGetDataTable.Fill(GetDataTable)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
	''' <summary>
	''' Uses the same filter as the two-ID GetDataTable, with strOrderBy appended directly after the
	''' fixed WHERE clause. A null or empty strOrderBy falls back to (SELECT NULL), as in the other
	''' sorted overloads.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As Data.SqlClient.SqlConnection, ByVal lngfldSalesShiftID As Long, ByVal lngfldPaymentID As Long) As clsDtSalesShiftPayments
        Using objPerformance As New modPerformance.TraceObject
            Try

                Dim strSelect As String

                strSelect = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdGetDataTable As New SqlClient.SqlCommand(strSelect, scConnection)
                    cmdGetDataTable.CommandTimeout = 60

                    cmdGetDataTable.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                    cmdGetDataTable.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using daGetDataTable As New SqlClient.SqlDataAdapter(cmdGetDataTable)
                        GetDataTableSort = New clsDtSalesShiftPayments
                        daGetDataTable.Fill(GetDataTableSort)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads every row of SalesShiftPayments, unfiltered and unsorted, into a new typed data set.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As Data.SqlClient.SqlConnection) As clsDsSalesShiftPayments
        Using objPerformance As New modPerformance.TraceObject
            Try

                Dim strSelect As String

                ' No parameters are bound, so this overload always reads the whole table.
                strSelect = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                Using cmdGetDataSet As New SqlClient.SqlCommand(strSelect, scConnection)
                    cmdGetDataSet.CommandTimeout = 60

                    Using daGetDataTable As New SqlClient.SqlDataAdapter(cmdGetDataSet)
                        GetDataSet = New clsDsSalesShiftPayments
                        ' The rows go into the data set table named "SalesShiftPayments". Fill
                        ' adds that table if the data set lacks one by that name, so callers can
                        ' always reach the result through that name.
                        daGetDataTable.Fill(GetDataSet, "SalesShiftPayments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
	''' <summary>
	''' Reads every row, sorted by strOrderBy. The same rule applies as in the filtered
	''' overloads.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As Data.SqlClient.SqlConnection) As clsDsSalesShiftPayments
        Using objPerformance As New modPerformance.TraceObject
            Try

                Dim strSelect As String

                ' With an empty strOrderBy, the statement ends in ORDER BY (SELECT NULL) and
                ' returns all rows in unspecified order, just like GetDataSet with no filter.
                strSelect = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdGetDataSet As New SqlClient.SqlCommand(strSelect, scConnection)
                    cmdGetDataSet.CommandTimeout = 60

                    Using daGetDataTable As New SqlClient.SqlDataAdapter(cmdGetDataSet)
                        GetDataSetSort = New clsDsSalesShiftPayments
                        daGetDataTable.Fill(GetDataSetSort, "SalesShiftPayments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
	Friend Shared Function GetDataSet(ByVal scConnection As Data.SqlClient.SqlConnection, ParamArray aspParams As Data.SqlClient.SqlParameter()) As clsDsSalesShiftPayments
        Using objPerformance As New modPerformance.TraceObject
            Try

                Dim strSelect, strWhere As String
                Dim prmParam As Data.SqlClient.SqlParameter
                Dim strWhereParams As New List(Of String)

                strSelect = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each prmParam In aspParams
                    If (Not prmParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParam.ParameterName)
                    End If

                    ' Strings are matched with = here, unlike in the Like variants, so a value
                    ' containing % is compared literally.
                    strWhereParams.Add("[" & prmParam.ParameterName.Trim(CChar("@")) & "] = " & prmParam.ParameterName)
                Next

                If (strWhereParams.Count > 0) Then
                    strWhere = " WHERE " & Join(strWhereParams.ToArray, " AND ")
                    strSelect = strSelect & strWhere
                End If


                Using cmdGetDataSet As New SqlClient.SqlCommand(strSelect, scConnection)
                    cmdGetDataSet.CommandTimeout = 60

                    cmdGetDataSet.Parameters.AddRange(aspParams)
                    Using daGetDataTable As New SqlClient.SqlDataAdapter(cmdGetDataSet)
                        GetDataSet = New clsDsSalesShiftPayments
                        ' Fill returns a row count, which is discarded here; callers count rows
                        ' through the returned data set.
                        daGetDataTable.Fill(GetDataSet, "SalesShiftPayments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
	''' <summary>
	''' Data set counterpart of GetDataTableSort: equality filters come from the parameters, then
	''' strOrderBy is appended. Passing no parameters and an empty sort returns every row in
	''' unspecified order.
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String, ByVal scConnection As Data.SqlClient.SqlConnection, ParamArray aspParams As Data.SqlClient.SqlParameter()) As clsDsSalesShiftPayments
        Using objPerformance As New modPerformance.TraceObject
            Try

                Dim strSelect, strWhere As String
                Dim prmParam As Data.SqlClient.SqlParameter
                Dim strWhereParams As New List(Of String)

                strSelect = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each prmParam In aspParams
                    If (Not prmParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParam.ParameterName)
                    End If

                    strWhereParams.Add("[" & prmParam.ParameterName.Trim(CChar("@")) & "] = " & prmParam.ParameterName)
                Next

                If (strWhereParams.Count > 0) Then
                    strWhere = " WHERE " & Join(strWhereParams.ToArray, " AND ")
                    strSelect = strSelect & strWhere
                End If

                strSelect = strSelect & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdGetDataSet As New SqlClient.SqlCommand(strSelect, scConnection)
                    cmdGetDataSet.CommandTimeout = 60

                    cmdGetDataSet.Parameters.AddRange(aspParams)
                    Using daGetDataTable As New SqlClient.SqlDataAdapter(cmdGetDataSet)
                        GetDataSetSort = New clsDsSalesShiftPayments
                        daGetDataTable.Fill(GetDataSetSort, "SalesShiftPayments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Data set counterpart of GetDataTableLike: string-valued parameters become LIKE conditions,
    ''' all others become =, and no ORDER BY is added.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As Data.SqlClient.SqlConnection, ParamArray aspParams As Data.SqlClient.SqlParameter()) As clsDsSalesShiftPayments
        Using objPerformance As New modPerformance.TraceObject
            Try

                Dim strSelect, strWhere As String
                Dim prmParam As Data.SqlClient.SqlParameter
                Dim strWhereParams As New List(Of String)

                strSelect = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each prmParam In aspParams
                    If (Not prmParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParam.ParameterName)
                    End If

                    If TypeOf prmParam.Value Is String Then
                        strWhereParams.Add("[" & prmParam.ParameterName.Trim(CChar("@")) & "] LIKE " & prmParam.ParameterName)
                    Else
                        strWhereParams.Add("[" & prmParam.ParameterName.Trim(CChar("@")) & "] = " & prmParam.ParameterName)
                    End If
                Next

                If (strWhereParams.Count > 0) Then
                    strWhere = " WHERE " & Join(strWhereParams.ToArray, " AND ")
                    strSelect = strSelect & strWhere
                End If


                Using cmdGetDataSet As New SqlClient.SqlCommand(strSelect, scConnection)
                    cmdGetDataSet.CommandTimeout = 60

                    cmdGetDataSet.Parameters.AddRange(aspParams)
                    Using daGetDataTable As New SqlClient.SqlDataAdapter(cmdGetDataSet)
                        GetDataSetLike = New clsDsSalesShiftPayments
                        daGetDataTable.Fill(GetDataSetLike, "SalesShiftPayments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
	''' <summary>
	''' Data set counterpart of GetDataTableLikeSort. Its WHERE and ORDER BY clauses are built the
	''' same way and in the same order.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ByVal scConnection As Data.SqlClient.SqlConnection, ParamArray aspParams As Data.SqlClient.SqlParameter()) As clsDsSalesShiftPayments
        Using objPerformance As New modPerformance.TraceObject
            Try

                Dim strSelect, strWhere As String
                Dim prmParam As Data.SqlClient.SqlParameter
                Dim strWhereParams As New List(Of String)

                strSelect = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each prmParam In aspParams
                    If (Not prmParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParam.ParameterName)
                    End If

                    If TypeOf prmParam.Value Is String Then
                        strWhereParams.Add("[" & prmParam.ParameterName.Trim(CChar("@")) & "] LIKE " & prmParam.ParameterName)
                    Else
                        strWhereParams.Add("[" & prmParam.ParameterName.Trim(CChar("@")) & "] = " & prmParam.ParameterName)
                    End If
                Next

                If (strWhereParams.Count > 0) Then
                    strWhere = " WHERE " & Join(strWhereParams.ToArray, " AND ")
                    strSelect = strSelect & strWhere
                End If

                strSelect = strSelect & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdGetDataSet As New SqlClient.SqlCommand(strSelect, scConnection)
                    cmdGetDataSet.CommandTimeout = 60

                    cmdGetDataSet.Parameters.AddRange(aspParams)
                    Using daGetDataTable As New SqlClient.SqlDataAdapter(cmdGetDataSet)
                        GetDataSetLikeSort = New clsDsSalesShiftPayments
                        daGetDataTable.Fill(GetDataSetLikeSort, "SalesShiftPayments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
	''' <summary>
	''' Two-ID lookup that returns a data set. The column names and placeholders are fixed in the
	''' text, so only the two Long values vary between calls.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As Data.SqlClient.SqlConnection, ByVal lngfldSalesShiftID As Long, ByVal lngfldPaymentID As Long) As clsDsSalesShiftPayments
        Using objPerformance As New modPerformance.TraceObject
            Try

                Dim strSelect As String

                strSelect = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

                Using cmdGetDataSet As New SqlClient.SqlCommand(strSelect, scConnection)
                    cmdGetDataSet.CommandTimeout = 60

                    ' These placeholder names must match the ones written in strSelect exactly.
                    ' SQL Server binds parameters by name, so a mismatch fails at execution and is
                    ' reported through the wrapped exception.
                    cmdGetDataSet.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                    cmdGetDataSet.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using daGetDataTable As New SqlClient.SqlDataAdapter(cmdGetDataSet)
                        GetDataSet = New clsDsSalesShiftPayments
                        daGetDataTable.Fill(GetDataSet, "SalesShiftPayments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
	''' <summary>
	''' Two-ID lookup into a data set, sorted by strOrderBy placed after the fixed WHERE clause.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As Data.SqlClient.SqlConnection, ByVal lngfldSalesShiftID As Long, ByVal lngfldPaymentID As Long) As clsDsSalesShiftPayments
        Using objPerformance As New modPerformance.TraceObject
            Try

                Dim strSelect As String

                strSelect = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdGetDataSet As New SqlClient.SqlCommand(strSelect, scConnection)
                    cmdGetDataSet.CommandTimeout = 60

                    cmdGetDataSet.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                    cmdGetDataSet.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using daGetDataTable As New SqlClient.SqlDataAdapter(cmdGetDataSet)
                        GetDataSetSort = New clsDsSalesShiftPayments
                        ' The filled data set is returned only if Fill completes. On any failure
                        ' the function leaves through the handlers, so no partial result reaches
                        ' the caller.
                        daGetDataTable.Fill(GetDataSetSort, "SalesShiftPayments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerformance.Exception(ex)
                Throw
            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function
End Class
