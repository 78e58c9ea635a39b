' Loads rows of the TRANSACTIONSTATE table (fldTransactionStateID, fldTransactionStateDescription
' and fldTransactionStateActive) into a caller's DataSet, under the table name "TRANSACTIONSTATE".
' The overloads differ in how rows are filtered, whether they are sorted, and which connection
' runs the query. Each one builds a SELECT text, puts it on a SqlCommand with a 5-second timeout,
' and lets a SqlDataAdapter fill the DataSet. Overloads without a connection argument open and
' dispose their own connection from g_strConnectionString; the rest run on the caller's
' connection, and the last two also attach the caller's transaction. Filters come either from one
' ID bound as @fldTransactionStateID or from SqlParameter arrays whose names double as column
' names, and every sort string must pass SafeOrderBy before it is appended.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Threading

Partial Public NotInheritable Class clsDbTRANSACTIONSTATE

#Region " Public Methods "

    ''' <summary>
    ''' Filters by exact match on every supplied parameter, then sorts by strOrderBy, on a
    ''' connection it opens itself. With no parameters there is no WHERE clause, so every row of the
    ''' table is loaded in the requested order.
    ''' </summary>
    Friend Shared Sub FillSort( _
        ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)

        ' The TraceObject lives for the whole call and is disposed on every exit path, including
        ' the rethrows below; both catch blocks hand it the exception before anything leaves the
        ' method.
        Using tco As New TraceObject

            ' The name checks below throw inside this Try, so the generic catch wraps them a
            ' second time. A caller sees an ApplicationException whose inner exception is the
            ' validation ApplicationException.
            Try

                Dim strSelect As String ' string to hold the select portion of the SQL
                Dim asWhere As New List(Of String) ' list holding WHERE and AND clauses
                Dim spParameter As SqlParameter ' pointer to parameters inside for loop

                ' put together the full SQL command
                ' SELECT, FROM
                strSelect = "SELECT " _
                          & "[" & "fldTransactionStateID" & "], " _
                          & "[" & "fldTransactionStateDescription" & "], " _
                          & "[" & "fldTransactionStateActive" & "] " _
                          & "FROM [TRANSACTIONSTATE]"
                ' WHERE
                For Each spParameter In aspParams
                    ' The parameter name is reused as a column name, so it must look like
                    ' "@column". A name without the leading '@' is rejected here with its own
                    ' message, before the stricter pattern test.
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    ' \w allows only letters, digits and underscore after the single '@', so a
                    ' name cannot contain spaces, brackets, dots or a second '@'. That keeps the
                    ' bracketed identifier built below from being closed early or extended.
                    ' Whether the column actually exists is not checked here; an unknown name
                    ' fails later inside Fill as a SQL error.
                    If Not Regex.IsMatch(spParameter.ParameterName, "^@\w+$") Then
                        Throw New ApplicationException( _
                            "Invalid parameter name. Parameter: " & spParameter.ParameterName)
                    End If
                    ' Trim removes the '@' only from the ends, and the pattern above allows it
                    ' only at the start. So "@fldTransactionStateActive" becomes
                    ' "[fldTransactionStateActive] = @fldTransactionStateActive", and the value
                    ' still travels as a parameter, not as text.
                    asWhere.Add("["c & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                Next
                ' Conditions are joined with AND, so every parameter must match. For example, two
                ' parameters give "WHERE [a] = @a AND [b] = @b". Passing the same name twice
                ' produces two conditions on one column, and the command then holds two parameters
                ' with one name.
                If asWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(asWhere.ToArray(), " AND ")
                End If
                ' ORDER BY
                strSelect &= " ORDER BY " & SafeOrderBy(strOrderBy)

                ' create the connection to be used here
                ' open the connection
                ' create the adaptor, command & fill dataset
                ' close the connection and throw away the resources

                ' create connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' open connection
                    scConnection.Open()
                    ' create command
                    Using scCommand As New SqlCommand(strSelect, scConnection)
                        ' set timeout
                        scCommand.CommandTimeout = 5
                        ' add the parameters
                        scCommand.Parameters.AddRange(aspParams)
                        ' create adaptor
                        Using sdAdaptor As New SqlDataAdapter(scCommand)
                            ' fill
                            sdAdaptor.Fill(dsDataSet, "TRANSACTIONSTATE")
                        End Using
                    End Using
                    ' close
                    scConnection.Close()
                End Using


            Catch ex As ThreadAbortException

                ' A thread abort is logged and rethrown unchanged rather than wrapped, so it keeps
                ' its own type for code further up the stack.
                tco.Exception(ex)
                Throw

            Catch ex As Exception

                ' Any other failure is wrapped with the table name and the original message,
                ' keeping the original as InnerException. Whichever overload failed, the text
                ' names "Fill".
                tco.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table " _
                    & """TRANSACTIONSTATE"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Like FillSort's filtering, but a parameter holding a String is compared with LIKE. There is
    ''' no ORDER BY, so row order is whatever the server returns. The connection is opened and
    ''' disposed here.
    ''' </summary>
    Friend Shared Sub FillLike( _
        ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)

        Using tco As New TraceObject

            Try

                Dim strSelect As String ' string to hold the select portion of the SQL
                Dim asWhere As New List(Of String) ' list holding WHERE and AND clauses
                Dim spParameter As SqlParameter ' pointer to parameters inside for loop

                ' put together the full SQL command
                ' SELECT, FROM
                strSelect = "SELECT " _
                          & "[" & "fldTransactionStateID" & "], " _
                          & "[" & "fldTransactionStateDescription" & "], " _
                          & "[" & "fldTransactionStateActive" & "] " _
                          & "FROM [TRANSACTIONSTATE]"
                ' WHERE
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    If Not Regex.IsMatch(spParameter.ParameterName, "^@\w+$") Then
                        Throw New ApplicationException( _
                            "Invalid parameter name. Parameter: " & spParameter.ParameterName)
                    End If
                    ' The operator follows the runtime type of Value, not the parameter's
                    ' SqlDbType. A String value gives LIKE, and the caller must put any % or _
                    ' wildcards into the value itself, since none are added here. A value of any
                    ' other type, including Boolean, a number or DBNull, gives "=".
                    If TypeOf spParameter.Value Is String Then
                        asWhere.Add("["c & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                    Else
                        asWhere.Add("["c & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                    End If
                Next
                ' Example: @fldTransactionStateDescription = "Pend%" and
                ' @fldTransactionStateActive = True give "WHERE [fldTransactionStateDescription]
                ' LIKE @fldTransactionStateDescription AND [fldTransactionStateActive] =
                ' @fldTransactionStateActive".
                If asWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(asWhere.ToArray(), " AND ")
                End If

                ' create the connection to be used here
                ' open the connection
                ' create the adaptor, command & fill dataset
                ' close the connection and throw away the resources

                ' create connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' open connection
                    scConnection.Open()
                    ' create command
                    Using scCommand As New SqlCommand(strSelect, scConnection)
                        ' set timeout
                        scCommand.CommandTimeout = 5
                        ' add the parameters
                        scCommand.Parameters.AddRange(aspParams)
                        ' create adaptor
                        Using sdAdaptor As New SqlDataAdapter(scCommand)
                            ' fill
                            sdAdaptor.Fill(dsDataSet, "TRANSACTIONSTATE")
                        End Using
                    End Using
                    ' close
                    scConnection.Close()
                End Using


            Catch ex As ThreadAbortException

                tco.Exception(ex)
                Throw

            Catch ex As Exception

                tco.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table " _
                    & """TRANSACTIONSTATE"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Combines the LIKE filtering of FillLike with the validated ORDER BY of FillSort, on a
    ''' connection it opens itself. The filter text is built before the sort is appended, because
    ''' ORDER BY must come after WHERE.
    ''' </summary>
    Friend Shared Sub FillLikeSort( _
        ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)

        Using tco As New TraceObject

            Try

                Dim strSelect As String ' string to hold the select portion of the SQL
                Dim asWhere As New List(Of String) ' list holding WHERE and AND clauses
                Dim spParameter As SqlParameter ' pointer to parameters inside for loop

                ' put together the full SQL command
                ' SELECT, FROM
                strSelect = "SELECT " _
                          & "[" & "fldTransactionStateID" & "], " _
                          & "[" & "fldTransactionStateDescription" & "], " _
                          & "[" & "fldTransactionStateActive" & "] " _
                          & "FROM [TRANSACTIONSTATE]"
                ' WHERE
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    If Not Regex.IsMatch(spParameter.ParameterName, "^@\w+$") Then
                        Throw New ApplicationException( _
                            "Invalid parameter name. Parameter: " & spParameter.ParameterName)
                    End If
                    ' As in FillLike, a String value makes the condition a LIKE, and any other
                    ' value type makes it an equality.
                    If TypeOf spParameter.Value Is String Then
                        asWhere.Add("["c & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                    Else
                        asWhere.Add("["c & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                    End If
                Next
                If asWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(asWhere.ToArray(), " AND ")
                End If
                ' ORDER BY
                strSelect &= " ORDER BY " & SafeOrderBy(strOrderBy)

                ' create the connection to be used here
                ' open the connection
                ' create the adaptor, command & fill dataset
                ' close the connection and throw away the resources

                ' create connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' open connection
                    scConnection.Open()
                    ' create command
                    Using scCommand As New SqlCommand(strSelect, scConnection)
                        ' set timeout
                        scCommand.CommandTimeout = 5
                        ' add the parameters
                        scCommand.Parameters.AddRange(aspParams)
                        ' create adaptor
                        Using sdAdaptor As New SqlDataAdapter(scCommand)
                            ' fill
                            sdAdaptor.Fill(dsDataSet, "TRANSACTIONSTATE")
                        End Using
                    End Using
                    ' close
                    scConnection.Close()
                End Using


            Catch ex As ThreadAbortException

                tco.Exception(ex)
                Throw

            Catch ex As Exception

                tco.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table " _
                    & """TRANSACTIONSTATE"": " & ex.Message, ex)

            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Loads the rows whose fldTransactionStateID equals the given value, on its own connection.
    ''' Rows found are added to the "TRANSACTIONSTATE" table of the DataSet, which is created if it
    ''' is not there yet.
    ''' </summary>
    Friend Shared Sub Fill( _
        ByVal dsDataSet As DataSet, ByVal lngfldTransactionStateID As Long)

        Using tco As New TraceObject

            Try

                Dim strSelect As String

                ' The WHERE column is fixed here and only the ID value varies, so no name
                ' validation is needed in this overload.
                strSelect = "SELECT " _
                          & "[" & "fldTransactionStateID" & "], " _
                          & "[" & "fldTransactionStateDescription" & "], " _
                          & "[" & "fldTransactionStateActive" & "] " _
                          & "FROM [TRANSACTIONSTATE] " _
                          & "WHERE [" & "fldTransactionStateID" & "] = @fldTransactionStateID"
                ' The Using disposes the connection even when Open, Fill or the command throws, so
                ' the later Close matters only on the success path.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 5
                        ' AddWithValue infers the SQL type from the Long argument, which maps to
                        ' BigInt.
                        scCommand.Parameters.AddWithValue _
                            ("@fldTransactionStateID", lngfldTransactionStateID)
                        Using sdAdaptor As New SqlDataAdapter(scCommand)
                            sdAdaptor.Fill(dsDataSet, "TRANSACTIONSTATE")
                        End Using
                    End Using
                    ' Closing before the End Using returns the connection to the pool before
                    ' disposal; if Fill throws, this line is skipped and the Using still releases
                    ' the connection.
                    scConnection.Close()
                End Using

            Catch ex As ThreadAbortException

                tco.Exception(ex)
                Throw

            Catch ex As Exception

                tco.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table " _
                    & """TRANSACTIONSTATE"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Same single-ID filter as the Fill above, followed by a validated ORDER BY, on a connection
    ''' opened here.
    ''' </summary>
    Friend Shared Sub FillSort( _
        ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal lngfldTransactionStateID As Long)

        Using tco As New TraceObject

            Try

                Dim strSelect As String

                ' SafeOrderBy runs while the string is built, so a bad sort text throws before any
                ' connection is opened. The throw is then wrapped by the generic catch.
                strSelect = "SELECT " _
                          & "[" & "fldTransactionStateID" & "], " _
                          & "[" & "fldTransactionStateDescription" & "], " _
                          & "[" & "fldTransactionStateActive" & "] " _
                          & "FROM [TRANSACTIONSTATE] " _
                          & "WHERE [" & "fldTransactionStateID" & "] = @fldTransactionStateID" _
                          & " ORDER BY " & SafeOrderBy(strOrderBy)
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 5
                        scCommand.Parameters.AddWithValue _
                            ("@fldTransactionStateID", lngfldTransactionStateID)
                        Using sdAdaptor As New SqlDataAdapter(scCommand)
                            sdAdaptor.Fill(dsDataSet, "TRANSACTIONSTATE")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As ThreadAbortException

                tco.Exception(ex)
                Throw

            Catch ex As Exception

                tco.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table " _
                    & """TRANSACTIONSTATE"": " & ex.Message, ex)

            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Loads every row of the table on a connection owned by the caller, so this method neither
    ''' opens nor closes it.
    ''' </summary>
    Friend Shared Sub Fill( _
        ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)

        Using tco As New TraceObject

            Try

                Dim strSelect As String

                strSelect = "SELECT " _
                          & "[" & "fldTransactionStateID" & "], " _
                          & "[" & "fldTransactionStateDescription" & "], " _
                          & "[" & "fldTransactionStateActive" & "] " _
                          & "FROM [TRANSACTIONSTATE]"
                ' SqlDataAdapter.Fill opens a closed connection for the duration of the fill and
                ' closes it again, but leaves an already open connection open. Either way the
                ' connection's state is the same afterwards as before.
                Using scCommand As New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 5
                    Using sdAdaptor As New SqlDataAdapter(scCommand)
                        ' Fill adds rows to an existing "TRANSACTIONSTATE" table. If that table
                        ' has a primary key, incoming rows with a matching key replace the
                        ' existing ones instead of duplicating them.
                        sdAdaptor.Fill(dsDataSet, "TRANSACTIONSTATE")
                    End Using
                End Using

            Catch ex As ThreadAbortException

                tco.Exception(ex)
                Throw

            Catch ex As Exception

                tco.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table " _
                    & """TRANSACTIONSTATE"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Every row of the table, sorted by a validated strOrderBy, on the caller's connection.
    ''' </summary>
    Friend Shared Sub FillSort( _
        ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)

        Using tco As New TraceObject

            Try

                Dim strSelect As String

                ' With no WHERE clause, ORDER BY follows FROM directly. The space before ORDER BY
                ' is needed because the FROM text ends without one.
                strSelect = "SELECT " _
                          & "[" & "fldTransactionStateID" & "], " _
                          & "[" & "fldTransactionStateDescription" & "], " _
                          & "[" & "fldTransactionStateActive" & "] " _
                          & "FROM [TRANSACTIONSTATE]" _
                          & " ORDER BY " & SafeOrderBy(strOrderBy)
                Using scCommand As New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 5
                    Using sdAdaptor As New SqlDataAdapter(scCommand)
                        sdAdaptor.Fill(dsDataSet, "TRANSACTIONSTATE")
                    End Using
                End Using

            Catch ex As ThreadAbortException

                tco.Exception(ex)
                Throw

            Catch ex As Exception

                tco.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table " _
                    & """TRANSACTIONSTATE"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Exact-match filtering from a parameter array, as in the first FillSort, but without sorting
    ''' and on the caller's connection. An empty array loads the whole table.
    ''' </summary>
    Friend Shared Sub Fill( _
        ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using tco As New TraceObject

            Try

                Dim strSelect As String ' string to hold the select portion of the SQL
                Dim asWhere As New List(Of String) ' list holding WHERE and AND clauses
                Dim spParameter As SqlParameter ' pointer to parameters inside for loop

                ' put together the full SQL command
                ' SELECT, FROM
                strSelect = "SELECT " _
                          & "[" & "fldTransactionStateID" & "], " _
                          & "[" & "fldTransactionStateDescription" & "], " _
                          & "[" & "fldTransactionStateActive" & "] " _
                          & "FROM [TRANSACTIONSTATE]"
                ' WHERE
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    If Not Regex.IsMatch(spParameter.ParameterName, "^@\w+$") Then
                        Throw New ApplicationException( _
                            "Invalid parameter name. Parameter: " & spParameter.ParameterName)
                    End If
                    ' As in the other array overloads, each validated name yields a bracketed
                    ' column, an equals sign and the same parameter name.
                    asWhere.Add("["c & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                Next
                If asWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(asWhere.ToArray(), " AND ")
                End If

                ' create a command object
                Using scCommand As New SqlCommand(strSelect, scConnection)
                    ' set the command timeout
                    scCommand.CommandTimeout = 5
                    ' add the parameters
                    scCommand.Parameters.AddRange(aspParams)
                    ' The parameter objects themselves are added to this command's collection, not
                    ' copies. A SqlParameter can belong to only one parameter collection at a
                    ' time, so handing the same instances to another command while they are still
                    ' attached raises an error.
                    Using sdAdaptor As New SqlDataAdapter(scCommand)
                        sdAdaptor.Fill(dsDataSet, "TRANSACTIONSTATE")
                    End Using
                End Using

            Catch ex As ThreadAbortException

                tco.Exception(ex)
                Throw

            Catch ex As Exception

                tco.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table " _
                    & """TRANSACTIONSTATE"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Exact-match filtering plus a validated sort, on the caller's connection, which is left in
    ''' the state it was passed in.
    ''' </summary>
    Friend Shared Sub FillSort( _
        ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using tco As New TraceObject

            Try

                Dim strSelect As String ' string to hold the select portion of the SQL
                Dim asWhere As New List(Of String) ' list holding WHERE and AND clauses
                Dim spParameter As SqlParameter ' pointer to parameters inside for loop

                ' put together the full SQL command
                ' SELECT, FROM
                strSelect = "SELECT " _
                          & "[" & "fldTransactionStateID" & "], " _
                          & "[" & "fldTransactionStateDescription" & "], " _
                          & "[" & "fldTransactionStateActive" & "] " _
                          & "FROM [TRANSACTIONSTATE]"
                ' WHERE
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    If Not Regex.IsMatch(spParameter.ParameterName, "^@\w+$") Then
                        Throw New ApplicationException( _
                            "Invalid parameter name. Parameter: " & spParameter.ParameterName)
                    End If
                    asWhere.Add("["c & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                Next
                If asWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(asWhere.ToArray(), " AND ")
                End If
                ' ORDER BY
                strSelect &= " ORDER BY " & SafeOrderBy(strOrderBy)

                ' create a command object
                Using scCommand As New SqlCommand(strSelect, scConnection)
                    ' set the command timeout
                    scCommand.CommandTimeout = 5
                    ' add the parameters
                    scCommand.Parameters.AddRange(aspParams)
                    ' The sort is already part of strSelect, so this fill returns rows in the
                    ' order of the validated column list.
                    Using sdAdaptor As New SqlDataAdapter(scCommand)
                        sdAdaptor.Fill(dsDataSet, "TRANSACTIONSTATE")
                    End Using
                End Using

            Catch ex As ThreadAbortException

                tco.Exception(ex)
                Throw

            Catch ex As Exception

                tco.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table " _
                    & """TRANSACTIONSTATE"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' LIKE-for-strings filtering on the caller's connection, without sorting. It behaves like the
    ''' earlier FillLike except that it does not open, close or dispose the connection.
    ''' </summary>
    Friend Shared Sub FillLike( _
        ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using tco As New TraceObject

            Try

                Dim strSelect As String ' string to hold the select portion of the SQL
                Dim asWhere As New List(Of String) ' list holding WHERE and AND clauses
                Dim spParameter As SqlParameter ' pointer to parameters inside for loop

                ' put together the full SQL command
                ' SELECT, FROM
                strSelect = "SELECT " _
                          & "[" & "fldTransactionStateID" & "], " _
                          & "[" & "fldTransactionStateDescription" & "], " _
                          & "[" & "fldTransactionStateActive" & "] " _
                          & "FROM [TRANSACTIONSTATE]"
                ' WHERE
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    If Not Regex.IsMatch(spParameter.ParameterName, "^@\w+$") Then
                        Throw New ApplicationException( _
                            "Invalid parameter name. Parameter: " & spParameter.ParameterName)
                    End If
                    ' String values become LIKE conditions and all other values become equality
                    ' conditions, matching the other FillLike.
                    If TypeOf spParameter.Value Is String Then
                        asWhere.Add("["c & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                    Else
                        asWhere.Add("["c & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                    End If
                Next
                If asWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(asWhere.ToArray(), " AND ")
                End If

                ' create a command object
                Using scCommand As New SqlCommand(strSelect, scConnection)
                    ' set the command timeout
                    scCommand.CommandTimeout = 5
                    ' add the parameters
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdAdaptor As New SqlDataAdapter(scCommand)
                        sdAdaptor.Fill(dsDataSet, "TRANSACTIONSTATE")
                    End Using
                End Using

            Catch ex As ThreadAbortException

                tco.Exception(ex)
                Throw

            Catch ex As Exception

                tco.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table " _
                    & """TRANSACTIONSTATE"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Filtering with LIKE for strings plus a validated ORDER BY, on the caller's connection. This
    ''' is the caller-connection form of the earlier FillLikeSort.
    ''' </summary>
    Friend Shared Sub FillLikeSort( _
        ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using tco As New TraceObject

            Try

                Dim strSelect As String ' string to hold the select portion of the SQL
                Dim asWhere As New List(Of String) ' list holding WHERE and AND clauses
                Dim spParameter As SqlParameter ' pointer to parameters inside for loop

                ' put together the full SQL command
                ' SELECT, FROM
                strSelect = "SELECT " _
                          & "[" & "fldTransactionStateID" & "], " _
                          & "[" & "fldTransactionStateDescription" & "], " _
                          & "[" & "fldTransactionStateActive" & "] " _
                          & "FROM [TRANSACTIONSTATE]"
                ' WHERE
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    If Not Regex.IsMatch(spParameter.ParameterName, "^@\w+$") Then
                        Throw New ApplicationException( _
                            "Invalid parameter name. Parameter: " & spParameter.ParameterName)
                    End If
                    ' The type test is on the value at call time, so a string column filtered with
                    ' a non-String value still gets "=".
                    If TypeOf spParameter.Value Is String Then
                        asWhere.Add("["c & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                    Else
                        asWhere.Add("["c & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                    End If
                Next
                If asWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(asWhere.ToArray(), " AND ")
                End If
                ' ORDER BY
                strSelect &= " ORDER BY " & SafeOrderBy(strOrderBy)

                ' create a command object
                Using scCommand As New SqlCommand(strSelect, scConnection)
                    ' set the command timeout
                    scCommand.CommandTimeout = 5
                    ' add the parameters
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdAdaptor As New SqlDataAdapter(scCommand)
                        sdAdaptor.Fill(dsDataSet, "TRANSACTIONSTATE")
                    End Using
                End Using

            Catch ex As ThreadAbortException

                tco.Exception(ex)
                Throw

            Catch ex As Exception

                tco.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table " _
                    & """TRANSACTIONSTATE"": " & ex.Message, ex)

            End Try

        End Using

    End Sub


    Friend Shared Sub Fill( _
        ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal lngfldTransactionStateID As Long)

        Using tco As New TraceObject

            Try

                Dim strSelect As String

                strSelect = "SELECT " _
                          & "[" & "fldTransactionStateID" & "], " _
                          & "[" & "fldTransactionStateDescription" & "], " _
                          & "[" & "fldTransactionStateActive" & "] " _
                          & "FROM [TRANSACTIONSTATE] " _
                          & "WHERE [" & "fldTransactionStateID" & "] = @fldTransactionStateID"
                ' No transaction is attached here, so if the caller's connection has a pending
                ' local SqlTransaction, SqlClient refuses to run this command; the transaction
                ' overloads below cover that case.
                Using scCommand As New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddWithValue _
                        ("@fldTransactionStateID", lngfldTransactionStateID)
                    Using sdAdaptor As New SqlDataAdapter(scCommand)
                        sdAdaptor.Fill(dsDataSet, "TRANSACTIONSTATE")
                    End Using
                End Using

            Catch ex As ThreadAbortException

                tco.Exception(ex)
                Throw

            Catch ex As Exception

                tco.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table " _
                    & """TRANSACTIONSTATE"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Single-ID lookup with a validated sort, on the caller's connection.
    ''' </summary>
    Friend Shared Sub FillSort( _
        ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldTransactionStateID As Long)

        Using tco As New TraceObject

            Try

                Dim strSelect As String

                ' The ID condition comes before the ORDER BY, and both are fixed apart from the
                ' validated sort text and the bound ID.
                strSelect = "SELECT " _
                          & "[" & "fldTransactionStateID" & "], " _
                          & "[" & "fldTransactionStateDescription" & "], " _
                          & "[" & "fldTransactionStateActive" & "] " _
                          & "FROM [TRANSACTIONSTATE] " _
                          & "WHERE [" & "fldTransactionStateID" & "] = @fldTransactionStateID" _
                          & " ORDER BY " & SafeOrderBy(strOrderBy)
                Using scCommand As New SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 5
                    scCommand.Parameters.AddWithValue _
                        ("@fldTransactionStateID", lngfldTransactionStateID)
                    Using sdAdaptor As New SqlDataAdapter(scCommand)
                        sdAdaptor.Fill(dsDataSet, "TRANSACTIONSTATE")
                    End Using
                End Using

            Catch ex As ThreadAbortException

                tco.Exception(ex)
                Throw

            Catch ex As Exception

                tco.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table " _
                    & """TRANSACTIONSTATE"": " & ex.Message, ex)

            End Try

        End Using

    End Sub


    ''' <summary>
    ''' Loads every row of the table inside the caller's transaction, so the reads run on the same
    ''' connection and see that transaction's uncommitted changes.
    ''' </summary>
    Friend Shared Sub Fill( _
        ByVal dsDataSet As DataSet, _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction)

        Using tco As New TraceObject

            Try

                Dim strSelect As String

                strSelect = "SELECT " _
                          & "[" & "fldTransactionStateID" & "], " _
                          & "[" & "fldTransactionStateDescription" & "], " _
                          & "[" & "fldTransactionStateActive" & "] " _
                          & "FROM [TRANSACTIONSTATE]"
                ' Passing the transaction to the command constructor enlists it; the transaction
                ' should belong to scConnection, and committing or rolling back is left to the
                ' caller.
                Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    Using sdAdaptor As New SqlDataAdapter(scCommand)
                        sdAdaptor.Fill(dsDataSet, "TRANSACTIONSTATE")
                    End Using
                End Using

            Catch ex As ThreadAbortException

                tco.Exception(ex)
                Throw

            Catch ex As Exception

                tco.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table " _
                    & """TRANSACTIONSTATE"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Every row, sorted by a validated strOrderBy, read inside the caller's transaction on the
    ''' caller's connection.
    ''' </summary>
    Friend Shared Sub FillSort( _
        ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction)

        Using tco As New TraceObject

            Try

                Dim strSelect As String

                strSelect = "SELECT " _
                          & "[" & "fldTransactionStateID" & "], " _
                          & "[" & "fldTransactionStateDescription" & "], " _
                          & "[" & "fldTransactionStateActive" & "] " _
                          & "FROM [TRANSACTIONSTATE]" _
                          & " ORDER BY " & SafeOrderBy(strOrderBy)
                ' As in the Fill above, the command carries the caller's transaction, and this
                ' method neither commits, rolls back nor closes anything.
                Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 5
                    Using sdAdaptor As New SqlDataAdapter(scCommand)
                        sdAdaptor.Fill(dsDataSet, "TRANSACTIONSTATE")
                    End Using
                End Using

            Catch ex As ThreadAbortException

                tco.Exception(ex)
                Throw

            Catch ex As Exception

                tco.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table " _
                    & """TRANSACTIONSTATE"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

#End Region

#Region " Private Methods "

    ' accepts only this table's columns, optionally with ASC or DESC, separated by commas
    Private Shared Function SafeOrderBy(ByVal strOrderBy As String) As String

        ' Pattern for one sort item: optional spaces, an optional table prefix with or without
        ' brackets, one of the three column names with optional brackets, an optional ASC or DESC
        ' after at least one space, then optional spaces. Any other column, expression or keyword
        ' fails to match.
        Dim strItem As String = "\s*(\[?TRANSACTIONSTATE\]?\.)?\[?(fldTransactionStateID|fldTransactionStateDescription|fldTransactionStateActive)\]?(\s+(ASC|DESC))?\s*"

        ' The whole string must be one item followed by zero or more ", item" repeats, matched
        ' without regard to case. For example, "fldTransactionStateDescription desc,
        ' [TRANSACTIONSTATE].[fldTransactionStateID]" passes, while "1" or "fldTransactionStateID;
        ' DROP" fails. Nothing, or a text with no column name at all, is rejected too, so callers
        ' must always supply at least one column.
        If strOrderBy Is Nothing OrElse _
            Not Regex.IsMatch(strOrderBy, "^" & strItem & "(," & strItem & ")*$", RegexOptions.IgnoreCase) Then
            Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        End If

        ' The input is returned unchanged once it matches, so its original casing, spacing and
        ' brackets go into the ORDER BY as written.
        Return strOrderBy

    End Function

#End Region

End Class
