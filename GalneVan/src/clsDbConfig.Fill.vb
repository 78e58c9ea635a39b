' Reads rows of the Config table (key, value and description columns) into a caller's DataSet,
' always under the table name "Config". The overloads differ along three axes: whether they open
' their own connection from g_strConnectionString or use the caller's connection, optionally
' inside a transaction; whether they filter by one key, by a list of SqlParameters turned into "="
' or LIKE conditions, or not at all; and whether they append an ORDER BY. Caller-supplied ORDER BY
' text and parameter names are spliced into the SQL text, so CheckOrderBy7 and
' CheckParameterNames, with the regexes at the end, vet them before any SQL is built. Every method
' shares one error path: the exception goes to a TraceObject, a ThreadAbortException is rethrown
' unchanged, and anything else is wrapped in an ApplicationException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions


Partial Public NotInheritable Class clsDbConfig

#Region "FillLikeSort"
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using objModule As New TraceObject()
            Try
                ' Both checks run inside the Try, before any SQL is built or a connection is
                ' opened. A rejected clause or name therefore surfaces as the wrapped
                ' ApplicationException from the general Catch, not as a bare one.
                CheckOrderBy7(strOrderBy)
                ' CheckParameterNames only vets names that already start with "@". A name without
                ' it passes there and is rejected by the explicit test inside the loop below.
                CheckParameterNames(aspParams)
                Dim strSQL As String
                'Build basic query
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

                'Add conditions (if parameters were provided)
                Dim alstWhere As New List(Of String)
                ' Parameters are processed in array order, so the conditions appear in the WHERE
                ' clause in the order the caller passed them.
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    ' The operator is chosen by the runtime type of Value. A String, even one
                    ' without % or _, uses LIKE, while numbers, dates, Nothing or DBNull.Value
                    ' take the "=" branch.
                    If TypeOf p.Value Is String Then
                        ' Trim("@"c) strips "@" from both ends, so "@fldConfigValue" becomes the
                        ' bracketed column [fldConfigValue]. The column name comes only from the
                        ' parameter name, which is why names are vetted first.
                        alstWhere.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        alstWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next p
                ' For two parameters, Join with " AND " yields " WHERE [a] = @a AND [b] LIKE @b".
                ' An empty array leaves the unfiltered SELECT.
                If alstWhere.Count > 0 Then strSQL &= " WHERE " & Join(alstWhere.ToArray, " AND ")

                'Add ORDER BY clause
                strSQL &= " ORDER BY " & strOrderBy

                ' This overload owns the connection: it is created from g_strConnectionString,
                ' opened here and disposed by the Using block even when Fill throws.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' CommandTimeout is in seconds, and 60 doubles the SqlClient default of 30
                        ' for this query.
                        scCommand.CommandTimeout = 60
                        ' The caller's SqlParameter objects themselves are attached, not copies.
                        ' SqlClient refuses a parameter that already belongs to another command's
                        ' collection, so each call needs parameter objects not yet used by another
                        ' command.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            ' Rows go into the DataSet table named "Config", which is created from
                            ' the result schema if absent. Rows from earlier calls stay, so
                            ' repeated calls add to the same table unless it has a primary key, in
                            ' which case rows with matching keys are refreshed.
                            sdaDataAdapter.Fill(dsDataSet, "Config")
                        End Using
                    End Using
                    ' Closing explicitly here covers the success path; on an exception, disposal
                    ' at the end of the Using still closes the connection.
                    scConnection.Close()
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                ' A ThreadAbortException is handed to the trace object and rethrown as is. This
                ' keeps the general Catch below from wrapping it, so it keeps its type for
                ' callers.
                objModule.Exception(threadEx)
                Throw
            Catch ex As Exception
                objModule.Exception(ex)
                ' Any other failure, including the validation errors thrown above, is wrapped with
                ' the table name and the original message. The original exception stays available
                ' as InnerException.
                Throw New ApplicationException("clsDbConfig.Fill: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region "Fill"
    ''' <summary>
    ''' Reads the rows whose fldConfigKey equals the given key, over its own connection. The key is
    ''' passed only as a parameter value and is never spliced into the SQL text.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal strfldConfigKey As String)
        Using objModule As New TraceObject()
            Try
                Dim strSQL As String
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the .NET String, so the key is
                        ' sent as nvarchar.
                        scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "Config")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                objModule.Exception(threadEx)
                Throw
            Catch ex As Exception
                objModule.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Fill: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Performs the same single-key lookup as the Fill above, plus a caller-supplied ORDER BY that
    ''' CheckOrderBy7 checks before it is concatenated.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal strfldConfigKey As String)
        Using objModule As New TraceObject()
            Try
                CheckOrderBy7(strOrderBy)
                Dim strSQL As String
                ' Only strOrderBy is concatenated, and the key stays a parameter. Example:
                ' "[fldConfigValue] ASC" is appended after the WHERE clause.
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey ORDER BY " & strOrderBy
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "Config")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                objModule.Exception(threadEx)
                Throw
            Catch ex As Exception
                objModule.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Fill: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region "With SqlConnection"

