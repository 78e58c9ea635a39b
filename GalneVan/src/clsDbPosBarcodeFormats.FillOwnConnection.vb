' Loads rows of the PosBarcodeFormats table (ID, PrefixMatch, DataFormat) through a family of
' overloads that all build one SELECT and hand it to a SqlDataAdapter. GetRecord and GetRecordLike
' run on the caller's connection and transaction and return a new clsDsPosBarcodeFormats. The
' Fill, FillSort, FillLike and FillLikeSort variants load into a DataSet the caller supplies,
' either on a connection of their own built from g_strConnectionString or on one the caller
' passes. Filters come from SqlParameter names: each name without its '@' becomes a bracketed
' column, and the tests are joined with AND; the Like variants switch string values to LIKE, and
' the Sort variants append an ORDER BY. Every method runs inside a TraceObject and logs failures
' through it, rethrows a thread abort unchanged, and wraps any other exception in an
' ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosBarcodeFormats

    ''' <summary>
    ''' Looks up rows by ID on the caller's connection and transaction, so it sees rows that
    ''' transaction has written but not yet committed. The result is a new data set; an ID with no
    ''' row gives an empty table, not Nothing. The connection is not opened here:
    ''' SqlDataAdapter.Fill opens a closed connection for the call and closes it again, and leaves
    ''' an open one open.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intID As Integer) As clsDsPosBarcodeFormats

        ' The trace object covers the whole method, catch blocks included, so it is still alive
        ' when they call lgEntry.Exception. It is disposed whether the method returns or throws.
        Using lgEntry As New modPerformance.TraceObject
            Try
                Dim strSql As String = "" & _
                    "SELECT " & _
                    "[ID], " & _
                    "[PrefixMatch], " & _
                    "[DataFormat] " & _
                    "FROM [PosBarcodeFormats] " & _
                    "WHERE [ID] = @ID" & _
                    ""

                ' Passing stTransaction binds the command to the caller's transaction; SqlClient
                ' refuses to run a command without it on a connection that has a pending local
                ' transaction. It may be Nothing when the connection has none.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    ' CommandTimeout is in seconds, so a query still running after a minute fails
                    ' with a timeout. That error is then wrapped by the general handler below.
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Integer argument, so @ID is sent
                    ' as an int parameter.
                    scCommand.Parameters.AddWithValue("@ID", intID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim ds As New clsDsPosBarcodeFormats
                        ' Rows go into the data set's table named PosBarcodeFormats, and Fill
                        ' creates that table if the set lacks it.
                        sdaAdapter.Fill(ds, "PosBarcodeFormats")
                        ' Returning inside the Using blocks still disposes the adapter and the
                        ' command before the caller gets control. The data set itself is not
                        ' disposed and passes to the caller.
                        Return ds
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' Logged here and rethrown with a bare Throw, so the abort keeps its original
                ' stack and type instead of being wrapped by the general handler.
                lgEntry.Exception(ex)
                Throw
            Catch ex As Exception
                lgEntry.Exception(ex)
                ' Any other failure is logged, then rethrown with the original as InnerException
                ' and its message appended after this fixed prefix.
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.GetRecord: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosBarcodeFormats

        Using lgEntry As New modPerformance.TraceObject
            Try
                'Builds Where clause with AND operator
                Dim strWhere As New List(Of String)
                ' The base text ends right after the table name with no trailing space, which is
                ' why the appended WHERE text starts with one.
                Dim strSql As String = "" & _
                    "SELECT " & _
                    "[ID], " & _
                    "[PrefixMatch], " & _
                    "[DataFormat] " & _
                    "FROM [PosBarcodeFormats]" & _
                    ""

                'Add each parameter to where clause and ensure it has a leading '@'
                For Each spParam As SqlParameter In aspParams
                    ' The name check runs before any SQL is sent. The ApplicationException it
                    ' raises is caught by the general handler and wrapped again, so the caller
                    ' sees an outer ApplicationException whose inner one names the bad parameter.
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim removes '@' from both ends of the name, so "@PrefixMatch" becomes
                    ' "[PrefixMatch] = @PrefixMatch". The rest of the name is used as the column
                    ' name as written, so it must match a column of the table.
                    strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & spParam.ParameterName)
                Next

                'If where parameters are supplied then add it to the SQL
                If strWhere.Count > 0 Then strSql &= " WHERE " & Join(strWhere.ToArray, " AND ")


                ' With an empty parameter array nothing is appended, so the statement has no WHERE
                ' clause and returns the whole table.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' AddRange attaches the caller's own SqlParameter objects. A SqlParameter can
                    ' sit in only one parameter collection at a time, so objects that another
                    ' command still holds are rejected here.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim ds As New clsDsPosBarcodeFormats
                        sdaAdapter.Fill(ds, "PosBarcodeFormats")
                        ' As in the ID overload, the adapter and command are disposed on the way
                        ' out, and the filled data set goes to the caller.
                        Return ds
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                lgEntry.Exception(ex)
                Throw
            Catch ex As Exception
                lgEntry.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.GetRecord: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosBarcodeFormats

        Using lgEntry As New modPerformance.TraceObject
            Try
                'Builds Where clause with AND operator
                Dim strWhere As New List(Of String)
                Dim strSql As String = "" & _
                    "SELECT " & _
                    "[ID], " & _
                    "[PrefixMatch], " & _
                    "[DataFormat] " & _
                    "FROM [PosBarcodeFormats]" & _
                    ""

                'Add each parameter to where clause and ensure it has a leading '@'
                For Each spParam As SqlParameter In aspParams
                    ' This check happens before LIKE or = is chosen, so a badly named parameter
                    ' fails whatever its value type.
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    'Use the LIKE clause if the value is a string
                    If TypeOf spParam.Value Is String Then
                        ' The test looks at the runtime type of Value, not at the parameter's
                        ' SqlDbType. A parameter declared as a string type whose Value is Nothing
                        ' or DBNull is not String, so it takes the = branch below.
                        strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " LIKE " & spParam.ParameterName)
                    Else
                        ' Numbers, dates, Nothing and DBNull values get a plain equality test
                        ' here.
                        strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & spParam.ParameterName)
                    End If
                Next

                'If where parameters are supplied then add it to the SQL
                If strWhere.Count > 0 Then strSql &= " WHERE " & Join(strWhere.ToArray, " AND ")


                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim ds As New clsDsPosBarcodeFormats
                        sdaAdapter.Fill(ds, "PosBarcodeFormats")
                        Return ds
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                lgEntry.Exception(ex)
                Throw
            Catch ex As Exception
                lgEntry.Exception(ex)
                ' The wrapped message uses the same GetRecord prefix as the exact-match overloads,
                ' so the log text alone does not show which of them failed.
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.GetRecord: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads the whole table into the caller's DataSet on a connection opened and closed here. Fill
    ''' appends rows to an existing PosBarcodeFormats table. If that table has a primary key, rows
    ''' with a matching key are refreshed instead, so calling this twice without clearing the table
    ''' duplicates rows only when no key is defined.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)

        Using lgEntry As New modPerformance.TraceObject
            Try
                Dim strSql As String = "" & _
                    "SELECT " & _
                        "[ID], " & _
                        "[PrefixMatch], " & _
                        "[DataFormat] " & _
                    "FROM [PosBarcodeFormats]" & _
                ""

                ' The Using block disposes the connection even when Fill throws, so a failed call
                ' does not leave this connection open.
                Using cn As New SqlConnection(g_strConnectionString)
                    ' Because the connection is opened explicitly, the adapter leaves it open for
                    ' the whole Fill and the Close below ends it.
                    cn.Open()
                    Using scCommand As New SqlCommand(strSql, cn)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "PosBarcodeFormats")
                        End Using
                    End Using
                    ' Close runs only on the success path; on failure the Using block's dispose
                    ' closes the connection.
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgEntry.Exception(ex)
                Throw
            Catch ex As Exception
                lgEntry.Exception(ex)
                ' Failures from opening the connection and from the query share this one wrapped
                ' message.
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' strOrderBy is copied into the SQL text as written, not as a parameter. It must be a valid
    ''' ORDER BY list for this table, such as "[PrefixMatch] DESC".
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)

        ' An empty or Nothing strOrderBy becomes "(SELECT NULL)", which keeps the ORDER BY clause
        ' valid while imposing no real order. For example, "" produces "... FROM
        ' [PosBarcodeFormats] ORDER BY (SELECT NULL)", and rows then arrive in whatever order the
        ' server returns them.
        Using lgEntry As New modPerformance.TraceObject
            Try
                Dim strSql As String = "" & _
                    "SELECT " & _
                        "[ID], " & _
                        "[PrefixMatch], " & _
                        "[DataFormat] " & _
                    "FROM [PosBarcodeFormats]" & _
                    " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy) & _
                ""

                ' The sort text has no parameters to bind, so it reaches the server only as part
                ' of strSql.
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using scCommand As New SqlCommand(strSql, cn)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "PosBarcodeFormats")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgEntry.Exception(ex)
                Throw
            Catch ex As Exception
                lgEntry.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Exact-match filter on a connection of its own. The name check loop finishes before the
    ''' connection is opened, so a badly named parameter fails without contacting the database.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)

        Using lgEntry As New modPerformance.TraceObject
            Try
                'Builds Where clause with AND operator
                Dim strWhere As New List(Of String)
                Dim strSql As String = "" & _
                    "SELECT " & _
                        "[ID], " & _
                        "[PrefixMatch], " & _
                        "[DataFormat] " & _
                    "FROM [PosBarcodeFormats]" & _
                ""

                'Add each parameter to where clause and ensure it has a leading '@'
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' "@DataFormat" with Value "X" adds "[DataFormat] = @DataFormat".
                    strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & spParam.ParameterName)
                Next

                'If where parameters are supplied then add it to the SQL
                If strWhere.Count > 0 Then strSql &= " WHERE " & Join(strWhere.ToArray, " AND ")

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using scCommand As New SqlCommand(strSql, cn)
                        scCommand.CommandTimeout = 60
                        ' The parameter objects go into this command's collection, and a
                        ' SqlParameter that still belongs to another command's collection is
                        ' refused here.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "PosBarcodeFormats")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgEntry.Exception(ex)
                Throw
            Catch ex As Exception
                lgEntry.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Exact-match filter plus sorting on a connection of its own. The WHERE text is appended
    ''' before the ORDER BY, as SQL requires.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)

        Using lgEntry As New modPerformance.TraceObject
            Try
                'Builds Where clause with AND operator
                Dim strWhere As New List(Of String)
                Dim strSql As String = "" & _
                    "SELECT " & _
                        "[ID], " & _
                        "[PrefixMatch], " & _
                        "[DataFormat] " & _
                    "FROM [PosBarcodeFormats]" & _
                ""

                'Add each parameter to where clause and ensure it has a leading '@'
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & spParam.ParameterName)
                Next

                'If where parameters are supplied then add it to the SQL
                If strWhere.Count > 0 Then strSql &= " WHERE " & Join(strWhere.ToArray, " AND ")
                ' With "@ID" = 3 and strOrderBy "[PrefixMatch]", the statement ends "WHERE [ID] =
                ' @ID ORDER BY [PrefixMatch]". With no parameters it ends "FROM
                ' [PosBarcodeFormats] ORDER BY [PrefixMatch]".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using scCommand As New SqlCommand(strSql, cn)
                        scCommand.CommandTimeout = 60
                        ' Only the filter values are bound as parameters; the sort text has
                        ' already been placed in strSql.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "PosBarcodeFormats")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgEntry.Exception(ex)
                Throw
            Catch ex As Exception
                lgEntry.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' LIKE-or-equality filter, as in GetRecordLike, but loading into the caller's DataSet on a
    ''' connection opened and closed here.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)

        Using lgEntry As New modPerformance.TraceObject
            Try
                'Builds Where clause with AND operator
                Dim strWhere As New List(Of String)
                Dim strSql As String = "" & _
                    "SELECT " & _
                        "[ID], " & _
                        "[PrefixMatch], " & _
                        "[DataFormat] " & _
                    "FROM [PosBarcodeFormats]" & _
                    ""

                'Add each parameter to where clause and ensure it has a leading '@'
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    'Use the like clause if the value is a string
                    If TypeOf spParam.Value Is String Then
                        ' Mixed input shows the per-parameter choice: "@PrefixMatch" = "9%" and
                        ' "@ID" = 3 give "[PrefixMatch] LIKE @PrefixMatch AND [ID] = @ID".
                        strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " LIKE " & spParam.ParameterName)
                    Else
                        ' A non-string value falls back to =, so the same call can mix pattern
                        ' tests and exact tests.
                        strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & spParam.ParameterName)
                    End If

                Next

                'If where parameters are supplied then add it to the SQL
                If strWhere.Count > 0 Then strSql &= " WHERE " & Join(strWhere.ToArray, " AND ")

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using scCommand As New SqlCommand(strSql, cn)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "PosBarcodeFormats")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgEntry.Exception(ex)
                Throw
            Catch ex As Exception
                lgEntry.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the LIKE-or-equality filter of FillLike with the ORDER BY handling of FillSort, on
    ''' a connection of its own.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)

        Using lgEntry As New modPerformance.TraceObject
            Try
                'Builds Where clause with AND operator
                Dim strWhere As New List(Of String)
                Dim strSql As String = "" & _
                    "SELECT " & _
                        "[ID], " & _
                        "[PrefixMatch], " & _
                        "[DataFormat] " & _
                    "FROM [PosBarcodeFormats]" & _
                    ""

                'Add each parameter to where clause and ensure it has a leading '@'
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    'Use the like clause if the value is a string
                    If TypeOf spParam.Value Is String Then
                        strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " LIKE " & spParam.ParameterName)
                    Else
                        strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & spParam.ParameterName)
                    End If
                Next

                'If where parameters are supplied then add it to the SQL
                If strWhere.Count > 0 Then strSql &= " WHERE " & Join(strWhere.ToArray, " AND ")
                ' Appended after any WHERE text. An empty strOrderBy again becomes "(SELECT
                ' NULL)".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using scCommand As New SqlCommand(strSql, cn)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "PosBarcodeFormats")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgEntry.Exception(ex)
                Throw
            Catch ex As Exception
                lgEntry.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the rows with the given ID into the caller's DataSet on a connection opened and closed
    ''' here. Their columns match the other variants, since every SELECT in this class lists the
    ''' same three columns.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal intID As Integer)

        Using lgEntry As New modPerformance.TraceObject
            Try
                Dim strSql As String = "" & _
                    "SELECT " & _
                        "[ID], " & _
                        "[PrefixMatch], " & _
                        "[DataFormat] " & _
                    "FROM [PosBarcodeFormats]" & _
                    " WHERE [ID] = @ID"

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using scCommand As New SqlCommand(strSql, cn)
                        scCommand.CommandTimeout = 60
                        ' The ID is always bound as a parameter, and only one parameter, @ID, is
                        ' used.
                        scCommand.Parameters.AddWithValue("@ID", intID)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "PosBarcodeFormats")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgEntry.Exception(ex)
                Throw
            Catch ex As Exception
                lgEntry.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' ID filter with the same empty-sort fallback as the other FillSort overloads, on a connection
    ''' of its own.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal intID As Integer)

        Using lgEntry As New modPerformance.TraceObject
            Try
                ' The WHERE and ORDER BY are fixed in the text here, not built in a loop; only
                ' strOrderBy varies.
                Dim strSql As String = "" & _
                    "SELECT " & _
                        "[ID], " & _
                        "[PrefixMatch], " & _
                        "[DataFormat] " & _
                    "FROM [PosBarcodeFormats]" & _
                    " WHERE [ID] = @ID" & _
                    " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using scCommand As New SqlCommand(strSql, cn)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@ID", intID)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "PosBarcodeFormats")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgEntry.Exception(ex)
                Throw
            Catch ex As Exception
                lgEntry.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the whole table on the caller's connection without opening or closing it.
    ''' SqlDataAdapter.Fill opens a closed connection for the call and closes it afterwards, and
    ''' leaves an open one open.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)

        Using lgEntry As New modPerformance.TraceObject
            Try
                Dim strSql As String = "" & _
                    "SELECT " & _
                        "[ID], " & _
                        "[PrefixMatch], " & _
                        "[DataFormat] " & _
                    "FROM [PosBarcodeFormats]" & _
                ""

                ' No transaction is attached, so the connection must not have a pending local
                ' transaction; SqlClient rejects the command if it does.
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "PosBarcodeFormats")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgEntry.Exception(ex)
                Throw
            Catch ex As Exception
                lgEntry.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Whole table, sorted, on the caller's connection. The connection rules are those of the Fill
    ''' overload that takes a connection, and the sort text rules are those of the FillSort that
    ''' opens its own connection.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)

        Using lgEntry As New modPerformance.TraceObject
            Try
                ' An empty strOrderBy again yields "ORDER BY (SELECT NULL)".
                Dim strSql As String = "" & _
                    "SELECT " & _
                        "[ID], " & _
                        "[PrefixMatch], " & _
                        "[DataFormat] " & _
                    "FROM [PosBarcodeFormats]" & _
                    " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy) & _
                ""

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "PosBarcodeFormats")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgEntry.Exception(ex)
                Throw
            Catch ex As Exception
                lgEntry.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Exact-match filter on the caller's connection without a transaction. With an empty parameter
    ''' array it loads the whole table, like the plain connection overload.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using lgEntry As New modPerformance.TraceObject
            Try
                'Builds Where clause with AND operator
                Dim strWhere As New List(Of String)
                Dim strSql As String = "" & _
                    "SELECT " & _
                        "[ID], " & _
                        "[PrefixMatch], " & _
                        "[DataFormat] " & _
                    "FROM [PosBarcodeFormats]" & _
                ""

                'Add each parameter to where clause and ensure it has a leading '@'
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & spParam.ParameterName)
                Next

                'If where parameters are supplied then add it to the SQL
                If strWhere.Count > 0 Then strSql &= " WHERE " & Join(strWhere.ToArray, " AND ")

                ' As with the other caller-connection variants, the command carries no
                ' transaction, and the connection's open state is left as the adapter found it.
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "PosBarcodeFormats")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgEntry.Exception(ex)
                Throw
            Catch ex As Exception
                lgEntry.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Exact-match filter plus sorting on the caller's connection. The text is built as in the
    ''' FillSort that opens its own connection: WHERE first, then ORDER BY.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using lgEntry As New modPerformance.TraceObject
            Try
                'Builds Where clause with AND operator
                Dim strWhere As New List(Of String)
                Dim strSql As String = "" & _
                    "SELECT " & _
                        "[ID], " & _
                        "[PrefixMatch], " & _
                        "[DataFormat] " & _
                    "FROM [PosBarcodeFormats]" & _
                ""

                'Add each parameter to where clause and ensure it has a leading '@'
                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    strWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & " = " & spParam.ParameterName)
                Next

                'If where parameters are supplied then add it to the SQL
                If strWhere.Count > 0 Then strSql &= " WHERE " & Join(strWhere.ToArray, " AND ")
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Binds only the filter parameters; the sort list is already part of strSql, and
                ' the adapter handles opening a closed connection.
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "PosBarcodeFormats")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgEntry.Exception(ex)
                Throw
            Catch ex As Exception
                lgEntry.Exception(ex)
                Throw New System.ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
