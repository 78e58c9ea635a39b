' Reads the CONFIG table's three columns (fldConfigKey, fldConfigValue, ConfigDescription) into
' typed clsDsCONFIG datasets, clsDtCONFIG tables or single clsDrCONFIG rows. The dataset methods
' open and close their own SqlConnection from g_strConnectionString. The DataRow and DataTable
' methods run on a connection the caller passes in and leave that connection to the caller.
' Filtering comes either from a single key value or from a SqlParameter array, whose names,
' stripped of '@', become column names ANDed together; the Like variants compare string values
' with LIKE, and the Sort variants append an ORDER BY that must first pass CheckOrderBy. Every
' method uses a five-second command timeout, hands failures to its TraceObject and rethrows them,
' wrapping all but thread aborts in an ApplicationException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions


Partial Public NotInheritable Class clsDbCONFIG


#Region "Public Methods"

    ''' <summary>
    ''' Accepts only a comma-separated list of column names, each optionally bracketed, optionally
    ''' prefixed by one qualifier and a dot, and optionally followed by ASC or DESC. Names are made
    ''' of \w characters, so "fldConfigKey DESC, [fldConfigValue]" and "c.fldConfigKey asc" match,
    ''' while text containing quotes, semicolons, parentheses or function calls does not. This
    ''' pattern is the sole check applied to ORDER BY text before it is concatenated into the SQL.
    ''' </summary>
    Private Const ORDER_BY_PATTERN As String = _
        "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?)*\s*$"

    ''' <summary>
    ''' Throws an ApplicationException quoting the rejected text unless strOrderBy matches
    ''' ORDER_BY_PATTERN case-insensitively. Nothing is rejected explicitly, and an empty or
    ''' all-whitespace string fails because the pattern needs at least one name. Inside the Sort
    ''' methods this throw happens within their Try, so callers see it wrapped a second time under
    ''' the method's error prefix.
    ''' </summary>
    Private Shared Sub CheckOrderBy(ByVal strOrderBy As String)
        If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, ORDER_BY_PATTERN, RegexOptions.IgnoreCase) Then
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
    End Sub


