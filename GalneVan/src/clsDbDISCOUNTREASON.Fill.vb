' Loads rows of the DISCOUNTREASON table into a caller's DataSet, always under the table name
' "DISCOUNTREASON", through a set of shared overloads. They differ only in where the connection
' comes from, how rows are filtered and whether they are sorted. Each overload selects the same
' three columns, builds its SQL text, runs it through a SqlDataAdapter with a five-second timeout,
' and sends any failure through the same trace-then-wrap handling. Filters are either one ID value
' or caller-supplied SqlParameters whose names double as column names, and the "Like" variants
' switch string values to LIKE. Overloads without a connection argument open and dispose their own
' from g_strConnectionString; the others use the caller's connection and, where one is passed, its
' transaction.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbDISCOUNTREASON

#Region "Fill Methods"

    ''' <summary>
    ''' Every Sort overload calls this shared helper while it builds its SQL text, before any
    ''' connection is opened or used, so a rejected clause never reaches the server. Its
    ''' ArgumentException is thrown inside the caller's Try, so callers receive it wrapped in an
    ''' ApplicationException.
    ''' </summary>
    Private Shared Function CheckedDiscountReasonOrderBy(ByVal strOrderBy As String) As String
        ' The ORDER BY text is pasted straight into the SQL, so this pattern is the only thing
        ' keeping other syntax out. Only a comma-separated list of column names, each plain or
        ' bracketed, optionally dotted and followed by ASC or DESC, passes.
        ' "[fldDiscountResonDescription] DESC, fldDiscountResonID" is accepted, but anything
        ' else, such as a quote, semicolon, dash, parenthesis or further word, is rejected.
        ' Nothing skips the check and is returned unchanged.
        If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            ' The rejected text appears in this message, and the caller's wrapping
            ' ApplicationException repeats it through udtException.Message.
            Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Runs a filtered, sorted query on a connection it opens itself. Each parameter becomes one
    ''' AND-ed condition, with strings matched by LIKE and other values by =, and the validated
    ''' ORDER BY list is appended at the end. All SQL text is built and checked before the
    ''' connection is opened, so bad input fails without a round trip.
    ''' </summary>
    Friend Shared Sub FillLikeSort( _
    ByVal dsDataSet As DataSet, _
    ByVal strOrderBy As String, _
    ByVal ParamArray aspParams() As SqlParameter)
        ' The trace object encloses the whole Try, so it is disposed only after the handlers below
        ' have passed it the exception and rethrown.
        Using tcTimer As New TraceObject()
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim aliFields As New List(Of String)

                strSQL = _
                    "SELECT " & _
                        "[fldDiscountResonID], " & _
                        "[fldDiscountResonDescription], " & _
                        "[fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON]"

                ' Each parameter name, minus its '@', is used as a column name, so callers must
                ' name parameters after real columns. For example, "@fldDiscountResonActive"
                ' becomes "[fldDiscountResonActive] = @fldDiscountResonActive". An empty
                ' ParamArray adds no conditions, and the query then returns every row.
                For Each aspParam In aspParams
                    ' Each parameter is checked before any SQL runs, and one bad name aborts the
                    ' whole call. The ApplicationException thrown here is caught by the general
                    ' handler below and wrapped again under the Fill message prefix.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                            & aspParam.ParameterName)
                    End If
                    ' Only a String value selects LIKE, so the caller controls the wildcards. A
                    ' value of "Staff%" matches descriptions that start with "Staff", while
                    ' "Staff" with no wildcard matches only that text. Booleans, numbers and
                    ' DBNull.Value fall through to =.
                    If TypeOf aspParam.Value Is String Then
                        ' Trim removes '@' from both ends of the name, so
                        ' "@fldDiscountResonDescription" becomes the column
                        ' [fldDiscountResonDescription]. The value itself never enters the SQL
                        ' text; only the placeholder does.
                        aliFields.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        aliFields.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next

                ' For example, passing active = True and description = "Staff%" gives "... FROM
                ' [DISCOUNTREASON] WHERE [fldDiscountResonActive] = @fldDiscountResonActive AND
                ' [fldDiscountResonDescription] LIKE @fldDiscountResonDescription". Conditions
                ' appear in the order the parameters were passed.
                If aliFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(aliFields.ToArray, " AND ")
                End If
                ' ORDER BY has to follow WHERE, so it is added only after the condition list is
                ' complete, and it is validated here, still before the connection opens.
                strSQL &= " ORDER BY " & CheckedDiscountReasonOrderBy(strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' CommandTimeout is in seconds. A query that runs longer than 5 seconds
                        ' raises a SqlException, which the general handler below wraps.
                        scCommand.CommandTimeout = 5
                        ' The same SqlParameter objects that produced the placeholders are
                        ' attached here, so each placeholder in the text has a matching parameter
                        ' that carries the caller's value and type.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' Fill adds rows to the DataSet table named "DISCOUNTREASON", creating
                            ' the table if it is missing. Existing rows are kept, so repeated
                            ' calls accumulate rows unless the table has a primary key, in which
                            ' case rows with matching keys are refreshed.
                            sdaAdapter.Fill(dsDataSet, "DISCOUNTREASON")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch udtException As Threading.ThreadAbortException
                ' The abort case is caught first so that it is only traced and rethrown unchanged.
                ' If the general handler below caught it, it would be wrapped, and callers testing
                ' for an abort would no longer see one.
                tcTimer.Exception(udtException)
                Throw
            Catch udtException As Exception
                tcTimer.Exception(udtException)
                ' All failures, including the '@' and ORDER BY checks, SQL errors and timeouts,
                ' reach the caller as an ApplicationException with the original kept as
                ' InnerException. Every overload uses the same "Fill" text, so only the inner
                ' exception and stack trace show which overload failed.
                Throw New ApplicationException( _
                    "clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " _
                        & udtException.Message, udtException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the rows whose fldDiscountResonID equals the given value, on a connection it opens and
    ''' disposes itself. If no row matches, the DataSet gains no rows and no error is raised.
    ''' </summary>
    Friend Shared Sub Fill( _
    ByVal dsDataSet As DataSet, _
    ByVal lngfldDiscountResonID As Long)
        Using tcTimer As New TraceObject()
            Try
                Dim strSQL As String

                strSQL = _
                    "SELECT " & _
                        "[fldDiscountResonID], " & _
                        "[fldDiscountResonDescription], " & _
                        "[fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON] WHERE [fldDiscountResonID] = @fldDiscountResonID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        ' AddWithValue infers the SQL type from the argument, so a Long is sent as
                        ' bigint. The name here must match the placeholder in the WHERE text, or
                        ' execution fails with an undeclared-variable error.
                        scCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "DISCOUNTREASON")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch udtException As Threading.ThreadAbortException
                tcTimer.Exception(udtException)
                Throw
            Catch udtException As Exception
                tcTimer.Exception(udtException)
                Throw New ApplicationException( _
                    "clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " _
                        & udtException.Message, udtException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the same ID lookup as the matching Fill overload on its own connection, with the
    ''' validated ORDER BY list appended. The sort only affects the result when several rows share
    ''' the ID.
    ''' </summary>
    Friend Shared Sub FillSort( _
    ByVal dsDataSet As DataSet, _
    ByVal strOrderBy As String, _
    ByVal lngfldDiscountResonID As Long)
        Using tcTimer As New TraceObject()
            Try
                Dim strSQL As String

                ' CheckedDiscountReasonOrderBy runs while this string is being built, so an
                ' invalid clause throws before the connection below is created.
                strSQL = _
                    "SELECT " & _
                        "[fldDiscountResonID], " & _
                        "[fldDiscountResonDescription], " & _
                        "[fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON] WHERE [fldDiscountResonID] = @fldDiscountResonID" _
                        & " ORDER BY " & CheckedDiscountReasonOrderBy(strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "DISCOUNTREASON")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch udtException As Threading.ThreadAbortException
                tcTimer.Exception(udtException)
                Throw
            Catch udtException As Exception
                tcTimer.Exception(udtException)
                Throw New ApplicationException( _
                    "clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " _
                        & udtException.Message, udtException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads every row, with no filter, through the caller's connection, and never opens, closes or
    ''' disposes that connection. SqlDataAdapter.Fill opens a closed connection and closes it again
    ''' afterwards, and leaves an already open connection open, so this works in either state.
    ''' </summary>
    Friend Shared Sub Fill( _
    ByVal dsDataSet As DataSet, _
    ByVal scConnection As SqlConnection)
        Using tcTimer As New TraceObject()
            Try
                Dim strSQL As String

                strSQL = _
                    "SELECT " & _
                        "[fldDiscountResonID], " & _
                        "[fldDiscountResonDescription], " & _
                        "[fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON]"

                ' Only the command and adapter are disposed; the connection is still the caller's
                ' to manage after the call returns.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTREASON")
                    End Using
                End Using

            Catch udtException As Threading.ThreadAbortException
                tcTimer.Exception(udtException)
                Throw
            Catch udtException As Exception
                tcTimer.Exception(udtException)
                Throw New ApplicationException( _
                    "clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " _
                        & udtException.Message, udtException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads every row through the caller's connection, sorted by the validated list. With no WHERE
    ''' clause, ORDER BY follows the FROM clause directly.
    ''' </summary>
    Friend Shared Sub FillSort( _
    ByVal dsDataSet As DataSet, _
    ByVal strOrderBy As String, _
    ByVal scConnection As SqlConnection)
        Using tcTimer As New TraceObject()
            Try
                Dim strSQL As String

                strSQL = _
                    "SELECT " & _
                        "[fldDiscountResonID], " & _
                        "[fldDiscountResonDescription], " & _
                        "[fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON] ORDER BY " & CheckedDiscountReasonOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTREASON")
                    End Using
                End Using

            Catch udtException As Threading.ThreadAbortException
                tcTimer.Exception(udtException)
                Throw
            Catch udtException As Exception
                tcTimer.Exception(udtException)
                Throw New ApplicationException( _
                    "clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " _
                        & udtException.Message, udtException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Applies an exact-match filter on the caller's connection. Unlike the Like variants, every
    ''' parameter becomes an = condition whatever its type, so a string "Staff%" is compared
    ''' literally, percent sign included.
    ''' </summary>
    Friend Shared Sub Fill( _
    ByVal dsDataSet As DataSet, _
    ByVal scConnection As SqlConnection, _
    ByVal ParamArray aspParams() As SqlParameter)
        Using tcTimer As New TraceObject()
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim aliFields As New List(Of String)

                strSQL = _
                    "SELECT " & _
                        "[fldDiscountResonID], " & _
                        "[fldDiscountResonDescription], " & _
                        "[fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                            & aspParam.ParameterName)
                    End If
                    ' For example, "@fldDiscountResonDescription" holding "Staff" gives
                    ' "[fldDiscountResonDescription] = @fldDiscountResonDescription", which
                    ' matches only rows whose description equals "Staff".
                    aliFields.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next

                If aliFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(aliFields.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' The placeholders were built from these same objects, so the text and the
                    ' parameter collection always agree in names and count.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTREASON")
                    End Using
                End Using

            Catch udtException As Threading.ThreadAbortException
                tcTimer.Exception(udtException)
                Throw
            Catch udtException As Exception
                tcTimer.Exception(udtException)
                Throw New ApplicationException( _
                    "clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " _
                        & udtException.Message, udtException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Applies the exact-match filter of the parameter Fill on the caller's connection, then sorts
    ''' the result by the validated ORDER BY list.
    ''' </summary>
    Friend Shared Sub FillSort( _
    ByVal dsDataSet As DataSet, _
    ByVal strOrderBy As String, _
    ByVal scConnection As SqlConnection, _
    ByVal ParamArray aspParams() As SqlParameter)
        Using tcTimer As New TraceObject()
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim aliFields As New List(Of String)

                strSQL = _
                    "SELECT " & _
                        "[fldDiscountResonID], " & _
                        "[fldDiscountResonDescription], " & _
                        "[fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                            & aspParam.ParameterName)
                    End If
                    aliFields.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next

                If aliFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(aliFields.ToArray, " AND ")
                End If
                ' This is appended only after the condition loop, because ORDER BY must come after
                ' the complete WHERE clause.
                strSQL &= " ORDER BY " & CheckedDiscountReasonOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTREASON")
                    End Using
                End Using

            Catch udtException As Threading.ThreadAbortException
                tcTimer.Exception(udtException)
                Throw
            Catch udtException As Exception
                tcTimer.Exception(udtException)
                Throw New ApplicationException( _
                    "clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " _
                        & udtException.Message, udtException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Applies the same pattern filter as FillLikeSort, but on the caller's connection and without
    ''' sorting, so rows come back in whatever order the server returns them.
    ''' </summary>
    Friend Shared Sub FillLike( _
    ByVal dsDataSet As DataSet, _
    ByVal scConnection As SqlConnection, _
    ByVal ParamArray aspParams() As SqlParameter)
        Using tcTimer As New TraceObject()
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim aliFields As New List(Of String)

                strSQL = _
                    "SELECT " & _
                        "[fldDiscountResonID], " & _
                        "[fldDiscountResonDescription], " & _
                        "[fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                            & aspParam.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType. A parameter declared as NVarChar but holding DBNull.Value
                    ' therefore gets = instead of LIKE.
                    If TypeOf aspParam.Value Is String Then
                        aliFields.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        aliFields.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next

                If aliFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(aliFields.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTREASON")
                    End Using
                End Using

            Catch udtException As Threading.ThreadAbortException
                tcTimer.Exception(udtException)
                Throw
            Catch udtException As Exception
                tcTimer.Exception(udtException)
                Throw New ApplicationException( _
                    "clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " _
                        & udtException.Message, udtException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the pattern filter of FillLike with the validated ORDER BY, running on the caller's
    ''' connection, which stays open or closed just as it was before the call.
    ''' </summary>
    Friend Shared Sub FillLikeSort( _
    ByVal dsDataSet As DataSet, _
    ByVal strOrderBy As String, _
    ByVal scConnection As SqlConnection, _
    ByVal ParamArray aspParams() As SqlParameter)
        Using tcTimer As New TraceObject()
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim aliFields As New List(Of String)

                strSQL = _
                    "SELECT " & _
                        "[fldDiscountResonID], " & _
                        "[fldDiscountResonDescription], " & _
                        "[fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                            & aspParam.ParameterName)
                    End If
                    If TypeOf aspParam.Value Is String Then
                        aliFields.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        aliFields.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next

                If aliFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(aliFields.ToArray, " AND ")
                End If
                strSQL &= " ORDER BY " & CheckedDiscountReasonOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTREASON")
                    End Using
                End Using

            Catch udtException As Threading.ThreadAbortException
                tcTimer.Exception(udtException)
                Throw
            Catch udtException As Exception
                tcTimer.Exception(udtException)
                Throw New ApplicationException( _
                    "clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " _
                        & udtException.Message, udtException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the single-ID lookup on the caller's connection. The placeholder is fixed in the text
    ''' and the value is added below, so no name check is needed.
    ''' </summary>
    Friend Shared Sub Fill( _
    ByVal dsDataSet As DataSet, _
    ByVal scConnection As SqlConnection, _
    ByVal lngfldDiscountResonID As Long)
        Using tcTimer As New TraceObject()
            Try
                Dim strSQL As String

                strSQL = _
                    "SELECT " & _
                        "[fldDiscountResonID], " & _
                        "[fldDiscountResonDescription], " & _
                        "[fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON] WHERE [fldDiscountResonID] = @fldDiscountResonID"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    ' The parameter is created inside this command's collection, so each call uses
                    ' a fresh parameter and leaves the caller's objects untouched.
                    scCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTREASON")
                    End Using
                End Using

            Catch udtException As Threading.ThreadAbortException
                tcTimer.Exception(udtException)
                Throw
            Catch udtException As Exception
                tcTimer.Exception(udtException)
                Throw New ApplicationException( _
                    "clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " _
                        & udtException.Message, udtException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the single-ID lookup on the caller's connection, with the validated ORDER BY list
    ''' appended after the WHERE clause.
    ''' </summary>
    Friend Shared Sub FillSort( _
    ByVal dsDataSet As DataSet, _
    ByVal strOrderBy As String, _
    ByVal scConnection As SqlConnection, _
    ByVal lngfldDiscountResonID As Long)
        Using tcTimer As New TraceObject()
            Try
                Dim strSQL As String

                strSQL = _
                    "SELECT " & _
                        "[fldDiscountResonID], " & _
                        "[fldDiscountResonDescription], " & _
                        "[fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON] WHERE [fldDiscountResonID] = @fldDiscountResonID" _
                        & " ORDER BY " & CheckedDiscountReasonOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTREASON")
                    End Using
                End Using

            Catch udtException As Threading.ThreadAbortException
                tcTimer.Exception(udtException)
                Throw
            Catch udtException As Exception
                tcTimer.Exception(udtException)
                Throw New ApplicationException( _
                    "clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " _
                        & udtException.Message, udtException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads every row inside the caller's transaction. SqlClient requires a command on a
    ''' connection with a pending local transaction to be enlisted in it, or execution throws
    ''' InvalidOperationException. This method never commits or rolls back the transaction.
    ''' </summary>
    Friend Shared Sub Fill( _
    ByVal dsDataSet As DataSet, _
    ByVal scConnection As SqlConnection, _
    ByVal stTransaction As SqlTransaction)
        Using tcTimer As New TraceObject()
            Try
                Dim strSQL As String

                strSQL = _
                    "SELECT " & _
                        "[fldDiscountResonID], " & _
                        "[fldDiscountResonDescription], " & _
                        "[fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON]"

                ' The three-argument constructor enlists the command in stTransaction, which must
                ' belong to scConnection.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTREASON")
                    End Using
                End Using

            Catch udtException As Threading.ThreadAbortException
                tcTimer.Exception(udtException)
                Throw
            Catch udtException As Exception
                tcTimer.Exception(udtException)
                Throw New ApplicationException( _
                    "clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " _
                        & udtException.Message, udtException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads every row, sorted, inside the caller's transaction. The ORDER BY check throws before
    ''' the command is created, so the transaction is left unused on bad input.
    ''' </summary>
    Friend Shared Sub FillSort( _
    ByVal dsDataSet As DataSet, _
    ByVal strOrderBy As String, _
    ByVal scConnection As SqlConnection, _
    ByVal stTransaction As SqlTransaction)
        Using tcTimer As New TraceObject()
            Try
                Dim strSQL As String

                strSQL = _
                    "SELECT " & _
                        "[fldDiscountResonID], " & _
                        "[fldDiscountResonDescription], " & _
                        "[fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON] ORDER BY " & CheckedDiscountReasonOrderBy(strOrderBy)

                ' The command is enlisted in the caller's transaction, so the sorted read runs
                ' within that transaction.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTREASON")
                    End Using
                End Using

            Catch udtException As Threading.ThreadAbortException
                tcTimer.Exception(udtException)
                Throw
            Catch udtException As Exception
                tcTimer.Exception(udtException)
                Throw New ApplicationException( _
                    "clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " _
                        & udtException.Message, udtException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Applies the exact-match parameter filter inside the caller's transaction. Parameter names
    ''' are checked as the text is built, so a bad name fails before anything runs against the
    ''' transaction.
    ''' </summary>
    Friend Shared Sub Fill( _
    ByVal dsDataSet As DataSet, _
    ByVal scConnection As SqlConnection, _
    ByVal stTransaction As SqlTransaction, _
    ByVal ParamArray aspParams() As SqlParameter)
        Using tcTimer As New TraceObject()
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim aliFields As New List(Of String)

                strSQL = _
                    "SELECT " & _
                        "[fldDiscountResonID], " & _
                        "[fldDiscountResonDescription], " & _
                        "[fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                            & aspParam.ParameterName)
                    End If
                    ' As in the other exact-match overloads, the column name comes from the
                    ' parameter name with '@' trimmed, and the value is compared with =.
                    aliFields.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next

                If aliFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(aliFields.ToArray, " AND ")
                End If

                ' Enlisting in the transaction is needed here too, because the connection may hold
                ' a pending local transaction.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTREASON")
                    End Using
                End Using

            Catch udtException As Threading.ThreadAbortException
                tcTimer.Exception(udtException)
                Throw
            Catch udtException As Exception
                tcTimer.Exception(udtException)
                Throw New ApplicationException( _
                    "clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " _
                        & udtException.Message, udtException)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines every option: the exact-match parameter filter, the validated sort, and the
    ''' caller's connection and transaction. Conditions come first, then ORDER BY, and the command
    ''' is enlisted in stTransaction.
    ''' </summary>
    Friend Shared Sub FillSort( _
    ByVal dsDataSet As DataSet, _
    ByVal strOrderBy As String, _
    ByVal scConnection As SqlConnection, _
    ByVal stTransaction As SqlTransaction, _
    ByVal ParamArray aspParams() As SqlParameter)
        Using tcTimer As New TraceObject()
            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim aliFields As New List(Of String)

                strSQL = _
                    "SELECT " & _
                        "[fldDiscountResonID], " & _
                        "[fldDiscountResonDescription], " & _
                        "[fldDiscountResonActive] " & _
                    "FROM [DISCOUNTREASON]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
                            & aspParam.ParameterName)
                    End If
                    aliFields.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next

                If aliFields.Count > 0 Then
                    strSQL &= " WHERE " & Join(aliFields.ToArray, " AND ")
                End If
                ' Validation happens here, after the parameter names have been checked, so a call
                ' that has both a bad name and a bad clause reports the name first.
                strSQL &= " ORDER BY " & CheckedDiscountReasonOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "DISCOUNTREASON")
                    End Using
                End Using

            Catch udtException As Threading.ThreadAbortException
                tcTimer.Exception(udtException)
                Throw
            Catch udtException As Exception
                ' Exceptions from the transaction's connection are wrapped the same way, and the
                ' caller decides whether to roll back.
                tcTimer.Exception(udtException)
                Throw New ApplicationException( _
                    "clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " _
                        & udtException.Message, udtException)
            End Try
        End Using
    End Sub

#End Region

End Class
