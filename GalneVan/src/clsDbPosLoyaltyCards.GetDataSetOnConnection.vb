' Reads rows of the PosLoyaltyCards table over a connection the caller supplies, always selecting
' the same eight columns, and returns them as a typed table, a typed dataset or a single typed
' row. The methods differ only in how rows are chosen. Some take no filter, some take a CardID
' parameter, and some take a list of SqlParameters whose names become column comparisons joined
' with AND (the Like variants use LIKE for string values). Sorted variants add an ORDER BY, but
' only after IsValidLoyaltyCardsSortOrder accepts the text. Every method runs inside a
' modPerformance.TraceObject, reports failures to it, rethrows thread aborts as they are, and
' wraps any other error in an ApplicationException prefixed with the class and a method name. The
' caller owns the connection: the adapter opens it for the fill only if it is closed and then
' returns it to that state.
Imports System.Data.SqlClient
Imports Valtatia.PropertyGridEditors

Partial Public NotInheritable Class clsDbPosLoyaltyCards

#Region "Functions"

    ''' <summary>
    ''' Checks that a sort order consists only of column names, each optionally followed by ASC or DESC.
    ''' </summary>
    Private Shared Function IsValidLoyaltyCardsSortOrder(ByVal strOrderBy As String) As Boolean
        ' A null or empty order means no sorting, so it is accepted here, and each caller then
        ' leaves the ORDER BY clause out entirely rather than appending an empty one.
        If String.IsNullOrEmpty(strOrderBy) Then Return True
        ' One sort term is optional spaces, then a name, then optionally at least one space and
        ' ASC or DESC. The name is either a bracketed name of letters, digits, underscores and
        ' spaces, or a bare name that starts with a letter or underscore. For example "[Card
        ' Number] desc" and "CardBalance" are terms, while "1Card" and "CardNumber;" are not.
        Dim strTerm As String = "\s*(\[[A-Za-z0-9_ ]+\]|[A-Za-z_][A-Za-z0-9_]*)(\s+(ASC|DESC))?\s*"
        ' Anchoring with ^ and $ makes the whole string a series of terms separated by single
        ' commas. So "CardBalance DESC, CardNumber" passes, but a trailing comma, a semicolon,
        ' quotes or parentheses make it fail. IgnoreCase lets asc and desc be written in lower
        ' case. Only the shape is checked: a well-formed name that is not a column passes here and
        ' fails only when SQL Server runs the query.
        Return System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^" & strTerm & "(," & strTerm & ")*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
    End Function

#Region "   GetDataTable"

    ''' <summary>
    ''' Selects rows from the PosLoyaltyCards table.
    ''' </summary>
    ''' <param name="scConnection">The connection to be used when accessing the database.</param>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal guidCardID As Guid) As clsDtPosLoyaltyCards
        ' The TraceObject spans the whole call and is disposed on every exit path, whether the
        ' method returns or throws; both catch blocks report the exception to it before
        ' rethrowing.
        Using toTraceObject As New modPerformance.TraceObject

            Try

                Dim strSql As String
                ' The Guid reaches the server as the value of @CardID rather than as SQL text. The
                ' table holds every row with that CardID, and is empty when none exists.
                strSql = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] WHERE [CardID] = @CardID"

                'Create command
                Using cmCommand As New SqlClient.SqlCommand(strSql, scConnection)

                    'Set timeout
                    cmCommand.CommandTimeout = 60

                    'Add parameters
                    cmCommand.Parameters.AddWithValue("@CardID", guidCardID)

                    'Create adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                        ' A new typed table is filled directly. Fill opens scConnection if it is
                        ' closed and closes it again afterwards, but leaves an already open
                        ' connection open. Returning from inside the Using blocks disposes the
                        ' command and adapter, not the returned table.
                        Dim dt = New clsDtPosLoyaltyCards
                        daAdapter.Fill(dt)
                        'Return typed datatable
                        Return dt

                    End Using

                End Using

            Catch exGeneric As System.Threading.ThreadAbortException
                ' This handler must come before the general one, because ThreadAbortException also
                ' derives from Exception. It is reported and rethrown with a bare Throw, so the
                ' abort reaches the caller as itself rather than wrapped.
                toTraceObject.Exception(exGeneric)
                Throw

            Catch exGeneric As Exception
                toTraceObject.Exception(exGeneric)
                ' Every other failure is reported and replaced by an ApplicationException. Its
                ' message appends the original message, and its InnerException keeps the original
                ' exception, so callers can still reach the underlying SqlException.
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table ""PosLoyaltyCards"": " & exGeneric.Message, exGeneric)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Selects rows from the PosLoyaltyCards table.
    ''' </summary>
    ''' <param name="strOrderBy">Comma separated list of fields to order by.</param>
    ''' <param name="scConnection">The connection to be used when accessing the database.</param>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal guidCardID As Guid) As clsDtPosLoyaltyCards
        Using toTraceObject As New modPerformance.TraceObject

            Try

                ' Validation happens inside the Try, so an invalid order is itself caught by the
                ' general handler below. The caller receives it wrapped, with "Invalid sort order:
                ' ..." embedded in the retrieval error message.
                If Not IsValidLoyaltyCardsSortOrder(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                'Set the SQL string
                Dim strSql As String
                ' ORDER BY is appended only after validation has passed. Because the rows are
                ' already limited to one CardID, it only orders rows sharing that CardID. An empty
                ' order produces exactly the statement GetDataTable uses.
                strSql = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] WHERE [CardID] = @CardID" & If(String.IsNullOrEmpty(strOrderBy), "", " ORDER BY " & strOrderBy)

                'Create command
                Using cmCommand As New SqlClient.SqlCommand(strSql, scConnection)

                    'Set timeout
                    cmCommand.CommandTimeout = 60

                    'Add parameters
                    cmCommand.Parameters.AddWithValue("@CardID", guidCardID)

                    'Create adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                        ' The fill and return path is the same as in GetDataTable; the two methods
                        ' differ only in the optional ORDER BY in strSql.
                        Dim dt = New clsDtPosLoyaltyCards
                        daAdapter.Fill(dt)
                        'Return typed datatable
                        Return dt

                    End Using

                End Using

            Catch exGeneric As System.Threading.ThreadAbortException
                toTraceObject.Exception(exGeneric)
                Throw

            Catch exGeneric As Exception
                toTraceObject.Exception(exGeneric)
                ' The message prefix reads GetDataTable here as well, so a failure from this
                ' method and one from GetDataTable produce the same message text.
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table ""PosLoyaltyCards"": " & exGeneric.Message, exGeneric)

            End Try
        End Using
    End Function

