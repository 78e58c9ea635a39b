' Reads rows of the ProductLocation table into typed data tables and data sets, with each method
' opening and closing its own connection from g_strConnectionString. The methods come in three
' shapes: a whole-table read, a read keyed on fldProductLocationID, and a read filtered by
' SqlParameters whose names double as column names and are joined with AND. The Like variants turn
' string-valued filters into LIKE tests. Each shape has a Sort companion that appends an ORDER BY
' built from caller text, or ORDER BY (SELECT NULL) when that text is empty. Every method uses a
' 60-second command timeout, reports failures to a TraceObject, rethrows ThreadAbortException
' unchanged and wraps any other error in an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductLocation

#Region "Public Overloads Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductLocation"

    ''' <summary>
    ''' Returns a typed data table of the rows that match every supplied parameter. With no
    ''' parameters the WHERE clause is left off and the whole table comes back. Each parameter name,
    ''' less its '@', is used as a column name, so a name that is not a column of ProductLocation
    ''' fails at the server and reaches the caller as the wrapped ApplicationException built below.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductLocation
        ' The trace object lives for the whole call, including the Catch blocks that report to it,
        ' and is disposed however the method exits.
        Using Trace As New TraceObject
            Dim dtProductLocation As clsDtProductLocation
            Try
                Dim strSQL As String
                Dim aAndClause As New List(Of String)
                strSQL = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                For Each prmParameter As SqlClient.SqlParameter In aspParams
                    ' This check runs inside the Try, so its ApplicationException is caught by the
                    ' general Catch below and rethrown inside a second ApplicationException that
                    ' carries the retrieval message.
                    If Not prmParameter.ParameterName.StartsWith("@") Then _
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParameter.ParameterName)
                    ' Strip off the leading '@' from the parameter name and use it as the column name
                    ' and use a LIKE if the value is a string otherwise use =
                    If TypeOf prmParameter.Value Is String Then
                        ' Trim removes every '@' at either end of the name. Because LIKE is used,
                        ' the caller supplies the wildcards: a value of "North%" matches
                        ' descriptions that start with North. Any '%', '_' or '[' inside the value
                        ' also acts as a pattern character.
                        aAndClause.Add("[" & prmParameter.ParameterName.Trim("@"c) & "] LIKE " & prmParameter.ParameterName)
                    Else
                        ' Any value that is not a String, such as a Boolean, a number or a value
                        ' left as Nothing, gets an exact = test.
                        aAndClause.Add("[" & prmParameter.ParameterName.Trim("@"c) & "] = " & prmParameter.ParameterName)
                    End If
                Next
                ' Worked example: @fldProductLocationDescription = "A%" and
                ' @fldProductLocationActive = True give WHERE [fldProductLocationDescription] LIKE
                ' @fldProductLocationDescription AND [fldProductLocationActive] =
                ' @fldProductLocationActive.
                If aAndClause.Count > 0 Then strSQL &= " WHERE " & Join(aAndClause.ToArray(), " AND ")
                ' A fresh connection is opened for each call and disposed at the end of the Using
                ' even when Fill throws, so no connection stays open between calls.
                Using cnnConnection As New SqlConnection(g_strConnectionString)
                    cnnConnection.Open()
                    Using cmdSelectCommand As New SqlCommand(strSQL, cnnConnection)
                        ' After sixty seconds the query is abandoned with a SqlException, which
                        ' reaches the general Catch below.
                        cmdSelectCommand.CommandTimeout = 60
                        ' The caller's own SqlParameter objects are attached, so each must not
                        ' already belong to another command's parameter collection. Their names
                        ' must match the placeholders written into the WHERE text above.
                        cmdSelectCommand.Parameters.AddRange(aspParams)
                        Using sqlDataAdapter As New SqlDataAdapter(cmdSelectCommand)
                            dtProductLocation = New clsDtProductLocation
                            ' Fill finds the connection already open and leaves it open. When no
                            ' row matches, the typed table is returned empty rather than as
                            ' Nothing.
                            sqlDataAdapter.Fill(dtProductLocation)
                        End Using
                    End Using
                    ' This closes the connection explicitly on the success path. After an
                    ' exception, the Using still closes it through Dispose.
                    cnnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                ' The original exception is kept as InnerException and its message is appended.
                ' Callers therefore see a single ApplicationException type for SQL errors,
                ' timeouts and the '@' check alike.
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
            ' This line is reached only when the Try completed, so the table has always been
            ' assigned by Fill.
            Return dtProductLocation
        End Using
    End Function

    ''' <summary>
    ''' Filters the same way as GetDataTableLike and then orders the result by strOrderBy, which
    ''' comes first because a ParamArray must be the last parameter. An empty or Nothing strOrderBy
    ''' becomes ORDER BY (SELECT NULL), which is valid syntax that names no column and so leaves row
    ''' order to the server.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductLocation
        Using Trace As New TraceObject
            Dim dtProductLocation As clsDtProductLocation
            Try
                Dim strSQL As String
                Dim aAndClause As New List(Of String)
                strSQL = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                ' Builds the WHERE list in the same way as GetDataTableLike: a LIKE test for
                ' string values and = for everything else.
                For Each prmParameter As SqlClient.SqlParameter In aspParams
                    If Not prmParameter.ParameterName.StartsWith("@") Then _
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParameter.ParameterName)
                    ' Strip off the leading '@' from the parameter name and use it as the column name
                    ' and use a LIKE if the value is a string otherwise use =
                    If TypeOf prmParameter.Value Is String Then
                        aAndClause.Add("[" & prmParameter.ParameterName.Trim("@"c) & "] LIKE " & prmParameter.ParameterName)
                    Else
                        aAndClause.Add("[" & prmParameter.ParameterName.Trim("@"c) & "] = " & prmParameter.ParameterName)
                    End If
                Next
                ' With parameters "@fldProductLocationDescription" = "B%" and strOrderBy
                ' "[fldProductLocationDescription] DESC", the final text ends in WHERE
                ' [fldProductLocationDescription] LIKE @fldProductLocationDescription ORDER BY
                ' [fldProductLocationDescription] DESC.
                If aAndClause.Count > 0 Then strSQL &= " WHERE " & Join(aAndClause.ToArray(), " AND ")
                ' The ORDER BY text must come after the WHERE clause. strOrderBy is appended
                ' as SQL text, not as a parameter, so it must be a valid ORDER BY list such as
                ' "[fldProductLocationDescription] DESC".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cnnConnection As New SqlConnection(g_strConnectionString)
                    cnnConnection.Open()
                    Using cmdSelectCommand As New SqlCommand(strSQL, cnnConnection)
                        cmdSelectCommand.CommandTimeout = 60
                        ' Only the filter parameters are added; the ordering was placed in the SQL
                        ' text and has no parameter of its own.
                        cmdSelectCommand.Parameters.AddRange(aspParams)
                        Using sqlDataAdapter As New SqlDataAdapter(cmdSelectCommand)
                            dtProductLocation = New clsDtProductLocation
                            sqlDataAdapter.Fill(dtProductLocation)
                        End Using
                    End Using
                    cnnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
            ' Holds the filled, ordered table; on any failure the method has already thrown.
            Return dtProductLocation
        End Using
    End Function
