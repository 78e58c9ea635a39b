' Reads rows of the CUSTOMER table with SqlClient and returns them as a typed set (clsDsCUSTOMER),
' a typed table (clsDtCUSTOMER) or a single typed row (clsDrCUSTOMER). Every method builds one
' SELECT of the same sixteen columns and filters in one of three ways: by fldCustomerID, by a
' caller-supplied list of SqlParameters whose names double as column names, or by that list with
' LIKE for string values. The two Sort methods first check the caller's ORDER BY text against
' g_strOrderByListPattern. Every method runs inside a modPerformance.TraceObject, uses a 5-second
' command timeout, and passes failures to the trace object before rethrowing them. The methods
' share no state beyond that pattern, so they can be called in any order.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Collections.Generic
Partial Public NotInheritable Class clsDbCUSTOMER


#Region "Generated subs and functions"

    ''' <summary>
    ''' Returns a new typed set holding the CUSTOMER row whose fldCustomerID equals
    ''' lngfldCustomerID, or an empty table when there is no match. It runs without a transaction,
    ''' so it cannot be used on a connection that has an open local transaction.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
        ByVal lngfldCustomerID As Long) As clsDsCUSTOMER

        ' The trace object is disposed when the method leaves, whether it returns or throws, so
        ' its span covers the whole query.
        Using trcPerf As New modPerformance.TraceObject()
            Try
                ' The ID is sent as a parameter and never spliced into the text, so this SQL
                ' string stays the same for every call.
                Dim strCommand As String = _
                "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], " & _
                    "[fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], " & _
                    "[fldCustomerActive], [fldCustomerPoints] " & _
                    "FROM [CUSTOMER] " & _
                    "WHERE [fldCustomerID] = @fldCustomerID"

                Using cmdSelect As New SqlCommand(strCommand, scConnection)
                    ' The timeout is in seconds; a query that runs past 5 seconds raises a
                    ' SqlException, which the general Catch below wraps.
                    cmdSelect.CommandTimeout = 5
                    ' A Long value makes AddWithValue infer SqlDbType.BigInt for @fldCustomerID.
                    cmdSelect.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                    ' The adapter opens the connection for the Fill if it is closed and closes it
                    ' afterwards; a connection that is already open is left open.
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsCUSTOMER
                        ' The rows land in the set's table named "CUSTOMER", matched by that
                        ' source-table name.
                        daAdapter.Fill(dsDataSet, "CUSTOMER")
                        ' Returning from inside the Using blocks still disposes the adapter and
                        ' command before the caller gets the set.
                        Return dsDataSet
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ' A thread abort is handed to the trace object and rethrown unchanged, so it is
                ' not wrapped like the errors below.
                trcPerf.Exception(ex)
                Throw
            Catch ex As Exception
                ' Any other failure, such as a timeout, a closed or broken connection, or a bad
                ' column, is passed to the trace object, then rethrown as an ApplicationException.
                ' The message carries the method and table name, and the original exception is
                ' kept as InnerException.
                trcPerf.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: " & _
                    "Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Same query as GetDataSet, with an optional ORDER BY appended. With strOrderBy = Nothing the
    ''' pattern check is skipped and no ORDER BY is added. An empty string still has to pass the
    ''' pattern; if it does, it also adds no ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataSetSort( _
        ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
        ByVal lngfldCustomerID As Long) As clsDsCUSTOMER

        Using trcPerf As New modPerformance.TraceObject()
            Try
                ' This pattern allows only a comma-separated list of column names, each plain or
                ' bracketed, optionally dotted and followed by ASC or DESC. For example,
                ' "[fldCustomerName] DESC, fldCustomerCode" passes, while any other text, such as a
                ' quote, semicolon, dash, parenthesis or further word, is rejected. Nothing skips
                ' this check.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' The failure is thrown inside the Try, so the general Catch wraps it. The
                    ' caller sees an ApplicationException whose InnerException is this one.
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                ' For example, strOrderBy = "fldCustomerName DESC" yields "... WHERE
                ' [fldCustomerID] = @fldCustomerID ORDER BY fldCustomerName DESC". The sort text
                ' is concatenated as is, which is why the pattern check above must stay in front
                ' of it.
                Dim strCommand As String = _
                "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], " & _
                    "[fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], " & _
                    "[fldCustomerActive], [fldCustomerPoints] " & _
                    "FROM [CUSTOMER] " & _
                    "WHERE [fldCustomerID] = @fldCustomerID" & _
                    If(String.IsNullOrEmpty(strOrderBy), "", " ORDER BY " & strOrderBy)

                Using cmdSelect As New SqlCommand(strCommand, scConnection)
                    cmdSelect.CommandTimeout = 5
                    cmdSelect.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsCUSTOMER
                        daAdapter.Fill(dsDataSet, "CUSTOMER")
                        Return dsDataSet
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcPerf.Exception(ex)
                Throw
            Catch ex As Exception
                trcPerf.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataSet: " & _
                    "Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Gives the same query, parameter and result as GetDataSet; only the prefix of the error
    ''' message differs.
    ''' </summary>
    Friend Shared Function GetRecord( _
        ByVal scConnection As SqlConnection, _
        ByVal lngfldCustomerID As Long) As clsDsCUSTOMER

        Using trcPerf As New modPerformance.TraceObject()
            Try
                Dim strCommand As String = _
                "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], " & _
                    "[fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], " & _
                    "[fldCustomerActive], [fldCustomerPoints] " & _
                    "FROM [CUSTOMER] " & _
                    "WHERE [fldCustomerID] = @fldCustomerID"

                Using cmdSelect As New SqlCommand(strCommand, scConnection)
                    cmdSelect.CommandTimeout = 5
                    cmdSelect.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsCUSTOMER
                        daAdapter.Fill(dsDataSet, "CUSTOMER")
                        Return dsDataSet
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcPerf.Exception(ex)
                Throw
            Catch ex As Exception
                trcPerf.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetRecord: " & _
                    "Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the WHERE clause from the parameters themselves: each parameter's name, less its '@',
    ''' is used as the column, and each test is joined with AND. Passing no parameters leaves
    ''' aspParams as an empty array, so the query returns the whole table.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
        ParamArray ByVal aspParams() As SqlParameter) As clsDsCUSTOMER

        Using trcPerf As New modPerformance.TraceObject()
            Try
                Dim strCommand As String
                Dim lstWholeWhere As New List(Of String)
                Dim spParam As SqlParameter

                strCommand = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], " & _
                    "[fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], " & _
                    "[fldCustomerActive], [fldCustomerPoints] " & _
                    "FROM [CUSTOMER]"

                ' Every parameter is checked before anything is sent. One bad name stops the call
                ' before the database is reached, even if earlier names were valid.
                For Each spParam In aspParams
                    ' The leading '@' is required because the same name serves both as the
                    ' placeholder in the SQL and, once trimmed, as the column name.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name. For parameters @fldCustomerCity
                    ' and @fldCustomerActive, the loop and the Join below give "WHERE
                    ' [fldCustomerCity] = @fldCustomerCity AND [fldCustomerActive] =
                    ' @fldCustomerActive".
                    lstWholeWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Without this check an empty list would leave a bare " WHERE " and the query
                ' would fail.
                If lstWholeWhere.Count > 0 Then
                    strCommand &= " WHERE " & Join(lstWholeWhere.ToArray, " AND ")
                End If

                Using cmdSelect As New SqlCommand(strCommand, scConnection)
                    cmdSelect.CommandTimeout = 5
                    ' The caller's own SqlParameter objects are attached to this command. A
                    ' parameter that already belongs to another command's collection makes
                    ' AddRange throw, and the Catch below wraps that error.
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsCUSTOMER
                        daAdapter.Fill(dsDataSet, "CUSTOMER")
                        Return dsDataSet
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcPerf.Exception(ex)
                Throw
            Catch ex As Exception
                trcPerf.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetRecord: " & _
                    "Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like GetRecord with parameters, except that each string value is compared with LIKE.
    ''' The caller must put any wildcards into the value itself, for example "Smi%".
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, _
        ParamArray ByVal aspParams() As SqlParameter) As clsDsCUSTOMER

        Using trcPerf As New modPerformance.TraceObject()
            Try
                Dim strCommand As String
                Dim lstWholeWhere As New List(Of String)
                Dim spParam As SqlParameter

                strCommand = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], " & _
                    "[fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], " & _
                    "[fldCustomerActive], [fldCustomerPoints] " & _
                    "FROM [CUSTOMER]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only the runtime type of Value decides the operator. A Long, a Boolean,
                    ' DBNull or Nothing all fall through to "=".
                    If TypeOf spParam.Value Is String Then
                        ' For @fldCustomerName with Value "Smi%", this adds "[fldCustomerName]
                        ' LIKE @fldCustomerName", which matches names that begin with "Smi".
                        lstWholeWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWholeWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWholeWhere.Count > 0 Then
                    strCommand &= " WHERE " & Join(lstWholeWhere.ToArray, " AND ")
                End If

                Using cmdSelect As New SqlCommand(strCommand, scConnection)
                    cmdSelect.CommandTimeout = 5
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsCUSTOMER
                        daAdapter.Fill(dsDataSet, "CUSTOMER")
                        Return dsDataSet
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcPerf.Exception(ex)
                Throw
            Catch ex As Exception
                trcPerf.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetRecord: " & _
                    "Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the SELECT over the whole table with no WHERE or ORDER BY and returns the first row
    ''' filled, or Nothing if the table is empty. Which row comes first is whatever order the server
    ''' returns.
    ''' </summary>
    Friend Shared Function GetDataRow( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction) _
        As clsDrCUSTOMER

        Using trcPerf As New modPerformance.TraceObject()
            ' Starts as Nothing so that an empty result reaches the Return below unchanged.
            Dim drReturn As clsDrCUSTOMER = Nothing
            Try
                Dim strCommand As String = _
                "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], " & _
                    "[fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], " & _
                    "[fldCustomerActive], [fldCustomerPoints] " & _
                    "FROM [CUSTOMER]"

                ' The command joins stTransaction. This is needed when the connection has an open
                ' local transaction; Nothing is accepted when there is none.
                Using cmdSelect As New SqlCommand(strCommand, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Using dtDataTable As New clsDtCUSTOMER
                            daAdapter.Fill(dtDataTable)
                            ' An empty result skips the cast and leaves drReturn as Nothing.
                            If dtDataTable.Rows.Count > 0 Then
                                ' The DirectCast relies on clsDtCUSTOMER producing rows of type
                                ' clsDrCUSTOMER. If it did not, the InvalidCastException would
                                ' surface wrapped by the Catch below.
                                drReturn = DirectCast(dtDataTable.Rows(0), clsDrCUSTOMER)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcPerf.Exception(ex)
                Throw
            Catch ex As Exception
                trcPerf.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataRow: " & _
                    "Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
            ' The Return sits after the Try, so a successful read, with or without a row, is the
            ' only path that reaches it.
            Return drReturn
        End Using

    End Function

    ''' <summary>
    ''' Builds the same AND-joined equality filter as GetRecord with parameters, but inside
    ''' stTransaction, and keeps only the first matching row. With no parameters it behaves like the
    ''' GetDataRow overload that has no filter.
    ''' </summary>
    Friend Shared Function GetDataRow( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ParamArray ByVal aspParams() As SqlParameter) As clsDrCUSTOMER

        Using trcPerf As New modPerformance.TraceObject()
            Dim drReturn As clsDrCUSTOMER = Nothing
            Try
                Dim strCommand As String
                Dim lstWholeWhere As New List(Of String)
                Dim spParam As SqlParameter


                strCommand = _
                "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], " & _
                    "[fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], " & _
                    "[fldCustomerActive], [fldCustomerPoints] " & _
                    "FROM [CUSTOMER]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' For @fldCustomerCode with Value "C001", this adds "[fldCustomerCode] =
                    ' @fldCustomerCode".
                    lstWholeWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWholeWhere.Count > 0 Then
                    strCommand &= " WHERE " & Join(lstWholeWhere.ToArray, " AND ")
                End If


                Using cmdSelect As New SqlCommand(strCommand, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Using dtDataTable As New clsDtCUSTOMER
                            daAdapter.Fill(dtDataTable)
                            If dtDataTable.Rows.Count > 0 Then
                                ' When several rows match, only the first is returned and the rest
                                ' are dropped, because there is no ORDER BY.
                                drReturn = DirectCast(dtDataTable.Rows(0), clsDrCUSTOMER)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcPerf.Exception(ex)
                Throw
            Catch ex As Exception
                trcPerf.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataRow: " & _
                    "Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
            Return drReturn
        End Using

    End Function

    ''' <summary>
    ''' The LIKE form of the GetDataRow overload that takes parameters. It applies the same type
    ''' rule as GetRecordLike and returns only the first matching row, or Nothing.
    ''' </summary>
    Friend Shared Function GetDataRowLike( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ParamArray ByVal aspParams() As SqlParameter) As clsDrCUSTOMER

        Using trcPerf As New modPerformance.TraceObject()
            Dim drReturn As clsDrCUSTOMER = Nothing
            Try
                Dim strCommand As String
                Dim lstWholeWhere As New List(Of String)
                Dim spParam As SqlParameter


                strCommand = _
                "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], " & _
                    "[fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], " & _
                    "[fldCustomerActive], [fldCustomerPoints] " & _
                    "FROM [CUSTOMER]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' A string value such as "%Pty%" on @fldCustomerName matches names containing
                    ' "Pty". A non-string value, such as True for @fldCustomerActive, is compared
                    ' with "=".
                    If TypeOf spParam.Value Is String Then
                        lstWholeWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWholeWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWholeWhere.Count > 0 Then
                    strCommand &= " WHERE " & Join(lstWholeWhere.ToArray, " AND ")
                End If


                Using cmdSelect As New SqlCommand(strCommand, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Using dtDataTable As New clsDtCUSTOMER
                            daAdapter.Fill(dtDataTable)
                            If dtDataTable.Rows.Count > 0 Then
                                drReturn = DirectCast(dtDataTable.Rows(0), clsDrCUSTOMER)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcPerf.Exception(ex)
                Throw
            Catch ex As Exception
                trcPerf.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataRow: " & _
                    "Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
            Return drReturn
        End Using

    End Function


    ''' <summary>
    ''' Looks up the row by fldCustomerID inside stTransaction and returns it, or Nothing when no
    ''' row has that ID. Because only one value is filtered, at most the first match is kept.
    ''' </summary>
    Friend Shared Function GetDataRow( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal lngfldCustomerID As Long) _
        As clsDrCUSTOMER

        Using trcPerf As New modPerformance.TraceObject()
            Dim drReturn As clsDrCUSTOMER = Nothing
            Try
                Dim strCommand As String = _
                "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], " & _
                    "[fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], " & _
                    "[fldCustomerActive], [fldCustomerPoints] " & _
                    "FROM [CUSTOMER] " & _
                    "WHERE [fldCustomerID] = @fldCustomerID"

                Using cmdSelect As New SqlCommand(strCommand, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    ' This is the same BigInt parameter as in GetDataSet, but the command here is
                    ' bound to the caller's transaction.
                    cmdSelect.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Using dtDataTable As New clsDtCUSTOMER
                            daAdapter.Fill(dtDataTable)
                            If dtDataTable.Rows.Count > 0 Then
                                drReturn = DirectCast(dtDataTable.Rows(0), clsDrCUSTOMER)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcPerf.Exception(ex)
                Throw
            Catch ex As Exception
                trcPerf.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataRow: " & _
                    "Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
            ' Nothing here means that no row has this ID; any database failure throws instead of
            ' returning.
            Return drReturn
        End Using

    End Function

    ''' <summary>
    ''' Returns every CUSTOMER row as a new typed table, in server order, read inside stTransaction.
    ''' An empty table comes back with zero rows, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction) _
        As clsDtCUSTOMER

        Using trcPerf As New modPerformance.TraceObject()
            Try
                Dim strCommand As String = _
                "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], " & _
                    "[fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], " & _
                    "[fldCustomerActive], [fldCustomerPoints] " & _
                    "FROM [CUSTOMER]"

                Using cmdSelect As New SqlCommand(strCommand, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        ' This table is not in a Using block, unlike the one in GetDataRow,
                        ' because ownership passes to the caller with the Return.
                        Dim dtDataTable As New clsDtCUSTOMER
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcPerf.Exception(ex)
                Throw
            Catch ex As Exception
                trcPerf.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: " & _
                    "Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Whole-table read ordered by strOrderBy. The sort text must pass the same check as
    ''' in GetDataSetSort before it is added to the SQL.
    ''' </summary>
    Friend Shared Function GetDataTableSort( _
        ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction) _
        As clsDtCUSTOMER

        ' The check that comes first follows the same rules as in GetDataSetSort. With no WHERE
        ' clause, the ORDER BY is appended straight after FROM [CUSTOMER].
        Using trcPerf As New modPerformance.TraceObject()
            Try
                ' Any failed check throws before any SQL is built, so no query is sent.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                ' For example, strOrderBy = "[fldCustomerPoints] DESC" gives "... FROM [CUSTOMER]
                ' ORDER BY [fldCustomerPoints] DESC", and every row of the table is returned in
                ' that order.
                Dim strCommand As String = _
                "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], " & _
                    "[fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], " & _
                    "[fldCustomerActive], [fldCustomerPoints] " & _
                    "FROM [CUSTOMER]" & _
                    If(String.IsNullOrEmpty(strOrderBy), "", " ORDER BY " & strOrderBy)

                Using cmdSelect As New SqlCommand(strCommand, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dtDataTable As New clsDtCUSTOMER
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcPerf.Exception(ex)
                Throw
            Catch ex As Exception
                trcPerf.Exception(ex)
                Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: " & _
                    "Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows that match an AND-joined set of equality tests, one for each parameter,
    ''' inside stTransaction. Passing no parameters returns the whole table, as the GetDataTable
    ''' overload without parameters does.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ParamArray ByVal aspParams() As SqlParameter) As clsDtCUSTOMER

        Using trcPerf As New modPerformance.TraceObject()
            Try
                Dim strCommand As String
                Dim lstWholeWhere As New List(Of String)
                Dim spParam As SqlParameter

                strCommand = _
                    "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], " & _
                    "[fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], " & _
                    "[fldCustomerActive], [fldCustomerPoints] " & _
                    "FROM [CUSTOMER]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' There is no LIKE branch here. A string value such as "Smi%" is compared with
                    ' "=", so it matches only that literal text.
                    lstWholeWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                Next
                If lstWholeWhere.Count > 0 Then
                    strCommand &= " WHERE " & Join(lstWholeWhere.ToArray, " AND ")
                End If

                Using cmdSelect As New SqlCommand(strCommand, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 5
                    ' The parameters are attached only after the SQL text is complete. Their names
                    ' must match the placeholders added by the loop, and the loop guarantees this
                    ' because it builds each placeholder from the parameter's own name.
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dtDataTable As New clsDtCUSTOMER
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trcPerf.Exception(ex)
                Throw
            Catch ex As Exception
                trcPerf.Exception(ex)
                ' Any failure surfaces as an ApplicationException carrying the original error. A
                ' bad parameter name appears the same way, because that check throws inside this
                ' Try.
                Throw New ApplicationException("clsDbCUSTOMER.GetDataTable: " & _
                    "Error retrieving data from table ""CUSTOMER"": " & ex.Message, ex)
            End Try
        End Using
    End Function


#End Region

End Class