#End Region

#Region "   GetDataSet"

    ''' <summary>
    ''' Selects rows from the PosLoyaltyCards table.
    ''' </summary>
    ''' <param name="scConnection">The connection to be used when accessing the database.</param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As clsDsPosLoyaltyCards
        Using toTraceObject As New modPerformance.TraceObject

            Try

                Dim strSql As String
                ' There is no WHERE clause, so every row of PosLoyaltyCards is read and the result
                ' grows with the table.
                strSql = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                'Create command
                Using cmCommand As New SqlClient.SqlCommand(strSql, scConnection)

                    'Set timeout
                    cmCommand.CommandTimeout = 60

                    'Create adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                        ' The name passed to Fill decides which table in the typed dataset
                        ' receives the rows. It has to match the dataset's own table name;
                        ' otherwise the adapter adds a separate untyped table under that name and
                        ' the typed table stays empty.
                        Dim ds = New clsDsPosLoyaltyCards
                        daAdapter.Fill(ds, "PosLoyaltyCards")
                        'Return typed dataset
                        Return ds

                    End Using

                End Using

            Catch exGeneric As System.Threading.ThreadAbortException
                toTraceObject.Exception(exGeneric)
                Throw

            Catch exGeneric As Exception
                toTraceObject.Exception(exGeneric)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & exGeneric.Message, exGeneric)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Selects rows from the PosLoyaltyCards table.
    ''' </summary>
    ''' <param name="strOrderBy">Comma separated list of fields to order by.</param>
    ''' <param name="scConnection">The connection to be used when accessing the database.</param>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDsPosLoyaltyCards
        Using toTraceObject As New modPerformance.TraceObject

            Try

                ' The sort text is checked before the SQL string exists, so no text that failed
                ' the pattern is ever concatenated into the statement.
                If Not IsValidLoyaltyCardsSortOrder(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                'Set the SQL string
                Dim strSql As String
                ' For example, "CardNumber DESC" yields "... FROM [PosLoyaltyCards] ORDER BY
                ' CardNumber DESC", while Nothing or "" yields the plain, unsorted SELECT.
                strSql = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]" & If(String.IsNullOrEmpty(strOrderBy), "", " ORDER BY " & strOrderBy)

                'Create command
                Using cmCommand As New SqlClient.SqlCommand(strSql, scConnection)

                    'Set timeout
                    cmCommand.CommandTimeout = 60

                    'Create adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                        Dim ds = New clsDsPosLoyaltyCards
                        daAdapter.Fill(ds, "PosLoyaltyCards")
                        'Return typed dataset
                        Return ds

                    End Using

                End Using

            Catch exGeneric As System.Threading.ThreadAbortException
                toTraceObject.Exception(exGeneric)
                Throw

            Catch exGeneric As Exception
                toTraceObject.Exception(exGeneric)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & exGeneric.Message, exGeneric)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Selects rows from the PosLoyaltyCards table.
    ''' </summary>
    ''' <param name="scConnection">The connection to be used when accessing the database.</param>
    ''' <param name="aspParams">SQL parameters to filter by; filtered as AND.</param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsPosLoyaltyCards
        Using toTraceObject As New modPerformance.TraceObject

            Try

                'Create the WHERE clause
                Dim lAndClauses As New System.Collections.Generic.List(Of String)
                ' The statement is assembled from a fixed SELECT plus one clause per parameter, so
                ' the column list never varies with the filter.
                Dim strSql As String
                Dim spCurrentParam As SqlClient.SqlParameter

                'Set initial SQL string
                strSql = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                'Build WHERE clause
                For Each spCurrentParam In aspParams
                    ' Each parameter's name also serves as the column name, so it must start with
                    ' '@'. A name without it is rejected before any SQL is sent, and the handler
                    ' below wraps that exception like any other failure. Passing Nothing as the
                    ' whole array also fails, at the For Each, and is wrapped the same way.
                    If Not spCurrentParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrentParam.ParameterName)
                    End If
                    ' The column is the parameter name with '@' trimmed off, so "@CustomerID"
                    ' becomes "[CustomerID] = @CustomerID". Trim removes '@' from both ends of the
                    ' name. The result is placed in brackets as it stands, so every parameter name
                    ' must be spelled exactly like an existing column of PosLoyaltyCards.
                    lAndClauses.Add("[" & spCurrentParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrentParam.ParameterName)
                Next
                ' With no parameters the list stays empty and WHERE is left out, so every row is
                ' returned. With @CardActive and @CustomerID, the clause becomes "WHERE
                ' [CardActive] = @CardActive AND [CustomerID] = @CustomerID".
                If lAndClauses.Count > 0 Then
                    strSql &= " WHERE " & Join(lAndClauses.ToArray, " AND ")
                End If

                'Create command
                Using cmCommand As New SqlClient.SqlCommand(strSql, scConnection)

                    'Set timeout
                    cmCommand.CommandTimeout = 60

                    'Add parameters
                    cmCommand.Parameters.AddRange(aspParams)

                    'Create adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                        ' The command already holds the caller's own SqlParameter objects, the
                        ' same ones that produced the clause. So every name written into the WHERE
                        ' clause has a bound value, and no value is left without a clause.
                        Dim ds = New clsDsPosLoyaltyCards
                        daAdapter.Fill(ds, "PosLoyaltyCards")
                        'Return typed dataset
                        Return ds

                    End Using

                End Using

            Catch exGeneric As System.Threading.ThreadAbortException
                toTraceObject.Exception(exGeneric)
                Throw

            Catch exGeneric As Exception
                toTraceObject.Exception(exGeneric)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & exGeneric.Message, exGeneric)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Selects rows from the PosLoyaltyCards table.
    ''' </summary>
    ''' <param name="strOrderBy">Comma separated list of fields to order by.</param>
    ''' <param name="scConnection">The connection to be used when accessing the database.</param>
    ''' <param name="aspParams">SQL parameters to filter by; filtered as AND.</param>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsPosLoyaltyCards
        Using toTraceObject As New modPerformance.TraceObject

            Try

                'Create the WHERE clause
                Dim lAndClauses As New System.Collections.Generic.List(Of String)
                Dim strSql As String
                Dim spCurrentParam As SqlClient.SqlParameter

                'Set initial SQL string
                strSql = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                'Build WHERE clause
                For Each spCurrentParam In aspParams
                    ' Same name rule as GetDataSet with parameters: the leading '@' is required,
                    ' and the rest of the name must be a column.
                    If Not spCurrentParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrentParam.ParameterName)
                    End If
                    ' Each clause is a plain equality, so a parameter whose value is DBNull or
                    ' Nothing produces "= NULL" rather than an IS NULL test.
                    lAndClauses.Add("[" & spCurrentParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrentParam.ParameterName)
                Next
                If lAndClauses.Count > 0 Then
                    strSql &= " WHERE " & Join(lAndClauses.ToArray, " AND ")
                End If

                ' The sort order is checked after the WHERE clause is built and before anything
                ' else is appended. ORDER BY is therefore added last and always follows WHERE, as
                ' SQL requires.
                If Not IsValidLoyaltyCardsSortOrder(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                'Set the sort order
                If Not String.IsNullOrEmpty(strOrderBy) Then strSql &= " ORDER BY " & strOrderBy

                'Create command
                Using cmCommand As New SqlClient.SqlCommand(strSql, scConnection)

                    'Set timeout
                    cmCommand.CommandTimeout = 60

                    'Add parameters
                    cmCommand.Parameters.AddRange(aspParams)

                    'Create adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                        Dim ds = New clsDsPosLoyaltyCards
                        ' The result holds only rows meeting every equality, ordered as requested;
                        ' with no parameters and no order it matches plain GetDataSet.
                        daAdapter.Fill(ds, "PosLoyaltyCards")
                        'Return typed dataset
                        Return ds

                    End Using

                End Using

            Catch exGeneric As System.Threading.ThreadAbortException
                toTraceObject.Exception(exGeneric)
                Throw

            Catch exGeneric As Exception
                toTraceObject.Exception(exGeneric)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & exGeneric.Message, exGeneric)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Selects rows from the PosLoyaltyCards table.
    ''' </summary>
    ''' <param name="scConnection">The connection to be used when accessing the database.</param>
    ''' <param name="aspParams">SQL parameters to filter by; filtered using "LIKE".</param>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsPosLoyaltyCards
        Using toTraceObject As New modPerformance.TraceObject

            Try

                'Create the WHERE clause
                Dim lAndClauses As New System.Collections.Generic.List(Of String)
                Dim strSql As String
                Dim spCurrentParam As SqlClient.SqlParameter

                'Set initial SQL string
                strSql = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                'Build WHERE clause
                For Each spCurrentParam In aspParams
                    If Not spCurrentParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrentParam.ParameterName)
                    End If

                    ' LIKE or = is chosen from the runtime type of each parameter's Value, not
                    ' from its SqlDbType. A String value gets LIKE. Anything else, including Guid,
                    ' Boolean, Decimal, DateTime, DBNull or Nothing, gets =. No wildcards are
                    ' added, so "1234%" matches card numbers starting with 1234, while "1234"
                    ' matches only that text.
                    If TypeOf spCurrentParam.Value Is String Then
                        lAndClauses.Add("[" & spCurrentParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spCurrentParam.ParameterName)
                    Else
                        lAndClauses.Add("[" & spCurrentParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrentParam.ParameterName)
                    End If
                Next
                If lAndClauses.Count > 0 Then
                    ' For example, @CardNumber = "12%" and @CardActive = True give "WHERE
                    ' [CardNumber] LIKE @CardNumber AND [CardActive] = @CardActive". The
                    ' conditions are always combined with AND, never OR.
                    strSql &= " WHERE " & Join(lAndClauses.ToArray, " AND ")
                End If

                'Create command
                Using cmCommand As New SqlClient.SqlCommand(strSql, scConnection)

                    'Set timeout
                    cmCommand.CommandTimeout = 60

                    'Add parameters
                    cmCommand.Parameters.AddRange(aspParams)

                    'Create adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                        ' The fill is identical to the equality variant; only the comparison
                        ' operators in strSql differ.
                        Dim ds = New clsDsPosLoyaltyCards
                        daAdapter.Fill(ds, "PosLoyaltyCards")
                        'Return typed dataset
                        Return ds

                    End Using

                End Using

            Catch exGeneric As System.Threading.ThreadAbortException
                toTraceObject.Exception(exGeneric)
                Throw

            Catch exGeneric As Exception
                toTraceObject.Exception(exGeneric)
                ' The message prefix reads GetDataSet, the same as the other dataset methods.
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & exGeneric.Message, exGeneric)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Selects rows from the PosLoyaltyCards table.
    ''' </summary>
    ''' <param name="strOrderBy">Comma separated list of fields to order by.</param>
    ''' <param name="scConnection">The connection to be used when accessing the database.</param>
    ''' <param name="aspParams">SQL parameters to filter by; filtered using "LIKE".</param>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsPosLoyaltyCards
        Using toTraceObject As New modPerformance.TraceObject

            Try

                'Create the WHERE clause
                Dim lAndClauses As New System.Collections.Generic.List(Of String)
                Dim strSql As String
                Dim spCurrentParam As SqlClient.SqlParameter

                'Set initial SQL string
                strSql = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                'Build WHERE clause
                For Each spCurrentParam In aspParams
                    If Not spCurrentParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrentParam.ParameterName)
                    End If

                    ' The operator is chosen per parameter as in GetDataSetLike, so string and
                    ' non-string filters can be mixed in one call.
                    If TypeOf spCurrentParam.Value Is String Then
                        lAndClauses.Add("[" & spCurrentParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spCurrentParam.ParameterName)
                    Else
                        lAndClauses.Add("[" & spCurrentParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrentParam.ParameterName)
                    End If
                Next
                If lAndClauses.Count > 0 Then
                    strSql &= " WHERE " & Join(lAndClauses.ToArray, " AND ")
                End If

                ' As in GetDataSetSort, the filter is built first and the validated ORDER BY is
                ' appended after it.
                If Not IsValidLoyaltyCardsSortOrder(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                'Set the sort order
                If Not String.IsNullOrEmpty(strOrderBy) Then strSql &= " ORDER BY " & strOrderBy

                'Create command
                Using cmCommand As New SqlClient.SqlCommand(strSql, scConnection)

                    'Set timeout
                    cmCommand.CommandTimeout = 60

                    'Add parameters
                    cmCommand.Parameters.AddRange(aspParams)

                    'Create adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                        Dim ds = New clsDsPosLoyaltyCards
                        ' The rows are both pattern-filtered and sorted before they reach the
                        ' dataset, so their order in the typed table follows strOrderBy.
                        daAdapter.Fill(ds, "PosLoyaltyCards")
                        'Return typed dataset
                        Return ds

                    End Using

                End Using

            Catch exGeneric As System.Threading.ThreadAbortException
                toTraceObject.Exception(exGeneric)
                Throw

            Catch exGeneric As Exception
                toTraceObject.Exception(exGeneric)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & exGeneric.Message, exGeneric)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Selects rows from the PosLoyaltyCards table.
    ''' </summary>
    ''' <param name="scConnection">The connection to be used when accessing the database.</param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal guidCardID As Guid) As clsDsPosLoyaltyCards
        Using toTraceObject As New modPerformance.TraceObject

            Try

                Dim strSql As String
                ' The statement and parameter are the same as GetDataTable with a CardID; only the
                ' container the rows are returned in differs.
                strSql = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] WHERE [CardID] = @CardID"

                'Create command
                Using cmCommand As New SqlClient.SqlCommand(strSql, scConnection)

                    'Set timeout
                    cmCommand.CommandTimeout = 60

                    'Add parameters
                    cmCommand.Parameters.AddWithValue("@CardID", guidCardID)

                    'Create adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                        ' Unlike GetDataTable, the rows land in the PosLoyaltyCards table of a
                        ' typed dataset, so callers reach them through that table.
                        Dim ds = New clsDsPosLoyaltyCards
                        daAdapter.Fill(ds, "PosLoyaltyCards")
                        'Return typed dataset
                        Return ds

                    End Using

                End Using

            Catch exGeneric As System.Threading.ThreadAbortException
                toTraceObject.Exception(exGeneric)
                Throw

            Catch exGeneric As Exception
                toTraceObject.Exception(exGeneric)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & exGeneric.Message, exGeneric)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Selects rows from the PosLoyaltyCards table.
    ''' </summary>
    ''' <param name="strOrderBy">Comma separated list of fields to order by.</param>
    ''' <param name="scConnection">The connection to be used when accessing the database.</param>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal guidCardID As Guid) As clsDsPosLoyaltyCards
        Using toTraceObject As New modPerformance.TraceObject

            Try

                If Not IsValidLoyaltyCardsSortOrder(strOrderBy) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                'Set the SQL string
                Dim strSql As String
                ' Validation has already passed by this point, so an empty order simply leaves
                ' this identical to GetDataSet with a CardID.
                strSql = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] WHERE [CardID] = @CardID" & If(String.IsNullOrEmpty(strOrderBy), "", " ORDER BY " & strOrderBy)

                'Create command
                Using cmCommand As New SqlClient.SqlCommand(strSql, scConnection)

                    'Set timeout
                    cmCommand.CommandTimeout = 60

                    'Add parameters
                    cmCommand.Parameters.AddWithValue("@CardID", guidCardID)

                    'Create adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                        Dim ds = New clsDsPosLoyaltyCards
                        daAdapter.Fill(ds, "PosLoyaltyCards")
                        'Return typed dataset
                        Return ds

                    End Using

                End Using

            Catch exGeneric As System.Threading.ThreadAbortException
                toTraceObject.Exception(exGeneric)
                Throw

            Catch exGeneric As Exception
                toTraceObject.Exception(exGeneric)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & exGeneric.Message, exGeneric)

            End Try
        End Using
    End Function

