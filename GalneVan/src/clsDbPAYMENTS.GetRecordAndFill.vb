' Reads rows of the PAYMENTS table into datasets, always selecting the same four columns, through
' two groups of shared methods. The Get methods run on a connection and optional transaction
' supplied by the caller and return a new clsDsPAYMENTS. The Fill methods open their own
' connection from g_strConnectionString and load rows into a DataSet the caller passes in. Filters
' come either from one payment ID bound as @fldPaymentID, or from SqlParameter objects whose names
' also serve as column names; these are joined with AND and compared with "=", or with LIKE for
' string values in the Like variants. Sort variants append an ORDER BY only after IsSafeOrderBy
' accepts it, and every query method traces a failure, rethrows a thread abort unchanged and wraps
' anything else in an ApplicationException.
Imports System.Data.SqlClient
Imports GalneVan.modGlobals
Partial Public NotInheritable Class clsDbPAYMENTS
    ''' <summary>
    ''' Dataset with records from the database
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsPAYMENTS
        ' GetDataSetSort returns a new clsDsPAYMENTS holding the rows that equal every given
        ' parameter, in the order strOrderBy names. The TraceObject is held in a Using block for
        ' the whole call, so it is disposed both when the method returns and when it throws.
        Using trcTrace As New TraceObject
            Try
                Dim strQuery As String
                Dim strWhereClauses As New List(Of String)

                '   Build query
                strQuery = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

                '   Build parameterised WHEREs
                For Each pParam As SqlClient.SqlParameter In aspParams
                    ' The parameter name does two jobs: it is the placeholder, and without its "@"
                    ' it is the column name. A name lacking the "@" is refused here, and the
                    ' ApplicationException is caught by the general handler below and wrapped
                    ' again, so the caller finds it as InnerException.
                    If Not pParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    ' Chr(91) and Chr(93) are the square brackets and Chr(64) is "@", so a
                    ' parameter named "@fldPaymentActive" becomes "[fldPaymentActive] =
                    ' @fldPaymentActive". The name must therefore be a PAYMENTS column, or SQL
                    ' Server rejects the query when it runs.
                    strWhereClauses.Add(Chr(91) & pParam.ParameterName.Trim(New Char() {Chr(64)}) & Chr(93) & " = " & pParam.ParameterName)
                Next

                ' With no parameters no WHERE is added and every row comes back. Two parameters,
                ' @fldPaymentActive and @fldPaymentProcess, give "WHERE [fldPaymentActive] =
                ' @fldPaymentActive AND [fldPaymentProcess] = @fldPaymentProcess".
                If strWhereClauses.Count > 0 Then strQuery &= " WHERE " & Join(strWhereClauses.ToArray, " AND ")

                '   Add order by component
                If Not IsSafeOrderBy(strOrderBy) Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                ' This must follow the WHERE, because SQL requires WHERE before ORDER BY. The
                ' expression is concatenated rather than bound, so the sort check just
                ' above is all that stands between the caller's text and the query.
                strQuery &= " ORDER BY " & strOrderBy

                ' The command uses the caller's connection and transaction. If the connection has
                ' a pending transaction, stTransaction must be that same transaction, or SqlClient
                ' refuses to run the command. The adapter opens a closed connection by itself and
                ' closes it again after filling.
                Using scmCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
                    ' The value is in seconds. A slower query fails with a SqlException, which
                    ' reaches the caller wrapped by the general handler.
                    scmCommand.CommandTimeout = 5
                    ' The caller's SqlParameter objects supply the values for the placeholders
                    ' built above. A SqlParameter can belong to only one parameter collection, so
                    ' each call needs parameter objects that have not been added to another
                    ' command.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsPAYMENTS
                        ' The adapter loads the table named "PAYMENTS" of the new typed dataset.
                        ' When nothing matches, the table is simply left empty and no error is
                        ' raised.
                        sdaDataAdapter.Fill(dsDataSet, "PAYMENTS")
                        ' Returning from inside the Using blocks disposes the adapter and the
                        ' command but not the dataset, which the caller now owns.
                        Return dsDataSet
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                ' This clause sits ahead of the general Exception clause, so a thread abort is
                ' only traced and rethrown as it is. With the clauses swapped, the general clause
                ' would catch the abort and wrap it.
                trcTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                ' The new exception keeps the original as InnerException and puts its message
                ' after the fixed prefix. That includes the ArgumentException from a rejected sort
                ' expression, because that check is thrown inside this Try.
                Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Dataset with records from the database
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsPAYMENTS
        ' GetDataSetLike builds its filter the same way as the equality methods, except that
        ' string values are compared with LIKE. It adds no ORDER BY, so the rows come back in
        ' whatever order SQL Server produces.
        Using trcTrace As New TraceObject
            Try
                Dim strQuery As String
                Dim strWhereClauses As New List(Of String)

                '   Build query
                strQuery = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

                '   Build parameterised WHEREs
                For Each pParam As SqlClient.SqlParameter In aspParams
                    ' A name without "@" is refused before any SQL is built, for the same reason
                    ' as in the equality methods: the name also supplies the column.
                    If Not pParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' DbType. Wildcards must be in the value itself: Value "Card%" on
                    ' @fldPaymentDescription matches descriptions that start with "Card". The
                    ' characters "_" and "[" in the value also act as patterns.
                    If TypeOf pParam.Value Is String Then
                        strWhereClauses.Add(Chr(91) & pParam.ParameterName.Trim(New Char() {Chr(64)}) & Chr(93) & " LIKE " & pParam.ParameterName)
                    Else
                        ' Numbers, Booleans, DBNull.Value and a Nothing value are not String, so
                        ' they all take this branch and are compared with "=".
                        strWhereClauses.Add(Chr(91) & pParam.ParameterName.Trim(New Char() {Chr(64)}) & Chr(93) & " = " & pParam.ParameterName)
                    End If
                Next

                ' An empty ParamArray leaves out the WHERE clause and returns the whole table.
                If strWhereClauses.Count > 0 Then strQuery &= " WHERE " & Join(strWhereClauses.ToArray, " AND ")

                ' The command runs on the caller's connection and transaction. The adapter opens
                ' the connection itself if it is closed.
                Using scmCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 5
                    ' The same parameter objects fill both the LIKE and the "=" placeholders. They
                    ' must not already belong to another command.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsPAYMENTS
                        sdaDataAdapter.Fill(dsDataSet, "PAYMENTS")
                        Return dsDataSet
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                ' Any failure, including a missing "@", a bad column name or a timeout, leaves as
                ' an ApplicationException with the original kept inside.
                Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Dataset with records from the database
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsPAYMENTS
        ' GetDataSetLikeSort combines both features: LIKE for string values and "=" for others,
        ' then an ORDER BY that must pass IsSafeOrderBy.
        Using trcTrace As New TraceObject
            Try
                Dim strQuery As String
                Dim strWhereClauses As New List(Of String)

                '   Build query
                strQuery = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

                '   Build parameterised WHEREs
                For Each pParam As SqlClient.SqlParameter In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    ' A mixed call with "@fldPaymentDescription" = "%cash%" and
                    ' "@fldPaymentActive" = True gives "[fldPaymentDescription] LIKE
                    ' @fldPaymentDescription AND [fldPaymentActive] = @fldPaymentActive".
                    If TypeOf pParam.Value Is String Then
                        strWhereClauses.Add(Chr(91) & pParam.ParameterName.Trim(New Char() {Chr(64)}) & Chr(93) & " LIKE " & pParam.ParameterName)
                    Else
                        strWhereClauses.Add(Chr(91) & pParam.ParameterName.Trim(New Char() {Chr(64)}) & Chr(93) & " = " & pParam.ParameterName)
                    End If
                Next

                ' The WHERE is completed here, before the ORDER BY is appended below.
                If strWhereClauses.Count > 0 Then strQuery &= " WHERE " & Join(strWhereClauses.ToArray, " AND ")

                '   Add order by component
                If Not IsSafeOrderBy(strOrderBy) Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                ' The sort text is concatenated, not bound, and the sort check above runs
                ' first.
                strQuery &= " ORDER BY " & strOrderBy

                ' The command shares the caller's connection and transaction. If a transaction is
                ' pending on that connection, it must be passed in.
                Using scmCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
                    ' A five-second limit. A timeout surfaces as a wrapped SqlException.
                    scmCommand.CommandTimeout = 5
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsPAYMENTS
                        sdaDataAdapter.Fill(dsDataSet, "PAYMENTS")
                        ' The adapter and the command are disposed on the way out, while the
                        ' returned dataset stays with the caller.
                        Return dsDataSet
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Dataset with records from the database
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldPaymentID As Long) As clsDsPAYMENTS
        ' GetDataSet binds only one value, the ID, and needs no string building. When no payment
        ' has that ID, the returned table is empty.
        Using trcTrace As New TraceObject
            Try
                Dim strQuery As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] WHERE [fldPaymentID] = @fldPaymentID"
                Using scmCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 5
                    ' AddWithValue takes the SQL type from the Long argument, so the ID is sent as
                    ' bigint.
                    scmCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsPAYMENTS
                        sdaDataAdapter.Fill(dsDataSet, "PAYMENTS")
                        ' The caller gets a new clsDsPAYMENTS whose "PAYMENTS" table holds the
                        ' matching rows.
                        Return dsDataSet
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                ' The original exception is kept as InnerException under the fixed message prefix.
                Throw New ApplicationException("clsDbPAYMENTS.GetDataSet: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Dataset with records from the database
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldPaymentID As Long) As clsDsPAYMENTS
        ' GetRecord runs exactly the same query and binding as GetDataSet with an ID. Only the
        ' prefix of its error message differs.
        Using trcTrace As New TraceObject
            Try
                Dim strQuery As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] WHERE [fldPaymentID] = @fldPaymentID"
                Using scmCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 5
                    ' The ID is bound as a bigint parameter and never concatenated into the query
                    ' text.
                    scmCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsPAYMENTS
                        sdaDataAdapter.Fill(dsDataSet, "PAYMENTS")
                        Return dsDataSet
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                ' The message prefix names GetRecord, and the original exception is kept as
                ' InnerException.
                Throw New ApplicationException("clsDbPAYMENTS.GetRecord: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Dataset with records from the database
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsPAYMENTS
        ' GetRecord with parameters builds the same equality filter as GetDataSetSort, but without
        ' any ORDER BY.
        Using trcTrace As New TraceObject
            Try
                Dim strQuery As String
                Dim strWhereClauses As New List(Of String)

                '   Build query
                strQuery = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

                '   Build parameterised WHEREs
                For Each pParam As SqlClient.SqlParameter In aspParams
                    ' The leading "@" is required because the column name is taken from the
                    ' parameter name.
                    If Not pParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    ' For example, "@fldPaymentID" becomes "[fldPaymentID] = @fldPaymentID".
                    strWhereClauses.Add(Chr(91) & pParam.ParameterName.Trim(New Char() {Chr(64)}) & Chr(93) & " = " & pParam.ParameterName)
                Next

                ' No parameters means no WHERE, so every row is returned, not just one.
                If strWhereClauses.Count > 0 Then strQuery &= " WHERE " & Join(strWhereClauses.ToArray, " AND ")
                Using scmCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 5
                    ' Each parameter object can be added to only this one command's collection.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsPAYMENTS
                        sdaDataAdapter.Fill(dsDataSet, "PAYMENTS")
                        Return dsDataSet
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                ' A missing "@" or a SQL error both come back wrapped in this
                ' ApplicationException.
                Throw New ApplicationException("clsDbPAYMENTS.GetRecord: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Dataset with records from the database
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsPAYMENTS
        ' GetRecordLike applies the same LIKE-or-equals rule as GetDataSetLike. It differs only in
        ' the prefix of its error message.
        Using trcTrace As New TraceObject
            Try
                Dim strQuery As String
                Dim strWhereClauses As New List(Of String)

                '   Build query
                strQuery = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

                '   Build parameterised WHEREs
                For Each pParam As SqlClient.SqlParameter In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    ' Only String values get LIKE. A string without wildcards matches only text of
                    ' that exact form.
                    If TypeOf pParam.Value Is String Then
                        strWhereClauses.Add(Chr(91) & pParam.ParameterName.Trim(New Char() {Chr(64)}) & Chr(93) & " LIKE " & pParam.ParameterName)
                    Else
                        ' Values that are not strings, including DBNull.Value, are compared with
                        ' "=".
                        strWhereClauses.Add(Chr(91) & pParam.ParameterName.Trim(New Char() {Chr(64)}) & Chr(93) & " = " & pParam.ParameterName)
                    End If
                Next

                If strWhereClauses.Count > 0 Then strQuery &= " WHERE " & Join(strWhereClauses.ToArray, " AND ")

                Using scmCommand As New SqlClient.SqlCommand(strQuery, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 5
                    ' The bound parameters supply both the LIKE patterns and the equality values.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                        Dim dsDataSet As New clsDsPAYMENTS
                        sdaDataAdapter.Fill(dsDataSet, "PAYMENTS")
                        Return dsDataSet
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                ' The original exception stays reachable through InnerException.
                Throw New ApplicationException("clsDbPAYMENTS.GetRecord: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Populates the supplied data set with records from the database
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet)
        ' Fill loads the whole table into the caller's DataSet. It uses its own connection, so it
        ' cannot join a transaction the caller has open.
        Using trcTrace As New TraceObject
            Try
                Dim strQuery As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

                ' A new connection is built from g_strConnectionString on every call, and the
                ' Using block disposes it even when a step fails.
                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection is opened here, before the command is built.
                    scnConnection.Open()
                    Using scmCommand As New SqlClient.SqlCommand(strQuery, scnConnection)
                        scmCommand.CommandTimeout = 5
                        Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                            ' If the DataSet has no "PAYMENTS" table, Fill creates one. Rows
                            ' already in the table stay: when the table has a primary key,
                            ' incoming rows with the same key overwrite them; without one they are
                            ' appended, so calling twice doubles the rows.
                            sdaDataAdapter.Fill(dsDataSet, "PAYMENTS")
                        End Using
                    End Using
                    ' Close runs only on success. When an exception occurs, disposing the
                    ' connection in the Using block closes it instead.
                    scnConnection.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                ' A failure to open the connection is wrapped here just like a query error.
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Populates the supplied data set with records from the database
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String)
        ' FillSort with only a sort expression loads the whole table in the order the expression
        ' names.
        Using trcTrace As New TraceObject
            Try
                ' The sort check runs before the connection is opened, so a rejected expression
                ' never costs a round trip to the server. Its ArgumentException is wrapped by the
                ' general handler.
                If Not IsSafeOrderBy(strOrderBy) Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                ' There is no WHERE, so "[fldPaymentDescription] DESC" gives "... FROM [PAYMENTS]
                ' ORDER BY [fldPaymentDescription] DESC".
                Dim strQuery As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] ORDER BY " & strOrderBy

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scnConnection.Open()
                    Using scmCommand As New SqlClient.SqlCommand(strQuery, scnConnection)
                        scmCommand.CommandTimeout = 5
                        Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                            ' Rows are merged into the caller's "PAYMENTS" table in the order
                            ' returned. A primary key on the table decides whether they overwrite
                            ' existing rows or are added to them.
                            sdaDataAdapter.Fill(dsDataSet, "PAYMENTS")
                        End Using
                    End Using
                    scnConnection.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Populates the supplied data set with records from the database
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        ' This Fill overload filters by equality on each parameter, joined with AND, and runs on
        ' its own connection.
        Using trcTrace As New TraceObject
            Try
                Dim strQuery As String
                Dim strWhereClauses As New List(Of String)

                '   Build query
                strQuery = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

                '   Build parameterised WHEREs
                For Each pParam As SqlClient.SqlParameter In aspParams
                    ' The check comes before any SQL is built or any connection is opened.
                    If Not pParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    ' For example, "@fldPaymentProcess" becomes "[fldPaymentProcess] =
                    ' @fldPaymentProcess".
                    strWhereClauses.Add(Chr(91) & pParam.ParameterName.Trim(New Char() {Chr(64)}) & Chr(93) & " = " & pParam.ParameterName)
                Next

                ' Without parameters this overload behaves like the plain Fill and loads every
                ' row.
                If strWhereClauses.Count > 0 Then strQuery &= " WHERE " & Join(strWhereClauses.ToArray, " AND ")

                ' This is a separate connection, so it runs outside any transaction the caller
                ' holds.
                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scnConnection.Open()
                    Using scmCommand As New SqlClient.SqlCommand(strQuery, scnConnection)
                        scmCommand.CommandTimeout = 5
                        ' The parameter objects join this command's collection and cannot be added
                        ' to another one.
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                            sdaDataAdapter.Fill(dsDataSet, "PAYMENTS")
                        End Using
                    End Using
                    scnConnection.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Populates the supplied data set with records from the database
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        ' This FillSort overload adds an equality filter first and then the checked ORDER BY.
        Using trcTrace As New TraceObject
            Try
                Dim strQuery As String
                Dim strWhereClauses As New List(Of String)

                '   Build query
                strQuery = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

                '   Build parameterised WHEREs
                For Each pParam As SqlClient.SqlParameter In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    ' Each parameter becomes one bracketed equality condition.
                    strWhereClauses.Add(Chr(91) & pParam.ParameterName.Trim(New Char() {Chr(64)}) & Chr(93) & " = " & pParam.ParameterName)
                Next

                ' The WHERE has to be finished before the ORDER BY is appended below.
                If strWhereClauses.Count > 0 Then strQuery &= " WHERE " & Join(strWhereClauses.ToArray, " AND ")

                '   Add order by component
                If Not IsSafeOrderBy(strOrderBy) Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                ' The sort text is concatenated, and only the sort check above screens
                ' it.
                strQuery &= " ORDER BY " & strOrderBy

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' The sort check has already passed by this point, so the connection is opened
                    ' only for a query that will be sent.
                    scnConnection.Open()
                    Using scmCommand As New SqlClient.SqlCommand(strQuery, scnConnection)
                        scmCommand.CommandTimeout = 5
                        ' Values are bound, while the sort expression is already part of strQuery.
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                            sdaDataAdapter.Fill(dsDataSet, "PAYMENTS")
                        End Using
                    End Using
                    scnConnection.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                ' The exception from a rejected sort expression, a bad column name or a timeout is
                ' kept inside this one.
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Populates the supplied data set with records from the database
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As System.Data.DataSet, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        ' FillLike uses LIKE for string values and "=" otherwise, and loads the rows into the
        ' caller's DataSet over its own connection.
        Using trcTrace As New TraceObject
            Try
                Dim strQuery As String
                Dim strWhereClauses As New List(Of String)

                '   Build query
                strQuery = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

                '   Build parameterised WHEREs
                For Each pParam As SqlClient.SqlParameter In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    ' The test is on Value at the time of the call. A value of "%" on
                    ' @fldPaymentDescription matches every description that is not NULL.
                    If TypeOf pParam.Value Is String Then
                        strWhereClauses.Add(Chr(91) & pParam.ParameterName.Trim(New Char() {Chr(64)}) & Chr(93) & " LIKE " & pParam.ParameterName)
                    Else
                        ' Values that are not strings, for example a Boolean for fldPaymentActive,
                        ' get "=".
                        strWhereClauses.Add(Chr(91) & pParam.ParameterName.Trim(New Char() {Chr(64)}) & Chr(93) & " = " & pParam.ParameterName)
                    End If
                Next

                ' With no parameters the whole table is loaded.
                If strWhereClauses.Count > 0 Then strQuery &= " WHERE " & Join(strWhereClauses.ToArray, " AND ")

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scnConnection.Open()
                    Using scmCommand As New SqlClient.SqlCommand(strQuery, scnConnection)
                        scmCommand.CommandTimeout = 5
                        ' These are the same objects whose names formed the conditions, so each
                        ' name and its value stay paired.
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                            sdaDataAdapter.Fill(dsDataSet, "PAYMENTS")
                        End Using
                    End Using
                    scnConnection.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                ' All errors reach the caller as this ApplicationException with the original
                ' inside.
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Populates the supplied data set with records from the database
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
        ' FillLikeSort combines the LIKE-or-equals filter with a checked ORDER BY and merges the
        ' result into the caller's DataSet.
        Using trcTrace As New TraceObject
            Try
                Dim strQuery As String
                Dim strWhereClauses As New List(Of String)

                '   Build query
                strQuery = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"

                '   Build parameterised WHEREs
                For Each pParam As SqlClient.SqlParameter In aspParams
                    If Not pParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
                    ' Wildcards are taken from the value exactly as the caller gives it; none are
                    ' added here.
                    If TypeOf pParam.Value Is String Then
                        strWhereClauses.Add(Chr(91) & pParam.ParameterName.Trim(New Char() {Chr(64)}) & Chr(93) & " LIKE " & pParam.ParameterName)
                    Else
                        ' Values that are not strings fall back to an exact comparison.
                        strWhereClauses.Add(Chr(91) & pParam.ParameterName.Trim(New Char() {Chr(64)}) & Chr(93) & " = " & pParam.ParameterName)
                    End If
                Next

                ' The conditions are joined with AND, so a row must satisfy every one of them.
                If strWhereClauses.Count > 0 Then strQuery &= " WHERE " & Join(strWhereClauses.ToArray, " AND ")

                '   Add order by component
                If Not IsSafeOrderBy(strOrderBy) Then Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                ' Appended only after the sort check above has passed.
                strQuery &= " ORDER BY " & strOrderBy

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection is opened only after the query text is complete and the sort
                    ' has passed its check.
                    scnConnection.Open()
                    Using scmCommand As New SqlClient.SqlCommand(strQuery, scnConnection)
                        scmCommand.CommandTimeout = 5
                        ' The parameters supply the bound values for every condition.
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                            ' The merge follows the same rule as the other Fill methods: a primary
                            ' key means replace, no key means append.
                            sdaDataAdapter.Fill(dsDataSet, "PAYMENTS")
                        End Using
                    End Using
                    scnConnection.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Populates the supplied data set with records from the database
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, ByVal lngfldPaymentID As Long)
        ' This Fill overload loads the row with one payment ID into the caller's DataSet. If no
        ' payment has that ID, nothing is added, but the table is still created if it was missing.
        Using trcTrace As New TraceObject
            Try
                Dim strQuery As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] WHERE [fldPaymentID] = @fldPaymentID"

                Using scnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scnConnection.Open()
                    Using scmCommand As New SqlClient.SqlCommand(strQuery, scnConnection)
                        scmCommand.CommandTimeout = 5
                        ' The ID is sent as a bigint parameter, never concatenated into the query
                        ' text.
                        scmCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                        Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)
                            sdaDataAdapter.Fill(dsDataSet, "PAYMENTS")
                        End Using
                    End Using
                    ' An explicit close on the success path. The Using block still disposes the
                    ' connection either way.
                    scnConnection.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trcTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                ' The caller sees this ApplicationException with the SqlException or other
                ' original error as InnerException.
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Checks that a sort expression holds only column names, brackets, commas and sort keywords
    ''' </summary>
    Private Shared Function IsSafeOrderBy(ByVal strOrderBy As String) As Boolean
        ' Nothing, an empty string or only whitespace is rejected, as it would leave an empty ORDER BY.
        If String.IsNullOrWhiteSpace(strOrderBy) Then Return False
        ' Only a comma-separated list of column names, each plain or bracketed, optionally dotted
        ' and followed by ASC or DESC, gets through. So "[fldPaymentDescription] DESC,
        ' fldPaymentID" passes, while quotes, semicolons, parentheses, "-" and further words fail.
        Return Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern)
    End Function
End Class
