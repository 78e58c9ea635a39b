' Reads rows of the Payments table into the "Payments" table of a caller's DataSet. A family of
' shared overloads does this, differing in how the query is narrowed, sorted and connected. Each
' builds one SELECT of the same five columns and may add a WHERE, built from a single ID or from
' SqlParameter names. It may also append an ORDER BY vetted by CheckedPaymentsOrderBy, then runs
' the query through a SqlDataAdapter with a 60-second timeout. Overloads taking only an ID open
' and close their own connection from g_strConnectionString; the rest use the caller's connection
' and, where given, its transaction. Failures go to a TraceObject and are rethrown wrapped in an
' ApplicationException, except thread aborts, which are rethrown as they are.
Option Explicit On
Option Strict On
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Partial Public NotInheritable Class clsDbPayments
#Region "Methods - Private - Generated Code"
#Region "Fill"
    ''' <summary>
    ''' Loads the rows whose fldPaymentID equals lngfldPaymentID on a connection of its own. An ID
    ''' with no matching row adds nothing to the target table.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, lngfldPaymentID As Long)
        ' The trace object spans the whole call, so both exception handlers below can report to it
        ' before it is disposed.
        Using TraceObject = New TraceObject
            Try
                ' Const is possible because the SQL has no runtime parts. The ID travels only as
                ' the @fldPaymentID parameter, never inside the text.
                Const _
                    strSql As String =
                        "SELECT " &
                        "[fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], " &
                        "[fldPaymentIncludeInTakings] " &
                        "FROM [Payments] " &
                        "WHERE [fldPaymentID] = @fldPaymentID"
                ' The connection is created and disposed within this call, so the caller needs no
                ' open connection. This overload cannot take part in a caller's transaction.
                Using scConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand = New SqlCommand(strSql, scConnection)
                        ' Sixty seconds replaces SqlCommand's default of 30. A query that runs
                        ' longer raises a SqlException, which the generic handler below wraps.
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the argument, so a Long is sent as
                        ' bigint.
                        scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                        ' The adapter uses this command as its select command, and disposing the
                        ' adapter afterwards leaves the filled DataSet intact.
                        Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                            ' Fill adds the result to the DataSet table named "Payments" and
                            ' creates that table from the result's columns if it is absent.
                            ' Existing rows are not cleared first, so repeated calls accumulate
                            ' rows, or refresh matching ones where the table has a primary key.
                            sdaDataAdapter.Fill(dsDataSet, "Payments")
                        End Using
                    End Using
                    ' This line runs only on success. On an exception, End Using disposes the
                    ' connection and so closes it anyway.
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is reported and then rethrown unchanged, so the general handler
                ' below never turns it into an ApplicationException.
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                ' Every other failure is rethrown wrapped, with the original kept as
                ' InnerException and its message appended to the method-qualified text. This
                ' includes SqlException, timeouts and any ApplicationException raised inside the
                ' Try.
                Throw New ApplicationException(
                    $"{NameOf(clsDbPayments)}.{NameOf(Fill)}: Error retrieving data from table ""Payments"": {ex.Message}",
                    ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Performs the same single-ID lookup on its own connection, but returns the rows in the order
    ''' given by strOrderBy once that string passes CheckedPaymentsOrderBy.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, lngfldPaymentID As Long)
        Using TraceObject = New TraceObject
            Try
                ' This is Dim rather than Const because the ORDER BY text comes from a function
                ' call at run time. The check runs inside the Try and before any connection opens,
                ' so an unaccepted sort order reaches the caller as a wrapped
                ' ApplicationException.
                Dim _
                    strSql As String =
                        "SELECT " &
                        "[fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], " &
                        "[fldPaymentIncludeInTakings] " &
                        "FROM [Payments] " &
                        "WHERE [fldPaymentID] = @fldPaymentID " &
                        "ORDER BY " & CheckedPaymentsOrderBy(strOrderBy)
                Using scConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand = New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The ID is still parameterised. Only the checked strOrderBy text is
                        ' spliced into the SQL.
                        scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                        Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "Payments")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException(
                    $"{NameOf(clsDbPayments)}.{NameOf(Fill)}: Error retrieving data from table ""Payments"": {ex.Message}",
                    ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Loads every row of Payments on a connection supplied by the caller and neither opens nor
    ''' closes it here. SqlDataAdapter.Fill opens a closed connection for the duration of the fill
    ''' and closes it again, while an open one is left open.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection)
        Using TraceObject = New TraceObject
            Try
                Const _
                    strSql As String =
                        "SELECT " &
                        "[fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], " &
                        "[fldPaymentIncludeInTakings] " &
                        "FROM [Payments]"
                ' The command is bound to the caller's connection but to no transaction. If a
                ' local transaction is pending on that connection, executing the command raises an
                ' InvalidOperationException; use the stTransaction overloads in that case.
                Using scCommand = New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        ' With no WHERE clause, every row in Payments is added to the DataSet.
                        sdaDataAdapter.Fill(dsDataSet, "Payments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException(
                    $"{NameOf(clsDbPayments)}.{NameOf(Fill)}: Error retrieving data from table ""Payments"": {ex.Message}",
                    ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Loads the whole table on the caller's connection with a checked ORDER BY. A null or empty
    ''' strOrderBy sorts by [fldPaymentID].
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection)
        Using TraceObject = New TraceObject
            Try
                ' ORDER BY is the only clause after FROM here, so the checked string is appended
                ' directly.
                Dim _
                    strSql As String =
                        "SELECT " &
                        "[fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], " &
                        "[fldPaymentIncludeInTakings] " &
                        "FROM [Payments] " &
                        "ORDER BY " & CheckedPaymentsOrderBy(strOrderBy)
                Using scCommand = New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Payments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException(
                    $"{NameOf(clsDbPayments)}.{NameOf(Fill)}: Error retrieving data from table ""Payments"": {ex.Message}",
                    ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    '''     Fills the specifed table's DataSet with Payments matching the specified parameters(s).
    ''' </summary>
    ''' <param name="dsDataSet">table's DataSet to fill.</param>
    ''' <param name="scConnection">connection to be used to retrieves data - left open.</param>
    ''' <param name="aspParams">search parameters.</param>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection,
                           ParamArray aspParams() As SqlParameter)
        ' Each parameter becomes one equality test on the column of the same name, so callers
        ' choose both the filter columns and their values through SqlParameter objects.
        Using TraceObject = New TraceObject
            Try
                Dim _
                    strWhere As String
                Dim _
                    strSql As String
                Dim _
                    spParam As SqlParameter
                Dim _
                    arlWhere As New List(Of String)
                ' Starting from the bare SELECT lets a WHERE be added only when at least one
                ' parameter arrives.
                strSql =
                    "SELECT " &
                    "[fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], " &
                    "[fldPaymentIncludeInTakings] " &
                    "FROM [Payments]"
                ' Parameters are checked and turned into conditions in the order given. The first
                ' name without a leading '@' stops the loop with an ApplicationException, which
                ' the generic handler then wraps again.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " &
                                                       spParam.ParameterName)
                    Else
                        ' The column is the parameter name with '@' trimmed from both ends and
                        ' bracketed, and the placeholder is the name itself. Example:
                        ' "@fldPaymentActive" gives "[fldPaymentActive] = @fldPaymentActive".
                        arlWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' With no parameters the list stays empty, no WHERE is added and the whole table
                ' is returned. Two parameters, @fldPaymentActive and @fldPaymentProcess, give "
                ' WHERE [fldPaymentActive] = @fldPaymentActive AND [fldPaymentProcess] =
                ' @fldPaymentProcess".
                If arlWhere.Count > 0 Then
                    strWhere = Join(arlWhere.ToArray, " AND ")
                    strSql &= " WHERE " & strWhere
                End If
                Using scCommand = New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are attached here, so their values
                    ' fill the placeholders written above. A SqlParameter can belong to only one
                    ' parameter collection at a time, so an object already attached to another
                    ' command is rejected.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Payments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException(
                    $"{NameOf(clsDbPayments)}.{NameOf(Fill)}: Error retrieving data from table ""Payments"": {ex.Message}",
                    ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Applies the same parameter-driven equality filter as the matching Fill overload, followed by
    ''' a checked sort.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection,
                               ParamArray aspParams() As SqlParameter)
        Using TraceObject = New TraceObject
            Try
                Dim _
                    strWhere As String
                Dim _
                    strSql As String
                Dim _
                    spParam As SqlParameter
                Dim _
                    arlWhere As New List(Of String)
                strSql =
                    "SELECT " &
                    "[fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], " &
                    "[fldPaymentIncludeInTakings] " &
                    "FROM [Payments]"
                ' Parameter names are validated before CheckedPaymentsOrderBy runs, so a bad name
                ' is reported even when the sort order is also invalid.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " &
                                                       spParam.ParameterName)
                    Else
                        arlWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If arlWhere.Count > 0 Then
                    strWhere = Join(arlWhere.ToArray(), " AND ")
                    strSql &= " WHERE " & strWhere
                End If
                ' ORDER BY is appended after the optional WHERE, in the clause order SQL requires.
                ' With no parameters it follows FROM directly.
                strSql &= " ORDER BY " & CheckedPaymentsOrderBy(strOrderBy)
                Using scCommand = New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Payments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException(
                    $"{NameOf(clsDbPayments)}.{NameOf(Fill)}: Error retrieving data from table ""Payments"": {ex.Message}",
                    ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    '''     Fills the specifed table's DataSet with Payments matching the specified parameters(s).
    ''' </summary>
    ''' <param name="dsDataSet">table's DataSet to fill.</param>
    ''' <param name="scConnection">connection to be used to retrieves data - left open.</param>
    ''' <param name="aspParams">search parameters.</param>
    Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
        ' String values are matched with LIKE instead of equality, so callers can pass patterns.
        Using TraceObject = New TraceObject
            Try
                Dim _
                    strWhere As String
                Dim _
                    strSql As String
                Dim _
                    spParam As SqlParameter
                Dim _
                    arlWhere As New List(Of String)
                strSql =
                    "SELECT " &
                    "[fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], " &
                    "[fldPaymentIncludeInTakings] " &
                    "FROM [Payments]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " &
                                                       spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        ' A String value produces a LIKE test, so wildcards such as % and _ in the
                        ' value take effect; none are added here. Example: @fldPaymentDescription
                        ' set to "Card%" matches every description starting with Card.
                        arlWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Any non-string value, including Nothing and DBNull, falls back to '='.
                        ' Under SQL Server's default ANSI_NULLS setting a comparison with NULL is
                        ' never true, so a DBNull value matches no rows.
                        arlWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If arlWhere.Count > 0 Then
                    strWhere = Join(arlWhere.ToArray, " AND ")
                    strSql &= " WHERE " & strWhere
                End If
                Using scCommand = New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Payments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException(
                    $"{NameOf(clsDbPayments)}.{NameOf(Fill)}: Error retrieving data from table ""Payments"": {ex.Message}",
                    ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    '''     Fills the specifed table's DataSet with Payments matching the specified parameters(s).
    ''' </summary>
    ''' <param name="dsDataSet">table's DataSet to fill.</param>
    ''' <param name="scConnection">connection to be used to retrieves data - left open.</param>
    ''' <param name="aspParams">search parameters.</param>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection,
                                   ParamArray aspParams() As SqlParameter)
        ' Combines FillLike's LIKE-for-strings filter with a checked ORDER BY appended after the
        ' WHERE.
        Using TraceObject = New TraceObject
            Try
                Dim _
                    strWhere As String
                Dim _
                    strSql As String
                Dim _
                    spParam As SqlParameter
                Dim _
                    arlWhere As New List(Of String)
                strSql =
                    "SELECT " &
                    "[fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], " &
                    "[fldPaymentIncludeInTakings] " &
                    "FROM [Payments]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " &
                                                       spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        arlWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        arlWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If arlWhere.Count > 0 Then
                    strWhere = Join(arlWhere.ToArray, " AND ")
                    strSql &= " WHERE " & strWhere
                End If
                ' ORDER BY is appended whether or not a WHERE was built. A null or empty
                ' strOrderBy yields ORDER BY [fldPaymentID].
                strSql &= " ORDER BY " & CheckedPaymentsOrderBy(strOrderBy)
                Using scCommand = New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Payments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException(
                    $"{NameOf(clsDbPayments)}.{NameOf(Fill)}: Error retrieving data from table ""Payments"": {ex.Message}",
                    ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    '''     Fills the specifed table's DataSet with Payments matching the specified parameters(s).
    ''' </summary>
    ''' <param name="dsDataSet">table's DataSet to fill.</param>
    ''' <param name="lngfldPaymentID">fldPaymentID as a Long</param>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, lngfldPaymentID As Long)
        ' Performs the single-ID lookup on the caller's connection. It neither creates nor closes
        ' a connection, so one connection can serve several loads in a row.
        Using TraceObject = New TraceObject
            Try
                Const _
                    strSql As String =
                        "SELECT " &
                        "[fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], " &
                        "[fldPaymentIncludeInTakings] " &
                        "FROM [Payments] " &
                        "WHERE [fldPaymentID] = @fldPaymentID"
                ' No transaction is attached, so this overload suits connections with no pending
                ' local transaction.
                Using scCommand = New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Payments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException(
                    $"{NameOf(clsDbPayments)}.{NameOf(Fill)}: Error retrieving data from table ""Payments"": {ex.Message}",
                    ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Performs the single-ID lookup on the caller's connection with a checked sort. The sort is
    ''' validated while the SQL string is built, before the command exists.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection,
                               lngfldPaymentID As Long)
        Using TraceObject = New TraceObject
            Try
                Dim _
                    strSql As String =
                        "SELECT " &
                        "[fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], " &
                        "[fldPaymentIncludeInTakings] " &
                        "FROM [Payments] " &
                        "WHERE [fldPaymentID] = @fldPaymentID " &
                        "ORDER BY " & CheckedPaymentsOrderBy(strOrderBy)
                Using scCommand = New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Payments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException(
                    $"{NameOf(clsDbPayments)}.{NameOf(Fill)}: Error retrieving data from table ""Payments"": {ex.Message}",
                    ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    '''     Fills the specifed table's DataSet with Payments matching the specified parameters(s).
    ''' </summary>
    ''' <param name="dsDataSet">table's DataSet to fill.</param>
    ''' <param name="scConnection">connection to be used to retrieves data - left open.</param>
    ''' <param name="stTransaction">transaction to be used to retrieves data - transaction left open.</param>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction)
        ' Loads the whole table through a command enlisted in stTransaction. The read runs inside
        ' the caller's transaction and sees that transaction's uncommitted changes.
        Using TraceObject = New TraceObject
            Try
                Const _
                    strSql As String =
                        "SELECT " &
                        "[fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], " &
                        "[fldPaymentIncludeInTakings] " &
                        "FROM [Payments]"
                ' SqlCommand requires its transaction to match a local transaction pending on the
                ' connection, and passing stTransaction meets that requirement. The connection
                ' must already be open, since a transaction exists only on an open connection.
                Using scCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Payments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException(
                    $"{NameOf(clsDbPayments)}.{NameOf(Fill)}: Error retrieving data from table ""Payments"": {ex.Message}",
                    ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Loads the whole table inside the caller's transaction with a checked ORDER BY appended after
    ''' FROM.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection,
                               stTransaction As SqlTransaction)
        Using TraceObject = New TraceObject
            Try
                Dim _
                    strSql As String =
                        "SELECT " &
                        "[fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], " &
                        "[fldPaymentIncludeInTakings] " &
                        "FROM [Payments] " &
                        "ORDER BY " & CheckedPaymentsOrderBy(strOrderBy)
                Using scCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Payments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException(
                    $"{NameOf(clsDbPayments)}.{NameOf(Fill)}: Error retrieving data from table ""Payments"": {ex.Message}",
                    ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    '''     Fills the specifed table's DataSet with Payments matching the specified parameters(s).
    ''' </summary>
    ''' <param name="dsDataSet">table's DataSet to fill.</param>
    ''' <param name="scConnection">connection to be used to retrieves data - left open.</param>
    ''' <param name="stTransaction">transaction to be used to retrieves data - transaction left open.</param>
    ''' <param name="aspParams">search parameters.</param>
    Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction,
                           ParamArray aspParams() As SqlParameter)
        ' Builds the same equality filter from parameter names as the connection-only overload,
        ' but runs the query inside stTransaction.
        Using TraceObject = New TraceObject
            Try
                Dim strWhere As String
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim arlWhere As New List(Of String)
                strSql =
                    "SELECT " &
                    "[fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], " &
                    "[fldPaymentIncludeInTakings] " &
                    "FROM [Payments]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " &
                                                       spParam.ParameterName)
                    Else
                        ' Only the leading '@' is checked. The trimmed name must also be a column
                        ' of Payments, or the server rejects the query and the error arrives
                        ' wrapped.
                        arlWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If arlWhere.Count > 0 Then
                    strWhere = Join(arlWhere.ToArray, " AND ")
                    strSql &= " WHERE " & strWhere
                End If
                ' Enlisting in stTransaction keeps this read valid on a connection with a pending
                ' local transaction.
                Using scCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Payments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException(
                    $"{NameOf(clsDbPayments)}.{NameOf(Fill)}: Error retrieving data from table ""Payments"": {ex.Message}",
                    ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Runs the equality filter inside the caller's transaction and adds a checked sort.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection,
                               stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        Using TraceObject = New TraceObject
            Try
                Dim strWhere As String
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim arlWhere As New List(Of String)
                strSql =
                    "SELECT " &
                    "[fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], " &
                    "[fldPaymentIncludeInTakings] " &
                    "FROM [Payments]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " &
                                                       spParam.ParameterName)
                    Else
                        arlWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If arlWhere.Count > 0 Then
                    strWhere = Join(arlWhere.ToArray(), " AND ")
                    strSql &= " WHERE " & strWhere
                End If
                ' The ORDER BY check runs only after every parameter has passed its name check.
                strSql &= " ORDER BY " & CheckedPaymentsOrderBy(strOrderBy)
                Using scCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Payments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException(
                    $"{NameOf(clsDbPayments)}.{NameOf(Fill)}: Error retrieving data from table ""Payments"": {ex.Message}",
                    ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    '''     Fills the specifed table's DataSet with Payments matching the specified parameters(s).
    ''' </summary>
    ''' <param name="dsDataSet">table's DataSet to fill.</param>
    ''' <param name="scConnection">connection to be used to retrieves data - left open.</param>
    ''' <param name="stTransaction">transaction to be used to retrieves data - transaction left open.</param>
    ''' <param name="aspParams">search parameters.</param>
    Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction,
                               ParamArray aspParams() As SqlParameter)
        ' Matches strings with LIKE and other values with '=', with the command enlisted in
        ' stTransaction.
        Using TraceObject = New TraceObject
            Try
                Dim strWhere As String
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim arlWhere As New List(Of String)
                strSql =
                    "SELECT " &
                    "[fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], " &
                    "[fldPaymentIncludeInTakings] " &
                    "FROM [Payments]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " &
                                                       spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        ' Mixed arguments combine freely. A String @fldPaymentDescription and a
                        ' non-string @fldPaymentActive give "[fldPaymentDescription] LIKE
                        ' @fldPaymentDescription AND [fldPaymentActive] = @fldPaymentActive".
                        arlWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        arlWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If arlWhere.Count > 0 Then
                    strWhere = Join(arlWhere.ToArray, " AND ")
                    strSql &= " WHERE " & strWhere
                End If
                Using scCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Payments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException(
                    $"{NameOf(clsDbPayments)}.{NameOf(Fill)}: Error retrieving data from table ""Payments"": {ex.Message}",
                    ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    '''     Fills the specifed table's DataSet with Payments matching the specified parameters(s).
    ''' </summary>
    ''' <param name="dsDataSet">table's DataSet to fill.</param>
    ''' <param name="scConnection">connection to be used to retrieves data - left open.</param>
    ''' <param name="stTransaction">transaction to be used to retrieves data - transaction left open.</param>
    ''' <param name="aspParams">search parameters.</param>
    Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection,
                                   stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        ' Runs the LIKE-for-strings filter and the checked sort inside the caller's transaction.
        Using TraceObject = New TraceObject
            Try
                Dim strWhere As String
                Dim strSql As String
                Dim spParam As SqlParameter
                Dim arlWhere As New List(Of String)
                strSql =
                    "SELECT " &
                    "[fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], " &
                    "[fldPaymentIncludeInTakings] " &
                    "FROM [Payments]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " &
                                                       spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        arlWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        arlWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If arlWhere.Count > 0 Then
                    strWhere = Join(arlWhere.ToArray, " AND ")
                    strSql &= " WHERE " & strWhere
                End If
                ' The sort rules are the same as in every other Sort overload, including the
                ' [fldPaymentID] fallback.
                strSql &= " ORDER BY " & CheckedPaymentsOrderBy(strOrderBy)
                Using scCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter = New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "Payments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New ApplicationException(
                    $"{NameOf(clsDbPayments)}.{NameOf(Fill)}: Error retrieving data from table ""Payments"": {ex.Message}",
                    ex)
            End Try
        End Using
    End Sub
    ''' <summary>
    '''     Accepts only the table's columns, each optionally followed by ASC or DESC, as a sort order.
    ''' </summary>
    Private Shared Function CheckedPaymentsOrderBy(strOrderBy As String) As String
        ' Null and empty fall back to ordering by the key column.
        If String.IsNullOrEmpty(strOrderBy) Then Return "[fldPaymentID]"
        ' Each comma-separated term is checked on its own against the five selected columns.
        ' Example: "fldPaymentDescription desc, [fldPaymentID]" splits into two terms, both match,
        ' and the string is accepted.
        For Each strTerm As String In strOrderBy.Split(","c)
            ' The pattern allows surrounding whitespace, square brackets around the name and an
            ' optional ASC or DESC, all case-insensitive. Anything else in a term fails the match,
            ' such as an expression, a function call or an extra keyword.
            If Not Regex.IsMatch(strTerm,
                                 "^\s*\[?(fldPaymentID|fldPaymentDescription|fldPaymentActive|fldPaymentProcess|fldPaymentIncludeInTakings)\]?(\s+(ASC|DESC))?\s*$",
                                 RegexOptions.IgnoreCase) Then
                ' A trailing comma or a whitespace-only string leaves a term with no column, which
                ' also fails. The message quotes the whole original string.
                Throw New ApplicationException("Invalid sort order: " & strOrderBy)
            End If
        Next
        ' The caller's text is returned as given, not rebuilt, so its spacing and letter case pass
        ' straight into the SQL.
        Return strOrderBy
    End Function
#End Region
#End Region
End Class
