' Reads rows of the PosAdvert table through ADO.NET and returns them in a new clsDtPosAdvert or
' clsDsPosAdvert, with the same six columns in every query. Each reader builds its SQL text first.
' It then opens its own connection from g_strConnectionString, runs the command with a 60-second
' timeout and fills the result object it returns. Filters come either from a single AdvertGuid or
' from caller-supplied SqlParameters whose names double as column names. Any sort text must pass
' CheckOrderBy before it is appended. Every failure is logged through a per-call TraceObject and
' rethrown: thread aborts unchanged, all others wrapped in ApplicationException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosAdvert

    ''' <summary>
    ''' Accepts one or more comma-separated sort keys, each a bracketed name or a run of word
    ''' characters, optionally followed by whitespace and ASC or DESC. For example "AdvertLength
    ''' DESC, [AdvertFileName]" matches, while "" and "AdvertLength + 1" do not. ASC or DESC needs
    ''' at least one whitespace character before it, so "AdvertLengthDESC" matches as a single plain
    ''' name.
    ''' </summary>
    Private Const c_strOrderByPattern As String = "^\s*(\[[^\]]+\]|\w+)(\s+(ASC|DESC))?(\s*,\s*(\[[^\]]+\]|\w+)(\s+(ASC|DESC))?)*\s*$"

    ''' <summary>
    ''' Gatekeeper for every ORDER BY clause in this class: returns the text unchanged when it fits
    ''' c_strOrderByPattern and throws ApplicationException otherwise, so only a validated string is
    ''' concatenated into the SQL.
    ''' </summary>
    Private Shared Function CheckOrderBy(strOrderBy As String) As String
        ' The Nothing test comes first because Regex.IsMatch throws on a null input; IgnoreCase
        ' lets "asc" and "desc" pass as well as the upper-case forms.
        If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, c_strOrderByPattern, RegexOptions.IgnoreCase) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Filters with each parameter (LIKE for string values, = for others), sorts by strOrderBy and
    ''' returns a clsDtPosAdvert rather than a data set. With no parameters the WHERE clause is
    ''' omitted and all rows come back sorted.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtPosAdvert
        ' Scopes a TraceObject to the call; each catch below hands the exception to it before
        ' rethrowing, and Using disposes it on every exit path.
        Using Trace As New TraceObject
            Try
                Dim l_strSQL As String
                Dim l_aspParam As SqlParameter
                Dim l_astrWhereConditions As New List(Of String)

                l_strSQL = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"
                ' Each parameter name is both the placeholder and, with '@' removed, the column it
                ' filters, so callers must name parameters after PosAdvert columns. For
                ' "@AdvertFileName" with value "%.jpg" the condition becomes "[AdvertFileName]
                ' LIKE @AdvertFileName".
                For Each l_aspParam In aspParams
                    ' Checked before any connection is opened; the throw is caught below and
                    ' rethrown wrapped like any other failure.
                    If Not l_aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & l_aspParam.ParameterName)
                    ' A String value selects LIKE, so wildcards such as % must be in the value
                    ' itself. A value of Nothing or DBNull is not a String and falls to "=", which
                    ' under SQL Server's default null handling matches no rows.
                    If TypeOf l_aspParam.Value Is String Then
                        ' Trim removes '@' from both ends of the name, so "@AdvertEnabled" gives
                        ' the column "[AdvertEnabled]".
                        l_astrWhereConditions.Add("[" & l_aspParam.ParameterName.Trim("@"c) & "] LIKE " & l_aspParam.ParameterName)
                    Else
                        l_astrWhereConditions.Add("[" & l_aspParam.ParameterName.Trim("@"c) & "] = " & l_aspParam.ParameterName)
                    End If
                Next
                ' Conditions are joined with AND, so a row must satisfy every parameter; two
                ' parameters give "WHERE [A] LIKE @A AND [B] = @B".
                If l_astrWhereConditions.Count > 0 Then l_strSQL &= " WHERE " & Join(l_astrWhereConditions.ToArray(), " AND ")
                ' CheckOrderBy runs before the connection is opened, so an invalid sort fails
                ' without any database round trip.
                l_strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                ' Each call opens and owns its connection for the duration of the query; no
                ' connection or command is kept between calls.
                Using l_sqlConnection As New SqlConnection(g_strConnectionString)
                    l_sqlConnection.Open()
                    Using l_sqlCommand As New SqlCommand(l_strSQL, l_sqlConnection)
                        ' CommandTimeout is in seconds, so a query may run up to one minute before
                        ' failing, twice the library default of 30.
                        l_sqlCommand.CommandTimeout = 60
                        ' The same objects that produced the WHERE text are attached to the
                        ' command, so names and placeholders always line up. ADO.NET refuses a
                        ' SqlParameter already held by another command's collection, so callers
                        ' should supply new parameter objects for each call.
                        l_sqlCommand.Parameters.AddRange(aspParams)
                        Using l_sqlDataAdapter As New SqlDataAdapter(l_sqlCommand)
                            ' The result is assigned to the function name before Fill; if Fill
                            ' throws, the catch rethrows, so no partly filled object is returned.
                            GetDataTableLikeSort = New clsDtPosAdvert
                            l_sqlDataAdapter.Fill(GetDataTableLikeSort)
                        End Using
                    End Using
                    ' Closes explicitly; leaving the Using block would also dispose the
                    ' connection, including on the error paths.
                    l_sqlConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Looks up rows by AdvertGuid only and returns them unsorted as a clsDtPosAdvert; a GUID with
    ''' no match yields an empty result rather than an error.
    ''' </summary>
    Friend Shared Function GetDataTable(guidAdvertGuid As Guid) As clsDtPosAdvert
        Using Trace As New TraceObject
            Try
                Dim l_strSQL As String

                ' The GUID is always sent as a parameter, never embedded in the SQL text, so the
                ' statement text is identical for every lookup.
                l_strSQL = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] WHERE [AdvertGuid] = @AdvertGuid"

                Using l_sqlConnection As New SqlConnection(g_strConnectionString)
                    l_sqlConnection.Open()
                    Using l_sqlCommand As New SqlCommand(l_strSQL, l_sqlConnection)
                        l_sqlCommand.CommandTimeout = 60
                        ' AddWithValue infers the parameter type from the Guid argument, which
                        ' maps to SQL uniqueidentifier.
                        l_sqlCommand.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)
                        Using l_sqlDataAdapter As New SqlDataAdapter(l_sqlCommand)
                            GetDataTable = New clsDtPosAdvert
                            l_sqlDataAdapter.Fill(GetDataTable)
                        End Using
                    End Using
                    l_sqlConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same AdvertGuid lookup as GetDataTable(Guid), with a validated sort appended; CheckOrderBy
    ''' runs while the SQL string is built, so a bad sort throws before connecting.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, guidAdvertGuid As Guid) As clsDtPosAdvert
        Using Trace As New TraceObject
            Try
                Dim l_strSQL As String

                l_strSQL = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] WHERE [AdvertGuid] = @AdvertGuid ORDER BY " & CheckOrderBy(strOrderBy)

                Using l_sqlConnection As New SqlConnection(g_strConnectionString)
                    l_sqlConnection.Open()
                    Using l_sqlCommand As New SqlCommand(l_strSQL, l_sqlConnection)
                        l_sqlCommand.CommandTimeout = 60
                        l_sqlCommand.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)
                        Using l_sqlDataAdapter As New SqlDataAdapter(l_sqlCommand)
                            GetDataTableSort = New clsDtPosAdvert
                            l_sqlDataAdapter.Fill(GetDataTableSort)
                        End Using
                    End Using
                    l_sqlConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns every row of PosAdvert in a new clsDsPosAdvert, with no filter and no sort.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsPosAdvert
        Using Trace As New TraceObject
            Try
                Dim l_strSQL As String

                l_strSQL = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"

                Using l_sqlConnection As New SqlConnection(g_strConnectionString)
                    l_sqlConnection.Open()
                    Using l_sqlCommand As New SqlCommand(l_strSQL, l_sqlConnection)
                        l_sqlCommand.CommandTimeout = 60
                        Using l_sqlDataAdapter As New SqlDataAdapter(l_sqlCommand)
                            GetDataSet = New clsDsPosAdvert
                            ' The table-name argument makes the adapter fill the table named
                            ' "PosAdvert" in the data set, creating it if absent, so callers read
                            ' rows from that table rather than a default "Table".
                            l_sqlDataAdapter.Fill(GetDataSet, "PosAdvert")
                        End Using
                    End Using
                    l_sqlConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Unfiltered read of all rows, ordered by the validated strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsPosAdvert
        Using Trace As New TraceObject
            Try
                Dim l_strSQL As String

                ' The sort may name any identifier the pattern allows; one that is not a column of
                ' PosAdvert fails at execution, and that error is wrapped below.
                l_strSQL = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] ORDER BY " & CheckOrderBy(strOrderBy)

                Using l_sqlConnection As New SqlConnection(g_strConnectionString)
                    l_sqlConnection.Open()
                    Using l_sqlCommand As New SqlCommand(l_strSQL, l_sqlConnection)
                        l_sqlCommand.CommandTimeout = 60
                        Using l_sqlDataAdapter As New SqlDataAdapter(l_sqlCommand)
                            GetDataSetSort = New clsDsPosAdvert
                            l_sqlDataAdapter.Fill(GetDataSetSort, "PosAdvert")
                        End Using
                    End Using
                    l_sqlConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsPosAdvert
        Using Trace As New TraceObject
            Try
                Dim l_strSQL As String
                Dim l_aspParam As SqlParameter
                Dim l_astrWhereConditions As New List(Of String)

                l_strSQL = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"
                For Each l_aspParam In aspParams
                    If Not l_aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & l_aspParam.ParameterName)
                    l_astrWhereConditions.Add("[" & l_aspParam.ParameterName.Trim("@"c) & "] = " & l_aspParam.ParameterName)
                Next
                ' For two parameters this yields "WHERE [AdvertEnabled] = @AdvertEnabled AND
                ' [AdvertLength] = @AdvertLength".
                If l_astrWhereConditions.Count > 0 Then l_strSQL &= " WHERE " & Join(l_astrWhereConditions.ToArray, " AND ")

                Using l_sqlConnection As New SqlConnection(g_strConnectionString)
                    l_sqlConnection.Open()
                    Using l_sqlCommand As New SqlCommand(l_strSQL, l_sqlConnection)
                        l_sqlCommand.CommandTimeout = 60
                        l_sqlCommand.Parameters.AddRange(aspParams)
                        Using l_sqlDataAdapter As New SqlDataAdapter(l_sqlCommand)
                            GetDataSet = New clsDsPosAdvert
                            ' Rows go into the "PosAdvert" table of the new data set; no match
                            ' leaves that table empty.
                            l_sqlDataAdapter.Fill(GetDataSet, "PosAdvert")
                        End Using
                    End Using
                    l_sqlConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Exact-match filter as in GetDataSet(ParamArray), plus a validated ORDER BY placed after the
    ''' WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPosAdvert
        Using Trace As New TraceObject
            Try
                Dim l_strSQL As String
                Dim l_aspParam As SqlParameter
                Dim l_astrWhereConditions As New List(Of String)

                l_strSQL = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"
                For Each l_aspParam In aspParams
                    If Not l_aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & l_aspParam.ParameterName)
                    l_astrWhereConditions.Add("[" & l_aspParam.ParameterName.Trim("@"c) & "] = " & l_aspParam.ParameterName)
                Next
                If l_astrWhereConditions.Count > 0 Then l_strSQL &= " WHERE " & Join(l_astrWhereConditions.ToArray, " AND ")
                ' ORDER BY must follow WHERE in the statement, which is why it is appended only
                ' after the conditions are joined.
                l_strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using l_sqlConnection As New SqlConnection(g_strConnectionString)
                    l_sqlConnection.Open()
                    Using l_sqlCommand As New SqlCommand(l_strSQL, l_sqlConnection)
                        l_sqlCommand.CommandTimeout = 60
                        l_sqlCommand.Parameters.AddRange(aspParams)
                        Using l_sqlDataAdapter As New SqlDataAdapter(l_sqlCommand)
                            GetDataSetSort = New clsDsPosAdvert
                            l_sqlDataAdapter.Fill(GetDataSetSort, "PosAdvert")
                        End Using
                    End Using
                    l_sqlConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' String-valued parameters use LIKE and all others use =, as in GetDataTableLikeSort, but the
    ''' rows land in a clsDsPosAdvert and are unsorted.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsPosAdvert
        Using Trace As New TraceObject
            Try
                Dim l_strSQL As String
                Dim l_aspParam As SqlParameter
                Dim l_astrWhereConditions As New List(Of String)

                l_strSQL = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"
                For Each l_aspParam In aspParams
                    If Not l_aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & l_aspParam.ParameterName)
                    ' Only the runtime type of Value decides the operator; a SqlDbType set on the
                    ' parameter plays no part here.
                    If TypeOf l_aspParam.Value Is String Then
                        l_astrWhereConditions.Add("[" & l_aspParam.ParameterName.Trim("@"c) & "] LIKE " & l_aspParam.ParameterName)
                    Else
                        l_astrWhereConditions.Add("[" & l_aspParam.ParameterName.Trim("@"c) & "] = " & l_aspParam.ParameterName)
                    End If
                Next
                If l_astrWhereConditions.Count > 0 Then l_strSQL &= " WHERE " & Join(l_astrWhereConditions.ToArray, " AND ")

                Using l_sqlConnection As New SqlConnection(g_strConnectionString)
                    l_sqlConnection.Open()
                    Using l_sqlCommand As New SqlCommand(l_strSQL, l_sqlConnection)
                        l_sqlCommand.CommandTimeout = 60
                        l_sqlCommand.Parameters.AddRange(aspParams)
                        Using l_sqlDataAdapter As New SqlDataAdapter(l_sqlCommand)
                            GetDataSetLike = New clsDsPosAdvert
                            l_sqlDataAdapter.Fill(GetDataSetLike, "PosAdvert")
                        End Using
                    End Using
                    l_sqlConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE or = filter with a validated sort; it is the data-set counterpart of
    ''' GetDataTableLikeSort.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPosAdvert
        Using Trace As New TraceObject
            Try
                Dim l_strSQL As String
                Dim l_aspParam As SqlParameter
                Dim l_astrWhereConditions As New List(Of String)

                l_strSQL = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"
                For Each l_aspParam In aspParams
                    If Not l_aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & l_aspParam.ParameterName)
                    If TypeOf l_aspParam.Value Is String Then
                        l_astrWhereConditions.Add("[" & l_aspParam.ParameterName.Trim("@"c) & "] LIKE " & l_aspParam.ParameterName)
                    Else
                        l_astrWhereConditions.Add("[" & l_aspParam.ParameterName.Trim("@"c) & "] = " & l_aspParam.ParameterName)
                    End If
                Next
                If l_astrWhereConditions.Count > 0 Then l_strSQL &= " WHERE " & Join(l_astrWhereConditions.ToArray, " AND ")
                ' With no parameters this yields, for example, "SELECT ... FROM [PosAdvert] ORDER
                ' BY AdvertLength DESC".
                l_strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using l_sqlConnection As New SqlConnection(g_strConnectionString)
                    l_sqlConnection.Open()
                    Using l_sqlCommand As New SqlCommand(l_strSQL, l_sqlConnection)
                        l_sqlCommand.CommandTimeout = 60
                        l_sqlCommand.Parameters.AddRange(aspParams)
                        Using l_sqlDataAdapter As New SqlDataAdapter(l_sqlCommand)
                            GetDataSetLikeSort = New clsDsPosAdvert
                            l_sqlDataAdapter.Fill(GetDataSetLikeSort, "PosAdvert")
                        End Using
                    End Using
                    l_sqlConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' AdvertGuid lookup that returns a clsDsPosAdvert whose "PosAdvert" table holds the matches,
    ''' possibly none.
    ''' </summary>
    Friend Shared Function GetDataSet(guidAdvertGuid As Guid) As clsDsPosAdvert
        Using Trace As New TraceObject
            Try
                Dim l_strSQL As String

                l_strSQL = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] WHERE [AdvertGuid] = @AdvertGuid"

                Using l_sqlConnection As New SqlConnection(g_strConnectionString)
                    l_sqlConnection.Open()
                    Using l_sqlCommand As New SqlCommand(l_strSQL, l_sqlConnection)
                        l_sqlCommand.CommandTimeout = 60
                        l_sqlCommand.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)
                        Using l_sqlDataAdapter As New SqlDataAdapter(l_sqlCommand)
                            GetDataSet = New clsDsPosAdvert
                            l_sqlDataAdapter.Fill(GetDataSet, "PosAdvert")
                        End Using
                    End Using
                    l_sqlConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' AdvertGuid lookup with a validated sort, returned as a clsDsPosAdvert.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, guidAdvertGuid As Guid) As clsDsPosAdvert
        Using Trace As New TraceObject
            Try
                Dim l_strSQL As String

                ' The sort is validated as part of building this string, so an
                ' ApplicationException from CheckOrderBy is raised before the connection is
                ' created.
                l_strSQL = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] WHERE [AdvertGuid] = @AdvertGuid ORDER BY " & CheckOrderBy(strOrderBy)

                Using l_sqlConnection As New SqlConnection(g_strConnectionString)
                    l_sqlConnection.Open()
                    Using l_sqlCommand As New SqlCommand(l_strSQL, l_sqlConnection)
                        l_sqlCommand.CommandTimeout = 60
                        l_sqlCommand.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)
                        Using l_sqlDataAdapter As New SqlDataAdapter(l_sqlCommand)
                            GetDataSetSort = New clsDsPosAdvert
                            l_sqlDataAdapter.Fill(GetDataSetSort, "PosAdvert")
                        End Using
                    End Using
                    l_sqlConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same query as GetDataSet(Guid); nothing here limits the result to one row, so the
    ''' row count depends on how many rows share that AdvertGuid.
    ''' </summary>
    Friend Shared Function GetRecord(guidAdvertGuid As Guid) As clsDsPosAdvert
        Using Trace As New TraceObject
            Try
                Dim l_strSQL As String

                l_strSQL = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] WHERE [AdvertGuid] = @AdvertGuid"

                Using l_sqlConnection As New SqlConnection(g_strConnectionString)
                    l_sqlConnection.Open()
                    Using l_sqlCommand As New SqlCommand(l_strSQL, l_sqlConnection)
                        l_sqlCommand.CommandTimeout = 60
                        l_sqlCommand.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)
                        Using l_sqlDataAdapter As New SqlDataAdapter(l_sqlCommand)
                            GetRecord = New clsDsPosAdvert
                            l_sqlDataAdapter.Fill(GetRecord, "PosAdvert")
                        End Using
                    End Using
                    l_sqlConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.GetRecord: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Exact-match filter like GetDataSet(ParamArray); it fills every matching row, not just the
    ''' first, and with no parameters that is the whole table.
    ''' </summary>
    Friend Shared Function GetRecord(ParamArray aspParams() As SqlParameter) As clsDsPosAdvert
        Using Trace As New TraceObject
            Try
                Dim l_strSQL As String
                Dim l_aspParam As SqlParameter
                Dim l_astrWhereConditions As New List(Of String)

                l_strSQL = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"
                For Each l_aspParam In aspParams
                    ' A name such as "AdvertLength" without '@' is rejected, because the SQL
                    ' placeholder must carry the prefix that the column name is derived from.
                    If Not l_aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & l_aspParam.ParameterName)
                    l_astrWhereConditions.Add("[" & l_aspParam.ParameterName.Trim("@"c) & "] = " & l_aspParam.ParameterName)
                Next
                If l_astrWhereConditions.Count > 0 Then l_strSQL &= " WHERE " & Join(l_astrWhereConditions.ToArray, " AND ")

                Using l_sqlConnection As New SqlConnection(g_strConnectionString)
                    l_sqlConnection.Open()
                    Using l_sqlCommand As New SqlCommand(l_strSQL, l_sqlConnection)
                        l_sqlCommand.CommandTimeout = 60
                        l_sqlCommand.Parameters.AddRange(aspParams)
                        Using l_sqlDataAdapter As New SqlDataAdapter(l_sqlCommand)
                            GetRecord = New clsDsPosAdvert
                            l_sqlDataAdapter.Fill(GetRecord, "PosAdvert")
                        End Using
                    End Using
                    l_sqlConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.GetRecord: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Uses the same LIKE or = rules as GetDataSetLike and returns every match, so a pattern such
    ''' as "%" on a string column can bring back many rows.
    ''' </summary>
    Friend Shared Function GetRecordLike(ParamArray aspParams() As SqlParameter) As clsDsPosAdvert
        Using Trace As New TraceObject
            Try
                Dim l_strSQL As String
                Dim l_aspParam As SqlParameter
                Dim l_astrWhereConditions As New List(Of String)

                l_strSQL = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"
                For Each l_aspParam In aspParams
                    If Not l_aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & l_aspParam.ParameterName)
                    ' A string value switches this condition to LIKE; a parameter holding a boxed
                    ' number or Boolean keeps "=".
                    If TypeOf l_aspParam.Value Is String Then
                        l_astrWhereConditions.Add("[" & l_aspParam.ParameterName.Trim("@"c) & "] LIKE " & l_aspParam.ParameterName)
                    Else
                        l_astrWhereConditions.Add("[" & l_aspParam.ParameterName.Trim("@"c) & "] = " & l_aspParam.ParameterName)
                    End If
                Next
                If l_astrWhereConditions.Count > 0 Then l_strSQL &= " WHERE " & Join(l_astrWhereConditions.ToArray, " AND ")

                Using l_sqlConnection As New SqlConnection(g_strConnectionString)
                    l_sqlConnection.Open()
                    Using l_sqlCommand As New SqlCommand(l_strSQL, l_sqlConnection)
                        l_sqlCommand.CommandTimeout = 60
                        l_sqlCommand.Parameters.AddRange(aspParams)
                        Using l_sqlDataAdapter As New SqlDataAdapter(l_sqlCommand)
                            GetRecordLike = New clsDsPosAdvert
                            l_sqlDataAdapter.Fill(GetRecordLike, "PosAdvert")
                        End Using
                    End Using
                    l_sqlConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosAdvert.GetRecord: Error retrieving data from table ""PosAdvert"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
