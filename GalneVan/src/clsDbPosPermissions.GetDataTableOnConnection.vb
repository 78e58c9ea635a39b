' Reads rows from the PosPermissions table over a connection supplied by the caller. It returns
' them as one typed row, a typed table (clsDtPosPermissions) or a typed data set
' (clsDsPosPermissions). Every query selects the same four columns, and the overloads differ in
' how they filter: not at all, by the PosPermissionID Guid, or by a WHERE clause built from
' SqlParameter names joined with AND, where the Like variants use LIKE for string values. They
' also differ in whether they append an ORDER BY that ValidatedOrderBy has checked. Each method
' runs inside a modPerformance.TraceObject scope, gives its command a 60-second timeout and fills
' through a SqlDataAdapter. Failures go to the trace object and are rethrown wrapped in an
' ApplicationException, except ThreadAbortException, which is rethrown as it is. The methods share
' no state between calls; the adapter and the caller decide whether the connection is open.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPermissions

#Region " Class-Level Variables and Properties "

    ''' <summary>
    ''' Checks a sort list from the caller before it is concatenated into SQL text, because ORDER BY
    ''' cannot take a parameter. The string is split on commas. Each term must be a column name,
    ''' optionally in brackets and optionally preceded by one qualifier and a dot, followed by an
    ''' optional ASC or DESC in any letter case. "[PermissionName] DESC, PrivilegeID" passes;
    ''' "PermissionName; DELETE" fails on its first term.
    ''' </summary>
    Private Shared Function ValidatedOrderBy(ByVal strOrderBy As String) As String
        ' Nothing becomes an empty string, and splitting an empty string gives one empty term,
        ' which the pattern rejects because it needs at least one word character. So a null or
        ' empty sort order throws instead of producing "ORDER BY " with nothing after it; a
        ' trailing comma such as "PrivilegeID," fails the same way.
        For Each strTerm As String In If(strOrderBy, String.Empty).Split(","c)
            ' The \s* anchors allow spaces around each term, so " PrivilegeID ASC" is accepted. A
            ' term such as "PrivilegeID Name" fails because only ASC or DESC may follow the name.
            If Not Text.RegularExpressions.Regex.IsMatch(strTerm, "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                ' Every caller builds its SQL inside its Try block, so this exception is caught by
                ' the caller's general handler and reaches the outside wrapped again under the
                ' "Error retrieving data" message.
                Throw New ApplicationException("Invalid sort order: " & strOrderBy)
            End If
        Next
        ' The text is returned exactly as the caller wrote it, so the caller's spacing and bracket
        ' style go into the SQL unchanged.
        Return strOrderBy
    End Function

#End Region

#Region " SELECT Methods "

    ''' <summary>
    ''' Looks up one row by PosPermissionID and returns it as a typed row, or Nothing when no row
    ''' matches, so callers must test for Nothing. If the query yields more than one row, only the
    ''' first is returned.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal guidPosPermissionID As System.Guid) As clsDrPosPermissions
        ' The trace scope wraps the whole body, including the Return, so it is disposed only after
        ' the result is ready or the exception has left the method.
        Using oTrace As New modPerformance.TraceObject

            ' Get the data.
            Dim drData As clsDrPosPermissions = Nothing
            Try
                Dim strSql As String = _
                        "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] " & _
                        "FROM [PosPermissions] " & _
                        "WHERE [PosPermissionID] = @PosPermissionID"
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    ' Sixty seconds instead of the SqlCommand default of 30; every method in this
                    ' class uses the same value.
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Guid, so the value is sent as a
                    ' uniqueidentifier parameter and is never spliced into the SQL text.
                    scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)
                    ' Fill opens the connection if it is closed and closes it again afterwards; a
                    ' connection the caller has already opened is left open.
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Using dtData As New clsDtPosPermissions
                            ' The DirectCast selects the Fill(DataTable) overload. The columns
                            ' loaded are the four in the SELECT list.
                            sdaAdapter.Fill(DirectCast(dtData, DataTable))
                            ' Rows(0) is read only after this count check, because indexing an
                            ' empty Rows collection throws.
                            If dtData.Rows.Count > 0 Then
                                ' DirectCast throws unless the typed table creates its rows as
                                ' clsDrPosPermissions.
                                drData = DirectCast(dtData.Rows(0), clsDrPosPermissions)
                            End If
                        End Using
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                ' ThreadAbortException is caught before the general handler, so it is traced and
                ' rethrown with Throw, keeping its type and stack. The runtime raises it again at
                ' the end of the catch block in any case.
                oTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                ' Any other failure, such as a connection error, a timeout or bad SQL, is passed
                ' to the trace object and replaced by an ApplicationException. That exception
                ' names the method and table and keeps the original as InnerException.
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPermissions.GetDataRow: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
            End Try

            ' Return the result.
            Return drData
        End Using
    End Function

    ''' <summary>
    ''' Returns every row of the table with no filter and no ORDER BY; an empty table, not Nothing,
    ''' comes back when the table has no rows.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection) As clsDtPosPermissions
        Using oTrace As New modPerformance.TraceObject

            ' Get the data.
            Dim dtData As clsDtPosPermissions
            Try
                Dim strSql As String = _
                        "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] " & _
                        "FROM [PosPermissions]"
                ' The SQL is fixed text with no parameters, so nothing from the caller reaches the
                ' command apart from the connection.
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dtData = New clsDtPosPermissions
                        sdaAdapter.Fill(DirectCast(dtData, DataTable))
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                oTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
            End Try

            ' Return the result.
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Same as the unfiltered GetDataTable but sorted by strOrderBy; a rejected sort string fails
    ''' before any command is created.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDtPosPermissions
        Using oTrace As New modPerformance.TraceObject

            ' Get the data.
            Dim dtData As clsDtPosPermissions
            Try
                ' ORDER BY comes straight after FROM here. The sort text is the one piece of
                ' caller input spliced in as text, which is why it passes through ValidatedOrderBy
                ' first.
                Dim strSql As String = _
                        "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] " & _
                        "FROM [PosPermissions] " & _
                        "ORDER BY " & ValidatedOrderBy(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dtData = New clsDtPosPermissions
                        ' Rows are added in the order the server returns them, so the sort order
                        ' survives in the table's Rows collection.
                        sdaAdapter.Fill(DirectCast(dtData, DataTable))
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                oTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
            End Try

            ' Return the result.
            Return dtData
        End Using
    End Function

    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosPermissions
        Using oTrace As New modPerformance.TraceObject

            ' Get the data.
            Dim dtData As clsDtPosPermissions
            Try
                Dim sbSql As Text.StringBuilder
                Dim spParam As SqlClient.SqlParameter
                ' Collects one condition per parameter, in the order the parameters were passed.
                Dim alsWhere As New List(Of String)
                sbSql = New Text.StringBuilder( _
                        "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] " & _
                        "FROM [PosPermissions]")
                For Each spParam In aspParams
                    ' The "@" is required because the same name serves as the SQL placeholder and,
                    ' once stripped, as the column name. A name without it would give a
                    ' placeholder that the server could not bind.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes "@" from both ends of the name, and the rest goes between
                    ' brackets as the column name. Parameter names must therefore match real
                    ' column names, or the server rejects the query and the general handler wraps
                    ' the error.
                    alsWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & spParam.ParameterName)
                Next
                ' Skipped when no parameters were given, because a bare "WHERE" would be invalid
                ' SQL.
                If alsWhere.Count > 0 Then
                    ' Conditions are joined with AND, so a row must satisfy every parameter. A
                    ' DBNull value produces "= @name", which matches no row under SQL Server's
                    ' default ANSI_NULLS setting.
                    sbSql.Append(" WHERE " & Join(alsWhere.ToArray, " AND "))
                End If
                Using scCommand As New SqlClient.SqlCommand(sbSql.ToString, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The caller's own parameter objects are attached to the command, so their
                    ' values and types are what the server receives; the placeholders written
                    ' above refer to them by name.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dtData = New clsDtPosPermissions
                        sdaAdapter.Fill(DirectCast(dtData, DataTable))
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                oTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
            End Try

            ' Return the result.
            Return dtData
        End Using
    End Function

    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosPermissions
        Using oTrace As New modPerformance.TraceObject

            ' Get the data.
            Dim dtData As clsDtPosPermissions
            Try
                Dim sbSql As Text.StringBuilder
                Dim spParam As SqlClient.SqlParameter
                Dim alsWhere As New List(Of String)
                sbSql = New Text.StringBuilder( _
                        "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] " & _
                        "FROM [PosPermissions]")
                For Each spParam In aspParams
                    ' Checked before any SQL is run, so a badly named parameter fails the call
                    ' without a round trip to the server.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    alsWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & spParam.ParameterName)
                Next
                If alsWhere.Count > 0 Then
                    sbSql.Append(" WHERE " & Join(alsWhere.ToArray, " AND "))
                End If
                ' Appended after the optional WHERE, so the clauses stay in the order FROM, WHERE,
                ' ORDER BY whether or not any parameters were given.
                sbSql.Append(" ORDER BY " & ValidatedOrderBy(strOrderBy))
                Using scCommand As New SqlClient.SqlCommand(sbSql.ToString, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameters are added after the SQL text is complete; only their names
                    ' were used to build it.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dtData = New clsDtPosPermissions
                        sdaAdapter.Fill(DirectCast(dtData, DataTable))
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                oTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
            End Try

            ' Return the result.
            Return dtData
        End Using
    End Function

    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosPermissions
        Using oTrace As New modPerformance.TraceObject

            ' Get the data.
            Dim dtData As clsDtPosPermissions
            Try
                Dim sbSql As Text.StringBuilder
                Dim spParam As SqlClient.SqlParameter
                Dim alsWhere As New List(Of String)
                sbSql = New Text.StringBuilder( _
                        "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] " & _
                        "FROM [PosPermissions]")
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice rests on the runtime type of Value, not on the parameter's
                    ' DbType. A Guid, a Boolean, DBNull or Nothing gets "=", so only real String
                    ' values are pattern-matched.
                    If TypeOf spParam.Value Is String Then
                        alsWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] LIKE " & spParam.ParameterName)
                    Else
                        alsWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' As in the equality variants, no parameters means no WHERE and every row.
                If alsWhere.Count > 0 Then
                    sbSql.Append(" WHERE " & Join(alsWhere.ToArray, " AND "))
                End If
                Using scCommand As New SqlClient.SqlCommand(sbSql.ToString, scConnection)
                    scCommand.CommandTimeout = 60
                    ' A string value is sent as a parameter, so any wildcard characters in it act
                    ' as LIKE patterns on the server and are never parsed as SQL.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dtData = New clsDtPosPermissions
                        sdaAdapter.Fill(DirectCast(dtData, DataTable))
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                oTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
            End Try

            ' Return the result.
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' LIKE filtering as in GetDataTableLike, followed by a checked ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosPermissions
        Using oTrace As New modPerformance.TraceObject

            ' Get the data.
            Dim dtData As clsDtPosPermissions
            Try
                Dim sbSql As Text.StringBuilder
                Dim spParam As SqlClient.SqlParameter
                Dim alsWhere As New List(Of String)
                sbSql = New Text.StringBuilder( _
                        "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] " & _
                        "FROM [PosPermissions]")
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Mixed filters are allowed: a String @PermissionName and a Boolean
                    ' @PermissionGranted give "[PermissionName] LIKE @PermissionName AND
                    ' [PermissionGranted] = @PermissionGranted".
                    If TypeOf spParam.Value Is String Then
                        alsWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] LIKE " & spParam.ParameterName)
                    Else
                        alsWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If alsWhere.Count > 0 Then
                    sbSql.Append(" WHERE " & Join(alsWhere.ToArray, " AND "))
                End If
                ' The sort is validated and appended only after the whole WHERE clause, keeping
                ' the clauses in the order SQL requires.
                sbSql.Append(" ORDER BY " & ValidatedOrderBy(strOrderBy))
                Using scCommand As New SqlClient.SqlCommand(sbSql.ToString, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dtData = New clsDtPosPermissions
                        sdaAdapter.Fill(DirectCast(dtData, DataTable))
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                oTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
            End Try

            ' Return the result.
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Runs the same Guid lookup as GetDataRow but returns the filled table itself, so no match
    ''' gives an empty table instead of Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal guidPosPermissionID As System.Guid) As clsDtPosPermissions
        Using oTrace As New modPerformance.TraceObject

            ' Get the data.
            Dim dtData As clsDtPosPermissions
            Try
                Dim strSql As String = _
                        "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] " & _
                        "FROM [PosPermissions] " & _
                        "WHERE [PosPermissionID] = @PosPermissionID"
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The same uniqueidentifier parameter as in GetDataRow; the placeholder name
                    ' must match "@PosPermissionID" in the SQL above.
                    scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dtData = New clsDtPosPermissions
                        sdaAdapter.Fill(DirectCast(dtData, DataTable))
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                oTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
            End Try

            ' Return the result.
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Guid lookup followed by a checked ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal guidPosPermissionID As System.Guid) As clsDtPosPermissions
        Using oTrace As New modPerformance.TraceObject

            ' Get the data.
            Dim dtData As clsDtPosPermissions
            Try
                ' The WHERE text ends with a space so that the appended "ORDER BY" is separated
                ' from the placeholder.
                Dim strSql As String = _
                        "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] " & _
                        "FROM [PosPermissions] " & _
                        "WHERE [PosPermissionID] = @PosPermissionID " & _
                        "ORDER BY " & ValidatedOrderBy(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Added after the SQL is built; the sort text has no parameter of its own and
                    ' is already part of the command text.
                    scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dtData = New clsDtPosPermissions
                        sdaAdapter.Fill(DirectCast(dtData, DataTable))
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                oTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
            End Try

            ' Return the result.
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows inside a new typed data set instead of a bare table; an empty table in the
    ''' set results when PosPermissions has no rows.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As clsDsPosPermissions
        Using oTrace As New modPerformance.TraceObject

            ' Get the data.
            Dim dsData As clsDsPosPermissions
            Try
                Dim strSql As String = _
                        "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] " & _
                        "FROM [PosPermissions]"
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dsData = New clsDsPosPermissions
                        ' Passing "PosPermissions" as the source table name makes Fill load the
                        ' rows into the data set's table of that name, creating one if none
                        ' exists; without it the adapter would use its default name "Table".
                        sdaAdapter.Fill(DirectCast(dsData, DataSet), "PosPermissions")
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                oTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
            End Try

            ' Return the result.
            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Data-set version of GetDataTableSort: every row, ordered by the validated strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDsPosPermissions
        Using oTrace As New modPerformance.TraceObject

            ' Get the data.
            Dim dsData As clsDsPosPermissions
            Try
                Dim strSql As String = _
                        "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] " & _
                        "FROM [PosPermissions] " & _
                        "ORDER BY " & ValidatedOrderBy(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dsData = New clsDsPosPermissions
                        ' Same target table name as GetDataSet, so every data-set overload fills
                        ' the same named table regardless of filter or sort.
                        sdaAdapter.Fill(DirectCast(dsData, DataSet), "PosPermissions")
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                oTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
            End Try

            ' Return the result.
            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Data-set version of the equality filter; parameter names must be "@" plus a column name, and
    ''' an empty parameter list returns every row.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPermissions
        Using oTrace As New modPerformance.TraceObject

            ' Get the data.
            Dim dsData As clsDsPosPermissions
            Try
                Dim sbSql As Text.StringBuilder
                Dim spParam As SqlClient.SqlParameter
                Dim alsWhere As New List(Of String)
                sbSql = New Text.StringBuilder( _
                        "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] " & _
                        "FROM [PosPermissions]")
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' "@PermissionGranted" becomes "[PermissionGranted] = @PermissionGranted"; any
                    ' "@" at the end of a name is trimmed as well.
                    alsWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & spParam.ParameterName)
                Next
                If alsWhere.Count > 0 Then
                    sbSql.Append(" WHERE " & Join(alsWhere.ToArray, " AND "))
                End If
                Using scCommand As New SqlClient.SqlCommand(sbSql.ToString, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dsData = New clsDsPosPermissions
                        ' Fills the named table, as in GetDataSet.
                        sdaAdapter.Fill(DirectCast(dsData, DataSet), "PosPermissions")
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                oTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
            End Try

            ' Return the result.
            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Data-set version of the equality filter with a checked ORDER BY after the WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPermissions
        Using oTrace As New modPerformance.TraceObject

            ' Get the data.
            Dim dsData As clsDsPosPermissions
            Try
                Dim sbSql As Text.StringBuilder
                Dim spParam As SqlClient.SqlParameter
                Dim alsWhere As New List(Of String)
                sbSql = New Text.StringBuilder( _
                        "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] " & _
                        "FROM [PosPermissions]")
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    alsWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & spParam.ParameterName)
                Next
                If alsWhere.Count > 0 Then
                    sbSql.Append(" WHERE " & Join(alsWhere.ToArray, " AND "))
                End If
                ' Validated here, after the WHERE clause has been built, and still inside the Try,
                ' so a bad sort string reaches the caller wrapped in the GetDataSet error message.
                sbSql.Append(" ORDER BY " & ValidatedOrderBy(strOrderBy))
                Using scCommand As New SqlClient.SqlCommand(sbSql.ToString, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dsData = New clsDsPosPermissions
                        sdaAdapter.Fill(DirectCast(dsData, DataSet), "PosPermissions")
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                oTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
            End Try

            ' Return the result.
            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Data-set version of GetDataTableLike: String values are matched with LIKE and all other
    ''' values with "=".
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPermissions
        Using oTrace As New modPerformance.TraceObject

            ' Get the data.
            Dim dsData As clsDsPosPermissions
            Try
                Dim sbSql As Text.StringBuilder
                Dim spParam As SqlClient.SqlParameter
                Dim alsWhere As New List(Of String)
                sbSql = New Text.StringBuilder( _
                        "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] " & _
                        "FROM [PosPermissions]")
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Decided by the runtime type of Value, so a String parameter always uses LIKE
                    ' even for a column that is not text.
                    If TypeOf spParam.Value Is String Then
                        alsWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] LIKE " & spParam.ParameterName)
                    Else
                        alsWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If alsWhere.Count > 0 Then
                    sbSql.Append(" WHERE " & Join(alsWhere.ToArray, " AND "))
                End If
                Using scCommand As New SqlClient.SqlCommand(sbSql.ToString, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dsData = New clsDsPosPermissions
                        ' Rows go into the data set's "PosPermissions" table, as in the other
                        ' data-set overloads.
                        sdaAdapter.Fill(DirectCast(dsData, DataSet), "PosPermissions")
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                oTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
            End Try

            ' Return the result.
            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Data-set version of GetDataTableLikeSort, combining the LIKE/equality filter with a checked
    ''' ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPermissions
        Using oTrace As New modPerformance.TraceObject

            ' Get the data.
            Dim dsData As clsDsPosPermissions
            Try
                Dim sbSql As Text.StringBuilder
                Dim spParam As SqlClient.SqlParameter
                Dim alsWhere As New List(Of String)
                sbSql = New Text.StringBuilder( _
                        "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] " & _
                        "FROM [PosPermissions]")
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' A String value gets LIKE and every other value gets "=", the same rule as in
                    ' GetDataSetLike.
                    If TypeOf spParam.Value Is String Then
                        alsWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] LIKE " & spParam.ParameterName)
                    Else
                        alsWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If alsWhere.Count > 0 Then
                    sbSql.Append(" WHERE " & Join(alsWhere.ToArray, " AND "))
                End If
                ' Appended last, after the optional WHERE, so an empty parameter list gives "FROM
                ' [PosPermissions] ORDER BY ..." with no WHERE.
                sbSql.Append(" ORDER BY " & ValidatedOrderBy(strOrderBy))
                Using scCommand As New SqlClient.SqlCommand(sbSql.ToString, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        dsData = New clsDsPosPermissions
                        ' The filtered, sorted rows are loaded into the "PosPermissions" table of
                        ' the new data set, which is returned after the trace scope ends.
                        sdaAdapter.Fill(DirectCast(dsData, DataSet), "PosPermissions")
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                oTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
            End Try

            ' Return the result.
            Return dsData
        End Using
    End Function

#End Region

End Class