#End Region
#Region "Public Overloads Shared Function GetDataTable(ByVal aintfldProductLocationID As SqlTypes.SqlInt64) As clsDtProductLocation"
    ' Returns a data table given the table's Primary Key

    Friend Shared Function GetDataTable(ByVal lngfldProductLocationID As Long) As clsDtProductLocation
        ' Looks up rows by fldProductLocationID and returns a typed data table with zero rows when
        ' no row has that ID.
        Using Trace As New TraceObject
            Dim dtProductLocation As clsDtProductLocation
            Try
                ' The SQL text is fixed and the ID travels as a parameter, so this method needs no
                ' name-to-column mapping and no '@' check.
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] WHERE [fldProductLocationID] = @fldProductLocationID"
                Using cnnConnection As New SqlConnection(g_strConnectionString)
                    cnnConnection.Open()
                    Using cmdSelectCommand As New SqlCommand(strSQL, cnnConnection)
                        cmdSelectCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Long argument, which maps to
                        ' bigint.
                        cmdSelectCommand.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)
                        Using sqlDataAdapter As New SqlDataAdapter(cmdSelectCommand)
                            dtProductLocation = New clsDtProductLocation
                            ' Only the three columns named in the SELECT are filled into the typed
                            ' table.
                            sqlDataAdapter.Fill(dtProductLocation)
                        End Using
                    End Using
                    cnnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
            Return dtProductLocation
        End Using
    End Function
    ''' <summary>
    ''' Performs the key lookup of GetDataTable(Long) with caller ordering added. Because the WHERE
    ''' filters on a single ID, the ORDER BY affects the result only when more than one row shares
    ''' that ID.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, lngfldProductLocationID As Long) As clsDtProductLocation
        Using Trace As New TraceObject
            Dim dtProductLocation As clsDtProductLocation
            Try
                ' The ORDER BY is joined directly onto the fixed WHERE text; with strOrderBy
                ' Nothing or "" it ends in ORDER BY (SELECT NULL).
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] WHERE [fldProductLocationID] = @fldProductLocationID" & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cnnConnection As New SqlConnection(g_strConnectionString)
                    cnnConnection.Open()
                    Using cmdSelectCommand As New SqlCommand(strSQL, cnnConnection)
                        cmdSelectCommand.CommandTimeout = 60
                        ' The single named placeholder is filled here, so the ordering text must
                        ' not introduce any other parameter name.
                        cmdSelectCommand.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)
                        Using sqlDataAdapter As New SqlDataAdapter(cmdSelectCommand)
                            dtProductLocation = New clsDtProductLocation
                            sqlDataAdapter.Fill(dtProductLocation)
                        End Using
                    End Using
                    cnnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
            Return dtProductLocation
        End Using
    End Function
