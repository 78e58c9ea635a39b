' Reads rows of the SubOperation table into a clsDsSubOperation data set or a single
' clsDrSubOperation row, always selecting the same fourteen columns. Each reader builds its SQL
' text in one of three ways: with no filter, with an equality test on one ID, or with a WHERE
' clause assembled from caller-supplied SqlParameter objects whose names double as column names.
' The Like variants switch string values from "=" to LIKE. Sorted variants first pass their ORDER
' BY text through IsValidSubOperationOrderBy, because that text is concatenated into the statement
' rather than sent as a parameter. Data set readers open and close their own connection from
' g_strConnectionString, while GetDataRow runs on a connection the caller supplies, and every
' reader wraps failures other than thread aborts in an ApplicationException that keeps the
' original as InnerException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbSubOperation

    '------------------------------------------------------------------------------
    ' strOrderBy: Comma separated list of fields
    ' Append DESC after field name for descending sort order, e.g. "fldID DESC"
    '------------------------------------------------------------------------------
    Private Shared Function IsValidSubOperationOrderBy(strOrderBy As String) As Boolean
        ' A null list is rejected outright. An empty string is rejected too, because Split returns
        ' one empty part and the pattern needs at least one word character.
        If strOrderBy Is Nothing Then Return False
        ' Each comma-separated part is checked on its own, so a trailing or doubled comma leaves
        ' an empty part that fails and rejects the whole list.
        For Each strPart As String In strOrderBy.Split(","c)
            ' A part passes only if it is one identifier, plain or in square brackets, optionally
            ' qualified by a second identifier after a dot, optionally followed by ASC or DESC in
            ' any letter case, with surrounding whitespace allowed. For example
            ' "fldSubOperationDate desc" and "[SubOperation].[fldSubOperationID]" pass. "fldID;
            ' DELETE" fails on the semicolon, and "fldID DESCENDING" fails because nothing may
            ' follow the direction keyword.
            If Not Regex.IsMatch(strPart, "^\s*(\[\w+\]|\w+)(\.(\[\w+\]|\w+))?(\s+(ASC|DESC))?\s*$", RegexOptions.IgnoreCase) Then Return False
        Next
        ' Reaching here means every part matched; callers then append the original string
        ' unchanged, spacing included.
        Return True
    End Function

    '------------------------------------------------------------------------------
    ' strOrderBy: Comma separated list of fields
    ' Append DESC after field name for descending sort order, e.g. "fldID DESC"
    '------------------------------------------------------------------------------
    Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsSubOperation
        ' The trace object spans the whole call, including the connection open and the fill, and
        ' is disposed even when an exception propagates.
        Using pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsSubOperation
            Try
                ' The check runs inside the Try, so a rejected sort order reaches the caller as an
                ' ApplicationException whose InnerException is this ArgumentException, not as a
                ' bare ArgumentException.
                If Not IsValidSubOperationOrderBy(strOrderBy) Then Throw New ArgumentException("Invalid sort order: " & strOrderBy)

                ' With no WHERE clause every row of the table is returned in the order given by
                ' strOrderBy. For example, "fldSubOperationDate DESC, fldSubOperationID" yields
                ' the latest dates first, with ties broken by ascending ID.
                Dim strSQL As String = "SELECT " & _
                    "[fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation] " & _
                    "ORDER BY " & strOrderBy

                ' A new connection is created on each call from the shared connection string, so
                ' separate calls share no connection state.
                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    ' Opening explicitly keeps the connection open across command creation and the
                    ' fill; otherwise Fill would open and close it itself.
                    scConnection.Open()
                    Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                        ' The limit is sixty seconds, double the SqlCommand default of thirty. A
                        ' slower query raises a timeout SqlException, which the generic Catch
                        ' below wraps.
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            dsReturn = New clsDsSubOperation
                            ' Rows are loaded into the table named "SubOperation" of a freshly
                            ' created data set, so each call hands back a new object rather than a
                            ' shared one.
                            sdaAdapter.Fill(dsReturn, "SubOperation")
                        End Using
                    End Using
                    ' Disposal at End Using would also close the connection, and it is the only
                    ' close on the error path.
                    scConnection.Close()
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                ' Thread aborts are traced and rethrown unchanged, because the runtime re-raises a
                ' ThreadAbortException at the end of the Catch block anyway.
                pt.Exception(ex1)
                Throw

            Catch ex As Exception
                pt.Exception(ex)
                ' All other failures are wrapped with the table name and the original message,
                ' including SQL errors, timeouts and the validation exceptions thrown inside the
                ' Try. The original exception stays available as InnerException.
                Throw New System.ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
            ' dsReturn can only be unassigned if an exception was thrown, and both Catch blocks
            ' rethrow, so this never returns Nothing.
            Return dsReturn
        End Using
    End Function

    '------------------------------------------------------------------------------
    ' Criteria parameters must have a leading @ and the field name, 
    ' in brackets, for the sql string 
    ' e.g. ("@fldID", lngID)
    '------------------------------------------------------------------------------
    Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsSubOperation
        Using pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsSubOperation
            Try

                Dim strSQL As String
                Dim scParam As SqlParameter

                ' Collects one condition per parameter. They are joined with AND, so every
                ' criterion must hold for a row to be returned.
                Dim params As New List(Of String)

                strSQL = "SELECT " & _
                    "[fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation]"

                ' With no parameters the loop does nothing and no WHERE is added, so the query
                ' returns the whole table.
                For Each scParam In aspParams
                    ' A name without the prefix is rejected before any SQL is sent. The
                    ' ApplicationException thrown here is itself caught below and wrapped a second
                    ' time.
                    If Not scParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name to give the column, so
                    ' ("@fldOperatorCode", 7) becomes "[fldOperatorCode] = @fldOperatorCode". A
                    ' parameter whose value is DBNull also produces "=", which matches no rows
                    ' under SQL Server's default ANSI_NULLS setting.
                    params.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                Next
                ' Two parameters, "@fldSubOperationProcessed" = False and "@fldOperatorCode" = 7,
                ' give "FROM [SubOperation] WHERE [fldSubOperationProcessed] =
                ' @fldSubOperationProcessed AND [fldOperatorCode] = @fldOperatorCode".
                If params.Count > 0 Then strSQL &= " WHERE " & Join(params.ToArray, " AND ")

                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection is opened only after the SQL text and parameter names have
                    ' been checked, so malformed criteria never open a connection.
                    scConnection.Open()
                    Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The caller's SqlParameter objects are attached as they are. Their names
                        ' match the placeholders built above by construction, and their types and
                        ' values are sent unchanged.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            dsReturn = New clsDsSubOperation
                            sdaAdapter.Fill(dsReturn, "SubOperation")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                pt.Exception(ex1)
                Throw

            Catch ex As Exception
                pt.Exception(ex)
                Throw New System.ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function

    '------------------------------------------------------------------------------
    ' Criteria parameters must have a leading @ and the field name, 
    ' in brackets, for the sql string 
    ' e.g. ("@fldID", lngID)
    ' strOrderBy: Comma separated list of fields
    ' Append DESC after field name for descending sort order, e.g. "fldID DESC"
    '------------------------------------------------------------------------------
    Friend Shared Function GetDataSetSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsSubOperation
        Using pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsSubOperation
            Try
                ' The sort text is validated before the criteria, so a bad sort order is the error
                ' reported even when the parameters are also malformed.
                If Not IsValidSubOperationOrderBy(strOrderBy) Then Throw New ArgumentException("Invalid sort order: " & strOrderBy)

                Dim strSQL As String
                Dim scParam As SqlParameter

                Dim params As New List(Of String)

                strSQL = "SELECT " & _
                    "[fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation]"

                For Each scParam In aspParams
                    If Not scParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    End If
                    params.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                Next
                If params.Count > 0 Then strSQL &= " WHERE " & Join(params.ToArray, " AND ")
                ' ORDER BY must follow WHERE, and with no parameters it comes straight after FROM.
                ' For example, "fldSubOperationWeight DESC" with "@fldSubOperationExported" =
                ' False gives "WHERE [fldSubOperationExported] = @fldSubOperationExported ORDER BY
                ' fldSubOperationWeight DESC".
                strSQL &= " ORDER BY " & strOrderBy

                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            dsReturn = New clsDsSubOperation
                            sdaAdapter.Fill(dsReturn, "SubOperation")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                pt.Exception(ex1)
                Throw

            Catch ex As Exception
                pt.Exception(ex)
                Throw New System.ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function

    '------------------------------------------------------------------------------
    ' Criteria parameters must have a leading @ and the field name, 
    ' in brackets, for the sql string 
    ' e.g. ("@fldID", lngID)
    '------------------------------------------------------------------------------
    Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsSubOperation
        Using pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsSubOperation
            Try

                Dim strSQL As String
                Dim scParam As SqlParameter

                Dim params As New List(Of String)

                strSQL = "SELECT " & _
                    "[fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation]"

                For Each scParam In aspParams
                    If Not scParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    Else
                        ' The operator is chosen from the runtime type of Value. A String uses
                        ' LIKE, so '%' and '_' in it act as wildcards. Any other value, including
                        ' Nothing or DBNull, uses "=". For example, ("@SubOperationNotes", "chk%")
                        ' matches notes starting with "chk", while ("@fldProductTypeID", 3)
                        ' matches only type 3.
                        If TypeOf (scParam.Value) Is String Then
                            ' A string without wildcards behaves as an equality test. To match a
                            ' literal '%' or '_', the value has to escape it, for example as
                            ' "[%]".
                            params.Add("[" & scParam.ParameterName.Trim("@"c) & "] LIKE " & scParam.ParameterName)
                        Else
                            params.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                        End If
                    End If
                Next
                ' Mixed criteria still combine with AND. A string notes pattern plus a numeric
                ' type ID gives "[SubOperationNotes] LIKE @SubOperationNotes AND
                ' [fldProductTypeID] = @fldProductTypeID".
                If params.Count > 0 Then strSQL &= " WHERE " & Join(params.ToArray, " AND ")

                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The pattern itself travels as parameter data, never in the SQL text, so
                        ' only the choice of operator depends on the value.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            dsReturn = New clsDsSubOperation
                            sdaAdapter.Fill(dsReturn, "SubOperation")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                pt.Exception(ex1)
                Throw

            Catch ex As Exception
                pt.Exception(ex)
                Throw New System.ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function

    '------------------------------------------------------------------------------
    ' Criteria parameters must have a leading @ and the field name, 
    ' in brackets, for the sql string 
    ' e.g. ("@fldID", lngID)
    '------------------------------------------------------------------------------
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsSubOperation
        Using pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsSubOperation
            Try
                ' strOrderBy follows the same format as in the other sorted readers and is checked
                ' first, before any parameter is examined.
                If Not IsValidSubOperationOrderBy(strOrderBy) Then Throw New ArgumentException("Invalid sort order: " & strOrderBy)

                Dim strSQL As String
                Dim scParam As SqlParameter

                Dim params As New List(Of String)

                strSQL = "SELECT " & _
                    "[fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation]"

                For Each scParam In aspParams
                    If Not scParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    Else
                        If TypeOf (scParam.Value) Is String Then
                            params.Add("[" & scParam.ParameterName.Trim("@"c) & "] LIKE " & scParam.ParameterName)
                        Else
                            params.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                        End If
                    End If
                Next
                If params.Count > 0 Then strSQL &= " WHERE " & Join(params.ToArray, " AND ")
                ' The sort clause comes after the mixed LIKE and "=" conditions. For example, a
                ' notes pattern sorted by "fldSubOperationDate DESC" returns the matching rows
                ' latest date first.
                strSQL &= " ORDER BY " & strOrderBy

                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            dsReturn = New clsDsSubOperation
                            sdaAdapter.Fill(dsReturn, "SubOperation")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                pt.Exception(ex1)
                Throw

            Catch ex As Exception
                pt.Exception(ex)
                Throw New System.ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function

    ''' <summary>
    ''' Loads the rows whose fldSubOperationID equals the given value into a new data set. If none
    ''' match, the "SubOperation" table comes back empty rather than as Nothing.
    ''' </summary>
    Friend Shared Function GetDataSet(lngfldSubOperationID As Long) As clsDsSubOperation
        Using pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsSubOperation
            Try

                Dim strSQL As String = "SELECT " & _
                    "[fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation] " & _
                    "WHERE " & _
                    "[fldSubOperationID] = @fldSubOperationID"

                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the parameter's SQL type from the Long argument, so
                        ' the value is sent as bigint.
                        scCommand.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            dsReturn = New clsDsSubOperation
                            sdaAdapter.Fill(dsReturn, "SubOperation")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                pt.Exception(ex1)
                Throw

            Catch ex As Exception
                pt.Exception(ex)
                Throw New System.ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function

    ''' <summary>
    ''' Applies the same ID filter as GetDataSet(Long) plus a validated ORDER BY. The sort only
    ''' changes the result when more than one row shares the ID.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, lngfldSubOperationID As Long) As clsDsSubOperation
        Using pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsSubOperation
            Try
                If Not IsValidSubOperationOrderBy(strOrderBy) Then Throw New ArgumentException("Invalid sort order: " & strOrderBy)

                ' The space after the placeholder keeps the WHERE condition and the ORDER BY
                ' clause apart in the concatenated text.
                Dim strSQL As String = "SELECT " & _
                    "[fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation] " & _
                    "WHERE " & _
                    "[fldSubOperationID] = @fldSubOperationID " & _
                    "ORDER BY " & strOrderBy

                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            dsReturn = New clsDsSubOperation
                            sdaAdapter.Fill(dsReturn, "SubOperation")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                pt.Exception(ex1)
                Throw

            Catch ex As Exception
                pt.Exception(ex)
                Throw New System.ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function

    ''' <summary>
    ''' Runs the same query as GetDataSet(Long) and likewise returns a whole data set, not a single
    ''' row. It differs only in the method named in its error message.
    ''' </summary>
    Friend Shared Function GetRecord(lngfldSubOperationID As Long) As clsDsSubOperation
        Using pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsSubOperation
            Try

                Dim strSQL As String = "SELECT " & _
                    "[fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation] " & _
                    "WHERE " & _
                    "[fldSubOperationID] = @fldSubOperationID"

                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            dsReturn = New clsDsSubOperation
                            sdaAdapter.Fill(dsReturn, "SubOperation")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                pt.Exception(ex1)
                Throw

            Catch ex As Exception
                pt.Exception(ex)
                Throw New System.ApplicationException("clsDbSubOperation.GetRecord: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function

    '------------------------------------------------------------------------------
    ' Criteria parameters must have a leading @ and the field name, 
    ' in brackets, for the sql string 
    ' e.g. ("@fldID", lngID)
    '------------------------------------------------------------------------------
    Friend Shared Function GetRecord(ParamArray aspParams() As SqlParameter) As clsDsSubOperation
        Using pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsSubOperation
            Try

                Dim strSQL As String
                Dim scParam As SqlParameter

                Dim params As New List(Of String)

                strSQL = "SELECT " & _
                    "[fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation]"

                ' Builds the same equality-only WHERE clause as GetDataSet(ParamArray). Every
                ' matching row is returned, so a caller expecting one record has to check the row
                ' count itself.
                For Each scParam In aspParams
                    If Not scParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    End If
                    params.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                Next
                If params.Count > 0 Then strSQL &= " WHERE " & Join(params.ToArray, " AND ")

                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            dsReturn = New clsDsSubOperation
                            sdaAdapter.Fill(dsReturn, "SubOperation")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                pt.Exception(ex1)
                Throw

            Catch ex As Exception
                pt.Exception(ex)
                Throw New System.ApplicationException("clsDbSubOperation.GetRecord: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function

    '------------------------------------------------------------------------------
    ' Criteria parameters must have a leading @ and the field name, 
    ' in brackets, for the sql string 
    ' e.g. ("@fldID", lngID)
    '------------------------------------------------------------------------------
    Friend Shared Function GetRecordLike(ParamArray aspParams() As SqlParameter) As clsDsSubOperation
        Using pt As New modPerformance.TraceObject
            Dim dsReturn As clsDsSubOperation
            Try

                Dim strSQL As String
                Dim scParam As SqlParameter

                Dim params As New List(Of String)

                strSQL = "SELECT " & _
                    "[fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation]"

                For Each scParam In aspParams
                    If Not scParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    Else
                        ' Same rule as GetDataSetLike: String values use LIKE and everything else
                        ' uses "=". All matching rows are returned, not just the first.
                        If TypeOf (scParam.Value) Is String Then
                            params.Add("[" & scParam.ParameterName.Trim("@"c) & "] LIKE " & scParam.ParameterName)
                        Else
                            params.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                        End If
                    End If
                Next
                If params.Count > 0 Then strSQL &= " WHERE " & Join(params.ToArray, " AND ")

                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            dsReturn = New clsDsSubOperation
                            sdaAdapter.Fill(dsReturn, "SubOperation")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                pt.Exception(ex1)
                Throw

            Catch ex As Exception
                pt.Exception(ex)
                Throw New System.ApplicationException("clsDbSubOperation.GetRecord: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
            Return dsReturn
        End Using
    End Function

    ''' <summary>
    ''' Reads the whole table through the caller's connection and returns only its first row, or
    ''' Nothing when the table is empty. With no ORDER BY, which row comes first is up to the
    ''' server.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlClient.SqlConnection) As clsDbSubOperation.clsDrSubOperation
        Using pt As New modPerformance.TraceObject
            Dim drReturn As clsDbSubOperation.clsDrSubOperation = Nothing
            Try

                Dim strSQL As String = "SELECT " & _
                    "[fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation]"

                ' The connection is neither opened nor closed here. SqlDataAdapter.Fill opens a
                ' closed connection for the fill and closes it afterwards, and it leaves an open
                ' one open, so the connection is in the same state after the call as before.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Rows go into a standalone table rather than a data set. The returned row
                        ' remains a member of this table after the Using disposes it.
                        Using dt As New clsDtSubOperation
                            sdaAdapter.Fill(dt)
                            ' Only the first row is kept; any further rows are still read from the
                            ' server and then discarded.
                            If dt.Rows.Count > 0 Then drReturn = dt.Rows(0)
                        End Using
                    End Using
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                pt.Exception(ex1)
                Throw

            Catch ex As Exception
                pt.Exception(ex)
                Throw New System.ApplicationException("clsDbSubOperation.GetDataRow: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
            ' Nothing here always means no rows, because errors are rethrown and never reach this
            ' return.
            Return drReturn
        End Using
    End Function

    '------------------------------------------------------------------------------
    ' Criteria parameters must have a leading @ and the field name, 
    ' in brackets, for the sql string 
    ' e.g. ("@fldID", lngID)
    '------------------------------------------------------------------------------
    Friend Shared Function GetDataRow(scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlParameter) As clsDbSubOperation.clsDrSubOperation
        Using pt As New modPerformance.TraceObject
            Dim drReturn As clsDbSubOperation.clsDrSubOperation = Nothing
            Try

                Dim strSQL As String
                Dim scParam As SqlParameter

                Dim params As New List(Of String)

                strSQL = "SELECT " & _
                    "[fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] " & _
                    "FROM [SubOperation]"

                ' A name that fails the check raises before the command is created, so nothing is
                ' executed on the caller's connection.
                For Each scParam In aspParams
                    If Not scParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    End If
                    ' The test is equality only, as in GetDataSet(ParamArray); string values are
                    ' not switched to LIKE in this overload.
                    params.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                Next
                If params.Count > 0 Then strSQL &= " WHERE " & Join(params.ToArray, " AND ")

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The criteria are evaluated against whatever database the caller's connection
                    ' points at, not the one named by g_strConnectionString.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Using dt As New clsDtSubOperation
                            sdaAdapter.Fill(dt)
                            ' When several rows match and there is no ORDER BY, which one is
                            ' returned is not fixed. To get a specific row, the criteria have to
                            ' select exactly one.
                            If dt.Rows.Count > 0 Then drReturn = dt.Rows(0)
                        End Using
                    End Using
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                pt.Exception(ex1)
                Throw

            Catch ex As Exception
                pt.Exception(ex)
                Throw New System.ApplicationException("clsDbSubOperation.GetDataRow: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
            Return drReturn
        End Using
    End Function

End Class