#Region "Fill"
    ''' <summary>
    ''' Reads the whole table through a connection the caller owns. SqlDataAdapter.Fill opens a
    ''' closed connection only for the duration of the fill and closes it again, while an already
    ''' open connection is left open.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        Using objModule As New TraceObject()
            Try
                Dim strSQL As String
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
                ' There is no Using for the connection here, because disposing it would end the
                ' caller's connection.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Config")
                    End Using
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                objModule.Exception(threadEx)
                Throw
            Catch ex As Exception
                objModule.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Fill: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Performs an unfiltered read over the caller's connection, sorted by the validated
    ''' strOrderBy.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
        Using objModule As New TraceObject()
            Try
                CheckOrderBy7(strOrderBy)
                Dim strSQL As String
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] ORDER BY " & strOrderBy
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Config")
                    End Using
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                objModule.Exception(threadEx)
                Throw
            Catch ex As Exception
                objModule.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Fill: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region "FillSort"
    ''' <summary>
    ''' Filters by the parameters with "=" only, whatever the value type. Unlike FillLike, a string
    ''' containing % is compared literally here.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using objModule As New TraceObject()
            Try
                ' Names go through CheckParameterNames first because each one becomes a bracketed
                ' column name in the SQL text below.
                CheckParameterNames(aspParams)
                Dim strSQL As String
                'Build basic query
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

                'Add conditions (if parameters were provided)
                Dim alstWhere As New List(Of String)
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    ' Example: parameters @fldConfigKey and @ConfigDescription give "WHERE
                    ' [fldConfigKey] = @fldConfigKey AND [ConfigDescription] =
                    ' @ConfigDescription".
                    alstWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next p
                If alstWhere.Count > 0 Then strSQL &= " WHERE " & Join(alstWhere.ToArray, " AND ")

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Placeholders in the text and names in the collection match exactly, because
                    ' the text was generated from these same parameter names.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Config")
                    End Using
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                objModule.Exception(threadEx)
                Throw
            Catch ex As Exception
                objModule.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Fill: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Applies the same equality filter as the Fill above, then the validated ORDER BY. The ORDER
    ''' BY is appended after the WHERE clause, the order SQL requires.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using objModule As New TraceObject()
            Try
                CheckOrderBy7(strOrderBy)
                CheckParameterNames(aspParams)
                Dim strSQL As String
                'Build basic query
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

                'Add conditions (if parameters were provided)
                Dim alstWhere As New List(Of String)
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    alstWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next p
                If alstWhere.Count > 0 Then strSQL &= " WHERE " & Join(alstWhere.ToArray, " AND ")

                'Add ORDER BY clause
                strSQL &= " ORDER BY " & strOrderBy

                ' If the caller's connection is closed, the adapter opens and closes it around the
                ' fill; if it is open, it stays open afterwards.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Config")
                    End Using
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                objModule.Exception(threadEx)
                Throw
            Catch ex As Exception
                objModule.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Fill: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region "FillLike"
    ''' <summary>
    ''' Runs a LIKE-capable filter over the caller's connection without sorting. String values may
    ''' carry % and _ wildcards; for example, "Smtp%" matches every key that starts with Smtp.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using objModule As New TraceObject()
            Try
                CheckParameterNames(aspParams)
                Dim strSQL As String
                'Build basic query
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

                'Add conditions (if parameters were provided)
                Dim alstWhere As New List(Of String)
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    ' This per-type choice between LIKE and "=" is the only difference between
                    ' FillLike and the equality-only Fill over the same connection.
                    If TypeOf p.Value Is String Then
                        alstWhere.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        alstWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next p
                If alstWhere.Count > 0 Then strSQL &= " WHERE " & Join(alstWhere.ToArray, " AND ")

                ' No transaction is attached. If the connection has a pending local transaction,
                ' SqlClient rejects the command, and the transaction overloads further down apply
                ' instead.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Config")
                    End Using
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                objModule.Exception(threadEx)
                Throw
            Catch ex As Exception
                objModule.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Fill: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Combines the LIKE filter with a validated ORDER BY over the caller's connection. It builds
    ''' the same SQL as the first method in this file, but the caller owns the connection.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using objModule As New TraceObject()
            Try
                CheckOrderBy7(strOrderBy)
                CheckParameterNames(aspParams)
                Dim strSQL As String
                'Build basic query
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

                'Add conditions (if parameters were provided)
                Dim alstWhere As New List(Of String)
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    If TypeOf p.Value Is String Then
                        alstWhere.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        alstWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next p
                If alstWhere.Count > 0 Then strSQL &= " WHERE " & Join(alstWhere.ToArray, " AND ")

                'Add ORDER BY clause
                strSQL &= " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Config")
                    End Using
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                objModule.Exception(threadEx)
                Throw
            Catch ex As Exception
                objModule.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Fill: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

    ''' <summary>
    ''' Looks up a single key over the caller's connection, which is neither opened nor closed by
    ''' this method.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal strfldConfigKey As String)
        Using objModule As New TraceObject()
            Try
                Dim strSQL As String
                ' The key is compared with "=", never LIKE, so a % inside the key is matched
                ' literally.
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Config")
                    End Using
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                objModule.Exception(threadEx)
                Throw
            Catch ex As Exception
                objModule.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Fill: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Looks up a single key over the caller's connection and sorts the result by the validated
    ''' strOrderBy.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal strfldConfigKey As String)
        Using objModule As New TraceObject()
            Try
                CheckOrderBy7(strOrderBy)
                Dim strSQL As String
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey ORDER BY " & strOrderBy
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Config")
                    End Using
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                objModule.Exception(threadEx)
                Throw
            Catch ex As Exception
                objModule.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Fill: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region "With SqlConnectionAndTransaction"

#Region "Fill"
    ''' <summary>
    ''' Reads the whole table inside the caller's transaction. stTransaction must belong to
    ''' scConnection, which SqlClient checks when the command runs.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using objModule As New TraceObject()
            Try
                Dim strSQL As String
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
                ' Passing the transaction to the constructor enlists the command in it, so the
                ' read sees that transaction's own uncommitted changes.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Config")
                    End Using
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                objModule.Exception(threadEx)
                Throw
            Catch ex As Exception
                objModule.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Fill: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Reads the whole table sorted by the validated ORDER BY, inside the caller's transaction.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using objModule As New TraceObject()
            Try
                CheckOrderBy7(strOrderBy)
                Dim strSQL As String
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] ORDER BY " & strOrderBy
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Config")
                    End Using
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                objModule.Exception(threadEx)
                Throw
            Catch ex As Exception
                objModule.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Fill: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region "FillSort"
    ''' <summary>
    ''' Applies the equality-only parameter filter inside the caller's transaction.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using objModule As New TraceObject()
            Try
                CheckParameterNames(aspParams)
                Dim strSQL As String
                'Build basic query
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

                'Add conditions (if parameters were provided)
                Dim alstWhere As New List(Of String)
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    alstWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next p
                If alstWhere.Count > 0 Then strSQL &= " WHERE " & Join(alstWhere.ToArray, " AND ")

                ' The command joins stTransaction, which lets it run on a connection that has a
                ' pending local transaction.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Config")
                    End Using
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                objModule.Exception(threadEx)
                Throw
            Catch ex As Exception
                objModule.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Fill: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Applies the equality filter plus the validated ORDER BY inside the caller's transaction.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using objModule As New TraceObject()
            Try
                CheckOrderBy7(strOrderBy)
                CheckParameterNames(aspParams)
                Dim strSQL As String
                'Build basic query
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

                'Add conditions (if parameters were provided)
                Dim alstWhere As New List(Of String)
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    alstWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next p
                If alstWhere.Count > 0 Then strSQL &= " WHERE " & Join(alstWhere.ToArray, " AND ")

                'Add ORDER BY clause
                strSQL &= " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Config")
                    End Using
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                objModule.Exception(threadEx)
                Throw
            Catch ex As Exception
                objModule.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Fill: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region "FillLike"
    ''' <summary>
    ''' Runs the LIKE-capable filter inside the caller's transaction: String values use LIKE and all
    ''' other values use "=".
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using objModule As New TraceObject()
            Try
                CheckParameterNames(aspParams)
                Dim strSQL As String
                'Build basic query
                strSQL = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

                'Add conditions (if parameters were provided)
                Dim alstWhere As New List(Of String)
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    If TypeOf p.Value Is String Then
                        alstWhere.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        alstWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next p
                If alstWhere.Count > 0 Then strSQL &= " WHERE " & Join(alstWhere.ToArray, " AND ")

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Config")
                    End Using
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                objModule.Exception(threadEx)
                Throw
            Catch ex As Exception
                objModule.Exception(ex)
                Throw New ApplicationException("clsDbConfig.Fill: Error retrieving data from table ""Config"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Matches one SQL Server identifier. This is either a bracketed name with no "]" inside, such
    ''' as [Config Value], or a bare name that starts with a letter or underscore, followed by
    ''' letters, decimal digits, _, @, # or $.
    ''' </summary>
    Private Const c_strIdentifier As String = "(?:\[[^\]]+\]|[\p{L}_][\p{L}\p{Nd}_@#$]*)"
    ''' <summary>
    ''' Matches one sort item: an optional qualifier and dot, the identifier, then optional ASC or
    ''' DESC after whitespace. Example: "c.[fldConfigKey] DESC" matches, while "1 DESC" does not,
    ''' since a bare name cannot start with a digit.
    ''' </summary>
    Private Const c_strOrderByItem As String = "(?:" & c_strIdentifier & "\.)?" & c_strIdentifier & "(?:\s+(?:ASC|DESC))?"
    ''' <summary>
    ''' Matches the whole clause: one or more items separated by commas, with whitespace allowed
    ''' around them, and IgnoreCase lets "asc" and "desc" through. \z anchors the very end, so
    ''' trailing text such as "fldConfigKey; SELECT 1" or a final newline fails, while "
    ''' fldConfigKey , [fldConfigValue] asc " matches.
    ''' </summary>
    Private Shared ReadOnly s_rxOrderBy As New Regex("^\s*" & c_strOrderByItem & "\s*(?:,\s*" & c_strOrderByItem & "\s*)*\z", RegexOptions.IgnoreCase)
    Private Shared ReadOnly s_rxParameterName As New Regex("^@[\p{L}_][\p{L}\p{Nd}_@#$]*\z")

    ''' <summary>
    ''' Every sorted overload calls this before concatenating strOrderBy. Nothing is rejected before
    ''' IsMatch, which would otherwise raise ArgumentNullException.
    ''' </summary>
    Private Shared Sub CheckOrderBy7(ByVal strOrderBy As String)
        ' An empty or whitespace-only clause fails too, because the pattern requires at least one
        ' item.
        If strOrderBy Is Nothing OrElse Not s_rxOrderBy.IsMatch(strOrderBy) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
    End Sub

    Private Shared Sub CheckParameterNames(ByVal aspParams() As SqlParameter)
        ' A Nothing array returns quietly here, and an empty ParamArray passes with nothing to
        ' check.
        If aspParams Is Nothing Then Return
        For Each p As SqlParameter In aspParams
            ' Names without the leading "@" are skipped here and left to the callers' own loops,
            ' which reject them with a different message. Names that start with "@" must match
            ' s_rxParameterName in full.
            If p.ParameterName.StartsWith("@") AndAlso Not s_rxParameterName.IsMatch(p.ParameterName) Then Throw New ApplicationException("Invalid parameter name. Parameter: " & p.ParameterName)
        Next p
    End Sub

End Class
