' Reads the three columns of the Access table through a SqlConnection supplied by the caller and
' returns them as a typed row, a typed table or a typed dataset. All methods start from the same
' SELECT text and may add a WHERE clause, an ORDER BY clause or both. They then run it through a
' SqlCommand with a 60-second timeout and SqlDataAdapter.Fill. Filters arrive as SqlParameter
' objects whose names, without the leading @, double as column names and are joined with AND; the
' Like variants compare String values with LIKE instead of =. Errors are passed to a TraceObject
' and rethrown: ThreadAbortException as is, everything else wrapped in an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbAccess

#Region "SELECT"

    ''' <summary>
    ''' Will return the first row in the table, returns Nothing if no rows
    ''' </summary>
    ''' <returns>The first row in the table</returns>
    ''' <remarks>The intent is to return only a single logical record</remarks>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbAccess.clsDrAccess
        ' Builds an equality filter from the parameters, fills a temporary clsDtAccess and hands
        ' back only its first row. There is no ORDER BY here, so when several rows match, the
        ' server decides which one comes first.
        Using oTrace As New TraceObject
            ' Stays Nothing unless Fill brings back at least one row, which is how "no match"
            ' reaches the caller.
            Dim olngReturnValue As clsDbAccess.clsDrAccess = Nothing
            Dim ostrSQL As String
            Try
                'Fields in the order they appear in the designer table adapter (and therefore in the dataset\datarow
                ostrSQL = "" _
                    & "SELECT " _
                    & "[fldAccessID], " _
                    & "[fldAccessDescription], " _
                    & "[fldAccessActive] " _
                    & "FROM [Access]"
                'Parameter where clause
                Dim aWhere As New List(Of String)
                ' With no parameters the loop does not run, aWhere stays empty, no WHERE is added,
                ' and the result is the first row of the whole table.
                For Each oParam As SqlParameter In aspParams
                    ' This exception is raised inside the Try, so the general Catch below wraps it
                    ' a second time with the method's prefix; callers find the original as
                    ' InnerException.
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    ' Trim("@"c) strips @ from both ends of the name, so "@fldAccessActive" yields
                    ' "[fldAccessActive] = @fldAccessActive". Only the value travels as a
                    ' parameter; the column name is pasted into the SQL text, so a name that
                    ' matches no column fails only when the command runs, and that error is
                    ' wrapped below.
                    aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                Next 'oParam
                ' Example: @fldAccessID and @fldAccessActive give "... FROM [Access] WHERE
                ' [fldAccessID] = @fldAccessID AND [fldAccessActive] = @fldAccessActive". Join
                ' here is the Visual Basic Strings.Join.
                If aWhere.Count > 0 Then ostrSQL &= " WHERE " & Join(aWhere.ToArray, " AND ") 'Append additional WHERE conditions to the SQL text
                Using ocmdAccess As New SqlCommand(ostrSQL, scConnection)
                    ocmdAccess.CommandTimeout = 60 'Default CommandTimeout is 30 seconds
                    ' AddRange attaches the caller's own parameter objects to this command.
                    ' SqlClient refuses a parameter that already sits in another command's
                    ' collection, so the same SqlParameter instances cannot be passed to a second
                    ' call.
                    ocmdAccess.Parameters.AddRange(aspParams)
                    ' When the connection is closed, Fill opens it and closes it again afterwards;
                    ' when the caller has already opened it, it is left open. Either state is
                    ' therefore acceptable on entry.
                    Using odata As New SqlDataAdapter(ocmdAccess)
                        Using odtAccess As New clsDtAccess
                            odata.Fill(odtAccess)
                            ' Only Rows(0) is kept; any further matching rows are discarded along
                            ' with the rest of the table.
                            If odtAccess.Rows.Count > 0 Then olngReturnValue = odtAccess.Rows(0)
                        End Using 'odtAccess
                    End Using 'odata
                End Using 'ocmdAccess
            Catch oEx As Threading.ThreadAbortException
                ' ThreadAbortException gets its own Catch ahead of the general one, because Catch
                ' clauses are tried in order. This way it is traced and rethrown unchanged rather
                ' than wrapped.
                oTrace.Exception(oEx)
                Throw
            Catch oEx As Exception
                oTrace.Exception(oEx)
                ' The wrapper keeps oEx as InnerException and puts its message after a prefix
                ' naming the method and table, so the original SqlException or validation error is
                ' still reachable.
                Throw New ApplicationException("clsDbAccess.GetDataRow: Error retrieving data from table ""Access"": " & oEx.Message, oEx)
            End Try
            ' Reached only when no exception was thrown; the value is either the first row or
            ' Nothing.
            Return olngReturnValue
        End Using
    End Function

    ''' <summary>
    ''' Same flow as the parameter version of GetDataRow, except that String-valued parameters are
    ''' compared with LIKE. Wildcards therefore come from the caller's values, and non-String values
    ''' still use =.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbAccess.clsDrAccess
        Using oTrace As New TraceObject
            Dim olngReturnValue As clsDbAccess.clsDrAccess = Nothing
            Dim ostrSQL As String
            Try
                'Fields in the order they appear in the designer table adapter (and therefore in the dataset\datarow
                ostrSQL = "" _
                    & "SELECT " _
                    & "[fldAccessID], " _
                    & "[fldAccessDescription], " _
                    & "[fldAccessActive] " _
                    & "FROM [Access]"
                'Parameter where clause
                Dim aWhere As New List(Of String)
                For Each oParam As SqlParameter In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    ' The test is on the runtime type of Value. For example, @fldAccessDescription
                    ' = "Adm%" becomes "[fldAccessDescription] LIKE @fldAccessDescription" and
                    ' matches descriptions starting with "Adm", while a Boolean or Long value
                    ' falls to the = branch.
                    If TypeOf oParam.Value Is String Then
                        aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
                    Else
                        aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                    End If
                Next 'oParam
                If aWhere.Count > 0 Then ostrSQL &= " WHERE " & Join(aWhere.ToArray, " AND ") 'Append additional WHERE conditions to the SQL text
                Using ocmdAccess As New SqlCommand(ostrSQL, scConnection)
                    ocmdAccess.CommandTimeout = 60 'Default CommandTimeout is 30 seconds
                    ' Parameters are bound by name, so adding them after the text is built, and in
                    ' any order, is fine as long as every @name in the WHERE text has a matching
                    ' parameter, which the loop above guarantees.
                    ocmdAccess.Parameters.AddRange(aspParams)
                    Using odata As New SqlDataAdapter(ocmdAccess)
                        Using odtAccess As New clsDtAccess
                            odata.Fill(odtAccess)
                            If odtAccess.Rows.Count > 0 Then olngReturnValue = odtAccess.Rows(0)
                        End Using 'odtAccess
                    End Using 'odata
                End Using 'ocmdAccess
            Catch oEx As Threading.ThreadAbortException
                oTrace.Exception(oEx)
                Throw
            Catch oEx As Exception
                oTrace.Exception(oEx)
                ' The prefix reads GetDataRow, the same as the exact-match version, so the message
                ' alone does not tell which of the two failed.
                Throw New ApplicationException("clsDbAccess.GetDataRow: Error retrieving data from table ""Access"": " & oEx.Message, oEx)
            End Try
            Return olngReturnValue
        End Using
    End Function

    ''' <summary>
    ''' Looks up by fldAccessID alone with a fixed WHERE clause; it returns Nothing when no row has
    ''' that ID, and otherwise the first row returned.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal lngfldAccessID As Long) As clsDbAccess.clsDrAccess
        Using oTrace As New TraceObject
            Dim olngReturnValue As clsDbAccess.clsDrAccess = Nothing
            Dim ostrSQL As String
            Try
                'Fields in the order they appear in the designer table adapter (and therefore in the dataset\datarow
                ostrSQL = "" _
                    & "SELECT " _
                    & "[fldAccessID], " _
                    & "[fldAccessDescription], " _
                    & "[fldAccessActive] " _
                    & "FROM [Access] " _
                    & "WHERE [fldAccessID] = @fldAccessID"
                Using ocmdAccess As New SqlCommand(ostrSQL, scConnection)
                    ocmdAccess.CommandTimeout = 60 'Default CommandTimeout is 30 seconds
                    ' AddWithValue infers the SQL type from the Long argument, so the value is
                    ' sent as bigint.
                    ocmdAccess.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using odata As New SqlDataAdapter(ocmdAccess)
                        Using odtAccess As New clsDtAccess
                            odata.Fill(odtAccess)
                            ' Same first-row rule as the other GetDataRow overloads; the typed
                            ' table is disposed when the Using block ends.
                            If odtAccess.Rows.Count > 0 Then olngReturnValue = odtAccess.Rows(0)
                        End Using 'odtAccess
                    End Using 'odata
                End Using 'ocmdAccess
            Catch oEx As Threading.ThreadAbortException
                oTrace.Exception(oEx)
                Throw
            Catch oEx As Exception
                oTrace.Exception(oEx)
                Throw New ApplicationException("clsDbAccess.GetDataRow: Error retrieving data from table ""Access"": " & oEx.Message, oEx)
            End Try
            Return olngReturnValue
        End Using
    End Function

    ''' <summary>
    ''' Returns every row of the table, unfiltered and in no set order. The table is not in a Using
    ''' block, so it leaves the method and the caller owns it.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDbAccess.clsDtAccess
        Using oTrace As New TraceObject
            Dim ostrSQL As String
            Try
                'Fields in the order they appear in the designer table adapter (and therefore in the dataset\datatable
                ostrSQL = "" _
                    & "SELECT " _
                    & "[fldAccessID], " _
                    & "[fldAccessDescription], " _
                    & "[fldAccessActive] " _
                    & "FROM [Access]"
                Using ocmdAccess As New SqlCommand(ostrSQL, scConnection)
                    ocmdAccess.CommandTimeout = 60 'Default CommandTimeout is 30 seconds
                    Using odata As New SqlDataAdapter(ocmdAccess)
                        ' Unlike GetDataRow, the table is declared outside any Using so it
                        ' survives the Return. The enclosing Using blocks still dispose the
                        ' adapter and command as Return leaves them.
                        Dim odtAccess As New clsDtAccess
                        odata.Fill(odtAccess)
                        Return odtAccess
                    End Using 'odata
                End Using 'ocmdAccess
            Catch oEx As Threading.ThreadAbortException
                oTrace.Exception(oEx)
                Throw
            Catch oEx As Exception
                oTrace.Exception(oEx)
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & oEx.Message, oEx)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the whole table sorted by caller-supplied ORDER BY text, which is checked against
    ''' g_strOrderByListPattern before it is concatenated into the query.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDbAccess.clsDtAccess
        Using oTrace As New TraceObject
            Dim ostrSQL As String
            Try
                ' Nothing skips the pattern test, but an empty string is still tested against it.
                ' The order text is pasted into the SQL as is, so this regex is the only vetting
                ' it gets; a mismatch throws inside the Try and is wrapped by the general Catch.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                'Fields in the order they appear in the designer table adapter (and therefore in the dataset\datatable
                ostrSQL = "" _
                    & "SELECT " _
                    & "[fldAccessID], " _
                    & "[fldAccessDescription], " _
                    & "[fldAccessActive] " _
                    & "FROM [Access] " _
                    & "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' When strOrderBy is Nothing or empty, the text ends with "ORDER BY (SELECT
                ' NULL)", a constant expression that keeps the clause valid while leaving row
                ' order to the server.
                Using ocmdAccess As New SqlCommand(ostrSQL, scConnection)
                    ocmdAccess.CommandTimeout = 60 'Default CommandTimeout is 30 seconds
                    Using odata As New SqlDataAdapter(ocmdAccess)
                        Dim odtAccess As New clsDtAccess
                        odata.Fill(odtAccess)
                        Return odtAccess
                    End Using 'odata
                End Using 'ocmdAccess
            Catch oEx As Threading.ThreadAbortException
                oTrace.Exception(oEx)
                Throw
            Catch oEx As Exception
                oTrace.Exception(oEx)
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & oEx.Message, oEx)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows matching every parameter by equality; with no parameters it returns the
    ''' whole table, like the overload without them.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbAccess.clsDtAccess
        Using oTrace As New TraceObject
            Dim ostrSQL As String
            Try
                'Fields in the order they appear in the designer table adapter (and therefore in the dataset\datatable
                ostrSQL = "" _
                    & "SELECT " _
                    & "[fldAccessID], " _
                    & "[fldAccessDescription], " _
                    & "[fldAccessActive] " _
                    & "FROM [Access]"
                'Parameter where clause
                Dim aWhere As New List(Of String)
                For Each oParam As SqlParameter In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    ' Each parameter maps to the column of the same name without @. For example,
                    ' "@fldAccessActive" with True keeps only active rows, and adding
                    ' "@fldAccessID" narrows the result further with AND.
                    aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                Next 'oParam
                If aWhere.Count > 0 Then ostrSQL &= " WHERE " & Join(aWhere.ToArray, " AND ") 'Append additional WHERE conditions to the SQL text
                Using ocmdAccess As New SqlCommand(ostrSQL, scConnection)
                    ocmdAccess.CommandTimeout = 60 'Default CommandTimeout is 30 seconds
                    ocmdAccess.Parameters.AddRange(aspParams)
                    Using odata As New SqlDataAdapter(ocmdAccess)
                        Dim odtAccess As New clsDtAccess
                        odata.Fill(odtAccess)
                        ' The caller owns the returned table; an empty table, not Nothing, means
                        ' no rows matched.
                        Return odtAccess
                    End Using 'odata
                End Using 'ocmdAccess
            Catch oEx As Threading.ThreadAbortException
                oTrace.Exception(oEx)
                Throw
            Catch oEx As Exception
                oTrace.Exception(oEx)
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & oEx.Message, oEx)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter with validated ORDER BY text; the sort check runs first, so bad
    ''' order text fails before any parameter names are looked at.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbAccess.clsDtAccess
        Using oTrace As New TraceObject
            Dim ostrSQL As String
            Try
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                'Fields in the order they appear in the designer table adapter (and therefore in the dataset\datatable
                ostrSQL = "" _
                    & "SELECT " _
                    & "[fldAccessID], " _
                    & "[fldAccessDescription], " _
                    & "[fldAccessActive] " _
                    & "FROM [Access]"
                'Parameter where clause
                Dim aWhere As New List(Of String)
                For Each oParam As SqlParameter In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                Next 'oParam
                If aWhere.Count > 0 Then ostrSQL &= " WHERE " & Join(aWhere.ToArray, " AND ") 'Append additional WHERE conditions to the SQL text
                ' ORDER BY must follow WHERE in SQL, so it is appended only after the filter.
                ' Example: one @fldAccessActive parameter and "fldAccessDescription" give "...
                ' WHERE [fldAccessActive] = @fldAccessActive ORDER BY fldAccessDescription".
                ostrSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using ocmdAccess As New SqlCommand(ostrSQL, scConnection)
                    ocmdAccess.CommandTimeout = 60 'Default CommandTimeout is 30 seconds
                    ocmdAccess.Parameters.AddRange(aspParams)
                    Using odata As New SqlDataAdapter(ocmdAccess)
                        Dim odtAccess As New clsDtAccess
                        odata.Fill(odtAccess)
                        Return odtAccess
                    End Using 'odata
                End Using 'ocmdAccess
            Catch oEx As Threading.ThreadAbortException
                oTrace.Exception(oEx)
                Throw
            Catch oEx As Exception
                oTrace.Exception(oEx)
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & oEx.Message, oEx)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Table counterpart of GetDataRowLike: every row that matches is returned, with String values
    ''' compared by LIKE and all others by =.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbAccess.clsDtAccess
        Using oTrace As New TraceObject
            Dim ostrSQL As String
            Try
                'Fields in the order they appear in the designer table adapter (and therefore in the dataset\datatable
                ostrSQL = "" _
                    & "SELECT " _
                    & "[fldAccessID], " _
                    & "[fldAccessDescription], " _
                    & "[fldAccessActive] " _
                    & "FROM [Access]"
                'Parameter where clause
                Dim aWhere As New List(Of String)
                For Each oParam As SqlParameter In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    ' A parameter whose Value is Nothing is not a String, so it takes the =
                    ' branch, as do typed SQL values such as SqlString.
                    If TypeOf oParam.Value Is String Then
                        aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
                    Else
                        aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                    End If
                Next 'oParam
                If aWhere.Count > 0 Then ostrSQL &= " WHERE " & Join(aWhere.ToArray, " AND ") 'Append additional WHERE conditions to the SQL text
                Using ocmdAccess As New SqlCommand(ostrSQL, scConnection)
                    ocmdAccess.CommandTimeout = 60 'Default CommandTimeout is 30 seconds
                    ocmdAccess.Parameters.AddRange(aspParams)
                    Using odata As New SqlDataAdapter(ocmdAccess)
                        Dim odtAccess As New clsDtAccess
                        odata.Fill(odtAccess)
                        Return odtAccess
                    End Using 'odata
                End Using 'ocmdAccess
            Catch oEx As Threading.ThreadAbortException
                oTrace.Exception(oEx)
                Throw
            Catch oEx As Exception
                oTrace.Exception(oEx)
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & oEx.Message, oEx)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same as GetDataTableLike with a sort added; the ORDER BY text passes the same pattern check
    ''' as in the other Sort methods.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbAccess.clsDtAccess
        Using oTrace As New TraceObject
            Dim ostrSQL As String
            Try
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                'Fields in the order they appear in the designer table adapter (and therefore in the dataset\datatable
                ostrSQL = "" _
                    & "SELECT " _
                    & "[fldAccessID], " _
                    & "[fldAccessDescription], " _
                    & "[fldAccessActive] " _
                    & "FROM [Access]"
                'Parameter where clause
                Dim aWhere As New List(Of String)
                For Each oParam As SqlParameter In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    If TypeOf oParam.Value Is String Then
                        aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
                    Else
                        aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                    End If
                Next 'oParam
                If aWhere.Count > 0 Then ostrSQL &= " WHERE " & Join(aWhere.ToArray, " AND ") 'Append additional WHERE conditions to the SQL text
                ' Example: "@fldAccessDescription" = "%read%" with strOrderBy Nothing gives "...
                ' WHERE [fldAccessDescription] LIKE @fldAccessDescription ORDER BY (SELECT NULL)".
                ostrSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using ocmdAccess As New SqlCommand(ostrSQL, scConnection)
                    ocmdAccess.CommandTimeout = 60 'Default CommandTimeout is 30 seconds
                    ocmdAccess.Parameters.AddRange(aspParams)
                    Using odata As New SqlDataAdapter(ocmdAccess)
                        Dim odtAccess As New clsDtAccess
                        odata.Fill(odtAccess)
                        Return odtAccess
                    End Using 'odata
                End Using 'ocmdAccess
            Catch oEx As Threading.ThreadAbortException
                oTrace.Exception(oEx)
                Throw
            Catch oEx As Exception
                oTrace.Exception(oEx)
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & oEx.Message, oEx)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a table holding the rows whose fldAccessID equals the given value; the table is
    ''' empty, not Nothing, when none match.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal lngfldAccessID As Long) As clsDbAccess.clsDtAccess
        Using oTrace As New TraceObject
            Dim ostrSQL As String
            Try
                'Fields in the order they appear in the designer table adapter (and therefore in the dataset\datatable
                ostrSQL = "" _
                    & "SELECT " _
                    & "[fldAccessID], " _
                    & "[fldAccessDescription], " _
                    & "[fldAccessActive] " _
                    & "FROM [Access] " _
                    & "WHERE [fldAccessID] = @fldAccessID"
                Using ocmdAccess As New SqlCommand(ostrSQL, scConnection)
                    ocmdAccess.CommandTimeout = 60 'Default CommandTimeout is 30 seconds
                    ' As in the ID version of GetDataRow, the Long is sent as a bigint parameter.
                    ocmdAccess.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using odata As New SqlDataAdapter(ocmdAccess)
                        Dim odtAccess As New clsDtAccess
                        odata.Fill(odtAccess)
                        Return odtAccess
                    End Using 'odata
                End Using 'ocmdAccess
            Catch oEx As Threading.ThreadAbortException
                oTrace.Exception(oEx)
                Throw
            Catch oEx As Exception
                oTrace.Exception(oEx)
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & oEx.Message, oEx)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' The ID filter is fixed in the text; the ORDER BY follows it after the same pattern check,
    ''' with "(SELECT NULL)" used when no order is given.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldAccessID As Long) As clsDbAccess.clsDtAccess
        Using oTrace As New TraceObject
            Dim ostrSQL As String
            Try
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                'Fields in the order they appear in the designer table adapter (and therefore in the dataset\datatable
                ostrSQL = "" _
                    & "SELECT " _
                    & "[fldAccessID], " _
                    & "[fldAccessDescription], " _
                    & "[fldAccessActive] " _
                    & "FROM [Access] " _
                    & "WHERE [fldAccessID] = @fldAccessID " _
                    & "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using ocmdAccess As New SqlCommand(ostrSQL, scConnection)
                    ocmdAccess.CommandTimeout = 60 'Default CommandTimeout is 30 seconds
                    ocmdAccess.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using odata As New SqlDataAdapter(ocmdAccess)
                        Dim odtAccess As New clsDtAccess
                        odata.Fill(odtAccess)
                        Return odtAccess
                    End Using 'odata
                End Using 'ocmdAccess
            Catch oEx As Threading.ThreadAbortException
                oTrace.Exception(oEx)
                Throw
            Catch oEx As Exception
                oTrace.Exception(oEx)
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & oEx.Message, oEx)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Fills a new typed dataset instead of a lone table; the SQL is the same unfiltered query as
    ''' the first GetDataTable.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsAccess
        Using oTrace As New TraceObject
            Dim ostrSQL As String
            Try
                'Fields in the order they appear in the designer table adapter (and therefore in the dataset\datatable
                ostrSQL = "" _
                    & "SELECT " _
                    & "[fldAccessID], " _
                    & "[fldAccessDescription], " _
                    & "[fldAccessActive] " _
                    & "FROM [Access]"
                Using ocmdAccess As New SqlCommand(ostrSQL, scConnection)
                    ocmdAccess.CommandTimeout = 60 'Default CommandTimeout is 30 seconds
                    Using odata As New SqlDataAdapter(ocmdAccess)
                        Dim osnAccess As New clsDsAccess
                        ' The name "Access" sends the rows into the dataset table of that name; if
                        ' the dataset has no such table, the adapter creates one. Any code reading
                        ' the result must use that name.
                        odata.Fill(osnAccess, "Access")
                        Return osnAccess
                    End Using 'odata
                End Using 'ocmdAccess
            Catch oEx As Threading.ThreadAbortException
                oTrace.Exception(oEx)
                Throw
            Catch oEx As Exception
                oTrace.Exception(oEx)
                Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & oEx.Message, oEx)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Dataset form of GetDataTableSort: same pattern check on strOrderBy and the same "(SELECT
    ''' NULL)" fallback.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsAccess
        Using oTrace As New TraceObject
            Dim ostrSQL As String
            Try
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                'Fields in the order they appear in the designer table adapter (and therefore in the dataset\datatable
                ostrSQL = "" _
                    & "SELECT " _
                    & "[fldAccessID], " _
                    & "[fldAccessDescription], " _
                    & "[fldAccessActive] " _
                    & "FROM [Access] " _
                    & "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using ocmdAccess As New SqlCommand(ostrSQL, scConnection)
                    ocmdAccess.CommandTimeout = 60 'Default CommandTimeout is 30 seconds
                    Using odata As New SqlDataAdapter(ocmdAccess)
                        Dim osnAccess As New clsDsAccess
                        ' Rows arrive in the order the ORDER BY produced and keep it in the
                        ' "Access" table.
                        odata.Fill(osnAccess, "Access")
                        Return osnAccess
                    End Using 'odata
                End Using 'ocmdAccess
            Catch oEx As Threading.ThreadAbortException
                oTrace.Exception(oEx)
                Throw
            Catch oEx As Exception
                oTrace.Exception(oEx)
                Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & oEx.Message, oEx)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Dataset form of the parameter GetDataTable: equality filter built from the parameter names,
    ''' with no sort.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsAccess
        Using oTrace As New TraceObject
            Dim ostrSQL As String
            Try
                'Fields in the order they appear in the designer table adapter (and therefore in the dataset\datatable
                ostrSQL = "" _
                    & "SELECT " _
                    & "[fldAccessID], " _
                    & "[fldAccessDescription], " _
                    & "[fldAccessActive] " _
                    & "FROM [Access]"
                'Parameter where clause
                Dim aWhere As New List(Of String)
                For Each oParam As SqlParameter In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                Next 'oParam
                If aWhere.Count > 0 Then ostrSQL &= " WHERE " & Join(aWhere.ToArray, " AND ") 'Append additional WHERE conditions to the SQL text
                Using ocmdAccess As New SqlCommand(ostrSQL, scConnection)
                    ocmdAccess.CommandTimeout = 60 'Default CommandTimeout is 30 seconds
                    ocmdAccess.Parameters.AddRange(aspParams)
                    Using odata As New SqlDataAdapter(ocmdAccess)
                        Dim osnAccess As New clsDsAccess
                        ' As in GetDataSet, rows land in the dataset table named "Access"; the
                        ' caller owns the dataset.
                        odata.Fill(osnAccess, "Access")
                        Return osnAccess
                    End Using 'odata
                End Using 'ocmdAccess
            Catch oEx As Threading.ThreadAbortException
                oTrace.Exception(oEx)
                Throw
            Catch oEx As Exception
                oTrace.Exception(oEx)
                Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & oEx.Message, oEx)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Dataset form of GetDataTableSort with parameters: order text is validated, then the WHERE
    ''' clause is built, then ORDER BY is appended.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsAccess
        Using oTrace As New TraceObject
            Dim ostrSQL As String
            Try
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                'Fields in the order they appear in the designer table adapter (and therefore in the dataset\datatable
                ostrSQL = "" _
                    & "SELECT " _
                    & "[fldAccessID], " _
                    & "[fldAccessDescription], " _
                    & "[fldAccessActive] " _
                    & "FROM [Access]"
                'Parameter where clause
                Dim aWhere As New List(Of String)
                For Each oParam As SqlParameter In aspParams
                    If Not oParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
                    End If
                    aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
                Next 'oParam
                If aWhere.Count > 0 Then ostrSQL &= " WHERE " & Join(aWhere.ToArray, " AND ") 'Append additional WHERE conditions to the SQL text
                ostrSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using ocmdAccess As New SqlCommand(ostrSQL, scConnection)
                    ocmdAccess.CommandTimeout = 60 'Default CommandTimeout is 30 seconds
                    ocmdAccess.Parameters.AddRange(aspParams)
                    Using odata As New SqlDataAdapter(ocmdAccess)
                        Dim osnAccess As New clsDsAccess
                        ' The rows go into the "Access" table in the sorted order; an empty table
                        ' means nothing matched.
                        odata.Fill(osnAccess, "Access")
                        Return osnAccess
                    End Using 'odata
                End Using 'ocmdAccess
            Catch oEx As Threading.ThreadAbortException
                oTrace.Exception(oEx)
                Throw
            Catch oEx As Exception
                oTrace.Exception(oEx)
                ' The wrapper message names GetDataSet for both dataset overloads; the original
                ' failure is kept as InnerException.
                Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & oEx.Message, oEx)
            End Try
        End Using
    End Function

#End Region 'SELECT

End Class