#End Region
#Region "Public Overloads Shared Function GetDataSet() As clsDsProductLocation"

    ''' <summary>
    ''' Reads every row of ProductLocation, with no filter or parameters, into a new typed data set.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsProductLocation
        Using Trace As New TraceObject
            Dim dsProductLocation As clsDsProductLocation
            Try
                ' Without a WHERE or ORDER BY, the server returns rows in no guaranteed order.
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                Using cnnConnection As New SqlConnection(g_strConnectionString)
                    cnnConnection.Open()
                    Using cmdSelectCommand As New SqlCommand(strSQL, cnnConnection)
                        cmdSelectCommand.CommandTimeout = 60
                        Using sqlDataAdapter As New SqlDataAdapter(cmdSelectCommand)
                            dsProductLocation = New clsDsProductLocation
                            ' The table name passed to Fill decides which table in the data set
                            ' receives the rows, so callers look the rows up under
                            ' "ProductLocation".
                            sqlDataAdapter.Fill(dsProductLocation, "ProductLocation")
                        End Using
                    End Using
                    cnnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
            Return dsProductLocation
        End Using
    End Function
    ''' <summary>
    ''' Reads the whole table with caller ordering. For example, "[fldProductLocationActive] DESC,
    ''' [fldProductLocationDescription]" yields SELECT ... FROM [ProductLocation] ORDER BY
    ''' [fldProductLocationActive] DESC, [fldProductLocationDescription].
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsProductLocation
        Using Trace As New TraceObject
            Dim dsProductLocation As clsDsProductLocation
            Try
                ' No parameters are used here, so the whole statement is fixed text plus the
                ' ordering.
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]" & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cnnConnection As New SqlConnection(g_strConnectionString)
                    cnnConnection.Open()
                    Using cmdSelectCommand As New SqlCommand(strSQL, cnnConnection)
                        cmdSelectCommand.CommandTimeout = 60
                        Using sqlDataAdapter As New SqlDataAdapter(cmdSelectCommand)
                            dsProductLocation = New clsDsProductLocation
                            sqlDataAdapter.Fill(dsProductLocation, "ProductLocation")
                        End Using
                    End Using
                    cnnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
            Return dsProductLocation
        End Using
    End Function
    ''' <summary>
    ''' Unlike the Like methods, every parameter here is matched with =, string values included, so
    ''' "North%" matches only a description that is literally North%. With no parameters it returns
    ''' the whole table, the same as GetDataSet().
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductLocation
        Using Trace As New TraceObject
            Dim dsProductLocation As clsDsProductLocation
            Try
                Dim strSQL As String
                Dim aAndClause As New List(Of String)
                strSQL = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                ' Each parameter adds one equality condition. For example,
                ' @fldProductLocationActive gives [fldProductLocationActive] =
                ' @fldProductLocationActive.
                For Each prmParameter As SqlClient.SqlParameter In aspParams
                    If Not prmParameter.ParameterName.StartsWith("@") Then _
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParameter.ParameterName)
                    ' Strip off the leading '@' from the parameter name and use it as the column name
                    aAndClause.Add("[" & prmParameter.ParameterName.Trim("@"c) & "] = " & prmParameter.ParameterName)
                Next
                ' Conditions are joined with AND, so a row must satisfy every parameter; there is
                ' no way to express OR.
                If aAndClause.Count > 0 Then strSQL &= " WHERE " & Join(aAndClause.ToArray(), " AND ")
                Using cnnConnection As New SqlConnection(g_strConnectionString)
                    cnnConnection.Open()
                    Using cmdSelectCommand As New SqlCommand(strSQL, cnnConnection)
                        cmdSelectCommand.CommandTimeout = 60
                        ' The parameter objects are attached as passed, and their names must match
                        ' the placeholders built above.
                        cmdSelectCommand.Parameters.AddRange(aspParams)
                        Using sqlDataAdapter As New SqlDataAdapter(cmdSelectCommand)
                            dsProductLocation = New clsDsProductLocation
                            ' Rows that match no condition are simply absent; an empty result
                            ' still returns a data set, not Nothing.
                            sqlDataAdapter.Fill(dsProductLocation, "ProductLocation")
                        End Using
                    End Using
                    cnnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
            Return dsProductLocation
        End Using
    End Function
    ''' <summary>
    ''' Applies the equality-only filter of GetDataSet(ParamArray) and then orders the result by
    ''' strOrderBy, which falls back to ORDER BY (SELECT NULL) when empty.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductLocation
        Using Trace As New TraceObject
            Dim dsProductLocation As clsDsProductLocation
            Try
                Dim strSQL As String
                Dim aAndClause As New List(Of String)
                strSQL = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                For Each prmParameter As SqlClient.SqlParameter In aspParams
                    If Not prmParameter.ParameterName.StartsWith("@") Then _
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParameter.ParameterName)
                    ' Strip off the leading '@' from the parameter name and use it as the column name
                    aAndClause.Add("[" & prmParameter.ParameterName.Trim("@"c) & "] = " & prmParameter.ParameterName)
                Next
                ' With @fldProductLocationActive = True and strOrderBy "[fldProductLocationID]",
                ' the text ends in WHERE [fldProductLocationActive] = @fldProductLocationActive
                ' ORDER BY [fldProductLocationID].
                If aAndClause.Count > 0 Then strSQL &= " WHERE " & Join(aAndClause.ToArray(), " AND ")
                ' This is appended after the WHERE clause because ORDER BY must follow it.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cnnConnection As New SqlConnection(g_strConnectionString)
                    cnnConnection.Open()
                    Using cmdSelectCommand As New SqlCommand(strSQL, cnnConnection)
                        cmdSelectCommand.CommandTimeout = 60
                        ' Only the filter parameters are bound; the ordering is plain SQL text.
                        cmdSelectCommand.Parameters.AddRange(aspParams)
                        Using sqlDataAdapter As New SqlDataAdapter(cmdSelectCommand)
                            dsProductLocation = New clsDsProductLocation
                            sqlDataAdapter.Fill(dsProductLocation, "ProductLocation")
                        End Using
                    End Using
                    cnnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
            Return dsProductLocation
        End Using
    End Function
    ''' <summary>
    ''' Filters like GetDataTableLike but returns a typed data set: string values are matched with
    ''' LIKE, and all other values with =.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductLocation
        Using Trace As New TraceObject
            Dim dsProductLocation As clsDsProductLocation
            Try
                Dim strSQL As String
                Dim aAndClause As New List(Of String)
                strSQL = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                For Each prmParameter As SqlClient.SqlParameter In aspParams
                    If Not prmParameter.ParameterName.StartsWith("@") Then _
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParameter.ParameterName)
                    ' Strip off the leading '@' from the parameter name and use it as the column name
                    ' and use a LIKE if the value is a string otherwise use =
                    If TypeOf prmParameter.Value Is String Then
                        ' The pattern comes entirely from the value, so "%" alone matches every
                        ' non-null description.
                        aAndClause.Add("[" & prmParameter.ParameterName.Trim("@"c) & "] LIKE " & prmParameter.ParameterName)
                    Else
                        aAndClause.Add("[" & prmParameter.ParameterName.Trim("@"c) & "] = " & prmParameter.ParameterName)
                    End If
                Next
                ' With no parameters there is no WHERE clause, and every row is returned.
                If aAndClause.Count > 0 Then strSQL &= " WHERE " & Join(aAndClause.ToArray(), " AND ")
                Using cnnConnection As New SqlConnection(g_strConnectionString)
                    cnnConnection.Open()
                    Using cmdSelectCommand As New SqlCommand(strSQL, cnnConnection)
                        cmdSelectCommand.CommandTimeout = 60
                        cmdSelectCommand.Parameters.AddRange(aspParams)
                        Using sqlDataAdapter As New SqlDataAdapter(cmdSelectCommand)
                            dsProductLocation = New clsDsProductLocation
                            sqlDataAdapter.Fill(dsProductLocation, "ProductLocation")
                        End Using
                    End Using
                    cnnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
            Return dsProductLocation
        End Using
    End Function
    ''' <summary>
    ''' Combines the LIKE filtering of GetDataSetLike with the ordering of GetDataSetSort.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductLocation
        Using Trace As New TraceObject
            Dim dsProductLocation As clsDsProductLocation
            Try
                Dim strSQL As String
                Dim aAndClause As New List(Of String)
                strSQL = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                For Each prmParameter As SqlClient.SqlParameter In aspParams
                    If Not prmParameter.ParameterName.StartsWith("@") Then _
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParameter.ParameterName)
                    ' Strip off the leading '@' from the parameter name and use it as the column name
                    ' and use a LIKE if the value is a string otherwise use =
                    If TypeOf prmParameter.Value Is String Then
                        aAndClause.Add("[" & prmParameter.ParameterName.Trim("@"c) & "] LIKE " & prmParameter.ParameterName)
                    Else
                        aAndClause.Add("[" & prmParameter.ParameterName.Trim("@"c) & "] = " & prmParameter.ParameterName)
                    End If
                Next
                If aAndClause.Count > 0 Then strSQL &= " WHERE " & Join(aAndClause.ToArray(), " AND ")
                ' Appended after the optional WHERE; an empty strOrderBy becomes ORDER BY (SELECT
                ' NULL).
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cnnConnection As New SqlConnection(g_strConnectionString)
                    cnnConnection.Open()
                    Using cmdSelectCommand As New SqlCommand(strSQL, cnnConnection)
                        cmdSelectCommand.CommandTimeout = 60
                        ' The placeholders in the WHERE text are bound to these same parameter
                        ' objects by name.
                        cmdSelectCommand.Parameters.AddRange(aspParams)
                        Using sqlDataAdapter As New SqlDataAdapter(cmdSelectCommand)
                            dsProductLocation = New clsDsProductLocation
                            ' The rows go to the "ProductLocation" table of the new data set in
                            ' the order the server returned them.
                            sqlDataAdapter.Fill(dsProductLocation, "ProductLocation")
                        End Using
                    End Using
                    cnnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
            Return dsProductLocation
        End Using
    End Function
