' Reads rows of the PosLoyaltyCards table into a data set, using either a connection and
' transaction supplied by the caller (the GetDataSet and GetRecord families) or a new connection
' opened from g_strConnectionString (the Fill family). Every method starts from the same
' eight-column SELECT. When SqlParameter objects are passed, each parameter name becomes a column
' test, and the tests are joined with AND, so parameter names must match column names. The Like
' variants compare string values with LIKE, and the Sort variants append an ORDER BY only after it
' matches g_strOrderByListPattern. Each failure goes to a TraceObject; thread aborts are rethrown
' unchanged and other errors are wrapped in an ApplicationException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Threading

Partial Public NotInheritable Class clsDbPosLoyaltyCards

#Region " Select "

#Region " Get Data Set "

    ''' <summary>
    ''' Returns a new clsDsPosLoyaltyCards holding the rows whose columns equal the given
    ''' parameters. With no parameters there is no WHERE clause, so the whole table is returned. The
    ''' caller owns scConnection and stTransaction. If the connection is closed, SqlDataAdapter.Fill
    ''' opens it and closes it again. A non-null transaction must belong to that connection.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCards
        Using otTrace As New TraceObject
            Try
                ' Holds one "[Column] = @Column" test per parameter; they are joined later so the
                ' order of the ParamArray is the order of the tests.
                Dim lstrConditions As New List(Of String)
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                Dim asp As SqlParameter
                For Each asp In aspParams
                    ' The leading "@" is required because the name serves twice: once stripped, as
                    ' the column name, and once whole, as the placeholder that SqlCommand binds.
                    If asp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If
                    ' For example, a parameter named "@CustomerID" yields "[CustomerID] =
                    ' @CustomerID". Trim removes "@" only from the ends of the name, so the rest
                    ' of the name must be the exact column name.
                    lstrConditions.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] = " & asp.ParameterName)
                Next
                If lstrConditions.Count > 0 Then
                    ' With two parameters, @CustomerID and @CardActive, the statement ends in "
                    ' WHERE [CustomerID] = @CustomerID AND [CardActive] = @CardActive". Only rows
                    ' meeting every test are returned.
                    strSQL &= " WHERE " & Join(lstrConditions.ToArray, " AND ")
                End If

                ' The command joins the caller's transaction, so the read sees that transaction's
                ' uncommitted changes and takes part in its locking.
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Raises the wait to 60 seconds from SqlCommand's default of 30, for slow
                    ' reads of a large table.
                    scmCommand.CommandTimeout = 60
                    ' The same SqlParameter objects the caller passed are attached here. Their
                    ' names must match the placeholders built into strSQL above, or SQL Server
                    ' reports an undeclared variable.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        GetDataSet = New clsDsPosLoyaltyCards
                        ' Creates and loads the "PosLoyaltyCards" table of the typed data set. An
                        ' empty result still returns the data set, with no rows, rather than
                        ' Nothing.
                        sdaAdapter.Fill(GetDataSet, "PosLoyaltyCards")
                    End Using
                End Using

            Catch excError As ThreadAbortException
                ' The specific ThreadAbortException catch must stay ahead of the general Exception
                ' catch. Otherwise a thread abort would be wrapped like an ordinary error instead
                ' of being rethrown as is.
                otTrace.Exception(excError)
                Throw
            Catch excError As Exception
                otTrace.Exception(excError)
                ' Wraps the error with the table name and keeps the original as InnerException, so
                ' callers catching ApplicationException still reach the SqlException detail.
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & excError.Message, excError)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Same filter as GetDataSet, with an optional sort. A Nothing or empty strOrderBy leaves the
    ''' rows in whatever order SQL Server returns them.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCards
        Using otTrace As New TraceObject
            Try
                Dim lstrConditions As New List(Of String)
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                Dim asp As SqlParameter
                For Each asp In aspParams
                    If asp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If
                    lstrConditions.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] = " & asp.ParameterName)
                Next
                If lstrConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstrConditions.ToArray, " AND ")
                End If
                ' strOrderBy is concatenated into the SQL text, not bound as a parameter, so it is
                ' rejected unless it matches g_strOrderByListPattern. The check runs before any
                ' database work.
                If Not String.IsNullOrEmpty(strOrderBy) AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                If Not String.IsNullOrEmpty(strOrderBy) Then
                    ' ORDER BY follows WHERE here, which keeps the SQL clause order valid when
                    ' both are present.
                    strSQL &= " ORDER BY " & strOrderBy
                End If

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        GetDataSetSort = New clsDsPosLoyaltyCards
                        sdaAdapter.Fill(GetDataSetSort, "PosLoyaltyCards")
                    End Using
                End Using

            Catch excError As ThreadAbortException
                otTrace.Exception(excError)
                Throw
            Catch excError As Exception
                otTrace.Exception(excError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & excError.Message, excError)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Like GetDataSet, but each string-valued parameter is matched with LIKE, so a card number
    ''' value of "123%" finds every card number starting with 123.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCards
        Using otTrace As New TraceObject
            Try
                Dim lstrConditions As New List(Of String)
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                Dim asp As SqlParameter
                For Each asp In aspParams
                    If asp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, not on SqlDbType. A
                    ' parameter whose Value is a Guid, Boolean or number still gets "=", and
                    ' DBNull.Value also falls to "=".
                    If TypeOf asp.Value Is String Then
                        ' No wildcard is added here, so the caller must put % or _ in the value. A
                        ' string with no wildcards matches only equal text.
                        lstrConditions.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & asp.ParameterName)
                    Else
                        ' Non-string values keep exact equality, so a call can mix patterns and
                        ' exact keys, for example @CardNumber "55%" with @CardActive True.
                        lstrConditions.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] = " & asp.ParameterName)
                    End If
                Next
                If lstrConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstrConditions.ToArray, " AND ")
                End If

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        GetDataSetLike = New clsDsPosLoyaltyCards
                        sdaAdapter.Fill(GetDataSetLike, "PosLoyaltyCards")
                    End Using
                End Using

            Catch excError As ThreadAbortException
                otTrace.Exception(excError)
                Throw
            Catch excError As Exception
                otTrace.Exception(excError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & excError.Message, excError)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Combines the LIKE filtering of GetDataSetLike with the validated ORDER BY of GetDataSetSort.
    ''' WHERE is built first and ORDER BY is appended last.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCards
        Using otTrace As New TraceObject
            Try
                Dim lstrConditions As New List(Of String)
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                Dim asp As SqlParameter
                For Each asp In aspParams
                    If asp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If
                    If TypeOf asp.Value Is String Then
                        lstrConditions.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & asp.ParameterName)
                    Else
                        lstrConditions.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] = " & asp.ParameterName)
                    End If
                Next
                If lstrConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstrConditions.ToArray, " AND ")
                End If
                ' The pattern check is repeated in each Sort variant because each one appends
                ' strOrderBy to the SQL text on its own.
                If Not String.IsNullOrEmpty(strOrderBy) AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                If Not String.IsNullOrEmpty(strOrderBy) Then
                    strSQL &= " ORDER BY " & strOrderBy
                End If

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        GetDataSetLikeSort = New clsDsPosLoyaltyCards
                        sdaAdapter.Fill(GetDataSetLikeSort, "PosLoyaltyCards")
                    End Using
                End Using

            Catch excError As ThreadAbortException
                otTrace.Exception(excError)
                Throw
            Catch excError As Exception
                otTrace.Exception(excError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & excError.Message, excError)
            End Try
        End Using
    End Function

