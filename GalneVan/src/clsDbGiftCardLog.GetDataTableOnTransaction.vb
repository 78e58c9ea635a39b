Imports System.Data.SqlClient
Imports GalneVan.modPerformance

Partial Public NotInheritable Class clsDbGiftCardLog
    ''' <summary>
    ''' Retrieves first <see cref="clsDrGiftCardLog"/> data row found in the clsDtGiftCardLog data table.
    ''' </summary>
    ''' <param name="scConnection">SQL connection to use.</param>
    ''' <param name="stTransaction">Transaction in scope</param>
    ''' <returns>First <see cref="clsDrGiftCardLog"/> data row found, or Nothing if no data row is found.</returns>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, _
                                                stTransaction As SqlTransaction) As clsDrGiftCardLog

        Using clsTrace As New TraceObject()
            Dim drData As clsDrGiftCardLog = Nothing

            Try
                ' There is neither WHERE nor ORDER BY here, so the row returned is whichever row
                ' SQL Server sends first, and that is not defined. On an empty table the result is
                ' Nothing.
                Dim strSQL As String = _
                    "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] " & _
                    "FROM [GiftCardLog]"

                ' The transaction passed in has to be the one pending on scConnection, or Nothing
                ' when no transaction is pending. SqlCommand refuses to run if these disagree.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' The timeout is in seconds, against the SqlCommand default of 30. Every query
                    ' in this class uses the same value.
                    scCommand.CommandTimeout = 60

                    Using scDataAdapter As New SqlDataAdapter(scCommand)

                        Using dt As New clsDtGiftCardLog
                            ' Fill opens the connection if it is closed and closes it again
                            ' afterwards. A connection that is already open stays open.
                            scDataAdapter.Fill(dt)

                            If dt.Rows.Count > 0 Then
                                ' DirectCast depends on clsDtGiftCardLog creating rows of type
                                ' clsDrGiftCardLog. Any other row type throws
                                ' InvalidCastException, which the general handler wraps.
                                drData = DirectCast(dt.Rows(0), clsDrGiftCardLog)
                            End If
                        End Using

                    End Using
                End Using

            Catch eThreadEx As Threading.ThreadAbortException
                ' ThreadAbortException is caught ahead of the general handler so that it is traced
                ' and rethrown as it is, not wrapped in ApplicationException. The runtime raises
                ' it again at the end of any catch block anyway. Catch clauses are tested in
                ' order, so moving this clause below the general one would mean it never runs.
                clsTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                ' The SqlException or other original error survives only as InnerException.
                ' Callers that catch SqlException directly will not see it at the top level.
                Throw New ApplicationException("clsDbGiftCardLog.GetDataRow: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try

            Return (drData)
        End Using

    End Function

    ''' <summary>
    ''' Retrieves first clsDrGiftCardLog data row found in the clsDtGiftCardLog data table.
    ''' </summary>
    ''' <param name="scConnection">SQL connection to use.</param>
    ''' <param name="stTransaction">Transaction in scope</param>
    ''' <param name="aspParams"><see cref="SqlParameter">SqlParameter(s)</see> specifying column name(s) and column value(s) for row(s) to retrieve</param>
    ''' <returns>First <see cref="clsDrGiftCardLog"/> data row found, or Nothing if no data row is found.</returns>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, _
                                                stTransaction As SqlTransaction, _
                                                ParamArray aspParams() As SqlParameter) As clsDrGiftCardLog

        Using clsTrace As New TraceObject()
            Dim drData As clsDrGiftCardLog = Nothing

            Try
                Dim lstParams As New List(Of String)

                Dim strSQL As String = _
                    "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] " & _
                    "FROM [GiftCardLog]"

                For Each spParam As SqlParameter In aspParams
                    ' The "@" check runs before any SQL text is built, so a name without it fails
                    ' before anything is executed. The name is used verbatim as the placeholder.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The parameter name does two jobs: it is the placeholder, and with the "@"
                    ' removed it is the column name. For example "@SiteName" becomes "[SiteName] =
                    ' @SiteName". Trim removes "@" from both ends of the name. The rest of the
                    ' name must be a column of [GiftCardLog], or SQL Server rejects the query. A
                    ' value of Nothing or DBNull produces "= NULL", which matches no rows under
                    ' the default ANSI_NULLS setting.
                    lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next spParam

                If lstParams.Count > 0 Then
                    ' All conditions are joined with AND, so a row has to satisfy every parameter.
                    ' For example, "@GiftCardID" and "@SiteName" give "WHERE [GiftCardID] =
                    ' @GiftCardID AND [SiteName] = @SiteName". With no parameters there is no
                    ' WHERE clause, and the result is the same as the overload without parameters.
                    strSQL &= " WHERE " & Join(lstParams.ToArray(), " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' A SqlParameter can belong to only one SqlParameterCollection. Parameter
                    ' objects already held by another command's collection are rejected here, and
                    ' that error is wrapped like any other.
                    scCommand.Parameters.AddRange(aspParams)

                    Using scDataAdapter As New SqlDataAdapter(scCommand)

                        Using dt As New clsDtGiftCardLog
                            scDataAdapter.Fill(dt)

                            If dt.Rows.Count > 0 Then
                                drData = DirectCast(dt.Rows(0), clsDrGiftCardLog)
                            End If
                        End Using

                    End Using
                End Using

            Catch eThreadEx As Threading.ThreadAbortException
                clsTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                ' The wrapping is the same as in the unfiltered overload. A parameter-name error
                ' thrown above is wrapped again here.
                Throw New ApplicationException("clsDbGiftCardLog.GetDataRow: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try

            Return (drData)
        End Using

    End Function

    ''' <summary>
    ''' Retrieves the first <see cref="clsDrGiftCardLog"/> data row found in the clsDtGiftCardLog data table.
    ''' </summary>
    ''' <param name="scConnection">SQL connection to use.</param>
    ''' <param name="stTransaction">Transaction in scope</param>
    ''' <param name="aspParams"><see cref="SqlParameter">SqlParameter(s)</see> specifying column name(s) and column value(s) for row(s) to retrieve</param>
    ''' <returns>First <see cref="clsDrGiftCardLog"/> data row found, or Nothing if no data row is found.</returns>
    ''' <remarks>Specifying LIKE within this method is implied for string values to be retrieved, so including this within the strSearchString is redundant.</remarks>
    Friend Shared Function GetDataRowLike(scConnection As SqlConnection, stTransaction As SqlTransaction,
                                                    ParamArray aspParams() As SqlParameter) As clsDrGiftCardLog

        Using clsTrace As New TraceObject()
            Dim drData As clsDrGiftCardLog = Nothing

            Try
                Dim lstParams As New List(Of String)

                Dim strSQL As String = _
                    "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] " & _
                    "FROM [GiftCardLog]"

                For Each spParam As SqlParameter In aspParams
                    ' The name rule is the same as in GetDataRow: a leading "@" is required, and
                    ' the rest of the name is the column name.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Only String values are compared with LIKE, so the caller puts any wildcards
                    ' in the value itself. For example "North%" matches every site name starting
                    ' with North. A string with no % or _ has to match as a whole. Guid, numeric,
                    ' Nothing and DBNull values are not String, so they fall through to "=".
                    If TypeOf (spParam.Value) Is String Then
                        lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam

                If lstParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray(), " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using scDataAdapter As New SqlDataAdapter(scCommand)

                        Using dt As New clsDtGiftCardLog
                            scDataAdapter.Fill(dt)

                            If dt.Rows.Count > 0 Then
                                drData = DirectCast(dt.Rows(0), clsDrGiftCardLog)
                            End If
                        End Using

                    End Using
                End Using

            Catch eThreadEx As Threading.ThreadAbortException
                clsTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                ' The wrapping is the same as in GetDataRow. The message text names GetDataRow.
                Throw New ApplicationException("clsDbGiftCardLog.GetDataRow: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try

            Return (drData)
        End Using
    End Function

    ''' <summary>
    ''' Retrieves first <see cref="clsDrGiftCardLog"/> data row found in the clsDtGiftCardLog data table.
    ''' </summary>
    ''' <param name="scConnection">SQL connection to use.</param>
    ''' <param name="stTransaction">Transaction in scope</param>
    ''' <param name="guidGiftCardLogID">Primary key [GiftCardLogID] of the row to retrieve.</param>
    ''' <returns>First <see cref="clsDrGiftCardLog"/> data row found, or Nothing if no data row is found.</returns>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, _
                                                stTransaction As SqlTransaction, _
                                                guidGiftCardLogID As Guid) As clsDrGiftCardLog

        Using clsTrace As New TraceObject()
            Dim drData As clsDrGiftCardLog = Nothing

            Try
                Dim strSQL As String = _
                    "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] " & _
                    "FROM [GiftCardLog] " & _
                    "WHERE [GiftCardLogID] = @GiftCardLogID"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' AddWithValue with a Guid sends a uniqueidentifier. When no row matches, the
                    ' result is Nothing.
                    scCommand.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)

                    Using scDataAdapter As New SqlDataAdapter(scCommand)

                        Using dt As New clsDtGiftCardLog
                            scDataAdapter.Fill(dt)

                            If dt.Rows.Count > 0 Then
                                drData = DirectCast(dt.Rows(0), clsDrGiftCardLog)
                            End If
                        End Using

                    End Using
                End Using


            Catch eThreadEx As Threading.ThreadAbortException
                clsTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.GetDataRow: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try

            Return (drData)
        End Using

    End Function
    ''' <summary>
    ''' Retrieve all <see cref="clsDrGiftCardLog">clsDrGiftCardLog Data Rows</see>.
    ''' </summary>
    ''' <param name="scConnection">SQL connection to use.</param>
    ''' <param name="stTransaction">Transaction in scope</param>
    ''' <returns>clsDtGiftCardLog Data Table object populated with the data retrieved.</returns>
    ''' <remarks>
    ''' Select [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] column data
    ''' from table [GiftCardLog] and load into clsDtGiftCardLog Data Table object.
    ''' </remarks>
    Friend Shared Function GetDataTable(scConnection As SqlConnection,
                                                  stTransaction As SqlTransaction) As clsDtGiftCardLog

        ' dt is assigned only inside the Try. Every failure path throws, so Return only ever
        ' receives an assigned table.
        Using clsTrace As New TraceObject()
            Dim dt As clsDtGiftCardLog

            Try
                Dim strSQL As String = _
                    "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] " & _
                    "FROM [GiftCardLog]"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using scDataAdapter As New SqlDataAdapter(scCommand)

                        dt = New clsDtGiftCardLog
                        ' When nothing matches, this is an empty table, never Nothing.
                        scDataAdapter.Fill(dt)
                    End Using
                End Using

            Catch eThreadEx As Threading.ThreadAbortException
                clsTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try

            Return (dt)
        End Using

    End Function

    ''' <summary>
    ''' Retrieve all <see cref="clsDrGiftCardLog">clsDrGiftCardLog Data Rows</see>.
    ''' </summary>
    ''' <param name="strOrderBy">String containing ORDER BY SQL Statement clause for sort purposes.</param>
    ''' <param name="scConnection">SQL connection to use.</param>
    ''' <param name="stTransaction">Transaction in scope</param>
    ''' <returns>clsDtGiftCardLog Data Table object populated with the data retrieved.</returns>
    ''' <remarks>
    ''' Select [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] column data
    ''' from table [GiftCardLog] and load into clsDtGiftCardLog Data Table object.
    ''' </remarks>
    Friend Shared Function GetDataTableSort(strOrderBy As String,
                                                      scConnection As SqlConnection,
                                                      stTransaction As SqlTransaction) As clsDtGiftCardLog

        Using clsTrace As New TraceObject()
            Dim dt As clsDtGiftCardLog

            Try
                ' strOrderBy goes into the SQL text unchanged and unparameterised. It has to be a
                ' valid ORDER BY list over the selected columns, for example "[TimestampUTC] DESC,
                ' [SiteName]".
                Dim strSQL As String = _
                    "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] " & _
                    "FROM [GiftCardLog] " & _
                    "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using scDataAdapter As New SqlDataAdapter(scCommand)

                        dt = New clsDtGiftCardLog
                        scDataAdapter.Fill(dt)
                    End Using
                End Using

            Catch eThreadEx As Threading.ThreadAbortException
                clsTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try

            Return (dt)
        End Using

    End Function

    ''' <summary>
    ''' Retrieve a range of <see cref="clsDrGiftCardLog">clsDrGiftCardLog Data Rows</see>
    ''' </summary>
    ''' <param name="scConnection">SQL connection to use.</param>
    ''' <param name="stTransaction">Transaction in scope</param>
    ''' <param name="aspParams"><see cref="SqlParameter">SqlParameter(s)</see> specifying column name(s) and column value(s) for row(s) to retrieve</param>
    ''' <returns>clsDtGiftCardLog Data Table object populated with the data retrieved.</returns>
    ''' <remarks>
    ''' Select [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] column data
    ''' from table [GiftCardLog] and load into clsDtGiftCardLog Data Table object.
    ''' </remarks>
    Friend Shared Function GetDataTable(scConnection As SqlConnection,
                                                  stTransaction As SqlTransaction,
                                                  ParamArray aspParams() As SqlParameter) As clsDtGiftCardLog

        Using clsTrace As New TraceObject()
            Dim dt As clsDtGiftCardLog

            Try
                Dim lstParams As New List(Of String)

                Dim strSQL As String = _
                    "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] " & _
                    "FROM [GiftCardLog]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Each parameter adds one equality condition named after its column, as in
                    ' GetDataRow. An empty parameter list returns every row.
                    lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next spParam

                If lstParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray(), " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using scDataAdapter As New SqlDataAdapter(scCommand)

                        dt = New clsDtGiftCardLog
                        scDataAdapter.Fill(dt)
                    End Using
                End Using

            Catch eThreadEx As Threading.ThreadAbortException
                clsTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try

            Return (dt)
        End Using

    End Function

    ''' <summary>
    ''' Retrieve a range of <see cref="clsDrGiftCardLog">clsDrGiftCardLog Data Rows</see>
    ''' </summary>
    ''' <param name="strOrderBy">String containing ORDER BY SQL Statement clause for sort purposes.</param>
    ''' <param name="scConnection">SQL connection to use.</param>
    ''' <param name="stTransaction">Transaction in scope</param>
    ''' <param name="aspParams"><see cref="SqlParameter">SqlParameter(s)</see> specifying column name(s) and column value(s) for row(s) to retrieve</param>
    ''' <returns>clsDtGiftCardLog Data Table object populated with the data retrieved.</returns>
    ''' <remarks>
    ''' Select [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] column data
    ''' from table [GiftCardLog] and load into clsDtGiftCardLog Data Table object.
    ''' </remarks>
    Friend Shared Function GetDataTableSort(strOrderBy As String,
                                                      scConnection As SqlConnection,
                                                      stTransaction As SqlTransaction,
                                                      ParamArray aspParams() As SqlParameter) As clsDtGiftCardLog

        Using clsTrace As New TraceObject()
            Dim dt As clsDtGiftCardLog

            Try
                Dim lstParams As New List(Of String)

                Dim strSQL As String = _
                    "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] " & _
                    "FROM [GiftCardLog]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The filter is built as in GetDataTable with parameters, and strOrderBy is
                    ' then added after it.
                    lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next spParam

                If lstParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray(), " AND ")
                End If

                ' ORDER BY has to come after the WHERE clause. That is why it is added only once
                ' the filter text has been built, and why it is added even when there are no
                ' parameters.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using scDataAdapter As New SqlDataAdapter(scCommand)

                        dt = New clsDtGiftCardLog
                        scDataAdapter.Fill(dt)
                    End Using
                End Using

            Catch eThreadEx As Threading.ThreadAbortException
                clsTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try

            Return (dt)
        End Using

    End Function

    ''' <summary>
    ''' Retrieve a range of <see cref="clsDrGiftCardLog">clsDrGiftCardLog Data Rows</see>, using LIKE for string values.
    ''' </summary>
    ''' <param name="scConnection">SQL connection to use.</param>
    ''' <param name="stTransaction">Transaction in scope</param>
    ''' <param name="aspParams"><see cref="SqlParameter">SqlParameter(s)</see> specifying column name(s) and column value(s) for row(s) to retrieve</param>
    ''' <returns>clsDtGiftCardLog Data Table object populated with the data retrieved.</returns>
    ''' <remarks>Specifying LIKE within this method is implied for string values, so including this within the strSearchString is redundant.</remarks>
    Friend Shared Function GetDataTableLike(scConnection As SqlConnection, stTransaction As SqlTransaction,
                                                      ParamArray aspParams() As SqlParameter) As clsDtGiftCardLog

        Using clsTrace As New TraceObject()
            Dim dt As clsDtGiftCardLog

            Try
                Dim lstParams As New List(Of String)

                Dim strSQL As String = _
                    "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] " & _
                    "FROM [GiftCardLog]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The rule is the same as in GetDataRowLike: String values use LIKE with
                    ' wildcards supplied by the caller, and everything else uses "=".
                    If TypeOf (spParam.Value) Is String Then
                        lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam

                If lstParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray(), " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using scDataAdapter As New SqlDataAdapter(scCommand)

                        dt = New clsDtGiftCardLog
                        scDataAdapter.Fill(dt)
                    End Using
                End Using

            Catch eThreadEx As Threading.ThreadAbortException
                clsTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try

            Return (dt)
        End Using

    End Function

    ''' <summary>
    ''' Retrieve a range of <see cref="clsDrGiftCardLog">clsDrGiftCardLog Data Rows</see>, using LIKE for string values.
    ''' </summary>
    ''' <param name="strOrderBy">String containing ORDER BY SQL Statement clause for sort purposes.</param>
    ''' <param name="scConnection">SQL connection to use.</param>
    ''' <param name="stTransaction">Transaction in scope</param>
    ''' <param name="aspParams"><see cref="SqlParameter">SqlParameter(s)</see> specifying column name(s) and column value(s) for row(s) to retrieve</param>
    ''' <returns>clsDtGiftCardLog Data Table object populated with the data retrieved.</returns>
    ''' <remarks>Specifying LIKE within this method is implied for string values, so including this within the strSearchString is redundant.</remarks>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String,
                                                          scConnection As SqlConnection, stTransaction As SqlTransaction,
                                                          ParamArray aspParams() As SqlParameter) As clsDtGiftCardLog

        Using clsTrace As New TraceObject()
            Dim dt As clsDtGiftCardLog

            Try
                Dim lstParams As New List(Of String)

                Dim strSQL As String = _
                    "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] " & _
                    "FROM [GiftCardLog]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' String values use LIKE and everything else uses "=". The sort is added only
                    ' after the WHERE text is complete.
                    If TypeOf (spParam.Value) Is String Then
                        lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParams.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam

                If lstParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstParams.ToArray(), " AND ")
                End If

                ' strOrderBy is added verbatim after the WHERE clause, with the same requirements
                ' as in GetDataTableSort.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using scDataAdapter As New SqlDataAdapter(scCommand)

                        dt = New clsDtGiftCardLog
                        scDataAdapter.Fill(dt)
                    End Using
                End Using

            Catch eThreadEx As Threading.ThreadAbortException
                clsTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try

            Return (dt)
        End Using
    End Function

    ''' <summary>
    ''' Retrieves range of <see cref="clsDrGiftCardLog">clsDrGiftCardLog Data Rows</see>. 
    ''' </summary>
    ''' <param name="scConnection">SQL connection to use.</param>
    ''' <param name="stTransaction">Transaction in scope</param>
    ''' <param name="guidGiftCardLogID">Primary key [GiftCardLogID] of the row to retrieve.</param>
    ''' <returns>clsDtGiftCardLog Data Table object populated with the data retrieved.</returns>
    ''' <remarks>
    ''' Select [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] column data 
    ''' from table [GiftCardLog] and load into clsDtGiftCardLog Data Table object.
    ''' </remarks>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, _
                                                  stTransaction As SqlTransaction, _
                                                  guidGiftCardLogID As Guid) As clsDtGiftCardLog

        Using clsTrace As New TraceObject()
            Dim dt As clsDtGiftCardLog

            Try
                Dim strSQL As String = _
                    "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] " & _
                    "FROM [GiftCardLog] " & _
                    "WHERE [GiftCardLogID] = @GiftCardLogID"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' Every row whose [GiftCardLogID] matches goes into the table. When none
                    ' match, the table is empty rather than Nothing.
                    scCommand.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)

                    Using scDataAdapter As New SqlDataAdapter(scCommand)

                        dt = New clsDtGiftCardLog
                        scDataAdapter.Fill(dt)
                    End Using
                End Using

            Catch eThreadEx As Threading.ThreadAbortException
                clsTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try

            Return (dt)
        End Using
    End Function

    ''' <summary>
    ''' Retrieves range of <see cref="clsDrGiftCardLog">clsDrGiftCardLog Data Rows</see>.
    ''' </summary>
    ''' <param name="strOrderBy">String containing ORDER BY SQL Statement clause for sort purposes.</param>
    ''' <param name="scConnection">SQL connection to use.</param>
    ''' <param name="stTransaction">Transaction in scope</param>
    ''' <param name="guidGiftCardLogID">Primary key [GiftCardLogID] of the row to retrieve.</param>
    ''' <returns>clsDtGiftCardLog Data Table object populated with the data retrieved.</returns>
    ''' <remarks>
    ''' Select [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] column data
    ''' from table [GiftCardLog] and load into clsDtGiftCardLog Data Table object.
    ''' </remarks>
    Friend Shared Function GetDataTableSort(strOrderBy As String,
                                                      scConnection As SqlConnection, _
                                                      stTransaction As SqlTransaction, _
                                                      guidGiftCardLogID As Guid) As clsDtGiftCardLog

        Using clsTrace As New TraceObject()
            Dim dt As clsDtGiftCardLog

            Try
                Dim strSQL As String = _
                    "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] " & _
                    "FROM [GiftCardLog] " & _
                    "WHERE [GiftCardLogID] = @GiftCardLogID " & _
                    "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)

                    Using scDataAdapter As New SqlDataAdapter(scCommand)

                        dt = New clsDtGiftCardLog
                        scDataAdapter.Fill(dt)
                    End Using
                End Using

            Catch eThreadEx As Threading.ThreadAbortException
                clsTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try

            Return (dt)
        End Using
    End Function

    ''' <summary>
    ''' Retrieves range of <see cref="clsDrGiftCardLog">clsDrGiftCardLog Data Rows</see>.
    ''' </summary>
    ''' <param name="scConnection">SQL connection to use.</param>
    ''' <param name="stTransaction">Transaction in scope</param>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsGiftCardLog

        Using clsTrace As New TraceObject()
            Dim ds As clsDsGiftCardLog

            Try
                Dim strSQL As String = _
                    "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] " & _
                    "FROM [GiftCardLog]"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using scDataAdapter As New SqlDataAdapter(scCommand)

                        ds = New clsDsGiftCardLog
                        ' The rows go into the data set table named "GiftCardLog". Fill adds a new
                        ' table by that name if none exists, so this name has to match the typed
                        ' table for its rows to be typed.
                        scDataAdapter.Fill(ds, "GiftCardLog")
                    End Using
                End Using

            Catch eThreadEx As Threading.ThreadAbortException
                clsTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try

            Return (ds)
        End Using
    End Function

    ''' <summary>
    ''' Retrieves range of <see cref="clsDrGiftCardLog">clsDrGiftCardLog Data Rows</see>.
    ''' </summary>
    ''' <param name="strOrderBy">String containing ORDER BY SQL Statement clause for sort purposes.</param>
    ''' <param name="scConnection">SQL connection to use.</param>
    ''' <param name="stTransaction">Transaction in scope</param>
    ''' <returns>clsDsGiftCardLog Data Set object populated with the data retrieved.</returns>
    ''' <remarks>
    ''' Select [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] column data
    ''' from table [GiftCardLog] and load into clsDtGiftCardLog Data Table object.
    ''' </remarks>
    Friend Shared Function GetDataSetSort(strOrderBy As String,
                                                    scConnection As SqlConnection,
                                                    stTransaction As SqlTransaction) As clsDsGiftCardLog

        Using clsTrace As New TraceObject()
            Dim ds As clsDsGiftCardLog

            Try
                ' The sort clause is built as in GetDataTableSort.
                Dim strSQL As String = _
                    "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] " & _
                    "FROM [GiftCardLog] " & _
                    "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using scDataAdapter As New SqlDataAdapter(scCommand)

                        ds = New clsDsGiftCardLog
                        ' The same table-name rule applies as in GetDataSet. The rows arrive in
                        ' the order given by strOrderBy.
                        scDataAdapter.Fill(ds, "GiftCardLog")
                    End Using
                End Using

            Catch eThreadEx As Threading.ThreadAbortException
                clsTrace.Exception(eThreadEx)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & ex.Message, ex)
            End Try

            Return (ds)
        End Using
    End Function
End Class
