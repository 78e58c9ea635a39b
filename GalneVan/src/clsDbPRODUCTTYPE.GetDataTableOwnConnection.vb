' Reads rows of the PRODUCTTYPE table into the typed row, table and dataset classes
' clsDrPRODUCTTYPE, clsDtPRODUCTTYPE and clsDsPRODUCTTYPE, and every query selects the same five
' columns. Each method builds its SELECT text, adds a WHERE clause taken from SqlParameter names
' or from a single ID where it has one, and may append an ORDER BY clause supplied by the caller.
' It then opens its own SqlConnection from g_strConnectionString, fills through a SqlDataAdapter
' and closes the connection before returning, so no connection or command outlives a call. Every
' method runs inside a TraceObject scope and hands any exception to it; a ThreadAbortException is
' rethrown unchanged, and any other failure is wrapped in an ApplicationException that keeps the
' original as InnerException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCTTYPE

    ''' <summary>
    ''' Returns the first row whose columns equal all the given parameters, or Nothing when no row
    ''' matches. Each parameter's name minus its '@' must be a PRODUCTTYPE column name, because that
    ''' name becomes the column in the WHERE clause. With no parameters there is no WHERE clause,
    ''' and the first row of the whole table is returned.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE
        Using objTraceObject As New TraceObject
            Dim drData As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE = Nothing
            Try
                Dim strSQL As String = "", aspParam As SqlParameter, aspParamList As New List(Of String)

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                ' Turns each parameter into one equality test on the column of the same name. For
                ' example, @fldProductTypeActive and @fldProductTypeOrder give "WHERE
                ' [fldProductTypeActive] = @fldProductTypeActive AND [fldProductTypeOrder] =
                ' @fldProductTypeOrder".
                For Each aspParam In aspParams
                    ' The name must start with '@' because the same text is used both as the SQL
                    ' placeholder and, once trimmed, as the column name. This exception is raised
                    ' inside the Try block, so the caller receives it wrapped by the general Catch
                    ' below.
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' Trim removes '@' characters from both ends of the name, so
                    ' "@fldProductTypeID" yields the column text "[fldProductTypeID]".
                    aspParamList.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                Next

                ' Conditions are joined with AND, so a row must satisfy every parameter. An empty
                ' list leaves the statement unfiltered.
                If aspParamList.Count > 0 Then strSQL += " WHERE " & Join(aspParamList.ToArray, " AND ")

                ' A fresh connection is opened for this call alone and is disposed by the Using
                ' block, even when Fill throws.
                Using sqlConnection As New SqlConnection(g_strConnectionString)
                    sqlConnection.Open()

                    Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
                        ' The command gets five seconds instead of the SqlCommand default of
                        ' thirty. A query that runs longer raises a SqlException, which reaches
                        ' the caller as a wrapped ApplicationException.
                        sqlCommand.CommandTimeout = 5
                        ' The caller's parameter objects are attached to this command as they are,
                        ' supplying the values for the placeholders built above. A SqlParameter
                        ' can belong to only one command's collection at a time, so passing an
                        ' instance already attached elsewhere makes AddRange throw.
                        sqlCommand.Parameters.AddRange(aspParams)

                        Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                            Using dtData As New clsDtPRODUCTTYPE
                                sqlDataAdapter.Fill(dtData)
                                ' Only the first filled row is kept. The SELECT has no ORDER BY,
                                ' so when several rows match, which one comes first is left to the
                                ' server.
                                If dtData.Rows.Count > 0 Then drData = dtData.Rows(0)
                            End Using
                        End Using
                    End Using

                    ' Closing explicitly returns the connection before the Using block ends. On
                    ' the exception path, the Using disposal closes it instead.
                    sqlConnection.Close()
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                objTraceObject.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                objTraceObject.Exception(eException)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataRow: Error retrieving data from table ""PRODUCTTYPE"": " & eException.Message, eException)
            End Try
            Return drData
        End Using
    End Function

    ''' <summary>
    ''' Works like the parameter-array GetDataRow, except that string-valued parameters are matched
    ''' with LIKE. The caller puts any wildcards such as '%' or '_' into the value itself. It still
    ''' returns the first filled row or Nothing.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE
        Using objTraceObject As New TraceObject
            Dim drData As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE = Nothing
            Try
                Dim strSQL As String = "", aspParam As SqlParameter, aspParamList As New List(Of String)

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' The comparison is chosen by the runtime type of Value. A String such as
                    ' "Box%" on @fldProductTypeDescription gives "[fldProductTypeDescription] LIKE
                    ' @fldProductTypeDescription". A Boolean, an Integer, Nothing or DBNull is not
                    ' a String, so those get "=".
                    If TypeOf aspParam.Value Is String Then
                        aspParamList.Add("[" & aspParam.ParameterName.Trim("@") & "] LIKE " & aspParam.ParameterName)
                    Else
                        aspParamList.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                    End If
                Next

                If aspParamList.Count > 0 Then strSQL += " WHERE " & Join(aspParamList.ToArray, " AND ")

                Using sqlConnection As New SqlConnection(g_strConnectionString)
                    sqlConnection.Open()

                    Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 5
                        sqlCommand.Parameters.AddRange(aspParams)

                        Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                            Using dtData As New clsDtPRODUCTTYPE
                                sqlDataAdapter.Fill(dtData)
                                ' As in GetDataRow, a match on several rows keeps whichever one
                                ' the server returned first.
                                If dtData.Rows.Count > 0 Then drData = dtData.Rows(0)
                            End Using
                        End Using
                    End Using

                    sqlConnection.Close()
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                objTraceObject.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                objTraceObject.Exception(eException)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataRow: Error retrieving data from table ""PRODUCTTYPE"": " & eException.Message, eException)
            End Try
            Return drData
        End Using
    End Function

    ''' <summary>
    ''' Looks up a single product type by fldProductTypeID and returns its row, or Nothing when no
    ''' row has that ID.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal intfldProductTypeID As Integer) As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE
        Using objTraceObject As New TraceObject
            Dim drData As clsDbPRODUCTTYPE.clsDrPRODUCTTYPE = Nothing
            Try
                Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE] WHERE [fldProductTypeID] = @fldProductTypeID"

                Using sqlConnection As New SqlConnection(g_strConnectionString)
                    sqlConnection.Open()

                    Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 5
                        ' AddWithValue infers the SQL parameter type from the Integer argument.
                        ' The name "@fldProductTypeID" must match the placeholder in the SQL text
                        ' above.
                        sqlCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)

                        Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                            Using dtData As New clsDtPRODUCTTYPE
                                sqlDataAdapter.Fill(dtData)
                                If dtData.Rows.Count > 0 Then drData = dtData.Rows(0)
                            End Using
                        End Using
                    End Using

                    sqlConnection.Close()
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                objTraceObject.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                objTraceObject.Exception(eException)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataRow: Error retrieving data from table ""PRODUCTTYPE"": " & eException.Message, eException)
            End Try
            Return drData
        End Using
    End Function

    ''' <summary>
    ''' Returns every row of PRODUCTTYPE, in whatever order the server produces. When the table has
    ''' no rows, the result is an empty clsDtPRODUCTTYPE, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
        Using objTraceObject As New TraceObject
            Dim dtData As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
            Try
                Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                Using sqlConnection As New SqlConnection(g_strConnectionString)
                    sqlConnection.Open()

                    Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 5

                        Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                            ' Unlike the row methods, the table is created outside any Using
                            ' block, so it stays live and is handed to the caller.
                            dtData = New clsDtPRODUCTTYPE
                            sqlDataAdapter.Fill(dtData)
                        End Using
                    End Using

                    sqlConnection.Close()
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                objTraceObject.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                objTraceObject.Exception(eException)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & eException.Message, eException)
            End Try
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Returns every row, ordered by strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
        Using objTraceObject As New TraceObject
            Dim dtData As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
            Try
                ' strOrderBy is appended to the SQL as it is, so it must be a valid ORDER BY list
                ' such as "[fldProductTypeOrder], [fldProductTypeDescription] DESC". An empty
                ' string leaves a bare ORDER BY, which SQL Server rejects, and the caller then
                ' gets a wrapped ApplicationException.
                Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE] ORDER BY " & strOrderBy

                Using sqlConnection As New SqlConnection(g_strConnectionString)
                    sqlConnection.Open()

                    Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 5

                        Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                            dtData = New clsDtPRODUCTTYPE
                            sqlDataAdapter.Fill(dtData)
                        End Using
                    End Using

                    sqlConnection.Close()
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                objTraceObject.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                objTraceObject.Exception(eException)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & eException.Message, eException)
            End Try
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows whose columns equal every given parameter, building the same AND-joined
    ''' WHERE clause as the parameter-array GetDataRow. A call with no arguments binds to the
    ''' parameterless GetDataTable instead, and the result is the same unfiltered table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
        Using objTraceObject As New TraceObject
            Dim dtData As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
            Try
                Dim strSQL As String = "", aspParam As SqlParameter, aspParamList As New List(Of String)

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    aspParamList.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                Next

                If aspParamList.Count > 0 Then strSQL += " WHERE " & Join(aspParamList.ToArray, " AND ")

                Using sqlConnection As New SqlConnection(g_strConnectionString)
                    sqlConnection.Open()

                    Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 5
                        ' The parameter objects become owned by this command's collection for the
                        ' duration of the fill.
                        sqlCommand.Parameters.AddRange(aspParams)

                        Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                            dtData = New clsDtPRODUCTTYPE
                            ' An empty result is still a table with zero rows.
                            sqlDataAdapter.Fill(dtData)
                        End Using
                    End Using

                    sqlConnection.Close()
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                objTraceObject.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                objTraceObject.Exception(eException)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & eException.Message, eException)
            End Try
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter of the parameter-array GetDataTable with a caller-supplied
    ''' ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
        Using objTraceObject As New TraceObject
            Dim dtData As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
            Try
                Dim strSQL As String = "", aspParam As SqlParameter, aspParamList As New List(Of String)

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    aspParamList.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                Next

                If aspParamList.Count > 0 Then strSQL += " WHERE " & Join(aspParamList.ToArray, " AND ")
                ' ORDER BY is appended whether or not a WHERE clause was added, and it must come
                ' after it. With no parameters the text is "... FROM [PRODUCTTYPE] ORDER BY "
                ' followed by strOrderBy.
                strSQL += " ORDER BY " & strOrderBy

                Using sqlConnection As New SqlConnection(g_strConnectionString)
                    sqlConnection.Open()

                    Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 5
                        sqlCommand.Parameters.AddRange(aspParams)

                        Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                            dtData = New clsDtPRODUCTTYPE
                            sqlDataAdapter.Fill(dtData)
                        End Using
                    End Using

                    sqlConnection.Close()
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                objTraceObject.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                objTraceObject.Exception(eException)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & eException.Message, eException)
            End Try
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Returns all matching rows. String parameters are matched with LIKE and all other values with
    ''' "=", and the conditions are joined with AND.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
        Using objTraceObject As New TraceObject
            Dim dtData As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
            Try
                Dim strSQL As String = "", aspParam As SqlParameter, aspParamList As New List(Of String)

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' For example, @fldProductTypeDescription = "%Box%" together with
                    ' @fldProductTypeActive = True gives "[fldProductTypeDescription] LIKE
                    ' @fldProductTypeDescription AND [fldProductTypeActive] =
                    ' @fldProductTypeActive".
                    If TypeOf aspParam.Value Is String Then
                        aspParamList.Add("[" & aspParam.ParameterName.Trim("@") & "] LIKE " & aspParam.ParameterName)
                    Else
                        aspParamList.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                    End If
                Next

                If aspParamList.Count > 0 Then strSQL += " WHERE " & Join(aspParamList.ToArray, " AND ")

                Using sqlConnection As New SqlConnection(g_strConnectionString)
                    sqlConnection.Open()

                    Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 5
                        sqlCommand.Parameters.AddRange(aspParams)

                        Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                            dtData = New clsDtPRODUCTTYPE
                            ' Rows are filled into a new table, which is returned to the caller
                            ' undisposed.
                            sqlDataAdapter.Fill(dtData)
                        End Using
                    End Using

                    sqlConnection.Close()
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                objTraceObject.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                objTraceObject.Exception(eException)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & eException.Message, eException)
            End Try
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Same filter as GetDataTableLike, followed by the caller's ORDER BY text.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
        Using objTraceObject As New TraceObject
            Dim dtData As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
            Try
                Dim strSQL As String = "", aspParam As SqlParameter, aspParamList As New List(Of String)

                strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' A string without wildcards still goes through LIKE, so characters such as
                    ' '%', '_' or '[' inside it act as patterns, not as literal text.
                    If TypeOf aspParam.Value Is String Then
                        aspParamList.Add("[" & aspParam.ParameterName.Trim("@") & "] LIKE " & aspParam.ParameterName)
                    Else
                        aspParamList.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                    End If
                Next

                If aspParamList.Count > 0 Then strSQL += " WHERE " & Join(aspParamList.ToArray, " AND ")
                ' The sort clause goes last, after any WHERE clause, exactly as in the non-LIKE
                ' sorted overload.
                strSQL += " ORDER BY " & strOrderBy

                Using sqlConnection As New SqlConnection(g_strConnectionString)
                    sqlConnection.Open()

                    Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 5
                        sqlCommand.Parameters.AddRange(aspParams)

                        Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                            dtData = New clsDtPRODUCTTYPE
                            sqlDataAdapter.Fill(dtData)
                        End Using
                    End Using

                    sqlConnection.Close()
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                objTraceObject.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                objTraceObject.Exception(eException)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & eException.Message, eException)
            End Try
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Returns a table holding the rows whose fldProductTypeID equals the argument, or an empty
    ''' table when none do. It runs the same query as GetDataRow(Integer) but keeps every filled
    ''' row.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal intfldProductTypeID As Integer) As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
        Using objTraceObject As New TraceObject
            Dim dtData As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
            Try
                Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE] WHERE [fldProductTypeID] = @fldProductTypeID"

                Using sqlConnection As New SqlConnection(g_strConnectionString)
                    sqlConnection.Open()

                    Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 5
                        ' The placeholder value is bound by name, so the literal
                        ' "@fldProductTypeID" here and in the SQL text must stay identical.
                        sqlCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)

                        Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                            dtData = New clsDtPRODUCTTYPE
                            sqlDataAdapter.Fill(dtData)
                        End Using
                    End Using

                    sqlConnection.Close()
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                objTraceObject.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                objTraceObject.Exception(eException)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & eException.Message, eException)
            End Try
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Filters by ID like GetDataTable(Integer) and orders the result by strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal intfldProductTypeID As Integer) As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
        Using objTraceObject As New TraceObject
            Dim dtData As clsDbPRODUCTTYPE.clsDtPRODUCTTYPE
            Try
                ' The ORDER BY text is concatenated after the fixed WHERE clause, so strOrderBy
                ' must hold only a sort list, not another WHERE condition.
                Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE] WHERE [fldProductTypeID] = @fldProductTypeID ORDER BY " & strOrderBy

                Using sqlConnection As New SqlConnection(g_strConnectionString)
                    sqlConnection.Open()

                    Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 5
                        sqlCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)

                        Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                            dtData = New clsDtPRODUCTTYPE
                            sqlDataAdapter.Fill(dtData)
                        End Using
                    End Using

                    sqlConnection.Close()
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                objTraceObject.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                objTraceObject.Exception(eException)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataTable: Error retrieving data from table ""PRODUCTTYPE"": " & eException.Message, eException)
            End Try
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Fills a new clsDsPRODUCTTYPE with every row of the table, in the server's order, and returns
    ''' the dataset.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsPRODUCTTYPE
        Using objTraceObject As New TraceObject
            Dim dsData As clsDsPRODUCTTYPE
            Try
                Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE]"

                Using sqlConnection As New SqlConnection(g_strConnectionString)
                    sqlConnection.Open()

                    Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 5

                        Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                            dsData = New clsDsPRODUCTTYPE
                            ' Rows go into the dataset table named "PRODUCTTYPE". Fill uses an
                            ' existing table of that name or creates one, so callers find the rows
                            ' under that name.
                            sqlDataAdapter.Fill(dsData, "PRODUCTTYPE")
                        End Using
                    End Using

                    sqlConnection.Close()
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                objTraceObject.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                objTraceObject.Exception(eException)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & eException.Message, eException)
            End Try
            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Same as GetDataSet, but the rows are ordered by strOrderBy, which is appended to the SQL as
    ''' it is.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPRODUCTTYPE
        Using objTraceObject As New TraceObject
            Dim dsData As clsDsPRODUCTTYPE
            Try
                Dim strSQL As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp] FROM [PRODUCTTYPE] ORDER BY " & strOrderBy

                Using sqlConnection As New SqlConnection(g_strConnectionString)
                    sqlConnection.Open()

                    Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 5

                        Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                            dsData = New clsDsPRODUCTTYPE
                            ' As in GetDataSet, the target table name "PRODUCTTYPE" decides where
                            ' callers find the rows inside the dataset.
                            sqlDataAdapter.Fill(dsData, "PRODUCTTYPE")
                        End Using
                    End Using

                    ' The connection closes before the dataset is returned. The filled data does
                    ' not depend on it, and the caller can use the dataset after this method ends.
                    sqlConnection.Close()
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                objTraceObject.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                objTraceObject.Exception(eException)
                Throw New ApplicationException("clsDbPRODUCTTYPE.GetDataSet: Error retrieving data from table ""PRODUCTTYPE"": " & eException.Message, eException)
            End Try
            Return dsData
        End Using
    End Function

End Class
