' Reads rows of the Access table (fldAccessID, fldAccessDescription, fldAccessActive) into the
' typed containers clsDtAccess, clsDsAccess or clsDrAccess. Every method except GetDataRow follows
' the same path. It builds a SELECT string, optionally adds a WHERE clause made from
' caller-supplied SqlParameters or from a single ID, and optionally adds a validated ORDER BY. It
' then opens its own connection from g_strConnectionString, fills the result with a SqlDataAdapter
' and closes the connection. GetDataRow instead runs on a connection the caller owns. All failures
' are traced through TraceObject and rethrown.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Partial Public NotInheritable Class clsDbAccess

    ''' <summary>
    ''' Returns a clsDtAccess filtered by any number of parameters and sorted by strOrderBy.
    ''' String-valued parameters are matched with LIKE and all other values with equality. Each
    ''' parameter name, minus its '@', must equal a column name, because the name is used both as
    ''' the column and as the placeholder.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtAccess
        Using oTrace As New TraceObject()
            Dim dt As clsDtAccess
            Try
                ' Collects one predicate per parameter; the predicates are ANDed together once the
                ' loop finishes.
                Dim lsConditions As New List(Of String)
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
                For Each par As SqlParameter In aspParams
                    ' The name is spliced into the SQL twice, once bracketed as the column and
                    ' once raw as the placeholder, so a name without '@' would yield an invalid
                    ' placeholder. This ApplicationException is itself caught below and rewrapped
                    ' with the table-level message.
                    If Not par.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
                    ' TypeOf on Nothing or DBNull.Value is False, so only a real String value
                    ' takes the LIKE branch. The pattern is used exactly as given, so wildcards
                    ' such as % must already be inside the value.
                    If TypeOf (par.Value) Is String Then
                        ' Example: @fldAccessDescription = "Adm%" becomes "[fldAccessDescription]
                        ' LIKE @fldAccessDescription". Trim removes every leading and trailing
                        ' '@', not just one.
                        lsConditions.Add("[" & par.ParameterName.Trim("@"c) & "] LIKE " & par.ParameterName)
                    Else
                        lsConditions.Add("[" & par.ParameterName.Trim("@"c) & "] = " & par.ParameterName)
                    End If
                Next
                ' With no parameters the list is empty and no WHERE is added, so the whole table
                ' is returned. With two parameters, for example, the clause is "WHERE
                ' [fldAccessActive] = @fldAccessActive AND [fldAccessDescription] LIKE
                ' @fldAccessDescription".
                If lsConditions.Count > 0 Then strSQL &= " WHERE " & Join(lsConditions.ToArray(), " AND ")
                ' The sort text cannot be passed as a parameter, so it is limited to a
                ' comma-separated list of column references. Each reference is a bare word or a
                ' bracketed name of word characters and spaces, may be dotted, and may carry ASC
                ' or DESC in any case. "[fldAccessDescription] desc, fldAccessID" passes. An empty
                ' string, a semicolon or parentheses fail. Nothing (null) makes IsMatch throw, and
                ' that error is wrapped by the general Catch.
                If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                ' The ORDER BY must follow the WHERE clause, so it is appended only after the
                ' predicates have been joined.
                strSQL &= " ORDER BY " & strOrderBy
                ' Each call opens and disposes its own connection, so concurrent calls share no
                ' connection state; pooling depends on the connection string.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60 'seconds
                        ' The caller's SqlParameter objects are attached directly, not copied.
                        ' Their names must match the placeholders generated above, which holds
                        ' because the same names were used to build them.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            dt = New clsDtAccess
                            ' Fill loads the rows into the typed table. A query with no matches
                            ' leaves it empty rather than Nothing.
                            sdaDataAdapter.Fill(dt)
                        End Using
                    End Using
                    ' End Using disposes and closes the connection anyway, including when Fill
                    ' throws; this explicit Close runs only on the success path.
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            ' Reached only when no exception occurred, because both Catch blocks rethrow, so dt is
            ' always assigned here.
            Return dt
        End Using
    End Function


    ''' <summary>
    ''' Returns the row or rows whose fldAccessID equals the given value as a clsDtAccess. No
    ''' parameter list or sort is involved, so no validation is needed before the query runs.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal lngfldAccessID As Long) As clsDtAccess
        Using oTrace As New TraceObject()
            Dim dt As clsDtAccess
            Try
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] WHERE [fldAccessID] = @fldAccessID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60 'seconds
                        ' AddWithValue infers the SQL type from the Long argument (BigInt). An ID
                        ' with no match yields an empty table rather than an error.
                        scCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            dt = New clsDtAccess
                            sdaDataAdapter.Fill(dt)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return dt
        End Using
    End Function


    ''' <summary>
    ''' Same lookup by fldAccessID as GetDataTable(Long), with an ORDER BY added. The sort text is
    ''' checked before the SQL is built, so an invalid sort fails before any connection is opened.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal lngfldAccessID As Long) As clsDtAccess
        Using oTrace As New TraceObject()
            Dim dt As clsDtAccess
            Try
                If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                ' Example: strOrderBy "fldAccessDescription DESC" produces "... WHERE
                ' [fldAccessID] = @fldAccessID ORDER BY fldAccessDescription DESC".
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] WHERE [fldAccessID] = @fldAccessID ORDER BY " & strOrderBy
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60 'seconds
                        scCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            dt = New clsDtAccess
                            sdaDataAdapter.Fill(dt)
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataTable: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return dt
        End Using
    End Function


    ''' <summary>
    ''' Loads the entire Access table, unfiltered and unsorted, into a new clsDsAccess.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsAccess
        Using oTrace As New TraceObject()
            Dim ds As clsDsAccess
            Try
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60 'seconds
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsAccess
                            ' The table name "Access" tells Fill which DataTable in the dataset
                            ' receives the rows. If clsDsAccess defines a table of that name, the
                            ' rows go into it; otherwise Fill adds one.
                            sdaDataAdapter.Fill(ds, "Access")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function


    ''' <summary>
    ''' Loads the entire table into a clsDsAccess in the order given by strOrderBy, which must pass
    ''' the same column-list pattern as the other sorted methods.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsAccess
        Using oTrace As New TraceObject()
            Dim ds As clsDsAccess
            Try
                ' Because the pattern needs at least one column reference, an empty or
                ' whitespace-only strOrderBy is rejected. Callers wanting no sort should use
                ' GetDataSet() instead.
                If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] ORDER BY " & strOrderBy
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60 'seconds
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsAccess
                            sdaDataAdapter.Fill(ds, "Access")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function


    ''' <summary>
    ''' Filters by exact equality on every supplied parameter, regardless of the value's type.
    ''' String values are therefore compared with = here, unlike in GetDataSetLike.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsAccess
        Using oTrace As New TraceObject()
            Dim ds As clsDsAccess
            Try
                Dim lsConditions As New List(Of String)
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
                For Each par As SqlParameter In aspParams
                    If Not par.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
                    ' Example: a parameter named "@fldAccessActive" with value True contributes
                    ' "[fldAccessActive] = @fldAccessActive".
                    lsConditions.Add("[" & par.ParameterName.Trim("@"c) & "] = " & par.ParameterName)
                Next
                ' Calling with no parameters returns the whole table, the same result as
                ' GetDataSet().
                If lsConditions.Count > 0 Then strSQL &= " WHERE " & Join(lsConditions.ToArray(), " AND ")
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60 'seconds
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsAccess
                            sdaDataAdapter.Fill(ds, "Access")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function


    ''' <summary>
    ''' Equality filter plus sort. Here the parameter names are checked before the sort text, so
    ''' when both are bad the '@' error is the one reported.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsAccess
        Using oTrace As New TraceObject()
            Dim ds As clsDsAccess
            Try
                Dim lsConditions As New List(Of String)
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
                For Each par As SqlParameter In aspParams
                    If Not par.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
                    lsConditions.Add("[" & par.ParameterName.Trim("@"c) & "] = " & par.ParameterName)
                Next
                If lsConditions.Count > 0 Then strSQL &= " WHERE " & Join(lsConditions.ToArray(), " AND ")
                ' The sort is validated only after the WHERE string is built; neither step touches
                ' the database, so the order affects only which error surfaces first.
                If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                strSQL &= " ORDER BY " & strOrderBy
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60 'seconds
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsAccess
                            sdaDataAdapter.Fill(ds, "Access")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function


    ''' <summary>
    ''' Same as the parameter-list GetDataSet, except that String values are matched with LIKE, so
    ''' "%" and "_" inside a value act as wildcards. A String value without wildcards behaves like
    ''' an equality test.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsAccess
        Using oTrace As New TraceObject()
            Dim ds As clsDsAccess
            Try
                Dim lsConditions As New List(Of String)
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
                For Each par As SqlParameter In aspParams
                    If Not par.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
                    ' A parameter holding DBNull.Value produces "[col] = @col". Under SQL Server's
                    ' default NULL comparison rules this matches no rows, so NULL columns cannot
                    ' be selected through this path.
                    If TypeOf (par.Value) Is String Then
                        lsConditions.Add("[" & par.ParameterName.Trim("@"c) & "] LIKE " & par.ParameterName)
                    Else
                        lsConditions.Add("[" & par.ParameterName.Trim("@"c) & "] = " & par.ParameterName)
                    End If
                Next
                If lsConditions.Count > 0 Then strSQL &= " WHERE " & Join(lsConditions.ToArray(), " AND ")
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60 'seconds
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsAccess
                            sdaDataAdapter.Fill(ds, "Access")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function


    ''' <summary>
    ''' Combines the LIKE/equality filtering of GetDataSetLike with the validated ORDER BY of
    ''' GetDataSetSort, returning a clsDsAccess.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsAccess
        Using oTrace As New TraceObject()
            Dim ds As clsDsAccess
            Try
                Dim lsConditions As New List(Of String)
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
                For Each par As SqlParameter In aspParams
                    If Not par.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
                    If TypeOf (par.Value) Is String Then
                        lsConditions.Add("[" & par.ParameterName.Trim("@"c) & "] LIKE " & par.ParameterName)
                    Else
                        lsConditions.Add("[" & par.ParameterName.Trim("@"c) & "] = " & par.ParameterName)
                    End If
                Next
                If lsConditions.Count > 0 Then strSQL &= " WHERE " & Join(lsConditions.ToArray(), " AND ")
                ' Runs after the predicates are built, so an invalid parameter name is reported
                ' before an invalid sort expression.
                If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                strSQL &= " ORDER BY " & strOrderBy
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60 'seconds
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsAccess
                            sdaDataAdapter.Fill(ds, "Access")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function


    ''' <summary>
    ''' Fetches the rows for one fldAccessID into the "Access" table of a new clsDsAccess. An
    ''' unknown ID yields a dataset whose table holds no rows.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal lngfldAccessID As Long) As clsDsAccess
        Using oTrace As New TraceObject()
            Dim ds As clsDsAccess
            Try
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] WHERE [fldAccessID] = @fldAccessID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60 'seconds
                        scCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsAccess
                            sdaDataAdapter.Fill(ds, "Access")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function


    ''' <summary>
    ''' ID lookup into a clsDsAccess with a caller-chosen ORDER BY. The sort text is validated
    ''' before the SQL string is assembled.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal lngfldAccessID As Long) As clsDsAccess
        Using oTrace As New TraceObject()
            Dim ds As clsDsAccess
            Try
                If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] WHERE [fldAccessID] = @fldAccessID ORDER BY " & strOrderBy
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60 'seconds
                        scCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsAccess
                            sdaDataAdapter.Fill(ds, "Access")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetDataSet: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function


    ''' <summary>
    ''' Runs the same query as GetDataSet(Long) and returns the same kind of dataset; only the error
    ''' message prefix differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal lngfldAccessID As Long) As clsDsAccess
        Using oTrace As New TraceObject()
            Dim ds As clsDsAccess
            Try
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] WHERE [fldAccessID] = @fldAccessID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60 'seconds
                        scCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsAccess
                            sdaDataAdapter.Fill(ds, "Access")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                ' The "GetRecord" prefix lets failures from this method be told apart from the
                ' otherwise identical GetDataSet(Long).
                Throw New ApplicationException("clsDbAccess.GetRecord: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function


    ''' <summary>
    ''' Equality-filtered load into a clsDsAccess. Nothing limits the result to one row: every row
    ''' matching all predicates is returned, and no parameters returns the whole table.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsAccess
        Using oTrace As New TraceObject()
            Dim ds As clsDsAccess
            Try
                Dim lsConditions As New List(Of String)
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
                For Each par As SqlParameter In aspParams
                    If Not par.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
                    ' The parameter name doubles as the column name. For example, "@fldAccessID"
                    ' becomes "[fldAccessID] = @fldAccessID", so a misspelled name fails at the
                    ' server as an unknown column.
                    lsConditions.Add("[" & par.ParameterName.Trim("@"c) & "] = " & par.ParameterName)
                Next
                If lsConditions.Count > 0 Then strSQL &= " WHERE " & Join(lsConditions.ToArray(), " AND ")
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60 'seconds
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsAccess
                            sdaDataAdapter.Fill(ds, "Access")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetRecord: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function


    ''' <summary>
    ''' Like GetRecord(ParamArray), but String values use LIKE. With a pattern such as "A%", several
    ''' rows can come back even though the method name suggests a single record.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsAccess
        Using oTrace As New TraceObject()
            Dim ds As clsDsAccess
            Try
                Dim lsConditions As New List(Of String)
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
                For Each par As SqlParameter In aspParams
                    If Not par.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & par.ParameterName)
                    If TypeOf (par.Value) Is String Then
                        lsConditions.Add("[" & par.ParameterName.Trim("@"c) & "] LIKE " & par.ParameterName)
                    Else
                        lsConditions.Add("[" & par.ParameterName.Trim("@"c) & "] = " & par.ParameterName)
                    End If
                Next
                If lsConditions.Count > 0 Then strSQL &= " WHERE " & Join(lsConditions.ToArray(), " AND ")
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60 'seconds
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            ds = New clsDsAccess
                            sdaDataAdapter.Fill(ds, "Access")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbAccess.GetRecord: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Loads the table through a connection supplied by the caller and returns only its first row,
    ''' or Nothing when the table is empty. The connection is neither opened nor closed here. Fill
    ''' opens a closed connection for the duration of the call and restores its previous state, so
    ''' the caller keeps ownership.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection) As clsDrAccess
        Using oTrace As New TraceObject()
            ' Starts as Nothing so the method returns Nothing when no row is read.
            Dim drRow As clsDrAccess = Nothing
            Try
                ' No WHERE or ORDER BY is applied, so which row comes first is decided by the
                ' server and is not fixed by this query.
                Dim strSQL As String = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60 'seconds
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' A fresh typed table receives all rows of the query, even though only the
                        ' first is kept.
                        Using dt As New clsDtAccess
                            sdaDataAdapter.Fill(dt)
                            ' Guards the Rows(0) access; an empty result leaves drRow as Nothing
                            ' instead of throwing.
                            If dt.Rows.Count > 0 Then
                                drRow = dt.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                ' The prefix names GetDataRow, and the original error is kept as InnerException,
                ' as in the other methods.
                Throw New ApplicationException("clsDbAccess.GetDataRow: Error retrieving data from table ""Access"": " & ex.Message, ex)
            End Try
            Return drRow
        End Using
    End Function

End Class
