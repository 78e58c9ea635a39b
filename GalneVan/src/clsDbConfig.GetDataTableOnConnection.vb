' Reads rows of the Config table over a SqlConnection supplied by the caller. Results come back
' either as a filled clsDtConfig or inside a clsDsConfig under the table name "Config". Every
' query selects the same three columns. The methods differ only in the filter (none, a single key,
' equality on each passed parameter, or LIKE for String-valued parameters) and in whether
' CheckOrderBy supplies an ORDER BY. Filter columns come from the parameter names themselves, so a
' parameter named @fldConfigValue filters column [fldConfigValue]. Each method hands failures to a
' TraceObject and rethrows them wrapped in ApplicationException, except ThreadAbortException,
' which passes through unchanged.
Imports Valtatia
Imports Valtatia.Extensions
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbConfig

    ''' <summary>
    ''' Supplies the text that follows ORDER BY in every Sort method. That text is concatenated into
    ''' the SQL rather than bound as a parameter. So a non-empty value is accepted only if it
    ''' matches g_strOrderByListPattern; otherwise it raises ArgumentException, which the caller's
    ''' general Catch wraps in ApplicationException.
    ''' </summary>
    Private Shared Function CheckOrderBy(strOrderBy As String) As String
        ' Nothing and an empty string give (SELECT NULL), a sort in no set order.
        If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
        If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy, "strOrderBy")
        End If
        ' A matching value is returned unchanged and appears verbatim after ORDER BY in the final
        ' statement.
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Reads the whole table, sorted, with no filter and no parameters. For a Nothing order the
    ''' statement is "SELECT ... FROM [Config] ORDER BY (SELECT NULL)".
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String,
                                       scConnection As SqlClient.SqlConnection) As clsDbConfig.clsDtConfig
        ' The TraceObject lives for the whole call and is disposed after either the Return or the
        ' rethrow, whichever ends the method.
        Using tl As New TraceObject
            Try
                ' CheckOrderBy runs while the string is built, before any command exists, so a
                ' rejected order throws before anything is sent to the server.
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] ORDER BY " & CheckOrderBy(strOrderBy)

                Using cmd As New SqlCommand(strSQL, scConnection)
                    ' CommandTimeout is in seconds. A query still running after 60 raises a
                    ' SqlException, which the general Catch wraps.
                    cmd.CommandTimeout = 60
                    Using da As New SqlDataAdapter(cmd)
                        Dim dt As New clsDtConfig
                        ' Fill opens a closed connection and closes it again afterwards, but
                        ' leaves an already open connection open, so the caller keeps control of
                        ' its state.
                        da.Fill(dt)
                        ' Returning inside the Using blocks still disposes the adapter and the
                        ' command. The filled result is not disposed and belongs to the caller.
                        Return dt
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ' This handler sits before the general Catch so that a thread abort is traced but
                ' not wrapped. A ThreadAbortException would be raised again at the end of any
                ' handler regardless.
                tl.Exception(ex)
                ' Throw with no argument rethrows the same exception object and keeps its original
                ' stack trace.
                Throw

            Catch ex As Exception
                tl.Exception(ex)
                ' Any other failure is wrapped here, including a SqlException or the
                ' ArgumentException from CheckOrderBy. The original stays as InnerException with
                ' its own type and stack, and its message is copied into the outer message.
                Throw New ApplicationException("clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters by equality on every passed parameter, taking each column name from the parameter
    ''' name. With no parameters the WHERE clause is omitted and the whole table is returned. A call
    ''' with a single String argument binds to the key overload instead, because a String is not an
    ''' SqlParameter.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDbConfig.clsDtConfig
        Using tl As New TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
                ' If Nothing is passed explicitly for the array, For Each throws
                ' NullReferenceException, which reaches the caller wrapped like any other failure.
                For Each param As SqlClient.SqlParameter In aspParams
                    ' The name serves both as the placeholder and, without its '@', as the column,
                    ' so the prefix is required. This ApplicationException is thrown inside the
                    ' Try, so it arrives wrapped in a second ApplicationException.
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    ' Trim("@"c) strips '@' from both ends of the name. For example, @fldConfigKey
                    ' yields "[fldConfigKey] = @fldConfigKey".
                    lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    ' Parameters @fldConfigKey and @fldConfigValue yield "... FROM [Config] WHERE
                    ' [fldConfigKey] = @fldConfigKey AND [fldConfigValue] = @fldConfigValue", so a
                    ' row is returned only if every condition holds.
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60
                    ' The parameters are attached only after the text is built, and each name
                    ' already matches its placeholder. An SqlParameter can belong to only one
                    ' collection, so an object already added to another command makes AddRange
                    ' throw ArgumentException.
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim dt As New clsDbConfig.clsDtConfig
                        ' If no rows match, the table is left empty; Nothing is not returned.
                        da.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tl.Exception(ex)
                Throw

            Catch ex As Exception
                tl.Exception(ex)
                Throw New ApplicationException("clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Uses the same equality filter as the parameter overload of GetDataTable, then adds a sort. A
    ''' call that passes only strOrderBy and the connection binds to the two-argument overload,
    ''' which builds the same SQL this one would build with an empty array.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String,
                                       scConnection As SqlClient.SqlConnection,
                                       ParamArray aspParams() As SqlClient.SqlParameter) _
                                       As clsDbConfig.clsDtConfig
        Using tl As New TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
                For Each param As SqlClient.SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' ORDER BY must follow WHERE, so it is appended only after all conditions are
                ' joined. With one key parameter and a Nothing order the statement ends "WHERE
                ' [fldConfigKey] = @fldConfigKey ORDER BY (SELECT NULL)".
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60
                    ' Because CheckOrderBy ran while strSQL was being built, a rejected order
                    ' throws before the command or its parameters exist.
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim dt As New clsDbConfig.clsDtConfig
                        da.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tl.Exception(ex)
                Throw

            Catch ex As Exception
                tl.Exception(ex)
                ' Errors from the name check, the sort check and the query all end up here, each
                ' carried as InnerException.
                Throw New ApplicationException("clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like the parameter overload of GetDataTable, except that a parameter whose value is a
    ''' String is compared with LIKE. Wildcards such as % and _ in that value therefore take effect.
    ''' The caller must supply them, because none are added here.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDbConfig.clsDtConfig
        Using tl As New TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
                For Each param As SqlClient.SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    ' The operator is chosen from the runtime type of the value. A Value of "abc%"
                    ' gives "[fldConfigKey] LIKE @fldConfigKey". An Integer, DBNull or Nothing
                    ' gives "=", since TypeOf Nothing Is String is False.
                    If TypeOf param.Value Is String Then
                        lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    ' Mixed conditions are joined the same way. When only the first of two values
                    ' is a String, the result is "WHERE [fldConfigKey] LIKE @fldConfigKey AND
                    ' [fldConfigValue] = @fldConfigValue".
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim dt As New clsDbConfig.clsDtConfig
                        ' A String value without wildcards still filters, since LIKE then has to
                        ' match the whole value. Characters such as %, _, [ and ] inside the value
                        ' keep their pattern meaning.
                        da.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tl.Exception(ex)
                Throw

            Catch ex As Exception
                tl.Exception(ex)
                Throw New ApplicationException("clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE-or-equals filter of GetDataTableLike with the sort from CheckOrderBy.
    ''' strOrderBy comes first so that the ParamArray can stay last.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String,
                                           scConnection As SqlClient.SqlConnection,
                                           ParamArray aspParams() As SqlClient.SqlParameter) _
                                           As clsDbConfig.clsDtConfig
        Using tl As New TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
                For Each param As SqlClient.SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    ' Value is examined once, while the SQL text is built. Changing a parameter's
                    ' value after this point does not change the operator already written into
                    ' strSQL.
                    If TypeOf param.Value Is String Then
                        lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' The sort is appended after the conditions, for example "... WHERE [fldConfigKey]
                ' LIKE @fldConfigKey ORDER BY " followed by the checked order.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim dt As New clsDbConfig.clsDtConfig
                        da.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tl.Exception(ex)
                Throw

            Catch ex As Exception
                tl.Exception(ex)
                ' The wrapped message names the table, and the original exception explains the
                ' specific failure.
                Throw New ApplicationException("clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Looks up rows whose fldConfigKey equals strfldConfigKey, using fixed parameterised text. A
    ''' key that is not present gives an empty table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal strfldConfigKey As String) As clsDbConfig.clsDtConfig
        Using tl As New TraceObject
            Try
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60
                    ' AddWithValue infers the parameter type from the value, NVarChar for a
                    ' String. Its name must match the @fldConfigKey placeholder written into
                    ' strSQL.
                    cmd.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim dt As New clsDbConfig.clsDtConfig
                        da.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tl.Exception(ex)
                Throw

            Catch ex As Exception
                tl.Exception(ex)
                Throw New ApplicationException("clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Performs the key lookup with a sort. Because the filter is a single key value, the order
    ''' only matters when several rows share that key.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String,
                                       scConnection As SqlClient.SqlConnection,
                                       ByVal strfldConfigKey As String) _
                                       As clsDbConfig.clsDtConfig
        Using tl As New TraceObject
            Try
                ' The fixed WHERE clause and the checked order form one string. With a Nothing
                ' order it ends "WHERE [fldConfigKey] = @fldConfigKey ORDER BY (SELECT NULL)".
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey ORDER BY " & CheckOrderBy(strOrderBy)

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60
                    ' Only the key value is bound as a parameter. The order text has already been
                    ' checked by CheckOrderBy and is part of strSQL.
                    cmd.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim dt As New clsDbConfig.clsDtConfig
                        da.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tl.Exception(ex)
                Throw

            Catch ex As Exception
                tl.Exception(ex)
                Throw New ApplicationException("clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns every row of Config inside a new clsDsConfig rather than a bare table. There is no
    ''' filter and no sort, so the rows arrive in whatever order the server produces.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As clsDsConfig
        Using tl As New TraceObject
            Try
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim ds As New clsDsConfig
                        ' Fill(ds, "Config") loads the rows into the DataSet table named "Config"
                        ' and creates that table if the DataSet has none by that name, so the rows
                        ' are always found under that name.
                        da.Fill(ds, "Config")
                        Return ds
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ' A thread abort takes the same path here as in the DataTable methods: it is
                ' traced, then rethrown without wrapping.
                tl.Exception(ex)
                Throw

            Catch ex As Exception
                tl.Exception(ex)
                Throw New ApplicationException("clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads the whole table into a DataSet, like GetDataSet, ordered by the text CheckOrderBy
    ''' returns.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlClient.SqlConnection) As clsDsConfig
        Using tl As New TraceObject
            Try
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] ORDER BY " & CheckOrderBy(strOrderBy)

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim ds As New clsDsConfig
                        ' The DataSet is created only after the SQL, including the checked order,
                        ' is complete. A rejected order therefore never creates it.
                        da.Fill(ds, "Config")
                        Return ds
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tl.Exception(ex)
                Throw

            Catch ex As Exception
                tl.Exception(ex)
                Throw New ApplicationException("clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsConfig
        Using tl As New TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
                For Each param As SqlClient.SqlParameter In aspParams
                    ' A name such as "fldConfigKey" without '@' stops the read before any SQL is
                    ' sent, and the caller receives it wrapped.
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60
                    ' An SqlParameter can belong to only one collection at a time, so the objects
                    ' passed here must not already belong to another command.
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim ds As New clsDsConfig
                        da.Fill(ds, "Config")
                        Return ds
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tl.Exception(ex)
                Throw

            Catch ex As Exception
                tl.Exception(ex)
                Throw New ApplicationException("clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Performs an equality-filtered, sorted read into a DataSet. It builds the same SQL as the
    ''' matching GetDataTableSort overload; only the container of the result differs.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String,
                                      scConnection As SqlClient.SqlConnection,
                                      ParamArray aspParams() As SqlClient.SqlParameter) As clsDsConfig
        Using tl As New TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
                For Each param As SqlClient.SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' The order is appended after the optional WHERE, so with no parameters the
                ' statement is "SELECT ... FROM [Config] ORDER BY " plus the checked order.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim ds As New clsDsConfig
                        da.Fill(ds, "Config")
                        Return ds
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tl.Exception(ex)
                Throw

            Catch ex As Exception
                tl.Exception(ex)
                Throw New ApplicationException("clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' This is the DataSet counterpart of GetDataTableLike: String-valued parameters use LIKE, and
    ''' all other values use equality.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsConfig
        Using tl As New TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
                For Each param As SqlClient.SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    ' For a String value such as "abc%" the column is matched as a pattern. For
                    ' any other value type the match is exact.
                    If TypeOf param.Value Is String Then
                        lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim ds As New clsDsConfig
                        da.Fill(ds, "Config")
                        Return ds
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tl.Exception(ex)
                Throw

            Catch ex As Exception
                tl.Exception(ex)
                Throw New ApplicationException("clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Performs the broadest DataSet read in this file: the LIKE-or-equals filter first, then the
    ''' checked ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsConfig
        Using tl As New TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
                For Each param As SqlClient.SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    If TypeOf param.Value Is String Then
                        lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' This runs after the WHERE is complete, so an invalid order raises
                ' ArgumentException after the parameter names have already passed their '@' check.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim ds As New clsDsConfig
                        da.Fill(ds, "Config")
                        Return ds
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tl.Exception(ex)
                Throw

            Catch ex As Exception
                tl.Exception(ex)
                Throw New ApplicationException("clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns rows for one key in a DataSet, using fixed parameterised text. A missing key yields
    ''' no rows.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection,
                                      ByVal strfldConfigKey As String) As clsDsConfig
        Using tl As New TraceObject
            Try
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60
                    ' The key is bound as a parameter, so its text never becomes part of strSQL.
                    cmd.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim ds As New clsDsConfig
                        da.Fill(ds, "Config")
                        Return ds
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tl.Exception(ex)
                Throw

            Catch ex As Exception
                tl.Exception(ex)
                Throw New ApplicationException("clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Performs the key lookup into a DataSet, with the same WHERE and the same order handling as
    ''' the matching GetDataTableSort overload.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String,
                                      scConnection As SqlClient.SqlConnection,
                                      ByVal strfldConfigKey As String) As clsDsConfig
        Using tl As New TraceObject
            Try
                ' With a Nothing order the statement ends "WHERE [fldConfigKey] = @fldConfigKey
                ' ORDER BY (SELECT NULL)".
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey ORDER BY " & CheckOrderBy(strOrderBy)

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim ds As New clsDsConfig
                        da.Fill(ds, "Config")
                        Return ds
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tl.Exception(ex)
                Throw

            Catch ex As Exception
                tl.Exception(ex)
                Throw New ApplicationException("clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same key query as GetDataSet(connection, key) and returns the whole DataSet rather
    ''' than a single row. A missing key yields no rows, and a key shared by several rows returns
    ''' all of them.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal strfldConfigKey As String) As clsDsConfig
        Using tl As New TraceObject
            Try
                Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim ds As New clsDsConfig
                        da.Fill(ds, "Config")
                        Return ds
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tl.Exception(ex)
                Throw

            Catch ex As Exception
                tl.Exception(ex)
                ' Only the method name in the message differs from the key overload of GetDataSet,
                ' so failures from here can be told apart by the wrapped message.
                Throw New ApplicationException("clsDbConfig.GetRecord: Error retrieving data from table ""Config"": " & ex.Message, ex)

            End Try
        End Using
    End Function

End Class
