' Reads rows of the PosLoyaltyCards table through ADO.NET and returns them as the typed dataset, a
' typed table or a single typed row. Every method selects the same eight columns and differs only
' in the WHERE and ORDER BY text it builds: a fixed CardID match, one equality test per
' SqlParameter, or LIKE for parameters whose value is a String. The GetRecord methods open and
' close their own connection from g_strConnectionString, while the other methods run on a
' SqlConnection the caller supplies. Each method passes a failure to its trace object. It then
' rethrows ThreadAbortException as it stands and wraps any other exception in an
' ApplicationException that keeps the original as InnerException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosLoyaltyCards
#Region "Select Data"
    ''' <summary>Retrieves a record from the database and returns in a dataset.</summary>
    ''' <param name="guidCardID">guidCardID</param>
    ''' <returns>A dataset containing the result.</returns>
    Friend Shared Function GetRecord(ByVal guidCardID As System.Guid) As clsDsPosLoyaltyCards
        ' The trace object spans the whole call, and its Using block disposes it only after the
        ' result has been produced or an exception has left the method.
        Using Trace As New modPerformance.TraceObject
            ' Assigned only inside the Try; if anything there fails the method throws, so the
            ' Return below is reached only after Fill has run.
            Dim myDataset As clsDsPosLoyaltyCards
            Try
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] WHERE [CardID] = @CardID"
                ' This overload owns its connection: it is built from g_strConnectionString and
                ' disposed when the block ends, so the caller gets data with no connection left
                ' open.
                Using myConnection As New SqlConnection(g_strConnectionString)
                    myConnection.Open()
                    Using mySqlCommand As New SqlCommand(strSQL, myConnection)
                        ' CommandTimeout is in seconds, so a query still running after a minute
                        ' fails and ends up in the general Catch below.
                        mySqlCommand.CommandTimeout = 60
                        ' The Guid travels as a typed parameter value and is never spliced into
                        ' the SQL text.
                        mySqlCommand.Parameters.AddWithValue("@CardID", guidCardID)
                        Using mySqlAdapter As New SqlDataAdapter(mySqlCommand)
                            myDataset = New clsDsPosLoyaltyCards
                            ' Fill loads the result into the dataset's table named
                            ' PosLoyaltyCards; when no card has that ID the table is left empty
                            ' and no error is raised.
                            mySqlAdapter.Fill(myDataset, "PosLoyaltyCards")
                        End Using
                    End Using
                    myConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' An abort is logged and rethrown untouched, so it is not disguised as a data
                ' error; the runtime would raise it again at the end of the Catch in any case.
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                ' Any other failure, such as a connection or SQL error, is wrapped with the table
                ' name and the original message, and the original stays reachable through
                ' InnerException.
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetRecord: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
            Return myDataset
        End Using
    End Function
    ''' <summary>Retrieves a record from the database and returns in a dataset.</summary>
    ''' <param name="aspParams">A list of SQL parameters to be used in the where clause of the SQL statement.</param>
    ''' <returns>A dataset containing the result.</returns>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCards
        Using Trace As New modPerformance.TraceObject
            Dim myDataset As clsDsPosLoyaltyCards
            Try
                ' Builds one condition per parameter, using the parameter name without its '@' as
                ' the column name; for example @CardNumber and @CardActive give "WHERE
                ' [CardNumber] = @CardNumber AND [CardActive] = @CardActive".
                Dim listConditions As New List(Of String)
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                For Each paramSearch As SqlParameter In aspParams
                    ' This check runs inside the Try, so the caller receives the exception wrapped
                    ' by the general Catch below rather than raw.
                    If (Not paramSearch.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramSearch.ParameterName)
                    ' Trim removes '@' from both ends of the name, so apart from that prefix the
                    ' parameter name must be an existing column name of the table, or the server
                    ' rejects the query.
                    listConditions.Add("[" & paramSearch.ParameterName.Trim(New Char() {"@"c}) & "] = " & paramSearch.ParameterName)
                Next
                ' With no parameters the WHERE clause is left off and the whole table is returned.
                If (listConditions.Count > 0) Then
                    strSQL = strSQL & " WHERE " & Join(listConditions.ToArray, " AND ")
                End If
                Using myConnection As New SqlConnection(g_strConnectionString)
                    myConnection.Open()
                    Using mySqlCommand As New SqlCommand(strSQL, myConnection)
                        mySqlCommand.CommandTimeout = 60
                        ' The same SqlParameter objects supply both the names written into the SQL
                        ' text and the values, so each placeholder has a matching parameter.
                        mySqlCommand.Parameters.AddRange(aspParams)
                        Using mySqlAdapter As New SqlDataAdapter(mySqlCommand)
                            myDataset = New clsDsPosLoyaltyCards
                            mySqlAdapter.Fill(myDataset, "PosLoyaltyCards")
                        End Using
                    End Using
                    myConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetRecord: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
            Return myDataset
        End Using
    End Function
    ''' <summary>Retrieves a record from the database and returns in a dataset.</summary>
    ''' <param name="aspParams">A list of SQL parameters to be used in the where clause of the SQL statement. All string values are treated as a 'like' statement.</param>
    ''' <returns>A dataset containing the result.</returns>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCards
        Using Trace As New modPerformance.TraceObject
            Dim myDataset As clsDsPosLoyaltyCards
            Try
                Dim listConditions As New List(Of String)
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                For Each paramSearch As SqlParameter In aspParams
                    If (Not paramSearch.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramSearch.ParameterName)
                    ' The branch depends on the runtime type of Value: a String gives LIKE, so the
                    ' caller supplies any wildcards, e.g. "12%" matches every card number starting
                    ' with 12, while a string with no % or _ must match the whole column.
                    If (TypeOf paramSearch.Value Is String) Then
                        listConditions.Add("[" & paramSearch.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & paramSearch.ParameterName)
                    Else
                        ' Non-string values take the equality branch, and so do Nothing and
                        ' DBNull; under the default ANSI_NULLS setting a comparison with NULL
                        ' matches no rows.
                        listConditions.Add("[" & paramSearch.ParameterName.Trim(New Char() {"@"c}) & "] = " & paramSearch.ParameterName)
                    End If
                Next
                If (listConditions.Count > 0) Then
                    strSQL = strSQL & " WHERE " & Join(listConditions.ToArray, " AND ")
                End If
                Using myConnection As New SqlConnection(g_strConnectionString)
                    myConnection.Open()
                    Using mySqlCommand As New SqlCommand(strSQL, myConnection)
                        mySqlCommand.CommandTimeout = 60
                        mySqlCommand.Parameters.AddRange(aspParams)
                        Using mySqlAdapter As New SqlDataAdapter(mySqlCommand)
                            myDataset = New clsDsPosLoyaltyCards
                            mySqlAdapter.Fill(myDataset, "PosLoyaltyCards")
                        End Using
                    End Using
                    myConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetRecord: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
            Return myDataset
        End Using
    End Function
#End Region
#Region "Select DataRow"
    ''' <summary>Retrieves a row from the database table and returns in a dataset row.</summary>
    ''' <param name="scConnection">SqlConnection</param>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrPosLoyaltyCards
        ' The caller owns scConnection: SqlDataAdapter.Fill opens it when it is closed and closes
        ' it again afterward, and leaves an already open connection open.
        Using Trace As New modPerformance.TraceObject
            ' Stays Nothing when the query returns no rows, so callers must check for Nothing
            ' before using the result.
            Dim datRow As clsDrPosLoyaltyCards = Nothing
            Try
                ' No WHERE clause, so every row of the table is read and only the first is kept.
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' A fresh typed table per call; the returned row belongs to this table.
                        Using dtTable As New clsDtPosLoyaltyCards
                            sdaAdapter.Fill(dtTable)
                            If (dtTable.Rows.Count > 0) Then
                                ' The DirectCast needs the typed table to hold
                                ' clsDrPosLoyaltyCards rows. With no ORDER BY the server decides
                                ' which row comes first, so when several rows qualify the choice
                                ' is not fixed.
                                datRow = DirectCast(dtTable.Rows(0), clsDrPosLoyaltyCards)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataRow: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
            Return datRow
        End Using
    End Function
    ''' <summary>Retrieves a row from the database table and returns in a dataset row.</summary>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="aspParams">A list of SQL parameters to be used in the where clause of the SQL statement.</param>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosLoyaltyCards
        Using Trace As New modPerformance.TraceObject
            ' Remains Nothing when no row matches the built conditions.
            Dim datRow As clsDrPosLoyaltyCards = Nothing
            Try
                Dim listConditions As New List(Of String)
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                For Each paramSearch As SqlParameter In aspParams
                    If (Not paramSearch.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramSearch.ParameterName)
                    ' Same condition building as GetRecord, so @CustomerID alone yields "WHERE
                    ' [CustomerID] = @CustomerID" and the first matching card is returned.
                    listConditions.Add("[" & paramSearch.ParameterName.Trim(New Char() {"@"c}) & "] = " & paramSearch.ParameterName)
                Next
                If (listConditions.Count > 0) Then
                    strSQL = strSQL & " WHERE " & Join(listConditions.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The placeholders written above are filled from these same parameters.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtTable As New clsDtPosLoyaltyCards
                            sdaAdapter.Fill(dtTable)
                            ' An empty result is not an error here; the method then returns
                            ' Nothing.
                            If (dtTable.Rows.Count > 0) Then
                                datRow = DirectCast(dtTable.Rows(0), clsDrPosLoyaltyCards)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataRow: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
            Return datRow
        End Using
    End Function
    ''' <summary>Retrieves a row from the database table and returns in a dataset row.</summary>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="aspParams">A list of SQL parameters to be used in the where clause of the SQL statement. All string values are treated as a 'like' statement.</param>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosLoyaltyCards
        Using Trace As New modPerformance.TraceObject
            Dim datRow As clsDrPosLoyaltyCards = Nothing
            Try
                Dim listConditions As New List(Of String)
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                For Each paramSearch As SqlParameter In aspParams
                    If (Not paramSearch.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramSearch.ParameterName)
                    ' A String value turns into LIKE, so a broad pattern such as "%" can match
                    ' many cards, yet only one row comes back.
                    If (TypeOf paramSearch.Value Is String) Then
                        listConditions.Add("[" & paramSearch.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & paramSearch.ParameterName)
                    Else
                        ' Non-string values, including Nothing or DBNull, use equality as in
                        ' GetDataRow.
                        listConditions.Add("[" & paramSearch.ParameterName.Trim(New Char() {"@"c}) & "] = " & paramSearch.ParameterName)
                    End If
                Next
                If (listConditions.Count > 0) Then
                    strSQL = strSQL & " WHERE " & Join(listConditions.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtTable As New clsDtPosLoyaltyCards
                            sdaAdapter.Fill(dtTable)
                            If (dtTable.Rows.Count > 0) Then
                                ' As in the other row methods, only the first row the server
                                ' returns is kept.
                                datRow = DirectCast(dtTable.Rows(0), clsDrPosLoyaltyCards)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataRow: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
            Return datRow
        End Using
    End Function
    ''' <summary>Retrieves a record from the database table and returns in a dataset row.</summary>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="guidCardID">CardID</param>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal guidCardID As System.Guid) As clsDrPosLoyaltyCards
        Using Trace As New modPerformance.TraceObject
            Dim datRow As clsDrPosLoyaltyCards = Nothing
            Try
                ' CardID is the only filter, so this returns at most the first row with that ID.
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] WHERE [CardID] = @CardID"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The Guid is bound as a parameter value and not concatenated into the SQL.
                    scCommand.Parameters.AddWithValue("@CardID", guidCardID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtTable As New clsDtPosLoyaltyCards
                            sdaAdapter.Fill(dtTable)
                            ' No matching CardID leaves datRow as Nothing.
                            If (dtTable.Rows.Count > 0) Then
                                datRow = DirectCast(dtTable.Rows(0), clsDrPosLoyaltyCards)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataRow: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
            Return datRow
        End Using
    End Function
#End Region
#Region "Select DataTable"
    ''' <summary>Retrieves all records from the database table and returns in a datatable.</summary>
    ''' <param name="scConnection">SqlConnection</param>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPosLoyaltyCards
        Using Trace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                ' Runs on the caller's connection, whose open or closed state Fill preserves.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' Not in a Using block, unlike the row methods, because the table is
                        ' returned and the caller then owns it; an empty result gives an empty
                        ' table, not Nothing.
                        Dim dtTable As New clsDtPosLoyaltyCards
                        sdaAdapter.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>Retrieves all records from the database table and returns in a datatable.</summary>
    ''' <param name="strOrderBy">The order by clause of the SQL statement.</param>
    ''' <param name="scConnection">SqlConnection</param>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtPosLoyaltyCards
        ' strOrderBy is appended verbatim after ORDER BY, so it must be a complete sort list such
        ' as "[CardNumber] DESC".
        Using Trace As New modPerformance.TraceObject
            Try
                ' An empty or Nothing strOrderBy becomes ORDER BY (SELECT NULL), a constant
                ' expression that is valid T-SQL and imposes no particular order.
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDtPosLoyaltyCards
                        ' Rows are added to the table in the order the server sends them, so the
                        ' sort is kept.
                        sdaAdapter.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>Retrieves all records from the database table and returns in a datatable.</summary>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="aspParams">A list of SQL parameters to be used in the where clause of the SQL statement.</param>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCards
        Using Trace As New modPerformance.TraceObject
            Try
                Dim listConditions As New List(Of String)
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                For Each paramSearch As SqlParameter In aspParams
                    If (Not paramSearch.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramSearch.ParameterName)
                    ' Each parameter becomes an equality test on the column of the same name; all
                    ' tests are joined with AND, so a row must satisfy every one.
                    listConditions.Add("[" & paramSearch.ParameterName.Trim(New Char() {"@"c}) & "] = " & paramSearch.ParameterName)
                Next
                If (listConditions.Count > 0) Then
                    ' With no parameters this behaves like the connection-only GetDataTable and
                    ' returns every row.
                    strSQL = strSQL & " WHERE " & Join(listConditions.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDtPosLoyaltyCards
                        ' The caller receives an empty table rather than Nothing when no row
                        ' matches.
                        sdaAdapter.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>Retrieves all records from the database table and returns in a datatable.</summary>
    ''' <param name="strOrderBy">The order by clause of the SQL statement.</param>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="aspParams">A list of SQL parameters to be used in the where clause of the SQL statement.</param>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCards
        Using Trace As New modPerformance.TraceObject
            Try
                Dim listConditions As New List(Of String)
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                For Each paramSearch As SqlParameter In aspParams
                    If (Not paramSearch.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramSearch.ParameterName)
                    ' Conditions are built exactly as in GetDataTable with parameters; only the
                    ' sort is added afterward.
                    listConditions.Add("[" & paramSearch.ParameterName.Trim(New Char() {"@"c}) & "] = " & paramSearch.ParameterName)
                Next
                If (listConditions.Count > 0) Then
                    strSQL = strSQL & " WHERE " & Join(listConditions.ToArray, " AND ")
                End If
                ' ORDER BY has to follow the WHERE clause, so it is appended last; e.g. strOrderBy
                ' "[CardBalance] DESC" with @CustomerID gives "... WHERE [CustomerID] =
                ' @CustomerID ORDER BY [CardBalance] DESC".
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Only the WHERE placeholders come from parameters; strOrderBy is plain text
                    ' in the statement.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDtPosLoyaltyCards
                        sdaAdapter.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>Retrieves all records from the database table and returns in a datatable.</summary>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="aspParams">A list of SQL parameters to be used in the where clause of the SQL statement. All string values are treated as a 'like' statement.</param>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCards
        Using Trace As New modPerformance.TraceObject
            Try
                Dim listConditions As New List(Of String)
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                For Each paramSearch As SqlParameter In aspParams
                    If (Not paramSearch.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramSearch.ParameterName)
                    ' Strings become LIKE tests and the caller supplies any % or _ wildcards;
                    ' other values are compared with equality.
                    If (TypeOf paramSearch.Value Is String) Then
                        listConditions.Add("[" & paramSearch.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & paramSearch.ParameterName)
                    Else
                        listConditions.Add("[" & paramSearch.ParameterName.Trim(New Char() {"@"c}) & "] = " & paramSearch.ParameterName)
                    End If
                Next
                If (listConditions.Count > 0) Then
                    ' With several parameters, e.g. @CardNumber "12%" and @CardActive True, the
                    ' result is "WHERE [CardNumber] LIKE @CardNumber AND [CardActive] =
                    ' @CardActive".
                    strSQL = strSQL & " WHERE " & Join(listConditions.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDtPosLoyaltyCards
                        sdaAdapter.Fill(dtTable)
                        ' The returned table is the caller's to keep and dispose.
                        Return dtTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>Retrieves all records from the database table and returns in a datatable.</summary>
    ''' <param name="strOrderBy">The order by clause of the SQL statement.</param>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="aspParams">A list of SQL parameters to be used in the where clause of the SQL statement. All string values are treated as a 'like' statement.</param>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCards
        ' Filters as GetDataTableLike, then appends strOrderBy after the WHERE clause. strOrderBy
        ' must be a sort list.
        Using Trace As New modPerformance.TraceObject
            Try
                Dim listConditions As New List(Of String)
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                For Each paramSearch As SqlParameter In aspParams
                    If (Not paramSearch.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & paramSearch.ParameterName)
                    If (TypeOf paramSearch.Value Is String) Then
                        ' A String value such as "%VIP%" for @Notes gives "[Notes] LIKE @Notes".
                        listConditions.Add("[" & paramSearch.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & paramSearch.ParameterName)
                    Else
                        listConditions.Add("[" & paramSearch.ParameterName.Trim(New Char() {"@"c}) & "] = " & paramSearch.ParameterName)
                    End If
                Next
                If (listConditions.Count > 0) Then
                    strSQL = strSQL & " WHERE " & Join(listConditions.ToArray, " AND ")
                End If
                ' With strOrderBy "[CardNumber]" and a single LIKE parameter the statement ends
                ' "WHERE [CardNumber] LIKE @CardNumber ORDER BY [CardNumber]".
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameters only feed the WHERE placeholders; the sort text carries no
                    ' parameters.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDtPosLoyaltyCards
                        sdaAdapter.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' As in every method here, an abort is logged and rethrown unchanged, while other
                ' failures are wrapped below.
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table ""PosLoyaltyCards"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region
End Class
