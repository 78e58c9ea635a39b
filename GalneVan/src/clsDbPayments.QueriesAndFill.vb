' Reads rows of the Payments table, always the same five columns, either into a new clsDsPayments
' or into a DataSet the caller passes in. The Get functions run on the caller's connection and
' transaction and return a fresh typed dataset. The Fill subs open their own connection from
' g_strConnectionString and load into the caller's DataSet. Filters are built from SqlParameter
' objects: each name without its "@" is used as a column and the conditions are joined with AND.
' The Like variants compare string values with LIKE, and the Sort variants add an ORDER BY. Every
' method reports failures to a TraceObject, rethrows ThreadAbortException unchanged and wraps any
' other exception in an ApplicationException whose inner exception is the original.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPayments
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDsPayments

        ' The trace object stays alive for the whole call so that both catch blocks can pass their
        ' exception to it before it is disposed.
        Using _TraceObject As New TraceObject
            Try

                ' SQL Statement String
                Dim strSQLSelect As String
                ' Holds one condition per parameter, in the order the parameters were passed. The
                ' conditions are joined into the WHERE text further down.
                Dim strWhereClause As New List(Of String)
                strSQLSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] " & _
                               "FROM [Payments]"

                ' Check that parameters are presented correctly.
                For Each sp In aspParams
                    ' The whole name is used as the placeholder and the name without "@" as the
                    ' column, so a name without the prefix cannot produce both. This exception is
                    ' caught by the general catch below, so the caller receives it wrapped in a
                    ' second ApplicationException.
                    If sp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Trim removes every leading and trailing "@". "@fldPaymentID" therefore
                    ' becomes "[fldPaymentID] = @fldPaymentID". A name that is not a column of
                    ' Payments is only rejected by the server, and that error is wrapped like any
                    ' other.
                    strWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next

                ' With an empty parameter array the statement keeps no WHERE clause and reads the
                ' whole table.
                If strWhereClause.Count > 0 Then
                    ' Two parameters give, for example, "WHERE [fldPaymentActive] =
                    ' @fldPaymentActive AND [fldPaymentProcess] = @fldPaymentProcess". A row must
                    ' satisfy all conditions.
                    strSQLSelect &= " WHERE " & Join(strWhereClause.ToArray, " AND ")
                End If

                ' Execute command
                Using cmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    ' The command may run for up to 60 seconds before the provider raises a
                    ' timeout, which is then wrapped like any other failure.
                    cmSelect.CommandTimeout = 60
                    ' The caller's own parameter objects are attached, so their names must match
                    ' the placeholders built above exactly. ADO.NET rejects a SqlParameter that
                    ' already belongs to another command's collection.
                    cmSelect.Parameters.AddRange(aspParams)

                    ' Fill DataSet
                    Using daAdapter As New SqlDataAdapter(cmSelect)
                        ' The dataset is created just before filling. If Fill throws, no dataset
                        ' is returned and the caller sees only the wrapped exception.
                        GetDataSet = New clsDsPayments
                        ' Rows go into the dataset's "Payments" table, where the five selected
                        ' columns map by name onto the typed schema.
                        daAdapter.Fill(GetDataSet, "Payments")
                    End Using
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                ' Logging comes before the rethrow, because the runtime raises a
                ' ThreadAbortException again at the end of its catch block anyway.
                _TraceObject.Exception(ex1)
                ' A bare Throw keeps the original exception and its stack trace, so the abort is
                ' not turned into an ApplicationException.
                Throw
            Catch exSql As Exception
                ' Every other failure is logged here, including SQL errors, timeouts and the
                ' parameter-name exception above.
                _TraceObject.Exception(exSql)
                ' The message is prefixed with the method and table, and the original exception is
                ' kept as InnerException for callers that need the SqlException details.
                Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & exSql.Message, exSql)
            End Try

        End Using
    End Function
    ''' <summary>
    ''' Uses the same equality filtering as GetDataSet and then orders the result by strOrderBy.
    ''' When strOrderBy is Nothing or empty, "ORDER BY (SELECT NULL)" is used, which SQL Server
    ''' accepts and which imposes no particular order. The clause is always present, so the
    ''' statement always ends in an ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDsPayments

        ' Traces exceptions the same way as the other methods in this class.
        Using _TraceObject As New TraceObject
            Try

                ' SQL Statement String
                Dim strSQLSelect As String
                ' Holds the equality conditions that go before the ORDER BY.
                Dim strWhereClause As New List(Of String)
                strSQLSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] " & _
                               "FROM [Payments]"

                ' Check that parameters are presented correctly.
                For Each sp In aspParams
                    ' The name check runs before any SQL is sent, so a bad name stops the call
                    ' without touching the database.
                    If sp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Every condition here uses "=", even for strings. The LIKE matching belongs
                    ' only to the Like variants.
                    strWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next

                ' Without filter parameters the statement goes straight from FROM to ORDER BY.
                If strWhereClause.Count > 0 Then
                    strSQLSelect &= " WHERE " & Join(strWhereClause.ToArray, " AND ")
                End If

                ' strOrderBy is appended exactly as given, so it must be complete ORDER BY
                ' text such as "[fldPaymentDescription] ASC".
                strSQLSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Execute command
                Using cmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    ' The 60-second limit covers the sort as well, which runs on the server.
                    cmSelect.CommandTimeout = 60
                    ' The parameter objects are attached after the text is final, and their names
                    ' must match the placeholders in that text.
                    cmSelect.Parameters.AddRange(aspParams)

                    ' Fill DataSet
                    Using daAdapter As New SqlDataAdapter(cmSelect)
                        GetDataSetSort = New clsDsPayments
                        ' Rows arrive in the server's ORDER BY order, and the adapter adds them to
                        ' the "Payments" table in that sequence.
                        daAdapter.Fill(GetDataSetSort, "Payments")
                    End Using
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                ' Logged before the rethrow, as in the other methods.
                _TraceObject.Exception(ex1)
                Throw
            Catch exSql As Exception
                ' Logs any failure, including an ORDER BY text the server cannot parse.
                _TraceObject.Exception(exSql)
                Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & exSql.Message, exSql)
            End Try

        End Using
    End Function
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDsPayments

        ' Traces exceptions for this call.
        Using _TraceObject As New TraceObject
            Try

                ' SQL Statement String
                Dim strSQLSelect As String
                ' Can hold a mix of LIKE and "=" conditions, which are joined with AND.
                Dim strWhereClause As New List(Of String)
                strSQLSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] " & _
                               "FROM [Payments]"

                ' Check that parameters are presented correctly.
                For Each sp In aspParams
                    ' Names must start with "@" for the same reason as in GetDataSet.
                    If sp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' LIKE condition check
                    If TypeOf sp.Value Is String Then
                        ' No wildcards are added here. A value of "Card" without "%" or "_"
                        ' matches only descriptions equal to "Card", as the server's collation
                        ' compares them.
                        strWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        ' TypeOf returns False for Nothing, so a parameter without a value lands
                        ' here together with numeric and Boolean values.
                        strWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next

                ' With no parameters, every row is returned.
                If strWhereClause.Count > 0 Then
                    ' Mixed example: a string description and a Boolean active flag give
                    ' "[fldPaymentDescription] LIKE @fldPaymentDescription AND [fldPaymentActive]
                    ' = @fldPaymentActive".
                    strSQLSelect &= " WHERE " & Join(strWhereClause.ToArray, " AND ")
                End If
                ' Execute command
                Using cmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    ' Uses the same 60-second limit as the other queries.
                    cmSelect.CommandTimeout = 60
                    ' The values are attached exactly as given, so the wildcards in a string value
                    ' reach the server unchanged.
                    cmSelect.Parameters.AddRange(aspParams)

                    ' Fill DataSet
                    Using daAdapter As New SqlDataAdapter(cmSelect)
                        GetDataSetLike = New clsDsPayments
                        ' Loads the matches into the "Payments" table of a new dataset.
                        daAdapter.Fill(GetDataSetLike, "Payments")
                    End Using
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                ' Logs the abort before it propagates.
                _TraceObject.Exception(ex1)
                Throw
            Catch exSql As Exception
                ' Logs everything else before wrapping it.
                _TraceObject.Exception(exSql)
                Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & exSql.Message, exSql)
            End Try

        End Using
    End Function
    ''' <summary>
    ''' Combines the LIKE matching of GetDataSetLike with the ORDER BY handling of GetDataSetSort.
    ''' The WHERE text is built first and ORDER BY is added last, because SQL needs that order.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDsPayments

        ' Traces exceptions for this call.
        Using _TraceObject As New TraceObject
            Try

                ' SQL Statement String
                Dim strSQLSelect As String
                ' Holds the conditions that precede the ORDER BY.
                Dim strWhereClause As New List(Of String)
                strSQLSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] " & _
                               "FROM [Payments]"

                ' Check that parameters are presented correctly.
                For Each sp In aspParams
                    ' Rejects a bad name before any SQL is built or sent.
                    If sp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' LIKE condition check
                    If TypeOf sp.Value Is String Then
                        ' The string value may contain "%" and "_" wildcards supplied by the
                        ' caller.
                        strWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        ' Values that are not strings, and parameters with no value, are compared
                        ' by equality.
                        strWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next

                ' The WHERE clause is added only when there is at least one condition.
                If strWhereClause.Count > 0 Then
                    strSQLSelect &= " WHERE " & Join(strWhereClause.ToArray, " AND ")
                End If

                ' strOrderBy is added as raw text, like in GetDataSetSort. Nothing or empty falls
                ' back to "(SELECT NULL)".
                strSQLSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Execute command
                Using cmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    ' The 60-second limit applies to the whole filtered and sorted query.
                    cmSelect.CommandTimeout = 60
                    ' Binds the caller's parameters to the placeholders built above.
                    cmSelect.Parameters.AddRange(aspParams)

                    ' Fill DataSet
                    Using daAdapter As New SqlDataAdapter(cmSelect)
                        GetDataSetLikeSort = New clsDsPayments
                        ' Rows are added in the order the server returned them.
                        daAdapter.Fill(GetDataSetLikeSort, "Payments")
                    End Using
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                ' Logs the abort before the bare rethrow.
                _TraceObject.Exception(ex1)
                Throw
            Catch exSql As Exception
                ' Logs the failure before it is wrapped.
                _TraceObject.Exception(exSql)
                Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & exSql.Message, exSql)
            End Try

        End Using
    End Function
    ''' <summary>
    ''' Selects by primary-key value with a fixed statement and a single parameter. An ID that does
    ''' not exist gives a dataset with an empty "Payments" table and no exception.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldPaymentID As Int64) As clsDsPayments

        ' Traces exceptions for this call.
        Using _TraceObject As New TraceObject
            Try

                ' SQL Statement String
                Dim strSQLSelect As String
                ' The condition is fixed text here, so the name checks used by the ParamArray
                ' overloads are not needed.
                strSQLSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] " & _
                               "FROM [Payments] " & _
                               "WHERE [fldPaymentID] = @fldPaymentID"

                ' Execute command
                Using cmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    ' Uses the same 60-second limit as the other queries.
                    cmSelect.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Int64 argument, so the ID is sent
                    ' as bigint.
                    cmSelect.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                    ' Fill DataSet
                    Using daAdapter As New SqlDataAdapter(cmSelect)
                        GetDataSet = New clsDsPayments
                        ' The result holds at most the rows whose fldPaymentID equals the
                        ' argument.
                        daAdapter.Fill(GetDataSet, "Payments")
                    End Using
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                ' Logs the abort before the rethrow.
                _TraceObject.Exception(ex1)
                Throw
            Catch exSql As Exception
                ' Logs any other failure before wrapping it.
                _TraceObject.Exception(exSql)
                Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & exSql.Message, exSql)
            End Try

        End Using
    End Function
    ''' <summary>
    ''' Runs the same statement as the ID overload of GetDataSet and returns a dataset, not a row.
    ''' Only the method name in the wrapped exception message differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldPaymentID As Int64) As clsDsPayments

        ' Traces exceptions for this call.
        Using _TraceObject As New TraceObject
            Try

                ' SQL Statement String
                Dim strSQLSelect As String
                ' Uses the same fixed key condition as the ID overload of GetDataSet.
                strSQLSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] " & _
                               "FROM [Payments] " & _
                               "WHERE [fldPaymentID] = @fldPaymentID"

                ' Execute command
                Using cmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    ' Uses the same 60-second limit as the other queries.
                    cmSelect.CommandTimeout = 60
                    ' The Int64 argument is sent as a bigint parameter.
                    cmSelect.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                    ' Fill DataSet
                    Using daAdapter As New SqlDataAdapter(cmSelect)
                        GetRecord = New clsDsPayments
                        ' A missing ID leaves the table empty instead of raising an error.
                        daAdapter.Fill(GetRecord, "Payments")
                    End Using
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                ' Logs the abort before the rethrow.
                _TraceObject.Exception(ex1)
                Throw
            Catch exSql As Exception
                ' Logs any other failure before wrapping it.
                _TraceObject.Exception(exSql)
                Throw New ApplicationException("clsDbPayments.GetRecord: Error retrieving data from table ""Payments"": " & exSql.Message, exSql)
            End Try

        End Using
    End Function
    ''' <summary>
    ''' Builds the same equality filter as the ParamArray GetDataSet. Nothing here limits the result
    ''' to one row: every matching row is returned, and with no parameters the whole table is
    ''' returned.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDsPayments

        ' Traces exceptions for this call.
        Using _TraceObject As New TraceObject
            Try

                ' SQL Statement String
                Dim strSQLSelect As String
                ' Holds one equality condition per parameter.
                Dim strWhereClause As New List(Of String)
                strSQLSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] " & _
                               "FROM [Payments]"

                ' Check that parameters are presented correctly.
                For Each sp In aspParams
                    ' The "@" prefix is required for the same reason as in GetDataSet.
                    If sp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Builds "[column] = @column" for each parameter.
                    strWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next

                ' Adds a WHERE clause only when parameters were given.
                If strWhereClause.Count > 0 Then
                    strSQLSelect &= " WHERE " & Join(strWhereClause.ToArray, " AND ")
                End If

                ' Execute command
                Using cmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    ' Uses the same 60-second limit as the other queries.
                    cmSelect.CommandTimeout = 60
                    ' The parameter names must match the generated placeholders.
                    cmSelect.Parameters.AddRange(aspParams)

                    ' Fill DataSet
                    Using daAdapter As New SqlDataAdapter(cmSelect)
                        GetRecord = New clsDsPayments
                        ' All matching rows are loaded, not just the first.
                        daAdapter.Fill(GetRecord, "Payments")
                    End Using
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                ' Logs the abort before the rethrow.
                _TraceObject.Exception(ex1)
                Throw
            Catch exSql As Exception
                ' Logs any other failure before wrapping it.
                _TraceObject.Exception(exSql)
                Throw New ApplicationException("clsDbPayments.GetRecord: Error retrieving data from table ""Payments"": " & exSql.Message, exSql)
            End Try

        End Using
    End Function
    ''' <summary>
    ''' Runs the LIKE-for-strings filter of GetDataSetLike and returns every matching row in a new
    ''' dataset. The only difference is the method name in the error message.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDsPayments

        ' Traces exceptions for this call.
        Using _TraceObject As New TraceObject
            Try

                ' SQL Statement String
                Dim strSQLSelect As String
                ' Holds the mixed LIKE and "=" conditions.
                Dim strWhereClause As New List(Of String)
                strSQLSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] " & _
                               "FROM [Payments]"

                ' Check that parameters are presented correctly.
                For Each sp In aspParams
                    ' Rejects a bad name before anything reaches the server.
                    If sp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' LIKE condition check
                    If TypeOf sp.Value Is String Then
                        ' String values are matched as LIKE patterns, so the caller includes any
                        ' wildcards.
                        strWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        ' Other value types, and Nothing, are compared with "=".
                        strWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next

                ' The conditions are joined with AND when there is at least one.
                If strWhereClause.Count > 0 Then
                    strSQLSelect &= " WHERE " & Join(strWhereClause.ToArray, " AND ")
                End If

                ' Execute command
                Using cmSelect As New SqlCommand(strSQLSelect, scConnection, stTransaction)
                    ' Uses the same 60-second limit as the other queries.
                    cmSelect.CommandTimeout = 60
                    ' Binds the pattern and equality values to their placeholders.
                    cmSelect.Parameters.AddRange(aspParams)

                    ' Fill DataSet
                    Using daAdapter As New SqlDataAdapter(cmSelect)
                        GetRecordLike = New clsDsPayments
                        ' Loads every matching row.
                        daAdapter.Fill(GetRecordLike, "Payments")
                    End Using
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                ' Logs the abort before the rethrow.
                _TraceObject.Exception(ex1)
                Throw
            Catch exSql As Exception
                ' Logs any other failure before wrapping it.
                _TraceObject.Exception(exSql)
                Throw New ApplicationException("clsDbPayments.GetRecord: Error retrieving data from table ""Payments"": " & exSql.Message, exSql)
            End Try

        End Using
    End Function
    ''' <summary>
    ''' Loads every Payments row into the caller's DataSet on a connection opened from
    ''' g_strConnectionString, with no transaction. Rows go into a table named "Payments", which the
    ''' adapter creates if it is missing. If that table has a primary key, incoming rows with
    ''' matching keys update the existing ones; without a key they are appended.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)

        ' Traces exceptions for this call.
        Using _TraceObject As New TraceObject
            Try

                ' SQL Statement String
                Dim strSQLSelect As String
                ' No filter and no ORDER BY are applied.
                strSQLSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] " & _
                               "FROM [Payments]"

                ' Create connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection is opened explicitly and closed explicitly below. The Using
                    ' block still closes it if Fill throws.
                    scConnection.Open()

                    ' Execute command
                    Using cmSelect As New SqlCommand(strSQLSelect, scConnection)
                        ' Uses the same 60-second limit as the other queries.
                        cmSelect.CommandTimeout = 60
                        ' Fill DataSet
                        Using daAdapter As New SqlDataAdapter(cmSelect)
                            ' Fills the caller's dataset in place, so existing tables and rows are
                            ' kept.
                            daAdapter.Fill(dsDataSet, "Payments")
                        End Using
                    End Using
                    ' Closes the connection as soon as the rows are loaded. Dispose at End Using
                    ' would also close it.
                    scConnection.Close()
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                ' Logs the abort before the rethrow.
                _TraceObject.Exception(ex1)
                Throw
            Catch exSql As Exception
                ' Connection failures caused by g_strConnectionString are also logged here and
                ' wrapped.
                _TraceObject.Exception(exSql)
                Throw New ApplicationException("clsDbPayments.Fill: Error retrieving data from table ""Payments"": " & exSql.Message, exSql)
            End Try

        End Using
    End Sub
    ''' <summary>
    ''' Loads the whole table into the caller's DataSet in strOrderBy order on its own connection.
    ''' Nothing or empty falls back to "ORDER BY (SELECT NULL)".
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)

        ' Traces exceptions for this call.
        Using _TraceObject As New TraceObject
            Try

                ' SQL Statement String
                Dim strSQLSelect As String
                ' The ORDER BY is part of the statement from the start, because there is no filter
                ' to insert before it.
                strSQLSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] " & _
                               "FROM [Payments]" & _
                               " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection belongs to this method and is never shared with the caller.
                    scConnection.Open()

                    ' Execute command
                    Using cmSelect As New SqlCommand(strSQLSelect, scConnection)
                        ' Uses the same 60-second limit as the other queries.
                        cmSelect.CommandTimeout = 60
                        ' Fill DataSet
                        Using daAdapter As New SqlDataAdapter(cmSelect)
                            ' The sorted rows are added after any rows already in the "Payments"
                            ' table, so the table is only in server order if it was empty.
                            daAdapter.Fill(dsDataSet, "Payments")
                        End Using
                    End Using
                    ' Closes the connection once the rows are loaded.
                    scConnection.Close()
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                ' Logs the abort before the rethrow.
                _TraceObject.Exception(ex1)
                Throw
            Catch exSql As Exception
                ' Logs any other failure before wrapping it.
                _TraceObject.Exception(exSql)
                Throw New ApplicationException("clsDbPayments.Fill: Error retrieving data from table ""Payments"": " & exSql.Message, exSql)
            End Try

        End Using
    End Sub
    ''' <summary>
    ''' Uses the equality filter of the ParamArray GetDataSet, but fills the caller's DataSet on a
    ''' connection of its own. The name check runs before the connection is opened, so a bad name
    ''' never opens a connection.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter())

        ' Traces exceptions for this call.
        Using _TraceObject As New TraceObject
            Try

                ' SQL Statement String
                Dim strSQLSelect As String
                ' Holds one condition per parameter.
                Dim strWhereClause As New List(Of String)
                strSQLSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] " & _
                               "FROM [Payments]"

                ' Check that parameters are presented correctly.
                For Each sp In aspParams
                    ' Names must start with "@" for the same reason as in GetDataSet.
                    If sp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Builds "[column] = @column", where the column is the name without "@".
                    strWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next

                ' With no parameters this behaves like the parameterless Fill.
                If strWhereClause.Count > 0 Then
                    strSQLSelect &= " WHERE " & Join(strWhereClause.ToArray, " AND ")
                End If

                ' Create connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Opened only after the SQL text is complete.
                    scConnection.Open()

                    ' Execute command
                    Using cmSelect As New SqlCommand(strSQLSelect, scConnection)
                        ' Uses the same 60-second limit as the other queries.
                        cmSelect.CommandTimeout = 60
                        ' The caller's parameter objects are attached to this command.
                        cmSelect.Parameters.AddRange(aspParams)
                        ' Fill DataSet
                        Using daAdapter As New SqlDataAdapter(cmSelect)
                            ' Matching rows are merged into or appended to the caller's "Payments"
                            ' table.
                            daAdapter.Fill(dsDataSet, "Payments")
                        End Using
                    End Using
                    ' Closes the connection once the rows are loaded.
                    scConnection.Close()
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                ' Logs the abort before the rethrow.
                _TraceObject.Exception(ex1)
                Throw
            Catch exSql As Exception
                ' Logs any other failure before wrapping it.
                _TraceObject.Exception(exSql)
                Throw New ApplicationException("clsDbPayments.Fill: Error retrieving data from table ""Payments"": " & exSql.Message, exSql)
            End Try

        End Using
    End Sub
    ''' <summary>
    ''' Uses the equality filter plus ORDER BY on its own connection, filling the caller's DataSet.
    ''' The WHERE text is built before the ORDER BY, because SQL needs that order.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter())

        ' Traces exceptions for this call.
        Using _TraceObject As New TraceObject
            Try

                ' SQL Statement String
                Dim strSQLSelect As String
                ' Holds the conditions that go before the ORDER BY.
                Dim strWhereClause As New List(Of String)
                strSQLSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] " & _
                               "FROM [Payments]"

                ' Check that parameters are presented correctly.
                For Each sp In aspParams
                    ' Rejects a bad name before any connection is opened.
                    If sp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' Every value, including strings, is compared with "=".
                    strWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next

                ' The WHERE clause is added only for a non-empty parameter list.
                If strWhereClause.Count > 0 Then
                    strSQLSelect &= " WHERE " & Join(strWhereClause.ToArray, " AND ")
                End If

                ' Nothing or empty strOrderBy falls back to "(SELECT NULL)". Any other text is
                ' added as written.
                strSQLSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection is owned by this call only.
                    scConnection.Open()

                    ' Execute command
                    Using cmSelect As New SqlCommand(strSQLSelect, scConnection)
                        ' Uses the same 60-second limit as the other queries.
                        cmSelect.CommandTimeout = 60
                        ' Binds the caller's parameters to the generated placeholders.
                        cmSelect.Parameters.AddRange(aspParams)
                        ' Fill DataSet
                        Using daAdapter As New SqlDataAdapter(cmSelect)
                            ' The sorted rows are added to whatever the table already holds.
                            daAdapter.Fill(dsDataSet, "Payments")
                        End Using
                    End Using
                    ' Closes the connection once the rows are loaded.
                    scConnection.Close()
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                ' Logs the abort before the rethrow.
                _TraceObject.Exception(ex1)
                Throw
            Catch exSql As Exception
                ' Logs any other failure before wrapping it.
                _TraceObject.Exception(exSql)
                Throw New ApplicationException("clsDbPayments.Fill: Error retrieving data from table ""Payments"": " & exSql.Message, exSql)
            End Try

        End Using
    End Sub
    ''' <summary>
    ''' Loads the rows that match the LIKE-for-strings filter into the caller's DataSet on its own
    ''' connection. String values are patterns, and other values are matched by equality.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter())

        ' Traces exceptions for this call.
        Using _TraceObject As New TraceObject
            Try

                ' SQL Statement String
                Dim strSQLSelect As String
                ' Holds the mixed LIKE and "=" conditions.
                Dim strWhereClause As New List(Of String)
                strSQLSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] " & _
                               "FROM [Payments]"

                ' Check that parameters are presented correctly.
                For Each sp In aspParams
                    ' Rejects a bad name before any connection is opened.
                    If sp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' LIKE condition check
                    If TypeOf sp.Value Is String Then
                        ' For example, "@fldPaymentDescription" with value "%Cash%" matches
                        ' descriptions that contain "Cash" anywhere.
                        strWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        ' Non-string values, and parameters with no value, are compared by
                        ' equality.
                        strWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next

                ' Without parameters every row is loaded.
                If strWhereClause.Count > 0 Then
                    strSQLSelect &= " WHERE " & Join(strWhereClause.ToArray, " AND ")
                End If

                ' Create connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Opens the connection after the filter text is complete.
                    scConnection.Open()

                    ' Execute command
                    Using cmSelect As New SqlCommand(strSQLSelect, scConnection)
                        ' Uses the same 60-second limit as the other queries.
                        cmSelect.CommandTimeout = 60
                        ' The pattern strings are sent as parameter values, not as part of the SQL
                        ' text.
                        cmSelect.Parameters.AddRange(aspParams)
                        ' Fill DataSet
                        Using daAdapter As New SqlDataAdapter(cmSelect)
                            ' Matches are merged into or appended to the caller's "Payments"
                            ' table.
                            daAdapter.Fill(dsDataSet, "Payments")
                        End Using
                    End Using
                    ' Closes the connection once the rows are loaded.
                    scConnection.Close()
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                ' Logs the abort before the rethrow.
                _TraceObject.Exception(ex1)
                Throw
            Catch exSql As Exception
                ' Logs any other failure before wrapping it.
                _TraceObject.Exception(exSql)
                Throw New ApplicationException("clsDbPayments.Fill: Error retrieving data from table ""Payments"": " & exSql.Message, exSql)
            End Try

        End Using
    End Sub
    ''' <summary>
    ''' Loads the rows that match the LIKE-for-strings filter into the caller's DataSet in
    ''' strOrderBy order, on its own connection. It combines the rules of FillLike and FillSort.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams As System.Data.SqlClient.SqlParameter())

        ' Traces exceptions for this call.
        Using _TraceObject As New TraceObject
            Try

                ' SQL Statement String
                Dim strSQLSelect As String
                ' Holds the conditions that go before the ORDER BY.
                Dim strWhereClause As New List(Of String)
                strSQLSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] " & _
                               "FROM [Payments]"

                ' Check that parameters are presented correctly.
                For Each sp In aspParams
                    ' Rejects a bad name before any connection is opened.
                    If sp.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    End If
                    ' LIKE condition check
                    If TypeOf sp.Value Is String Then
                        ' String values are LIKE patterns with wildcards supplied by the caller.
                        strWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        ' Other value types, and Nothing, are compared by equality.
                        strWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next

                ' The WHERE clause is added only when at least one parameter was given.
                If strWhereClause.Count > 0 Then
                    strSQLSelect &= " WHERE " & Join(strWhereClause.ToArray, " AND ")
                End If

                ' Added last, so it follows the WHERE clause. Nothing or empty strOrderBy falls
                ' back to "(SELECT NULL)".
                strSQLSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection belongs to this call only.
                    scConnection.Open()

                    ' Execute command
                    Using cmSelect As New SqlCommand(strSQLSelect, scConnection)
                        ' Uses the same 60-second limit as the other queries.
                        cmSelect.CommandTimeout = 60
                        ' Binds the patterns and values to their placeholders.
                        cmSelect.Parameters.AddRange(aspParams)
                        ' Fill DataSet
                        Using daAdapter As New SqlDataAdapter(cmSelect)
                            ' The sorted matches are added after any rows already in the table.
                            daAdapter.Fill(dsDataSet, "Payments")
                        End Using
                    End Using
                    ' Closes the connection once the rows are loaded.
                    scConnection.Close()
                End Using

            Catch ex1 As System.Threading.ThreadAbortException
                ' Logs the abort before the rethrow.
                _TraceObject.Exception(ex1)
                Throw
            Catch exSql As Exception
                ' Logs any other failure, including an ORDER BY the server rejects, before
                ' wrapping it.
                _TraceObject.Exception(exSql)
                Throw New ApplicationException("clsDbPayments.Fill: Error retrieving data from table ""Payments"": " & exSql.Message, exSql)
            End Try

        End Using
    End Sub

End Class
