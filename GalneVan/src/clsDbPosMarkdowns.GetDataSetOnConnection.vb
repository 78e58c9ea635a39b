' Reads rows from the PosMarkdowns table into new clsDtPosMarkdowns tables or clsDsPosMarkdowns
' data sets through a SqlDataAdapter on a connection the caller supplies. The methods come in
' three filter families: no filter, a list of SqlParameters whose names pick the columns to match,
' and a single POSMarkdownID. Each family has a variant that adds an ORDER BY. Every method
' selects the same five columns, sets a 60-second command timeout and passes failures to a
' TraceObject before rethrowing them wrapped in an ApplicationException. The methods share no
' state, so each call stands alone and they can be called in any order.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosMarkdowns

#Region " Retrieve Methods "

    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosMarkdowns
        ' The profiler is created before any SQL is built. Using disposes it only after the return
        ' value is set or an exception leaves the method, so it spans the whole call, including
        ' the catch blocks that report to it.
        Using Profiler As New TraceObject()
            Try
                Dim strSql As String
                Dim aspParam As SqlParameter
                ' Collects one condition per parameter, in argument order, for the WHERE clause
                ' built below.
                Dim strTemp As New Generic.List(Of String)

                strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"

                For Each aspParam In aspParams
                    ' The check runs before anything reaches the server. A throw here lands in the
                    ' general Catch below, so the caller receives an ApplicationException that
                    ' wraps this one.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Trim('@'c) removes the marker from both ends to get the column name, so
                    ' "@POSMarkdownName" becomes "[POSMarkdownName] = @POSMarkdownName". The
                    ' stripped name must match a PosMarkdowns column exactly, or the server
                    ' rejects the query.
                    strTemp.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next aspParam

                ' With zero parameters no WHERE is added, so the query returns every row rather
                ' than none.
                If strTemp.Count > 0 Then
                    ' Two parameters, @POSMarkdownType and @POSMarkdownEnabled, produce " WHERE
                    ' [POSMarkdownType] = @POSMarkdownType AND [POSMarkdownEnabled] =
                    ' @POSMarkdownEnabled". A row must satisfy all conditions.
                    strSql = strSql & " WHERE " & Join(strTemp.ToArray, " AND ")
                End If

                ' strOrderBy is appended as given and must be valid ORDER BY text, such as
                ' "[POSMarkdownName] ASC".
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmdCommand As New SqlCommand(strSql, scConnection)
                    ' Sixty seconds replaces SqlCommand's default of thirty. A slower query fails
                    ' through the general Catch.
                    scmdCommand.CommandTimeout = 60

                    ' The caller's own SqlParameter instances are attached to this command. Their
                    ' Value fills the placeholders written into the WHERE text, and their types
                    ' come from how the caller built them.
                    scmdCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        Dim dtTable As New clsDtPosMarkdowns

                        ' Fill opens scConnection itself if it is closed and closes it again
                        ' afterwards. A connection that was already open is left open.
                        sdaAdapter.Fill(dtTable)

                        ' Returning inside the nested Using blocks still disposes the adapter, the
                        ' command and the profiler before the caller resumes. The returned table
                        ' is not disposed.
                        Return dtTable
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' A thread abort is recorded and rethrown unchanged, so it is never converted into
                ' the ApplicationException below.
                Profiler.Exception(exThread)
                Throw

            Catch ex As Exception
                Profiler.Exception(ex)
                ' Any other failure is reported to the profiler and rethrown as an
                ' ApplicationException with the original as InnerException. This covers the '@'
                ' check, an invalid ORDER BY text, an unknown column and a timeout.
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataTable: Error retrieving " &
                                               "data from table ""PosMarkdowns"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters like the parameter form of GetDataTableSort, but picks the operator from each
    ''' parameter's value. It adds no ORDER BY, so row order is left to the server.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosMarkdowns
        Using Profiler As New TraceObject()
            Try
                Dim strSql As String
                Dim aspParam As SqlParameter
                Dim strTemp As New Generic.List(Of String)

                strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' A String value becomes a LIKE pattern, so the caller supplies any wildcards.
                    ' The value "%Sale%" on @POSMarkdownName matches names containing Sale, while
                    ' "Sale" alone matches only that text, apart from LIKE's own special
                    ' characters such as _ and [.
                    If TypeOf (aspParam.Value) Is String Then
                        strTemp.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        ' Values that are not String, including Nothing and DBNull.Value, take
                        ' this branch. For example, Integer 2 on @POSMarkdownType gives
                        ' "[POSMarkdownType] = @POSMarkdownType".
                        strTemp.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next aspParam

                If strTemp.Count > 0 Then
                    ' String and non-string conditions can be mixed in one call, for example
                    ' "[POSMarkdownName] LIKE @POSMarkdownName AND [POSMarkdownEnabled] =
                    ' @POSMarkdownEnabled".
                    strSql = strSql & " WHERE " & Join(strTemp.ToArray, " AND ")
                End If

                Using scmdCommand As New SqlCommand(strSql, scConnection)
                    scmdCommand.CommandTimeout = 60

                    ' The parameter values are sent unchanged, so a LIKE pattern reaches the
                    ' server exactly as the caller wrote it.
                    scmdCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        Dim dtTable As New clsDtPosMarkdowns

                        ' Rows go into a freshly created table, so the result holds only this
                        ' query's rows. When nothing matches, the result is an empty table, not
                        ' Nothing.
                        sdaAdapter.Fill(dtTable)

                        Return dtTable
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' Same abort handling as the other retrieve methods: it is logged and rethrown as
                ' is.
                Profiler.Exception(exThread)
                Throw

            Catch ex As Exception
                Profiler.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataTable: Error retrieving " &
                                               "data from table ""PosMarkdowns"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosMarkdowns
        Using Profiler As New TraceObject()
            Try
                Dim strSql As String
                Dim aspParam As SqlParameter
                Dim strTemp As New Generic.List(Of String)

                strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' The test uses the runtime type of Value, not the parameter's declared
                    ' SqlDbType, so a string held in an Int parameter would still produce LIKE.
                    If TypeOf (aspParam.Value) Is String Then
                        strTemp.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        strTemp.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next aspParam

                If strTemp.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(strTemp.ToArray, " AND ")
                End If

                ' An empty or Nothing strOrderBy still needs a complete clause. ORDER BY (SELECT
                ' NULL) is accepted by SQL Server but imposes no order, so rows come back in
                ' whatever order the server produces.
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmdCommand As New SqlCommand(strSql, scConnection)
                    scmdCommand.CommandTimeout = 60

                    scmdCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        Dim dtTable As New clsDtPosMarkdowns

                        ' Fill runs the SELECT once and adds every returned row. Tie order under
                        ' strOrderBy is whatever the server returns.
                        sdaAdapter.Fill(dtTable)

                        Return dtTable
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                Profiler.Exception(exThread)
                Throw

            Catch ex As Exception
                Profiler.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataTable: Error retrieving " &
                                               "data from table ""PosMarkdowns"": " & ex.Message, ex)

            End Try
        End Using
    End Function


    ''' <summary>
    ''' Loads the rows whose POSMarkdownID equals the given integer into a new table. No match gives
    ''' an empty table. The ID is always bound as a parameter and never written into the SQL text.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal intPOSMarkdownID As Integer) As clsDtPosMarkdowns
        Using Profiler As New TraceObject()
            Try
                Dim strSql As String = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM " &
                                       "[PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID"

                Using scmdCommand As New SqlCommand(strSql, scConnection)
                    scmdCommand.CommandTimeout = 60

                    ' AddWithValue infers the SQL type from the Integer argument, so
                    ' @POSMarkdownID is sent as an int.
                    scmdCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        Dim dtTable As New clsDtPosMarkdowns

                        ' The adapter opens and closes scConnection as needed, exactly as in the
                        ' parameter overloads.
                        sdaAdapter.Fill(dtTable)

                        Return dtTable
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                Profiler.Exception(exThread)
                Throw

            Catch ex As Exception
                Profiler.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataTable: Error retrieving " &
                                               "data from table ""PosMarkdowns"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' ID lookup with ordering. Because the WHERE clause pins the ID, strOrderBy only orders rows
    ''' that share that ID.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intPOSMarkdownID As Integer) As clsDtPosMarkdowns
        Using Profiler As New TraceObject()
            Try
                ' The sort text follows the ID condition directly, giving for example "... WHERE
                ' [POSMarkdownID] = @POSMarkdownID ORDER BY [POSMarkdownName] DESC". An empty
                ' strOrderBy falls back to (SELECT NULL).
                Dim strSql As String = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM " &
                                       "[PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmdCommand As New SqlCommand(strSql, scConnection)
                    scmdCommand.CommandTimeout = 60

                    ' Only the ID is parameterised here. Anything in strOrderBy is already part of
                    ' the SQL text.
                    scmdCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        Dim dtTable As New clsDtPosMarkdowns

                        sdaAdapter.Fill(dtTable)

                        Return dtTable
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                Profiler.Exception(exThread)
                Throw

            Catch ex As Exception
                Profiler.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataTable: Error retrieving " &
                                               "data from table ""PosMarkdowns"": " & ex.Message, ex)

            End Try
        End Using
    End Function


    ''' <summary>
    ''' Loads the entire table, with no filter or ordering, into a new clsDsPosMarkdowns. Because
    ''' this overload has no ParamArray, a call of GetDataSet(conn) resolves here and not to the
    ''' parameter form.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsPosMarkdowns
        Using Profiler As New TraceObject()
            Try
                Dim strSql As String = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"

                Using scmdCommand As New SqlCommand(strSql, scConnection)
                    scmdCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        Dim dsDataSet As New clsDsPosMarkdowns

                        ' The name "PosMarkdowns" directs the rows into the data set's table of
                        ' that name. The adapter creates that table if the data set does not
                        ' already have it.
                        sdaAdapter.Fill(dsDataSet, "PosMarkdowns")

                        Return dsDataSet
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                Profiler.Exception(exThread)
                Throw

            Catch ex As Exception
                Profiler.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving " &
                                               "data from table ""PosMarkdowns"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Whole table, sorted. With an empty strOrderBy it returns the same rows as GetDataSet(conn),
    ''' just with a trailing ORDER BY (SELECT NULL).
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsPosMarkdowns
        Using Profiler As New TraceObject()
            Try
                ' strOrderBy is the only variable part of this statement. With no WHERE, it orders
                ' every row of the table.
                Dim strSql As String = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmdCommand As New SqlCommand(strSql, scConnection)
                    scmdCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        Dim dsDataSet As New clsDsPosMarkdowns

                        ' Filling by table name puts the rows in the same place as the other
                        ' data-set methods, so callers can read the result identically.
                        sdaAdapter.Fill(dsDataSet, "PosMarkdowns")

                        Return dsDataSet
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                Profiler.Exception(exThread)
                Throw

            Catch ex As Exception
                Profiler.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving " &
                                               "data from table ""PosMarkdowns"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Data-set counterpart of the equality filter. It builds the same WHERE as the parameter form
    ''' of GetDataTableSort, without an ORDER BY. An explicitly empty array returns every row.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosMarkdowns
        Using Profiler As New TraceObject()
            Try
                Dim strSql As String
                Dim aspParam As SqlParameter
                Dim strTemp As New Generic.List(Of String)

                strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Every condition uses "=", even for String values. A value containing % is
                    ' therefore compared literally, unlike in GetDataSetLike.
                    strTemp.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next aspParam

                If strTemp.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(strTemp.ToArray, " AND ")
                End If

                Using scmdCommand As New SqlCommand(strSql, scConnection)
                    scmdCommand.CommandTimeout = 60

                    ' Each value is sent as the caller set it, so the parameter's type must suit
                    ' the column it filters.
                    scmdCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        Dim dsDataSet As New clsDsPosMarkdowns

                        ' A parameter naming a column that does not exist causes the server error
                        ' here, which the general Catch then wraps.
                        sdaAdapter.Fill(dsDataSet, "PosMarkdowns")

                        Return dsDataSet
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                Profiler.Exception(exThread)
                Throw

            Catch ex As Exception
                Profiler.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving " &
                                               "data from table ""PosMarkdowns"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Equality filter plus caller-chosen ordering, returned as a data set. Conditions are ANDed as
    ''' in GetDataSet's parameter form.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosMarkdowns
        Using Profiler As New TraceObject()
            Try
                Dim strSql As String
                Dim aspParam As SqlParameter
                Dim strTemp As New Generic.List(Of String)

                strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' The name is reused unchanged as the placeholder. The "@" check above
                    ' therefore guarantees both halves of the condition line up, as in
                    ' "[POSMarkdownID] = @POSMarkdownID".
                    strTemp.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next aspParam

                If strTemp.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(strTemp.ToArray, " AND ")
                End If

                ' Ordering is appended after the optional WHERE, so it applies to the filtered
                ' rows only.
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmdCommand As New SqlCommand(strSql, scConnection)
                    scmdCommand.CommandTimeout = 60

                    scmdCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        Dim dsDataSet As New clsDsPosMarkdowns

                        sdaAdapter.Fill(dsDataSet, "PosMarkdowns")

                        Return dsDataSet
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                Profiler.Exception(exThread)
                Throw

            Catch ex As Exception
                Profiler.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving " &
                                               "data from table ""PosMarkdowns"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Data-set version of GetDataTableLike. String values are matched with LIKE, other values by
    ''' equality, and no ordering is applied.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosMarkdowns
        Using Profiler As New TraceObject()
            Try
                Dim strSql As String
                Dim aspParam As SqlParameter
                Dim strTemp As New Generic.List(Of String)

                strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Wildcards come from the caller's value. "%" alone on a String parameter
                    ' matches every non-null value of that column.
                    If TypeOf (aspParam.Value) Is String Then
                        strTemp.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        strTemp.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next aspParam

                If strTemp.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(strTemp.ToArray, " AND ")
                End If

                Using scmdCommand As New SqlCommand(strSql, scConnection)
                    scmdCommand.CommandTimeout = 60

                    scmdCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        Dim dsDataSet As New clsDsPosMarkdowns

                        ' Matching rows land in the data set's PosMarkdowns table. An empty result
                        ' still returns the data set.
                        sdaAdapter.Fill(dsDataSet, "PosMarkdowns")

                        Return dsDataSet
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                Profiler.Exception(exThread)
                Throw

            Catch ex As Exception
                Profiler.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving " &
                                               "data from table ""PosMarkdowns"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Data-set version of GetDataTableLikeSort: per-value choice of LIKE or "=", then the caller's
    ''' ORDER BY or (SELECT NULL).
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosMarkdowns
        Using Profiler As New TraceObject()
            Try
                Dim strSql As String
                Dim aspParam As SqlParameter
                Dim strTemp As New Generic.List(Of String)

                strSql = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM [PosMarkdowns]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Only a value whose runtime type is String takes the LIKE branch. Dates,
                    ' numbers and booleans compare with "=".
                    If TypeOf (aspParam.Value) Is String Then
                        strTemp.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        strTemp.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next aspParam

                If strTemp.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(strTemp.ToArray, " AND ")
                End If

                ' Sorting happens on the server after filtering, so the data set's table receives
                ' rows already in strOrderBy's order.
                strSql = strSql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmdCommand As New SqlCommand(strSql, scConnection)
                    scmdCommand.CommandTimeout = 60

                    scmdCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        Dim dsDataSet As New clsDsPosMarkdowns

                        sdaAdapter.Fill(dsDataSet, "PosMarkdowns")

                        Return dsDataSet
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                Profiler.Exception(exThread)
                Throw

            Catch ex As Exception
                Profiler.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving " &
                                               "data from table ""PosMarkdowns"": " & ex.Message, ex)

            End Try
        End Using
    End Function


    ''' <summary>
    ''' Loads the rows with the given POSMarkdownID into a new data set. No match gives a data set
    ''' whose PosMarkdowns table has no rows.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal intPOSMarkdownID As Integer) As clsDsPosMarkdowns
        Using Profiler As New TraceObject()
            Try
                Dim strSql As String = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM " &
                               "[PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID"

                Using scmdCommand As New SqlCommand(strSql, scConnection)
                    scmdCommand.CommandTimeout = 60

                    ' The Integer argument fixes the parameter type as int, matching the other ID
                    ' lookups.
                    scmdCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        Dim dsDataSet As New clsDsPosMarkdowns

                        sdaAdapter.Fill(dsDataSet, "PosMarkdowns")

                        Return dsDataSet
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                Profiler.Exception(exThread)
                Throw

            Catch ex As Exception
                Profiler.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving " &
                                               "data from table ""PosMarkdowns"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Data-set ID lookup with ordering. An empty strOrderBy uses the (SELECT NULL) fallback as
    ''' elsewhere.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intPOSMarkdownID As Integer) As clsDsPosMarkdowns
        Using Profiler As New TraceObject()
            Try
                ' strOrderBy is concatenated after the bound ID condition, so only the ID is sent
                ' as a parameter.
                Dim strSql As String = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM " &
                               "[PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmdCommand As New SqlCommand(strSql, scConnection)
                    scmdCommand.CommandTimeout = 60

                    scmdCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        Dim dsDataSet As New clsDsPosMarkdowns

                        sdaAdapter.Fill(dsDataSet, "PosMarkdowns")

                        Return dsDataSet
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                Profiler.Exception(exThread)
                Throw

            Catch ex As Exception
                Profiler.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving " &
                                               "data from table ""PosMarkdowns"": " & ex.Message, ex)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same query as GetDataSet(scConnection, intPOSMarkdownID) and returns the same kind
    ''' of data set. Only the method name in its error message differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal intPOSMarkdownID As Integer) As clsDsPosMarkdowns
        Using Profiler As New TraceObject()
            Try
                Dim strSql As String = "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] FROM " &
                               "[PosMarkdowns] WHERE [POSMarkdownID] = @POSMarkdownID"

                Using scmdCommand As New SqlCommand(strSql, scConnection)
                    scmdCommand.CommandTimeout = 60

                    scmdCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)

                    Using sdaAdapter As New SqlDataAdapter(scmdCommand)
                        Dim dsDataSet As New clsDsPosMarkdowns

                        ' Rows go into the "PosMarkdowns" table of the data set, where the ID
                        ' lookup overloads also put them.
                        sdaAdapter.Fill(dsDataSet, "PosMarkdowns")

                        Return dsDataSet
                    End Using
                End Using

            Catch exThread As Threading.ThreadAbortException
                Profiler.Exception(exThread)
                Throw

            Catch ex As Exception
                Profiler.Exception(ex)
                ' The message prefix names GetRecord rather than GetDataSet, and the original
                ' error stays available as InnerException.
                Throw New ApplicationException("clsDbPosMarkdowns.GetRecord: Error retrieving " &
                                               "data from table ""PosMarkdowns"": " & ex.Message, ex)

            End Try
        End Using
    End Function

#End Region

End Class