#End Region
#Region "Public Overloads Shared Function GetDataSet(ByVal alngfldProductLocationID As Long) As clsDsProductLocation"
    ' Returns a data set given the table's Primary Key

    Friend Shared Function GetDataSet(ByVal lngfldProductLocationID As Long) As clsDsProductLocation
        ' Looks up rows by fldProductLocationID and returns a typed data set whose
        ' "ProductLocation" table is empty when the ID is not found.
        Using Trace As New TraceObject
            Dim dsProductLocation As clsDsProductLocation
            Try
                ' The SQL text is fixed, with the ID supplied only through the
                ' @fldProductLocationID parameter.
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] WHERE [fldProductLocationID] = @fldProductLocationID"
                Using cnnConnection As New SqlConnection(g_strConnectionString)
                    cnnConnection.Open()
                    Using cmdSelectCommand As New SqlCommand(strSQL, cnnConnection)
                        cmdSelectCommand.CommandTimeout = 60
                        ' AddWithValue binds the Long as a bigint parameter.
                        cmdSelectCommand.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)
                        Using sqlDataAdapter As New SqlDataAdapter(cmdSelectCommand)
                            dsProductLocation = New clsDsProductLocation
                            ' The data set is created just before Fill, so each call returns a new
                            ' instance that shares nothing with earlier calls.
                            sqlDataAdapter.Fill(dsProductLocation, "ProductLocation")
                        End Using
                    End Using
                    cnnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
            Return dsProductLocation
        End Using
    End Function
    ''' <summary>
    ''' Performs the key lookup of GetDataSet(Long) and appends ORDER BY strOrderBy, or ORDER BY
    ''' (SELECT NULL) when it is empty.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, lngfldProductLocationID As Long) As clsDsProductLocation
        Using Trace As New TraceObject
            Dim dsProductLocation As clsDsProductLocation
            Try
                ' The ordering is joined after the fixed WHERE clause, so strOrderBy must be only
                ' an ORDER BY list.
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] WHERE [fldProductLocationID] = @fldProductLocationID" & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cnnConnection As New SqlConnection(g_strConnectionString)
                    cnnConnection.Open()
                    Using cmdSelectCommand As New SqlCommand(strSQL, cnnConnection)
                        cmdSelectCommand.CommandTimeout = 60
                        cmdSelectCommand.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)
                        Using sqlDataAdapter As New SqlDataAdapter(cmdSelectCommand)
                            dsProductLocation = New clsDsProductLocation
                            sqlDataAdapter.Fill(dsProductLocation, "ProductLocation")
                        End Using
                    End Using
                    cnnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
            Return dsProductLocation
        End Using
    End Function
#End Region
    ''' <summary>
    ''' Runs the same query as GetDataSet(Long) and returns the same data set shape. Only the error
    ''' message differs, naming GetRecord.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal lngfldProductLocationID As Long) As clsDsProductLocation
        Using Trace As New TraceObject
            Dim dsProductLocation As clsDsProductLocation
            Try
                ' Filtering on fldProductLocationID alone means a missing ID yields an empty table
                ' rather than an error.
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] WHERE [fldProductLocationID] = @fldProductLocationID"
                Using cnnConnection As New SqlConnection(g_strConnectionString)
                    cnnConnection.Open()
                    Using cmdSelectCommand As New SqlCommand(strSQL, cnnConnection)
                        cmdSelectCommand.CommandTimeout = 60
                        cmdSelectCommand.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)
                        Using sqlDataAdapter As New SqlDataAdapter(cmdSelectCommand)
                            dsProductLocation = New clsDsProductLocation
                            sqlDataAdapter.Fill(dsProductLocation, "ProductLocation")
                        End Using
                    End Using
                    cnnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                ' The GetRecord prefix in this message is the only sign in a caught error of which
                ' method failed.
                Throw New ApplicationException("clsDbProductLocation.GetRecord: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
            Return dsProductLocation
        End Using
    End Function
    ''' <summary>
    ''' Filters with = on every parameter, as GetDataSet(ParamArray) does. Nothing in the query
    ''' limits the result to one row, and with no parameters every row of the table is returned.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductLocation
        Using Trace As New TraceObject
            Dim dsProductLocation As clsDsProductLocation
            Try
                Dim strSQL As String
                Dim aAndClause As New List(Of String)
                strSQL = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                For Each prmParameter As SqlClient.SqlParameter In aspParams
                    If Not prmParameter.ParameterName.StartsWith("@") Then _
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmParameter.ParameterName)
                    ' Strip off the leading '@' from the parameter name and use it as the column name
                    aAndClause.Add("[" & prmParameter.ParameterName.Trim("@"c) & "] = " & prmParameter.ParameterName)
                Next
                ' Conditions are joined with AND; a parameter named after a column that does not
                ' exist fails at the server.
                If aAndClause.Count > 0 Then strSQL &= " WHERE " & Join(aAndClause.ToArray(), " AND ")
                Using cnnConnection As New SqlConnection(g_strConnectionString)
                    cnnConnection.Open()
                    Using cmdSelectCommand As New SqlCommand(strSQL, cnnConnection)
                        cmdSelectCommand.CommandTimeout = 60
                        ' Each parameter object is attached as passed and must not already belong
                        ' to another command.
                        cmdSelectCommand.Parameters.AddRange(aspParams)
                        Using sqlDataAdapter As New SqlDataAdapter(cmdSelectCommand)
                            dsProductLocation = New clsDsProductLocation
                            ' The data set is filled under the "ProductLocation" table name, as in
                            ' the other data set methods.
                            sqlDataAdapter.Fill(dsProductLocation, "ProductLocation")
                        End Using
                    End Using
                    cnnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetRecord: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
            ' On success this returns the filled data set; every failure has already been rethrown
            ' from a Catch.
            Return dsProductLocation
        End Using
    End Function

End Class
