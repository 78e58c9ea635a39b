' Reads rows of the GiftCard table into the typed gift card data set, table and row classes,
' through overloads that differ in filter, matching and sort. The parameter-based overloads turn
' each SqlParameter name into a column condition, join the conditions with AND, and then attach
' those same parameter objects to the command so that every placeholder has a value. The overloads
' that return a data set open and dispose their own connection from g_strConnectionString, while
' the row and table overloads run on a connection the caller passes in. Every sort string goes
' through CheckOrderByClause before it is appended to the statement. Each failure is traced and
' rethrown wrapped in an ApplicationException, except a thread abort, which is rethrown unchanged.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbGiftCard

#Region "Methods"


#Region "GetDataSet - Table Read OrderBy, Params"

    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsGiftCard
        ' The trace object spans the whole call, so both catch blocks can record the exception on
        ' it before rethrowing.
        Using trace As New TraceObject()
            Try
                Dim strSql As String
                ' Holds one condition per parameter, in the order the parameters were passed; Join
                ' later puts " AND " between them.
                Dim asValues As New List(Of String)
                Dim spParam As SqlParameter

                'Build the Sql command.
                strSql = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

                'Add all search conditions.
                For Each spParam In aspParams
                    ' A name without the leading @ cannot serve as both column and placeholder, so
                    ' it is rejected. Because this throw sits inside the Try, the caller receives
                    ' it wrapped by the general catch below, with the retrieval-error prefix.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim removes @ from both ends of the name, so @Code becomes "[Code] =
                    ' @Code". The column name comes straight from the parameter name, so each
                    ' parameter name has to match a GiftCard column for the server to accept the
                    ' statement.
                    asValues.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                Next

                'Add all search conditions to the command.
                If asValues.Count > 0 Then strSql &= " WHERE " & Join(asValues.ToArray, " AND ")

                'Append the OrderBy clause.
                CheckOrderByClause(strOrderBy)
                ' When strOrderBy is Nothing or empty, "(SELECT NULL)" is used instead. This keeps
                ' the ORDER BY clause syntactically complete while imposing no column order, so
                ' the row order is then left to the server.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


                'Execute the command and get the results.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    'Open database connection.
                    scConnection.Open()
                    ' The connection is opened before the command is built. The Using blocks
                    ' dispose the connection, command and adapter even when Fill throws, so no
                    ' connection outlives the call.
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        ' CommandTimeout is in seconds, so a query running longer than 60 s fails
                        ' with a SqlException, which the general catch wraps.
                        scCommand.CommandTimeout = 60
                        ' The same objects whose names built the WHERE text are attached here, so
                        ' each placeholder in the text has a matching parameter. Under ADO.NET, a
                        ' SqlParameter belongs to only one parameter collection at a time.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            'Execute the sql statement and put the result into the data set.
                            GetDataSetSort = New clsDsGiftCard
                            ' Fill writes into the data set's table named GiftCard. When no row
                            ' matches, that table is left empty and the data set is still returned
                            ' rather than Nothing.
                            sdaAdapter.Fill(GetDataSetSort, "GiftCard")
                        End Using
                    End Using
                    'Close database connection.
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' Throw with no operand rethrows the abort with its original stack, so it is not
                ' wrapped the way other errors are.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Wrapping keeps the original error as InnerException and copies its message. The
                ' message text starts with clsDbGiftCard.GetDataSet, the same as in the other data
                ' set overloads, so the inner exception is where the actual cause is found.
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region


