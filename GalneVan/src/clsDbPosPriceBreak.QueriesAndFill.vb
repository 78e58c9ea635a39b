' Reads rows of the PosPriceBreak table into DataSets through SqlClient, and every query selects
' the same twelve columns. GetRecord and GetRecordLike run on a connection and transaction that
' the caller owns, and they return a new clsDsPosPriceBreak. The Fill and FillSort overloads load
' into a DataSet the caller passes. They use either a connection each call opens from
' g_strConnectionString or a caller's connection with no transaction. Optional filters come from
' SqlParameter arrays whose names become column names joined with AND, the Like variants compare
' string values with LIKE, and each sort string must pass CheckOrderBy8 before it follows ORDER
' BY. Failures are recorded through a TraceObject and rethrown wrapped in an ApplicationException,
' except ThreadAbortException, which is rethrown as it is.
Partial Public NotInheritable Class clsDbPosPriceBreak
    ''' <summary>
    ''' Runs on the caller's connection and transaction, so the read sees changes already made
    ''' inside that transaction. The command is enlisted, as SqlClient requires whenever a
    ''' transaction is open on the connection. When no row has this ID, the returned DataSet holds
    ''' an empty PosPriceBreak table rather than Nothing.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidPriceBreakID As Guid) As clsDsPosPriceBreak
        ' The trace scope wraps the whole body, so it is still open when either Catch records a
        ' failure, and it is disposed after the rethrow leaves the method.
        Using _trace As New TraceObject()
            Try
                Dim dsDataSet As clsDsPosPriceBreak
                ' The twelve-column list is repeated verbatim in every method here. Several
                ' overloads can fill the same PosPriceBreak table of one DataSet, so a column
                ' change has to be made in each method to keep that table's shape consistent.
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], " & _
                        "[EndDate], [AvailableDays], [Active] " & _
                        "FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID"
                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' Sixty seconds replaces the SqlCommand default of thirty; every command in
                    ' this class uses the same timeout.
                    sqlCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type uniqueidentifier from the Guid value, and
                    ' the @PriceBreakID placeholder in the text binds to it by name.
                    sqlCommand.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)
                    Using adpAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
                        ' A new typed DataSet is made on each call, so the result never carries
                        ' rows from an earlier call.
                        dsDataSet = New clsDsPosPriceBreak()
                        ' If the connection is closed, the adapter opens it for the fill and
                        ' closes it again. If it is already open, as it must be for a live
                        ' transaction, it stays open. The table name maps the result set onto the
                        ' typed DataSet's PosPriceBreak table.
                        adpAdapter.Fill(dsDataSet, "PosPriceBreak")
                    End Using
                End Using
                Return dsDataSet
            Catch eEx As System.Threading.ThreadAbortException
                ' This Catch must stay ahead of the general one, because ThreadAbortException
                ' derives from Exception. The exception is logged and rethrown with a bare Throw,
                ' so its type and stack reach the caller unwrapped.
                _trace.Exception(eEx)
                Throw
            Catch eEx As Exception
                _trace.Exception(eEx)
                ' Any other failure becomes an ApplicationException with the table name and
                ' original message, and the original exception is kept as InnerException so
                ' callers can still inspect the SQL error.
                Throw New ApplicationException("clsDbPosPriceBreak.GetRecord: Error retrieving data from table ""PosPriceBreak"": " & eEx.Message, eEx)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds an equality filter from the supplied parameters on the caller's connection and
    ''' transaction. It returns every row of the table when no parameters are passed.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPriceBreak
        Using _trace As New TraceObject()
            Try
                Dim dsDataSet As clsDsPosPriceBreak
                Dim asWhere As New List(Of String)
                Dim param As SqlClient.SqlParameter
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], " & _
                        "[EndDate], [AvailableDays], [Active] " & _
                        "FROM [PosPriceBreak]"
                ' Each parameter name doubles as a column name. For example, @CategoryID and
                ' @Active together give WHERE [CategoryID] = @CategoryID AND [Active] = @Active.
                For Each param In aspParams
                    ' The name check runs inside the Try, so a bad name is caught by the general
                    ' Catch and reaches the caller wrapped a second time, with this message as the
                    ' inner one.
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    ' Trim removes the '@' to form the column, so @Grade gives [Grade]. The
                    ' brackets quote the column name, and the placeholder keeps its '@' so it
                    ' binds to the same parameter.
                    asWhere.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                Next
                ' An empty ParamArray adds no WHERE and the whole table is read. Join places AND
                ' between the terms, so a row must satisfy every condition.
                If asWhere.Count > 0 Then strSQL &= " WHERE " & Join(asWhere.ToArray(), " AND ")
                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    sqlCommand.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are added, so their values and
                    ' declared types bind to the placeholders built above. SqlClient refuses a
                    ' parameter object that already belongs to another command's collection.
                    sqlCommand.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
                        dsDataSet = New clsDsPosPriceBreak()
                        adpAdapter.Fill(dsDataSet, "PosPriceBreak")
                    End Using
                End Using
                Return dsDataSet
            Catch eEx As System.Threading.ThreadAbortException
                _trace.Exception(eEx)
                Throw
            Catch eEx As Exception
                _trace.Exception(eEx)
                Throw New ApplicationException("clsDbPosPriceBreak.GetRecord: Error retrieving data from table ""PosPriceBreak"": " & eEx.Message, eEx)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters like the parameter overload of GetRecord, except that string values are compared
    ''' with LIKE, so the caller puts wildcards such as % into the value.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosPriceBreak
        Using _trace As New TraceObject()
            Try
                Dim dsDataSet As clsDsPosPriceBreak
                Dim asWhere As New List(Of String)
                Dim param As SqlClient.SqlParameter
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], " & _
                        "[EndDate], [AvailableDays], [Active] " & _
                        "FROM [PosPriceBreak]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    ' Only the runtime type of Value chooses the operator. A String value Bulk%
                    ' for @Name gives [Name] LIKE @Name and matches names starting with Bulk. A
                    ' Guid, number, date, DBNull or Nothing value is not a String and gets =. In a
                    ' LIKE value, _ matches any single character and [ opens a character set, so a
                    ' caller must escape literal ones.
                    If TypeOf param.Value Is String Then
                        asWhere.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & param.ParameterName)
                    Else
                        asWhere.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                    End If
                Next
                ' Mixed terms still combine with AND, for example [Name] LIKE @Name AND [Active] =
                ' @Active.
                If asWhere.Count > 0 Then strSQL &= " WHERE " & Join(asWhere.ToArray(), " AND ")
                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    sqlCommand.CommandTimeout = 60
                    sqlCommand.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
                        dsDataSet = New clsDsPosPriceBreak()
                        adpAdapter.Fill(dsDataSet, "PosPriceBreak")
                    End Using
                End Using
                Return dsDataSet
            Catch eEx As System.Threading.ThreadAbortException
                _trace.Exception(eEx)
                Throw
            Catch eEx As Exception
                _trace.Exception(eEx)
                Throw New ApplicationException("clsDbPosPriceBreak.GetRecord: Error retrieving data from table ""PosPriceBreak"": " & eEx.Message, eEx)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads the whole table into the caller's DataSet through a connection opened from
    ''' g_strConnectionString and disposed before returning. Fill adds rows to an existing
    ''' PosPriceBreak table; where that table has a primary key, rows with a matching key are
    ''' refreshed rather than duplicated.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        Using _trace As New TraceObject()
            Try
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], " & _
                        "[EndDate], [AvailableDays], [Active] " & _
                        "FROM [PosPriceBreak]"
                ' The connection lives only for this call, and the Using block closes it even when
                ' Fill throws.
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        Using adpAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
                            ' The DataSet parameter is untyped, so if it has no PosPriceBreak
                            ' table, the adapter creates one with columns taken from the result
                            ' set.
                            adpAdapter.Fill(dsDataSet, "PosPriceBreak")
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using
            Catch eEx As System.Threading.ThreadAbortException
                _trace.Exception(eEx)
                Throw
            Catch eEx As Exception
                _trace.Exception(eEx)
                Throw New ApplicationException("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": " & eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same as Fill(DataSet), but sorted by strOrderBy once it passes CheckOrderBy8.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        Using _trace As New TraceObject()
            Try
                ' CheckOrderBy8 runs while the SQL text is built inside the Try. A rejected sort
                ' is therefore logged and rethrown wrapped before any connection is opened.
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], " & _
                        "[EndDate], [AvailableDays], [Active] " & _
                        "FROM [PosPriceBreak] ORDER BY " & CheckOrderBy8(strOrderBy)
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        Using adpAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
                            adpAdapter.Fill(dsDataSet, "PosPriceBreak")
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using
            Catch eEx As System.Threading.ThreadAbortException
                _trace.Exception(eEx)
                Throw
            Catch eEx As Exception
                _trace.Exception(eEx)
                Throw New ApplicationException("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": " & eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Counterpart of the parameter overload of GetRecord that opens its own connection and runs
    ''' without a transaction. It uses the same name-to-column equality filter, and with no
    ''' parameters it reads every row.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using _trace As New TraceObject()
            Try
                Dim asWhere As New List(Of String)
                Dim param As SqlClient.SqlParameter
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], " & _
                        "[EndDate], [AvailableDays], [Active] " & _
                        "FROM [PosPriceBreak]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    asWhere.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                Next
                If asWhere.Count > 0 Then strSQL &= " WHERE " & Join(asWhere.ToArray(), " AND ")
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        sqlCommand.Parameters.AddRange(aspParams)
                        Using adpAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
                            adpAdapter.Fill(dsDataSet, "PosPriceBreak")
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using
            Catch eEx As System.Threading.ThreadAbortException
                _trace.Exception(eEx)
                Throw
            Catch eEx As Exception
                _trace.Exception(eEx)
                Throw New ApplicationException("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": " & eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the equality filter built from the parameters with a sort checked by CheckOrderBy8,
    ''' on a connection opened for this call only.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using _trace As New TraceObject()
            Try
                Dim asWhere As New List(Of String)
                Dim param As SqlClient.SqlParameter
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], " & _
                        "[EndDate], [AvailableDays], [Active] " & _
                        "FROM [PosPriceBreak]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    asWhere.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                Next
                If asWhere.Count > 0 Then strSQL &= " WHERE " & Join(asWhere.ToArray(), " AND ")
                ' ORDER BY must come after WHERE, so it is appended only once the filter is in
                ' place. For example, @LocationID with a sort of [StartDate] DESC gives ... WHERE
                ' [LocationID] = @LocationID ORDER BY [StartDate] DESC.
                strSQL &= " ORDER BY " & CheckOrderBy8(strOrderBy)
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        sqlCommand.Parameters.AddRange(aspParams)
                        Using adpAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
                            adpAdapter.Fill(dsDataSet, "PosPriceBreak")
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using
            Catch eEx As System.Threading.ThreadAbortException
                _trace.Exception(eEx)
                Throw
            Catch eEx As Exception
                _trace.Exception(eEx)
                Throw New ApplicationException("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": " & eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Version of GetRecordLike that opens its own connection: string values match with LIKE and
    ''' all other values with =, with no transaction involved.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using _trace As New TraceObject()
            Try
                Dim asWhere As New List(Of String)
                Dim param As SqlClient.SqlParameter
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], " & _
                        "[EndDate], [AvailableDays], [Active] " & _
                        "FROM [PosPriceBreak]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    If TypeOf param.Value Is String Then
                        asWhere.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & param.ParameterName)
                    Else
                        asWhere.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                    End If
                Next
                If asWhere.Count > 0 Then strSQL &= " WHERE " & Join(asWhere.ToArray(), " AND ")
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        sqlCommand.Parameters.AddRange(aspParams)
                        Using adpAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
                            adpAdapter.Fill(dsDataSet, "PosPriceBreak")
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using
            Catch eEx As System.Threading.ThreadAbortException
                _trace.Exception(eEx)
                Throw
            Catch eEx As Exception
                _trace.Exception(eEx)
                Throw New ApplicationException("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": " & eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Joins the LIKE-or-equality filter with the checked sort. Parameters bind by name, so their
    ''' order changes only the order of the AND terms, not the rows returned.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using _trace As New TraceObject()
            Try
                Dim asWhere As New List(Of String)
                Dim param As SqlClient.SqlParameter
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], " & _
                        "[EndDate], [AvailableDays], [Active] " & _
                        "FROM [PosPriceBreak]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    If TypeOf param.Value Is String Then
                        asWhere.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & param.ParameterName)
                    Else
                        asWhere.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                    End If
                Next
                If asWhere.Count > 0 Then strSQL &= " WHERE " & Join(asWhere.ToArray(), " AND ")
                ' Appended after the WHERE so the statement stays valid, and it sorts only the
                ' rows the filter selected.
                strSQL &= " ORDER BY " & CheckOrderBy8(strOrderBy)
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        sqlCommand.Parameters.AddRange(aspParams)
                        Using adpAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
                            adpAdapter.Fill(dsDataSet, "PosPriceBreak")
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using
            Catch eEx As System.Threading.ThreadAbortException
                _trace.Exception(eEx)
                Throw
            Catch eEx As Exception
                _trace.Exception(eEx)
                Throw New ApplicationException("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": " & eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the rows whose PriceBreakID equals the given Guid into the caller's DataSet on a
    ''' connection opened for this call. Rows already in the table stay there alongside the new
    ''' ones.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidPriceBreakID As Guid)
        Using _trace As New TraceObject()
            Try
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], " & _
                        "[EndDate], [AvailableDays], [Active] " & _
                        "FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID"
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        sqlCommand.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)
                        Using adpAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
                            adpAdapter.Fill(dsDataSet, "PosPriceBreak")
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using
            Catch eEx As System.Threading.ThreadAbortException
                _trace.Exception(eEx)
                Throw
            Catch eEx As Exception
                _trace.Exception(eEx)
                Throw New ApplicationException("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": " & eEx.Message, eEx)
            End Try
        End Using
    End Sub

    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal guidPriceBreakID As Guid)
        Using _trace As New TraceObject()
            Try
                ' The key filter and the checked sort are built into one statement, with ORDER BY
                ' placed after the WHERE clause.
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], " & _
                        "[EndDate], [AvailableDays], [Active] " & _
                        "FROM [PosPriceBreak] WHERE [PriceBreakID] = @PriceBreakID ORDER BY " & CheckOrderBy8(strOrderBy)
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    Using sqlCommand As New SqlClient.SqlCommand(strSQL, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        sqlCommand.Parameters.AddWithValue("@PriceBreakID", guidPriceBreakID)
                        Using adpAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
                            adpAdapter.Fill(dsDataSet, "PosPriceBreak")
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using
            Catch eEx As System.Threading.ThreadAbortException
                _trace.Exception(eEx)
                Throw
            Catch eEx As Exception
                _trace.Exception(eEx)
                Throw New ApplicationException("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": " & eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Uses the caller's connection without a transaction, so it cannot run while a SqlTransaction
    ''' is open on that connection, because SqlClient rejects a command that lacks the pending
    ''' transaction. The connection is not disposed here, and the adapter opens and closes it only
    ''' if it arrived closed.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection)
        Using _trace As New TraceObject()
            Try
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], " & _
                        "[EndDate], [AvailableDays], [Active] " & _
                        "FROM [PosPriceBreak]"
                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    sqlCommand.CommandTimeout = 60
                    Using adpAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
                        adpAdapter.Fill(dsDataSet, "PosPriceBreak")
                    End Using
                End Using
            Catch eEx As System.Threading.ThreadAbortException
                _trace.Exception(eEx)
                Throw
            Catch eEx As Exception
                _trace.Exception(eEx)
                Throw New ApplicationException("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": " & eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Caller's connection, no transaction, with the sort checked by CheckOrderBy8.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection)
        Using _trace As New TraceObject()
            Try
                ' The sort is checked and placed as in the FillSort overload that opens its own
                ' connection, and the connection is left in the state the caller gave it.
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], " & _
                        "[EndDate], [AvailableDays], [Active] " & _
                        "FROM [PosPriceBreak] ORDER BY " & CheckOrderBy8(strOrderBy)
                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    sqlCommand.CommandTimeout = 60
                    Using adpAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
                        adpAdapter.Fill(dsDataSet, "PosPriceBreak")
                    End Using
                End Using
            Catch eEx As System.Threading.ThreadAbortException
                _trace.Exception(eEx)
                Throw
            Catch eEx As Exception
                _trace.Exception(eEx)
                Throw New ApplicationException("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": " & eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Equality filter built from the parameters, run on the caller's connection with no
    ''' transaction attached. The connection stays open or closed as it came.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using _trace As New TraceObject()
            Try
                Dim asWhere As New List(Of String)
                Dim param As SqlClient.SqlParameter
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], " & _
                        "[EndDate], [AvailableDays], [Active] " & _
                        "FROM [PosPriceBreak]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    asWhere.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                Next
                If asWhere.Count > 0 Then strSQL &= " WHERE " & Join(asWhere.ToArray(), " AND ")
                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    sqlCommand.CommandTimeout = 60
                    sqlCommand.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
                        adpAdapter.Fill(dsDataSet, "PosPriceBreak")
                    End Using
                End Using
            Catch eEx As System.Threading.ThreadAbortException
                _trace.Exception(eEx)
                Throw
            Catch eEx As Exception
                _trace.Exception(eEx)
                Throw New ApplicationException("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": " & eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Filter, checked sort and caller's connection in one call. A bad parameter name fails first
    ''' while the WHERE is built, then a bad sort fails before the command is created.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using _trace As New TraceObject()
            Try
                Dim asWhere As New List(Of String)
                Dim param As SqlClient.SqlParameter
                Dim strSQL As String = "SELECT [PriceBreakID], [Name], [CategoryID], [TypeID], [LocationID], [Grade], [Package], [ShelfSize], [StartDate], " & _
                        "[EndDate], [AvailableDays], [Active] " & _
                        "FROM [PosPriceBreak]"
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    asWhere.Add("[" & param.ParameterName.Trim(New Char() {"@"c}) & "] = " & param.ParameterName)
                Next
                If asWhere.Count > 0 Then strSQL &= " WHERE " & Join(asWhere.ToArray(), " AND ")
                strSQL &= " ORDER BY " & CheckOrderBy8(strOrderBy)
                Using sqlCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    sqlCommand.CommandTimeout = 60
                    sqlCommand.Parameters.AddRange(aspParams)
                    Using adpAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
                        adpAdapter.Fill(dsDataSet, "PosPriceBreak")
                    End Using
                End Using
            Catch eEx As System.Threading.ThreadAbortException
                _trace.Exception(eEx)
                Throw
            Catch eEx As Exception
                _trace.Exception(eEx)
                Throw New ApplicationException("clsDbPosPriceBreak.Fill: Error retrieving data from table ""PosPriceBreak"": " & eEx.Message, eEx)
            End Try
        End Using
    End Sub

    ' Allows only column names (optionally bracketed or qualified) with ASC/DESC, separated by commas.
    Private Shared Function CheckOrderBy8(ByVal strOrderBy As String) As String
        ' Null or empty is refused as an invalid sort. Every caller places the result directly
        ' after " ORDER BY ", which needs at least one sort term.
        If String.IsNullOrEmpty(strOrderBy) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        ' One sort term is a bracketed name holding any characters except ], or a run of word
        ' characters. It may carry further dot-separated parts, as in dbo.[PosPriceBreak].[Name],
        ' and then an optional ASC or DESC after whitespace.
        Dim strColumn As String = "(\[[^\]]+\]|\w+)(\.(\[[^\]]+\]|\w+))*(\s+(ASC|DESC))?"
        ' The anchored pattern repeats the term after each comma, so [Name] DESC, StartDate
        ' passes. Name; SELECT 1 fails on the semicolon, and Name DESC DESC fails on the extra
        ' word. Because \w covers digits, a column position such as 2 DESC also passes, and
        ' IgnoreCase lets asc or Desc through.
        If Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*" & strColumn & "(\s*,\s*" & strColumn & ")*\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            ' A rejected string is echoed in the message, and the calling method's general Catch
            ' then wraps this exception once more.
            Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        End If
        ' The input is returned unchanged, surrounding spaces included, so the text after ORDER BY
        ' is exactly the string the pattern accepted.
        Return strOrderBy
    End Function

End Class
