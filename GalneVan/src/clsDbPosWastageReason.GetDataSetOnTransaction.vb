' Reads rows of the PosWastageReason table (WastageReasonID, Text and Enabled) over a connection
' and transaction the caller supplies, and returns them as a clsDtPosWastageReason table or a
' clsDsPosWastageReason data set. Each method builds one SELECT over those three columns. It may
' add a WHERE clause, either built from the names of the SqlParameters passed in or fixed on
' WastageReasonID, and the Sort variants then append ORDER BY. The query runs through a
' SqlDataAdapter with a 60-second timeout. The methods share no state and none opens, commits or
' closes the transaction, so the caller owns that lifetime. On failure, each method passes the
' exception to a trace object and rethrows it.
Partial Public NotInheritable Class clsDbPosWastageReason

    ''' <summary>
    ''' Returns the rows whose columns equal the given parameters, one equality test per parameter,
    ''' joined with AND. With no parameters every row is returned. A call passing a single Int32
    ''' after the transaction binds to the Int32 overload below rather than to this ParamArray form,
    ''' because Visual Basic prefers a candidate that does not need ParamArray expansion.
    ''' </summary>
    Friend Shared Function GetDataTable(
        ByVal scConnection As System.Data.SqlClient.SqlConnection,
        ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
        ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtPosWastageReason
        ' The trace object lives for the whole call, including both Catch blocks, so it is still
        ' usable when they report an exception, and it is disposed only after the method has
        ' returned or thrown.
        Using objTrace As New modPerformance.TraceObject
            Try

                ' The result stays Nothing until the table is created just before Fill. Because
                ' every failure is rethrown, a caller never receives a half-filled table.
                GetDataTable = Nothing

                ' Each element is one "[Column] = @Column" condition, and the list is only joined
                ' into SQL after all parameters have been checked.
                Dim astrWhereParts As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [WastageReasonID], [Text], [Enabled]" &
                " FROM [PosWastageReason]"
                ' The column name comes from the parameter name, not from its value. For example,
                ' parameters @Text = "Broken" and @Enabled = True produce " WHERE [Text] = @Text
                ' AND [Enabled] = @Enabled", and the values travel separately as bound parameters.
                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    ' This exception is thrown inside the Try, so the general Catch below wraps
                    ' it. The caller sees, for example, "clsDbPosWastageReason.GetDataTable: Error
                    ' retrieving data from table "PosWastageReason": Parameter name missing
                    ' leading '@'. Parameter: Text", with the original exception kept as
                    ' InnerException.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name, so "@Text" becomes "[Text]"
                    ' while the placeholder keeps its '@'. The name must therefore match a real
                    ' column, or SQL Server rejects the query when Fill runs.
                    astrWhereParts.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' An empty ParamArray leaves the list empty, so no WHERE is added and the whole
                ' table is read.
                If astrWhereParts.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhereParts.ToArray, " AND ")
                End If

                ' Passing stTransaction lets the read see uncommitted changes made earlier in the
                ' same transaction. SqlClient requires a command on a connection with an open
                ' local transaction to carry that transaction; when stTransaction is Nothing, the
                ' command runs outside any transaction.
                Using scComm As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' CommandTimeout is in seconds, so a query that runs longer than a minute
                    ' fails and lands in the general Catch.
                    scComm.CommandTimeout = 60
                    ' These are the same SqlParameter objects the caller passed in, now attached
                    ' to this command, so their names must match the placeholders written into the
                    ' WHERE clause above.
                    scComm.Parameters.AddRange(aspParams)
                    Using sdaAdapter As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scComm)
                        GetDataTable = New clsDtPosWastageReason
                        ' Fill runs the SELECT and adds one row per result. If the connection is
                        ' closed, Fill opens it and closes it again afterwards; a connection with
                        ' a transaction must already be open.
                        sdaAdapter.Fill(GetDataTable)
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' A thread abort is reported but rethrown unchanged with Throw rather than
                ' wrapped, so it keeps its type and stack and is not turned into an
                ' ApplicationException by the next Catch.
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                ' Every other failure, including SQL errors, timeouts and the missing '@' check,
                ' reaches the caller as an ApplicationException. Its message names the method
                ' family and the table, and the original exception is kept as InnerException.
                Throw New System.ApplicationException("clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same filtering as the equality GetDataTable, plus an ordering. When strOrderBy is Nothing or
    ''' empty, the clause becomes ORDER BY (SELECT NULL), which keeps the SQL valid but requests no
    ''' particular row order.
    ''' </summary>
    Friend Shared Function GetDataTableSort(
        ByVal strOrderBy As String,
        ByVal scConnection As System.Data.SqlClient.SqlConnection,
        ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
        ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtPosWastageReason
        Using objTrace As New modPerformance.TraceObject
            Try

                ' As in GetDataTable, the result is only assigned once the query is ready to run.
                GetDataTableSort = Nothing

                Dim astrWhereParts As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [WastageReasonID], [Text], [Enabled]" &
                " FROM [PosWastageReason]"
                ' Builds the same equality conditions as GetDataTable, so an empty ParamArray
                ' again means no WHERE clause.
                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    astrWhereParts.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If astrWhereParts.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhereParts.ToArray, " AND ")
                End If
                ' strOrderBy is appended as-is, so it must be a complete ordering list such as
                ' "[Text] DESC". It
                ' goes after the WHERE clause because SQL requires that order.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' At this point the text reads, for example, "SELECT ... FROM [PosWastageReason]
                ' WHERE [Enabled] = @Enabled ORDER BY [Text] DESC".
                Using scComm As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scComm.CommandTimeout = 60
                    scComm.Parameters.AddRange(aspParams)
                    Using sdaAdapter As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scComm)
                        GetDataTableSort = New clsDtPosWastageReason
                        sdaAdapter.Fill(GetDataTableSort)
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataTableLike(
        ByVal scConnection As System.Data.SqlClient.SqlConnection,
        ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
        ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtPosWastageReason
        Using objTrace As New modPerformance.TraceObject
            Try

                GetDataTableLike = Nothing

                Dim astrWhereParts As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [WastageReasonID], [Text], [Enabled]" &
                " FROM [PosWastageReason]"
                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, not on SqlDbType. A value
                    ' of DBNull.Value or Nothing is not a String and therefore gets "=".
                    If TypeOf spParam.Value Is String Then
                        astrWhereParts.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Numbers, Booleans and other non-string values keep exact equality even
                        ' in this method.
                        astrWhereParts.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhereParts.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhereParts.ToArray, " AND ")
                End If

                Using scComm As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scComm.CommandTimeout = 60
                    ' The wildcard characters stay inside the bound value, so they take effect
                    ' through LIKE without being written into the SQL text.
                    scComm.Parameters.AddRange(aspParams)
                    Using sdaAdapter As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scComm)
                        GetDataTableLike = New clsDtPosWastageReason
                        sdaAdapter.Fill(GetDataTableLike)
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataTableLikeSort(
        ByVal strOrderBy As String,
        ByVal scConnection As System.Data.SqlClient.SqlConnection,
        ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
        ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtPosWastageReason
        Using objTrace As New modPerformance.TraceObject
            Try

                GetDataTableLikeSort = Nothing

                Dim astrWhereParts As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [WastageReasonID], [Text], [Enabled]" &
                " FROM [PosWastageReason]"
                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Same String test as in GetDataTableLike: only String values switch to LIKE.
                    If TypeOf spParam.Value Is String Then
                        astrWhereParts.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhereParts.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhereParts.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhereParts.ToArray, " AND ")
                End If
                ' The same rules for strOrderBy apply here as in GetDataTableSort: it is appended
                ' as-is.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The finished SQL holds the WHERE conditions first and the ORDER BY last.
                ' AddRange on the next line supplies the values for every placeholder.
                Using scComm As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scComm.CommandTimeout = 60
                    scComm.Parameters.AddRange(aspParams)
                    Using sdaAdapter As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scComm)
                        GetDataTableLikeSort = New clsDtPosWastageReason
                        sdaAdapter.Fill(GetDataTableLikeSort)
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads the rows whose WastageReasonID equals the given number, with no caller-built
    ''' conditions. An ID that matches nothing yields an empty table, not Nothing or an exception.
    ''' </summary>
    Friend Shared Function GetDataTable(
        ByVal scConnection As System.Data.SqlClient.SqlConnection,
        ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
        ByVal intWastageReasonID As System.Int32) As clsDtPosWastageReason
        Using objTrace As New modPerformance.TraceObject
            Try

                GetDataTable = Nothing

                ' The placeholder is fixed here, so only the name "@WastageReasonID" added below
                ' can satisfy it.
                Dim strSQL As String = "SELECT [WastageReasonID], [Text], [Enabled]" &
                " FROM [PosWastageReason]" &
                " WHERE [WastageReasonID] = @WastageReasonID"

                Using scComm As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scComm.CommandTimeout = 60

                    ' AddWithValue infers the SQL type from the Int32 argument, so the parameter
                    ' is sent as int.
                    scComm.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)
                    Using sdaAdapter As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scComm)
                        GetDataTable = New clsDtPosWastageReason
                        sdaAdapter.Fill(GetDataTable)
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads the rows for one WastageReasonID, ordered by strOrderBy, or with no requested order
    ''' when strOrderBy is Nothing or empty.
    ''' </summary>
    Friend Shared Function GetDataTableSort(
        ByVal strOrderBy As String,
        ByVal scConnection As System.Data.SqlClient.SqlConnection,
        ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
        ByVal intWastageReasonID As System.Int32) As clsDtPosWastageReason
        Using objTrace As New modPerformance.TraceObject
            Try

                GetDataTableSort = Nothing

                ' ORDER BY is built into the same expression after the fixed WHERE, so this query
                ' needs no list of conditions.
                Dim strSQL As String = "SELECT [WastageReasonID], [Text], [Enabled]" &
                " FROM [PosWastageReason]" &
                " WHERE [WastageReasonID] = @WastageReasonID" &
                " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scComm As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scComm.CommandTimeout = 60

                    scComm.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)
                    Using sdaAdapter As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scComm)
                        GetDataTableSort = New clsDtPosWastageReason
                        sdaAdapter.Fill(GetDataTableSort)
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosWastageReason.GetDataTable: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads the whole table into a new clsDsPosWastageReason. With only a connection and a
    ''' transaction as arguments, a call binds here rather than to the ParamArray overload below.
    ''' </summary>
    Friend Shared Function GetDataSet(
        ByVal scConnection As System.Data.SqlClient.SqlConnection,
        ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As clsDsPosWastageReason
        Using objTrace As New modPerformance.TraceObject
            Try

                GetDataSet = Nothing

                Dim strSQL As String = "SELECT [WastageReasonID], [Text], [Enabled]" &
                " FROM [PosWastageReason]"

                Using scComm As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scComm.CommandTimeout = 60

                    Using sdaAdapter As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scComm)
                        GetDataSet = New clsDsPosWastageReason
                        ' The second argument names the DataTable inside the data set that
                        ' receives the rows. Fill creates a table by that name if the data set
                        ' does not already contain one.
                        sdaAdapter.Fill(GetDataSet, "PosWastageReason")
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosWastageReason.GetDataSet: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads every row into a data set in the order strOrderBy gives, falling back to ORDER BY
    ''' (SELECT NULL) when it is Nothing or empty.
    ''' </summary>
    Friend Shared Function GetDataSetSort(
        ByVal strOrderBy As String,
        ByVal scConnection As System.Data.SqlClient.SqlConnection,
        ByVal stTransaction As System.Data.SqlClient.SqlTransaction) As clsDsPosWastageReason
        Using objTrace As New modPerformance.TraceObject
            Try

                GetDataSetSort = Nothing

                ' Without a WHERE clause, ORDER BY follows the FROM directly.
                Dim strSQL As String = "SELECT [WastageReasonID], [Text], [Enabled]" &
                " FROM [PosWastageReason]" &
                " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scComm As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scComm.CommandTimeout = 60

                    Using sdaAdapter As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scComm)
                        GetDataSetSort = New clsDsPosWastageReason
                        ' Rows go into the table named PosWastageReason, in the order the server
                        ' returned them.
                        sdaAdapter.Fill(GetDataSetSort, "PosWastageReason")
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosWastageReason.GetDataSet: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataSet(
        ByVal scConnection As System.Data.SqlClient.SqlConnection,
        ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
        ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsPosWastageReason
        Using objTrace As New modPerformance.TraceObject
            Try

                GetDataSet = Nothing

                Dim astrWhereParts As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [WastageReasonID], [Text], [Enabled]" &
                " FROM [PosWastageReason]"
                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' For example, a single @Enabled = False gives " WHERE [Enabled] = @Enabled".
                    astrWhereParts.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If astrWhereParts.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhereParts.ToArray, " AND ")
                End If

                Using scComm As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scComm.CommandTimeout = 60
                    scComm.Parameters.AddRange(aspParams)
                    Using sdaAdapter As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scComm)
                        GetDataSet = New clsDsPosWastageReason
                        ' The filtered rows are loaded into the PosWastageReason table of the new
                        ' data set.
                        sdaAdapter.Fill(GetDataSet, "PosWastageReason")
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosWastageReason.GetDataSet: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Data-set counterpart of the equality GetDataTableSort: equality conditions first, then ORDER
    ''' BY strOrderBy, or (SELECT NULL) when that is empty.
    ''' </summary>
    Friend Shared Function GetDataSetSort(
        ByVal strOrderBy As String,
        ByVal scConnection As System.Data.SqlClient.SqlConnection,
        ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
        ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsPosWastageReason
        Using objTrace As New modPerformance.TraceObject
            Try

                GetDataSetSort = Nothing

                Dim astrWhereParts As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [WastageReasonID], [Text], [Enabled]" &
                " FROM [PosWastageReason]"
                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    astrWhereParts.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If astrWhereParts.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhereParts.ToArray, " AND ")
                End If
                ' This comes after the WHERE clause, because SQL Server accepts ORDER BY only
                ' after the filter.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scComm As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scComm.CommandTimeout = 60
                    scComm.Parameters.AddRange(aspParams)
                    Using sdaAdapter As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scComm)
                        GetDataSetSort = New clsDsPosWastageReason
                        sdaAdapter.Fill(GetDataSetSort, "PosWastageReason")
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosWastageReason.GetDataSet: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Data-set counterpart of GetDataTableLike. String values are matched with LIKE and all other
    ''' values with "=", so the caller supplies wildcards such as % inside the string values.
    ''' </summary>
    Friend Shared Function GetDataSetLike(
        ByVal scConnection As System.Data.SqlClient.SqlConnection,
        ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
        ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsPosWastageReason
        Using objTrace As New modPerformance.TraceObject
            Try

                GetDataSetLike = Nothing

                Dim astrWhereParts As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [WastageReasonID], [Text], [Enabled]" &
                " FROM [PosWastageReason]"
                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' As in the table version, only a String Value switches the condition to LIKE.
                    If TypeOf spParam.Value Is String Then
                        astrWhereParts.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhereParts.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhereParts.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhereParts.ToArray, " AND ")
                End If

                Using scComm As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scComm.CommandTimeout = 60
                    scComm.Parameters.AddRange(aspParams)
                    Using sdaAdapter As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scComm)
                        GetDataSetLike = New clsDsPosWastageReason
                        sdaAdapter.Fill(GetDataSetLike, "PosWastageReason")
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosWastageReason.GetDataSet: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Data-set counterpart of GetDataTableLikeSort. It builds LIKE or equality conditions per
    ''' parameter, joins them with AND, and then appends the caller's ORDER BY, or (SELECT NULL)
    ''' when none is given.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(
        ByVal strOrderBy As String,
        ByVal scConnection As System.Data.SqlClient.SqlConnection,
        ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
        ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsPosWastageReason
        Using objTrace As New modPerformance.TraceObject
            Try

                GetDataSetLikeSort = Nothing

                Dim astrWhereParts As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [WastageReasonID], [Text], [Enabled]" &
                " FROM [PosWastageReason]"
                For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        astrWhereParts.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhereParts.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhereParts.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhereParts.ToArray, " AND ")
                End If
                ' Appended after the optional WHERE, so the ordering applies to the filtered rows.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scComm As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scComm.CommandTimeout = 60
                    scComm.Parameters.AddRange(aspParams)
                    Using sdaAdapter As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scComm)
                        GetDataSetLikeSort = New clsDsPosWastageReason
                        sdaAdapter.Fill(GetDataSetLikeSort, "PosWastageReason")
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosWastageReason.GetDataSet: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads the rows for one WastageReasonID into a new data set. An ID that matches nothing
    ''' leaves the PosWastageReason table empty rather than returning Nothing.
    ''' </summary>
    Friend Shared Function GetDataSet(
        ByVal scConnection As System.Data.SqlClient.SqlConnection,
        ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
        ByVal intWastageReasonID As System.Int32) As clsDsPosWastageReason
        Using objTrace As New modPerformance.TraceObject
            Try

                GetDataSet = Nothing

                Dim strSQL As String = "SELECT [WastageReasonID], [Text], [Enabled]" &
                " FROM [PosWastageReason]" &
                " WHERE [WastageReasonID] = @WastageReasonID"

                Using scComm As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scComm.CommandTimeout = 60

                    ' The Int32 value is bound as a typed parameter, so the ID never becomes part
                    ' of the SQL text.
                    scComm.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)
                    Using sdaAdapter As System.Data.SqlClient.SqlDataAdapter = New System.Data.SqlClient.SqlDataAdapter(scComm)
                        GetDataSet = New clsDsPosWastageReason
                        sdaAdapter.Fill(GetDataSet, "PosWastageReason")
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosWastageReason.GetDataSet: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same query as the data-set overload that takes a WastageReasonID and returns a data
    ''' set whose PosWastageReason table holds the matching rows. Any wrapped error message starts
    ''' with "clsDbPosWastageReason.GetRecord". An unknown ID produces an empty table, so callers
    ''' must check the row count rather than test for Nothing.
    ''' </summary>
    Friend Shared Function GetRecord(
        ByVal scConnection As System.Data.SqlClient.SqlConnection,
        ByVal stTransaction As System.Data.SqlClient.SqlTransaction,
        ByVal intWastageReasonID As System.Int32) As clsDsPosWastageReason
        Using objTrace As New modPerformance.TraceObject
            Try

                GetRecord = Nothing

                Dim strSQL As String = "SELECT [WastageReasonID], [Text], [Enabled]" &
                " FROM [PosWastageReason]" &
                " WHERE [WastageReasonID] = @WastageReasonID"

                Using scComm As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scComm.CommandTimeout = 60

                    ' The name here must match the @WastageReasonID placeholder in the WHERE
                    ' clause above, or the command fails when Fill runs.
                    scComm.Parameters.AddWithValue("@WastageReasonID", intWastageReasonID)

                    Using sdaAdapter As System.Data.SqlClient.SqlDataAdapter =
                        New System.Data.SqlClient.SqlDataAdapter(scComm)
                        GetRecord = New clsDsPosWastageReason
                        ' Fill may open a closed connection for the read and close it again
                        ' afterwards; with a transaction, the connection must already be open.
                        sdaAdapter.Fill(GetRecord, "PosWastageReason")
                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As System.Exception
                objTrace.Exception(ex)
                ' As in the other methods, the trace object sees the original exception before the
                ' caller receives the wrapped one.
                Throw New System.ApplicationException("clsDbPosWastageReason.GetRecord: Error retrieving data from table ""PosWastageReason"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
