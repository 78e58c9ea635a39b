' Loads rows from the PosPermissions table into a DataSet table named "PosPermissions" through a
' SqlDataAdapter. All sixteen overloads share one pattern: select the same four columns, give the
' command a 60-second timeout, and fill. They differ in three ways: how rows are filtered (caller
' SqlParameters whose names double as column names, one PosPermissionID, or no filter), whether an
' ORDER BY is added, and which connection runs the query (a new one from g_strConnectionString,
' the caller's, or the caller's within a transaction). Each call runs inside a
' modPerformance.TraceObject that records exceptions before they are rethrown.
Partial Public NotInheritable Class clsDbPosPermissions

#Region "Fill Methods"
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        ' The tracer covers the whole call, including opening the connection, so an exception from
        ' any step below reaches objTracer.Exception before it leaves the method.
        Using objTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                ' Holds one condition string per parameter, in parameter order; they are joined
                ' with AND below.
                Dim astrWhere As New List(Of String)
                ' Every overload uses this same column list, so every fill gives the DataTable the
                ' same four columns.
                strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
                For Each aspParam In aspParams
                    ' The leading '@' is required because the same name is used twice: trimmed, as
                    ' the bracketed column name, and untrimmed, as the SQL placeholder. This
                    ' exception is thrown inside the Try, so the caller gets it wrapped by the
                    ' general handler below.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & aspParam.ParameterName)
                    End If
                    ' Trim strips every '@' at either end, so "@PermissionName" becomes
                    ' [PermissionName]. The name is not compared with the table's columns here, so
                    ' an unknown column fails only when SQL Server runs the query.
                    astrWHERE.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] = " & aspParam.ParameterName)
                Next
                ' Join puts " AND " between the conditions. For example, @PrivilegeID and
                ' @PermissionGranted give "WHERE [PrivilegeID] = @PrivilegeID AND
                ' [PermissionGranted] = @PermissionGranted". An empty array leaves astrWhere empty
                ' and the query unfiltered.
                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                ' The connection serves only this one query, and the Using block disposes it even
                ' when the fill throws.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection is opened explicitly; the adapter leaves an already open
                    ' connection open, so the Using block does the closing.
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        ' A query that runs past sixty seconds raises a SqlException, which is
                        ' wrapped like any other error.
                        scCommand.CommandTimeout = 60
                        ' The caller's own parameter objects are added to the command, so the
                        ' server receives their Value and any type the caller set. Their names
                        ' must match the placeholders built above exactly.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            ' The rows go into the DataSet table "PosPermissions", which is
                            ' created on first use. If that table already exists,
                            ' DbDataAdapter.Fill adds the rows to it, or updates rows with the
                            ' same key when a primary key is defined. A caller that wants only
                            ' this result must clear the table first.
                            sdaDataAdapter.Fill(dsDataSet, "PosPermissions")
                        End Using 'sdaDataAdapter
                    End Using 'scCommand
                    scConnection.Close()
                End Using 'scConnection
            Catch exp As Threading.ThreadAbortException
                ' ThreadAbortException is logged and rethrown unchanged rather than wrapped, so
                ' code higher up sees the abort type itself.
                objTracer.Exception(exp)
                Throw
            Catch exp As Exception
                objTracer.Exception(exp)
                ' Every other failure, including the missing-'@' check above, is logged and
                ' rethrown as an ApplicationException. The original is kept as InnerException and
                ' its message is appended after the table name.
                Throw New ApplicationException("clsDbPosPermissions.Fill: " & _
                            "Error retrieving data from table ""PosPermissions"": " & _
                            exp.Message, exp)
            End Try
        End Using 'objTracer
    End Sub

    ''' <summary>
    ''' Filters and handles the connection like the parameter Fill above, then adds an ORDER BY
    ''' after the WHERE. A Nothing or empty strOrderBy becomes "ORDER BY (SELECT NULL)". SQL Server
    ''' accepts this constant sort expression, and it leaves the row order unspecified.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
                               ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using objTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim astrWhere As New List(Of String)
                strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & aspParam.ParameterName)
                    End If
                    astrWHERE.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] = " & aspParam.ParameterName)
                Next
                ' The WHERE has to be complete before the ORDER BY is appended, because SQL
                ' requires that clause order.
                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                ' strOrderBy is appended verbatim after any WHERE clause, so it must be a valid
                ' ORDER BY list for this table, such as "[PermissionName] DESC".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "PosPermissions")
                        End Using 'sdaDataAdapter
                    End Using 'scCommand
                    scConnection.Close()
                End Using 'scConnection
            Catch exp As Threading.ThreadAbortException
                objTracer.Exception(exp)
                Throw
            Catch exp As Exception
                objTracer.Exception(exp)
                ' Every overload in this class uses this same "Fill" prefix, so the inner
                ' exception is what shows the actual cause.
                Throw New ApplicationException("clsDbPosPermissions.Fill: " & _
                            "Error retrieving data from table ""PosPermissions"": " & _
                            exp.Message, exp)
            End Try
        End Using 'objTracer
    End Sub

    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        Using objTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim astrWhere As New List(Of String)
                strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & aspParam.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType. A parameter typed NVarChar but holding Nothing or DBNull.Value is
                    ' not a String, so it gets "=", and under SQL Server's default ANSI_NULLS
                    ' setting "= NULL" matches no rows.
                    If TypeOf aspParam.Value Is String Then
                        astrWHERE.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWHERE.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                ' Mixed conditions are joined with AND in parameter order, e.g. "[PermissionName]
                ' LIKE @PermissionName AND [PrivilegeID] = @PrivilegeID".
                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "PosPermissions")
                        End Using 'sdaDataAdapter
                    End Using 'scCommand
                    scConnection.Close()
                End Using 'scConnection
            Catch exp As Threading.ThreadAbortException
                objTracer.Exception(exp)
                Throw
            Catch exp As Exception
                objTracer.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.Fill: " & _
                            "Error retrieving data from table ""PosPermissions"": " & _
                            exp.Message, exp)
            End Try
        End Using 'objTracer
    End Sub

    ''' <summary>
    ''' Combines FillLike's LIKE-or-equals filter with FillSort's ORDER BY handling, on a connection
    ''' it opens and disposes itself.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
                                   ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using objTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim astrWhere As New List(Of String)
                strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & aspParam.ParameterName)
                    End If
                    If TypeOf aspParam.Value Is String Then
                        astrWHERE.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWHERE.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                ' The ORDER BY follows whatever WHERE was built. With no parameters, the result is
                ' the whole table sorted by strOrderBy.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "PosPermissions")
                        End Using 'sdaDataAdapter
                    End Using 'scCommand
                    scConnection.Close()
                End Using 'scConnection
            Catch exp As Threading.ThreadAbortException
                objTracer.Exception(exp)
                Throw
            Catch exp As Exception
                objTracer.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.Fill: " & _
                            "Error retrieving data from table ""PosPermissions"": " & _
                            exp.Message, exp)
            End Try
        End Using 'objTracer
    End Sub

    ' By ID
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidPosPermissionID As System.Guid)
        ' The SQL text is fixed here, so there is no parameter-name check. If no row has this
        ' PosPermissionID, that is not an error; Fill simply adds no rows.
        Using objTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID"
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Guid, so the value is sent as
                        ' a uniqueidentifier.
                        scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)
                        Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "PosPermissions")
                        End Using 'sdaDataAdapter
                    End Using 'scCommand
                    scConnection.Close()
                End Using 'scConnection
            Catch exp As Threading.ThreadAbortException
                objTracer.Exception(exp)
                Throw
            Catch exp As Exception
                objTracer.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.Fill: " & _
                            "Error retrieving data from table ""PosPermissions"": " & _
                            exp.Message, exp)
            End Try
        End Using 'objTracer
    End Sub

    ''' <summary>
    ''' Same lookup as the by-ID Fill above. The ORDER BY applies to whatever rows match, and an
    ''' empty strOrderBy falls back to (SELECT NULL), as in the other sorted overloads.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal guidPosPermissionID As System.Guid)
        Using objTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)
                        Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "PosPermissions")
                        End Using 'sdaDataAdapter
                    End Using 'scCommand
                    scConnection.Close()
                End Using 'scConnection
            Catch exp As Threading.ThreadAbortException
                objTracer.Exception(exp)
                Throw
            Catch exp As Exception
                objTracer.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.Fill: " & _
                            "Error retrieving data from table ""PosPermissions"": " & _
                            exp.Message, exp)
            End Try
        End Using 'objTracer
    End Sub

    ''' <summary>
    ''' Loads the whole table through the caller's connection, which this method never opens, closes
    ''' or disposes. DbDataAdapter.Fill opens a closed connection for the duration of the fill and
    ''' closes it again, and leaves an open one open. The command has no transaction, so SqlClient
    ''' refuses to run it on a connection with a pending local transaction; the overload that takes
    ''' stTransaction covers that case.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection)
        Using objTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
                ' Only the command and the adapter are disposed; the caller keeps ownership of
                ' scConnection.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' With no WHERE and no parameters, every row of the table is read.
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosPermissions")
                    End Using 'sdaDataAdapter
                End Using 'scCommand
            Catch exp As Threading.ThreadAbortException
                objTracer.Exception(exp)
                Throw
            Catch exp As Exception
                objTracer.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.Fill: " & _
                            "Error retrieving data from table ""PosPermissions"": " & _
                            exp.Message, exp)
            End Try
        End Using 'objTracer
    End Sub

    ''' <summary>
    ''' Loads the whole table, ordered by strOrderBy, through the caller's connection, with the same
    ''' open and close behaviour as the connection Fill above.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
                               ByVal scConnection As SqlClient.SqlConnection)
        Using objTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                ' There is no WHERE here, so the ORDER BY follows the FROM directly.
                strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosPermissions")
                    End Using 'sdaDataAdapter
                End Using 'scCommand
            Catch exp As Threading.ThreadAbortException
                objTracer.Exception(exp)
                Throw
            Catch exp As Exception
                objTracer.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.Fill: " & _
                            "Error retrieving data from table ""PosPermissions"": " & _
                            exp.Message, exp)
            End Try
        End Using 'objTracer
    End Sub

    ''' <summary>
    ''' Builds the same equality filter as the first parameter Fill but runs it on the caller's
    ''' connection, without a transaction, leaving the connection in the state it was in.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                           ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        Using objTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim astrWhere As New List(Of String)
                strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & aspParam.ParameterName)
                    End If
                    astrWHERE.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] = " & aspParam.ParameterName)
                Next
                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosPermissions")
                    End Using 'sdaDataAdapter
                End Using 'scCommand
            Catch exp As Threading.ThreadAbortException
                objTracer.Exception(exp)
                Throw
            Catch exp As Exception
                objTracer.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.Fill: " & _
                            "Error retrieving data from table ""PosPermissions"": " & _
                            exp.Message, exp)
            End Try
        End Using 'objTracer
    End Sub

    ''' <summary>
    ''' Equality filter plus ORDER BY, run on the caller's connection.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
                               ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                               ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        Using objTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim astrWhere As New List(Of String)
                strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & aspParam.ParameterName)
                    End If
                    astrWHERE.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] = " & aspParam.ParameterName)
                Next
                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                ' For example, strOrderBy "[PermissionName] DESC" with @PrivilegeID gives "...
                ' WHERE [PrivilegeID] = @PrivilegeID ORDER BY [PermissionName] DESC".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosPermissions")
                    End Using 'sdaDataAdapter
                End Using 'scCommand
            Catch exp As Threading.ThreadAbortException
                objTracer.Exception(exp)
                Throw
            Catch exp As Exception
                objTracer.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.Fill: " & _
                            "Error retrieving data from table ""PosPermissions"": " & _
                            exp.Message, exp)
            End Try
        End Using 'objTracer
    End Sub

    ''' <summary>
    ''' FillLike's filter (LIKE for String values, "=" for the rest), run on the caller's connection
    ''' without a transaction.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                               ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        Using objTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim astrWhere As New List(Of String)
                strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & aspParam.ParameterName)
                    End If
                    If TypeOf aspParam.Value Is String Then
                        astrWHERE.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWHERE.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosPermissions")
                    End Using 'sdaDataAdapter
                End Using 'scCommand
            Catch exp As Threading.ThreadAbortException
                objTracer.Exception(exp)
                Throw
            Catch exp As Exception
                objTracer.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.Fill: " & _
                            "Error retrieving data from table ""PosPermissions"": " & _
                            exp.Message, exp)
            End Try
        End Using 'objTracer
    End Sub

    ''' <summary>
    ''' FillLike's filter plus ORDER BY, run on the caller's connection. A non-empty strOrderBy is
    ''' appended verbatim, as in FillSort.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
                                   ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                                   ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        Using objTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim astrWhere As New List(Of String)
                strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                                                       "Parameter: " & aspParam.ParameterName)
                    End If
                    If TypeOf aspParam.Value Is String Then
                        astrWHERE.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWHERE.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosPermissions")
                    End Using 'sdaDataAdapter
                End Using 'scCommand
            Catch exp As Threading.ThreadAbortException
                objTracer.Exception(exp)
                Throw
            Catch exp As Exception
                objTracer.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.Fill: " & _
                            "Error retrieving data from table ""PosPermissions"": " & _
                            exp.Message, exp)
            End Try
        End Using 'objTracer
    End Sub

    ' By ID
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                           ByVal guidPosPermissionID As System.Guid)
        ' By-ID lookup on the caller's connection. The connection is left as the caller had it,
        ' apart from Fill temporarily opening a closed one.
        Using objTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID"
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosPermissions")
                    End Using 'sdaDataAdapter
                End Using 'scCommand
            Catch exp As Threading.ThreadAbortException
                objTracer.Exception(exp)
                Throw
            Catch exp As Exception
                objTracer.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.Fill: " & _
                            "Error retrieving data from table ""PosPermissions"": " & _
                            exp.Message, exp)
            End Try
        End Using 'objTracer
    End Sub

    ''' <summary>
    ''' Sorted by-ID lookup on the caller's connection, without a transaction.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
                               ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                               ByVal guidPosPermissionID As System.Guid)
        Using objTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosPermissions")
                    End Using 'sdaDataAdapter
                End Using 'scCommand
            Catch exp As Threading.ThreadAbortException
                objTracer.Exception(exp)
                Throw
            Catch exp As Exception
                objTracer.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.Fill: " & _
                            "Error retrieving data from table ""PosPermissions"": " & _
                            exp.Message, exp)
            End Try
        End Using 'objTracer
    End Sub

    ''' <summary>
    ''' Loads the whole table inside the caller's transaction, so the read sees changes the
    ''' transaction has made but not yet committed. stTransaction must belong to scConnection, and
    ''' committing or rolling back is left to the caller.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                           ByVal stTransaction As System.Data.SqlClient.SqlTransaction)
        Using objTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
                ' Passing the transaction to the SqlCommand constructor sets its Transaction
                ' property. SqlClient requires this for any command on a connection that has a
                ' pending local transaction.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosPermissions")
                    End Using 'sdaDataAdapter
                End Using 'scCommand
            Catch exp As Threading.ThreadAbortException
                objTracer.Exception(exp)
                Throw
            Catch exp As Exception
                objTracer.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.Fill: " & _
                            "Error retrieving data from table ""PosPermissions"": " & _
                            exp.Message, exp)
            End Try
        End Using 'objTracer
    End Sub

    ''' <summary>
    ''' Reads the whole table, sorted, inside the caller's transaction. An empty strOrderBy falls
    ''' back to ORDER BY (SELECT NULL), as elsewhere.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
                               ByVal scConnection As System.Data.SqlClient.SqlConnection, _
                               ByVal stTransaction As System.Data.SqlClient.SqlTransaction)
        Using objTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosPermissions")
                    End Using 'sdaDataAdapter
                End Using 'scCommand
            Catch exp As Threading.ThreadAbortException
                objTracer.Exception(exp)
                Throw
            Catch exp As Exception
                ' Failures are wrapped as in every other overload. Nothing here rolls the
                ' transaction back, so that decision stays with the caller.
                objTracer.Exception(exp)
                Throw New ApplicationException("clsDbPosPermissions.Fill: " & _
                            "Error retrieving data from table ""PosPermissions"": " & _
                            exp.Message, exp)
            End Try
        End Using 'objTracer
    End Sub

#End Region

End Class