#End Region

#Region " Get Record "

    ''' <summary>
    ''' Reads a single card by its CardID over the caller's connection and transaction. The query
    ''' and result are the same as GetRecord with a Guid; only the method name in the error message
    ''' differs.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidCardID As System.Guid) As clsDsPosLoyaltyCards
        Using otTrace As New TraceObject
            Try
                ' The filter is fixed to CardID. An unknown id returns a data set with an empty
                ' PosLoyaltyCards table, not an error.
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] WHERE [CardID] = @CardID"
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' AddWithValue infers UniqueIdentifier from the Guid, so the comparison with
                    ' CardID needs no conversion.
                    scmCommand.Parameters.AddWithValue("@CardID", guidCardID)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        GetDataSet = New clsDsPosLoyaltyCards
                        sdaAdapter.Fill(GetDataSet, "PosLoyaltyCards")
                    End Using
                End Using
            Catch excError As ThreadAbortException
                otTrace.Exception(excError)
                Throw
            Catch excError As Exception
                otTrace.Exception(excError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table ""PosLoyaltyCards"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the data set for one CardID. Callers check the row count of the PosLoyaltyCards
    ''' table to tell a missing card from a found one.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidCardID As System.Guid) As clsDsPosLoyaltyCards
        Using otTrace As New TraceObject
            Try
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards] WHERE [CardID] = @CardID"
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddWithValue("@CardID", guidCardID)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        GetRecord = New clsDsPosLoyaltyCards
                        sdaAdapter.Fill(GetRecord, "PosLoyaltyCards")
                    End Using
                End Using
            Catch excError As ThreadAbortException
                otTrace.Exception(excError)
                Throw
            Catch excError As Exception
                otTrace.Exception(excError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetRecord: Error retrieving data from table ""PosLoyaltyCards"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Despite the name, nothing here limits the result to one row. Any combination of column tests
    ''' is allowed, and with no parameters every row of the table is returned.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCards
        Using otTrace As New TraceObject
            Try
                Dim lstrConditions As New List(Of String)
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                Dim asp As SqlParameter
                For Each asp In aspParams
                    If asp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If
                    lstrConditions.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] = " & asp.ParameterName)
                Next
                If lstrConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstrConditions.ToArray, " AND ")
                End If

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        GetRecord = New clsDsPosLoyaltyCards
                        sdaAdapter.Fill(GetRecord, "PosLoyaltyCards")
                    End Using
                End Using

            Catch excError As ThreadAbortException
                otTrace.Exception(excError)
                Throw
            Catch excError As Exception
                otTrace.Exception(excError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetRecord: Error retrieving data from table ""PosLoyaltyCards"": " & excError.Message, excError)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Runs the LIKE-capable filter of GetDataSetLike under the GetRecord name. As with GetRecord,
    ''' a pattern can match many rows.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCards
        Using otTrace As New TraceObject
            Try
                Dim lstrConditions As New List(Of String)
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                Dim asp As SqlParameter
                For Each asp In aspParams
                    If asp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If
                    If TypeOf asp.Value Is String Then
                        lstrConditions.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & asp.ParameterName)
                    Else
                        lstrConditions.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] = " & asp.ParameterName)
                    End If
                Next
                If lstrConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstrConditions.ToArray, " AND ")
                End If

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        GetRecordLike = New clsDsPosLoyaltyCards
                        sdaAdapter.Fill(GetRecordLike, "PosLoyaltyCards")
                    End Using
                End Using

            Catch excError As ThreadAbortException
                otTrace.Exception(excError)
                Throw
            Catch excError As Exception
                otTrace.Exception(excError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetRecord: Error retrieving data from table ""PosLoyaltyCards"": " & excError.Message, excError)
            End Try
        End Using
    End Function

#End Region

#Region " Fill "

    ''' <summary>
    ''' Loads the whole table into a data set the caller already holds. Unlike the Get methods, it
    ''' opens its own connection from g_strConnectionString, so no caller transaction applies.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        Using otTrace As New TraceObject
            Try
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                ' The connection is created and disposed within this call. Each Fill therefore
                ' opens a separate connection, and the Using block closes it even when the query
                ' fails.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            ' Adds rows to the caller's "PosLoyaltyCards" table, creating the
                            ' table if it is absent. If that table has a primary key, rows with
                            ' matching keys are refreshed rather than added twice. Otherwise
                            ' repeated calls append duplicates.
                            sdaAdapter.Fill(dsDataSet, "PosLoyaltyCards")
                        End Using
                    End Using
                    ' Closes the connection explicitly on the success path; the end of the Using
                    ' block would close it anyway.
                    scConnection.Close()
                End Using
            Catch excError As ThreadAbortException
                otTrace.Exception(excError)
                Throw
            Catch excError As Exception
                otTrace.Exception(excError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " & excError.Message, excError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Loads the whole table in the given order. The ORDER BY text is checked against
    ''' g_strOrderByListPattern before a connection is opened.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        Using otTrace As New TraceObject
            Try
                ' Validation comes before the SQL is built, so a bad clause fails without any
                ' round trip to the server. The failure surfaces wrapped by the general catch
                ' below.
                If Not String.IsNullOrEmpty(strOrderBy) AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                If Not String.IsNullOrEmpty(strOrderBy) Then
                    strSQL &= " ORDER BY " & strOrderBy
                End If
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            sdaAdapter.Fill(dsDataSet, "PosLoyaltyCards")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch excError As ThreadAbortException
                otTrace.Exception(excError)
                Throw
            Catch excError As Exception
                otTrace.Exception(excError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " & excError.Message, excError)
            End Try
        End Using
    End Sub

    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using otTrace As New TraceObject
            Try
                Dim lstrConditions As New List(Of String)
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                Dim asp As SqlParameter
                For Each asp In aspParams
                    If asp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If
                    lstrConditions.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] = " & asp.ParameterName)
                Next
                If lstrConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstrConditions.ToArray, " AND ")
                End If

                ' The filter is fully built before the connection opens, so a parameter name
                ' missing its "@" throws without touching the database.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            ' Matching rows are merged into the caller's table as described for
                            ' Fill. Rows already present that fail the filter are left in place.
                            sdaAdapter.Fill(dsDataSet, "PosLoyaltyCards")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch excError As ThreadAbortException
                otTrace.Exception(excError)
                Throw
            Catch excError As Exception
                otTrace.Exception(excError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " & excError.Message, excError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Filtered and sorted load over a private connection. The order of steps matches
    ''' GetDataSetSort: WHERE tests first, then the validated ORDER BY.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using otTrace As New TraceObject
            Try
                Dim lstrConditions As New List(Of String)
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                Dim asp As SqlParameter
                For Each asp In aspParams
                    If asp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If
                    lstrConditions.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] = " & asp.ParameterName)
                Next
                If lstrConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstrConditions.ToArray, " AND ")
                End If
                ' The sort text is checked only after the WHERE loop, so a parameter-name error is
                ' reported before an invalid ORDER BY.
                If Not String.IsNullOrEmpty(strOrderBy) AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                If Not String.IsNullOrEmpty(strOrderBy) Then
                    strSQL &= " ORDER BY " & strOrderBy
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            sdaAdapter.Fill(dsDataSet, "PosLoyaltyCards")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch excError As ThreadAbortException
                otTrace.Exception(excError)
                Throw
            Catch excError As Exception
                otTrace.Exception(excError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " & excError.Message, excError)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' LIKE-capable filtered load into the caller's data set over a private connection. String
    ''' parameters become LIKE tests and other values become equality tests.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using otTrace As New TraceObject
            Try
                Dim lstrConditions As New List(Of String)
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"
                Dim asp As SqlParameter
                For Each asp In aspParams
                    If asp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If
                    ' As in GetDataSetLike, the choice depends on Value's runtime type. Putting a
                    ' string in a parameter meant for a uniqueidentifier column therefore produces
                    ' a LIKE test on that column.
                    If TypeOf asp.Value Is String Then
                        lstrConditions.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & asp.ParameterName)
                    Else
                        lstrConditions.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] = " & asp.ParameterName)
                    End If
                Next
                If lstrConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstrConditions.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            ' Matching rows are added or key-merged into the caller's
                            ' "PosLoyaltyCards" table. The caller keeps ownership of dsDataSet and
                            ' any rows it held before the call.
                            sdaAdapter.Fill(dsDataSet, "PosLoyaltyCards")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch excError As ThreadAbortException
                otTrace.Exception(excError)
                Throw
            Catch excError As Exception
                otTrace.Exception(excError)
                Throw New ApplicationException("clsDbPosLoyaltyCards.Fill: Error retrieving data from table ""PosLoyaltyCards"": " & excError.Message, excError)
            End Try
        End Using
    End Sub

#End Region

#End Region

End Class
