' Reads rows from the SQL Server table [xPrivilege] into typed dataset, table and row objects,
' always selecting the same eight columns. Every function takes the same path: it builds the
' SELECT text, may add a WHERE clause built from the caller's SqlParameter array and an ORDER BY
' screened by ValidatePrivilegeOrderBy, then runs the text through a SqlDataAdapter with a
' 60-second timeout and returns what was filled. Each call is wrapped in a TraceObject that
' records any exception. A ThreadAbortException is rethrown as it is, while any other exception is
' rewrapped as an ApplicationException that carries the table name and the original message. The
' functions keep no state of their own: the caller owns the connection and transaction, and
' nothing here commits or rolls back.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbxPrivilege

#Region " Methods "

#Region " GetRecordLike "
    ''' <summary>
    ''' Fills a new typed dataset with the rows that match every parameter and names the filled
    ''' table "xPrivilege". Unlike the functions below, its command is given no transaction. On a
    ''' connection with a pending local transaction, SqlClient refuses to run such a command, so
    ''' this function suits only a connection with no open transaction.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsxPrivilege

        Using poTraceObject As New TraceObject

            ' Left unassigned at declaration, because the only way to reach the Return is through
            ' the assignment inside the Using block; every failure path throws instead.
            Dim dsxReply As clsDsxPrivilege
            Try

                Dim strSelect As String
                Dim aliConditions As New List(Of String)

                ' The same eight-column list is repeated in every function in this file, so a
                ' column change has to be made in each copy.
                strSelect = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

                ' Each parameter becomes one condition, with its name minus the '@' used as the
                ' column name. For example, "@AccessID" with value "Adm%" gives "[AccessID] LIKE
                ' @AccessID", and "@PrivilegeID" with a Guid value gives "[PrivilegeID] =
                ' @PrivilegeID". Only names are written into the text, and values travel as
                ' parameters.
                For Each spParam As SqlParameter In aspParams
                    ' This check throws inside the Try, so the caller receives this message
                    ' wrapped a second time by the generic catch below, prefixed with the method
                    ' label.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        ' Only values whose runtime type is String get LIKE, so % and _ inside
                        ' them act as wildcards. Values of any other type, such as Guid or
                        ' Boolean, fall to the equality branch.
                        aliConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Trim removes '@' from both ends of the name, so "@AccessView" becomes
                        ' the column "AccessView".
                        aliConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' With an empty array no WHERE is added and every row comes back. Otherwise the
                ' conditions are joined with AND in array order.
                If aliConditions.Count > 0 Then
                    strSelect &= " WHERE " & Join(aliConditions.ToArray, " AND ")
                End If

                Using scmCommand As New SqlClient.SqlCommand(strSelect, scConnection)
                    ' The timeout is in seconds and is the same in every function here.
                    scmCommand.CommandTimeout = 60
                    ' The caller's own parameter objects are attached, and their names must match
                    ' the placeholders written above. Each name should appear once in the array,
                    ' because each entry adds its own condition and its own parameter.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)
                        dsxReply = New clsDsxPrivilege
                        ' Fill opens the connection itself if it is closed and closes it again
                        ' afterwards. The table name makes the rows land in the dataset table
                        ' "xPrivilege" rather than the adapter's default name.
                        sdaDataAdaptor.Fill(dsxReply, "xPrivilege")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ' The abort is logged and rethrown unchanged so it is not hidden inside an
                ' ApplicationException. The runtime would raise it again at the end of the catch
                ' in any case.
                poTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                ' Every other failure, including a bad parameter name or a SQL error, is logged
                ' and then rewrapped, with the original kept as InnerException.
                poTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetRecord: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try

            ' The Return sits inside the Using, so the TraceObject is disposed only after the
            ' result has been handed back.
            Return dsxReply

        End Using
    End Function
#End Region

#Region " GetDataRow "
    ''' <summary>
    ''' Returns the first row of the unfiltered table, or Nothing when the table is empty. Without
    ''' ORDER BY, which row comes first is up to the server, and callers must test the result for
    ''' Nothing.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDrxPrivilege

        Using poTraceObject As New TraceObject

            ' Nothing is the "no row found" result, kept when the fill yields zero rows.
            Dim drxReply As clsDrxPrivilege = Nothing
            Try

                Dim strSelect As String
                strSelect = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

                ' The command is enlisted in the caller's transaction. SqlClient requires this
                ' transaction to be the one pending on scConnection, or Nothing when no
                ' transaction is open.
                Using scmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)
                        Using dtxDataTable As New clsDtxPrivilege
                            sdaDataAdaptor.Fill(dtxDataTable)
                            ' Only the first row is taken, and any further rows are dropped.
                            If dtxDataTable.Rows.Count > 0 Then
                                drxReply = dtxDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                poTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                poTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataRow: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try

            Return drxReply

        End Using
    End Function

    ''' <summary>
    ''' Looks up the first row whose columns equal every parameter value. Strings are compared with
    ''' "=" here, so % and _ are matched literally. When several rows match, which one is returned
    ''' is not fixed, because there is no ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrxPrivilege

        Using poTraceObject As New TraceObject

            Dim drxReply As clsDrxPrivilege = Nothing
            Try

                Dim strSelect As String
                Dim aliConditions As New List(Of String)

                strSelect = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

                ' This uses the same name-to-column mapping as GetRecordLike, but every condition
                ' is an equality, whatever the value's type.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        aliConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' An empty array leaves the query unfiltered, so the result is then the first row
                ' of the whole table.
                If aliConditions.Count > 0 Then
                    strSelect &= " WHERE " & Join(aliConditions.ToArray, " AND ")
                End If

                Using scmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)
                        Using dtxDataTable As New clsDtxPrivilege
                            sdaDataAdaptor.Fill(dtxDataTable)
                            If dtxDataTable.Rows.Count > 0 Then
                                ' Returns Nothing when no row matches, so a miss is not reported
                                ' as an error.
                                drxReply = dtxDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                poTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                poTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataRow: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try

            Return drxReply

        End Using
    End Function

    ''' <summary>
    ''' Works like the parameter form of GetDataRow, except that String values are matched with
    ''' LIKE. It gives back the first matching row, or Nothing when none match.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrxPrivilege

        Using poTraceObject As New TraceObject

            Dim drxReply As clsDrxPrivilege = Nothing
            Try

                Dim strSelect As String
                Dim aliConditions As New List(Of String)

                strSelect = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        ' For example, "@AccessDescription" with value "%report%" matches any
                        ' description containing "report".
                        aliConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aliConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If aliConditions.Count > 0 Then
                    strSelect &= " WHERE " & Join(aliConditions.ToArray, " AND ")
                End If

                Using scmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)
                        Using dtxDataTable As New clsDtxPrivilege
                            sdaDataAdaptor.Fill(dtxDataTable)
                            If dtxDataTable.Rows.Count > 0 Then
                                ' With several matches under a wildcard, the first row returned
                                ' depends on the server's order, since none is requested.
                                drxReply = dtxDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                poTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                poTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataRow: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try

            Return drxReply

        End Using
    End Function


    ''' <summary>
    ''' Looks up a row by its PrivilegeID. The condition is fixed in the text, and only the Guid is
    ''' sent as a value.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, _
                                        ByVal guidPrivilegeID As System.Guid) As clsDrxPrivilege

        Using poTraceObject As New TraceObject

            Dim drxReply As clsDrxPrivilege = Nothing
            Try

                Dim strSelect As String
                strSelect = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege] WHERE [PrivilegeID] = @PrivilegeID"

                Using scmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Guid, so the value is sent as
                    ' uniqueidentifier.
                    scmCommand.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)

                    Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)
                        Using dtxDataTable As New clsDtxPrivilege
                            sdaDataAdaptor.Fill(dtxDataTable)
                            If dtxDataTable.Rows.Count > 0 Then
                                ' Yields the matching row, or Nothing when no row has this
                                ' PrivilegeID.
                                drxReply = dtxDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                poTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                poTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataRow: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try

            Return drxReply

        End Using
    End Function

#End Region

#Region " GetDataTable "
    ''' <summary>
    ''' Returns every row of [xPrivilege] in no requested order. On success the table is never
    ''' Nothing, though it may be empty.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDtxPrivilege

        Using poTraceObject As New TraceObject

            Dim dtxReply As clsDtxPrivilege
            Try

                Dim strSelect As String
                strSelect = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

                Using scmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)
                        ' The table is created only after the command is built, and it passes to
                        ' the caller, who owns it from then on.
                        dtxReply = New clsDtxPrivilege
                        sdaDataAdaptor.Fill(dtxReply)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                poTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                poTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try

            Return dtxReply

        End Using
    End Function

    ''' <summary>
    ''' Returns every row, sorted by the caller's sort text. For example, "[AccessDescription] DESC"
    ''' gives "...FROM [xPrivilege] ORDER BY [AccessDescription] DESC".
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDtxPrivilege

        Using poTraceObject As New TraceObject

            Dim dtxReply As clsDtxPrivilege
            Try

                Dim strSelect As String
                ' Text that fails validation throws before any command is built, and the generic
                ' catch below then wraps that ArgumentException.
                strSelect = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege] ORDER BY " & ValidatePrivilegeOrderBy(strOrderBy)

                Using scmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)
                        dtxReply = New clsDtxPrivilege
                        sdaDataAdaptor.Fill(dtxReply)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                poTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                poTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try

            Return dtxReply

        End Using
    End Function

    ''' <summary>
    ''' Returns every row whose columns equal all the parameter values, using equality only. With no
    ''' parameters it returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtxPrivilege

        Using poTraceObject As New TraceObject

            Dim dtxReply As clsDtxPrivilege
            Try

                Dim strSelect As String
                Dim aliConditions As New List(Of String)

                strSelect = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Strings are compared with "=" here too, so this differs from
                        ' GetDataTableLike only in how String values are matched.
                        aliConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If aliConditions.Count > 0 Then
                    strSelect &= " WHERE " & Join(aliConditions.ToArray, " AND ")
                End If

                Using scmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)
                        dtxReply = New clsDtxPrivilege
                        sdaDataAdaptor.Fill(dtxReply)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                poTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                poTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try

            Return dtxReply

        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter with a validated sort. The rows are filtered as in GetDataTable
    ''' and then ordered by strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtxPrivilege

        Using poTraceObject As New TraceObject

            Dim dtxReply As clsDtxPrivilege
            Try

                Dim strSelect As String
                Dim aliConditions As New List(Of String)

                strSelect = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        aliConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If aliConditions.Count > 0 Then
                    strSelect &= " WHERE " & Join(aliConditions.ToArray, " AND ")
                End If

                ' ORDER BY must come after the WHERE clause, so it is appended last. For example,
                ' "@AccessIsActive" = True with sort "[AccessID]" gives "...WHERE [AccessIsActive]
                ' = @AccessIsActive ORDER BY [AccessID]".
                strSelect &= " ORDER BY " & ValidatePrivilegeOrderBy(strOrderBy)

                Using scmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' Attaching the parameters after the text is complete is fine, because
                    ' SqlClient binds them by name when the command runs.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)
                        dtxReply = New clsDtxPrivilege
                        sdaDataAdaptor.Fill(dtxReply)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                poTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                poTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try

            Return dtxReply

        End Using
    End Function

    ''' <summary>
    ''' Returns every row that matches all the parameters, using LIKE for String values and "=" for
    ''' all others. An empty array returns the whole table.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtxPrivilege

        Using poTraceObject As New TraceObject

            Dim dtxReply As clsDtxPrivilege
            Try

                Dim strSelect As String
                Dim aliConditions As New List(Of String)

                strSelect = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        ' A String value with no wildcard still goes through LIKE, so "Admin"
                        ' matches only values LIKE "Admin".
                        aliConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aliConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If aliConditions.Count > 0 Then
                    strSelect &= " WHERE " & Join(aliConditions.ToArray, " AND ")
                End If

                Using scmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)
                        dtxReply = New clsDtxPrivilege
                        sdaDataAdaptor.Fill(dtxReply)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                poTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                poTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try

            Return dtxReply

        End Using
    End Function

    ''' <summary>
    ''' Applies the LIKE-style filter of GetDataTableLike and then the validated sort. It is the
    ''' only function here that both uses wildcards and sorts.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
                                                 ByVal scConnection As SqlClient.SqlConnection, _
                                                 ByVal stTransaction As SqlClient.SqlTransaction, _
                                                 ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtxPrivilege

        Using poTraceObject As New TraceObject

            Dim dtxReply As clsDtxPrivilege
            Try

                Dim strSelect As String
                Dim aliConditions As New List(Of String)

                strSelect = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        ' String values are compared with LIKE, and values of every other type
                        ' fall to the equality branch below.
                        aliConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aliConditions.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If aliConditions.Count > 0 Then
                    strSelect &= " WHERE " & Join(aliConditions.ToArray, " AND ")
                End If

                ' The sort is validated only after the conditions are built. A bad sort text
                ' therefore throws after the parameter-name checks have passed.
                strSelect &= " ORDER BY " & ValidatePrivilegeOrderBy(strOrderBy)

                Using scmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)
                        dtxReply = New clsDtxPrivilege
                        sdaDataAdaptor.Fill(dtxReply)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                poTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                poTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try

            Return dtxReply

        End Using
    End Function

    ''' <summary>
    ''' Returns a table holding every row whose PrivilegeID equals the given Guid. The table is
    ''' empty, not Nothing, when no row matches.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidPrivilegeID As System.Guid) _
                                 As clsDtxPrivilege

        Using poTraceObject As New TraceObject

            Dim dtxReply As clsDtxPrivilege
            Try

                Dim strSelect As String
                strSelect = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege] WHERE [PrivilegeID] = @PrivilegeID"

                Using scmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' The Guid is sent as a typed parameter under the name used in the fixed WHERE
                    ' text above.
                    scmCommand.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)

                    Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)
                        dtxReply = New clsDtxPrivilege
                        sdaDataAdaptor.Fill(dtxReply)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                poTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                poTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try

            Return dtxReply

        End Using
    End Function

    ''' <summary>
    ''' Gives the same result as the Guid form of GetDataTable, with the rows ordered by the
    ''' validated sort text.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidPrivilegeID As System.Guid) _
                                As clsDtxPrivilege

        Using poTraceObject As New TraceObject

            Dim dtxReply As clsDtxPrivilege
            Try

                Dim strSelect As String
                ' The WHERE clause and the ORDER BY are joined in one string, and only the sort
                ' part depends on caller text.
                strSelect = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege] WHERE [PrivilegeID] = @PrivilegeID ORDER BY " & ValidatePrivilegeOrderBy(strOrderBy)

                Using scmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)

                    Using sdaDataAdaptor As New SqlClient.SqlDataAdapter(scmCommand)
                        dtxReply = New clsDtxPrivilege
                        sdaDataAdaptor.Fill(dtxReply)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                poTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                poTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try

            Return dtxReply

        End Using
    End Function

    ''' <summary>
    ''' Screens the caller's sort text before it is pasted into ORDER BY, because a sort clause
    ''' cannot be sent as a parameter. Only letters, digits, underscores, whitespace, square
    ''' brackets, commas and dots pass. "[AccessID] DESC, [AccessDescription]" is returned
    ''' unchanged, while text with a semicolon, quote, hyphen or parenthesis throws. Null or empty
    ''' text gives (SELECT NULL), a sort in no set order.
    ''' </summary>
    Private Shared Function ValidatePrivilegeOrderBy(ByVal strOrderBy As String) As String
        ' The empty check comes first because Regex.IsMatch throws ArgumentNullException when
        ' given Nothing.
        If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
        ' The allowed pattern is kept in the shared g_strOrderByListPattern. The ArgumentException
        ' thrown here reaches the calling function's generic catch, which rewraps it as an
        ' ApplicationException.
        If Not String.IsNullOrEmpty(strOrderBy) AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' Text that passes is returned verbatim, without trimming or re-quoting, and is pasted
        ' into the query exactly as the caller wrote it.
        Return strOrderBy
    End Function

#End Region


#End Region


End Class
