' Loads rows of the SalesShiftPayments table into a caller's DataSet, always under the table name
' SalesShiftPayments, through shared overloads that differ only in how the SELECT is built and
' where the connection comes from. The plain overloads read every row. The ParamArray overloads
' turn each parameter name into an equality test, or for FillLike into a LIKE test when the value
' is a string, and join the tests with AND. The typed-key overloads match both key columns. Every
' Sort variant appends ORDER BY text that CheckOrderBy must pass first, and the first group opens
' its own connection from g_strConnectionString while the second runs on a connection the caller
' owns.
Option Explicit On
Option Strict On
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbSalesShiftPayments
#Region "Shared Methods: Fill"
#Region "Fill w/o parameters"
    ''' <summary>
    ''' Reads every row with no filter or sort, so row order is whatever the server returns.
    ''' SqlDataAdapter.Fill creates the SalesShiftPayments table in the DataSet on first use and
    ''' appends rows on later calls, so two calls on the same DataSet can repeat rows unless that
    ''' table has a primary key to merge on.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        ' The TraceObject spans the whole call and is handed each exception before it leaves,
        ' which is why its Using wraps the Try.
        Using tTrace As New TraceObject

            Try
                Dim strSQL As String

                ' The six columns are named rather than selected with *, so the DataSet table gets
                ' exactly these columns in this order; the same list appears in every query below
                ' and in CheckOrderBy, and all copies must change together.
                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                Using scConnection As New SqlConnection(g_strConnectionString)

                    ' The connection is opened here and closed before leaving; if an exception
                    ' skips the Close, the enclosing Using still closes it.
                    scConnection.Open()

                    ' The command gets sixty seconds, twice the SqlCommand default of thirty,
                    ' before a slow read times out and is reported as a failure.
                    Using scCommand As New SqlCommand(strSQL, scConnection)

                        'fix 63235
                        scCommand.CommandTimeout = 60

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' Callers look up the results in dsDataSet.Tables under this name, and
                            ' every overload uses the same name, so results of different queries
                            ' land in one table.
                            sdaAdapter.Fill(dsDataSet, "SalesShiftPayments")
                        End Using

                    End Using

                    scConnection.Close()

                End Using

            Catch thrEx As Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown with a bare Throw, keeping the original
                ' exception and stack instead of wrapping them, so the abort reaches the caller as
                ' it was raised.
                tTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                ' Any other failure, such as a connection or SQL error, is wrapped with the table
                ' name and the inner message. This message text is the same in every method here,
                ' so the inner exception's stack shows which overload failed.
                Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same read as the plain Fill, sorted by caller-supplied ORDER BY text; passing Nothing gives
    ''' rows in no set order, as Fill does.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        Using tTrace As New TraceObject

            Try
                Dim strSQL As String

                ' CheckOrderBy runs before any connection is opened, so a bad sort string throws
                ' without touching the database. For example "fldPaymentID DESC" gives ORDER BY
                ' fldPaymentID DESC, while "fldPaymentID;" is one part matching no column and is
                ' rejected, reaching the caller wrapped by the catch below.
                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] ORDER BY " & CheckOrderBy(strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)

                        'fix 63235
                        scCommand.CommandTimeout = 60

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "SalesShiftPayments")
                        End Using

                    End Using

                    scConnection.Close()

                End Using

            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region
#Region "Fill w/ parameters"
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using tTrace As New TraceObject

            Try
                Dim strSQL As String
                ' Holds one condition per parameter, in the order the parameters were passed.
                Dim liColumns As New List(Of String)

                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each spParam As SqlParameter In aspParams
                    ' A name without the leading '@' would not match the placeholder its condition
                    ' uses, so it is rejected; this exception is caught below and reaches the
                    ' caller wrapped inside a second ApplicationException.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Trim removes '@' from both ends of the name, so "@fldPaymentID" becomes
                        ' the column fldPaymentID while the full name stays as the placeholder.
                        liColumns.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If liColumns.Count > 0 Then
                    ' AND means a row must satisfy every parameter; the Count check keeps an empty
                    ' parameter list from leaving a bare WHERE.
                    strSQL &= " WHERE " & Join(liColumns.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)

                        'fix 63235
                        scCommand.CommandTimeout = 60

                        ' The same SqlParameter objects that named the conditions now supply their
                        ' values. A SqlParameter can belong to only one parameter collection, so
                        ' callers should pass fresh objects on each call rather than ones already
                        ' added to another command.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "SalesShiftPayments")
                        End Using

                    End Using

                    scConnection.Close()

                End Using

            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the equality filter of the parameter Fill with a checked ORDER BY.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using tTrace As New TraceObject

            Try
                Dim strSQL As String
                Dim liColumns As New List(Of String)

                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        liColumns.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If liColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(liColumns.ToArray, " AND ")
                End If

                ' Appended only after the WHERE clause because SQL requires ORDER BY last; the
                ' sort text is checked here, after every parameter name has already passed.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)

                        'fix 63235
                        scCommand.CommandTimeout = 60

                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "SalesShiftPayments")
                        End Using

                    End Using

                    scConnection.Close()

                End Using

            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region
