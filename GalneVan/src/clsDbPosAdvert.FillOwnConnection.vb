Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosAdvert
    ''' <summary>This function populates a data set with records from the PosAdvert table.</summary>
    ''' <param name="scConnection">The SqlClient connection to use to connect to the database.</param>
    ''' <param name="stTransaction">The SqlClient transaction context's active transaction. If 
    ''' supplied it overrides the connection variable.</param>
    ''' <param name="guidAdvertGuid">AdvertGuid matches [AdvertGuid] field in table.</param>
    ''' <returns>A clsDsPosAdvert containing the requested data.</returns>
    ''' <remarks>This function retrieves data from the PosAdvert table. It 
    ''' will return a clsDsPosAdvert containing all of the table's records that match 
    ''' the requested values.</remarks>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidAdvertGuid As Guid) As clsDsPosAdvert
        Using tTrace As New TraceObject()
            Try
                ' The key is sent as a parameter rather than spliced into the text. The filter is
                ' on [AdvertGuid], but the code does not assume only one row comes back.
                Dim strSQLCmd As String = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] WHERE [AdvertGuid] = @AdvertGuid" 
                Using sqlCmd As New SqlCommand(strSQLCmd, scConnection, stTransaction)
                    ' Sixty seconds, twice the SqlCommand default of thirty, before the query is
                    ' abandoned and a timeout exception reaches the handler below.
                    sqlCmd.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Guid value, so the parameter is
                    ' sent as uniqueidentifier.
                    sqlCmd.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)
                    Using daSQLAdapter As New SqlDataAdapter(sqlCmd)
                        ' A new data set is made on every call, so the result never carries rows
                        ' from an earlier call.
                        GetRecord = New clsDsPosAdvert()
                        ' Rows land in the table named "PosAdvert". If the data set has no such
                        ' table, the adapter creates one from the result columns.
                        daSQLAdapter.Fill(GetRecord, "PosAdvert")
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown unchanged with a bare Throw. This keeps
                ' its type and stack trace; the general handler below would otherwise wrap it in
                ' an ApplicationException.
                tTrace.Exception(thrEx)
                Throw
            Catch objException As Exception
                tTrace.Exception(objException)
                ' Callers see every other failure as an ApplicationException. The original
                ' exception, for example a SqlException, stays available as InnerException.
                Throw New ApplicationException("clsDbPosAdvert.GetRecord: Error retrieving data from table ""PosAdvert"": " & objException.Message, objException) 
            End Try
        End Using
    End Function

    ''' <summary>This function populates a data set with records from the PosAdvert table.</summary>
    ''' <param name="scConnection">The SqlClient connection to use to connect to the database.</param>
    ''' <param name="stTransaction">The SqlClient transaction context's active transaction. If 
    ''' supplied it overrides the connection variable.</param>
    ''' <param name="aspParams()">The SqlClient parameters that define what values to search for.</param>
    ''' <returns>A clsDsPosAdvert containing the requested data.</returns>
    ''' <remarks>This function retrieves data from the PosAdvert table. It will return a clsDsPosAdvert
    ''' containing all of the table's records that match the requested values.</remarks>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosAdvert
        Using tTrace As New TraceObject()
            Try
                Dim strSQLCmd As String
                Dim objParam As SqlParameter
                Dim lstrWhere As New List(Of String)   'Where condition list put together
                ' The column list is the same in every method of this class. Typed data sets
                ' filled from here depend on these six column names.
                strSQLCmd = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]" 
                For Each objParam In aspParams
                    ' Each parameter name doubles as the column name, so it must be a PosAdvert
                    ' column prefixed with "@". The exception thrown here is caught by the general
                    ' handler below. It reaches the caller wrapped in a second
                    ' ApplicationException.
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    Else
                        ' Trim strips "@" from both ends, so "@AdvertEnabled" becomes the
                        ' condition "[AdvertEnabled] = @AdvertEnabled". A DBNull value compared
                        ' with "=" matches no rows.
                        lstrWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
                    End If
                Next
                ' Conditions are joined with AND, so a row must satisfy all of them. With an empty
                ' parameter array no WHERE clause is added and every row is returned.
                If lstrWhere.Count > 0 Then strSQLCmd = strSQLCmd & " WHERE " & Join(lstrWhere.ToArray(), " AND ")
                Using sqlCmd As New SqlCommand(strSQLCmd, scConnection, stTransaction)
                    sqlCmd.CommandTimeout = 60
                    ' The same parameter objects that named the columns also carry the values, so
                    ' names in the text and the collection always agree.
                    sqlCmd.Parameters.AddRange(aspParams) 
                    Using daSQLAdapter As New SqlDataAdapter(sqlCmd)
                        GetRecord = New clsDsPosAdvert()
                        daSQLAdapter.Fill(GetRecord, "PosAdvert")
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch objException As Exception
                tTrace.Exception(objException)
                Throw New ApplicationException("clsDbPosAdvert.GetRecord: Error retrieving data from table ""PosAdvert"": " & objException.Message, objException)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a new clsDsPosAdvert holding the PosAdvert rows that match every supplied parameter.
    ''' String values are compared with LIKE, so the caller puts any % or _ wildcards in the value
    ''' itself. A string without wildcards matches like an exact comparison. Passing no parameters
    ''' returns the whole table.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosAdvert
        Using tTrace As New TraceObject()
            Try
                Dim strSQLCmd As String
                Dim objParam As SqlParameter
                Dim lstrWhere As New List(Of String)   'Where condition list put together
                strSQLCmd = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]" 
                For Each objParam In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    Else
                        ' The choice rests on the runtime type of Value, not on SqlDbType. A
                        ' parameter whose Value is Nothing or DBNull is not a String, so it gets
                        ' "=".
                        If TypeOf objParam.Value Is String Then
                            lstrWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & objParam.ParameterName)
                        Else
                            lstrWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
                        End If
                    End If
                Next
                If lstrWhere.Count > 0 Then strSQLCmd = strSQLCmd & " WHERE " & Join(lstrWhere.ToArray(), " AND ")
                Using sqlCmd As New SqlCommand(strSQLCmd, scConnection, stTransaction)
                    sqlCmd.CommandTimeout = 60 
                    sqlCmd.Parameters.AddRange(aspParams)
                    Using daSQLAdapter As New SqlDataAdapter(sqlCmd)
                        GetRecordLike = New clsDsPosAdvert()
                        daSQLAdapter.Fill(GetRecordLike, "PosAdvert")
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch objException As Exception
                tTrace.Exception(objException)
                Throw New ApplicationException("clsDbPosAdvert.GetRecord: Error retrieving data from table ""PosAdvert"": " & objException.Message, objException)
            End Try
        End Using
    End Function

    ''' <summary>This function populates a data set with records from the PosAdvert table.</summary>
    ''' <param name="dsDataSet">The dataset to be filled with the data fetched from the database (so it needs to be a valid dataset with a table prepared to conveive the fetched table.</param>
    ''' <remarks>This function retrieves data from the PosAdvert table.</remarks>     
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        ' Opens and closes its own connection from g_strConnectionString. It therefore never takes
        ' part in a caller's transaction and cannot see that transaction's uncommitted rows.
        Using tTrace As New TraceObject()
            Try
                Dim strSQLCmd As String = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"                
                ' The Using block disposes the connection even when an exception skips the Close
                ' call below.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open() 
                    Using sqlCmd As New SqlCommand(strSQLCmd, scConnection)
                        sqlCmd.CommandTimeout = 60
                        Using daSQLAdapter As New SqlDataAdapter(sqlCmd)
                            ' Fetched rows are added to whatever the "PosAdvert" table already
                            ' holds. If that table has a primary key, rows with a matching key are
                            ' refreshed instead of duplicated.
                            daSQLAdapter.Fill(dsDataSet, "PosAdvert")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch objException As Exception
                tTrace.Exception(objException)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & objException.Message, objException) 
            End Try
        End Using
    End Sub

    ''' <summary>This function populates a data set with records from the PosAdvert table.</summary>
    ''' <param name="dsDataSet">The dataset to be filled with the data fetched from the database (so it needs to be a valid dataset with a table prepared to conveive the fetched table.</param>
    ''' <remarks>This function retrieves data from the PosAdvert table.</remarks>     
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        Using tTrace As New TraceObject()
            Try
                ' strOrderBy is inserted verbatim after ORDER BY and must be a valid column list
                ' with optional directions, such as "[AdvertFileName] ASC".
                Dim strSQLCmd As String = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy) 
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open() 
                    Using sqlCmd As New SqlCommand(strSQLCmd, scConnection)
                        sqlCmd.CommandTimeout = 60
                        Using daSQLAdapter As New SqlDataAdapter(sqlCmd)
                            daSQLAdapter.Fill(dsDataSet, "PosAdvert")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch objException As Exception
                tTrace.Exception(objException)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & objException.Message, objException) 
            End Try
        End Using
    End Sub

    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using tTrace As New TraceObject()
            Try
                Dim strSQLCmd As String
                Dim objParam As SqlParameter
                Dim lstrWhere As New List(Of String)   'Where condition list put together
                strSQLCmd = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]" 
                For Each objParam In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    Else
                        lstrWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
                    End If
                Next
                If lstrWhere.Count > 0 Then strSQLCmd = strSQLCmd & " WHERE " & Join(lstrWhere.ToArray(), " AND ")
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using sqlCmd As New SqlCommand(strSQLCmd, scConnection)
                        sqlCmd.CommandTimeout = 60
                        sqlCmd.Parameters.AddRange(aspParams) 
                        Using daSQLAdapter As New SqlDataAdapter(sqlCmd)
                            daSQLAdapter.Fill(dsDataSet, "PosAdvert")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch objException As Exception
                tTrace.Exception(objException)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & objException.Message, objException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same filtering as the Fill overload with parameters, with the rows sorted by strOrderBy.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using tTrace As New TraceObject()
            Try
                Dim strSQLCmd As String
                Dim objParam As SqlParameter
                Dim lstrWhere As New List(Of String)   'Where condition list put together
                strSQLCmd = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]" 
                For Each objParam In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    Else
                        lstrWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
                    End If
                Next
                If lstrWhere.Count > 0 Then strSQLCmd = strSQLCmd & " WHERE " & Join(lstrWhere.ToArray(), " AND ")
                ' ORDER BY must follow the WHERE clause, so it is appended only after the
                ' conditions are in place.
                strSQLCmd = strSQLCmd & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy) 
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using sqlCmd As New SqlCommand(strSQLCmd, scConnection)
                        sqlCmd.CommandTimeout = 60
                        sqlCmd.Parameters.AddRange(aspParams) 
                        Using daSQLAdapter As New SqlDataAdapter(sqlCmd)
                            daSQLAdapter.Fill(dsDataSet, "PosAdvert")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch objException As Exception
                tTrace.Exception(objException)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & objException.Message, objException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Like GetRecordLike, but the rows go into the caller's data set over a connection opened
    ''' here. Strings are compared with LIKE and all other values with "=".
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using tTrace As New TraceObject()
            Try
                Dim strSQLCmd As String
                Dim objParam As SqlParameter
                Dim lstrWhere As New List(Of String)   'Where condition list put together
                strSQLCmd = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"
                For Each objParam In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    Else
                        If TypeOf objParam.Value Is String Then
                            lstrWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & objParam.ParameterName)
                        Else
                            lstrWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
                        End If
                    End If
                Next
                If lstrWhere.Count > 0 Then strSQLCmd = strSQLCmd & " WHERE " & Join(lstrWhere.ToArray(), " AND ")
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using sqlCmd As New SqlCommand(strSQLCmd, scConnection)
                        sqlCmd.CommandTimeout = 60 
                        sqlCmd.Parameters.AddRange(aspParams) 
                        Using daSQLAdapter As New SqlDataAdapter(sqlCmd)
                            daSQLAdapter.Fill(dsDataSet, "PosAdvert")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch objException As Exception
                tTrace.Exception(objException)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & objException.Message, objException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines FillLike's mixed LIKE and "=" filtering with a caller-supplied ORDER BY.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using tTrace As New TraceObject()
            Try
                Dim strSQLCmd As String
                Dim objParam As SqlParameter
                Dim lstrWhere As New List(Of String)   'Where condition list put together
                strSQLCmd = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"
                For Each objParam In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    Else
                        ' A string-typed value selects LIKE even when it holds no wildcard, so
                        ' "Promo.mp4" still matches only that exact file name.
                        If TypeOf objParam.Value Is String Then
                            lstrWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & objParam.ParameterName)
                        Else
                            lstrWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
                        End If
                    End If
                Next
                If lstrWhere.Count > 0 Then strSQLCmd = strSQLCmd & " WHERE " & Join(lstrWhere.ToArray(), " AND ")
                strSQLCmd = strSQLCmd & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy) 
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using sqlCmd As New SqlCommand(strSQLCmd, scConnection)
                        sqlCmd.CommandTimeout = 60
                        sqlCmd.Parameters.AddRange(aspParams) 
                        Using daSQLAdapter As New SqlDataAdapter(sqlCmd)
                            daSQLAdapter.Fill(dsDataSet, "PosAdvert")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch objException As Exception
                tTrace.Exception(objException)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & objException.Message, objException)
            End Try
        End Using
    End Sub

    ''' <summary>This function populates a data set with records from the PosAdvert table.</summary>
    ''' <param name="dsDataSet">The dataset to be filled with the data fetched from the database (so it needs to be a valid dataset with a table prepared to conveive the fetched table.</param> 
    ''' <param name="guidAdvertGuid">AdvertGuid matches [AdvertGuid] field in table.</param>
    ''' <remarks>This function retrieves data from the PosAdvert table.</remarks>     
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidAdvertGuid As Guid)
        Using tTrace As New TraceObject()
            Try
                ' Same key lookup as GetRecord, but over a connection of its own and into the
                ' caller's data set.
                Dim strSQLCmd As String = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] WHERE [AdvertGuid] = @AdvertGuid" 
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open() 
                    Using sqlCmd As New SqlCommand(strSQLCmd, scConnection)
                        sqlCmd.CommandTimeout = 60
                        sqlCmd.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)
                        Using daSQLAdapter As New SqlDataAdapter(sqlCmd)
                            daSQLAdapter.Fill(dsDataSet, "PosAdvert")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch objException As Exception
                tTrace.Exception(objException)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & objException.Message, objException) 
            End Try
        End Using
    End Sub

    ''' <summary>This function populates a data set with records from the PosAdvert table.</summary> 
    ''' <param name="dsDataSet">The dataset to be filled with the data fetched from the database (so it needs to be a valid dataset with a table prepared to conveive the fetched table.</param> 
    ''' <remarks>This function retrieves data from the PosAdvert table.</remarks>     
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal guidAdvertGuid As Guid)
        Using tTrace As New TraceObject()
            Try
                ' Sorting applies only among the rows that share this key.
                Dim strSQLCmd As String = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] WHERE [AdvertGuid] = @AdvertGuid ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy) 
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open() 
                    Using sqlCmd As New SqlCommand(strSQLCmd, scConnection)
                        sqlCmd.CommandTimeout = 60
                        sqlCmd.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid) 
                        Using daSQLAdapter As New SqlDataAdapter(sqlCmd)
                            daSQLAdapter.Fill(dsDataSet, "PosAdvert")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch objException As Exception
                tTrace.Exception(objException)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & objException.Message, objException) 
            End Try
        End Using
    End Sub

    ''' <summary>This function populates a data set with records from the PosAdvert 
    ''' table.</summary>
    ''' <param name="dsDataSet">The dataset to be filled with the data fetched 
    ''' from the database (so it needs to be a valid dataset with a table prepared 
    ''' to conveive the fetched table.</param> 
    ''' <param name="scConnection">The SqlClient connection to use to connect 
    ''' to the database.</param>
    ''' <remarks>This function retrieves data from the PosAdvert table.</remarks>     
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        Using tTrace As New TraceObject()
            Try
                ' Uses the caller's connection, which is neither opened nor closed here.
                ' SqlDataAdapter.Fill opens a closed connection for the query and closes it again
                ' afterwards. An open connection is left open.
                Dim strSQLCmd As String = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]" 
                ' No transaction is passed to this command. On a connection with a pending local
                ' transaction, SqlCommand refuses to run it.
                Using sqlCmd As New SqlCommand(strSQLCmd, scConnection)
                    sqlCmd.CommandTimeout = 60
                    Using daSQLAdapter As New SqlDataAdapter(sqlCmd)
                        daSQLAdapter.Fill(dsDataSet, "PosAdvert")
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch objException As Exception
                tTrace.Exception(objException)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & objException.Message, objException)
            End Try
        End Using
    End Sub

    ''' <summary>This function populates a data set with records from the PosAdvert table.</summary>
    ''' <param name="dsDataSet">The dataset to be filled with the data fetched from the database (so it needs to be a valid dataset with a table prepared to conveive the fetched table.</param>
    ''' <param name="strOrderBy">Contains the Order By columns and direction.</param> 
    ''' <param name="scConnection">The SqlClient connection to use to connect to the database.</param>
    ''' <remarks>This function retrieves data from the PosAdvert table.</remarks>     
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
        Using tTrace As New TraceObject()
            Try
                ' strOrderBy goes in verbatim, as in the other sorting overloads, over the
                ' caller's connection.
                Dim strSQLCmd As String = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy) 
                Using sqlCmd As New SqlCommand(strSQLCmd, scConnection)
                    sqlCmd.CommandTimeout = 60
                    Using daSQLAdapter As New SqlDataAdapter(sqlCmd)
                        daSQLAdapter.Fill(dsDataSet, "PosAdvert")
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch objException As Exception
                tTrace.Exception(objException)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & objException.Message, objException)
            End Try
        End Using
    End Sub

    ''' <summary>This function populates a data set with records from the PosAdvert table.</summary>
    ''' <param name="dsDataSet">The dataset to be filled with the data fetched from the database (so it needs to be a valid dataset with a table prepared to conveive the fetched table.</param>
    ''' <param name="scConnection">The SqlClient connection to use to connect to the database.</param>
    ''' <param name="aspParams()">The SqlClient parameters that define what values to search for.</param>
    ''' <remarks>This function retrieves data from the PosAdvert table.</remarks>     
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using tTrace As New TraceObject()
            Try
                Dim strSQLCmd As String
                Dim objParam As SqlParameter
                Dim lstrWhere As New List(Of String)   'Where condition list put together
                strSQLCmd = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]" 
                For Each objParam In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    Else
                        lstrWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
                    End If
                Next
                If lstrWhere.Count > 0 Then strSQLCmd = strSQLCmd & " WHERE " & Join(lstrWhere.ToArray(), " AND ")
                ' The caller's connection is used without a transaction, so the same restriction
                ' applies as in the Fill overload above.
                Using sqlCmd As New SqlCommand(strSQLCmd, scConnection)
                    sqlCmd.CommandTimeout = 60
                    sqlCmd.Parameters.AddRange(aspParams) 
                    Using daSQLAdapter As New SqlDataAdapter(sqlCmd)
                        daSQLAdapter.Fill(dsDataSet, "PosAdvert")
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch objException As Exception
                tTrace.Exception(objException)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & objException.Message, objException)
            End Try
        End Using
    End Sub

    ''' <summary>This function populates a data set with records from the PosAdvert table.</summary>
    ''' <param name="dsDataSet">The dataset to be filled with the data fetched from the database (so it needs to be a valid dataset with a table prepared to conveive the fetched table.</param>
    ''' <param name="strOrderBy">Contains the Order By columns and direction.</param>
    ''' <param name="scConnection">The SqlClient connection to use to connect to the database.</param>
    ''' <param name="aspParams()">The SqlClient parameters that define what values to search for.</param>
    ''' <remarks>This function retrieves data from the PosAdvert table.</remarks> 
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using tTrace As New TraceObject()
            Try
                Dim strSQLCmd As String
                Dim objParam As SqlParameter
                Dim lstrWhere As New List(Of String)   'Where condition list put together
                strSQLCmd = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]" 
                For Each objParam In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    Else
                        lstrWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
                    End If
                Next
                If lstrWhere.Count > 0 Then strSQLCmd = strSQLCmd & " WHERE " & Join(lstrWhere.ToArray(), " AND ")
                strSQLCmd = strSQLCmd & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy) 
                Using sqlCmd As New SqlCommand(strSQLCmd, scConnection)
                    sqlCmd.CommandTimeout = 60
                    sqlCmd.Parameters.AddRange(aspParams) 
                    Using daSQLAdapter As New SqlDataAdapter(sqlCmd)
                        daSQLAdapter.Fill(dsDataSet, "PosAdvert")
                    End Using
                End Using
            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch objException As Exception
                tTrace.Exception(objException)
                Throw New ApplicationException("clsDbPosAdvert.Fill: Error retrieving data from table ""PosAdvert"": " & objException.Message, objException)
            End Try
        End Using
    End Sub

End Class
