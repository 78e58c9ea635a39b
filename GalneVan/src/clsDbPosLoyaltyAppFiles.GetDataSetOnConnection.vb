' Reads rows of the PosLoyaltyAppFiles table (PosLoyaltyAppFileID, FileName and FileData) over a
' SqlConnection supplied by the caller, and returns them as a new typed data set, a typed data
' table or a single typed row. The filtered variants build a WHERE clause from the caller's
' SqlParameter objects. Each column name comes from the parameter name with its '@' removed, and
' the conditions are joined with AND. The Like variants compare string values with LIKE and all
' other values with =. The Sort variants check an ORDER BY list against g_strOrderByListPattern
' before appending it to the SQL text. Every method runs inside a modPerformance.TraceObject and
' reports exceptions to it. A ThreadAbortException is rethrown unchanged; any other exception is
' wrapped in an ApplicationException that keeps the original as InnerException.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbPosLoyaltyAppFiles

#Region " Gets "


    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyAppFiles
        ' The trace object lives for the whole call and is disposed when the Using block exits,
        ' including when an exception propagates out of the Try.
        Using mtoTrace As New modPerformance.TraceObject
            Try
                Dim stSql As String
                stSql = "" _
                & "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
                Dim aspWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    ' The name must start with '@' because it is used twice: stripped of '@' as
                    ' the bracketed column name, and unchanged as the placeholder bound to the
                    ' parameter's value.
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Trim removes '@' from both ends, so "@FileName" becomes the column
                    ' [FileName]. The parameter name must therefore match a real column exactly,
                    ' or the server rejects the query when Fill runs.
                    aspWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
                Next
                Dim strClause As String
                If aspWhere.Count > 0 Then
                    ' Example: parameters "@FileName" and "@PosLoyaltyAppFileID" produce " WHERE
                    ' [FileName] = @FileName AND [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID", in
                    ' the order the caller passed them.
                    strClause = " WHERE " & Join(aspWhere.ToArray(), " AND ")
                    stSql &= strClause
                End If
                ' strOrderBy is pasted into the SQL text rather than bound as a parameter, so it
                ' must match g_strOrderByListPattern first. Nothing skips this check entirely. An
                ' empty or blank string is still tested against the pattern and passes only if the
                ' pattern accepts it.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                ' Trim(Nothing) returns "" in Visual Basic, so a Nothing list adds no ORDER BY. A
                ' non-blank list is appended exactly as given, untrimmed.
                If Trim(strOrderBy) <> "" Then stSql &= " ORDER BY " & strOrderBy
                Using cmCommand As New SqlCommand(stSql, scConnection)
                    ' The timeout is in seconds and covers running the query and reading the
                    ' results during Fill.
                    cmCommand.CommandTimeout = 60
                    ' The caller's own SqlParameter objects go into the command, so the names,
                    ' values, types and sizes the caller set are what the server receives.
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dsDataSet As New clsDsPosLoyaltyAppFiles()
                        ' Fill opens scConnection if it is closed and closes it again afterwards,
                        ' leaving an already open connection open. The rows go into the data set
                        ' table named "PosLoyaltyAppFiles".
                        daAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                        ' The data set is created here and not disposed, so the caller owns it. It
                        ' is returned with an empty table when nothing matches.
                        GetDataSetSort = dsDataSet
                    End Using
                End Using
            Catch eExc As Threading.ThreadAbortException
                mtoTrace.Exception(eExc)
                Throw
            Catch eExc As Exception
                mtoTrace.Exception(eExc)
                ' Every other failure is rewrapped with the original as InnerException, including
                ' the '@' and sort-order ApplicationExceptions thrown above. The caller therefore
                ' sees an outer ApplicationException whose message ends with the inner message.
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataSet: Error retrieving data from table ""PosLoyaltyAppFiles"": " & eExc.Message, eExc)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyAppFiles
        Using mtoTrace As New modPerformance.TraceObject
            Try
                Dim stSql As String
                stSql = "" _
                & "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
                Dim aspWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' The operator is chosen from the runtime type of Value alone. A String gets
                    ' LIKE; Nothing, DBNull and every other type get =. Under SQL Server's default
                    ' ANSI_NULLS setting, a DBNull value compared with = matches no rows.
                    If TypeOf (sp.Value) Is String Then
                        aspWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
                    Else
                        aspWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
                    End If
                Next
                Dim strClause As String
                If aspWhere.Count > 0 Then
                    ' Conditions are always combined with AND; there is no way to request OR
                    ' through these parameters.
                    strClause = " WHERE " & Join(aspWhere.ToArray(), " AND ")
                    stSql &= strClause
                End If
                Using cmCommand As New SqlCommand(stSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    ' The same SqlParameter objects that decided LIKE or = are the ones bound, so
                    ' a value changed after this call does not alter the SQL text already built.
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dsDataSet As New clsDsPosLoyaltyAppFiles()
                        daAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                        GetDataSetLike = dsDataSet
                    End Using
                End Using
            Catch eExc As Threading.ThreadAbortException
                mtoTrace.Exception(eExc)
                Throw
            Catch eExc As Exception
                mtoTrace.Exception(eExc)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataSet: Error retrieving data from table ""PosLoyaltyAppFiles"": " & eExc.Message, eExc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE/= filter of GetDataSetLike with the checked ORDER BY of GetDataSetSort.
    ''' The filter is built first, so a parameter without '@' is reported even when strOrderBy is
    ''' also invalid.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyAppFiles
        Using mtoTrace As New modPerformance.TraceObject
            Try
                Dim stSql As String
                stSql = "" _
                & "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
                Dim aspWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' A string parameter meant as an exact match still gets LIKE here, so any % or
                    ' _ in its value act as wildcards.
                    If TypeOf (sp.Value) Is String Then
                        aspWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
                    Else
                        aspWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
                    End If
                Next
                Dim strClause As String
                If aspWhere.Count > 0 Then
                    strClause = " WHERE " & Join(aspWhere.ToArray(), " AND ")
                    stSql &= strClause
                End If
                ' The check runs after the WHERE clause is built but before any SQL is sent, so a
                ' rejected order list never reaches the server.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                ' Example: strOrderBy "FileName DESC" with a "@FileName" = "%.apk" parameter gives
                ' "... WHERE [FileName] LIKE @FileName ORDER BY FileName DESC", provided the
                ' pattern accepts that list.
                If Trim(strOrderBy) <> "" Then stSql &= " ORDER BY " & strOrderBy
                Using cmCommand As New SqlCommand(stSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dsDataSet As New clsDsPosLoyaltyAppFiles()
                        daAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                        GetDataSetLikeSort = dsDataSet
                    End Using
                End Using
            Catch eExc As Threading.ThreadAbortException
                mtoTrace.Exception(eExc)
                Throw
            Catch eExc As Exception
                mtoTrace.Exception(eExc)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataSet: Error retrieving data from table ""PosLoyaltyAppFiles"": " & eExc.Message, eExc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads the row with the given key into a new typed data set. The data set's table holds at
    ''' most what the key matches and is empty when no row has that key.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal guidPosLoyaltyAppFileID As System.Guid) As clsDsPosLoyaltyAppFiles
        Using mtoTrace As New modPerformance.TraceObject
            Try
                Dim stSql As String
                stSql = "" _
                & "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles] WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"
                Using cmCommand As New SqlCommand(stSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Guid value, so the key is sent as
                    ' uniqueidentifier.
                    cmCommand.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dsDataSet As New clsDsPosLoyaltyAppFiles()
                        daAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                        GetDataSet = dsDataSet
                    End Using
                End Using
            Catch eExc As Threading.ThreadAbortException
                mtoTrace.Exception(eExc)
                Throw
            Catch eExc As Exception
                mtoTrace.Exception(eExc)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataSet: Error retrieving data from table ""PosLoyaltyAppFiles"": " & eExc.Message, eExc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Key lookup with an optional ORDER BY. Unlike the parameter-array sort variants, strOrderBy
    ''' is checked before any SQL is built. A bad list is still wrapped by the general handler
    ''' below.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidPosLoyaltyAppFileID As System.Guid) As clsDsPosLoyaltyAppFiles
        Using mtoTrace As New modPerformance.TraceObject
            Try
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                Dim stSql As String
                ' The If operator appends " ORDER BY " plus the list only when the trimmed list is
                ' non-blank. Nothing and blank strings leave the key query unchanged.
                stSql = "" _
                & "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles] WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID" & If(Trim(strOrderBy) <> "", " ORDER BY " & strOrderBy, "")
                Using cmCommand As New SqlCommand(stSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dsDataSet As New clsDsPosLoyaltyAppFiles()
                        daAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                        GetDataSetSort = dsDataSet
                    End Using
                End Using
            Catch eExc As Threading.ThreadAbortException
                mtoTrace.Exception(eExc)
                Throw
            Catch eExc As Exception
                mtoTrace.Exception(eExc)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataSet: Error retrieving data from table ""PosLoyaltyAppFiles"": " & eExc.Message, eExc)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Runs the same key query as GetDataSet(scConnection, guid) and returns the filled data set.
    ''' Only the module name in the wrapped error message differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal guidPosLoyaltyAppFileID As System.Guid) As clsDsPosLoyaltyAppFiles
        Using mtoTrace As New modPerformance.TraceObject
            Try
                Dim stSql As String
                stSql = "" _
                & "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles] WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"
                Using cmCommand As New SqlCommand(stSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dsDataSet As New clsDsPosLoyaltyAppFiles()
                        daAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                        GetRecord = dsDataSet
                    End Using
                End Using
            Catch eExc As Threading.ThreadAbortException
                mtoTrace.Exception(eExc)
                Throw
            Catch eExc As Exception
                mtoTrace.Exception(eExc)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetRecord: Error retrieving data from table ""PosLoyaltyAppFiles"": " & eExc.Message, eExc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Applies the equality-only filter without ORDER BY. Every matching row is loaded, not just
    ''' the first, so the caller must look at the row count itself.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyAppFiles
        Using mtoTrace As New modPerformance.TraceObject
            Try
                Dim stSql As String
                stSql = "" _
                & "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
                Dim aspWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Column names come only from parameter names, so two parameters naming the
                    ' same column produce two AND-ed conditions on it.
                    aspWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
                Next
                Dim strClause As String
                If aspWhere.Count > 0 Then
                    strClause = " WHERE " & Join(aspWhere.ToArray(), " AND ")
                    stSql &= strClause
                End If
                Using cmCommand As New SqlCommand(stSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dsDataSet As New clsDsPosLoyaltyAppFiles()
                        daAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                        GetRecord = dsDataSet
                    End Using
                End Using
            Catch eExc As Threading.ThreadAbortException
                mtoTrace.Exception(eExc)
                Throw
            Catch eExc As Exception
                mtoTrace.Exception(eExc)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetRecord: Error retrieving data from table ""PosLoyaltyAppFiles"": " & eExc.Message, eExc)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Same LIKE/= filter as GetDataSetLike, returned as a data set. Error messages from here name
    ''' GetRecord.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyAppFiles
        Using mtoTrace As New modPerformance.TraceObject
            Try
                Dim stSql As String
                stSql = "" _
                & "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
                Dim aspWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Example: "@FileName" = "report%" matches every file name beginning with
                    ' "report", and all those rows are returned.
                    If TypeOf (sp.Value) Is String Then
                        aspWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
                    Else
                        aspWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
                    End If
                Next
                Dim strClause As String
                If aspWhere.Count > 0 Then
                    strClause = " WHERE " & Join(aspWhere.ToArray(), " AND ")
                    stSql &= strClause
                End If
                Using cmCommand As New SqlCommand(stSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dsDataSet As New clsDsPosLoyaltyAppFiles()
                        daAdapter.Fill(dsDataSet, "PosLoyaltyAppFiles")
                        ' All matching rows end up in the "PosLoyaltyAppFiles" table of the
                        ' returned data set, in whatever order the server returns them.
                        GetRecordLike = dsDataSet
                    End Using
                End Using
            Catch eExc As Threading.ThreadAbortException
                mtoTrace.Exception(eExc)
                Throw
            Catch eExc As Exception
                mtoTrace.Exception(eExc)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetRecord: Error retrieving data from table ""PosLoyaltyAppFiles"": " & eExc.Message, eExc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads the whole table inside stTransaction and returns its first row as a typed row, or
    ''' Nothing when the table is empty. Without ORDER BY, the server decides which row comes first.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDrPosLoyaltyAppFiles
        Using mtoTrace As New modPerformance.TraceObject
            ' Starts as Nothing so that an empty result is returned as Nothing rather than raising
            ' an error.
            Dim drRow As clsDrPosLoyaltyAppFiles = Nothing
            Try
                Dim stSql As String
                stSql = "" _
                & "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
                ' The command is given the transaction because SqlClient refuses to run a command
                ' on a connection with a pending local transaction unless the command is enlisted
                ' in it. Passing Nothing runs the command outside any transaction.
                Using cmCommand As New SqlCommand(stSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Using dtTable As New clsDtPosLoyaltyAppFiles()
                            ' Fill on a DataTable reads every returned row, even though only the
                            ' first one is used.
                            daAdapter.Fill(dtTable)
                            If dtTable.Rows.Count > 0 Then
                                ' The cast relies on the typed table creating
                                ' clsDrPosLoyaltyAppFiles rows; rows after index 0 are discarded.
                                drRow = CType(dtTable.Rows(0), clsDrPosLoyaltyAppFiles)
                            End If
                        End Using
                    End Using
                End Using
            Catch eExc As Threading.ThreadAbortException
                mtoTrace.Exception(eExc)
                Throw
            Catch eExc As Exception
                mtoTrace.Exception(eExc)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataRow: Error retrieving data from table ""PosLoyaltyAppFiles"": " & eExc.Message, eExc)
            End Try
            ' The single Return sits after the Try, so normal completion always goes through it
            ' with drRow either set or still Nothing.
            Return drRow
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row whose columns equal every parameter's value, read inside
    ''' stTransaction, or Nothing when none match. With no parameters it behaves like the overload
    ''' without them.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosLoyaltyAppFiles
        Using mtoTrace As New modPerformance.TraceObject
            Dim drRow As clsDrPosLoyaltyAppFiles = Nothing
            Try
                Dim stSql As String
                stSql = "" _
                & "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
                Dim aspWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Equality only here; GetDataRowLike is the variant that turns string values
                    ' into LIKE tests.
                    aspWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
                Next
                Dim strClause As String
                If aspWhere.Count > 0 Then
                    strClause = " WHERE " & Join(aspWhere.ToArray(), " AND ")
                    stSql &= strClause
                End If

                ' Both the transaction and the caller's parameters are attached to the same
                ' command, so the filter sees rows as they stand inside that transaction.
                Using cmCommand As New SqlCommand(stSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Using dtTable As New clsDtPosLoyaltyAppFiles()
                            daAdapter.Fill(dtTable)
                            If dtTable.Rows.Count > 0 Then
                                ' When several rows match, the one returned depends on server
                                ' order, because the query has no ORDER BY.
                                drRow = CType(dtTable.Rows(0), clsDrPosLoyaltyAppFiles)
                            End If
                        End Using
                    End Using
                End Using
            Catch eExc As Threading.ThreadAbortException
                mtoTrace.Exception(eExc)
                Throw
            Catch eExc As Exception
                mtoTrace.Exception(eExc)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataRow: Error retrieving data from table ""PosLoyaltyAppFiles"": " & eExc.Message, eExc)
            End Try
            Return drRow
        End Using
    End Function


    ''' <summary>
    ''' Returns the first row matching the LIKE/= filter inside stTransaction, or Nothing when none
    ''' match. String values may carry wildcards, so several rows can match even when one is
    ''' expected.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosLoyaltyAppFiles
        Using mtoTrace As New modPerformance.TraceObject
            Dim drRow As clsDrPosLoyaltyAppFiles = Nothing
            Try
                Dim stSql As String
                stSql = "" _
                & "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
                Dim aspWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Example: "@FileName" = "%.zip" with two matching rows returns only whichever
                    ' the server lists first.
                    If TypeOf (sp.Value) Is String Then
                        aspWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
                    Else
                        aspWhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
                    End If
                Next
                Dim strClause As String
                If aspWhere.Count > 0 Then
                    strClause = " WHERE " & Join(aspWhere.ToArray(), " AND ")
                    stSql &= strClause
                End If
                ' The transaction must be the one open on scConnection, if any, for the command to
                ' run.
                Using cmCommand As New SqlCommand(stSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Using dtTable As New clsDtPosLoyaltyAppFiles()
                            daAdapter.Fill(dtTable)
                            If dtTable.Rows.Count > 0 Then
                                drRow = CType(dtTable.Rows(0), clsDrPosLoyaltyAppFiles)
                            End If
                        End Using
                    End Using
                End Using
            Catch eExc As Threading.ThreadAbortException
                mtoTrace.Exception(eExc)
                Throw
            Catch eExc As Exception
                mtoTrace.Exception(eExc)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataRow: Error retrieving data from table ""PosLoyaltyAppFiles"": " & eExc.Message, eExc)
            End Try
            Return drRow
        End Using
    End Function


    ''' <summary>
    ''' Key lookup inside stTransaction that returns the matching typed row, or Nothing when the key
    ''' is absent.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosLoyaltyAppFileID As System.Guid) As clsDrPosLoyaltyAppFiles
        Using mtoTrace As New modPerformance.TraceObject
            Dim drRow As clsDrPosLoyaltyAppFiles = Nothing
            Try
                Dim stSql As String
                stSql = "" _
                & "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles] WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"
                Using cmCommand As New SqlCommand(stSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    ' The key is bound as a parameter, so no text from the Guid enters the SQL
                    ' string.
                    cmCommand.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Using dtTable As New clsDtPosLoyaltyAppFiles()
                            daAdapter.Fill(dtTable)
                            ' At most the rows sharing this key are read; the first one, if any,
                            ' is returned.
                            If dtTable.Rows.Count > 0 Then
                                drRow = CType(dtTable.Rows(0), clsDrPosLoyaltyAppFiles)
                            End If
                        End Using
                    End Using
                End Using
            Catch eExc As Threading.ThreadAbortException
                mtoTrace.Exception(eExc)
                Throw
            Catch eExc As Exception
                mtoTrace.Exception(eExc)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataRow: Error retrieving data from table ""PosLoyaltyAppFiles"": " & eExc.Message, eExc)
            End Try
            Return drRow
        End Using
    End Function

    ''' <summary>
    ''' Reads every row of the table inside stTransaction into a new typed table, with no filter or
    ''' ordering. The caller owns the table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPosLoyaltyAppFiles
        Using mtoTrace As New modPerformance.TraceObject
            Try
                Dim stSql As String
                stSql = "" _
                & "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
                Using cmCommand As New SqlCommand(stSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        Dim dtTable As New clsDtPosLoyaltyAppFiles()
                        ' An empty table comes back as a table with zero rows, not Nothing.
                        ' FileData is loaded for every row along with the other columns.
                        daAdapter.Fill(dtTable)
                        GetDataTable = dtTable
                    End Using
                End Using
            Catch eExc As Threading.ThreadAbortException
                mtoTrace.Exception(eExc)
                Throw
            Catch eExc As Exception
                mtoTrace.Exception(eExc)
                ' As in the other methods, the original exception is kept as InnerException and
                ' its message is appended after the method and table name.
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data from table ""PosLoyaltyAppFiles"": " & eExc.Message, eExc)
            End Try
        End Using
    End Function

#End Region

End Class