#Region "FillLike w/ parameters"
    ''' <summary>
    ''' Like the parameter Fill, but a parameter whose Value is a String becomes a LIKE test. No
    ''' wildcards are added here, so the caller puts any % or _ inside the value itself; a value of
    ''' "A%" matches text starting with A.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using tTrace As New TraceObject

            Try
                Dim strSQL As String
                Dim liColumns As New List(Of String)

                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        ' The choice rests on the Value's runtime type, not its SqlDbType, so any
                        ' string value gets LIKE; one call can mix LIKE and equality tests.
                        liColumns.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Numbers, dates and any other non-string values keep the exact equality
                        ' test used by Fill.
                        liColumns.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If liColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(liColumns.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)

                        'fix 63235
                        scCommand.CommandTimeout = 60

                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "SalesShiftPayments")
                        End Using

                    End Using

                    scConnection.Close()

                End Using

            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' FillLike's mixed LIKE and equality filter followed by a checked ORDER BY; as in the other
    ''' sorted overloads, the sort text is checked only after every parameter name has passed.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using tTrace As New TraceObject

            Try
                Dim strSQL As String
                Dim liColumns As New List(Of String)

                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        liColumns.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        liColumns.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If liColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(liColumns.ToArray, " AND ")
                End If

                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)

                        'fix 63235
                        scCommand.CommandTimeout = 60

                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "SalesShiftPayments")
                        End Using

                    End Using

                    scConnection.Close()

                End Using

            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region
#Region "Fill w/ typed Keys"
    ''' <summary>
    ''' Matches both key columns exactly, so both IDs are required; this overload cannot match on
    ''' one column alone.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal lngfldSalesShiftID As Long, ByVal lngfldPaymentID As Long)
        Using tTrace As New TraceObject

            Try
                Dim strSQL As String

                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)

                        'fix 63235
                        scCommand.CommandTimeout = 60

                        ' AddWithValue infers the SQL type from the Long argument, giving BIGINT
                        ' parameters whose names match the placeholders in the fixed WHERE clause
                        ' above.
                        scCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                        scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "SalesShiftPayments")
                        End Using

                    End Using

                    scConnection.Close()

                End Using

            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The key conditions are fixed in the SQL text; only the sort text comes from the caller and
    ''' passes through CheckOrderBy.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal lngfldSalesShiftID As Long, ByVal lngfldPaymentID As Long)
        Using tTrace As New TraceObject

            Try
                Dim strSQL As String

                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID ORDER BY " & CheckOrderBy(strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)

                        'fix 63235
                        scCommand.CommandTimeout = 60

                        scCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                        scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "SalesShiftPayments")
                        End Using

                    End Using

                    scConnection.Close()

                End Using

            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region
#End Region
#Region "Shared Methods: Fill with SqlConnection"
#Region "w/o parameters"
    ''' <summary>
    ''' Same unfiltered read on a connection the caller supplies and keeps. Nothing here opens,
    ''' closes or disposes it: SqlDataAdapter.Fill opens a closed connection for the call and closes
    ''' it again, and leaves an open one open, so one connection can serve several reads.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        Using tTrace As New TraceObject

            Try
                Dim strSQL As String

                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                ' Only the command and the adapter are disposed when these blocks end;
                ' scConnection stays with the caller.
                Using scCommand As New SqlCommand(strSQL, scConnection)

                    'fix 63235
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "SalesShiftPayments")
                    End Using

                End Using

            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Sorted read on the caller's connection; CheckOrderBy runs before the command is built, so a
    ''' bad sort string leaves the connection untouched.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
        Using tTrace As New TraceObject

            Try
                Dim strSQL As String

                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] ORDER BY " & CheckOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection)

                    'fix 63235
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "SalesShiftPayments")
                    End Using

                End Using

            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region
