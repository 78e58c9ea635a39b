' Reads rows of the DiscountReason table into a typed table (clsDtDiscountReason) or a typed data
' set (clsDsDiscountReason), and each call opens and closes its own connection from
' g_strConnectionString. The methods differ only in how they build the WHERE and ORDER BY clauses:
' there may be none, a single ID, or a list of SqlParameters. For a list, each parameter name
' without its '@' becomes a column name, and the conditions are joined with AND; the Like variants
' use LIKE for string values. Sort variants pass their clause through CheckOrderBy, which accepts
' only column lists with an optional ASC or DESC. Every query method hands a failure to its
' TraceObject, rethrows thread aborts unchanged, and wraps all other errors in an
' ApplicationException that keeps the original as its inner exception.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbDiscountReason
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' This function will generate a data table
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtDiscountReason
        ' The TraceObject spans the whole call and is disposed when the call ends, whether the
        ' query succeeds or throws. Both catch blocks hand it the exception before rethrowing.
        Using objFrame As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim astrWhere As New List(Of String)

                ' Every query here lists the same three columns in the same order, so the typed
                ' result has the same shape whichever method filled it.
                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
                ' Each parameter adds one condition. With no parameters the list stays empty, and
                ' the query returns every row. For example, @fldDiscountResonDescription =
                ' "Staff%" with @fldDiscountResonActive = True gives "WHERE
                ' [fldDiscountResonDescription] LIKE @fldDiscountResonDescription AND
                ' [fldDiscountResonActive] = @fldDiscountResonActive".
                For Each aspParam In aspParams
                    ' The parameter name is both the placeholder and the source of the column
                    ' name, so it must start with '@'. This check runs before any connection
                    ' opens, and its exception is caught below and wrapped like any other failure.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Only values whose runtime type is String get LIKE; numbers, booleans and
                    ' DBNull get =. The string is used as the pattern exactly as given, so the
                    ' caller supplies any % or _ wildcards. Without wildcards, LIKE matches the
                    ' whole value.
                    If TypeOf aspParam.Value Is String Then
                        ' Trim removes '@' from both ends of the name, so
                        ' "@fldDiscountResonActive" becomes the column [fldDiscountResonActive].
                        ' That name goes into the SQL text as it stands, so it has to be a column
                        ' of DiscountReason.
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                ' The WHERE keyword is added only when at least one condition exists, because a
                ' bare WHERE would not parse.
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                ' Each call opens a connection of its own. The Using block closes and disposes it
                ' even when Open, the query or Fill throws, so the explicit Close further down
                ' runs only on the normal path.
                Using sqconn As New SqlConnection(g_strConnectionString)
                    sqconn.Open()
                    Using sqcmdData As New SqlCommand(strSQL, sqconn)
                        ' A query that runs longer than 60 seconds fails with a timeout, which
                        ' reaches the caller wrapped in ApplicationException.
                        sqcmdData.CommandTimeout = 60
                        ' The same parameter objects that produced the WHERE text are attached
                        ' here, so placeholders and values line up. ADO.NET lets a SqlParameter
                        ' belong to only one command's collection, so callers pass new parameter
                        ' objects on each call.
                        sqcmdData.Parameters.AddRange(aspParams)
                        Using sqdadData As New SqlDataAdapter(sqcmdData)
                            ' Assigning to the function name sets the return value. The typed
                            ' table is created only once the command is ready, so nothing is
                            ' returned if building or opening fails.
                            GetDataTableLike = New clsDtDiscountReason()
                            ' Fill runs the query and loads the rows into the typed table. With no
                            ' matches, the table comes back empty rather than Nothing.
                            sqdadData.Fill(GetDataTableLike)
                        End Using
                    End Using
                    sqconn.Close()
                End Using

            Catch objEx As Threading.ThreadAbortException
                ' A thread abort goes to the trace object and is rethrown as is, so it keeps its
                ' own type instead of being wrapped.
                objFrame.Exception(objEx)
                Throw

            Catch objEx As Exception
                ' Any other failure, including the '@' check above and SQL errors such as an
                ' unknown column, is rethrown as ApplicationException with the original as its
                ' inner exception. Callers therefore catch one type and can still read the cause.
                objFrame.Exception(objEx)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & objEx.Message, objEx)
            End Try
        End Using
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' This function will generate a data table
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtDiscountReason
        Using objFrame As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim astrWhere As New List(Of String)

                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
                ' The WHERE clause is built exactly as in GetDataTableLike: LIKE for string
                ' values, = for everything else, joined with AND.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    If TypeOf aspParam.Value Is String Then
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                ' ORDER BY is always appended, after any WHERE. CheckOrderBy turns a null or empty
                ' sort into (SELECT NULL) and throws ArgumentException for text outside its
                ' pattern. For example, "fldDiscountResonDescription DESC" ends the query with
                ' "ORDER BY fldDiscountResonDescription DESC".
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using sqconn As New SqlConnection(g_strConnectionString)
                    sqconn.Open()
                    Using sqcmdData As New SqlCommand(strSQL, sqconn)
                        sqcmdData.CommandTimeout = 60
                        ' Parameters are attached only after the SQL text is complete. The sort
                        ' clause is plain text, so only the filter values travel as parameters.
                        sqcmdData.Parameters.AddRange(aspParams)
                        Using sqdadData As New SqlDataAdapter(sqcmdData)
                            GetDataTableLikeSort = New clsDtDiscountReason()
                            ' An empty match still returns a table, sorted or not, never Nothing.
                            sqdadData.Fill(GetDataTableLikeSort)
                        End Using
                    End Using
                    sqconn.Close()
                End Using

            Catch objEx As Threading.ThreadAbortException
                objFrame.Exception(objEx)
                Throw

            Catch objEx As Exception
                objFrame.Exception(objEx)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & objEx.Message, objEx)
            End Try
        End Using
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' This function will generate a data table
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetDataTable(ByVal lngfldDiscountResonID As Long) As clsDtDiscountReason
        Using objFrame As New TraceObject
            Try
                Dim strSQL As String
                ' The ID always travels as a parameter rather than being pasted into the text, and
                ' the query filters on that single column.
                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] WHERE [fldDiscountResonID] = @fldDiscountResonID"

                Using sqconn As New SqlConnection(g_strConnectionString)
                    sqconn.Open()
                    Using sqcmdData As New SqlCommand(strSQL, sqconn)
                        sqcmdData.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Long argument, so the ID is
                        ' sent as bigint. An ID with no row gives an empty table.
                        sqcmdData.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
                        Using sqdadData As New SqlDataAdapter(sqcmdData)
                            GetDataTable = New clsDtDiscountReason()
                            sqdadData.Fill(GetDataTable)
                        End Using
                    End Using
                    sqconn.Close()
                End Using
            Catch objEx As Threading.ThreadAbortException
                objFrame.Exception(objEx)
                Throw
            Catch objEx As Exception
                objFrame.Exception(objEx)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & objEx.Message, objEx)
            End Try
        End Using
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' This function will generate a data table
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal lngfldDiscountResonID As Long) As clsDtDiscountReason
        Using objFrame As New TraceObject
            Try
                Dim strSQL As String
                ' The sort is checked and appended in the same expression that builds the query,
                ' so an invalid clause throws before any connection opens. Because the filter is a
                ' single ID, the ordering matters only if several rows share that ID.
                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] WHERE [fldDiscountResonID] = @fldDiscountResonID ORDER BY " & CheckOrderBy(strOrderBy)

                Using sqconn As New SqlConnection(g_strConnectionString)
                    sqconn.Open()
                    Using sqcmdData As New SqlCommand(strSQL, sqconn)
                        sqcmdData.CommandTimeout = 60
                        ' The ID is bound after the ORDER BY text is in place; the placeholder
                        ' name must match the one in the WHERE clause.
                        sqcmdData.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
                        Using sqdadData As New SqlDataAdapter(sqcmdData)
                            GetDataTableSort = New clsDtDiscountReason()
                            sqdadData.Fill(GetDataTableSort)
                        End Using
                    End Using
                    sqconn.Close()
                End Using
            Catch objEx As Threading.ThreadAbortException
                objFrame.Exception(objEx)
                Throw
            Catch objEx As Exception
                objFrame.Exception(objEx)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & objEx.Message, objEx)
            End Try
        End Using
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' This function will generate a data set
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetDataSet() As clsDsDiscountReason
        Using objFrame As New TraceObject
            Try
                Dim strSQL As String
                ' There is no WHERE clause, so every row of the table is read.
                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                Using sqconn As New SqlConnection(g_strConnectionString)
                    sqconn.Open()
                    Using sqcmdData As New SqlCommand(strSQL, sqconn)
                        sqcmdData.CommandTimeout = 60
                        Using sqdadData As New SqlDataAdapter(sqcmdData)
                            GetDataSet = New clsDsDiscountReason()
                            ' Passing a table name makes the adapter load the rows into the data
                            ' set table called DiscountReason. If the data set had no table of
                            ' that name, the adapter would add a new one instead.
                            sqdadData.Fill(GetDataSet, "DiscountReason")
                        End Using
                    End Using
                    sqconn.Close()
                End Using
            Catch objEx As Threading.ThreadAbortException
                objFrame.Exception(objEx)
                Throw
            Catch objEx As Exception
                objFrame.Exception(objEx)
                Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & objEx.Message, objEx)
            End Try
        End Using
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' This function will generate a data set
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsDiscountReason
        Using objFrame As New TraceObject
            Try
                Dim strSQL As String
                ' This sorts the whole table. With a null or empty clause, CheckOrderBy yields
                ' "ORDER BY (SELECT NULL)", which leaves the row order unspecified.
                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] ORDER BY " & CheckOrderBy(strOrderBy)

                Using sqconn As New SqlConnection(g_strConnectionString)
                    sqconn.Open()
                    Using sqcmdData As New SqlCommand(strSQL, sqconn)
                        sqcmdData.CommandTimeout = 60
                        Using sqdadData As New SqlDataAdapter(sqcmdData)
                            GetDataSetSort = New clsDsDiscountReason()
                            ' The rows land in the DiscountReason table in the order the server
                            ' returned them.
                            sqdadData.Fill(GetDataSetSort, "DiscountReason")
                        End Using
                    End Using
                    sqconn.Close()
                End Using
            Catch objEx As Threading.ThreadAbortException
                objFrame.Exception(objEx)
                Throw
            Catch objEx As Exception
                objFrame.Exception(objEx)
                Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & objEx.Message, objEx)
            End Try
        End Using
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' This function will generate a data set
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsDiscountReason
        Using objFrame As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim astrWhere As New List(Of String)

                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
                ' Unlike the Like variants, every parameter gives an exact = match, string values
                ' included. "Staff%" here matches only a description that is literally Staff%.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next
                ' An empty parameter array adds no WHERE and returns all rows, the same result as
                ' the parameterless GetDataSet.
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                Using sqconn As New SqlConnection(g_strConnectionString)
                    sqconn.Open()
                    Using sqcmdData As New SqlCommand(strSQL, sqconn)
                        sqcmdData.CommandTimeout = 60
                        ' Parameter names must match the placeholders written into the WHERE text
                        ' above, which they do because both come from the same objects.
                        sqcmdData.Parameters.AddRange(aspParams)
                        Using sqdadData As New SqlDataAdapter(sqcmdData)
                            GetDataSet = New clsDsDiscountReason()
                            sqdadData.Fill(GetDataSet, "DiscountReason")
                        End Using
                    End Using
                    sqconn.Close()
                End Using

            Catch objEx As Threading.ThreadAbortException
                objFrame.Exception(objEx)
                Throw

            Catch objEx As Exception
                objFrame.Exception(objEx)
                Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & objEx.Message, objEx)
            End Try
        End Using
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' This function will generate a data set
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsDiscountReason
        Using objFrame As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim astrWhere As New List(Of String)

                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
                ' The conditions are exact = matches as in GetDataSet, and the checked sort clause
                ' follows them.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                ' A rejected clause throws here, before the connection opens, and the catch below
                ' wraps it.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using sqconn As New SqlConnection(g_strConnectionString)
                    sqconn.Open()
                    Using sqcmdData As New SqlCommand(strSQL, sqconn)
                        sqcmdData.CommandTimeout = 60
                        ' With no filter parameters, AddRange adds nothing and only the ORDER BY
                        ' shapes the query.
                        sqcmdData.Parameters.AddRange(aspParams)
                        Using sqdadData As New SqlDataAdapter(sqcmdData)
                            GetDataSetSort = New clsDsDiscountReason()
                            sqdadData.Fill(GetDataSetSort, "DiscountReason")
                        End Using
                    End Using
                    sqconn.Close()
                End Using

            Catch objEx As Threading.ThreadAbortException
                objFrame.Exception(objEx)
                Throw

            Catch objEx As Exception
                objFrame.Exception(objEx)
                Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & objEx.Message, objEx)
            End Try
        End Using
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' This function will generate a data set
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsDiscountReason
        Using objFrame As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim astrWhere As New List(Of String)

                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' String values become LIKE patterns, as in GetDataTableLike. The only
                    ' difference is the result: a data set whose DiscountReason table receives the
                    ' rows.
                    If TypeOf aspParam.Value Is String Then
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                Using sqconn As New SqlConnection(g_strConnectionString)
                    sqconn.Open()
                    Using sqcmdData As New SqlCommand(strSQL, sqconn)
                        sqcmdData.CommandTimeout = 60
                        ' The same objects that named the columns in the WHERE text also supply
                        ' the values bound here.
                        sqcmdData.Parameters.AddRange(aspParams)
                        Using sqdadData As New SqlDataAdapter(sqcmdData)
                            GetDataSetLike = New clsDsDiscountReason()
                            sqdadData.Fill(GetDataSetLike, "DiscountReason")
                        End Using
                    End Using
                    sqconn.Close()
                End Using

            Catch objEx As Threading.ThreadAbortException
                objFrame.Exception(objEx)
                Throw

            Catch objEx As Exception
                objFrame.Exception(objEx)
                Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & objEx.Message, objEx)
            End Try
        End Using
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' This function will generate a data set
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsDiscountReason
        Using objFrame As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim astrWhere As New List(Of String)

                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' A mix of string and non-string parameters gives a mix of LIKE and =
                    ' conditions, all joined with AND.
                    If TypeOf aspParam.Value Is String Then
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If
                ' The ORDER BY goes after the LIKE conditions; a null or empty clause still yields
                ' the (SELECT NULL) form.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using sqconn As New SqlConnection(g_strConnectionString)
                    sqconn.Open()
                    Using sqcmdData As New SqlCommand(strSQL, sqconn)
                        sqcmdData.CommandTimeout = 60
                        sqcmdData.Parameters.AddRange(aspParams)
                        Using sqdadData As New SqlDataAdapter(sqcmdData)
                            GetDataSetLikeSort = New clsDsDiscountReason()
                            ' A pattern that matches nothing still returns a data set with an
                            ' empty DiscountReason table.
                            sqdadData.Fill(GetDataSetLikeSort, "DiscountReason")
                        End Using
                    End Using
                    sqconn.Close()
                End Using

            Catch objEx As Threading.ThreadAbortException
                objFrame.Exception(objEx)
                Throw

            Catch objEx As Exception
                objFrame.Exception(objEx)
                Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & objEx.Message, objEx)
            End Try
        End Using
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' This function will generate a data set
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetDataSet(ByVal lngfldDiscountResonID As Long) As clsDsDiscountReason
        Using objFrame As New TraceObject
            Try
                Dim strSQL As String
                ' This is the same single-ID query as GetDataTable, filled into a data set instead
                ' of a bare table.
                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] WHERE [fldDiscountResonID] = @fldDiscountResonID"

                Using sqconn As New SqlConnection(g_strConnectionString)
                    sqconn.Open()
                    Using sqcmdData As New SqlCommand(strSQL, sqconn)
                        sqcmdData.CommandTimeout = 60
                        ' The ID is sent as bigint, inferred from the Long argument.
                        sqcmdData.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
                        Using sqdadData As New SqlDataAdapter(sqcmdData)
                            GetDataSet = New clsDsDiscountReason()
                            sqdadData.Fill(GetDataSet, "DiscountReason")
                        End Using
                    End Using
                    sqconn.Close()
                End Using
            Catch objEx As Threading.ThreadAbortException
                objFrame.Exception(objEx)
                Throw
            Catch objEx As Exception
                objFrame.Exception(objEx)
                Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & objEx.Message, objEx)
            End Try
        End Using
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' This function will generate a data set
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal lngfldDiscountResonID As Long) As clsDsDiscountReason
        Using objFrame As New TraceObject
            Try
                Dim strSQL As String
                ' This combines the ID filter with a checked sort. An invalid clause fails before
                ' the connection opens.
                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] WHERE [fldDiscountResonID] = @fldDiscountResonID ORDER BY " & CheckOrderBy(strOrderBy)

                Using sqconn As New SqlConnection(g_strConnectionString)
                    sqconn.Open()
                    Using sqcmdData As New SqlCommand(strSQL, sqconn)
                        sqcmdData.CommandTimeout = 60
                        sqcmdData.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
                        Using sqdadData As New SqlDataAdapter(sqcmdData)
                            GetDataSetSort = New clsDsDiscountReason()
                            ' The rows, if any, go into the data set's DiscountReason table.
                            sqdadData.Fill(GetDataSetSort, "DiscountReason")
                        End Using
                    End Using
                    sqconn.Close()
                End Using
            Catch objEx As Threading.ThreadAbortException
                objFrame.Exception(objEx)
                Throw
            Catch objEx As Exception
                objFrame.Exception(objEx)
                Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & objEx.Message, objEx)
            End Try
        End Using
    End Function

    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' This function will get a record
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetRecord(ByVal lngfldDiscountResonID As Long) As clsDsDiscountReason
        Using objFrame As New TraceObject
            Try
                Dim strSQL As String

                ' Runs the same query as GetDataSet(Long) and returns the same type. A missing ID
                ' gives a data set whose DiscountReason table has no rows, not Nothing and not an
                ' exception.
                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] WHERE [fldDiscountResonID] = @fldDiscountResonID"

                Using sqconn As New SqlConnection(g_strConnectionString)
                    sqconn.Open()
                    Using sqcmdData As New SqlCommand(strSQL, sqconn)
                        sqcmdData.CommandTimeout = 60
                        ' The ID is bound as a parameter, so the SQL text is identical on every
                        ' call.
                        sqcmdData.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
                        Using sqdadData As New SqlDataAdapter(sqcmdData)
                            GetRecord = New clsDsDiscountReason()
                            sqdadData.Fill(GetRecord, "DiscountReason")
                        End Using
                    End Using
                    sqconn.Close()
                End Using

            Catch objEx As Threading.ThreadAbortException
                objFrame.Exception(objEx)
                Throw

            Catch objEx As Exception
                objFrame.Exception(objEx)
                Throw New ApplicationException("clsDbDiscountReason.GetRecord: Error retrieving data from table ""DiscountReason"": " & objEx.Message, objEx)
            End Try
        End Using
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' This function will get a record
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsDiscountReason
        Using objFrame As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim astrWhere As New List(Of String)

                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
                ' The conditions are exact = matches, as in GetDataSet(ParamArray). If nothing is
                ' passed, the query has no WHERE and returns every row, so the result can hold
                ' more than one record.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                Using sqconn As New SqlConnection(g_strConnectionString)
                    sqconn.Open()
                    Using sqcmdData As New SqlCommand(strSQL, sqconn)
                        sqcmdData.CommandTimeout = 60
                        sqcmdData.Parameters.AddRange(aspParams)
                        Using sqdadData As New SqlDataAdapter(sqcmdData)
                            GetRecord = New clsDsDiscountReason()
                            ' However many rows match, they all go into the one DiscountReason
                            ' table of the returned data set.
                            sqdadData.Fill(GetRecord, "DiscountReason")
                        End Using
                    End Using
                    sqconn.Close()
                End Using

            Catch objEx As Threading.ThreadAbortException
                objFrame.Exception(objEx)
                Throw

            Catch objEx As Exception
                objFrame.Exception(objEx)
                Throw New ApplicationException("clsDbDiscountReason.GetRecord: Error retrieving data from table ""DiscountReason"": " & objEx.Message, objEx)
            End Try
        End Using
    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' This function will check that a sort clause holds only column names,
    ' brackets, dots, commas and sort directions
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
        ' A null or empty clause gives (SELECT NULL), a sort in no set order, rather than being rejected.
        If String.IsNullOrEmpty(strOrderBy) Then
            Return "(SELECT NULL)"
        End If
        ' Only comma-separated column names, optionally bracketed or dotted and each followed by
        ' at most ASC or DESC, are allowed.
        ' "[fldDiscountResonDescription] DESC, fldDiscountResonID" passes, while anything holding
        ' a quote, semicolon, hyphen or parenthesis is rejected. The pattern does not check that
        ' the names are real columns; the server reports that when the query runs.
        Dim strItem As String = "\s*(\[\w+\]|\w+)(\.(\[\w+\]|\w+))*(\s+(ASC|DESC))?\s*"
        ' The whole string must match from ^ to $, so a valid list followed by anything else
        ' fails. IgnoreCase lets asc and desc be written in any case. For example,
        ' "fldDiscountResonID ASCENDING" fails because only ASC or DESC may follow a name, while
        ' "dbo.[DiscountReason].fldDiscountResonID asc" passes.
        If Not Regex.IsMatch(strOrderBy, "^\s*(" & strItem & "(," & strItem & ")*)?$", RegexOptions.IgnoreCase) Then
            ' The ArgumentException is thrown inside the callers' Try blocks, so it reaches their
            ' callers wrapped in ApplicationException.
            Throw New ArgumentException("Invalid sort clause: " & strOrderBy)
        End If
        ' The clause comes back exactly as passed, with spacing and case unchanged, and the caller
        ' pastes it into the SQL text.
        Return strOrderBy
    End Function

End Class
