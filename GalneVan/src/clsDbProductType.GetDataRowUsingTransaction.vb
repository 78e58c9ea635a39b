' Reads rows of the ProductType table through SqlClient and returns them as a dataset, a data
' table or a single row. Each method builds the same six-column SELECT. It may add a WHERE clause,
' either on fldProductTypeID or built from caller-supplied parameters whose names double as column
' names, and it may append caller-supplied ORDER BY text. The dataset methods run their command
' with no transaction; the data-table and data-row methods attach the given one. All of them use a
' 60-second timeout and the same failure path: the trace object records the exception, a thread
' abort is rethrown as is, and anything else is wrapped in an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductType

    ''' <summary>
    ''' Filters on whatever parameters the caller passes and sorts by strOrderBy, then fills a new
    ''' dataset. No transaction is attached to the command, so SqlClient refuses to run it on a
    ''' connection that has a pending local transaction; use the data-table methods in that case.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams As SqlParameter()) As clsDsProductType
        ' The trace object wraps the whole Try, so it is disposed on every exit, including the
        ' rethrows in both Catch blocks.
        Using mtTrace As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim clsParts As New List(Of String)

                strSql = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], " _
                    & "[fldProductTypeIsSubOp], [ProductExoGroupID] " _
                    & "FROM [ProductType]"

                ' Add where clause for each column having a parameter
                For Each spParameter As SqlParameter In aspParams
                    ' The name check runs before any database work. A name such as
                    ' "fldProductTypeActive" without '@' throws here, and because this is inside
                    ' the Try, the general Catch wraps it once more, so the caller gets an
                    ' ApplicationException whose InnerException is this one.
                    If Not (spParameter.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    ' The test is on the value's runtime type, not on the column. A String value
                    ' gets LIKE, so % and _ inside it act as wildcards. Any other value, such as
                    ' an Integer or Boolean, gets =. For example, @fldProductTypeDescription
                    ' holding "Pal%" yields "[fldProductTypeDescription] LIKE
                    ' @fldProductTypeDescription".
                    If TypeOf spParameter.Value Is String Then
                        ' The column name is the parameter name with '@' trimmed from both ends,
                        ' so it must match a ProductType column exactly. Only the name enters the
                        ' SQL text; the value travels as a parameter.
                        clsParts.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
                    Else
                        clsParts.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
                    End If
                Next
                ' Conditions are joined with AND, so a row must satisfy every one. Two parameters
                ' give " WHERE [a] LIKE @a AND [b] = @b". An empty ParamArray adds no WHERE at
                ' all, and every row is read.
                If clsParts.Count > 0 Then strSql &= " WHERE " & Join(clsParts.ToArray, " AND ")

                ' strOrderBy is inserted as written, for example
                ' "[fldProductTypeOrder], [fldProductTypeDescription]".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The command uses the caller's connection. Fill opens it if it is closed and
                ' closes it again afterwards, and it leaves an already open connection open.
                Using sqCommand As New SqlCommand(strSql, scConnection)
                    ' The timeout is in seconds. It applies to executing this one query, not to
                    ' opening the connection.
                    sqCommand.CommandTimeout = 60
                    ' AddRange puts the caller's own SqlParameter objects into this command. A
                    ' SqlParameter can belong to only one parameter collection, so each call needs
                    ' parameter objects that have not already been added to another command.
                    sqCommand.Parameters.AddRange(aspParams)
                    Using sdAdapter As New SqlDataAdapter(sqCommand)
                        ' The dataset is created just before Fill, which loads the rows into its
                        ' "ProductType" table. A query that matches nothing still returns the
                        ' dataset, with no rows in that table.
                        GetDataSetLikeSort = New clsDsProductType
                        sdAdapter.Fill(GetDataSetLikeSort, "ProductType")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' This Catch comes first because clauses are matched in order and the general
                ' Exception clause below would otherwise wrap the abort. The bare Throw keeps the
                ' original exception and stack.
                mtTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtTrace.Exception(ex)
                ' The wrapper's message is the fixed prefix plus the original message, and the
                ' original exception stays reachable as InnerException.
                Throw New ApplicationException("clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads the rows whose fldProductTypeID equals the given id into a new dataset, with no
    ''' transaction and no sort.
    ''' </summary>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, intfldProductTypeID As Integer) As clsDsProductType
        Using mtTrace As New modPerformance.TraceObject
            Try
                Dim strSql As String
                strSql = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], " _
                    & "[fldProductTypeIsSubOp], [ProductExoGroupID] " _
                    & "FROM [ProductType] " _
                    & "WHERE [fldProductTypeID] = @fldProductTypeID"

                Using sqCommand As New SqlCommand(strSql, scConnection)
                    sqCommand.CommandTimeout = 60
                    ' AddWithValue with an Integer sends the value as SQL int. An id with no row
                    ' returns the dataset with an empty "ProductType" table rather than Nothing.
                    sqCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                    Using sdAdapter As New SqlDataAdapter(sqCommand)
                        GetDataSet = New clsDsProductType
                        sdAdapter.Fill(GetDataSet, "ProductType")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mtTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtTrace.Exception(ex)
                ' The same wrap-and-rethrow path as GetDataSetLikeSort, after the trace object has
                ' recorded the exception.
                Throw New ApplicationException("clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Uses the same id filter as GetDataSet, with strOrderBy appended as written.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, intfldProductTypeID As Integer) As clsDsProductType
        Using mtTrace As New modPerformance.TraceObject
            Try
                Dim strSql As String
                ' ORDER BY is always appended, so it needs an expression. When strOrderBy is
                ' Nothing or "", the constant subquery (SELECT NULL) fills that place; SQL Server
                ' accepts it and applies no particular order. Otherwise the text follows the id
                ' filter unchanged, for example "WHERE [fldProductTypeID] = @fldProductTypeID
                ' ORDER BY [fldProductTypeOrder]".
                strSql = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], " _
                    & "[fldProductTypeIsSubOp], [ProductExoGroupID] " _
                    & "FROM [ProductType] " _
                    & "WHERE [fldProductTypeID] = @fldProductTypeID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using sqCommand As New SqlCommand(strSql, scConnection)
                    sqCommand.CommandTimeout = 60
                    ' The id is the only parameter, and it must be named @fldProductTypeID to
                    ' match the placeholder in the text above.
                    sqCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                    Using sdAdapter As New SqlDataAdapter(sqCommand)
                        GetDataSetSort = New clsDsProductType
                        sdAdapter.Fill(GetDataSetSort, "ProductType")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mtTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Sends the same SQL text and parameter as GetDataSet(connection, id); only the prefix of the
    ''' wrapped error message differs.
    ''' </summary>
    Friend Shared Function GetRecord(scConnection As SqlConnection, intfldProductTypeID As Integer) As clsDsProductType
        Using mtTrace As New modPerformance.TraceObject
            Try
                Dim strSql As String
                strSql = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], " _
                    & "[fldProductTypeIsSubOp], [ProductExoGroupID] " _
                    & "FROM [ProductType] " _
                    & "WHERE [fldProductTypeID] = @fldProductTypeID"

                Using sqCommand As New SqlCommand(strSql, scConnection)
                    sqCommand.CommandTimeout = 60
                    sqCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                    Using sdAdapter As New SqlDataAdapter(sqCommand)
                        GetRecord = New clsDsProductType
                        sdAdapter.Fill(GetRecord, "ProductType")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mtTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.GetRecord: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters on the caller's parameters using equality only, even for String values. A
    ''' description of "Pal%" therefore matches only that literal text, unlike in GetRecordLike.
    ''' </summary>
    Friend Shared Function GetRecord(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsProductType
        Using mtTrace As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim clsParts As New List(Of String)

                strSql = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], " _
                    & "[fldProductTypeIsSubOp], [ProductExoGroupID] " _
                    & "FROM [ProductType]"

                ' Add where clause for each column having a parameter
                For Each spParameter As SqlParameter In aspParams
                    ' A missing '@' throws before the query is built, and the general Catch below
                    ' wraps it like any database error.
                    If Not (spParameter.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    ' Each parameter becomes one equality test. For example, @fldProductTypeActive
                    ' yields "[fldProductTypeActive] = @fldProductTypeActive".
                    clsParts.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
                Next
                ' With no parameters the query has no WHERE, and the dataset receives the whole
                ' table.
                If clsParts.Count > 0 Then strSql &= " WHERE " & Join(clsParts.ToArray, " AND ")

                Using sqCommand As New SqlCommand(strSql, scConnection)
                    sqCommand.CommandTimeout = 60
                    ' The caller's parameter objects join this command's collection, so each call
                    ' needs objects not already added to another command.
                    sqCommand.Parameters.AddRange(aspParams)
                    Using sdAdapter As New SqlDataAdapter(sqCommand)
                        GetRecord = New clsDsProductType
                        sdAdapter.Fill(GetRecord, "ProductType")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mtTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.GetRecord: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds its filter the same way as GetDataSetLikeSort, with LIKE for String values and = for
    ''' the rest, but sends no ORDER BY and no transaction.
    ''' </summary>
    Friend Shared Function GetRecordLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsProductType
        Using mtTrace As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim clsParts As New List(Of String)

                strSql = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], " _
                    & "[fldProductTypeIsSubOp], [ProductExoGroupID] " _
                    & "FROM [ProductType]"

                ' Add where clause for each column having a parameter
                For Each spParameter As SqlParameter In aspParams
                    If Not (spParameter.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    ' The choice depends only on the value's type. An Integer 5 gives =, while the
                    ' String "5" gives LIKE with no wildcards, which then behaves like equality on
                    ' text.
                    If TypeOf spParameter.Value Is String Then
                        clsParts.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
                    Else
                        clsParts.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
                    End If
                Next
                ' An empty ParamArray leaves out WHERE, and every row is returned.
                If clsParts.Count > 0 Then strSql &= " WHERE " & Join(clsParts.ToArray, " AND ")

                Using sqCommand As New SqlCommand(strSql, scConnection)
                    sqCommand.CommandTimeout = 60
                    sqCommand.Parameters.AddRange(aspParams)
                    Using sdAdapter As New SqlDataAdapter(sqCommand)
                        GetRecordLike = New clsDsProductType
                        sdAdapter.Fill(GetRecordLike, "ProductType")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mtTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.GetRecord: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads every row of the table inside the given transaction and returns only the first, or
    ''' Nothing when the table is empty. No ORDER BY is sent, so which row comes first is up to the
    ''' server.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDrProductType
        Using mtTrace As New modPerformance.TraceObject
            ' The result is set to Nothing before the Try, so an empty result falls through the
            ' Rows.Count test and returns Nothing instead of raising an error.
            GetDataRow = Nothing
            Try
                Dim strSql As String
                strSql = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], " _
                    & "[fldProductTypeIsSubOp], [ProductExoGroupID] " _
                    & "FROM [ProductType]"

                ' The transaction is attached so the command can run on a connection that has a
                ' pending transaction; that transaction must belong to scConnection. Nothing is
                ' accepted when the connection has no transaction.
                Using sqCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    sqCommand.CommandTimeout = 60
                    Using sdAdapter As New SqlDataAdapter(sqCommand)
                        ' This table is only a temporary holder for the rows; the Using ends it
                        ' once the first row has been taken.
                        Using dtDataTable As New clsDtProductType
                            sdAdapter.Fill(dtDataTable)
                            ' Only the first row is kept, and any further rows are dropped with
                            ' the table.
                            If dtDataTable.Rows.Count > 0 Then GetDataRow = dtDataTable.Rows(0)
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mtTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.GetDataRow: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Applies an equality filter built from the caller's parameters inside the transaction and
    ''' returns the first matching row, or Nothing if none match. With several matches, which one is
    ''' first is up to the server, since no ORDER BY is sent.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDrProductType
        Using mtTrace As New modPerformance.TraceObject
            GetDataRow = Nothing
            Try
                Dim strSql As String
                Dim clsParts As New List(Of String)

                strSql = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], " _
                    & "[fldProductTypeIsSubOp], [ProductExoGroupID] " _
                    & "FROM [ProductType]"

                ' Add where clause for each column having a parameter
                For Each spParameter As SqlParameter In aspParams
                    If Not (spParameter.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    ' Every parameter becomes an = test, whatever the type of its value.
                    clsParts.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
                Next
                ' With no parameters this reads the whole table and returns its first row, the
                ' same as the two-argument overload.
                If clsParts.Count > 0 Then strSql &= " WHERE " & Join(clsParts.ToArray, " AND ")

                Using sqCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    sqCommand.CommandTimeout = 60
                    sqCommand.Parameters.AddRange(aspParams)
                    Using sdAdapter As New SqlDataAdapter(sqCommand)
                        Using dtDataTable As New clsDtProductType
                            sdAdapter.Fill(dtDataTable)
                            ' Zero matches leave the result at the Nothing assigned before the
                            ' Try.
                            If dtDataTable.Rows.Count > 0 Then GetDataRow = dtDataTable.Rows(0)
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mtTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.GetDataRow: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Like the parameter overload of GetDataRow, except that String values are matched with LIKE,
    ''' so the caller's wildcards decide how many rows qualify before the first one is taken.
    ''' </summary>
    Friend Shared Function GetDataRowLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDrProductType
        Using mtTrace As New modPerformance.TraceObject
            GetDataRowLike = Nothing
            Try
                Dim strSql As String
                Dim clsParts As New List(Of String)

                strSql = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], " _
                    & "[fldProductTypeIsSubOp], [ProductExoGroupID] " _
                    & "FROM [ProductType]"

                ' Add where clause for each column having a parameter
                For Each spParameter As SqlParameter In aspParams
                    If Not (spParameter.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    ' For example, @fldProductTypeDescription holding "%Van%" yields a LIKE test
                    ' matching any description that contains "Van".
                    If TypeOf spParameter.Value Is String Then
                        clsParts.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
                    Else
                        clsParts.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
                    End If
                Next
                If clsParts.Count > 0 Then strSql &= " WHERE " & Join(clsParts.ToArray, " AND ")

                Using sqCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    sqCommand.CommandTimeout = 60
                    sqCommand.Parameters.AddRange(aspParams)
                    Using sdAdapter As New SqlDataAdapter(sqCommand)
                        Using dtDataTable As New clsDtProductType
                            sdAdapter.Fill(dtDataTable)
                            ' Returns Nothing when no row matches; otherwise only the first of
                            ' possibly many matches is returned.
                            If dtDataTable.Rows.Count > 0 Then GetDataRowLike = dtDataTable.Rows(0)
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mtTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.GetDataRow: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Looks up one id inside the given transaction. It returns that row, or Nothing when the id
    ''' does not exist.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction, intfldProductTypeID As Integer) As clsDrProductType
        Using mtTrace As New modPerformance.TraceObject
            GetDataRow = Nothing
            Try
                Dim strSql As String
                strSql = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], " _
                    & "[fldProductTypeIsSubOp], [ProductExoGroupID] " _
                    & "FROM [ProductType] " _
                    & "WHERE [fldProductTypeID] = @fldProductTypeID"

                Using sqCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    sqCommand.CommandTimeout = 60
                    ' The id goes to the server as an int parameter and is never concatenated into
                    ' the SQL text.
                    sqCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
                    Using sdAdapter As New SqlDataAdapter(sqCommand)
                        Using dtDataTable As New clsDtProductType
                            sdAdapter.Fill(dtDataTable)
                            ' Because the table sits inside a Using, only the row reference leaves
                            ' the method.
                            If dtDataTable.Rows.Count > 0 Then GetDataRow = dtDataTable.Rows(0)
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mtTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.GetDataRow: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads the whole ProductType table inside the given transaction into a new data table, in no
    ''' guaranteed order.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDtProductType
        Using mtTrace As New modPerformance.TraceObject
            Try
                Dim strSql As String
                strSql = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], " _
                    & "[fldProductTypeIsSubOp], [ProductExoGroupID] " _
                    & "FROM [ProductType]"

                Using sqCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    sqCommand.CommandTimeout = 60
                    Using sdAdapter As New SqlDataAdapter(sqCommand)
                        ' Unlike GetDataRow, the table is returned to the caller, not disposed
                        ' here, and it is empty rather than Nothing when there are no rows.
                        GetDataTable = New clsDtProductType
                        sdAdapter.Fill(GetDataTable)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mtTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads all rows, ordered by strOrderBy as written.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDtProductType
        Using mtTrace As New modPerformance.TraceObject
            Try
                Dim strSql As String
                ' When strOrderBy is Nothing or "", "ORDER BY (SELECT NULL)" is sent, which SQL
                ' Server accepts and which gives no particular order.
                strSql = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], " _
                    & "[fldProductTypeIsSubOp], [ProductExoGroupID] " _
                    & "FROM [ProductType] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using sqCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    sqCommand.CommandTimeout = 60
                    Using sdAdapter As New SqlDataAdapter(sqCommand)
                        GetDataTableSort = New clsDtProductType
                        ' Fill adds the ordered rows to the new table in the order the server
                        ' returns them.
                        sdAdapter.Fill(GetDataTableSort)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mtTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns every row matching all of the caller's parameters by equality, read inside the given
    ''' transaction.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtProductType
        Using mtTrace As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim clsParts As New List(Of String)

                strSql = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], " _
                    & "[fldProductTypeIsSubOp], [ProductExoGroupID] " _
                    & "FROM [ProductType]"

                ' Add where clause for each column having a parameter
                For Each spParameter As SqlParameter In aspParams
                    If Not (spParameter.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    ' The parameter name supplies both the column and the placeholder. For
                    ' example, @ProductExoGroupID yields "[ProductExoGroupID] =
                    ' @ProductExoGroupID".
                    clsParts.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
                Next
                ' No parameters means no WHERE, and the result is the whole table, the same as the
                ' two-argument overload.
                If clsParts.Count > 0 Then strSql &= " WHERE " & Join(clsParts.ToArray, " AND ")

                Using sqCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    sqCommand.CommandTimeout = 60
                    sqCommand.Parameters.AddRange(aspParams)
                    Using sdAdapter As New SqlDataAdapter(sqCommand)
                        GetDataTable = New clsDtProductType
                        sdAdapter.Fill(GetDataTable)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mtTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter from the parameters with the caller's ORDER BY text, all inside
    ''' the given transaction.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtProductType
        Using mtTrace As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim clsParts As New List(Of String)

                strSql = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], " _
                    & "[fldProductTypeIsSubOp], [ProductExoGroupID] " _
                    & "FROM [ProductType]"

                ' Add where clause for each column having a parameter
                For Each spParameter As SqlParameter In aspParams
                    If Not (spParameter.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    ' String values are compared with = here too, so wildcard characters have no
                    ' special meaning.
                    clsParts.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
                Next
                If clsParts.Count > 0 Then strSql &= " WHERE " & Join(clsParts.ToArray, " AND ")

                ' This is appended after the WHERE clause because SQL requires ORDER BY to come
                ' after WHERE. An empty strOrderBy again becomes "(SELECT NULL)".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using sqCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    sqCommand.CommandTimeout = 60
                    ' The caller's parameters are added after the text is complete; each one must
                    ' match a placeholder already written into the WHERE clause.
                    sqCommand.Parameters.AddRange(aspParams)
                    Using sdAdapter As New SqlDataAdapter(sqCommand)
                        GetDataTableSort = New clsDtProductType
                        sdAdapter.Fill(GetDataTableSort)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                mtTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