#Region "w/ parameters"
    ''' <summary>
    ''' Equality filter on the caller's connection. This command sets no Transaction, so it runs
    ''' only while that connection has no local transaction pending; SqlClient throws otherwise, and
    ''' the error arrives wrapped.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using tTrace As New TraceObject

            Try
                Dim strSQL As String
                Dim liColumns As New List(Of String)

                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        liColumns.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If liColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(liColumns.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)

                    'fix 63235
                    scCommand.CommandTimeout = 60

                    ' The parameters are added after the SQL text is built from their names, so
                    ' placeholders and collection entries match one to one.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "SalesShiftPayments")
                    End Using

                End Using

            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Filter and sort on the caller's connection, built the same way as the connection-owning
    ''' FillSort with parameters: conditions first, then the checked ORDER BY.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using tTrace As New TraceObject

            Try
                Dim strSQL As String
                Dim liColumns As New List(Of String)

                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        liColumns.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If liColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(liColumns.ToArray, " AND ")
                End If

                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection)

                    'fix 63235
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "SalesShiftPayments")
                    End Using

                End Using

            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region
#Region "SqlConnection LIKE w/ parameters"
    ''' <summary>
    ''' LIKE-or-equality filter on the caller's connection, chosen per parameter from the runtime
    ''' type of its value.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using tTrace As New TraceObject

            Try
                Dim strSQL As String
                Dim liColumns As New List(Of String)

                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        ' A string value of "%" matches every non-null value in that column.
                        liColumns.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        liColumns.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If liColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(liColumns.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)

                    'fix 63235
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "SalesShiftPayments")
                    End Using

                End Using

            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The broadest overload: the caller's connection, a per-parameter LIKE or equality filter, and
    ''' a checked sort, built in that order.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using tTrace As New TraceObject

            Try
                Dim strSQL As String
                Dim liColumns As New List(Of String)

                strSQL = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        liColumns.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        liColumns.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If liColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(liColumns.ToArray, " AND ")
                End If

                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection)

                    'fix 63235
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "SalesShiftPayments")
                    End Using

                End Using

            Catch thrEx As Threading.ThreadAbortException
                tTrace.Exception(thrEx)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.Fill: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region
#End Region
#Region "Shared Methods: Sort order"
    ''' <summary>
    ''' Checks caller-supplied ORDER BY text before it is joined into the SQL. It throws on the
    ''' first bad term and otherwise returns the text unchanged. A Nothing value skips every check
    ''' and gives (SELECT NULL), a sort in no set order.
    ''' </summary>
    Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
        ' The allowed names are the six selected columns; a sort term must name one of them,
        ' compared without regard to case.
        Dim astrColumns() As String = {"fldSalesShiftID", "fldPaymentID", "fldSalesShiftPaymentAmount", "fldSalesShiftPaymentDiffrence", "fldSalesShiftCountedAmount", "fldSalesShiftPaymentCollected"}

        If strOrderBy Is Nothing Then
            Return "(SELECT NULL)"
        End If

        ' The text is split on commas into terms. A trailing comma or an empty string yields an
        ' empty term with no parts, which fails, so "" throws instead of producing an empty ORDER
        ' BY.
        For Each strTerm As String In strOrderBy.Split(","c)
            ' Within a term only spaces separate the column from its direction. RemoveEmptyEntries
            ' allows several spaces between them, but a tab is not a separator and leaves one part
            ' that matches no column.
            Dim astrParts() As String = strTerm.Trim.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            ' A term holds a column and at most one direction, so "fldPaymentID DESC extra" has
            ' three parts and fails.
            Dim blnValid As Boolean = astrParts.Length >= 1 AndAlso astrParts.Length <= 2

            If blnValid Then
                Dim strColumn As String = astrParts(0)
                ' Square brackets are stripped only when something lies between them, so
                ' "[fldPaymentID]" is checked as fldPaymentID, while "[]" is checked as given and
                ' fails.
                If strColumn.Length > 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then
                    strColumn = strColumn.Substring(1, strColumn.Length - 2)
                End If
                blnValid = Array.Exists(astrColumns, Function(strName) String.Equals(strName, strColumn, StringComparison.OrdinalIgnoreCase))
                If blnValid AndAlso astrParts.Length = 2 Then
                    ' A direction, when present, must be ASC or DESC in any case; "fldSalesShiftID
                    ' desc" passes.
                    blnValid = String.Equals(astrParts(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(astrParts(1), "DESC", StringComparison.OrdinalIgnoreCase)
                End If
            End If

            If Not blnValid Then
                ' The message carries the whole sort string, not just the term that failed.
                Throw New ApplicationException("Invalid sort order: " & strOrderBy)
            End If
        Next

        ' The caller's text is returned as given, with its spacing and brackets. For "fldPaymentID
        ' DESC, [fldSalesShiftID]" both terms pass, and that exact string is joined into the SQL.
        Return strOrderBy
    End Function
#End Region
End Class
