' Reads rows of the Config table (its key, value and description columns) into DataSets through
' SqlDataAdapter, in several query shapes: all rows, rows matching caller-supplied SqlParameters
' by equality or LIKE, or rows for one key, each optionally sorted by a caller-supplied ORDER BY.
' The GetDataSet, GetDataSetLike and GetRecord methods run on a connection and transaction the
' caller passes in and return a new clsDsConfig. The Fill methods instead open their own
' connection from g_strConnectionString and load rows into a DataSet the caller owns. Every method
' starts from the same fixed column list, may add a WHERE clause for one key or one built from the
' names of the SqlParameters passed, may add ORDER BY, and runs the command with a 60-second
' timeout. Each wraps its work in a TraceObject, hands any exception to it, rethrows
' ThreadAbortException unchanged and wraps all other exceptions in an ApplicationException that
' keeps the original as InnerException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbConfig

#Region " Data retrieval "

    ''' <param name="strOrderBy">ORDER BY clause of SQL statement, e.g. "[OrderID] ASC, [Value] DESC"</param>
    Friend Shared Function GetDataSetSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction _
            ) As clsDsConfig
        ' The TraceObject spans the whole call and is disposed at End Using even when an exception
        ' propagates; both catch blocks pass the exception to it before rethrowing.
        Using toTimer = New TraceObject
            Try

                ' strOrderBy is appended verbatim, so it must be a complete sort list such as
                ' "[fldConfigKey] ASC".
                Dim strSQL As String = "SELECT " _
                        & "[fldConfigKey], " _
                        & "[fldConfigValue], " _
                        & "[ConfigDescription] " _
                        & "FROM [Config] " _
                        & "ORDER BY " _
                        & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' When strOrderBy is Nothing or empty, the statement ends in "ORDER BY (SELECT
                ' NULL)". SQL Server accepts that constant sort expression, so the SQL stays valid
                ' but the row order is unspecified. For example, "" yields "... FROM [Config]
                ' ORDER BY (SELECT NULL)".
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' CommandTimeout is measured in seconds; 60 is twice the SqlCommand default of
                    ' 30. A query running longer raises a SqlException, which the general catch
                    ' below wraps.
                    scCommand.CommandTimeout = 60
                    ' Fill opens scConnection itself if it is closed and closes it again
                    ' afterwards, but leaves an already open connection open. If scConnection has
                    ' a pending transaction, stTransaction must be that transaction, otherwise
                    ' executing the command fails.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' Assigning to the function name sets the return value, and a new
                        ' clsDsConfig is created on each call. If Fill throws, the exception
                        ' leaves the method, so no DataSet is returned.
                        GetDataSetSort = New clsDsConfig
                        ' Rows are loaded into the table named "Config"; if no row is read, that
                        ' table is simply empty rather than the result being Nothing.
                        sdaAdapter.Fill(GetDataSetSort, "Config")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' ThreadAbortException is caught before the general handler so that it is not
                ' wrapped; a bare Throw keeps the original stack trace.
                toTimer.Exception(ex)
                Throw
            Catch ex As Exception
                ' Any other failure, such as a SQL error, a timeout or a closed connection, goes
                ' to the tracer. It is then rethrown as an ApplicationException whose message
                ' names the table and whose InnerException holds the original.
                toTimer.Exception(ex)
                Throw New ApplicationException( _
                        "clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " _
                        & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <param name="aspParams">Array of SqlParameter to search on</param>
    ''' <remarks>Equality condition for search is a simple '=', so if you want greater-than, less-than, NOT EQUAL TO, etc., you will 
    ''' have to supply your own WHERE clause.</remarks>
    Friend Shared Function GetDataSet( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsConfig
        ' A call with only a connection and transaction binds to this overload with an empty
        ' array, so it returns every Config row.
        Using toTimer = New TraceObject
            Try

                ' Build query and create command
                Dim strSQL As String = "SELECT " _
                        & "[fldConfigKey], " _
                        & "[fldConfigValue], " _
                        & "[ConfigDescription] " _
                        & "FROM [Config]"

                ' Each parameter contributes one equality test, and its column name is its
                ' ParameterName with '@' trimmed, so a parameter must be named after the column it
                ' filters. For example, @fldConfigKey and @fldConfigValue give " WHERE
                ' [fldConfigKey] = @fldConfigKey AND [fldConfigValue] = @fldConfigValue".
                Dim aslWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    ' This check runs inside Try, so the ApplicationException it raises is caught
                    ' by the general handler. The caller receives it as the InnerException of the
                    ' outer ApplicationException.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The tests are joined only with AND, so each added parameter narrows the
                    ' result further.
                    aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters the list stays empty and no WHERE is appended, so every row
                ' of Config is read.
                If aslWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The placeholders in the WHERE text are exactly the ParameterName values, so
                    ' each added parameter has one matching placeholder. A SqlParameter can belong
                    ' to only one SqlParameterCollection at a time, so these same instances cannot
                    ' be added to another command while this one holds them.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataSet = New clsDsConfig
                        sdaAdapter.Fill(GetDataSet, "Config")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTimer.Exception(ex)
                Throw
            Catch ex As Exception
                toTimer.Exception(ex)
                Throw New ApplicationException( _
                        "clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " _
                        & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <param name="strOrderBy">ORDER BY clause of SQL statement, e.g. "[OrderID] ASC, [Value] DESC"</param>
    ''' <param name="aspParams">Array of SqlParameter to search on</param>
    ''' <remarks>Equality condition for search is a simple '=', so if you want greater-than, less-than, NOT EQUAL TO, etc., you will 
    ''' have to supply your own WHERE clause.</remarks>
    Friend Shared Function GetDataSetSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsConfig
        ' With no SqlParameter arguments this produces the same SQL as the three-argument
        ' GetDataSetSort. Visual Basic overload resolution prefers that overload for such calls
        ' because it needs no ParamArray expansion.
        Using toTimer = New TraceObject
            Try

                ' Build query and create command
                Dim strSQL As String = "SELECT " _
                        & "[fldConfigKey], " _
                        & "[fldConfigValue], " _
                        & "[ConfigDescription] " _
                        & "FROM [Config]"

                ' Same name-to-column mapping as the ParamArray GetDataSet: one "[column] =
                ' @column" term per parameter, joined with AND.
                Dim aslWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next
                If aslWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If

                ' ORDER BY is appended after WHERE, as SQL requires. For example, strOrderBy
                ' "[fldConfigKey] DESC" with the one parameter @fldConfigKey gives "... WHERE
                ' [fldConfigKey] = @fldConfigKey ORDER BY [fldConfigKey] DESC".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The parameters are attached only after the SQL text is final; the WHERE text
                    ' alone decides which of them the statement uses.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataSetSort = New clsDsConfig
                        sdaAdapter.Fill(GetDataSetSort, "Config")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTimer.Exception(ex)
                Throw
            Catch ex As Exception
                toTimer.Exception(ex)
                Throw New ApplicationException( _
                        "clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " _
                        & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <param name="aspParams">Array of SqlParameter to search on</param>
    ''' <remarks>Equality condition for search is a 'LIKE', which may be slow on large tables. (For Strings at least, all other date 
    ''' types are still strict equality.)</remarks>
    Friend Shared Function GetDataSetLike( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsConfig
        Using toTimer = New TraceObject
            Try

                ' Build query and create command
                Dim strSQL As String = "SELECT " _
                        & "[fldConfigKey], " _
                        & "[fldConfigValue], " _
                        & "[ConfigDescription] " _
                        & "FROM [Config]"

                Dim aslWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The operator is chosen per parameter from the runtime type of Value, and a
                    ' String value gets LIKE, so the caller puts any wildcards in the value
                    ' itself. For example, "Mail%" matches keys starting with Mail, while "Mail"
                    ' alone behaves as an exact match. The characters '_' and '[' in a string
                    ' value also act as LIKE pattern syntax.
                    If TypeOf (spParam.Value) Is String Then
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Any other value, including DBNull.Value, falls back to '='. Under SQL
                        ' Server's default ANSI_NULLS setting, an '=' test against DBNull.Value
                        ' never matches a NULL column.
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' With no parameters there is no WHERE clause, and all rows are read, as in
                ' GetDataSet.
                If aslWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataSetLike = New clsDsConfig
                        sdaAdapter.Fill(GetDataSetLike, "Config")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTimer.Exception(ex)
                Throw
            Catch ex As Exception
                toTimer.Exception(ex)
                Throw New ApplicationException( _
                        "clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " _
                        & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <param name="strOrderBy">ORDER BY clause of SQL statement, e.g. "[OrderID] ASC, [Value] DESC"</param>
    ''' <param name="aspParams">Array of SqlParameter to search on</param>
    ''' <remarks>Equality condition for search is a 'LIKE', which may be slow on large tables. (For Strings at least, all other date 
    ''' types are still strict equality.)</remarks>
    Friend Shared Function GetDataSetLikeSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsConfig
        Using toTimer = New TraceObject
            Try

                ' Build query and create command
                Dim strSQL As String = "SELECT " _
                        & "[fldConfigKey], " _
                        & "[fldConfigValue], " _
                        & "[ConfigDescription] " _
                        & "FROM [Config]"

                Dim aslWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Same per-parameter choice as GetDataSetLike: only String values get LIKE, so
                    ' a numeric parameter still needs an exact match.
                    If TypeOf (spParam.Value) Is String Then
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aslWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If

                ' For example, @fldConfigKey = "A%" with strOrderBy "[fldConfigKey] ASC" yields
                ' "... WHERE [fldConfigKey] LIKE @fldConfigKey ORDER BY [fldConfigKey] ASC". An
                ' empty strOrderBy gives "ORDER BY (SELECT NULL)".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataSetLikeSort = New clsDsConfig
                        sdaAdapter.Fill(GetDataSetLikeSort, "Config")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTimer.Exception(ex)
                Throw
            Catch ex As Exception
                toTimer.Exception(ex)
                Throw New ApplicationException( _
                        "clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " _
                        & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Load a specific record based on primary key.
    ' NOTE: This is NOT the way to do a standard row getter - in some cases it 
    ' will work, but if the table contains multiple keys, it WON'T work.
    Friend Shared Function GetDataSet( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal strfldConfigKey As String _
            ) As clsDsConfig
        ' A call passing one String after the transaction binds here rather than to the ParamArray
        ' overload, because a String does not convert to SqlParameter.
        Using toTimer = New TraceObject
            Try
                ' The key is sent as a parameter rather than concatenated into the text, so quotes
                ' or brackets inside it are only compared as data. Every row whose fldConfigKey
                ' equals it is returned, and if none match the table is empty.
                Dim strSQL As String = "SELECT " _
                        & "[fldConfigKey], " _
                        & "[fldConfigValue], " _
                        & "[ConfigDescription] " _
                        & "FROM [Config] " _
                        & "WHERE [fldConfigKey] = @fldConfigKey"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' AddWithValue infers the SQL type from the .NET String, so the value goes out
                    ' as NVarChar. Passing Nothing leaves the parameter with no value, which SQL
                    ' Server reports as not supplied; that error surfaces wrapped in the
                    ' ApplicationException below.
                    scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataSet = New clsDsConfig
                        sdaAdapter.Fill(GetDataSet, "Config")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTimer.Exception(ex)
                Throw
            Catch ex As Exception
                toTimer.Exception(ex)
                Throw New ApplicationException( _
                        "clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " _
                        & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <returns>A filled typed DataSet containing the specific record for the primary key given.</returns>
    Friend Shared Function GetRecord( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal strfldConfigKey As String _
            ) As clsDsConfig
        Using toTimer = New TraceObject
            Try
                ' Same statement and key parameter as the String overload of GetDataSet; the two
                ' differ only in the method name carried in the wrapped error message.
                Dim strSQL As String = "SELECT " _
                        & "[fldConfigKey], " _
                        & "[fldConfigValue], " _
                        & "[ConfigDescription] " _
                        & "FROM [Config] " _
                        & "WHERE [fldConfigKey] = @fldConfigKey"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetRecord = New clsDsConfig
                        sdaAdapter.Fill(GetRecord, "Config")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTimer.Exception(ex)
                Throw
            Catch ex As Exception
                toTimer.Exception(ex)
                ' The message names GetRecord, so a logged error from this path can be told apart
                ' from one raised by the GetDataSet overloads.
                Throw New ApplicationException( _
                        "clsDbConfig.GetRecord: Error retrieving data from table ""Config"": " _
                        & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <param name="aspParams">Array of SqlParameter to search on</param>
    ''' <remarks>Equality condition for search is a simple '=', so if you want greater-than, less-than, NOT EQUAL TO, etc., you will 
    ''' have to supply your own WHERE clause.</remarks>
    ''' <returns>A filled typed DataSet containing the specific record(s) for the search parameter(s) given.</returns>
    Friend Shared Function GetRecord( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsConfig
        Using toTimer = New TraceObject
            Try

                ' Build query and create command
                Dim strSQL As String = "SELECT " _
                        & "[fldConfigKey], " _
                        & "[fldConfigValue], " _
                        & "[ConfigDescription] " _
                        & "FROM [Config]"

                ' Builds the same AND-joined equality filter as the ParamArray GetDataSet. Every
                ' matching row is returned, so the result may hold more than one row.
                Dim aslWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next
                If aslWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' Passing no parameters here reads the whole table, as the empty-WHERE case
                    ' above shows.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetRecord = New clsDsConfig
                        sdaAdapter.Fill(GetRecord, "Config")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTimer.Exception(ex)
                Throw
            Catch ex As Exception
                toTimer.Exception(ex)
                Throw New ApplicationException( _
                        "clsDbConfig.GetRecord: Error retrieving data from table ""Config"": " _
                        & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <param name="aspParams">Array of SqlParameter to search on</param>
    ''' <remarks>Equality condition for search is a 'LIKE', which may be slow on large tables. (For Strings at least, all other date 
    ''' types are still strict equality.)</remarks>
    ''' <returns>A filled typed DataSet containing the specific record(s) for the search parameter(s) given.</returns>
    Friend Shared Function GetRecordLike( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter _
            ) As clsDsConfig
        Using toTimer = New TraceObject
            Try

                ' Build query and create command
                Dim strSQL As String = "SELECT " _
                        & "[fldConfigKey], " _
                        & "[fldConfigValue], " _
                        & "[ConfigDescription] " _
                        & "FROM [Config]"

                Dim aslWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values get LIKE with wildcards the caller supplies; every other value
                    ' type gets '=', exactly as in GetDataSetLike.
                    If TypeOf (spParam.Value) Is String Then
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' With an empty parameter list there is no filter, and the whole table is
                ' returned.
                If aslWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetRecordLike = New clsDsConfig
                        sdaAdapter.Fill(GetRecordLike, "Config")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTimer.Exception(ex)
                Throw
            Catch ex As Exception
                toTimer.Exception(ex)
                Throw New ApplicationException( _
                        "clsDbConfig.GetRecord: Error retrieving data from table ""Config"": " _
                        & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads every Config row into a DataSet the caller owns, on a connection this method opens and
    ''' closes itself. The rows are added to the "Config" table already in dsDataSet; if that table
    ''' has a primary key, they are merged with the rows it already holds.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        Using toTimer = New TraceObject
            Try

                Dim strSQL As String = "SELECT " _
                        & "[fldConfigKey], " _
                        & "[fldConfigValue], " _
                        & "[ConfigDescription] " _
                        & "FROM [Config]"

                ' A fresh connection from g_strConnectionString is used with no transaction, so
                ' this read does not take part in any connection or transaction the caller holds.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection is opened explicitly here; the adapter therefore leaves it
                    ' open, and the Using block is what releases it.
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' dsDataSet is filled in place. A Nothing DataSet makes Fill throw,
                            ' and that exception reaches the caller wrapped in the
                            ' ApplicationException below.
                            sdaAdapter.Fill(dsDataSet, "Config")
                        End Using
                    End Using
                    ' Close runs only on success; if anything above throws, End Using still
                    ' disposes the connection, which closes it.
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTimer.Exception(ex)
                Throw
            Catch ex As Exception
                toTimer.Exception(ex)
                Throw New ApplicationException( _
                        "clsDbConfig.Fill: Error retrieving data from table ""Config"": " _
                        & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same as the one-argument Fill, plus an ORDER BY clause. Because rows are added to an
    ''' existing table, the sort governs only the order in which this call's rows arrive.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        Using toTimer = New TraceObject
            Try

                ' A Nothing or empty strOrderBy falls back to "(SELECT NULL)", which keeps the
                ' statement valid but gives no defined row order.
                Dim strSQL As String = "SELECT " _
                        & "[fldConfigKey], " _
                        & "[fldConfigValue], " _
                        & "[ConfigDescription] " _
                        & "FROM [Config] " _
                        & "ORDER BY " _
                        & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' No transaction is attached, so the sorted read runs on its own connection,
                ' separate from any work the caller has in progress.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "Config")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTimer.Exception(ex)
                Throw
            Catch ex As Exception
                toTimer.Exception(ex)
                Throw New ApplicationException( _
                        "clsDbConfig.Fill: Error retrieving data from table ""Config"": " _
                        & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <param name="aspParams">Array of SqlParameter to search on</param>
    ''' <remarks>Equality condition for search is a simple '=', so if you want greater-than, less-than, NOT EQUAL TO, etc., you will 
    ''' have to supply your own WHERE clause.</remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using toTimer = New TraceObject
            Try

                ' Build query and create command
                Dim strSQL As String = "SELECT " _
                        & "[fldConfigKey], " _
                        & "[fldConfigValue], " _
                        & "[ConfigDescription] " _
                        & "FROM [Config]"

                ' Same WHERE construction as the ParamArray GetDataSet: each '@column' parameter
                ' becomes "[column] = @column", joined with AND. A call such as Fill(ds) with no
                ' further arguments binds to the one-argument overload instead of this one.
                Dim aslWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next
                If aslWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The caller's parameters go onto a command bound to this method's own
                        ' connection, so the values are read outside any caller transaction.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "Config")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTimer.Exception(ex)
                Throw
            Catch ex As Exception
                toTimer.Exception(ex)
                ' A missing '@' in a parameter name, a failure to connect and a failed query all
                ' leave through this wrapper with the Fill name in the message.
                Throw New ApplicationException( _
                        "clsDbConfig.Fill: Error retrieving data from table ""Config"": " _
                        & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <param name="strOrderBy">ORDER BY clause of SQL statement, e.g. "[OrderID] ASC, [Value] DESC"</param>
    ''' <param name="aspParams">Array of SqlParameter to search on</param>
    ''' <remarks>Equality condition for search is a simple '=', so if you want greater-than, less-than, NOT EQUAL TO, etc., you will 
    ''' have to supply your own WHERE clause.</remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using toTimer = New TraceObject
            Try

                ' Build query and create command
                Dim strSQL As String = "SELECT " _
                        & "[fldConfigKey], " _
                        & "[fldConfigValue], " _
                        & "[ConfigDescription] " _
                        & "FROM [Config]"

                ' For example, strOrderBy "[fldConfigValue] DESC" with @fldConfigKey = "X" gives
                ' "... WHERE [fldConfigKey] = @fldConfigKey ORDER BY [fldConfigValue] DESC".
                Dim aslWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                Next
                If aslWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If

                ' This must stay after the WHERE clause.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    ' Unlike the GetDataSetSort overloads, no transaction is attached, so this
                    ' command runs on the fresh connection alone.
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "Config")
                        End Using
                    End Using
                    ' On failure this line is skipped, but End Using still closes the connection.
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTimer.Exception(ex)
                Throw
            Catch ex As Exception
                toTimer.Exception(ex)
                Throw New ApplicationException( _
                        "clsDbConfig.Fill: Error retrieving data from table ""Config"": " _
                        & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <param name="aspParams">Array of SqlParameter to search on</param>
    ''' <remarks>Equality condition for search is a 'LIKE', which may be slow on large tables. (For Strings at least, all other date 
    ''' types are still strict equality.)</remarks>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using toTimer = New TraceObject
            Try

                ' Build query and create command
                Dim strSQL As String = "SELECT " _
                        & "[fldConfigKey], " _
                        & "[fldConfigValue], " _
                        & "[ConfigDescription] " _
                        & "FROM [Config]"

                Dim aslWhere As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' For example, the String value "%Timeout%" produces "[name] LIKE @name" and
                    ' matches values containing Timeout, while an Integer value of 5 produces
                    ' "[name] = @name".
                    If TypeOf (spParam.Value) Is String Then
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {CChar("@")}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aslWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If

                ' The filtered read uses its own connection, as the other Fill overloads do, and
                ' the rows are loaded into the caller's dsDataSet.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "Config")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                toTimer.Exception(ex)
                Throw
            Catch ex As Exception
                ' The wrapped message names Fill for the LIKE variant too, so the inner exception
                ' is what distinguishes the cause.
                toTimer.Exception(ex)
                Throw New ApplicationException( _
                        "clsDbConfig.Fill: Error retrieving data from table ""Config"": " _
                        & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

End Class
