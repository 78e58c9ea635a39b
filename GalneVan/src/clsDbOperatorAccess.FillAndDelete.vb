' Reads and deletes rows of the [OperatorAccess] table through SqlClient. The Fill variants build
' a SELECT of the three columns. Depending on the overload, the SELECT is narrowed by the two key
' columns or by a WHERE clause derived from caller-supplied SqlParameters, and is optionally
' ordered. The results are loaded into the "OperatorAccess" table of the caller's DataSet. The
' Delete variants build matching DELETE statements and run them either on a connection they open
' from g_strConnectionString or on the caller's connection and transaction. LookupDataRowFromTable
' touches no database: it turns the same kind of parameter list into a filter over rows already
' held in a typed table. Every method runs inside a TraceObject and rethrows failures as
' ApplicationException with the original as InnerException, while thread aborts pass through
' unwrapped.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbOperatorAccess
	''' <summary>
	''' Fills a DataSet with records within the table [OperatorAccess]
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64)
        ' The TraceObject lives for the whole call and is disposed whichever way the method exits;
        ' the catch blocks below pass it the exception before rethrowing.
        Using ttTimeTrace As New TraceObject

            Try

                Dim strSQLStatement As String
                ' Both key values must match, so this yields at most one row when the pair is the
                ' table's primary key. strOrderBy is inserted as SQL text.
                strSQLStatement = "SELECT " & _
                                    "[fldOperatorCode], " & _
                                    "[fldAccessID], " & _
                                    "[fldOperatorAccessGranted] " & _
                                    "FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' No transaction is attached, so this overload suits a connection with no pending
                ' local transaction, since SqlClient refuses such a command on a connection that
                ' has one. The adapter opens a closed connection for the fill and closes it again,
                ' and leaves an already open one open.
                Using scCommand As New SqlCommand(strSQLStatement, scConnection)
                    ' Sixty seconds, in place of the SqlCommand default of thirty.
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the .NET type, so the Int16 code goes
                    ' as smallint and the Int64 id as bigint; the names must match the
                    ' placeholders in the statement.
                    scCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    scCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' Rows go into the DataSet table named OperatorAccess, which the adapter
                        ' creates when it is absent; with an existing table the rows are appended,
                        ' or refreshed in place when the table has a matching primary key.
                        sdaAdapter.Fill(dsDataSet, "OperatorAccess")
                    End Using
                End Using

            Catch tae As Threading.ThreadAbortException
                ' Caught apart from the general handler so that a thread abort is passed on as
                ' itself instead of being wrapped in ApplicationException.
                ttTimeTrace.Exception(tae)
                Throw

            Catch ex As Exception
                ttTimeTrace.Exception(ex)
                ' Every other failure, SQL errors included, is rethrown as ApplicationException
                ' carrying the original as InnerException, so callers see one exception type while
                ' the cause stays reachable.
                Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
	End Sub

	''' <summary>
	''' Fills a DataSet with records within the table [OperatorAccess]
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using ttTimeTrace As New TraceObject
            Try

                Dim strSQLStatement As String
                ' Unfiltered and unordered: every row of the table is read, in whatever order the
                ' server returns.
                strSQLStatement = "SELECT " & _
                                    "[fldOperatorCode], " & _
                                    "[fldAccessID], " & _
                                    "[fldOperatorAccessGranted] " & _
                                    "FROM [OperatorAccess]"

                ' stTransaction may be Nothing when the connection has no pending transaction;
                ' when given, it must belong to scConnection, or SqlClient rejects the command
                ' when it runs.
                Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "OperatorAccess")
                    End Using
                End Using

            Catch tae As Threading.ThreadAbortException
                ttTimeTrace.Exception(tae)
                Throw

            Catch ex As Exception
                ttTimeTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
	End Sub

	''' <summary>
	''' Fills a DataSet with records within the table [OperatorAccess]
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using ttTimeTrace As New TraceObject
            Try

                Dim strSQLStatement As String
                ' An empty or Nothing strOrderBy becomes ORDER BY (SELECT NULL), which keeps the
                ' statement valid while leaving row order unspecified; a given value such as
                ' "[fldOperatorCode], [fldAccessID]" is spliced in as it stands.
                strSQLStatement = "SELECT " & _
                                    "[fldOperatorCode], " & _
                                    "[fldAccessID], " & _
                                    "[fldOperatorAccessGranted] " & _
                                    "FROM [OperatorAccess] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Same ORDER BY handling as the key-filtered FillSort, but over the whole table
                ' and inside stTransaction when one is given.
                Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "OperatorAccess")
                    End Using
                End Using

            Catch tae As Threading.ThreadAbortException
                ttTimeTrace.Exception(tae)
                Throw

            Catch ex As Exception
                ttTimeTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
	End Sub

	''' <summary>
	''' Fills a DataSet with records within the table [OperatorAccess]
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using ttTimeTrace As New TraceObject
            Try

                ' Holds one condition per parameter; the conditions become the WHERE clause only
                ' if at least one is present.
                Dim strSQLArray As New Generic.List(Of String)
                Dim strSQLStatement As String

                strSQLStatement = "SELECT " & _
                                    "[fldOperatorCode], " & _
                                    "[fldAccessID], " & _
                                    "[fldOperatorAccessGranted] " & _
                                    "FROM [OperatorAccess]"

                Dim spSQLParameter As SqlParameter
                ' Each parameter name doubles as a column name: "@fldAccessID" yields
                ' "[fldAccessID] = @fldAccessID", and the value travels as the parameter, never as
                ' SQL text.
                For Each spSQLParameter In aspParams
                    ' The leading @ is required because the same name is both the placeholder in
                    ' the SQL and the key in the command's parameter collection; a Nothing element
                    ' fails here with a NullReferenceException that the general handler wraps.
                    If Not spSQLParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spSQLParameter.ParameterName)
                    End If
                    ' Trim strips @ from both ends of the name, and the remainder is bracketed and
                    ' inserted into the SQL as text.
                    strSQLArray.Add("[" & spSQLParameter.ParameterName.Trim("@"c) & "] = " & spSQLParameter.ParameterName)
                Next
                ' With no parameters the WHERE clause is skipped and the whole table is read.
                If strSQLArray.Count > 0 Then
                    ' Conditions are joined with AND, so two parameters give "WHERE
                    ' [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID" and a
                    ' row must meet both.
                    strSQLStatement = strSQLStatement & " WHERE " & Join(strSQLArray.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The caller's SqlParameter objects are added as given; once they are in this
                    ' command's collection they cannot be added to another command, so each call
                    ' needs fresh instances.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "OperatorAccess")
                    End Using
                End Using

            Catch tae As Threading.ThreadAbortException
                ttTimeTrace.Exception(tae)
                Throw

            Catch ex As Exception
                ttTimeTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
	End Sub

	''' <summary>
	''' Fills a DataSet with records within the table [OperatorAccess]
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using ttTimeTrace As New TraceObject
            Try

                Dim strSQLArray As New Generic.List(Of String)
                Dim strSQLStatement As String

                strSQLStatement = "SELECT " & _
                                    "[fldOperatorCode], " & _
                                    "[fldAccessID], " & _
                                    "[fldOperatorAccessGranted] " & _
                                    "FROM [OperatorAccess]"

                Dim spSQLParameter As SqlParameter
                ' The WHERE clause is built exactly as in the parameter Fill overload: equality
                ' tests joined with AND, or no WHERE at all when aspParams is empty.
                For Each spSQLParameter In aspParams
                    If Not spSQLParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spSQLParameter.ParameterName)
                    End If
                    strSQLArray.Add("[" & spSQLParameter.ParameterName.Trim("@"c) & "] = " & spSQLParameter.ParameterName)
                Next
                ' The filter is finished here because the ORDER BY appended next must follow the
                ' WHERE clause in the statement.
                If strSQLArray.Count > 0 Then
                    strSQLStatement = strSQLStatement & " WHERE " & Join(strSQLArray.ToArray, " AND ")
                End If

                ' ORDER BY is always appended, with strOrderBy such as "[fldAccessID] DESC".
                ' The text is inserted as SQL, not as a parameter.
                strSQLStatement = strSQLStatement & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Every parameter in aspParams produced a condition above, so each name attached
                ' by AddRange has a matching placeholder in the statement.
                Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' The filtered rows arrive in the requested order; later fills into the
                        ' same DataSet add to this same table.
                        sdaAdapter.Fill(dsDataSet, "OperatorAccess")
                    End Using
                End Using

            Catch tae As Threading.ThreadAbortException
                ttTimeTrace.Exception(tae)
                Throw

            Catch ex As Exception
                ttTimeTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
	End Sub

	''' <summary>
	''' Fills a DataSet with records within the table [OperatorAccess]
	''' </summary>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using ttTimeTrace As New TraceObject
            Try

                Dim strSQLArray As New Generic.List(Of String)
                Dim strSQLStatement As String

                strSQLStatement = "SELECT " & _
                                    "[fldOperatorCode], " & _
                                    "[fldAccessID], " & _
                                    "[fldOperatorAccessGranted] " & _
                                    "FROM [OperatorAccess]"

                Dim spSQLParameter As SqlParameter
                For Each spSQLParameter In aspParams
                    If Not spSQLParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spSQLParameter.ParameterName)
                    End If
                    ' String values are compared with LIKE, so the caller supplies any wildcards:
                    ' "Adm%" matches values starting with Adm, while a value without % or _
                    ' behaves much like equality.
                    If TypeOf (spSQLParameter.Value) Is String Then
                        strSQLArray.Add("[" & spSQLParameter.ParameterName.Trim("@"c) & "] LIKE " & spSQLParameter.ParameterName)
                    Else
                        ' Non-string values use plain equality; a DBNull value gives "= NULL",
                        ' which under the default ANSI_NULLS setting matches no row.
                        strSQLArray.Add("[" & spSQLParameter.ParameterName.Trim("@"c) & "] = " & spSQLParameter.ParameterName)
                    End If
                Next
                ' An empty parameter list reads the whole table, as in the equality overloads.
                If strSQLArray.Count > 0 Then
                    strSQLStatement = strSQLStatement & " WHERE " & Join(strSQLArray.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' Wildcards stay inside the parameter values; only the operator written into
                    ' the SQL differs between LIKE and =.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "OperatorAccess")
                    End Using
                End Using

            Catch tae As Threading.ThreadAbortException
                ttTimeTrace.Exception(tae)
                Throw

            Catch ex As Exception
                ttTimeTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
	End Sub

	''' <summary>
	''' Fills a DataSet with records within the table [OperatorAccess]
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using ttTimeTrace As New TraceObject
            Try

                Dim strSQLArray As New Generic.List(Of String)
                Dim strSQLStatement As String

                strSQLStatement = "SELECT " & _
                                    "[fldOperatorCode], " & _
                                    "[fldAccessID], " & _
                                    "[fldOperatorAccessGranted] " & _
                                    "FROM [OperatorAccess]"

                Dim spSQLParameter As SqlParameter
                For Each spSQLParameter In aspParams
                    If Not spSQLParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spSQLParameter.ParameterName)
                    End If
                    ' Same choice as in FillLike: only a value whose runtime type is String gets
                    ' LIKE, so a number passed as a String is compared with LIKE rather than =.
                    If TypeOf (spSQLParameter.Value) Is String Then
                        strSQLArray.Add("[" & spSQLParameter.ParameterName.Trim("@"c) & "] LIKE " & spSQLParameter.ParameterName)
                    Else
                        strSQLArray.Add("[" & spSQLParameter.ParameterName.Trim("@"c) & "] = " & spSQLParameter.ParameterName)
                    End If
                Next
                If strSQLArray.Count > 0 Then
                    strSQLStatement = strSQLStatement & " WHERE " & Join(strSQLArray.ToArray, " AND ")
                End If

                ' The ORDER BY follows the WHERE clause, with the same (SELECT NULL) fallback for
                ' an empty strOrderBy as the other sorted fills.
                strSQLStatement = strSQLStatement & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "OperatorAccess")
                    End Using
                End Using

            Catch tae As Threading.ThreadAbortException
                ttTimeTrace.Exception(tae)
                Throw

            Catch ex As Exception
                ttTimeTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
	End Sub

	''' <summary>
	''' Fills a DataSet with records within the table [OperatorAccess]
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64)
        Using ttTimeTrace As New TraceObject
            Try

                Dim strSQLStatement As String
                ' Filtered by both key columns and run inside the caller's transaction, unlike the
                ' key-based FillSort, which attaches no transaction and adds ordering.
                strSQLStatement = "SELECT " & _
                                    "[fldOperatorCode], " & _
                                    "[fldAccessID], " & _
                                    "[fldOperatorAccessGranted] " & _
                                    "FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    scCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' An absent key pair raises no error; it simply leaves the DataSet table
                        ' without a new row.
                        sdaAdapter.Fill(dsDataSet, "OperatorAccess")
                    End Using
                End Using

            Catch tae As Threading.ThreadAbortException
                ttTimeTrace.Exception(tae)
                Throw

            Catch ex As Exception
                ttTimeTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Fill: Error retrieving data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
	End Sub

	''' <summary>
	''' Deletes the record from the table [OperatorAccess] for a given set of primary key(s)
	''' </summary>
    Friend Shared Sub Delete(ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64)
        Using ttTimeTrace As New TraceObject
            Try

                Dim strSQLStatement As String
                strSQLStatement = "DELETE FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                ' This overload owns its connection, opened from g_strConnectionString, so the
                ' delete runs outside any transaction the caller holds and takes effect without a
                ' caller's commit.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQLStatement, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        scCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                        ' The affected-row count returned by ExecuteNonQuery is discarded, so
                        ' deleting a pair that doesn't exist completes without error.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' Disposal at End Using would close the connection as well; the explicit Close
                    ' only does it earlier.
                    scConnection.Close()
                End Using

            Catch tae As Threading.ThreadAbortException
                ttTimeTrace.Exception(tae)
                Throw

            Catch ex As Exception
                ttTimeTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Delete: Error deleting data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

	''' <summary>
	''' Deletes a record from the table [OperatorAccess] for a given set of criteria
	''' </summary>
	Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
        Using ttTimeTrace As New TraceObject
            Try

                Dim strSQLArray As New Generic.List(Of String)
                Dim strSQLStatement As String

                strSQLStatement = "DELETE FROM [OperatorAccess]"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection is opened before the parameter names are checked, so a bad
                    ' name fails with a connection already open; the Using block still disposes
                    ' it.
                    scConnection.Open()

                    Dim spSQLParameter As SqlParameter
                    For Each spSQLParameter In aspParams
                        If Not spSQLParameter.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spSQLParameter.ParameterName)
                        End If
                        strSQLArray.Add("[" & spSQLParameter.ParameterName.Trim("@"c) & "] = " & spSQLParameter.ParameterName)
                    Next
                    ' With no parameters there is no WHERE clause, and the statement deletes every
                    ' row in the table.
                    If strSQLArray.Count > 0 Then
                        strSQLStatement = strSQLStatement & " WHERE " & Join(strSQLArray.ToArray, " AND ")
                    End If

                    Using scCommand As New SqlCommand(strSQLStatement, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        ' A row goes only if all listed columns match: @fldOperatorCode = 3 alone
                        ' deletes every access row for operator code 3.
                        scCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch tae As Threading.ThreadAbortException
                ttTimeTrace.Exception(tae)
                Throw

            Catch ex As Exception
                ttTimeTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Delete: Error deleting data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
	End Sub

	''' <summary>
	''' Deletes the record from the table [OperatorAccess] for a given set of primary key(s)
	''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64)
        ' Uses the caller's connection, which must already be open because ExecuteNonQuery does
        ' not open it, and attaches no transaction.
        Using ttTimeTrace As New TraceObject
            Try

                Dim strSQLStatement As String
                strSQLStatement = "DELETE FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                Using scCommand As New SqlCommand(strSQLStatement, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    scCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch tae As Threading.ThreadAbortException
                ttTimeTrace.Exception(tae)
                Throw

            Catch ex As Exception
                ttTimeTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Delete: Error deleting data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

	''' <summary>
	''' Deletes a record from the table [OperatorAccess] for a given set of criteria
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using ttTimeTrace As New TraceObject
            Try

                Dim strSQLArray As New Generic.List(Of String)
                Dim strSQLStatement As String

                ' Built as in the parameter Delete that opens its own connection, but run on the
                ' caller's open connection without a transaction.
                strSQLStatement = "DELETE FROM [OperatorAccess]"

                Dim spSQLParameter As SqlParameter
                For Each spSQLParameter In aspParams
                    If Not spSQLParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spSQLParameter.ParameterName)
                    End If
                    strSQLArray.Add("[" & spSQLParameter.ParameterName.Trim("@"c) & "] = " & spSQLParameter.ParameterName)
                Next
                If strSQLArray.Count > 0 Then
                    ' Without parameters there is no WHERE, so an empty call clears the table on
                    ' this connection.
                    strSQLStatement = strSQLStatement & " WHERE " & Join(strSQLArray.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQLStatement, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch tae As Threading.ThreadAbortException
                ttTimeTrace.Exception(tae)
                Throw

            Catch ex As Exception
                ttTimeTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Delete: Error deleting data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
	End Sub

	''' <summary>
	''' Deletes the record from the table [OperatorAccess] for a given set of primary key(s)
	''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal shtfldOperatorCode As Int16, ByVal lngfldAccessID As Int64)
        Using ttTimeTrace As New TraceObject
            Try

                Dim strSQLStatement As String
                strSQLStatement = "DELETE FROM [OperatorAccess] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"

                ' Joining stTransaction lets this delete be committed or rolled back together with
                ' the caller's other work; the transaction must belong to scConnection.
                Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    scCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    ' The connection is neither opened nor closed here, so its state stays with
                    ' the caller.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch tae As Threading.ThreadAbortException
                ttTimeTrace.Exception(tae)
                Throw

            Catch ex As Exception
                ttTimeTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Delete: Error deleting data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

	''' <summary>
	''' Deletes a record from the table [OperatorAccess] for a given set of criteria
	''' </summary>
	Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using ttTimeTrace As New TraceObject
            Try

                Dim strSQLArray As New Generic.List(Of String)
                Dim strSQLStatement As String

                strSQLStatement = "DELETE FROM [OperatorAccess]"

                Dim spSQLParameter As SqlParameter
                ' Each parameter adds an equality test on its own column, joined with AND; none at
                ' all deletes every row, but inside the given transaction, so a rollback still
                ' undoes it.
                For Each spSQLParameter In aspParams
                    If Not spSQLParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spSQLParameter.ParameterName)
                    End If
                    strSQLArray.Add("[" & spSQLParameter.ParameterName.Trim("@"c) & "] = " & spSQLParameter.ParameterName)
                Next
                If strSQLArray.Count > 0 Then
                    strSQLStatement = strSQLStatement & " WHERE " & Join(strSQLArray.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using

            Catch tae As Threading.ThreadAbortException
                ttTimeTrace.Exception(tae)
                Throw

            Catch ex As Exception
                ttTimeTrace.Exception(ex)
                Throw New ApplicationException("clsDbOperatorAccess.Delete: Error deleting data from table ""OperatorAccess"": " & ex.Message, ex)
            End Try
        End Using
	End Sub

	''' <summary>
	''' Looks up a record from table [OperatorAccess] for a given set of criteria
	''' </summary>
	Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDbOperatorAccess.clsDtOperatorAccess, ByVal ParamArray aspParams() As SqlParameter) As clsDbOperatorAccess.clsDrOperatorAccess
        Using ttTimeTrace As New TraceObject

            ' Collects one DataColumn expression condition per parameter; these are applied to
            ' rows already in dtTable rather than sent as SQL.
            Dim strSQLArray As New Generic.List(Of String)

            Try
                Dim spSQLParameter As SqlParameter
                ' Columns are named by dropping the first character of the parameter name, so
                ' "@fldAccessID" filters on fldAccessID; the @ is required, as in the SQL
                ' builders.
                For Each spSQLParameter In aspParams
                    If Not spSQLParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spSQLParameter.ParameterName)
                    End If
                    ' The order of these tests decides the format: a String is caught before
                    ' IsNumeric, so "12" stays a quoted string, and Boolean precedes IsNumeric
                    ' because IsNumeric accepts Boolean values.
                    If TypeOf (spSQLParameter.Value) Is String Then
                        ' Strings are wrapped in single quotes with each embedded quote doubled,
                        ' so O'Neil becomes 'O''Neil' in the expression.
                        strSQLArray.Add(spSQLParameter.ParameterName.Substring(1) & " = '" & CStr(spSQLParameter.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf (spSQLParameter.Value) Is Boolean Then
                        ' CStr of a Boolean yields True or False, which the expression syntax
                        ' reads as Boolean literals.
                        strSQLArray.Add(spSQLParameter.ParameterName.Substring(1) & " = " & CStr(CBool(spSQLParameter.Value)))
                    ElseIf TypeOf (spSQLParameter.Value) Is Date Then
                        ' Dates are enclosed in # and written month/day/year with seven
                        ' fractional-second digits under the invariant culture, whatever the
                        ' thread's culture is.
                        strSQLArray.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spSQLParameter.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spSQLParameter.Value))
                    ElseIf IsNumeric(spSQLParameter.Value) Then
                        ' Numbers use the invariant format, so a value like 2.5 keeps its decimal
                        ' point on machines whose culture writes a comma.
                        strSQLArray.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spSQLParameter.ParameterName.Substring(1) & " = {0}", spSQLParameter.Value))
                    ElseIf TypeOf (spSQLParameter.Value) Is Guid Then
                        ' Guids are compared as quoted text of their standard string form.
                        strSQLArray.Add(spSQLParameter.ParameterName.Substring(1) & " = '" & spSQLParameter.Value.ToString & "'")
                    Else
                        ' Any other type, DBNull included, is rejected with a message naming the
                        ' type and column; a Nothing value fails inside GetType with a
                        ' NullReferenceException, which is wrapped like any other error.
                        Throw New ApplicationException("Cannot select by data type '" & spSQLParameter.Value.GetType.ToString & "' on field [" & spSQLParameter.ParameterName.Substring(1) & "]")
                    End If
                Next
                ' The conditions are joined with AND; with no parameters the filter is empty and
                ' Select returns all rows. The cast needs the returned array to hold
                ' clsDrOperatorAccess rows.
                Dim ardrOperatorAccess() As clsDbOperatorAccess.clsDrOperatorAccess = CType(dtTable.Select(String.Join(" AND ", strSQLArray.ToArray)), clsDbOperatorAccess.clsDrOperatorAccess())
                If ardrOperatorAccess Is Nothing OrElse ardrOperatorAccess.Length = 0 Then
                    Return Nothing
                Else
                    ' Only the first match is returned; when the filter isn't a full key, any
                    ' further matches are ignored.
                    Return ardrOperatorAccess(0)
                End If

            Catch tae As Threading.ThreadAbortException
                ' A thread abort passes through without being handed to the trace object or
                ' wrapped.
                Throw

            Catch ex As Exception
                ttTimeTrace.Exception(ex)
                ' Validation errors thrown above, such as an unsupported type, also end here and
                ' come out wrapped, their text following the method prefix.
                Throw New ApplicationException("clsDbOperatorAccess.LookupDataRowFromTable: Error filtering data in table ""OperatorAccess"": " & ex.Message, ex)

            End Try
        End Using
    End Function

End Class
