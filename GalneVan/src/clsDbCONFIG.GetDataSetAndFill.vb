' Reads rows of the CONFIG table (fldConfigKey, fldConfigValue, ConfigDescription) through
' SqlClient into typed DataSet or DataTable objects. The Get functions run on a connection and
' transaction that the caller supplies, and each returns a newly created container. The Fill subs
' open their own connection from g_strConnectionString and load rows into a DataSet the caller
' already owns. Filtered variants turn each SqlParameter name into a column condition, Like
' variants switch string values to LIKE, and Sort variants append the caller's ORDER BY text.
' Every method passes failures to a TraceObject and rethrows them wrapped in ApplicationException,
' except thread aborts, which pass through unchanged.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCONFIG

    ''' <summary>
    ''' Returns the rows whose fldConfigKey equals strfldConfigKey, sorted by strOrderBy, as a typed
    ''' DataTable rather than a DataSet. strOrderBy is joined into the SQL text unchanged, so it
    ''' must be a complete ORDER BY list such as "[fldConfigValue] DESC"; only the key is sent as a
    ''' parameter. The caller's connection is not disposed here: the adapter opens a closed
    ''' connection for the fill and closes it again, but leaves an already open one open.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal strfldConfigKey As String) As clsDtCONFIG

        ' The trace object spans the whole body, including the Return, so it is disposed only
        ' after the result exists or the exception has left.
        Using oTrace As TraceObject = New TraceObject()

            ' Declared outside the Try so that the Return can see it; every path that does not
            ' assign it ends in a Throw, so the Return never sees it unassigned.
            Dim dtReturn As clsDtCONFIG

            Try
                ' Prepare the SQL command text.
                Dim s As String = "SELECT" + _
                                    " [fldConfigKey], [fldConfigValue], [ConfigDescription]" + _
                                  " FROM [CONFIG]" + _
                                  " WHERE" + _
                                    " [fldConfigKey] = @fldConfigKey" + _
                                  " ORDER BY " + strOrderBy
                ' sql select command.
                Using cm As SqlClient.SqlCommand = New SqlClient.SqlCommand(s, scConnection, stTransaction)
                    ' The timeout is in seconds; a query that runs past 5 seconds raises a
                    ' SqlException, which the general handler below wraps.
                    cm.CommandTimeout = 5
                    ' If strfldConfigKey is Nothing, AddWithValue leaves the parameter without a
                    ' value and SQL Server rejects the command because @fldConfigKey was not
                    ' supplied; a key that matches no row simply yields an empty table.
                    cm.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                    Using da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cm)
                        ' A new table is created on each call, so rows from earlier calls never
                        ' mix in, since Fill(DataTable) adds to whatever rows the table already
                        ' holds.
                        dtReturn = New clsDtCONFIG
                        da.Fill(dtReturn)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' This specific catch must stay ahead of the general one; otherwise a thread abort
                ' would be wrapped in ApplicationException instead of propagating with its own
                ' type.
                oTrace.Exception(ex)
                ' A bare Throw rethrows the same exception object with its stack trace intact.
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                ' The original exception is kept as InnerException, and its message is appended
                ' after the fixed prefix, so a timeout arrives as the prefix text followed by the
                ' SqlClient timeout message.
                Throw New ApplicationException("clsDbCONFIG.GetDataTable: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return dtReturn

        End Using

    End Function
    ''' <summary>
    ''' Loads every CONFIG row, with no filter and in whatever order SQL Server returns them, into a
    ''' new typed DataSet on the caller's connection and transaction.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDsCONFIG

        Using oTrace As TraceObject = New TraceObject()

            Dim dtReturn As clsDsCONFIG

            Try
                ' Prepare the SQL command text.
                Dim s As String = "SELECT" + _
                                    " [fldConfigKey], [fldConfigValue], [ConfigDescription]" + _
                                  " FROM [CONFIG]"
                ' sql select command.
                Using cm As SqlClient.SqlCommand = New SqlClient.SqlCommand(s, scConnection, stTransaction)
                    cm.CommandTimeout = 5
                    ' stTransaction must belong to scConnection; when the connection has a pending
                    ' local transaction, SqlClient refuses to run a command that is not enlisted
                    ' in it, and the resulting InvalidOperationException is wrapped like any other
                    ' failure.
                    Using da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cm)
                        dtReturn = New clsDsCONFIG
                        ' The table name maps the single result set onto the DataSet's "CONFIG"
                        ' table; if the typed DataSet has no table of that name, the adapter
                        ' creates one.
                        da.Fill(dtReturn, "CONFIG")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return dtReturn

        End Using

    End Function
    ''' <summary>
    ''' Returns all rows sorted by the raw ORDER BY text in strOrderBy. An empty or blank strOrderBy
    ''' leaves "ORDER BY " with nothing after it, which SQL Server rejects as a syntax error; that
    ''' error reaches the caller as a wrapped ApplicationException.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDsCONFIG

        Using oTrace As TraceObject = New TraceObject()

            Dim dtReturn As clsDsCONFIG

            Try
                ' Prepare the SQL command text.
                Dim s As String = "SELECT" + _
                                    " [fldConfigKey], [fldConfigValue], [ConfigDescription]" + _
                                  " FROM [CONFIG]" + _
                                  " ORDER BY " + strOrderBy
                ' sql select command.
                Using cm As SqlClient.SqlCommand = New SqlClient.SqlCommand(s, scConnection, stTransaction)
                    cm.CommandTimeout = 5
                    Using da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cm)
                        dtReturn = New clsDsCONFIG
                        da.Fill(dtReturn, "CONFIG")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return dtReturn

        End Using

    End Function
    ''' <summary>
    ''' Builds an equality filter from the parameters themselves: each parameter's name, without its
    ''' '@', becomes the column, and the parameter supplies the value. Parameter names must
    ''' therefore match CONFIG column names exactly, or SQL Server reports an invalid column.
    ''' Calling with no parameters adds no WHERE clause and returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsCONFIG

        Using oTrace As TraceObject = New TraceObject()

            Dim dtReturn As clsDsCONFIG

            Try
                ' Prepare the SQL command text.
                Dim s As String
                ' Holds one condition string per parameter; the strings are joined with AND after
                ' the loop.
                Dim actParam As List(Of String) = New List(Of String)

                s = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription]" + _
                    " FROM [CONFIG]"
                ' Calling with no arguments gives an empty array and skips the loop, but passing
                ' Nothing explicitly makes For Each fail with a NullReferenceException, which the
                ' general handler wraps.
                For Each p As SqlParameter In aspParams
                    ' The name check runs before anything is sent to the server. A bad name throws
                    ' an ApplicationException that the general handler below wraps a second time,
                    ' so the final message is nested.
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + p.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name, so "@fldConfigKey" gives the
                    ' condition "[fldConfigKey] = @fldConfigKey".
                    actParam.Add("[" + p.ParameterName.Trim("@"c) + "] = " + p.ParameterName)
                Next
                If actParam.Count > 0 Then
                    ' With parameters @fldConfigKey and @fldConfigValue, the query ends in " WHERE
                    ' [fldConfigKey] = @fldConfigKey AND [fldConfigValue] = @fldConfigValue".
                    s += " WHERE " + Join(actParam.ToArray, " AND ")
                End If
                ' sql select command.
                Using cm As SqlClient.SqlCommand = New SqlClient.SqlCommand(s, scConnection, stTransaction)
                    cm.CommandTimeout = 5
                    ' The same SqlParameter objects that produced the WHERE text are attached
                    ' here, so the names in the text and in the collection agree. ADO.NET lets a
                    ' parameter belong to only one collection, so these objects cannot be added to
                    ' another command later unless they are first removed from this one.
                    cm.Parameters.AddRange(aspParams)
                    Using da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cm)
                        dtReturn = New clsDsCONFIG
                        da.Fill(dtReturn, "CONFIG")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return dtReturn

        End Using

    End Function
    ''' <summary>
    ''' Builds the same equality filter as the parameter overload of GetDataSet and then appends the
    ''' caller's ORDER BY text; with no parameters it returns every row in the requested order.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsCONFIG

        Using oTrace As TraceObject = New TraceObject()

            Dim dtReturn As clsDsCONFIG

            Try
                ' Prepare the SQL command text.
                Dim s As String
                Dim actParam As List(Of String) = New List(Of String)

                s = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription]" + _
                    " FROM [CONFIG]"
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + p.ParameterName)
                    End If
                    actParam.Add("[" + p.ParameterName.Trim("@"c) + "] = " + p.ParameterName)
                Next
                If actParam.Count > 0 Then
                    s += " WHERE " + Join(actParam.ToArray, " AND ")
                End If
                ' ORDER BY is appended only after the optional WHERE, because SQL Server requires
                ' that clause order; strOrderBy is inserted verbatim.
                s += " ORDER BY " + strOrderBy
                ' sql select command.
                Using cm As SqlClient.SqlCommand = New SqlClient.SqlCommand(s, scConnection, stTransaction)
                    cm.CommandTimeout = 5
                    cm.Parameters.AddRange(aspParams)
                    Using da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cm)
                        dtReturn = New clsDsCONFIG
                        da.Fill(dtReturn, "CONFIG")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return dtReturn

        End Using

    End Function
    ''' <summary>
    ''' Works like the parameter overload of GetDataSet, except that string-valued parameters are
    ''' compared with LIKE, so any wildcards come from the value itself. Values of any other type
    ''' keep an equality test.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsCONFIG

        Using oTrace As TraceObject = New TraceObject()

            Dim dtReturn As clsDsCONFIG

            Try
                ' Prepare the SQL command text.
                Dim s As String
                Dim actParam As List(Of String) = New List(Of String)

                s = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription]" + _
                    " FROM [CONFIG]"
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + p.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType. A value of "Mail%" produces "[fldConfigKey] LIKE @fldConfigKey"
                    ' and matches every key that starts with Mail, while an Integer or DBNull
                    ' value produces "=".
                    If TypeOf p.Value Is String Then
                        actParam.Add("[" + p.ParameterName.Trim("@"c) + "] LIKE " + p.ParameterName)
                    Else
                        actParam.Add("[" + p.ParameterName.Trim("@"c) + "] = " + p.ParameterName)
                    End If
                Next
                If actParam.Count > 0 Then
                    s += " WHERE " + Join(actParam.ToArray, " AND ")
                End If
                ' sql select command.
                Using cm As SqlClient.SqlCommand = New SqlClient.SqlCommand(s, scConnection, stTransaction)
                    cm.CommandTimeout = 5
                    cm.Parameters.AddRange(aspParams)
                    Using da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cm)
                        dtReturn = New clsDsCONFIG
                        da.Fill(dtReturn, "CONFIG")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return dtReturn

        End Using

    End Function
    ''' <summary>
    ''' Combines the LIKE-for-strings filter of GetDataSetLike with the caller's ORDER BY text,
    ''' which is appended after the WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsCONFIG

        Using oTrace As TraceObject = New TraceObject()

            Dim dtReturn As clsDsCONFIG

            Try
                ' Prepare the SQL command text.
                Dim s As String
                Dim actParam As List(Of String) = New List(Of String)

                s = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription]" + _
                    " FROM [CONFIG]"
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + p.ParameterName)
                    End If
                    ' A parameter whose Value is still Nothing at this point is not a String, so
                    ' it gets "=" rather than LIKE.
                    If TypeOf p.Value Is String Then
                        actParam.Add("[" + p.ParameterName.Trim("@"c) + "] LIKE " + p.ParameterName)
                    Else
                        actParam.Add("[" + p.ParameterName.Trim("@"c) + "] = " + p.ParameterName)
                    End If
                Next
                If actParam.Count > 0 Then
                    s += " WHERE " + Join(actParam.ToArray, " AND ")
                End If
                ' With no parameters the text becomes "... FROM [CONFIG] ORDER BY " followed by
                ' strOrderBy.
                s += " ORDER BY " + strOrderBy
                ' sql select command.
                Using cm As SqlClient.SqlCommand = New SqlClient.SqlCommand(s, scConnection, stTransaction)
                    cm.CommandTimeout = 5
                    cm.Parameters.AddRange(aspParams)
                    Using da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cm)
                        dtReturn = New clsDsCONFIG
                        da.Fill(dtReturn, "CONFIG")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return dtReturn

        End Using

    End Function
    ''' <summary>
    ''' Returns the CONFIG rows whose key equals strfldConfigKey in a new typed DataSet. The query
    ''' and result match GetRecord with a key; only the prefix of the error message differs.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal strfldConfigKey As String) As clsDsCONFIG

        Using oTrace As TraceObject = New TraceObject()

            Dim dtReturn As clsDsCONFIG

            Try
                ' Prepare the SQL command text.
                Dim s As String = "SELECT" + _
                                    " [fldConfigKey], [fldConfigValue], [ConfigDescription]" + _
                                  " FROM [CONFIG]" + _
                                  " WHERE" + _
                                    " [fldConfigKey] = @fldConfigKey"
                ' sql select command.
                Using cm As SqlClient.SqlCommand = New SqlClient.SqlCommand(s, scConnection, stTransaction)
                    cm.CommandTimeout = 5
                    ' AddWithValue infers the SQL type from the .NET String, so the key is sent as
                    ' an nvarchar value.
                    cm.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                    Using da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cm)
                        dtReturn = New clsDsCONFIG
                        da.Fill(dtReturn, "CONFIG")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetDataSet: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return dtReturn

        End Using

    End Function
    ''' <summary>
    ''' Fetches the rows for one key. Nothing here limits the result to a single row, so the
    ''' DataSet's CONFIG table holds as many rows as match, and none when the key is absent.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal strfldConfigKey As String) As clsDsCONFIG

        Using oTrace As TraceObject = New TraceObject()

            Dim dtReturn As clsDsCONFIG

            Try
                ' Prepare the SQL command text.
                Dim s As String = "SELECT" + _
                                    " [fldConfigKey], [fldConfigValue], [ConfigDescription]" + _
                                  " FROM [CONFIG]" + _
                                  " WHERE" + _
                                    " [fldConfigKey] = @fldConfigKey"
                ' sql select command.
                Using cm As SqlClient.SqlCommand = New SqlClient.SqlCommand(s, scConnection, stTransaction)
                    cm.CommandTimeout = 5
                    cm.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
                    Using da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cm)
                        dtReturn = New clsDsCONFIG
                        da.Fill(dtReturn, "CONFIG")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                ' Unlike the GetDataSet variants, failures here carry the GetRecord prefix in the
                ' wrapped message.
                Throw New ApplicationException("clsDbCONFIG.GetRecord: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return dtReturn

        End Using

    End Function
    ''' <summary>
    ''' Builds the same equality filter as the matching GetDataSet overload; with no parameters the
    ''' query has no WHERE clause and returns every row.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsCONFIG

        Using oTrace As TraceObject = New TraceObject()

            Dim dtReturn As clsDsCONFIG

            Try
                ' Prepare the SQL command text.
                Dim s As String
                Dim actParam As List(Of String) = New List(Of String)

                s = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription]" + _
                    " FROM [CONFIG]"
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + p.ParameterName)
                    End If
                    ' For "@ConfigDescription" the condition reads "[ConfigDescription] =
                    ' @ConfigDescription".
                    actParam.Add("[" + p.ParameterName.Trim("@"c) + "] = " + p.ParameterName)
                Next
                If actParam.Count > 0 Then
                    s += " WHERE " + Join(actParam.ToArray, " AND ")
                End If
                ' sql select command.
                Using cm As SqlClient.SqlCommand = New SqlClient.SqlCommand(s, scConnection, stTransaction)
                    cm.CommandTimeout = 5
                    cm.Parameters.AddRange(aspParams)
                    Using da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cm)
                        dtReturn = New clsDsCONFIG
                        da.Fill(dtReturn, "CONFIG")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetRecord: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return dtReturn

        End Using

    End Function
    ''' <summary>
    ''' Uses the same LIKE-or-equals filter as GetDataSetLike and reports failures under the
    ''' GetRecord prefix.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsCONFIG

        Using oTrace As TraceObject = New TraceObject()

            Dim dtReturn As clsDsCONFIG

            Try
                ' Prepare the SQL command text.
                Dim s As String
                Dim actParam As List(Of String) = New List(Of String)

                s = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription]" + _
                    " FROM [CONFIG]"
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + p.ParameterName)
                    End If
                    ' A String value such as "%" matches every row, while a non-string value keeps
                    ' exact matching for its column.
                    If TypeOf p.Value Is String Then
                        actParam.Add("[" + p.ParameterName.Trim("@"c) + "] LIKE " + p.ParameterName)
                    Else
                        actParam.Add("[" + p.ParameterName.Trim("@"c) + "] = " + p.ParameterName)
                    End If
                Next
                If actParam.Count > 0 Then
                    s += " WHERE " + Join(actParam.ToArray, " AND ")
                End If
                ' sql select command.
                Using cm As SqlClient.SqlCommand = New SqlClient.SqlCommand(s, scConnection, stTransaction)
                    cm.CommandTimeout = 5
                    cm.Parameters.AddRange(aspParams)
                    Using da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cm)
                        dtReturn = New clsDsCONFIG
                        da.Fill(dtReturn, "CONFIG")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.GetRecord: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

            Return dtReturn

        End Using

    End Function
    ''' <summary>
    ''' Loads every CONFIG row into a DataSet the caller already owns. It uses a private connection
    ''' opened from g_strConnectionString instead of a caller connection, so the read runs outside
    ''' any caller transaction.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)

        Using oTrace As TraceObject = New TraceObject()

            Try
                ' Prepare the SQL command text.
                Dim s As String = "SELECT" + _
                                    " [fldConfigKey], [fldConfigValue], [ConfigDescription]" + _
                                  " FROM [CONFIG]"
                ' Create, open and close the database connection.
                Using cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection is opened explicitly, so the adapter leaves it open after
                    ' filling. The Close below handles the normal path, and the Using block closes
                    ' the connection when an exception leaves early.
                    cn.Open()
                    ' sql select command.
                    Using cm As SqlClient.SqlCommand = New SqlClient.SqlCommand(s, cn)
                        cm.CommandTimeout = 5
                        ' sql data adapter.
                        Using da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cm)
                            ' Rows go into the existing "CONFIG" table of dsDataSet, or into a new
                            ' one the adapter creates. Calling Fill twice on the same DataSet adds
                            ' the rows again, unless that table has a primary key, in which case
                            ' matching rows are updated in place.
                            da.Fill(dsDataSet, "CONFIG")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                ' When dsDataSet is Nothing, the adapter call throws an ArgumentNullException,
                ' which arrives here and is wrapped like a database error.
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

        End Using

    End Sub
    ''' <summary>
    ''' Fills the caller's DataSet with all rows ordered by strOrderBy, which goes into the SQL
    ''' unchanged. Nothing here checks that text; it is first checked when the server parses the
    ''' command.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)

        Using oTrace As TraceObject = New TraceObject()

            Try
                ' Prepare the SQL command text.
                Dim s As String = "SELECT" + _
                                    " [fldConfigKey], [fldConfigValue], [ConfigDescription]" + _
                                  " FROM [CONFIG]" + _
                                  " ORDER BY " + strOrderBy
                ' Create, open and close the database connection.
                Using cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()
                    ' sql select command.
                    Using cm As SqlClient.SqlCommand = New SqlClient.SqlCommand(s, cn)
                        cm.CommandTimeout = 5
                        ' sql data adapter.
                        Using da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cm)
                            da.Fill(dsDataSet, "CONFIG")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

        End Using

    End Sub
    ''' <summary>
    ''' Loads an equality-filtered set of rows into the caller's DataSet on a private connection.
    ''' The WHERE text is built from the parameter names exactly as in the Get overloads.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)

        Using oTrace As TraceObject = New TraceObject()

            Try
                ' Prepare the SQL command text.
                Dim s As String
                Dim actParam As List(Of String) = New List(Of String)

                s = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription]" + _
                    " FROM [CONFIG]"
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + p.ParameterName)
                    End If
                    actParam.Add("[" + p.ParameterName.Trim("@"c) + "] = " + p.ParameterName)
                Next
                If actParam.Count > 0 Then
                    s += " WHERE " + Join(actParam.ToArray, " AND ")
                End If
                ' Create, open and close the database connection.
                Using cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    ' By this point any bad parameter name has already thrown, so no connection is
                    ' opened for a query that could not be built.
                    cn.Open()
                    ' sql select command.
                    Using cm As SqlClient.SqlCommand = New SqlClient.SqlCommand(s, cn)
                        cm.CommandTimeout = 5
                        cm.Parameters.AddRange(aspParams)
                        ' sql data adapter.
                        Using da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cm)
                            da.Fill(dsDataSet, "CONFIG")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

        End Using

    End Sub
    ''' <summary>
    ''' Appends the caller's ORDER BY text after the optional equality filter and fills the caller's
    ''' DataSet on a private connection.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)

        Using oTrace As TraceObject = New TraceObject()

            Try
                ' Prepare the SQL command text.
                Dim s As String
                Dim actParam As List(Of String) = New List(Of String)

                s = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription]" + _
                    " FROM [CONFIG]"
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + p.ParameterName)
                    End If
                    actParam.Add("[" + p.ParameterName.Trim("@"c) + "] = " + p.ParameterName)
                Next
                If actParam.Count > 0 Then
                    s += " WHERE " + Join(actParam.ToArray, " AND ")
                End If
                ' Appended after the WHERE, so a call with no parameters yields "... FROM [CONFIG]
                ' ORDER BY " followed by the sort text.
                s += " ORDER BY " + strOrderBy
                ' Create, open and close the database connection.
                Using cn As SqlClient.SqlConnection = New SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()
                    ' sql select command.
                    Using cm As SqlClient.SqlCommand = New SqlClient.SqlCommand(s, cn)
                        cm.CommandTimeout = 5
                        cm.Parameters.AddRange(aspParams)
                        ' sql data adapter.
                        Using da As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cm)
                            ' The ORDER BY sets the order in which the fetched rows arrive; rows
                            ' that the DataSet's CONFIG table already held stay ahead of them.
                            da.Fill(dsDataSet, "CONFIG")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbCONFIG.Fill: Error retrieving data from table ""CONFIG"": " + ex.Message, ex)
            End Try

        End Using

    End Sub

End Class