#Region "GetDataSet - Table Read Like, Params"

    ''' <summary>
    ''' Runs a query on GiftCard for the provided search parameters.
    ''' On string type columns the Sql Like condition is used, otherwise Sql '=' is used.
    ''' </summary>
    ''' <param name="aspParams">Search parameters.</param>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsGiftCard
        Using trace As New TraceObject()
            Try
                Dim strSql As String
                Dim asValues As New List(Of String)
                Dim spParam As SqlParameter

                ' No ORDER BY is appended, so this query does not define the order of the returned
                ' rows.
                strSql = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

                'Add all search conditions.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A String value is matched with LIKE, so % and _ in the value act as
                    ' wildcards, and a value without them behaves like equality. For example,
                    ' @Code with "GC%" gives "[Code] LIKE @Code" and matches every code starting
                    ' with GC. Any other value type, including DBNull, takes the = branch.
                    If TypeOf spParam.Value Is String Then
                        asValues.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        asValues.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next

                'Add all search conditions to the command.
                If asValues.Count > 0 Then strSql &= " WHERE " & Join(asValues.ToArray, " AND ")


                'Execute the command and get the results.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    'Open database connection.
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The parameter objects supply the values for the LIKE and = placeholders
                        ' built above, so wildcard characters stay part of the value and never
                        ' become part of the statement text.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            'Execute the sql statement and put the result into the data set.
                            GetDataSetLike = New clsDsGiftCard
                            ' A fresh data set is created for each call, so results from earlier
                            ' calls are never mixed into it.
                            sdaAdapter.Fill(GetDataSetLike, "GiftCard")
                        End Using
                    End Using
                    'Close database connection.
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#Region "GetDataSet - Table Read Like OrderBy, Params"


    ''' <summary>
    ''' Combines the LIKE-or-equals conditions of GetDataSetLike with the sort handling of
    ''' GetDataSetSort. The conditions are built first so that the ORDER BY clause lands after the
    ''' WHERE clause, as SQL requires.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsGiftCard
        Using trace As New TraceObject()
            Try
                Dim strSql As String
                Dim asValues As New List(Of String)
                Dim spParam As SqlParameter

                strSql = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

                'Add all search conditions.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The choice between LIKE and = depends on the runtime type of Value, not on
                    ' the declared SqlDbType, so a parameter whose value is a String uses LIKE
                    ' even on a non-text column.
                    If TypeOf spParam.Value Is String Then
                        asValues.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        asValues.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next

                'Add all search conditions to the command.
                If asValues.Count > 0 Then strSql &= " WHERE " & Join(asValues.ToArray, " AND ")

                'Append the OrderBy clause.
                CheckOrderByClause(strOrderBy)
                ' The sort is checked and appended before any connection is opened, so a rejected
                ' value fails without touching the database.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Execute the command and get the results.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    'Open database connection.
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            'Execute the sql statement and put the result into the data set.
                            GetDataSetLikeSort = New clsDsGiftCard
                            sdaAdapter.Fill(GetDataSetLikeSort, "GiftCard")
                        End Using
                    End Using
                    'Close database connection.
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region


#Region "GetDataSet - Table Read By Key"

    Friend Shared Function GetDataSet(ByVal intGiftCardID As Integer) As clsDsGiftCard
        Using trace As New TraceObject()
            Try
                Dim strSql As String

                strSql = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID"

                'Execute the command and get the results.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    'Open database connection.
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Integer argument, so the value
                        ' is sent as an int parameter.
                        scCommand.Parameters.AddWithValue("@GiftCardID", intGiftCardID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            'Execute the sql statement and put the result into the data set.
                            GetDataSet = New clsDsGiftCard
                            sdaAdapter.Fill(GetDataSet, "GiftCard")
                        End Using
                    End Using
                    'Close database connection.
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#Region "GetDataSet - Table Read OrderBy, By Key"


    ''' <summary>
    ''' Same key lookup as GetDataSet(Integer), with a sort appended. An Integer second argument, as
    ''' in GetDataSetSort(strSort, 7), can only bind to this overload, because an Integer does not
    ''' convert to SqlParameter.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal intGiftCardID As Integer) As clsDsGiftCard
        Using trace As New TraceObject()
            Try
                Dim strSql As String

                ' The clause is checked before the statement text is built, so a rejected sort
                ' never reaches the command.
                CheckOrderByClause(strOrderBy)
                strSql = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Execute the command and get the results.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    'Open database connection.
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@GiftCardID", intGiftCardID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            'Execute the sql statement and put the result into the data set.
                            GetDataSetSort = New clsDsGiftCard
                            sdaAdapter.Fill(GetDataSetSort, "GiftCard")
                        End Using
                    End Using
                    'Close database connection.
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataSet: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

#Region "Get Record - Table Read By Key"

    ''' <summary>
    ''' Runs the same key query as GetDataSet(Integer) and returns the same data set shape. Apart
    ''' from the method name in the wrapped error message, its behaviour in the shown code is
    ''' identical.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal intGiftCardID As Integer) As clsDsGiftCard
        Using trace As New TraceObject()
            Try
                Dim strSql As String

                strSql = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID"

                'Execute the command and get the results.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    'Open database connection.
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@GiftCardID", intGiftCardID)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            'Execute the sql statement and put the result into the data set.
                            GetRecord = New clsDsGiftCard
                            sdaAdapter.Fill(GetRecord, "GiftCard")
                        End Using
                    End Using
                    'Close database connection.
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetRecord: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region


#Region "Get Record - Table Read Params"

    ''' <summary>
    ''' Equality search over the parameters, with no sort. Calling GetRecord() with no arguments
    ''' resolves to this ParamArray form with an empty array, which adds no WHERE clause and returns
    ''' the whole table.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsGiftCard
        Using trace As New TraceObject()
            Try
                Dim strSql As String
                Dim asValues As New List(Of String)
                Dim spParam As SqlParameter

                strSql = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

                'Add all search conditions.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' As in the other equality searches, a DBNull value still produces "[Column] =
                    ' @Column"; there is no IS NULL form here.
                    asValues.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                Next

                'Add all search conditions to the command.
                If asValues.Count > 0 Then strSql &= " WHERE " & Join(asValues.ToArray, " AND ")

                'Execute the command and get the results.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    'Open database connection.
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The attached parameters match the placeholders one to one, because both
                        ' come from the same array.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            'Execute the sql statement and put the result into the data set.
                            GetRecord = New clsDsGiftCard
                            sdaAdapter.Fill(GetRecord, "GiftCard")
                        End Using
                    End Using
                    'Close database connection.
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetRecord: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

  
    ''' <summary>
    ''' Runs a query on GiftCard for the provided search parameters.
    ''' On string type columns the Sql Like condition is used, otherwise Sql '=' is used.
    ''' </summary>
    ''' <param name="aspParams">Search parameters.</param>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsGiftCard
        Using trace As New TraceObject()
            Try
                Dim strSql As String
                Dim asValues As New List(Of String)
                Dim spParam As SqlParameter

                ' The select list is the same seven columns as every other reader in this class,
                ' so the filled table always has the typed data set's shape.
                strSql = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

                ' Builds one condition per parameter, in the order given. For @Code = "A%" and
                ' @Active = True, the clause becomes "WHERE [Code] LIKE @Code AND [Active] =
                ' @Active".
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        asValues.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        asValues.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next

                ' With no parameters, no WHERE clause is added and every GiftCard row is read.
                If asValues.Count > 0 Then strSql &= " WHERE " & Join(asValues.ToArray, " AND ")

                'Execute the command and get the results.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    'Open database connection.
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            GetRecordLike = New clsDsGiftCard
                            ' No row limit is applied, so the GiftCard table in the result may
                            ' hold any number of rows.
                            sdaAdapter.Fill(GetRecordLike, "GiftCard")
                        End Using
                    End Using
                    'Close database connection.
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetRecord: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#Region "Get One Record - Table Read Params"

