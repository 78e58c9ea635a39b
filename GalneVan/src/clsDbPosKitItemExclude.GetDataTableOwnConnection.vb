' Reads rows of the PosKitItemExclude table into either a clsDtPosKitItemExclude table or a
' clsDsPosKitItemExclude set. Each call opens and disposes its own SqlConnection built from
' g_strConnectionString. The filtered overloads turn each SqlParameter's name into a column test
' and join the tests with AND, so one name chooses both the column and the placeholder; the Like
' variants use LIKE instead of = for string values. The sort variants pass the caller's text
' through CheckOrderBy and append it after any WHERE clause. Failures are handed to the trace
' object and rethrown wrapped in an ApplicationException, except ThreadAbortException, which is
' rethrown unchanged.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosKitItemExclude

#Region "Methods"

#Region "GetDataTable"

    ''' <summary>
    ''' Returns every row of the table, sorted by the checked expression. No parameters are used, so
    ''' the caller's sort text is the only part of the statement that varies.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPosKitItemExclude

        ' The trace object covers the whole call and is disposed on every exit, including when an
        ' exception leaves the Try.
        Using objTrace As New modPerformance.TraceObject()
            Try

                ' CheckOrderBy runs while the string is built, before any connection is opened, so
                ' a rejected sort never reaches the database. Its ApplicationException is caught
                ' below and wrapped, which gives a message such as
                ' "clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table
                ' "PosKitItemExclude": Invalid sort expression: X".
                Dim strSQL As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] ORDER BY " & CheckOrderBy(strOrderBy)

                ' Each call opens its own connection and shares none with other calls, so the
                ' method keeps no state between calls.
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdCommand As New SqlCommand(strSQL, cnConnection)
                        ' CommandTimeout is measured in seconds. A query still running after 60
                        ' seconds raises a SqlException, which the general catch wraps like any
                        ' other error.
                        cmdCommand.CommandTimeout = 60
                        Using adpAdapter As New SqlDataAdapter(cmdCommand)
                            Dim dtData As New clsDtPosKitItemExclude()
                            ' Fill adds one DataRow for each row in the result. An empty result
                            ' still returns an empty table, not Nothing.
                            adpAdapter.Fill(dtData)
                            ' Returning from inside the Using blocks disposes the adapter, then
                            ' the command, then the connection, so the connection is closed before
                            ' the caller receives the table.
                            Return dtData
                        End Using
                    End Using
                    cnConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException has its own handler so that it is logged and rethrown as it
                ' is, instead of being wrapped like other errors.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' The original exception is kept as InnerException, and its message is copied into
                ' the new message, so a caller that shows only Message still sees the cause.
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosKitItemExclude

        Using objTrace As New modPerformance.TraceObject()
            Try

                ' The With block makes the StringBuilder the implicit target of every .Append and
                ' of the final .ToString.
                With New System.Text.StringBuilder()
                    .Append("SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]")
                    Dim lstSQL As New List(Of String)()
                    For Each spParam As SqlParameter In aspParams
                        ' A name without a leading @ could not act as the SQL placeholder, so it
                        ' is rejected before any SQL is sent. This exception is also caught and
                        ' wrapped below.
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If
                        ' The parameter name, with @ removed, becomes the bracketed column name,
                        ' so it must match a PosKitItemExclude column or SQL Server reports an
                        ' invalid column. Trim removes @ from both ends, so "@ProductCode" gives
                        ' [ProductCode] = @ProductCode.
                        lstSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    Next
                    ' WHERE is left out when the list is empty, which keeps the statement valid
                    ' for a call with no parameters.
                    If lstSQL.Count > 0 Then
                        .Append(" WHERE " & Join(lstSQL.ToArray(), " AND "))
                    End If
                    Using cnConnection As New SqlConnection(g_strConnectionString)
                        cnConnection.Open()
                        ' .ToString is read only here, after the WHERE clause is complete, so the
                        ' command receives the finished statement.
                        Using cmdCommand As New SqlCommand(.ToString, cnConnection)
                            cmdCommand.CommandTimeout = 60
                            ' The caller's SqlParameter objects are attached as they are, so
                            ' values travel as parameters and never enter the SQL text. A
                            ' SqlParameter can belong to only one parameter collection, so each
                            ' call needs fresh parameter objects.
                            cmdCommand.Parameters.AddRange(aspParams)
                            Using adpAdapter As New SqlDataAdapter(cmdCommand)
                                Dim dtData As New clsDtPosKitItemExclude()
                                adpAdapter.Fill(dtData)
                                Return dtData
                            End Using
                        End Using
                        cnConnection.Close()
                    End Using
                End With

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Every GetDataTable variant uses this same message prefix, including the Sort and
                ' Like ones.
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Uses the same exact-match filter as GetDataTable(ParamArray) and adds an ORDER BY. The sort
    ''' string comes first because a ParamArray must be the last parameter.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosKitItemExclude

        Using objTrace As New modPerformance.TraceObject()
            Try

                With New System.Text.StringBuilder()
                    .Append("SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]")
                    Dim lstSQL As New List(Of String)()
                    For Each spParam As SqlParameter In aspParams
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If
                        lstSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    Next
                    If lstSQL.Count > 0 Then
                        .Append(" WHERE " & Join(lstSQL.ToArray(), " AND "))
                    End If
                    ' ORDER BY is appended after the WHERE clause because SQL requires that order.
                    ' An empty sort string here becomes ORDER BY (SELECT NULL).
                    .Append(" ORDER BY " & CheckOrderBy(strOrderBy))
                    Using cnConnection As New SqlConnection(g_strConnectionString)
                        cnConnection.Open()
                        Using cmdCommand As New SqlCommand(.ToString, cnConnection)
                            cmdCommand.CommandTimeout = 60
                            cmdCommand.Parameters.AddRange(aspParams)
                            Using adpAdapter As New SqlDataAdapter(cmdCommand)
                                Dim dtData As New clsDtPosKitItemExclude()
                                adpAdapter.Fill(dtData)
                                Return dtData
                            End Using
                        End Using
                        cnConnection.Close()
                    End Using
                End With

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosKitItemExclude

        Using objTrace As New modPerformance.TraceObject()
            Try

                With New System.Text.StringBuilder()
                    .Append("SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]")
                    Dim lstSQL As New List(Of String)()
                    For Each spParam As SqlParameter In aspParams
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If
                        ' The choice depends on the runtime type of Value. Guid, Boolean, date and
                        ' other non-string values fall to the = branch.
                        If TypeOf spParam.Value Is String Then
                            lstSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                        Else
                            lstSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                        End If
                    Next
                    If lstSQL.Count > 0 Then
                        .Append(" WHERE " & Join(lstSQL.ToArray(), " AND "))
                    End If
                    Using cnConnection As New SqlConnection(g_strConnectionString)
                        cnConnection.Open()
                        Using cmdCommand As New SqlCommand(.ToString, cnConnection)
                            cmdCommand.CommandTimeout = 60
                            cmdCommand.Parameters.AddRange(aspParams)
                            Using adpAdapter As New SqlDataAdapter(cmdCommand)
                                Dim dtData As New clsDtPosKitItemExclude()
                                adpAdapter.Fill(dtData)
                                Return dtData
                            End Using
                        End Using
                        cnConnection.Close()
                    End Using
                End With

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' LIKE queries also report the GetDataTable prefix, so the message alone does not
                ' show which overload failed.
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Combines the LIKE filter of GetDataTableLike with the checked sort of GetDataTableSort. All
    ''' tests are joined with AND, so each extra parameter can only narrow the result.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosKitItemExclude

        Using objTrace As New modPerformance.TraceObject()
            Try

                With New System.Text.StringBuilder()
                    .Append("SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]")
                    Dim lstSQL As New List(Of String)()
                    For Each spParam As SqlParameter In aspParams
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If
                        If TypeOf spParam.Value Is String Then
                            lstSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                        Else
                            lstSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                        End If
                    Next
                    If lstSQL.Count > 0 Then
                        .Append(" WHERE " & Join(lstSQL.ToArray(), " AND "))
                    End If
                    ' The sort text is concatenated into the SQL rather than passed as a
                    ' parameter, which is why it goes through CheckOrderBy first.
                    .Append(" ORDER BY " & CheckOrderBy(strOrderBy))
                    Using cnConnection As New SqlConnection(g_strConnectionString)
                        cnConnection.Open()
                        Using cmdCommand As New SqlCommand(.ToString, cnConnection)
                            cmdCommand.CommandTimeout = 60
                            cmdCommand.Parameters.AddRange(aspParams)
                            Using adpAdapter As New SqlDataAdapter(cmdCommand)
                                Dim dtData As New clsDtPosKitItemExclude()
                                adpAdapter.Fill(dtData)
                                Return dtData
                            End Using
                        End Using
                        cnConnection.Close()
                    End Using
                End With

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Function
#End Region

#Region "GetDataTable By Primary Key"

    ''' <summary>
    ''' Looks up rows by PosKitItemExcludeID. The returned table has no rows when no row carries
    ''' that GUID.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal guidPosKitItemExcludeID As System.Guid) As clsDtPosKitItemExclude

        Using objTrace As New modPerformance.TraceObject()
            Try

                Dim strSQL As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdCommand As New SqlCommand(strSQL, cnConnection)
                        cmdCommand.CommandTimeout = 60
                        ' AddWithValue infers the type from the Guid, so the value is sent as
                        ' uniqueidentifier. The name must match the @PosKitItemExcludeID
                        ' placeholder in strSQL.
                        cmdCommand.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)
                        Using adpAdapter As New SqlDataAdapter(cmdCommand)
                            Dim dtData As New clsDtPosKitItemExclude()
                            adpAdapter.Fill(dtData)
                            Return dtData
                        End Using
                    End Using
                    cnConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Performs the same ID lookup as GetDataTable(Guid), with a checked ORDER BY appended after
    ''' the WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal guidPosKitItemExcludeID As System.Guid) As clsDtPosKitItemExclude

        Using objTrace As New modPerformance.TraceObject()
            Try

                ' The ID is passed as a parameter, but the sort text is joined into the string, so
                ' only the sort depends on CheckOrderBy.
                Dim strSQL As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID ORDER BY " & CheckOrderBy(strOrderBy)

                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdCommand As New SqlCommand(strSQL, cnConnection)
                        cmdCommand.CommandTimeout = 60
                        cmdCommand.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)
                        Using adpAdapter As New SqlDataAdapter(cmdCommand)
                            Dim dtData As New clsDtPosKitItemExclude()
                            adpAdapter.Fill(dtData)
                            Return dtData
                        End Using
                    End Using
                    cnConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Function
#End Region

#Region "GetDataSet"

    ''' <summary>
    ''' Fills a typed DataSet rather than a single table, with every row of PosKitItemExclude and no
    ''' filter or sort.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsPosKitItemExclude

        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdCommand As New SqlCommand(strSQL, cnConnection)
                        cmdCommand.CommandTimeout = 60
                        Using adpAdapter As New SqlDataAdapter(cmdCommand)
                            Dim dsPosKitItemExclude As New clsDsPosKitItemExclude()
                            ' The rows go into the set's table named PosKitItemExclude. Fill
                            ' creates a table with that name if the set has none.
                            adpAdapter.Fill(dsPosKitItemExclude, "PosKitItemExclude")
                            Return dsPosKitItemExclude
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' GetDataSet variants use their own prefix, so a logged message shows whether a
                ' table or a set was requested.
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Loads the whole table into the dataset, ordered by the checked sort expression.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPosKitItemExclude

        Using objTrace As New modPerformance.TraceObject()
            Try
                Dim strSQL As String = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] ORDER BY " & CheckOrderBy(strOrderBy)
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdCommand As New SqlCommand(strSQL, cnConnection)
                        cmdCommand.CommandTimeout = 60
                        Using adpAdapter As New SqlDataAdapter(cmdCommand)
                            Dim dsPosKitItemExclude As New clsDsPosKitItemExclude()
                            adpAdapter.Fill(dsPosKitItemExclude, "PosKitItemExclude")
                            Return dsPosKitItemExclude
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Builds the exact-match filter the same way as GetDataTable(ParamArray), but the rows land in
    ''' the dataset's PosKitItemExclude table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosKitItemExclude

        Using objTrace As New modPerformance.TraceObject()
            Try
                With New System.Text.StringBuilder()
                    .Append("SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]")
                    Dim lstSQL As New List(Of String)()
                    For Each spParam As SqlParameter In aspParams
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If
                        lstSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    Next
                    If lstSQL.Count > 0 Then
                        .Append(" WHERE " & Join(lstSQL.ToArray(), " AND "))
                    End If
                    Using cnConnection As New SqlConnection(g_strConnectionString)
                        cnConnection.Open()
                        Using cmdCommand As New SqlCommand(.ToString, cnConnection)
                            cmdCommand.CommandTimeout = 60
                            cmdCommand.Parameters.AddRange(aspParams)
                            Using adpAdapter As New SqlDataAdapter(cmdCommand)
                                Dim dsPosKitItemExclude As New clsDsPosKitItemExclude()
                                adpAdapter.Fill(dsPosKitItemExclude, "PosKitItemExclude")
                                Return dsPosKitItemExclude
                            End Using
                        End Using
                        cnConnection.Close()
                    End Using
                End With
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Applies the exact-match filter and the checked sort, and returns the dataset. WHERE is
    ''' placed before ORDER BY, as in the table version.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosKitItemExclude

        Using objTrace As New modPerformance.TraceObject()
            Try
                With New System.Text.StringBuilder()
                    .Append("SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]")
                    Dim lstSQL As New List(Of String)()
                    For Each spParam As SqlParameter In aspParams
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If
                        lstSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    Next
                    If lstSQL.Count > 0 Then
                        .Append(" WHERE " & Join(lstSQL.ToArray(), " AND "))
                    End If
                    .Append(" ORDER BY " & CheckOrderBy(strOrderBy))
                    Using cnConnection As New SqlConnection(g_strConnectionString)
                        cnConnection.Open()
                        Using cmdCommand As New SqlCommand(.ToString, cnConnection)
                            cmdCommand.CommandTimeout = 60
                            cmdCommand.Parameters.AddRange(aspParams)
                            Using adpAdapter As New SqlDataAdapter(cmdCommand)
                                Dim dsPosKitItemExclude As New clsDsPosKitItemExclude()
                                adpAdapter.Fill(dsPosKitItemExclude, "PosKitItemExclude")
                                Return dsPosKitItemExclude
                            End Using
                        End Using
                        cnConnection.Close()
                    End Using
                End With
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Uses LIKE for string values and = for all others, as GetDataTableLike does, and returns the
    ''' dataset.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosKitItemExclude

        Using objTrace As New modPerformance.TraceObject()
            Try
                With New System.Text.StringBuilder()
                    .Append("SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]")
                    Dim lstSQL As New List(Of String)()
                    For Each spParam As SqlParameter In aspParams
                        If Not spParam.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If
                        ' A string value with no wildcard still goes through LIKE, so characters
                        ' such as % or _ inside a product code act as wildcards.
                        If TypeOf spParam.Value Is String Then
                            lstSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                        Else
                            lstSQL.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                        End If
                    Next
                    If lstSQL.Count > 0 Then
                        .Append(" WHERE " & Join(lstSQL.ToArray(), " AND "))
                    End If
                    Using cnConnection As New SqlConnection(g_strConnectionString)
                        cnConnection.Open()
                        Using cmdCommand As New SqlCommand(.ToString, cnConnection)
                            cmdCommand.CommandTimeout = 60
                            cmdCommand.Parameters.AddRange(aspParams)
                            Using adpAdapter As New SqlDataAdapter(cmdCommand)
                                Dim dsPosKitItemExclude As New clsDsPosKitItemExclude()
                                adpAdapter.Fill(dsPosKitItemExclude, "PosKitItemExclude")
                                Return dsPosKitItemExclude
                            End Using
                        End Using
                        cnConnection.Close()
                    End Using
                End With
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Function
#End Region

#Region "Sort Expression"

    ''' <summary>
    ''' Checks a sort expression supplied by the caller before it is joined into ORDER BY.
    ''' Column names cannot be sent as SqlParameters, so this character and term check is the only filter
    ''' applied to that text. Nothing or an empty string gives (SELECT NULL), a sort in no set order;
    ''' other input either comes back unchanged or an ApplicationException is thrown.
    ''' </summary>
    Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
        ' Callers always write " ORDER BY " before this result, so an empty request still needs an
        ' expression. A subquery is used because SQL Server refuses a bare constant in ORDER BY.
        If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
        If strOrderBy IsNot Nothing Then
            ' The first pass allows only letters, digits, space, underscore, square brackets,
            ' comma and dot, so any quote, semicolon, dash or parenthesis throws at once.
            ' Char.IsLetterOrDigit also accepts non-Latin letters and digits.
            For Each chrChar As Char In strOrderBy
                If Not (Char.IsLetterOrDigit(chrChar) OrElse " _[],.".IndexOf(chrChar) >= 0) Then
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If
            Next
            ' Each comma-separated term must be one column name, optionally qualified, and
            ' optionally followed by ASC or DESC.
            If strOrderBy.Length > 0 Then
                ' Splitting on commas lets each term be checked on its own. "ProductCode DESC,
                ' [PosKitItemID]" gives two terms that both match, while "ProductCode," leaves an
                ' empty last term that fails the pattern and throws.
                For Each strTerm As String In strOrderBy.Split(","c)
                    ' The pattern accepts a bare word or a bracketed name that may contain spaces,
                    ' any number of parts joined by dots, and one optional ASC or DESC in any
                    ' case. "[Product Code] desc" passes, but "ProductCode ASC DESC" fails because
                    ' there is no place for a second direction word.
                    If Not Regex.IsMatch(strTerm, "^\s*(\[[\w ]+\]|\w+)(\.(\[[\w ]+\]|\w+))*(\s+(ASC|DESC))?\s*$", RegexOptions.IgnoreCase) Then
                        Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                    End If
                Next
            End If
        End If
        ' A valid expression is returned exactly as given, including any surrounding spaces, for
        ' the caller to append after ORDER BY.
        Return strOrderBy
    End Function
#End Region

#End Region

End Class