#Region "Select"

    Friend overloads Shared Function GetDataSet( _
        ByVal ParamArray aspParams() As SqlParameter _
    ) As clsDsCONFIG
        ' The TraceObject spans the whole call so that its disposal runs whether the query
        ' succeeds or throws, and both Catch blocks hand it the exception before rethrowing.
        Using objPerfTrace As New TraceObject

            Dim dsCONFIG As clsDsCONFIG
            Try

                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
                Dim aryParamList As New System.Collections.Generic.List(Of String)
                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    ' A name without '@' would produce SQL referring to an undeclared variable, so
                    ' it is rejected here; the throw is inside the Try and therefore reaches the
                    ' caller wrapped by the general Catch below.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        throw new ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Trim strips '@' from both ends, so "@fldConfigValue" becomes
                        ' "[fldConfigValue] = @fldConfigValue". Apart from the '@' prefix test the
                        ' name goes into the SQL as written, so it must name a real CONFIG column
                        ' or the server rejects the command.
                        aryParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Two parameters yield e.g. "... FROM [CONFIG] WHERE [fldConfigKey] =
                ' @fldConfigKey AND [fldConfigValue] = @fldConfigValue"; with none the WHERE
                ' clause is left out entirely.
                If aryParamList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryParamList.ToArray(), " AND ")
                End If

                ' The connection is created and opened per call and disposed by the Using even if
                ' Fill throws, so nothing stays open between calls.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' CommandTimeout is in seconds; a query running past five seconds raises a
                        ' SqlException, which the general Catch wraps.
                        scCommand.CommandTimeout = 5
                        ' The caller's own SqlParameter objects are attached to this command, so
                        ' the values, types and sizes the caller set go to the server as they are.
                        ' ADO.NET lets a SqlParameter belong to one parameter collection at a
                        ' time, so reusing the same instances in a later call can be rejected as
                        ' already contained elsewhere.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsCONFIG = New clsDsCONFIG
                            ' Fill writes the result into the dataset's table named CONFIG,
                            ' creating it if the dataset lacks one. dsCONFIG is assigned only
                            ' here, so the return below is reached only after a successful Fill.
                            sdaAdapter.Fill(dsCONFIG, "CONFIG")
                        End Using

                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown as they are rather than wrapped, so the
                ' abort keeps its own type.
                objPerfTrace.Exception(ex)
                throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                ' Any other failure, including a missing '@', a bad column name or a timeout, is
                ' logged and rethrown as an ApplicationException with the original as
                ' InnerException and its message appended to a fixed prefix.
                throw new ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try

            GetDataSet = dsCONFIG

        End Using
    End Function


    ''' <summary>
    ''' Same filtering as GetDataSet with a parameter array, plus an ORDER BY taken from strOrderBy.
    ''' A strOrderBy of Nothing, or one that fails CheckOrderBy, ends the call before any connection
    ''' is opened.
    ''' </summary>
    Friend overloads Shared Function GetDataSetSort( _
        ByVal strOrderBy As String, _
        ByVal ParamArray aspParams() As SqlParameter _
    ) As clsDsCONFIG
        Using objPerfTrace As New TraceObject

            Dim dsCONFIG As clsDsCONFIG

            Try
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
                Dim aryParamList As New System.Collections.Generic.List(Of String)
                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        throw new ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        aryParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aryParamList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryParamList.ToArray(), " AND ")
                End If
                ' The check runs after the WHERE text is built but before anything reaches the
                ' server; column names cannot be passed as SQL parameters, which is why ORDER BY
                ' is concatenated and validated instead.
                CheckOrderBy(strOrderBy)
                ' E.g. strOrderBy "fldConfigValue DESC" with no parameters gives "SELECT ... FROM
                ' [CONFIG] ORDER BY fldConfigValue DESC".
                strSQL &= " ORDER BY " & strOrderBy

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsCONFIG = New clsDsCONFIG
                            sdaAdapter.Fill(dsCONFIG, "CONFIG")
                        End Using

                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                throw new ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try

            GetDataSetSort = dsCONFIG

        End Using
    End Function


    ''' <summary>
    ''' Like GetDataSet with a parameter array, except that string-valued parameters are matched
    ''' with LIKE, so wildcards in the caller's value take effect.
    ''' </summary>
    Friend overloads Shared Function GetDataSetLike( _
        ByVal ParamArray aspParams() As SqlParameter _
    ) As clsDsCONFIG
        Using objPerfTrace As New TraceObject

            Dim dsCONFIG As clsDsCONFIG

            Try
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
                Dim aryParamList As New System.Collections.Generic.List(Of String)
                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        throw new ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The operator is chosen from the runtime type of each parameter's Value: a
                    ' String selects LIKE, and any other type, including DBNull.Value or Nothing,
                    ' selects '='. For @fldConfigKey = "APP%" the clause is "[fldConfigKey] LIKE
                    ' @fldConfigKey" and returns keys starting with APP; a string without wildcard
                    ' characters acts as an equality test.
                    If TypeOf spParam.Value Is String Then
                        aryParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aryParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aryParamList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryParamList.ToArray(), " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsCONFIG = New clsDsCONFIG
                            sdaAdapter.Fill(dsCONFIG, "CONFIG")
                        End Using

                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                throw new ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try

            GetDataSetLike = dsCONFIG

        End Using
    End Function


    Friend overloads Shared Function GetDataSetLikeSort( _
        ByVal strOrderBy As String, _
        ByVal ParamArray aspParams() As SqlParameter _
    ) As clsDsCONFIG
        Using objPerfTrace As New TraceObject

            Dim dsCONFIG As clsDsCONFIG

            Try
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
                Dim aryParamList As New System.Collections.Generic.List(Of String)
                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        throw new ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    If TypeOf spParam.Value Is String Then
                        aryParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aryParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aryParamList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryParamList.ToArray(), " AND ")
                End If
                ' Validation runs even when no parameters were given, so an unsorted call must use
                ' GetDataSetLike rather than pass an empty strOrderBy.
                CheckOrderBy(strOrderBy)
                strSQL &= " ORDER BY " & strOrderBy

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsCONFIG = New clsDsCONFIG
                            sdaAdapter.Fill(dsCONFIG, "CONFIG")
                        End Using

                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                throw new ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try

            GetDataSetLikeSort = dsCONFIG

        End Using
    End Function


    'Selects a single row from CONFIG
    Friend overloads Shared Function GetDataSet( _
        ByVal strfldConfigKey As String _
    ) As clsDsCONFIG

        Using objPerfTrace As New TraceObject

            Dim dsCONFIG As clsDsCONFIG
            Try
                ' The key is bound as @fldConfigKey, so no name check or clause building is
                ' needed; the dataset holds every row whose key equals strfldConfigKey, or none.
                Dim strSQL As String = _
                "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
                "FROM [CONFIG] " & _
                "WHERE [fldConfigKey] = @fldConfigKey"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        ' AddWithValue infers the SQL type from the .NET String. A Nothing key
                        ' leaves the parameter without a value, which the server rejects as not
                        ' supplied, and that surfaces as the wrapped ApplicationException.
                        scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsCONFIG = New clsDsCONFIG
                            sdaAdapter.Fill(dsCONFIG, "CONFIG")

                        End Using

                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                throw new ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try

            GetDataSet = dsCONFIG

        End Using
        'End GetDataSet

    End Function


    ''' <summary>
    ''' Single-key lookup with an ORDER BY appended. The clause is validated before the SQL string
    ''' exists, so a bad strOrderBy fails without building or sending anything.
    ''' </summary>
    Friend overloads Shared Function GetDataSetSort( _
        ByVal strOrderBy As String, _
        ByVal strfldConfigKey As String _
    ) As clsDsCONFIG

        Using objPerfTrace As New TraceObject

            Dim dsCONFIG As clsDsCONFIG
            Try
                CheckOrderBy(strOrderBy)
                Dim strSQL As String = _
                "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
                "FROM [CONFIG] " & _
                "WHERE [fldConfigKey] = @fldConfigKey" & _
                " ORDER BY " & strOrderBy

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsCONFIG = New clsDsCONFIG
                            sdaAdapter.Fill(dsCONFIG, "CONFIG")

                        End Using

                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                throw new ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try

            GetDataSetSort = dsCONFIG

        End Using

    End Function


    ''' <summary>
    ''' Runs the same key query as the single-key GetDataSet and returns the same clsDsCONFIG shape;
    ''' only the prefix of the wrapped error message differs, naming GetRecord.
    ''' </summary>
    Friend Overloads Shared Function GetRecord( _
        ByVal strfldConfigKey As String _
    ) As clsDsCONFIG
        Using objPerfTrace As New TraceObject

            Dim dsCONFIG As clsDsCONFIG
            Try
                Dim strSQL As String = _
                "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
                "FROM [CONFIG] " & _
                "WHERE [fldConfigKey] = @fldConfigKey"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsCONFIG = New clsDsCONFIG
                            sdaAdapter.Fill(dsCONFIG, "CONFIG")

                        End Using

                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                throw new ApplicationException("clsDbCONFIG.GetRecord: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try

            GetRecord = dsCONFIG

        End Using
        'End GetRecord

    End Function


    ''' <summary>
    ''' Parameter-array counterpart of GetRecord, building the same '='-joined WHERE clause as
    ''' GetDataSet with a parameter array; its errors also carry the GetRecord prefix.
    ''' </summary>
    Friend overloads Shared Function GetRecord( _
        ByVal ParamArray aspParams() As SqlParameter _
    ) As clsDsCONFIG
        Using objPerfTrace As New TraceObject

            Dim dsCONFIG As clsDsCONFIG

            Try
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
                Dim aryParamList As New System.Collections.Generic.List(Of String)
                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        throw new ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        aryParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aryParamList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryParamList.ToArray(), " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsCONFIG = New clsDsCONFIG
                            sdaAdapter.Fill(dsCONFIG, "CONFIG")
                        End Using

                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                throw new ApplicationException("clsDbCONFIG.GetRecord: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try

            GetRecord = dsCONFIG

        End Using
    End Function


    ''' <summary>
    ''' LIKE-enabled counterpart of GetRecord: string values use LIKE and other values '=', exactly
    ''' as in GetDataSetLike.
    ''' </summary>
    Friend overloads Shared Function GetRecordLike( _
        ByVal ParamArray aspParams() As SqlParameter _
    ) As clsDsCONFIG
        Using objPerfTrace As New TraceObject

            Dim dsCONFIG As clsDsCONFIG

            Try
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [CONFIG]"
                Dim aryParamList As New System.Collections.Generic.List(Of String)
                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        throw new ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    If TypeOf spParam.Value Is String Then
                        aryParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aryParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aryParamList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryParamList.ToArray(), " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsCONFIG = New clsDsCONFIG
                            sdaAdapter.Fill(dsCONFIG, "CONFIG")
                        End Using

                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                throw new ApplicationException("clsDbCONFIG.GetRecord: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try

            GetRecordLike = dsCONFIG

        End Using
    End Function

#End Region

#Region "DataRow"

    ''' <summary>
    ''' Returns the first row of the unfiltered CONFIG table as a typed clsDrCONFIG, or Nothing when
    ''' the table is empty. Without ORDER BY the server decides which row comes first, so with
    ''' several rows the result is not tied to any particular key.
    ''' </summary>
    Friend Overloads Shared Function GetDataRow( _
        ByVal scConnection As SqlConnection _
    ) As clsDbCONFIG.clsDrCONFIG
        Using objPerfTrace As New TraceObject

            Dim drCONFIG As clsDbCONFIG.clsDrCONFIG = Nothing
            Try
                Dim strSQL As String = _
                "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
                "FROM [CONFIG]"

                ' The caller's connection is used as given, and this method neither opens nor
                ' closes it. SqlDataAdapter.Fill opens a closed connection for the fill and closes
                ' it again, and it leaves an already open one open, so either state works.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtCONFIG As New clsDbCONFIG.clsDtCONFIG
                            ' Fill into a DataTable needs no source table name; every returned row
                            ' lands in this typed table.
                            sdaAdapter.Fill(dtCONFIG)

                            If dtCONFIG.Rows.Count > 0 Then
                                ' DirectCast succeeds only if clsDtCONFIG creates clsDrCONFIG
                                ' rows; any other row type throws InvalidCastException, which is
                                ' wrapped like other failures. The row is handed out after the
                                ' table's Using block ends, so callers receive a row whose owning
                                ' table has already been disposed.
                                drCONFIG = DirectCast(dtCONFIG.Rows(0), clsDbCONFIG.clsDrCONFIG)
                            End If

                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                throw new ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try

            ' Nothing here means the query succeeded but returned no rows; failures never reach
            ' this line because each Catch rethrows.
            GetDataRow = drCONFIG

        End Using
        'End GetDataRow
    End Function


    ''' <summary>
    ''' Returns the first row matching all parameters by '=', or Nothing if none match. The WHERE
    ''' clause is built exactly as in GetDataSet with a parameter array, but it runs on the caller's
    ''' connection.
    ''' </summary>
    Friend overloads Shared Function GetDataRow( _
        ByVal scConnection As SqlConnection, _
        ByVal ParamArray aspParams() As SqlParameter _
    ) As clsDbCONFIG.clsDrCONFIG
        Using objPerfTrace As New TraceObject

            Dim drCONFIG As clsDbCONFIG.clsDrCONFIG = Nothing
            Try
                Dim strSQL As String = _
                "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
                "FROM [CONFIG]"

                Dim aryParamList As New System.Collections.Generic.List(Of String)
                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        throw new ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        aryParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aryParamList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryParamList.ToArray(), " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtCONFIG As New clsDbCONFIG.clsDtCONFIG
                            sdaAdapter.Fill(dtCONFIG)

                            ' Only the first row is kept; further matches are read into the table
                            ' and dropped with it, and with no ORDER BY the row kept is not
                            ' guaranteed to be any particular one.
                            If dtCONFIG.Rows.Count > 0 Then
                                drCONFIG = DirectCast(dtCONFIG.Rows(0), clsDbCONFIG.clsDrCONFIG)
                            End If

                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                throw new ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try

            GetDataRow = drCONFIG

        End Using
    End Function


    Friend overloads Shared Function GetDataRowLike( _
        ByVal scConnection As SqlConnection, _
        ByVal ParamArray aspParams() As SqlParameter _
    ) As clsDbCONFIG.clsDrCONFIG
        Using objPerfTrace As New TraceObject

            Dim drCONFIG As clsDbCONFIG.clsDrCONFIG = Nothing
            Try
                Dim strSQL As String = _
                "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
                "FROM [CONFIG]"

                Dim aryParamList As New System.Collections.Generic.List(Of String)
                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        throw new ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    If TypeOf spParam.Value Is String Then
                        aryParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aryParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aryParamList.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryParamList.ToArray(), " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtCONFIG As New clsDbCONFIG.clsDtCONFIG
                            sdaAdapter.Fill(dtCONFIG)

                            If dtCONFIG.Rows.Count > 0 Then
                                drCONFIG = DirectCast(dtCONFIG.Rows(0), clsDbCONFIG.clsDrCONFIG)
                            End If

                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                throw new ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try

            GetDataRowLike = drCONFIG

        End Using
    End Function


    ''' <summary>
    ''' Key lookup on the caller's connection: returns the row whose fldConfigKey equals
    ''' strfldConfigKey, or Nothing when no such row exists.
    ''' </summary>
    Friend overloads Shared Function GetDataRow( _
            ByVal scConnection As SqlConnection, _
            ByVal strfldConfigKey As String _
    ) As clsDbCONFIG.clsDrCONFIG
        Using objPerfTrace As New TraceObject

            Dim drCONFIG As clsDbCONFIG.clsDrCONFIG = Nothing
            Try
                Dim strSQL As String = _
                "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
                "FROM [CONFIG] " & _
                "WHERE [fldConfigKey] = @fldConfigKey"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' The key is bound as a parameter rather than concatenated, so any characters
                    ' in strfldConfigKey are compared as data, not read as SQL.
                    scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtCONFIG As New clsDbCONFIG.clsDtCONFIG
                            sdaAdapter.Fill(dtCONFIG)

                            If dtCONFIG.Rows.Count > 0 Then
                                drCONFIG = DirectCast(dtCONFIG.Rows(0), clsDbCONFIG.clsDrCONFIG)
                            End If

                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                throw new ApplicationException("clsDbCONFIG.GetDataRow: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try

            GetDataRow = drCONFIG

        End Using
        'End GetDataRow
    End Function


#End Region

#Region "DataTable"

    ''' <summary>
    ''' Loads the entire CONFIG table, unfiltered and unsorted, into a new clsDtCONFIG on the
    ''' caller's connection, which Fill opens and closes if it was closed. Unlike the DataRow
    ''' methods, this method does not dispose the table; the caller receives and owns it, with zero
    ''' rows when CONFIG is empty.
    ''' </summary>
    Friend Overloads Shared Function GetDataTable( _
            ByVal scConnection As SqlConnection _
    ) As clsDbCONFIG.clsDtCONFIG
        Using objPerfTrace As New TraceObject
            Dim dtCONFIG As clsDbCONFIG.clsDtCONFIG
            Try
                Dim strSQL As String = _
                "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] " & _
                "FROM [CONFIG]"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' The table is created inside the Try, so a failed Fill never reaches the
                        ' return; on success it holds every row the query returned.
                        dtCONFIG = New clsDbCONFIG.clsDtCONFIG
                        sdaAdapter.Fill(dtCONFIG)

                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                throw new ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " & ex.Message, ex)
            End Try

            GetDataTable = dtCONFIG

        End Using
    End Function


#End Region

#End Region

End Class
