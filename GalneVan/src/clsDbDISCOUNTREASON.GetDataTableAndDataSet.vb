Partial Public NotInheritable Class clsDbDISCOUNTREASON

    ' ***********************************************************************************
    ' Method:		GetDataTableSort()
    '
    ' Description:	Return strongly typed DataTable of all records on table "DISCOUNTREASON"
    '
    ' Parameters:	[strOrderBy] - Column(s) to order by, e.g., "LastName ASC, FirstName DESC"
    '				[params SqlParameter[]] - Specify parameters as: "@ParameterName", value
    '
    ' Returns:		Strongly typed DataTable of all records on table "DISCOUNTREASON"
    ' ***********************************************************************************
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtDISCOUNTREASON

        ' Returns the typed table, filtered by exact match on every parameter and sorted by
        ' strOrderBy. strOrderBy is placed as text after " ORDER BY ", so it must hold at least
        ' one valid column. An empty string leaves a bare ORDER BY, which fails as a wrapped
        ' error. The caller's parameter objects are attached to this command, and a SqlParameter
        ' can sit in only one parameter collection at a time, so build new ones for each call.
        Using objPerformanceTrace As New TraceObject
            ' The name check throws inside this Try. A parameter missing its "@" therefore reaches
            ' the caller wrapped by the general Catch, with the check's text in the inner
            ' exception.
            Try
                Dim strSqlCommand As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lstWhere As New List(Of String)

                ' Start with base SQL command.
                strSqlCommand = "SELECT " & _
                     "[fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                     "FROM [DISCOUNTREASON]"

                ' Append optional WHERE parameters.
                For Each aspParam In aspParams
                    ' Validate parameter name.
                    If Not (aspParam.ParameterName.StartsWith("@")) Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

                    ' Required "=" SQL search parameter.
                    lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & aspParam.ParameterName)
                Next aspParam

                ' Each filter's column name is the parameter name with "@" trimmed from both ends.
                ' "@fldDiscountResonActive" becomes "[fldDiscountResonActive] =
                ' @fldDiscountResonActive". A name that is not a real column fails only when the
                ' statement runs.
                If lstWhere.Count > 0 Then
                    ' Filters are joined with AND, so a row must satisfy every one. Two parameters
                    ' give " WHERE [fldDiscountResonID] = @fldDiscountResonID AND
                    ' [fldDiscountResonActive] = @fldDiscountResonActive". With no parameters the
                    ' WHERE is left out and every row is returned.
                    strSqlCommand &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' Append optional ORDER BY columns.
                strSqlCommand &= " ORDER BY " & strOrderBy

                ' Create a new SQL connection object
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    ' Open the SQL connection
                    sqlConnection.Open()

                    ' Configure SQL data adapter command
                    Using sqlDataAdapterCommand As New SqlClient.SqlCommand(strSqlCommand, sqlConnection)

                        ' Set command timeout
                        sqlDataAdapterCommand.CommandTimeout = 5

                        ' Add parameters
                        sqlDataAdapterCommand.Parameters.AddRange(aspParams)

                        ' Create a new SQL data adapter
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlDataAdapterCommand)

                            ' Create data table in data set
                            GetDataTableSort = New clsDtDISCOUNTREASON

                            ' Fill data table
                            sqlDataAdapter.Fill(GetDataTableSort)

                        End Using

                    End Using

                    ' Close the SQL connection
                    sqlConnection.Close()

                End Using

            Catch odbException As Threading.ThreadAbortException
                ' A thread abort is traced and rethrown unchanged rather than reported as a data
                ' error. Throw keeps its original stack.
                objPerformanceTrace.Exception(odbException)
                Throw

            Catch odbException As Exception
                ' Every other failure is traced here first. This covers a bad column name, a bad
                ' ORDER BY list, the 5-second command timeout, a connection failure or a null
                ' parameter element.
                objPerformanceTrace.Exception(odbException)
                ' The original exception is kept as InnerException and its message is appended to
                ' this one.
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & odbException.Message, odbException)

            End Try
        End Using

    End Function

    ' ***********************************************************************************
    ' Method:		GetDataTableLike()
    '
    ' Description:	Return strongly typed DataTable of all matching records on table "DISCOUNTREASON"
    '
    ' Parameters:	[params SqlParameter[]] - Specify parameters as: "@ParameterName", value
    '
    ' Returns:		Strongly typed DataTable of all matching DiscountReson records
    ' ***********************************************************************************
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtDISCOUNTREASON

        ' Same as the exact-match reader, except that String values use LIKE. There is no ORDER
        ' BY, so row order is whatever the server returns. Pass new parameter objects on each
        ' call, because they are attached to this command.
        Using objPerformanceTrace As New TraceObject
            ' A missing "@" throws inside this Try and comes back wrapped by the general Catch.
            Try
                Dim strSqlCommand As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lstWhere As New List(Of String)

                ' Start with base SQL command.
                strSqlCommand = "SELECT " & _
                     "[fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                     "FROM [DISCOUNTREASON]"

                ' Append optional WHERE parameters.
                For Each aspParam In aspParams
                    ' Validate parameter name.
                    If Not (aspParam.ParameterName.StartsWith("@")) Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

                    ' If parameter is a string parameter then use LIKE instead of = 
                    If TypeOf aspParam.Value Is String Then
                        ' String values are compared with LIKE, so % and _ inside the value act as
                        ' wildcards. For example, "@fldDiscountResonDescription" = "Staff%"
                        ' matches every description that begins with "Staff". A string with no
                        ' wildcard must match the whole column value.
                        lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        ' A value that is not a String, such as a Long id or a Boolean for the
                        ' active flag, is compared with "=". One call can therefore mix pattern
                        ' filters and exact filters.
                        lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & aspParam.ParameterName)
                    End If
                Next aspParam

                ' With no parameters no WHERE is added and the whole table comes back. Otherwise
                ' every filter must hold.
                If lstWhere.Count > 0 Then
                    ' A LIKE filter and an "=" filter combine with AND. For example, "Staff%" and
                    ' True give "[fldDiscountResonDescription] LIKE @fldDiscountResonDescription
                    ' AND [fldDiscountResonActive] = @fldDiscountResonActive".
                    strSqlCommand &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' Create a new SQL connection object
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    ' Open the SQL connection
                    sqlConnection.Open()

                    ' Configure SQL data adapter command
                    Using sqlDataAdapterCommand As New SqlClient.SqlCommand(strSqlCommand, sqlConnection)

                        ' Set command timeout
                        sqlDataAdapterCommand.CommandTimeout = 5

                        ' Add parameters
                        sqlDataAdapterCommand.Parameters.AddRange(aspParams)

                        ' Create a new SQL data adapter
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlDataAdapterCommand)

                            ' Create data table in data set
                            GetDataTableLike = New clsDtDISCOUNTREASON

                            ' Fill data table
                            sqlDataAdapter.Fill(GetDataTableLike)

                        End Using

                    End Using

                    ' Close the SQL connection
                    sqlConnection.Close()

                End Using

            Catch odbException As Threading.ThreadAbortException
                ' Thread aborts pass through unwrapped, after being traced.
                objPerformanceTrace.Exception(odbException)
                Throw

            Catch odbException As Exception
                ' Timeouts and SQL errors, such as a parameter name that is not a column, are
                ' traced before being wrapped.
                objPerformanceTrace.Exception(odbException)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & odbException.Message, odbException)

            End Try
        End Using

    End Function

    ' ***********************************************************************************
    ' Method:		GetDataTableLikeSort()
    '
    ' Description:	Return strongly typed DataTable of all matching records on table "DISCOUNTREASON"
    '
    ' Parameters:	[strOrderBy] - Column(s) to order by, e.g., "LastName ASC, FirstName DESC"
    '				[params SqlParameter[]] - Specify parameters as: "@ParameterName", value
    '
    ' Returns:		Strongly typed DataTable of all matching records on table "DISCOUNTREASON"
    ' ***********************************************************************************
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtDISCOUNTREASON

        ' Pattern filter plus sort. strOrderBy is appended as text and must name at least one
        ' valid column. String values use LIKE, all others use "=", and all filters are joined
        ' with AND.
        Using objPerformanceTrace As New TraceObject
            Try
                Dim strSqlCommand As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lstWhere As New List(Of String)

                ' Start with base SQL command.
                strSqlCommand = "SELECT " & _
                     "[fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                     "FROM [DISCOUNTREASON]"

                ' Append optional WHERE parameters.
                For Each aspParam In aspParams
                    ' Validate parameter name.
                    If Not (aspParam.ParameterName.StartsWith("@")) Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

                    ' If parameter is a string parameter then use LIKE instead of = 
                    If TypeOf aspParam.Value Is String Then
                        ' Wildcards in the string value are honoured. "%Card%" matches any value
                        ' containing "Card".
                        lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        ' Non-string values, including ids and flags, must match exactly.
                        lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & aspParam.ParameterName)
                    End If
                Next aspParam

                ' An empty parameter list leaves out the WHERE, so every row is returned in
                ' strOrderBy order.
                If lstWhere.Count > 0 Then
                    strSqlCommand &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' Add ORDER BY
                strSqlCommand &= " ORDER BY " & strOrderBy

                ' Create a new SQL connection object
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    ' Open the SQL connection
                    sqlConnection.Open()

                    ' Configure SQL data adapter command
                    Using sqlDataAdapterCommand As New SqlClient.SqlCommand(strSqlCommand, sqlConnection)

                        ' Set command timeout
                        sqlDataAdapterCommand.CommandTimeout = 5

                        ' Add parameters
                        sqlDataAdapterCommand.Parameters.AddRange(aspParams)

                        ' Create a new SQL data adapter
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlDataAdapterCommand)

                            ' Create data table in data set
                            GetDataTableLikeSort = New clsDtDISCOUNTREASON

                            ' Fill data table
                            sqlDataAdapter.Fill(GetDataTableLikeSort)

                        End Using

                    End Using

                    ' Close the SQL connection
                    sqlConnection.Close()

                End Using

            Catch odbException As Threading.ThreadAbortException
                ' A thread abort is traced and rethrown as-is.
                objPerformanceTrace.Exception(odbException)
                Throw

            Catch odbException As Exception
                ' A failure from the ORDER BY text or the filters is traced here and then wrapped.
                objPerformanceTrace.Exception(odbException)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & odbException.Message, odbException)

            End Try
        End Using

    End Function

    ' ***********************************************************************************
    ' Method:		GetDataTable()
    '
    ' Description:	Return strongly typed DataTable for specified parameters
    '
    ' Parameters:	[lngfldDiscountResonID] - pk
    '
    ' Returns:		Strongly typed DataTable for specified parameters
    ' ***********************************************************************************
    Friend Shared Function GetDataTable( _
        ByVal lngfldDiscountResonID As Long _
    ) As clsDtDISCOUNTREASON

        ' Reads the rows whose id equals lngfldDiscountResonID. AddWithValue sends the Long as a
        ' bigint parameter. When no row matches, an empty typed table is returned rather than
        ' Nothing. Like every reader here, the command is cancelled after 5 seconds and the
        ' timeout comes back as the wrapped error.
        Using objPerformanceTrace As New TraceObject
            Try
                Dim strSqlCommand As String

                ' Create SQL command statement
                strSqlCommand = "SELECT " & _
                     "[fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                     "FROM [DISCOUNTREASON] " & _
                     "WHERE [fldDiscountResonID] = @fldDiscountResonID"

                ' Create a new SQL connection object
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    ' Open the SQL connection
                    sqlConnection.Open()

                    ' Configure SQL data adapter command
                    Using sqlDataAdapterCommand As New SqlClient.SqlCommand(strSqlCommand, sqlConnection)

                        ' Set command timeout
                        sqlDataAdapterCommand.CommandTimeout = 5

                        ' Add parameters
                        sqlDataAdapterCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

                        ' Create a new SQL data adapter
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlDataAdapterCommand)

                            ' Create data table in data set
                            GetDataTable = New clsDtDISCOUNTREASON

                            ' Fill data table
                            sqlDataAdapter.Fill(GetDataTable)

                        End Using

                    End Using

                    ' Close the SQL connection
                    sqlConnection.Close()

                End Using

            Catch odbException As Threading.ThreadAbortException
                ' A thread abort is traced and rethrown unchanged.
                objPerformanceTrace.Exception(odbException)
                Throw

            Catch odbException As Exception
                ' Connection, timeout and SQL errors are traced before being wrapped with the
                ' original kept as InnerException.
                objPerformanceTrace.Exception(odbException)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & odbException.Message, odbException)

            End Try
        End Using

    End Function

    ' ***********************************************************************************
    ' Method:		GetDataTableSort()
    '
    ' Description:	Return strongly typed DataTable for specified parameters
    '
    ' Parameters:	[strOrderBy] - Column(s) to order by, e.g., "LastName ASC, FirstName DESC"
    '				[lngfldDiscountResonID] - pk
    '
    ' Returns:		Strongly typed DataTable for specified parameters
    ' ***********************************************************************************
    Friend Shared Function GetDataTableSort( _
        ByVal strOrderBy As String, _
        ByVal lngfldDiscountResonID As Long _
    ) As clsDtDISCOUNTREASON

        ' Id lookup with an ORDER BY. strOrderBy is appended as text and must name at least one
        ' valid column, or the statement fails. The id itself is passed as a bigint parameter, so
        ' it adds nothing to the statement text.
        Using objPerformanceTrace As New TraceObject
            Try
                Dim strSqlCommand As String

                ' Create SQL command statement
                strSqlCommand = "SELECT " & _
                     "[fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                     "FROM [DISCOUNTREASON] " & _
                     "WHERE [fldDiscountResonID] = @fldDiscountResonID " & _
                     "ORDER BY " & strOrderBy

                ' Create a new SQL connection object
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    ' Open the SQL connection
                    sqlConnection.Open()

                    ' Configure SQL data adapter command
                    Using sqlDataAdapterCommand As New SqlClient.SqlCommand(strSqlCommand, sqlConnection)

                        ' Set command timeout
                        sqlDataAdapterCommand.CommandTimeout = 5

                        ' Add parameters
                        sqlDataAdapterCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

                        ' Create a new SQL data adapter
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlDataAdapterCommand)

                            ' Create data table in data set
                            GetDataTableSort = New clsDtDISCOUNTREASON

                            ' Fill data table
                            sqlDataAdapter.Fill(GetDataTableSort)

                        End Using

                    End Using

                    ' Close the SQL connection
                    sqlConnection.Close()

                End Using

            Catch odbException As Threading.ThreadAbortException
                ' Thread aborts are traced and passed on unwrapped.
                objPerformanceTrace.Exception(odbException)
                Throw

            Catch odbException As Exception
                ' An invalid strOrderBy shows up here as a SQL error before being wrapped.
                objPerformanceTrace.Exception(odbException)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & odbException.Message, odbException)

            End Try
        End Using

    End Function

    ' ***********************************************************************************
    ' Method:		GetDataSet()
    '
    ' Description:	Return strongly typed DataSet of all records on table "DISCOUNTREASON"
    '
    ' Parameters:	None.
    '
    ' Returns:		Strongly typed DataSet of all records on table "DISCOUNTREASON"
    ' ***********************************************************************************
    Friend Shared Function GetDataSet() As clsDsDISCOUNTREASON

        ' Returns every row with no filter or sort, so callers must not rely on row order. Rows go
        ' into the dataset table named "DISCOUNTREASON". That name must match the typed dataset's
        ' table, or Fill creates a separate table and the typed one stays empty.
        Using objPerformanceTrace As New TraceObject
            Try
                Dim strSqlCommand As String

                ' Create SQL command statement
                strSqlCommand = "SELECT " & _
                     "[fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                     "FROM [DISCOUNTREASON]"

                ' Create a new SQL connection object
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    ' Open the SQL connection
                    sqlConnection.Open()

                    ' Configure SQL data adapter command
                    Using sqlDataAdapterCommand As New SqlClient.SqlCommand(strSqlCommand, sqlConnection)

                        ' Set command timeout
                        sqlDataAdapterCommand.CommandTimeout = 5

                        ' Create a new SQL data adapter
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlDataAdapterCommand)

                            ' Create data table in data set
                            GetDataSet = New clsDsDISCOUNTREASON

                            ' Fill data table
                            sqlDataAdapter.Fill(GetDataSet, "DISCOUNTREASON")

                        End Using

                    End Using

                    ' Close the SQL connection
                    sqlConnection.Close()

                End Using

            Catch odbException As Threading.ThreadAbortException
                ' A thread abort is traced and rethrown unchanged.
                objPerformanceTrace.Exception(odbException)
                Throw

            Catch odbException As Exception
                ' Connection and timeout errors are traced before being wrapped.
                objPerformanceTrace.Exception(odbException)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & odbException.Message, odbException)

            End Try
        End Using

    End Function

    ' ***********************************************************************************
    ' Method:		GetDataSetSort()
    '
    ' Description:	Return strongly typed DataSet of all records on table "DISCOUNTREASON"
    '
    ' Parameters:	[strOrderBy] - Column(s) to order by, e.g., "LastName ASC, FirstName DESC"
    '
    ' Returns: Strongly typed DataSet of all records on table "DISCOUNTREASON"
    ' ***********************************************************************************
    Friend Shared Function GetDataSetSort( _
        ByVal strOrderBy As String _
    ) As clsDsDISCOUNTREASON

        ' Whole table sorted by strOrderBy, filled into the dataset table "DISCOUNTREASON".
        ' strOrderBy is appended as text and must not be empty.
        Using objPerformanceTrace As New TraceObject
            Try
                Dim strSqlCommand As String

                ' Create SQL command statement
                strSqlCommand = "SELECT " & _
                     "[fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                     "FROM [DISCOUNTREASON] " & _
                     "ORDER BY " & strOrderBy

                ' Create a new SQL connection object
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    ' Open the SQL connection
                    sqlConnection.Open()

                    ' Configure SQL data adapter command
                    Using sqlDataAdapterCommand As New SqlClient.SqlCommand(strSqlCommand, sqlConnection)

                        ' Set command timeout
                        sqlDataAdapterCommand.CommandTimeout = 5

                        ' Create a new SQL data adapter
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlDataAdapterCommand)

                            ' Create data table in data set
                            GetDataSetSort = New clsDsDISCOUNTREASON

                            ' Fill data table
                            sqlDataAdapter.Fill(GetDataSetSort, "DISCOUNTREASON")

                        End Using

                    End Using

                    ' Close the SQL connection
                    sqlConnection.Close()

                End Using

            Catch odbException As Threading.ThreadAbortException
                ' Thread aborts pass through unwrapped after tracing.
                objPerformanceTrace.Exception(odbException)
                Throw

            Catch odbException As Exception
                ' A bad ORDER BY list or a timeout is traced here and then wrapped.
                objPerformanceTrace.Exception(odbException)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & odbException.Message, odbException)

            End Try
        End Using

    End Function

    ' ***********************************************************************************
    ' Method:		GetDataSet()
    '
    ' Description:	Return strongly typed DataSet of records based on parameters specified
    '
    ' Parameters:	[params SqlParameter[]] - Specify parameters as: "@ParameterName", value
    '
    ' Returns:		Strongly typed DataSet of records based on parameters specified
    ' ***********************************************************************************
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDISCOUNTREASON

        ' Exact-match filters into the typed dataset. Every parameter name minus its "@" must be a
        ' column, and every filter must hold. The caller's parameter objects are attached to this
        ' command, so pass new ones on each call.
        Using objPerformanceTrace As New TraceObject
            ' The "@" check throws inside this Try, so the caller sees it wrapped by the general
            ' Catch.
            Try
                Dim strSqlCommand As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lstWhere As New List(Of String)

                ' Start with base SQL command.
                strSqlCommand = "SELECT " & _
                     "[fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                     "FROM [DISCOUNTREASON]"

                ' Append optional WHERE parameters.
                For Each aspParam In aspParams
                    ' Validate parameter name.
                    If Not (aspParam.ParameterName.StartsWith("@")) Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

                    ' Required "=" SQL search parameter.
                    lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & aspParam.ParameterName)
                Next aspParam

                ' Zero parameters mean no WHERE and every row.
                If lstWhere.Count > 0 Then
                    ' Filters are joined with AND. One parameter "@fldDiscountResonActive" = True
                    ' gives " WHERE [fldDiscountResonActive] = @fldDiscountResonActive".
                    strSqlCommand &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' Create a new SQL connection object
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    ' Open the SQL connection
                    sqlConnection.Open()

                    ' Configure SQL data adapter command
                    Using sqlDataAdapterCommand As New SqlClient.SqlCommand(strSqlCommand, sqlConnection)

                        ' Set command timeout
                        sqlDataAdapterCommand.CommandTimeout = 5

                        ' Add parameters
                        sqlDataAdapterCommand.Parameters.AddRange(aspParams)

                        ' Create a new SQL data adapter
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlDataAdapterCommand)

                            ' Create data table in data set
                            GetDataSet = New clsDsDISCOUNTREASON

                            ' Fill data table
                            sqlDataAdapter.Fill(GetDataSet, "DISCOUNTREASON")

                        End Using

                    End Using

                    ' Close the SQL connection
                    sqlConnection.Close()

                End Using

            Catch odbException As Threading.ThreadAbortException
                ' A thread abort is traced and rethrown as-is.
                objPerformanceTrace.Exception(odbException)
                Throw

            Catch odbException As Exception
                ' Unknown column names and timeouts surface here as SQL errors before being
                ' wrapped.
                objPerformanceTrace.Exception(odbException)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & odbException.Message, odbException)

            End Try
        End Using

    End Function

    ' ***********************************************************************************
    ' Method:		GetDataSetSort()
    '
    ' Description:	Return strongly typed DataSet of records based on parameters specified
    '
    ' Parameters:	[strOrderBy] - Column(s) to order by, e.g., "LastName ASC, FirstName DESC"
    '				[params SqlParameter[]] - Specify parameters as: "@ParameterName", value
    '
    ' Returns:		Strongly typed DataSet of records based on parameters specified
    ' ***********************************************************************************
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDISCOUNTREASON

        ' Exact-match filters plus sort into the typed dataset. strOrderBy follows the WHERE as
        ' text, so it must be a valid, non-empty column list.
        Using objPerformanceTrace As New TraceObject
            Try
                Dim strSqlCommand As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lstWhere As New List(Of String)

                ' Start with base SQL command.
                strSqlCommand = "SELECT " & _
                     "[fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                     "FROM [DISCOUNTREASON]"

                ' Append optional WHERE parameters.
                For Each aspParam In aspParams
                    ' Validate parameter name.
                    If Not (aspParam.ParameterName.StartsWith("@")) Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

                    ' Required "=" SQL search parameter.
                    lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & aspParam.ParameterName)
                Next aspParam

                ' With no parameters the statement becomes the whole table followed by the ORDER
                ' BY.
                If lstWhere.Count > 0 Then
                    ' Every filter must hold, since they are joined with AND.
                    strSqlCommand &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' Add the ORDER BY columns
                strSqlCommand &= " ORDER BY " & strOrderBy

                ' Create a new SQL connection object
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    ' Open the SQL connection
                    sqlConnection.Open()

                    ' Configure SQL data adapter command
                    Using sqlDataAdapterCommand As New SqlClient.SqlCommand(strSqlCommand, sqlConnection)

                        ' Set command timeout
                        sqlDataAdapterCommand.CommandTimeout = 5

                        ' Add parameters
                        sqlDataAdapterCommand.Parameters.AddRange(aspParams)

                        ' Create a new SQL data adapter
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlDataAdapterCommand)

                            ' Create data table in data set
                            GetDataSetSort = New clsDsDISCOUNTREASON

                            ' Fill data table
                            sqlDataAdapter.Fill(GetDataSetSort, "DISCOUNTREASON")

                        End Using

                    End Using

                    ' Close the SQL connection
                    sqlConnection.Close()

                End Using

            Catch odbException As Threading.ThreadAbortException
                ' Thread aborts pass through unwrapped after tracing.
                objPerformanceTrace.Exception(odbException)
                Throw

            Catch odbException As Exception
                ' A bad filter column or ORDER BY list is traced here and then wrapped.
                objPerformanceTrace.Exception(odbException)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & odbException.Message, odbException)

            End Try
        End Using

    End Function

    ' ***********************************************************************************
    ' Method:		GetDataSetLike()
    '
    ' Description:	Return strongly typed DataSet of all matching records on table "DISCOUNTREASON"
    '
    ' Parameters:	[params SqlParameter[]] - Specify parameters as: "@ParameterName", value
    '
    ' Returns:		Strongly typed DataSet of matching records on table "DISCOUNTREASON"
    ' ***********************************************************************************
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDISCOUNTREASON

        ' Pattern filters into the typed dataset, with no sort. String values use LIKE and all
        ' others use "=". Pass new parameter objects on each call.
        Using objPerformanceTrace As New TraceObject
            Try
                Dim strSqlCommand As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lstWhere As New List(Of String)

                ' Start with base SQL command.
                strSqlCommand = "SELECT " & _
                     "[fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                     "FROM [DISCOUNTREASON]"

                ' Append optional WHERE parameters.
                For Each aspParam In aspParams
                    ' Validate parameter name.
                    If Not (aspParam.ParameterName.StartsWith("@")) Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

                    ' If parameter is a string parameter then use LIKE instead of = 
                    If TypeOf aspParam.Value Is String Then
                        ' % and _ in a string value act as wildcards. "Staff%" matches every value
                        ' beginning with "Staff".
                        lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        ' Ids, flags and any other non-string values must match exactly.
                        lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & aspParam.ParameterName)
                    End If
                Next aspParam

                ' An empty parameter list returns the whole table.
                If lstWhere.Count > 0 Then
                    ' Pattern and exact filters are joined with AND, so a row must pass all of
                    ' them.
                    strSqlCommand &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' Create a new SQL connection object
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    ' Open the SQL connection
                    sqlConnection.Open()

                    ' Configure SQL data adapter command
                    Using sqlDataAdapterCommand As New SqlClient.SqlCommand(strSqlCommand, sqlConnection)

                        ' Set command timeout
                        sqlDataAdapterCommand.CommandTimeout = 5

                        ' Add parameters
                        sqlDataAdapterCommand.Parameters.AddRange(aspParams)

                        ' Create a new SQL data adapter
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlDataAdapterCommand)

                            ' Create data table in data set
                            GetDataSetLike = New clsDsDISCOUNTREASON

                            ' Fill data table
                            sqlDataAdapter.Fill(GetDataSetLike, "DISCOUNTREASON")

                        End Using

                    End Using

                    ' Close the SQL connection
                    sqlConnection.Close()

                End Using

            Catch odbException As Threading.ThreadAbortException
                ' A thread abort is traced and rethrown unchanged.
                objPerformanceTrace.Exception(odbException)
                Throw

            Catch odbException As Exception
                ' SQL errors and timeouts are traced before being wrapped.
                objPerformanceTrace.Exception(odbException)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & odbException.Message, odbException)

            End Try
        End Using

    End Function

    ' ***********************************************************************************
    ' Method:		GetDataSetLikeSort()
    '
    ' Description:	Return strongly typed DataSet of matching records on table "DISCOUNTREASON"
    '
    ' Parameters:	[strOrderBy] - Column(s) to order by, e.g., "LastName ASC, FirstName DESC"
    '				[params SqlParameter[]] - Specify parameters as: "@ParameterName", value
    '
    ' Returns:		Strongly typed DataSet of matching records on table "DISCOUNTREASON"
    ' ***********************************************************************************
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDISCOUNTREASON

        ' Pattern filters plus sort into the typed dataset. strOrderBy is appended as text and
        ' must name at least one valid column.
        Using objPerformanceTrace As New TraceObject
            Try
                Dim strSqlCommand As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lstWhere As New List(Of String)

                ' Start with base SQL command.
                strSqlCommand = "SELECT " & _
                     "[fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                     "FROM [DISCOUNTREASON]"

                ' Append optional WHERE parameters.
                For Each aspParam In aspParams
                    ' Validate parameter name.
                    If Not (aspParam.ParameterName.StartsWith("@")) Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

                    ' If parameter is a string parameter then use LIKE instead of = 
                    If TypeOf aspParam.Value Is String Then
                        ' A string value is treated as a LIKE pattern, so a literal % or _ in it
                        ' also acts as a wildcard.
                        lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        ' A non-string value is compared with "=".
                        lstWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & aspParam.ParameterName)
                    End If
                Next aspParam

                ' No parameters means no WHERE, so the whole table is returned in strOrderBy
                ' order.
                If lstWhere.Count > 0 Then
                    strSqlCommand &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' Add ORDER BY
                strSqlCommand &= " ORDER BY " & strOrderBy

                ' Create a new SQL connection object
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    ' Open the SQL connection
                    sqlConnection.Open()

                    ' Configure SQL data adapter command
                    Using sqlDataAdapterCommand As New SqlClient.SqlCommand(strSqlCommand, sqlConnection)

                        ' Set command timeout
                        sqlDataAdapterCommand.CommandTimeout = 5

                        ' Add parameters
                        sqlDataAdapterCommand.Parameters.AddRange(aspParams)

                        ' Create a new SQL data adapter
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlDataAdapterCommand)

                            ' Create data table in data set
                            GetDataSetLikeSort = New clsDsDISCOUNTREASON

                            ' Fill data table
                            sqlDataAdapter.Fill(GetDataSetLikeSort, "DISCOUNTREASON")

                        End Using

                    End Using

                    ' Close the SQL connection
                    sqlConnection.Close()

                End Using

            Catch odbException As Threading.ThreadAbortException
                ' Thread aborts pass through unwrapped after tracing.
                objPerformanceTrace.Exception(odbException)
                Throw

            Catch odbException As Exception
                ' Errors from the filters, the ORDER BY text or the 5-second timeout are traced
                ' here and then wrapped.
                objPerformanceTrace.Exception(odbException)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & odbException.Message, odbException)

            End Try
        End Using

    End Function

    ' ***********************************************************************************
    ' Method:		GetDataSet()
    '
    ' Description:	Return strongly typed DataSet for specified parameters
    '
    ' Parameters:	[lngfldDiscountResonID] - pk
    '
    ' Returns:		Strongly typed DataSet for specified parameters
    ' ***********************************************************************************
    Friend Shared Function GetDataSet( _
        ByVal lngfldDiscountResonID As Long _
    ) As clsDsDISCOUNTREASON

        ' Id lookup into the dataset table "DISCOUNTREASON". The Long is sent as a bigint
        ' parameter. No match leaves that table empty rather than returning Nothing.
        Using objPerformanceTrace As New TraceObject
            Try
                Dim strSqlCommand As String

                ' Create SQL command statement
                strSqlCommand = "SELECT " & _
                     "[fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                     "FROM [DISCOUNTREASON] " & _
                     "WHERE [fldDiscountResonID] = @fldDiscountResonID"

                ' Create a new SQL connection object
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    ' Open the SQL connection
                    sqlConnection.Open()

                    ' Configure SQL data adapter command
                    Using sqlDataAdapterCommand As New SqlClient.SqlCommand(strSqlCommand, sqlConnection)

                        ' Set command timeout
                        sqlDataAdapterCommand.CommandTimeout = 5

                        ' Add parameters
                        sqlDataAdapterCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

                        ' Create a new SQL data adapter
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlDataAdapterCommand)

                            ' Create data table in data set
                            GetDataSet = New clsDsDISCOUNTREASON

                            ' Fill data table
                            sqlDataAdapter.Fill(GetDataSet, "DISCOUNTREASON")

                        End Using

                    End Using

                    ' Close the SQL connection
                    sqlConnection.Close()

                End Using

            Catch odbException As Threading.ThreadAbortException
                ' A thread abort is traced and rethrown as-is.
                objPerformanceTrace.Exception(odbException)
                Throw

            Catch odbException As Exception
                ' Connection and timeout errors are traced before being wrapped.
                objPerformanceTrace.Exception(odbException)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & odbException.Message, odbException)

            End Try
        End Using

    End Function

    ' ***********************************************************************************
    ' Method:		GetDataSetSort()
    '
    ' Description:	Return strongly typed DataSet for specified parameters
    '
    ' Parameters:	[strOrderBy] - Column(s) to order by, e.g., "LastName ASC, FirstName DESC"
    '				[lngfldDiscountResonID] - pk
    '
    ' Returns:		Strongly typed DataSet for specified parameters
    ' ***********************************************************************************
    Friend Shared Function GetDataSetSort( _
        ByVal strOrderBy As String, _
        ByVal lngfldDiscountResonID As Long _
    ) As clsDsDISCOUNTREASON

        ' Id lookup with an ORDER BY, filled into the dataset table "DISCOUNTREASON". strOrderBy
        ' is appended as text and must not be empty.
        Using objPerformanceTrace As New TraceObject
            Try
                Dim strSqlCommand As String

                ' Create SQL command statement
                strSqlCommand = "SELECT " & _
                     "[fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] " & _
                     "FROM [DISCOUNTREASON] " & _
                     "WHERE [fldDiscountResonID] = @fldDiscountResonID " & _
                     "ORDER BY " & strOrderBy

                ' Create a new SQL connection object
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    ' Open the SQL connection
                    sqlConnection.Open()

                    ' Configure SQL data adapter command
                    Using sqlDataAdapterCommand As New SqlClient.SqlCommand(strSqlCommand, sqlConnection)

                        ' Set command timeout
                        sqlDataAdapterCommand.CommandTimeout = 5

                        ' Add parameters
                        sqlDataAdapterCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

                        ' Create a new SQL data adapter
                        Using sqlDataAdapter As New SqlClient.SqlDataAdapter(sqlDataAdapterCommand)

                            ' Create data table in data set
                            GetDataSetSort = New clsDsDISCOUNTREASON

                            ' Fill data table
                            sqlDataAdapter.Fill(GetDataSetSort, "DISCOUNTREASON")

                        End Using

                    End Using

                    ' Close the SQL connection
                    sqlConnection.Close()

                End Using

            Catch odbException As Threading.ThreadAbortException
                ' Thread aborts pass through unwrapped after tracing.
                objPerformanceTrace.Exception(odbException)
                Throw

            Catch odbException As Exception
                ' An invalid strOrderBy shows up here as a SQL error before being wrapped.
                objPerformanceTrace.Exception(odbException)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & odbException.Message, odbException)

            End Try
        End Using

    End Function

End Class