#End Region

#Region "   GetRecord"

    ''' <summary>
    ''' Selects rows from the PosLoyaltyCards table.
    ''' </summary>
    ''' <param name="scConnection">The connection to be used when accessing the database.</param>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal guidCardID As Guid) As clsDsPosLoyaltyCards
        Using toTraceObject As New modPerformance.TraceObject

            Try

                Dim strSql As String
                ' The statement, parameter and fill are the same as GetDataSet with a CardID; only
                ' the error message prefix differs. A dataset is returned even when no row
                ' matches, so callers test its row count rather than comparing with Nothing.
                strSql = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] WHERE [CardID] = @CardID"

                'Create command
                Using cmCommand As New SqlClient.SqlCommand(strSql, scConnection)

                    'Set timeout
                    cmCommand.CommandTimeout = 60

                    'Add parameters
                    cmCommand.Parameters.AddWithValue("@CardID", guidCardID)

                    'Create adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                        Dim ds = New clsDsPosLoyaltyCards
                        daAdapter.Fill(ds, "PosLoyaltyCards")
                        'Return typed dataset
                        Return ds

                    End Using

                End Using

            Catch exGeneric As System.Threading.ThreadAbortException
                toTraceObject.Exception(exGeneric)
                Throw

            Catch exGeneric As Exception
                toTraceObject.Exception(exGeneric)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetRecord: Error retrieving data from table ""PosLoyaltyCards"": " & exGeneric.Message, exGeneric)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Selects rows from the PosLoyaltyCards table.
    ''' </summary>
    ''' <param name="scConnection">The connection to be used when accessing the database.</param>
    ''' <param name="aspParams">SQL parameters to filter by; filtered as AND.</param>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsPosLoyaltyCards
        Using toTraceObject As New modPerformance.TraceObject

            Try

                'Create the WHERE clause
                Dim lAndClauses As New System.Collections.Generic.List(Of String)
                Dim strSql As String
                Dim spCurrentParam As SqlClient.SqlParameter

                'Set initial SQL string
                strSql = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                'Build WHERE clause
                For Each spCurrentParam In aspParams
                    If Not spCurrentParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrentParam.ParameterName)
                    End If
                    ' Each parameter gives an equality on the column its name spells. A filter
                    ' that does not pin down a unique row can therefore return several rows, all
                    ' of which are kept.
                    lAndClauses.Add("[" & spCurrentParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrentParam.ParameterName)
                Next
                If lAndClauses.Count > 0 Then
                    ' With an empty parameter list there is no WHERE clause, and this returns the
                    ' whole table just like GetDataSet.
                    strSql &= " WHERE " & Join(lAndClauses.ToArray, " AND ")
                End If

                'Create command
                Using cmCommand As New SqlClient.SqlCommand(strSql, scConnection)

                    'Set timeout
                    cmCommand.CommandTimeout = 60

                    'Add parameters
                    cmCommand.Parameters.AddRange(aspParams)

                    'Create adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                        Dim ds = New clsDsPosLoyaltyCards
                        daAdapter.Fill(ds, "PosLoyaltyCards")
                        'Return typed dataset
                        Return ds

                    End Using

                End Using

            Catch exGeneric As System.Threading.ThreadAbortException
                toTraceObject.Exception(exGeneric)
                Throw

            Catch exGeneric As Exception
                toTraceObject.Exception(exGeneric)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetRecord: Error retrieving data from table ""PosLoyaltyCards"": " & exGeneric.Message, exGeneric)

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Selects rows from the PosLoyaltyCards table.
    ''' </summary>
    ''' <param name="scConnection">The connection to be used when accessing the database.</param>
    ''' <param name="aspParams">SQL parameters to filter by using "LIKE".</param>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsPosLoyaltyCards
        Using toTraceObject As New modPerformance.TraceObject

            Try

                'Create the WHERE clause
                Dim lAndClauses As New System.Collections.Generic.List(Of String)
                Dim strSql As String
                Dim spCurrentParam As SqlClient.SqlParameter

                'Set initial SQL string
                strSql = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                'Build WHERE clause
                For Each spCurrentParam In aspParams
                    If Not spCurrentParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrentParam.ParameterName)
                    End If

                    ' A String value gets LIKE and any other value gets =, matching
                    ' GetDataSetLike; the caller supplies any wildcards inside the string.
                    If TypeOf spCurrentParam.Value Is String Then
                        lAndClauses.Add("[" & spCurrentParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spCurrentParam.ParameterName)
                    Else
                        lAndClauses.Add("[" & spCurrentParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrentParam.ParameterName)
                    End If
                Next
                If lAndClauses.Count > 0 Then
                    strSql &= " WHERE " & Join(lAndClauses.ToArray, " AND ")
                End If

                'Create command
                Using cmCommand As New SqlClient.SqlCommand(strSql, scConnection)

                    'Set timeout
                    cmCommand.CommandTimeout = 60

                    'Add parameters
                    cmCommand.Parameters.AddRange(aspParams)

                    'Create adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                        Dim ds = New clsDsPosLoyaltyCards
                        ' The result can hold zero, one or many rows, depending on how broad the
                        ' patterns are.
                        daAdapter.Fill(ds, "PosLoyaltyCards")
                        'Return typed dataset
                        Return ds

                    End Using

                End Using

            Catch exGeneric As System.Threading.ThreadAbortException
                toTraceObject.Exception(exGeneric)
                Throw

            Catch exGeneric As Exception
                toTraceObject.Exception(exGeneric)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetRecord: Error retrieving data from table ""PosLoyaltyCards"": " & exGeneric.Message, exGeneric)

            End Try
        End Using
    End Function

