' Reads rows of the SalesShift table over a connection the caller supplies, returning either a
' typed clsDsSalesShift data set or a single clsDrSalesShift row. Every method selects the same
' seven columns, may add a WHERE clause and an ORDER BY, and runs the text through a
' SqlDataAdapter with a 60 second timeout. The methods that take SqlParameter arrays derive each
' column comparison from the parameter name, so each name must be a column name with a leading
' '@'. Errors are recorded on a modPerformance.TraceObject and then rethrown. Thread aborts pass
' through unchanged, and any other error is wrapped in an ApplicationException that keeps the
' original as its inner exception.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesShift

#Region "Methods - GetDataSet - Where"

    ''' <summary>
    ''' Returns every row of the table, unfiltered, with strOrderBy pasted into the SQL verbatim as
    ''' the ORDER BY list, for example "[fldSalesShiftOpenDate] DESC". A Nothing or empty value
    ''' becomes ORDER BY (SELECT NULL), which SQL Server accepts but which imposes no particular
    ''' order.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection) As clsDsSalesShift
        ' The trace object spans the whole method, including both catch blocks, and is disposed
        ' when the function leaves, whether it returns or throws.
        Using trcTrace = New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    ' Sixty seconds replaces SqlCommand's default of thirty for this query.
                    cmdSelect.CommandTimeout = 60
                    Using adpAdapter As New SqlDataAdapter(cmdSelect)
                        GetDataSetSort = New clsDsSalesShift
                        ' Naming the table "SalesShift" makes Fill load rows into the typed table
                        ' of that name inside clsDsSalesShift rather than into a new generic
                        ' table.
                        adpAdapter.Fill(GetDataSetSort, "SalesShift")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown with a bare Throw, which keeps its stack,
                ' so the general handler below never wraps it.
                trcTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                ' The wrapped message repeats ex.Message so that callers who show only the outer
                ' message still see the database error.
                Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataSet(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsSalesShift
        Using trcTrace = New modPerformance.TraceObject
            Try
                ' Collects one comparison per parameter, in the order the caller passed them.
                Dim lstColumns As New List(Of String)
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"
                For Each spParam As SqlParameter In aspParams
                    ' The name is used both as the SQL placeholder and, without its '@', as the
                    ' column name, so a name lacking the prefix fails here before any SQL is sent.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name, so "@fldSalesShiftNote" yields
                    ' the bracketed column [fldSalesShiftNote].
                    lstColumns.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
                Next spParam
                ' The WHERE keyword is added only when at least one comparison exists, so an empty
                ' parameter array leaves the SELECT unfiltered.
                If lstColumns.Count > 0 Then strSQL &= " WHERE " & Join(lstColumns.ToArray(), " AND ")

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' The caller's own parameter objects are attached, so their names are exactly
                    ' the placeholders written into the WHERE clause above.
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlDataAdapter(cmdSelect)
                        GetDataSet = New clsDsSalesShift
                        adpAdapter.Fill(GetDataSet, "SalesShift")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trcTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter of GetDataSet with the verbatim ORDER BY of the unfiltered
    ''' GetDataSetSort; either part may be empty on its own.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsSalesShift
        Using trcTrace = New modPerformance.TraceObject
            Try
                Dim lstColumns As New List(Of String)
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstColumns.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
                Next spParam
                ' The WHERE clause must be appended before the ORDER BY below, because SQL Server
                ' requires that order.
                If lstColumns.Count > 0 Then strSQL &= " WHERE " & Join(lstColumns.ToArray(), " AND ")
                ' An empty strOrderBy again falls back to (SELECT NULL), so the statement always
                ' ends in a valid ORDER BY clause.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlDataAdapter(cmdSelect)
                        GetDataSetSort = New clsDsSalesShift
                        adpAdapter.Fill(GetDataSetSort, "SalesShift")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trcTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like the equality filter, except that string values are compared with LIKE. The caller
    ''' supplies any wildcards, so "TILL%" matches every computer name that begins with TILL. Values
    ''' of any other type still use equality.
    ''' </summary>
    Friend Shared Function GetDataSetLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsSalesShift
        Using trcTrace = New modPerformance.TraceObject
            Try
                Dim lstColumns As New List(Of String)
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice rests on the runtime type of Value, not on the parameter's
                    ' DbType. A string parameter therefore always gets LIKE, and a string without
                    ' wildcards matches as an exact comparison would.
                    If TypeOf spParam.Value Is String Then
                        ' With LIKE, the characters %, _ and [ in the value act as patterns rather
                        ' than literal text.
                        lstColumns.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstColumns.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                If lstColumns.Count > 0 Then strSQL &= " WHERE " & Join(lstColumns.ToArray(), " AND ")

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlDataAdapter(cmdSelect)
                        GetDataSetLike = New clsDsSalesShift
                        adpAdapter.Fill(GetDataSetLike, "SalesShift")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trcTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Adds the verbatim ORDER BY of the other Sort methods to the LIKE-or-equality filter of
    ''' GetDataSetLike.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsSalesShift
        Using trcTrace = New modPerformance.TraceObject
            Try
                Dim lstColumns As New List(Of String)
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        lstColumns.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstColumns.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                ' As in GetDataSetSort, the ORDER BY on the next line must come after this WHERE
                ' clause.
                If lstColumns.Count > 0 Then strSQL &= " WHERE " & Join(lstColumns.ToArray(), " AND ")
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlDataAdapter(cmdSelect)
                        GetDataSetLikeSort = New clsDsSalesShift
                        adpAdapter.Fill(GetDataSetLikeSort, "SalesShift")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trcTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region 'Methods - GetDataSet - Where

    ''' <summary>
    ''' Loads the rows whose fldSalesShiftID equals the given value into a new data set; no match
    ''' gives an empty SalesShift table rather than an error.
    ''' </summary>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, lngfldSalesShiftID As Int64) As clsDsSalesShift
        Using trcTrace = New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift] WHERE [fldSalesShiftID] = @fldSalesShiftID"

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Int64 argument, so the key is sent
                    ' as bigint.
                    cmdSelect.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                    Using adpAdapter As New SqlDataAdapter(cmdSelect)
                        GetDataSet = New clsDsSalesShift
                        adpAdapter.Fill(GetDataSet, "SalesShift")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trcTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same key lookup as the GetDataSet overload above, with the caller's ORDER BY text appended
    ''' verbatim, or (SELECT NULL) when that text is empty.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, lngfldSalesShiftID As Int64) As clsDsSalesShift
        Using trcTrace = New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift] WHERE [fldSalesShiftID] = @fldSalesShiftID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                    Using adpAdapter As New SqlDataAdapter(cmdSelect)
                        GetDataSetSort = New clsDsSalesShift
                        adpAdapter.Fill(GetDataSetSort, "SalesShift")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trcTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataSet: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same key query as the GetDataSet overload that takes an ID; the two differ only in
    ''' the method name written into the wrapped error message.
    ''' </summary>
    Friend Shared Function GetRecord(scConnection As SqlConnection, lngfldSalesShiftID As Int64) As clsDsSalesShift
        Using trcTrace = New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift] WHERE [fldSalesShiftID] = @fldSalesShiftID"

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                    Using adpAdapter As New SqlDataAdapter(cmdSelect)
                        ' The result is a whole data set, not one row; callers read the record
                        ' from its SalesShift table and find that table empty when the ID does not
                        ' exist.
                        GetRecord = New clsDsSalesShift
                        adpAdapter.Fill(GetRecord, "SalesShift")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trcTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetRecord: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same equality filter as the parameterised GetDataSet, and every matching row is loaded, not
    ''' just one. An empty parameter array loads the whole table.
    ''' </summary>
    Friend Shared Function GetRecord(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsSalesShift
        Using trcTrace = New modPerformance.TraceObject
            Try
                Dim lstColumns As New List(Of String)
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstColumns.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
                Next spParam
                If lstColumns.Count > 0 Then strSQL &= " WHERE " & Join(lstColumns.ToArray(), " AND ")

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlDataAdapter(cmdSelect)
                        GetRecord = New clsDsSalesShift
                        adpAdapter.Fill(GetRecord, "SalesShift")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trcTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetRecord: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same LIKE-or-equality filter as GetDataSetLike, with GetRecord named in any wrapped error
    ''' message.
    ''' </summary>
    Friend Shared Function GetRecordLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsSalesShift
        Using trcTrace = New modPerformance.TraceObject
            Try
                Dim lstColumns As New List(Of String)
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        lstColumns.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstColumns.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                If lstColumns.Count > 0 Then strSQL &= " WHERE " & Join(lstColumns.ToArray(), " AND ")

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlDataAdapter(cmdSelect)
                        GetRecordLike = New clsDsSalesShift
                        adpAdapter.Fill(GetRecordLike, "SalesShift")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trcTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetRecord: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#Region "Methods - GetDataRow"

    ''' <summary>
    ''' Reads the table with no filter and returns only the first row received, or Nothing when the
    ''' table is empty. The command is bound to stTransaction so that it can run on a connection
    ''' that has an open transaction.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDrSalesShift
        Using trcTrace = New modPerformance.TraceObject
            ' Starts as Nothing so that an empty result falls through the Try and is returned as
            ' Nothing.
            Dim drSalesShift As clsDrSalesShift = Nothing

            Try
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"
                ' SqlCommand needs the connection's pending transaction assigned before it will
                ' run on that connection; passing Nothing is accepted when no transaction is open.
                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    Using adpAdapter As New SqlDataAdapter(cmdSelect)
                        Using dtSalesShift As New clsDtSalesShift
                            ' Fill loads straight into the typed table, so its rows are
                            ' clsDrSalesShift instances and the cast below succeeds.
                            adpAdapter.Fill(dtSalesShift)
                            ' With no ORDER BY, which row comes first is whatever order the server
                            ' returns.
                            If dtSalesShift.Rows.Count > 0 Then drSalesShift = DirectCast(dtSalesShift.Rows(0), clsDrSalesShift)
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trcTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataRow: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
            End Try

            ' The return sits outside the Try, so it runs only when the query succeeded; a failure
            ' leaves the method through one of the rethrows above.
            Return drSalesShift
        End Using
    End Function

    ''' <summary>
    ''' Builds the same equality WHERE clause as GetDataSet, runs it inside the given transaction,
    ''' and returns the first matching row or Nothing.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrSalesShift
        Using trcTrace = New modPerformance.TraceObject
            Dim drSalesShift As clsDrSalesShift = Nothing

            Try
                Dim lstColumns As New List(Of String)
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstColumns.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
                Next spParam
                ' With no parameters this reads the whole table, and the method then behaves like
                ' the parameterless GetDataRow.
                If lstColumns.Count > 0 Then strSQL &= " WHERE " & Join(lstColumns.ToArray(), " AND ")

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlDataAdapter(cmdSelect)
                        Using dtSalesShift As New clsDtSalesShift
                            adpAdapter.Fill(dtSalesShift)
                            ' Only row zero is kept; any further matches are loaded but never
                            ' returned.
                            If dtSalesShift.Rows.Count > 0 Then drSalesShift = DirectCast(dtSalesShift.Rows(0), clsDrSalesShift)
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trcTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataRow: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
            End Try

            Return drSalesShift
        End Using
    End Function

    ''' <summary>
    ''' Uses the LIKE-or-equality filter of GetDataSetLike inside the given transaction, returning
    ''' the first match or Nothing.
    ''' </summary>
    Friend Shared Function GetDataRowLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrSalesShift
        Using trcTrace = New modPerformance.TraceObject
            Dim drSalesShift As clsDrSalesShift = Nothing

            Try
                Dim lstColumns As New List(Of String)
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' As in the other Like methods, a string value is compared with LIKE and every
                    ' other value with equality.
                    If TypeOf spParam.Value Is String Then
                        lstColumns.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstColumns.Add("[" & spParam.ParameterName.Trim(CChar("@")) & "] = " & spParam.ParameterName)
                    End If
                Next spParam
                If lstColumns.Count > 0 Then strSQL &= " WHERE " & Join(lstColumns.ToArray(), " AND ")

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlDataAdapter(cmdSelect)
                        Using dtSalesShift As New clsDtSalesShift
                            adpAdapter.Fill(dtSalesShift)
                            ' Several rows can match a pattern, and only the first one the server
                            ' returns is handed back.
                            If dtSalesShift.Rows.Count > 0 Then drSalesShift = DirectCast(dtSalesShift.Rows(0), clsDrSalesShift)
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trcTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShift.GetDataRow: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
            End Try

            Return drSalesShift
        End Using
    End Function

#End Region 'Methods - GetDataRow

End Class