#End Region

#Region "Get One Record - Table Read Like, Params"

#End Region

#Region "Get One Record - Table Read by Key"

#End Region


#Region "Get Data Row- Table Read"
    ''' <summary>
    ''' Reads the whole table on the caller's connection and returns only its first row, or Nothing
    ''' when the table is empty. With no WHERE and no ORDER BY, which row comes first is up to the
    ''' server.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDbGiftCard.clsDrGiftCard
        Using trace As New TraceObject()
            Try
                Dim strSql As String
                ' The result starts as Nothing and is replaced only when a row is read, so an
                ' empty result returns Nothing.
                GetDataRow = Nothing
                strSql = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                ' The connection is neither opened nor closed here. SqlDataAdapter.Fill opens a
                ' closed connection for the call and closes it again, and it leaves an already
                ' open connection open, so the caller owns the connection's lifetime.
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    'Execute the sql statement.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        'Put the result into the data row.
                        Using dtTable = New clsDtGiftCard
                            ' Fill loads every row the query returns, even though only the first
                            ' one is kept.
                            sdaAdapter.Fill(dtTable)
                            If dtTable.Rows.Count > 0 Then
                                ' The untyped row from Rows(0) is converted to the typed row
                                ' class, and it stays part of the local table created above.
                                Dim dtRow As clsDrGiftCard = dtTable.Rows(0)
                                GetDataRow = dtRow
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataRow: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#Region "GetDataRow - Table Read Params"

    ''' <summary>
    ''' Equality search on the caller's connection that returns the first matching row, or Nothing
    ''' when none match. VB picks between this overload and the key overload by the type of the
    ''' second argument: an Integer selects the key version, and SqlParameter values select this
    ''' one.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbGiftCard.clsDrGiftCard
        Using trace As New TraceObject()
            Try
                Dim strSql As String
                Dim asValues As New List(Of String)
                Dim spParam As SqlParameter
                GetDataRow = Nothing
                strSql = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

                'Add all search conditions.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Conditions are built exactly as in GetRecord(ParamArray), so the same
                    ' parameter-name rules apply here.
                    asValues.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                Next

                'Add all search conditions to the command.
                If asValues.Count > 0 Then strSql &= " WHERE " & Join(asValues.ToArray, " AND ")
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' No ORDER BY is added, so when several rows match, the one returned is
                    ' whichever the server delivers first.
                    scCommand.Parameters.AddRange(aspParams)
                    'Execute the sql statement.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        'Put the result into the data row.
                        Using dtTable = New clsDtGiftCard
                            sdaAdapter.Fill(dtTable)
                            If dtTable.Rows.Count > 0 Then
                                Dim dtRow As clsDrGiftCard = dtTable.Rows(0)
                                GetDataRow = dtRow
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataRow: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Runs a query on GiftCard for the provided search parameters.
    ''' On string type columns the Sql Like condition is used, otherwise Sql '=' is used.
    ''' </summary>
    ''' <param name="aspParams">Search parameters.</param>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbGiftCard.clsDrGiftCard
        Using trace As New TraceObject()
            Try
                Dim strSql As String
                Dim asValues As New List(Of String)
                Dim spParam As SqlParameter
                GetDataRowLike = Nothing
                strSql = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"

                'Add all search conditions.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' As in GetDataSetLike, a String value produces LIKE, so wildcards in it can
                    ' match several rows, of which only the first is returned.
                    If TypeOf spParam.Value Is String Then
                        asValues.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        asValues.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next

                'Add all search conditions to the command.
                If asValues.Count > 0 Then strSql &= " WHERE " & Join(asValues.ToArray, " AND ")

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The caller's connection is used as it is, so the open-and-close behaviour of
                    ' Fill described for GetDataRow applies here as well.
                    scCommand.Parameters.AddRange(aspParams)
                    'Execute the sql statement.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        'Put the result into the data row.
                        Using dtTable = New clsDtGiftCard
                            sdaAdapter.Fill(dtTable)
                            If dtTable.Rows.Count > 0 Then
                                Dim dtRow As clsDrGiftCard = dtTable.Rows(0)
                                GetDataRowLike = dtRow
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataRow: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#Region "GetDataRow - Table Read By Key"

    ''' <summary>
    ''' Key lookup on the caller's connection that returns the first row read for the id, or Nothing
    ''' when no row has it.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal intGiftCardID As Integer) As clsDbGiftCard.clsDrGiftCard
        Using trace As New TraceObject()
            Try
                Dim strSql As String
                GetDataRow = Nothing

                strSql = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] WHERE [GiftCardID] = @GiftCardID"

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The id is bound as an int parameter, so the statement text stays the same
                    ' for every id.
                    scCommand.Parameters.AddWithValue("@GiftCardID", intGiftCardID)
                    'Execute the sql statement.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        'Put the result into the data row.
                        Using dtTable = New clsDtGiftCard
                            sdaAdapter.Fill(dtTable)
                            ' An empty table means the id was not found, and the result stays
                            ' Nothing.
                            If dtTable.Rows.Count > 0 Then
                                Dim dtRow As clsDrGiftCard = dtTable.Rows(0)
                                GetDataRow = dtRow
                            End If
                        End Using
                    End Using
                End Using


            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataRow: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#Region "Get Data Table - Table Read"
    ''' <summary>
    ''' Returns a new typed table holding every GiftCard row read on the caller's connection. When
    ''' the table has no rows, an empty table comes back, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDbGiftCard.clsDtGiftCard
        Using trace As New TraceObject()
            Try
                Dim strSql As String
                strSql = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard]"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    'Execute the sql statement.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        'Put the result into the data table.
                        GetDataTable = New clsDtGiftCard
                        ' No table name is passed here because the rows go straight into the typed
                        ' table, unlike the data set overloads, which fill the table named
                        ' GiftCard.
                        sdaAdapter.Fill(GetDataTable)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataTable: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Whole-table read with the sort applied. The sort comes first and the connection second,
    ''' which is the reverse of the argument order in the row overloads.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDbGiftCard.clsDtGiftCard
        Using trace As New TraceObject()
            Try
                Dim strSql As String
                ' A rejected clause ends in the ApplicationException below.
                CheckOrderByClause(strOrderBy)
                ' An accepted clause is appended verbatim after ORDER BY, and the server then
                ' resolves the names in it against the selected columns.
                strSql = "SELECT [GiftCardID], [Code], [Created], [Activated], [InitialValue], [CurrentValue], [Active] FROM [GiftCard] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    'Execute the sql statement.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        'Put the result into the data table.
                        GetDataTableSort = New clsDtGiftCard
                        ' When the check passes, the rows arrive in the requested order; with no
                        ' sort given, the order is left to the server.
                        sdaAdapter.Fill(GetDataTableSort)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbGiftCard.GetDataTable: Error retrieving data from table ""GiftCard"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

    ''' <summary>
    ''' Rejects an OrderBy clause that could end or extend the Sql statement.
    ''' </summary>
    Private Shared Sub CheckOrderByClause(ByVal strOrderBy As String)
        ' A Nothing clause passes. Any other clause must be comma-separated column names, each
        ' optionally bracketed or dotted and followed by ASC or DESC.
        If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            ' The message includes the rejected text. Because every caller invokes this check
            ' inside its own Try, the exception reaches that caller's caller wrapped, with this
            ' message included in the outer message and kept as InnerException.
            Throw New ApplicationException("Invalid OrderBy clause: " & strOrderBy)
        End If
    End Sub

#End Region

End Class