#End Region

#Region "   GetDataRow"


    ''' <summary>
    ''' Selects rows from the PosLoyaltyCards table.
    ''' </summary>
    ''' <param name="scConnection">The connection to be used when accessing the database.</param>
    ''' <param name="stTransaction">The transaction to be assigned to the command.</param>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, _
                ByVal stTransaction As SqlClient.SqlTransaction) As clsDrPosLoyaltyCards
        Using toTraceObject As New modPerformance.TraceObject

            ' Declared outside the Try so the row found inside the nested Using blocks can still
            ' be returned after they close. It stays Nothing when the table is empty.
            Dim tRow As clsDrPosLoyaltyCards = Nothing
            Try

                Dim strSql As String
                ' There is no WHERE and no ORDER BY, so the whole table is read and only the first
                ' row returned is kept. Which row that is depends on the order the server happens
                ' to return.
                strSql = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                'Create command
                Using cmCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)

                    'Set timeout
                    cmCommand.CommandTimeout = 60

                    'Create adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                        'Get datatable
                        Using dt As New clsDtPosLoyaltyCards
                            ' The command carries stTransaction, so the read runs inside it. A
                            ' SqlCommand on a connection with a pending local transaction must be
                            ' given that transaction, or the command fails before reading.
                            daAdapter.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                ' The first row is cast to the nested typed row class. The table
                                ' is disposed when its Using block ends, but the row object stays
                                ' reachable through tRow.
                                tRow = CType(dt.Rows(0), clsDbPosLoyaltyCards.clsDrPosLoyaltyCards)
                            End If
                        End Using

                    End Using
                End Using

            Catch exGeneric As System.Threading.ThreadAbortException
                toTraceObject.Exception(exGeneric)
                Throw

            Catch exGeneric As Exception
                toTraceObject.Exception(exGeneric)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataRow: Error retrieving data from table ""PosLoyaltyCards"": " & exGeneric.Message, exGeneric)

            End Try

            ' Reached only when no exception escaped. It returns the first row read, or Nothing
            ' when the table had no rows.
            Return tRow

        End Using
    End Function

#End Region

#End Region

End Class
