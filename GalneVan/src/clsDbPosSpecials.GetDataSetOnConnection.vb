' Reads rows of the PosSpecials table over a connection the caller supplies and returns them
' either as a clsDtPosSpecials table or as a clsDsPosSpecials dataset. Every function starts from
' the same four-column SELECT. It then narrows the rows by a Guid key or by caller parameters
' turned into WHERE terms, and may add an ORDER BY that BuildOrderBy rebuilds from a fixed list of
' those four columns. The command runs with a 60-second timeout through SqlDataAdapter.Fill, which
' opens a closed connection and closes it again but leaves an already open one open. Failures are
' logged on a TraceObject and rethrown, wrapped in ApplicationException except for thread aborts.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosSpecials

    ' Rebuild a sort expression from the table's columns with an optional ASC/DESC per term
    Private Shared Function BuildOrderBy(ByVal strOrderBy As String) As String
        ' Only these four names can reach the ORDER BY text, and the matched entry is emitted
        ' rather than the caller's spelling, so "specialname desc, [SpecialID]" becomes
        ' "[SpecialName] DESC, [SpecialID]". Each rejection throws ArgumentException, which every
        ' caller catches and rewraps as ApplicationException because the call sits inside its Try.
        Dim astrColumns() As String = {"SpecialID", "SpecialName", "SpecialTotal", "SpecialEnabled"}
        Dim aslTerms As New List(Of String)
        ' Each comma-separated piece is one sort term. A Nothing input fails here with
        ' NullReferenceException. An empty string or a trailing comma yields an empty term, which
        ' the length check below rejects, so at least one column is always required.
        For Each strTerm As String In strOrderBy.Split(","c)
            ' Spaces, tabs and line breaks all separate the column from the optional direction,
            ' and RemoveEmptyEntries absorbs repeated separators: " SpecialTotal   ASC " gives
            ' exactly two parts. A term with three or more parts, such as "SpecialTotal DESC X",
            ' throws.
            Dim astrParts() As String = strTerm.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            If astrParts.Length < 1 OrElse astrParts.Length > 2 Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
            Dim strColumn As String = astrParts(0)
            ' One pair of enclosing brackets is removed so that bracketed and bare names compare
            ' alike. The length test keeps a lone bracket from counting as both ends, and "[]"
            ' becomes empty and then fails the lookup below.
            If strColumn.Length > 1 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then strColumn = strColumn.Substring(1, strColumn.Length - 2)
            ' The lookup ignores case: "SPECIALID" matches and returns "SpecialID". A bracketed
            ' name with an inner space never arrives here whole, because the split above has
            ' already broken it into two parts.
            Dim strMatch As String = Array.Find(astrColumns, Function(c) String.Equals(c, strColumn, StringComparison.OrdinalIgnoreCase))
            If strMatch Is Nothing Then Throw New ArgumentException("Invalid sort column: " & astrParts(0))
            ' Brackets are put back around the matched name, so the emitted column is always one
            ' of the four fixed identifiers.
            Dim strBuilt As String = "[" & strMatch & "]"
            If astrParts.Length = 2 Then
                ' Direction words are accepted in any case and are normalised to upper case. A
                ' term with no direction falls back to the server's default ascending order.
                If String.Equals(astrParts(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(astrParts(1), "DESC", StringComparison.OrdinalIgnoreCase) Then
                    strBuilt = strBuilt & " " & astrParts(1).ToUpperInvariant()
                Else
                    Throw New ArgumentException("Invalid sort direction: " & astrParts(1))
                End If
            End If
            aslTerms.Add(strBuilt)
        Next
        ' Terms keep the caller's order and are joined with ", ". The result carries no ORDER BY
        ' keyword, because each caller adds that itself.
        Return Join(aslTerms.ToArray(), ", ")
    End Function

    'Retrieve the data from the server ordered
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDbPosSpecials.clsDtPosSpecials
        ' The TraceObject spans the whole call and is disposed however the function exits, after
        ' the catch blocks below have logged any exception to it.
        Using trace As New TraceObject()
            Try
                ' The sort text is validated before any SQL is built, so a rejected expression
                ' never reaches the server. The parameter is then reassigned with the rebuilt,
                ' bracketed form.
                strOrderBy = BuildOrderBy(strOrderBy)
                Dim strSQL As String = _
                       "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]" & _
                " FROM [PosSpecials] ORDER BY " & strOrderBy
                ' The command and the adapter are disposed on return, but the caller's connection
                ' is not, so it stays usable for later calls.
                Using myCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    ' Sixty seconds replaces the 30-second SqlCommand default. A timeout surfaces
                    ' as a SqlException and is wrapped below like any other failure.
                    myCommand.CommandTimeout = 60
                    Using myAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(myCommand)
                        Dim dt As New clsDtPosSpecials
                        ' Fill maps result columns by name onto the typed table. Because the table
                        ' is new, it holds only the rows this query returned.
                        myAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is logged and then rethrown with a bare Throw, so its type and
                ' stack reach the caller unwrapped. This catch must stay above the general one,
                ' which would otherwise take it first.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Every other failure, including a rejected sort expression, is wrapped with the
                ' table name and the original message, and the original is kept as InnerException.
                ' All table-returning variants here use the GetDataTable prefix, so the inner
                ' exception shows which query failed.
                Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Retrieve the table filtering the records
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosSpecials.clsDtPosSpecials
        Using trace As New TraceObject()
            Try
                ' Collects one condition per parameter. The list stays empty when no parameters
                ' are passed.
                Dim aslWhere As New List(Of String)
                Dim strSQL As String = _
                        "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]" & _
                " FROM [PosSpecials]"
                ' Each parameter's name doubles as its column name, so @SpecialEnabled produces
                ' "[SpecialEnabled] = @SpecialEnabled". Trim strips "@" from both ends of the
                ' name, and the conditions follow the order of the arguments.
                For Each p As SqlClient.SqlParameter In aspParams
                    ' Names without the leading "@" are refused before any SQL runs, because the
                    ' same name serves as the placeholder in the statement text.
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next
                ' With no parameters the query returns every row. With two, for example
                ' @SpecialEnabled and @SpecialTotal, it becomes "WHERE [SpecialEnabled] =
                ' @SpecialEnabled AND [SpecialTotal] = @SpecialTotal", so all conditions must
                ' hold.
                If aslWhere.Count > 0 Then strSQL = strSQL & " WHERE " & Join(aslWhere.ToArray(), " AND ")
                Using myCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are attached, and they supply the
                    ' values and types that the placeholders above refer to by name.
                    myCommand.Parameters.AddRange(aspParams)
                    Using myAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(myCommand)
                        Dim dt As New clsDtPosSpecials
                        myAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' A missing-"@" error raised in the loop above also ends up here, as the inner
                ' exception of this wrapper.
                Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Retrieve the table filtering the records
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosSpecials.clsDtPosSpecials
        Using trace As New TraceObject()
            Try
                ' Sort validation runs first, so a bad expression fails before the parameters are
                ' inspected.
                strOrderBy = BuildOrderBy(strOrderBy)
                Dim aslWhere As New List(Of String)
                Dim strSQL As String = _
                        "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]" & _
                " FROM [PosSpecials]"
                For Each p As SqlClient.SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next
                ' The WHERE clause has to be appended before ORDER BY, because SQL requires that
                ' order.
                If aslWhere.Count > 0 Then strSQL = strSQL & " WHERE " & Join(aslWhere.ToArray(), " AND ")
                ' With no parameters, ORDER BY follows FROM directly, as in "FROM [PosSpecials]
                ' ORDER BY [SpecialName] DESC".
                strSQL = strSQL & " ORDER BY " & strOrderBy
                Using myCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    ' Adding the parameters after building the text is enough, because they are
                    ' matched to the placeholders by name only when the command runs.
                    myCommand.Parameters.AddRange(aspParams)
                    Using myAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(myCommand)
                        Dim dt As New clsDtPosSpecials
                        myAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Retrieve the table filtering the records
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosSpecials.clsDtPosSpecials
        Using trace As New TraceObject()
            Try
                Dim aslWhere As New List(Of String)
                Dim strSQL As String = _
                        "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]" & _
                " FROM [PosSpecials]"
                For Each p As SqlClient.SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    ' The runtime type of each value chooses the operator. A String uses LIKE, so
                    ' the caller puts wildcards into the value: "Lunch%" matches names that start
                    ' with Lunch, while a string without wildcards matches only that text. Guids,
                    ' numbers, Booleans, Nothing and DBNull values all use "=".
                    If TypeOf (p.Value) Is String Then aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName) _
                    Else aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next
                ' Mixed conditions are joined with AND. @SpecialName = "%Meal%" together with
                ' @SpecialEnabled = True gives "[SpecialName] LIKE @SpecialName AND
                ' [SpecialEnabled] = @SpecialEnabled".
                If aslWhere.Count > 0 Then strSQL = strSQL & " WHERE " & Join(aslWhere.ToArray(), " AND ")
                Using myCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    ' The parameter values are sent unchanged, so any wildcard characters inside a
                    ' string value are interpreted by LIKE on the server.
                    myCommand.Parameters.AddRange(aspParams)
                    Using myAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(myCommand)
                        Dim dt As New clsDtPosSpecials
                        myAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Retrieve the table filtering the records
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosSpecials.clsDtPosSpecials
        Using trace As New TraceObject()
            Try
                ' The sort expression is rebuilt before the LIKE conditions are assembled, so an
                ' invalid column in it stops the call early.
                strOrderBy = BuildOrderBy(strOrderBy)
                Dim aslWhere As New List(Of String)
                Dim strSQL As String = _
                        "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]" & _
                " FROM [PosSpecials]"
                For Each p As SqlClient.SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    ' The same type test as in GetDataTableLike applies here: string values become
                    ' LIKE patterns and all other values use equality.
                    If TypeOf (p.Value) Is String Then aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName) _
                    Else aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next
                If aslWhere.Count > 0 Then strSQL = strSQL & " WHERE " & Join(aslWhere.ToArray(), " AND ")
                ' The ORDER BY comes after the combined LIKE and equality conditions, and sorts
                ' only the rows that pass them.
                strSQL = strSQL & " ORDER BY " & strOrderBy
                Using myCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    myCommand.Parameters.AddRange(aspParams)
                    Using myAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(myCommand)
                        Dim dt As New clsDtPosSpecials
                        myAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Retrieve the record by its primary key
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal guidSpecialID As Guid) As clsDbPosSpecials.clsDtPosSpecials
        Using trace As New TraceObject()
            Try
                ' The key is the only filter and is always present, so an ID with no matching
                ' record gives an empty table rather than an error.
                Dim strSQL As String = _
                       "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]" & _
                " FROM [PosSpecials] WHERE [SpecialID] = @SpecialID"

                Using myCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    ' AddWithValue infers the uniqueidentifier parameter type from the Guid
                    ' argument.
                    myCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)
                    Using myAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(myCommand)
                        Dim dt As New clsDtPosSpecials
                        myAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Retrieve the record by its primary key
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal guidSpecialID As Guid) As clsDbPosSpecials.clsDtPosSpecials
        Using trace As New TraceObject()
            Try
                ' Ordering applies only to the rows that share the requested ID.
                strOrderBy = BuildOrderBy(strOrderBy)
                Dim strSQL As String = _
                       "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]" & _
                " FROM [PosSpecials] WHERE [SpecialID] = @SpecialID ORDER BY " & strOrderBy

                Using myCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    ' The key parameter is added after the SQL is fixed, and the ORDER BY text
                    ' never contains it.
                    myCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)
                    Using myAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(myCommand)
                        Dim dt As New clsDtPosSpecials
                        myAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    'Retrieve the data from the server. DataSet
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As clsDsPosSpecials
        Using trace As New TraceObject()
            Try
                ' This form has no WHERE clause, so every row of the table is loaded into the
                ' dataset.
                Dim strSQL As String = _
                    "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]" & _
                " FROM [PosSpecials]"
                Using myCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    Using myAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(myCommand)
                        Dim ds As New clsDsPosSpecials
                        ' Fill writes into the dataset's table named "PosSpecials" and creates one
                        ' under that name if the typed dataset has none, so callers read the rows
                        ' from that table.
                        myAdapter.Fill(ds, "PosSpecials")

                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Dataset variants use the GetDataSet prefix instead, with the same
                ' inner-exception wrapping.
                Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    'Retrieve the data from the server ordered DataSet
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDsPosSpecials
        Using trace As New TraceObject()
            Try
                ' The sort expression is validated and rebuilt just as it is for the table
                ' variants.
                strOrderBy = BuildOrderBy(strOrderBy)
                Dim strSQL As String = _
                    "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]" & _
                " FROM [PosSpecials] ORDER BY " & strOrderBy
                Using myCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    Using myAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(myCommand)
                        Dim ds As New clsDsPosSpecials
                        ' The sorted rows land in the "PosSpecials" table of the new dataset in
                        ' server order.
                        myAdapter.Fill(ds, "PosSpecials")

                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Retrieve the Data Set filtering the records
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosSpecials
        Using trace As New TraceObject()
            Try
                Dim aslWhere As New List(Of String)
                Dim strSQL As String = _
                        "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]" & _
                " FROM [PosSpecials]"
                For Each p As SqlClient.SqlParameter In aspParams
                    ' Names lacking "@" fail here before the adapter is created.
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    ' The column name is taken from the parameter name, exactly as in the
                    ' table-returning GetDataTable.
                    aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next
                ' An empty parameter array leaves out WHERE entirely, which makes this call
                ' equivalent to the unfiltered GetDataSet.
                If aslWhere.Count > 0 Then strSQL = strSQL & " WHERE " & Join(aslWhere.ToArray(), " AND ")
                Using myCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    ' Each placeholder built above is resolved by name against these attached
                    ' parameters.
                    myCommand.Parameters.AddRange(aspParams)
                    Using myAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(myCommand)
                        Dim ds As New clsDsPosSpecials
                        myAdapter.Fill(ds, "PosSpecials")

                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Retrieve the Data Set filtering the records
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosSpecials
        Using trace As New TraceObject()
            Try
                ' A rejected sort expression throws here, and the catch below wraps it.
                strOrderBy = BuildOrderBy(strOrderBy)
                Dim aslWhere As New List(Of String)
                Dim strSQL As String = _
                        "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]" & _
                " FROM [PosSpecials]"
                For Each p As SqlClient.SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next
                ' With parameters, the text reads "... WHERE [SpecialEnabled] = @SpecialEnabled"
                ' before the ORDER BY is added.
                If aslWhere.Count > 0 Then strSQL = strSQL & " WHERE " & Join(aslWhere.ToArray(), " AND ")
                ' The ORDER BY is always added here, because BuildOrderBy never returns an empty
                ' string.
                strSQL = strSQL & " ORDER BY " & strOrderBy
                Using myCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    myCommand.Parameters.AddRange(aspParams)
                    Using myAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(myCommand)
                        Dim ds As New clsDsPosSpecials
                        myAdapter.Fill(ds, "PosSpecials")

                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Retrieve the Data Set filtering the records
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosSpecials
        Using trace As New TraceObject()
            Try
                Dim aslWhere As New List(Of String)
                Dim strSQL As String = _
                        "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]" & _
                " FROM [PosSpecials]"
                For Each p As SqlClient.SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    ' A String value selects LIKE and any other value selects "=", exactly as in
                    ' the table-returning Like variants.
                    If TypeOf (p.Value) Is String Then aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName) _
                    Else aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next
                ' All conditions must hold together, so adding a parameter can only shrink the
                ' result.
                If aslWhere.Count > 0 Then strSQL = strSQL & " WHERE " & Join(aslWhere.ToArray(), " AND ")
                Using myCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    myCommand.Parameters.AddRange(aspParams)
                    Using myAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(myCommand)
                        Dim ds As New clsDsPosSpecials
                        myAdapter.Fill(ds, "PosSpecials")

                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Retrieve the Data Set filtering the records
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosSpecials
        Using trace As New TraceObject()
            Try
                ' Validation comes first here as well, so an invalid sort term fails even when the
                ' filters would match nothing.
                strOrderBy = BuildOrderBy(strOrderBy)
                Dim aslWhere As New List(Of String)
                Dim strSQL As String = _
                        "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]" & _
                " FROM [PosSpecials]"
                For Each p As SqlClient.SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    ' The operator for each term is chosen from the value's runtime type at call
                    ' time, not from the column's type.
                    If TypeOf (p.Value) Is String Then aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName) _
                    Else aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next
                If aslWhere.Count > 0 Then strSQL = strSQL & " WHERE " & Join(aslWhere.ToArray(), " AND ")
                ' The sort is appended last, after the WHERE clause.
                strSQL = strSQL & " ORDER BY " & strOrderBy
                Using myCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    myCommand.Parameters.AddRange(aspParams)
                    Using myAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(myCommand)
                        Dim ds As New clsDsPosSpecials
                        myAdapter.Fill(ds, "PosSpecials")

                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Retrieve the Dataset by its primary key
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal guidSpecialID As Guid) As clsDsPosSpecials
        Using trace As New TraceObject()
            Try
                Dim strSQL As String = _
                       "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]" & _
                " FROM [PosSpecials] WHERE [SpecialID] = @SpecialID"

                Using myCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    ' The Guid is the only parameter, and it is inferred as uniqueidentifier.
                    myCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)
                    Using myAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(myCommand)
                        Dim ds As New clsDsPosSpecials
                        ' When no record has the ID, the "PosSpecials" table in the dataset is
                        ' left with no rows.
                        myAdapter.Fill(ds, "PosSpecials")

                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Retrieve the Dataset by its primary key
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal guidSpecialID As Guid) As clsDsPosSpecials
        Using trace As New TraceObject()
            Try
                ' The sort is rebuilt first, so an invalid expression fails even when the key
                ' would match a record.
                strOrderBy = BuildOrderBy(strOrderBy)
                Dim strSQL As String = _
                       "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled]" & _
                " FROM [PosSpecials] WHERE [SpecialID] = @SpecialID ORDER BY " & strOrderBy

                Using myCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    myCommand.CommandTimeout = 60
                    ' The key value travels as a parameter, while the ORDER BY text comes only
                    ' from BuildOrderBy.
                    myCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)
                    Using myAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(myCommand)
                        Dim ds As New clsDsPosSpecials
                        myAdapter.Fill(ds, "PosSpecials")

                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Failures are wrapped under the dataset prefix, and the original exception is
                ' kept as InnerException.
                Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
