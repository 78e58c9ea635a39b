Option Strict Off
Option Explicit On
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbDiscountType

    ''' <summary>
    ''' Only a comma-separated list of column names (optionally bracketed or dotted), each optionally
    ''' followed by ASC or DESC, is allowed, so a list
    ''' like "[fldDiscountTypeDescription] DESC, fldDiscountTypeID" passes but any text containing
    ''' ';', quotes, parentheses or '-' throws. The string returned is the input itself and is
    ''' concatenated straight into the ORDER BY clause.
    ''' </summary>
    Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
        ' Nothing and the empty string both return "(SELECT NULL)". That keeps the fixed "ORDER BY
        ' " prefix in every sort overload complete while asking the server for no particular
        ' order, so callers with no sort may pass Nothing.
        If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
        ' \w in .NET also matches Unicode letters, digits and underscore. Every caller runs this
        ' inside its Try, so the ArgumentException reaches the caller wrapped in an
        ' ApplicationException, before any connection is opened.
        Dim strItem As String = "(?:\[[\w\.\s]+\]|\w+)(?:\.(?:\[[\w\.\s]+\]|\w+))*(?:\s+(?:ASC|DESC))?\s*"
        ' The ^ and $ anchors make the whole string match a sequence of items.
        ' "fldDiscountTypeActive desc,[fldDiscountTypeDescription]" passes, and IgnoreCase accepts
        ' the lowercase "desc", while "fldDiscountTypeID;x" fails at the ';'. Bracketed names may
        ' hold spaces and dots, such as "[Discount Type]". Names are not checked against the
        ' table, so an unknown column passes here and is rejected by the server. Because the item
        ' group is optional, a string of only spaces also passes and is returned as it is.
        If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, "^\s*(?:" & strItem & "(?:,\s*" & strItem & ")*)?$", RegexOptions.IgnoreCase) Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
        ' No quoting, trimming or case change is applied, so the caller's exact text, surrounding
        ' whitespace included, is what follows ORDER BY.
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Loads every DiscountType row on a new connection from g_strConnectionString, sorted by the
    ''' caller's column list.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        ' The trace object is disposed after the Try block, including when an exception is
        ' rethrown.
        Using objMonitor As New modPerformance.TraceObject
            ' The sort check runs inside this Try while the statement is built. Any failure other
            ' than a thread abort is therefore logged on objMonitor and reaches the caller as one
            ' ApplicationException.
            Try
                ' Every overload selects the same five columns in the same order. The
                ' "DiscountType" DataTable therefore gets one schema whichever overload filled it,
                ' and rows loaded by different overloads can share that table.
                Dim strSQL As String = _
                    "SELECT " & _
                        "[fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], " & _
                        "[fldDiscountTypePercentage], [DiscountTypeManagerOnly] " & _
                    "FROM [DiscountType] " & _
                    "ORDER BY " & CheckOrderBy(strOrderBy)
                ' g_strConnectionString is read on each call, so a change to it takes effect from
                ' the next call. The connection belongs to this call alone, and the Using disposes
                ' it even when Open or Fill throws.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' SqlDataAdapter.Fill finds this connection already open and leaves it open,
                    ' so its lifetime is governed by this method rather than by the adapter.
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' Sixty seconds, twice the SqlCommand default of thirty.
                        scCommand.CommandTimeout = 60
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            ' Rows are appended to the "DiscountType" table of the dataset, which
                            ' is created if absent. Nothing clears it first, so repeated calls
                            ' into one dataset accumulate rows unless that table has a primary
                            ' key.
                            sdaDataAdapter.Fill(dsDataSet, "DiscountType")
                        End Using
                    End Using
                    ' Close runs only on the success path. When an exception is thrown, the
                    ' enclosing Using still disposes the connection, which closes it.
                    scConnection.Close()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' This clause must stay before the general Exception clause, which would otherwise
                ' catch the abort as well. Here the abort is logged and rethrown without being
                ' wrapped.
                objMonitor.Exception(exThreadAbort)
                ' A bare Throw rethrows the same exception object with its original stack trace.
                Throw
            Catch exError As Exception
                ' Logging happens before wrapping, so the monitor records the original exception.
                ' The ApplicationException thrown next carries that exception as its
                ' InnerException.
                objMonitor.Exception(exError)
                ' Every overload uses this same message text, naming Fill even from FillSort, so
                ' the inner exception's stack trace is what shows which overload failed.
                Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using objMonitor As New modPerformance.TraceObject
            Try
                Dim aspParam As SqlParameter
                Dim astrWhereConditions As New List(Of String)
                ' The base text ends without a trailing space so that " WHERE " can be appended
                ' directly. With no conditions it is sent unchanged and returns the whole table.
                Dim strSQL As String = _
                    "SELECT " & _
                        "[fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], " & _
                        "[fldDiscountTypePercentage], [DiscountTypeManagerOnly] " & _
                    "FROM [DiscountType]"
                ' Called with no arguments, the ParamArray is an empty array and the loop body
                ' never runs. Passing Nothing for the array, or a Nothing element, raises
                ' NullReferenceException here, and the Catch below wraps it.
                For Each aspParam In aspParams
                    ' The name check runs for every parameter before the connection opens, so a
                    ' bad name fails without touching the database.
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' Trim removes '@' from both ends of the name, and the remaining text becomes
                    ' the bracketed column name.
                    astrWhereConditions.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                Next
                ' Two parameters, @fldDiscountTypeActive and @fldDiscountTypePercentage, give "
                ' WHERE [fldDiscountTypeActive] = @fldDiscountTypeActive AND
                ' [fldDiscountTypePercentage] = @fldDiscountTypePercentage". A row is returned
                ' only when it satisfies every condition.
                If astrWhereConditions.Count > 0 Then strSQL &= " WHERE " & Join(astrWhereConditions.ToArray, " AND ")
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The caller's own SqlParameter objects are attached to this command. A
                        ' SqlParameter can belong to only one command's collection at a time, so
                        ' passing instances that are still attached elsewhere fails here.
                        scCommand.Parameters.AddRange(aspParams)

                        ' The adapter executes the command with the attached parameters and
                        ' appends whatever rows match. A filter that matches nothing leaves the
                        ' table's row count unchanged.
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "DiscountType")
                        End Using

                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                objMonitor.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objMonitor.Exception(exError)
                ' The '@' check's own ApplicationException is caught here and wrapped again. Its
                ' message therefore appears after the common prefix, and the original exception
                ' becomes the InnerException.
                Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same exact-match filter as Fill, followed by an ORDER BY from the caller. The WHERE clause
    ''' must be appended before ORDER BY for the statement to be valid.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter)
        ' The parameter loop, the WHERE build and the sort check all run before the connection is
        ' opened. Any rejection at that stage never reaches the database.
        Using objMonitor As New modPerformance.TraceObject
            Try
                Dim aspParam As SqlParameter
                Dim astrWhereConditions As New List(Of String)
                Dim strSQL As String = _
                    "SELECT " & _
                        "[fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], " & _
                        "[fldDiscountTypePercentage], [DiscountTypeManagerOnly] " & _
                    "FROM [DiscountType]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    astrWhereConditions.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                Next
                If astrWhereConditions.Count > 0 Then strSQL &= " WHERE " & Join(astrWhereConditions.ToArray, " AND ")
                ' CheckOrderBy runs after the loop, so a parameter-name error is reported ahead of
                ' a bad sort. For example, one Boolean parameter plus "fldDiscountTypeDescription"
                ' gives "... WHERE [fldDiscountTypeActive] = @fldDiscountTypeActive ORDER BY
                ' fldDiscountTypeDescription".
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The placeholders in strSQL were produced from these same parameter
                        ' names. After AddRange, every placeholder in the text therefore has a
                        ' parameter of that name on the command.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "DiscountType")
                        End Using

                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                objMonitor.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objMonitor.Exception(exError)
                Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Like Fill, except parameters whose Value is a String are compared with LIKE, so the caller
    ''' supplies any wildcards. E.g. "Staff%" matches descriptions starting with "Staff", while
    ''' "Staff" alone matches only that exact text. All other values, Nothing included, use '='.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using objMonitor As New modPerformance.TraceObject
            Try
                Dim aspParam As SqlParameter
                Dim astrWhereConditions As New List(Of String)
                Dim strSQL As String = _
                    "SELECT " & _
                        "[fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], " & _
                        "[fldDiscountTypePercentage], [DiscountTypeManagerOnly] " & _
                    "FROM [DiscountType]"
                ' The '@' check runs before the type test, so a misnamed parameter throws whatever
                ' its Value holds.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' The test is on the runtime type of Value, so a number held in a String still
                    ' gets LIKE.
                    If TypeOf aspParam.Value Is String Then
                        ' For example, @fldDiscountTypeDescription with Value "Staff%" gives
                        ' "[fldDiscountTypeDescription] LIKE @fldDiscountTypeDescription". The
                        ' value is sent as a parameter, so '%' and '_' act as wildcards but never
                        ' become SQL text.
                        astrWhereConditions.Add("[" & aspParam.ParameterName.Trim("@") & "] LIKE " & aspParam.ParameterName)
                    Else
                        ' Booleans, numbers and DBNull.Value all take this branch. For example,
                        ' @fldDiscountTypeActive with Value True gives "[fldDiscountTypeActive] =
                        ' @fldDiscountTypeActive".
                        astrWhereConditions.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                    End If
                Next
                ' With "Staff%" and True the clause becomes " WHERE [fldDiscountTypeDescription]
                ' LIKE @fldDiscountTypeDescription AND [fldDiscountTypeActive] =
                ' @fldDiscountTypeActive".
                If astrWhereConditions.Count > 0 Then strSQL &= " WHERE " & Join(astrWhereConditions.ToArray, " AND ")
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' LIKE also treats '_' as any single character and '[' as the start of a
                        ' character set. A string value such as "A_B" therefore also matches
                        ' "AXB", even though it has no '%'.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "DiscountType")
                        End Using

                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                objMonitor.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objMonitor.Exception(exError)
                Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the LIKE/equality filter of FillLike with the caller's sort order, appended after
    ''' the WHERE clause.
    ''' </summary>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter)
        ' The checks run in a fixed order: parameter names and comparison operators first, then
        ' the sort text. All of them finish before the connection opens.
        Using objMonitor As New modPerformance.TraceObject
            Try
                Dim aspParam As SqlParameter
                Dim astrWhereConditions As New List(Of String)
                Dim strSQL As String = _
                    "SELECT " & _
                        "[fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], " & _
                        "[fldDiscountTypePercentage], [DiscountTypeManagerOnly] " & _
                    "FROM [DiscountType]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' The operator is chosen per parameter, so one call can mix LIKE on text
                    ' columns with '=' on others.
                    If TypeOf aspParam.Value Is String Then
                        astrWhereConditions.Add("[" & aspParam.ParameterName.Trim("@") & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhereConditions.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                    End If
                Next
                If astrWhereConditions.Count > 0 Then strSQL &= " WHERE " & Join(astrWhereConditions.ToArray, " AND ")
                ' ORDER BY must follow the WHERE clause in the statement. Appending it here, after
                ' the optional WHERE, keeps that order with or without conditions.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The parameters attached here are the same objects whose Value types
                        ' chose LIKE or '=' above. Changing a Value's type between the loop and
                        ' execution is not reflected in the operators.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "DiscountType")
                        End Using

                    End Using
                    scConnection.Close()
                End Using
            Catch exThreadAbort As System.Threading.ThreadAbortException
                objMonitor.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objMonitor.Exception(exError)
                Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the single row whose fldDiscountTypeID matches. If no row matches, nothing is added
    ''' and no error is raised.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal lngfldDiscountTypeID As Long)
        ' An Integer argument such as Fill(ds, 5) widens to Long, so it resolves to this overload
        ' rather than the ParamArray one.
        Using objMonitor As New modPerformance.TraceObject
            Try
                ' Only the placeholder appears in the statement text. The ID itself travels as a
                ' parameter value, and no caller text is concatenated into this statement.
                Dim strSQL As String = _
                    "SELECT " & _
                        "[fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], " & _
                        "[fldDiscountTypePercentage], [DiscountTypeManagerOnly] " & _
                    "FROM [DiscountType] " & _
                    "WHERE [fldDiscountTypeID] = @fldDiscountTypeID"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Long argument.
                        scCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "DiscountType")
                        End Using

                    End Using
                    scConnection.Close()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objMonitor.Exception(exError)
                Throw
            Catch exError As Exception
                objMonitor.Exception(exError)
                Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Same single-ID lookup with a caller-supplied sort. The WHERE clause precedes ORDER BY inside
    ''' the one literal.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal lngfldDiscountTypeID As Long)
        Using objMonitor As New modPerformance.TraceObject
            Try
                ' Here CheckOrderBy runs while the literal is built, so a rejected sort throws
                ' before the connection is created.
                Dim strSQL As String = _
                    "SELECT " & _
                        "[fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], " & _
                        "[fldDiscountTypePercentage], [DiscountTypeManagerOnly] " & _
                    "FROM [DiscountType] " & _
                    "WHERE [fldDiscountTypeID] = @fldDiscountTypeID " & _
                    "ORDER BY " & CheckOrderBy(strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The parameter name matches the placeholder in the literal above.
                        ' Renaming one without the other makes the server report a missing
                        ' parameter.
                        scCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "DiscountType")
                        End Using

                    End Using
                    scConnection.Close()
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objMonitor.Exception(exError)
                Throw
            Catch exError As Exception
                objMonitor.Exception(exError)
                Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs on the caller's connection, which this method neither opens nor closes and which stays
    ''' owned by the caller. If that connection is closed, SqlDataAdapter.Fill opens it for the call
    ''' and closes it again. If it is open, it is left open.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        ' Every failure, including one raised by the caller's connection, is logged and wrapped in
        ' the same way as the overloads that open their own connection.
        Using objMonitor As New modPerformance.TraceObject
            Try
                Dim strSQL As String = _
                    "SELECT " & _
                        "[fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], " & _
                        "[fldDiscountTypePercentage], [DiscountTypeManagerOnly] " & _
                    "FROM [DiscountType]"
                ' The command's Transaction property is never set. SqlClient refuses to run a
                ' command on a connection that has a pending local transaction unless the
                ' transaction is assigned, so this overload cannot be used inside such a
                ' transaction.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' Without a connection-level Using, an exception here leaves the caller's
                        ' connection in whatever state it was in.
                        sdaDataAdapter.Fill(dsDataSet, "DiscountType")
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objMonitor.Exception(exError)
                Throw
            Catch exError As Exception
                objMonitor.Exception(exError)
                ' No connection is disposed here, so after the error the caller still owns
                ' scConnection and decides whether to reuse it.
                Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' All rows from the caller's connection, sorted by the caller's column list. The sort is
    ''' checked before the command is built.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
        Using objMonitor As New modPerformance.TraceObject
            Try
                Dim strSQL As String = _
                    "SELECT " & _
                        "[fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], " & _
                        "[fldDiscountTypePercentage], [DiscountTypeManagerOnly] " & _
                    "FROM [DiscountType] " & _
                    "ORDER BY " & CheckOrderBy(strOrderBy)
                ' If scConnection is Nothing, the SqlCommand is still created, but
                ' SqlDataAdapter.Fill then throws InvalidOperationException. The Catch below wraps
                ' that exception like any other.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "DiscountType")
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objMonitor.Exception(exError)
                Throw
            Catch exError As Exception
                objMonitor.Exception(exError)
                Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Exact-match filter on the caller's connection. The same naming rules as the other ParamArray
    ''' overloads apply: name without '@' equals column name, conditions are joined with AND, and an
    ''' empty array returns all rows.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' The caller's connection precedes the ParamArray. Passing only a connection resolves to
        ' the two-argument overload, which applies no filter.
        Using objMonitor As New modPerformance.TraceObject
            Try
                Dim aspParam As SqlParameter
                Dim astrWhereConditions As New List(Of String)
                Dim strSQL As String = _
                    "SELECT " & _
                        "[fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], " & _
                        "[fldDiscountTypePercentage], [DiscountTypeManagerOnly] " & _
                    "FROM [DiscountType]"
                ' The loop only reads ParameterName and builds text, so no parameter is attached
                ' to anything until AddRange below.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    astrWhereConditions.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                Next
                ' With an empty array no WHERE is added, so this overload then behaves like the
                ' unfiltered one for the same connection.
                If astrWhereConditions.Count > 0 Then strSQL &= " WHERE " & Join(astrWhereConditions.ToArray, " AND ")
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The command is disposed when its Using ends, while the caller's connection
                    ' is left alone.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "DiscountType")
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objMonitor.Exception(exError)
                Throw
            Catch exError As Exception
                objMonitor.Exception(exError)
                Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Exact-match filter and caller-supplied sort on the caller's connection.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' The sort is validated only after the WHERE clause is assembled. A bad parameter name is
        ' therefore reported before a bad sort, as in the other sort overloads.
        Using objMonitor As New modPerformance.TraceObject
            Try
                Dim aspParam As SqlParameter
                Dim astrWhereConditions As New List(Of String)
                Dim strSQL As String = _
                    "SELECT " & _
                        "[fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], " & _
                        "[fldDiscountTypePercentage], [DiscountTypeManagerOnly] " & _
                    "FROM [DiscountType]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    astrWhereConditions.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                Next
                If astrWhereConditions.Count > 0 Then strSQL &= " WHERE " & Join(astrWhereConditions.ToArray, " AND ")
                ' For example, an empty strOrderBy gives "... ORDER BY (SELECT NULL)", so the
                ' statement stays valid even when no sort is wanted.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "DiscountType")
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objMonitor.Exception(exError)
                Throw
            Catch exError As Exception
                objMonitor.Exception(exError)
                Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' LIKE filter for String values and '=' for anything else, on the caller's connection.
    ''' </summary>
    Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
        ' This overload builds the same text as FillLike on a new connection, but runs it on the
        ' caller's connection. The command is attached before Fill decides whether to open that
        ' connection.
        Using objMonitor As New modPerformance.TraceObject
            Try
                Dim aspParam As SqlParameter
                Dim astrWhereConditions As New List(Of String)
                Dim strSQL As String = _
                    "SELECT " & _
                        "[fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], " & _
                        "[fldDiscountTypePercentage], [DiscountTypeManagerOnly] " & _
                    "FROM [DiscountType]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' The decision rests on the Value currently held by each parameter object. A
                    ' parameter whose Value is still Nothing is not a String, so it gets '='.
                    If TypeOf aspParam.Value Is String Then
                        astrWhereConditions.Add("[" & aspParam.ParameterName.Trim("@") & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhereConditions.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                    End If
                Next
                If astrWhereConditions.Count > 0 Then strSQL &= " WHERE " & Join(astrWhereConditions.ToArray, " AND ")
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' SqlDataAdapter.Fill opens a closed caller connection only for the duration
                    ' of this fill, as described in the two-argument overload.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "DiscountType")
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objMonitor.Exception(exError)
                Throw
            Catch exError As Exception
                objMonitor.Exception(exError)
                Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' LIKE/equality filter and caller-supplied sort on the caller's connection.
    ''' </summary>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, ByVal strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
        ' This overload combines the caller's connection, the LIKE/'=' choice and the sort. The
        ' steps run in the same order as FillLikeSort: names, operators, sort text, then
        ' execution.
        Using objMonitor As New modPerformance.TraceObject
            Try
                Dim aspParam As SqlParameter
                Dim astrWhereConditions As New List(Of String)
                Dim strSQL As String = _
                    "SELECT " & _
                        "[fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], " & _
                        "[fldDiscountTypePercentage], [DiscountTypeManagerOnly] " & _
                    "FROM [DiscountType]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    If TypeOf aspParam.Value Is String Then
                        astrWhereConditions.Add("[" & aspParam.ParameterName.Trim("@") & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhereConditions.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
                    End If
                Next
                If astrWhereConditions.Count > 0 Then strSQL &= " WHERE " & Join(astrWhereConditions.ToArray, " AND ")
                ' For example, a "Staff%" description filter with "fldDiscountTypePercentage DESC"
                ' gives "... WHERE [fldDiscountTypeDescription] LIKE @fldDiscountTypeDescription
                ' ORDER BY fldDiscountTypePercentage DESC".
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "DiscountType")
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objMonitor.Exception(exError)
                Throw
            Catch exError As Exception
                objMonitor.Exception(exError)
                Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Single-ID lookup on the caller's connection. No match adds no rows.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal lngfldDiscountTypeID As Long)
        ' An Integer ID widens to Long here too, so Fill(ds, conn, 5) resolves to this overload
        ' rather than the ParamArray one with the same first two arguments.
        Using objMonitor As New modPerformance.TraceObject
            Try
                Dim strSQL As String = _
                    "SELECT " & _
                        "[fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], " & _
                        "[fldDiscountTypePercentage], [DiscountTypeManagerOnly] " & _
                    "FROM [DiscountType] " & _
                    "WHERE [fldDiscountTypeID] = @fldDiscountTypeID"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameter is created inside this method and belongs to this command
                    ' alone, unlike the ParamArray overloads, which attach the caller's objects.
                    scCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "DiscountType")
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objMonitor.Exception(exError)
                Throw
            Catch exError As Exception
                objMonitor.Exception(exError)
                Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Single-ID lookup with a caller-supplied sort on the caller's connection.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldDiscountTypeID As Long)
        ' The sort is checked while the literal is built. A rejected sort never touches the
        ' caller's connection.
        Using objMonitor As New modPerformance.TraceObject
            Try
                Dim strSQL As String = _
                    "SELECT " & _
                        "[fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], " & _
                        "[fldDiscountTypePercentage], [DiscountTypeManagerOnly] " & _
                    "FROM [DiscountType] " & _
                    "WHERE [fldDiscountTypeID] = @fldDiscountTypeID " & _
                    "ORDER BY " & CheckOrderBy(strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The value is bound the same way as in the single-ID lookup on a new
                    ' connection, so both lookups send an identical statement and parameter.
                    scCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "DiscountType")
                    End Using
                End Using
            Catch exError As System.Threading.ThreadAbortException
                objMonitor.Exception(exError)
                Throw
            Catch exError As Exception
                objMonitor.Exception(exError)
                Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & exError.Message, exError)
            End Try
        End Using
    End Sub

End Class
