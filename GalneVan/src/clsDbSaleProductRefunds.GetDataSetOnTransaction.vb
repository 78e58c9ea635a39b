' Builds and runs SELECT queries over the four columns of the SaleProductRefunds table and loads
' the rows either into a new clsDsSaleProductRefunds or into a DataSet the caller supplies. Most
' methods turn each SqlParameter name into a column test and join the tests with AND, so the
' parameter names double as the filter columns. The Like variants switch string-valued parameters
' to LIKE, and the Sort variants append a caller-written ORDER BY after the WHERE clause. The
' GetDataSet and GetRecord methods run on the caller's connection and transaction, while Fill,
' FillSort and FillLike open their own connection from g_strConnectionString. Every method passes
' failures to a TraceObject and rethrows them wrapped in an ApplicationException, except thread
' aborts, which pass through unchanged.
Option Explicit On
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbSaleProductRefunds

    '''<summary>
    ''' Returns a strongly typed DataSet.
    ''' </summary>
    ''' <param name="scConnection"></param>
    ''' <param name="stTransaction"></param>
    ''' <param name="aspParams"></param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleProductRefunds
        ' The trace object spans the whole method, so it is still alive in both Catch blocks and
        ' is disposed only after the result is returned or the exception leaves.
        Using mtoTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim aslWhere As New List(Of String)
                strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                'Add all of the parameters to the WHERE string
                For Each spParam As SqlParameter In aspParams
                    ' The name must start with "@" because it serves both as the SQL placeholder
                    ' and, once stripped, as the column name. This exception is raised inside the
                    ' Try, so the caller receives it wrapped by the general Catch below, with this
                    ' text after the "Error retrieving data" prefix.
                    If Not (spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Trimming the "@" yields the column name, so a parameter named "@SaleID" with
                    ' value 5 becomes "[SaleID] = @SaleID". The name must match a
                    ' SaleProductRefunds column exactly, and the value stays bound as a parameter
                    ' rather than being written into the text. A DBNull value still produces "=",
                    ' which under SQL Server's default null handling matches no row.
                    aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                'Append the WHERE statement if need be
                If aslWhere.Count > 0 Then
                    ' Conditions are joined with AND, so a row must satisfy every parameter.
                    ' "@SaleID" and "@SaleProductID" give "WHERE [SaleID] = @SaleID AND
                    ' [SaleProductID] = @SaleProductID". With no parameters the list is empty, no
                    ' WHERE is added, and the whole table is returned.
                    strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If

                ' The command runs on the caller's connection inside the caller's transaction, so
                ' it sees that transaction's uncommitted changes. This method never calls Open,
                ' Close, Commit or Rollback, which leaves the connection's lifetime and the
                ' transaction's outcome to the caller.
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' CommandTimeout is in seconds; 60 is double the SqlCommand default of 30. A
                    ' query that runs longer fails with a SqlException, which the general Catch
                    ' wraps.
                    scmCommand.CommandTimeout = 60
                    ' The caller's SqlParameter objects are attached as they are, so the
                    ' placeholders already written into the WHERE text bind to them by name.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsData As New clsDsSaleProductRefunds
                        ' Rows are loaded into the table named "SaleProductRefunds". A filter that
                        ' matches nothing returns the DataSet with that table empty rather than
                        ' raising an error.
                        sdaAdapter.Fill(dsData, "SaleProductRefunds")
                        ' Returning from inside the Using blocks still disposes the adapter and
                        ' the command. The DataSet does not depend on either and stays usable.
                        Return dsData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                mtoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtoTrace.Exception(ex)
                ' Every other failure, including the missing-"@" check above, is traced and
                ' rethrown as an ApplicationException that appends the original message and keeps
                ' the original as InnerException.
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''<summary>
    ''' Retrieves a strongly typed DataSet matching the parameters provided, and sorts it to the designated order.
    ''' </summary>
    ''' <param name="scConnection"></param>
    ''' <param name="stTransaction"></param>
    ''' <param name="aspParams"></param>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleProductRefunds
        ' Works the same as the parameter-array GetDataSet, except that strOrderBy is appended
        ' after the WHERE clause. An empty or Nothing strOrderBy gives "ORDER BY (SELECT NULL)",
        ' which SQL Server accepts but which imposes no particular order on the rows.
        Using mtoTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim aslWhere As New List(Of String)
                strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                'Add all of the parameters to the WHERE string
                For Each spParam As SqlParameter In aspParams
                    If Not (spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                'Append the WHERE statement if need be
                If aslWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If

                ' ORDER BY has to come after the WHERE clause. strOrderBy is inserted as SQL text,
                ' not bound as a parameter, so it must be a valid ORDER BY list such as "[SaleID]
                ' DESC".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Apart from the ORDER BY text, execution matches GetDataSet: the caller's
                ' connection and transaction, a 60-second timeout, and the caller's parameters
                ' bound by name.
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsData As New clsDsSaleProductRefunds
                        sdaAdapter.Fill(dsData, "SaleProductRefunds")
                        Return dsData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                mtoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtoTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''<summary>
    ''' Returns a strongly typed DataSet filtering on fields with the SQL "Like" operator.
    ''' </summary>
    ''' <param name="scConnection"></param>
    ''' <param name="stTransaction"></param>
    ''' <param name="aspParams"></param>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleProductRefunds
        ' Differs from GetDataSet only in how the comparison operator is chosen for each column,
        ' which depends on the runtime type of the parameter's value.
        Using mtoTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim aslWhere As New List(Of String)
                strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                'Add all of the parameters to the WHERE string
                For Each spParam As SqlParameter In aspParams
                    If Not (spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Only a value whose runtime type is String gets LIKE; integers, dates,
                    ' Nothing and DBNull all fall through to "=". For example, "@RefundReason" =
                    ' "Damaged%" and "@SaleID" = 5 give "WHERE [RefundReason] LIKE @RefundReason
                    ' AND [SaleID] = @SaleID".
                    If TypeOf spParam.Value Is String Then
                        ' The value is passed unchanged, so LIKE widens the match only if the
                        ' caller puts wildcards such as % or _ into it. A value with no wildcard
                        ' behaves as an exact text match.
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                'Append the WHERE statement if need be
                If aslWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If

                ' Execution is the same as in GetDataSet: the caller's connection and transaction,
                ' a 60-second timeout, and the caller's parameters bound by name.
                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsData As New clsDsSaleProductRefunds
                        sdaAdapter.Fill(dsData, "SaleProductRefunds")
                        Return dsData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                mtoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtoTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''<summary>
    ''' Retrieves a strongly typed DataSet matching the parameters provided, and sorts it to the designated order.
    ''' </summary>
    ''' <param name="scConnection"></param>
    ''' <param name="stTransaction"></param>
    ''' <param name="aspParams"></param>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleProductRefunds
        ' Combines GetDataSetLike's WHERE building with GetDataSetSort's ORDER BY, in that order,
        ' because SQL requires ORDER BY to follow WHERE.
        Using mtoTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim aslWhere As New List(Of String)
                strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                'Add all of the parameters to the WHERE string
                For Each spParam As SqlParameter In aspParams
                    If Not (spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The same type test as GetDataSetLike: string values use LIKE and all other
                    ' values use "=".
                    If TypeOf spParam.Value Is String Then
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                'Append the WHERE statement if need be
                If aslWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If

                ' strOrderBy is appended as raw SQL text here too, so it must name real columns,
                ' for example "[RefundReason], [SaleID] DESC". Nothing or "" becomes "ORDER BY
                ' (SELECT NULL)".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsData As New clsDsSaleProductRefunds
                        sdaAdapter.Fill(dsData, "SaleProductRefunds")
                        Return dsData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                mtoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtoTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''<summary>
    ''' Returns a strongly typed DataSet.
    ''' </summary>
    ''' <param name="scConnection"></param>
    ''' <param name="stTransaction"></param>
    ''' <param name="intSaleProductRefundID"></param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intSaleProductRefundID As Integer) As clsDsSaleProductRefunds
        ' Looks up rows by SaleProductRefundID alone. The SQL is fixed rather than built from
        ' parameter names, so no "@" validation is needed.
        Using mtoTrace As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds] WHERE [SaleProductRefundID] = @SaleProductRefundID"

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' AddWithValue infers SqlDbType.Int from the Integer argument. An ID with no
                    ' matching row yields an empty table, not an exception.
                    scmCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsData As New clsDsSaleProductRefunds
                        sdaAdapter.Fill(dsData, "SaleProductRefunds")
                        Return dsData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                mtoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtoTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataSet: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''<summary>
    ''' Returns a strongly typed DataSet.
    ''' </summary>
    ''' <param name="scConnection"></param>
    ''' <param name="stTransaction"></param>
    ''' <param name="intSaleProductRefundID"></param>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intSaleProductRefundID As Integer) As clsDsSaleProductRefunds
        ' Runs the same fixed query as GetDataSet(Integer); the only difference is the method name
        ' in its error message, so code that inspects that text sees "GetRecord".
        Using mtoTrace As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds] WHERE [SaleProductRefundID] = @SaleProductRefundID"

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsData As New clsDsSaleProductRefunds
                        sdaAdapter.Fill(dsData, "SaleProductRefunds")
                        Return dsData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                mtoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtoTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetRecord: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''<summary>
    ''' Returns a strongly typed DataSet.
    ''' </summary>
    ''' <param name="scConnection"></param>
    ''' <param name="stTransaction"></param>
    ''' <param name="aspParams"></param>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleProductRefunds
        ' Builds its filter exactly as the parameter-array GetDataSet does, so when called with no
        ' parameters it returns every row in the table, not a single record.
        Using mtoTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim aslWhere As New List(Of String)
                strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                'Add all of the parameters to the WHERE string
                For Each spParam As SqlParameter In aspParams
                    If Not (spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                'Append the WHERE statement if need be
                If aslWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsData As New clsDsSaleProductRefunds
                        sdaAdapter.Fill(dsData, "SaleProductRefunds")
                        Return dsData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                mtoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtoTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetRecord: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''<summary>
    ''' Returns a strongly typed DataSet filtering on fields with the SQL "Like" operator.
    ''' </summary>
    ''' <param name="scConnection"></param>
    ''' <param name="stTransaction"></param>
    ''' <param name="aspParams"></param>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSaleProductRefunds
        ' As in GetDataSetLike, string values are matched with LIKE and all others with "=". The
        ' result can hold any number of rows.
        Using mtoTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim aslWhere As New List(Of String)
                strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                'Add all of the parameters to the WHERE string
                For Each spParam As SqlParameter In aspParams
                    If Not (spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Only a String value switches to LIKE; passing a number as a string would
                    ' therefore use LIKE against that column.
                    If TypeOf spParam.Value Is String Then
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                'Append the WHERE statement if need be
                If aslWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If

                Using scmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dsData As New clsDsSaleProductRefunds
                        sdaAdapter.Fill(dsData, "SaleProductRefunds")
                        Return dsData
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                mtoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtoTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetRecord: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    '''<summary>
    ''' Fills an existing strongly typed DataSet.
    ''' </summary>
    ''' <param name="dsDataSet"></param>
    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet)
        ' Fill does not take part in any caller's transaction. It opens its own connection from
        ' g_strConnectionString and uses it for this single query.
        Using mtoTrace As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            ' Rows are added to dsDataSet's "SaleProductRefunds" table, and the
                            ' adapter creates that table from the result columns if the DataSet
                            ' lacks it. Existing rows are kept, and if the table has a primary
                            ' key, incoming rows with a matching key overwrite existing ones. On a
                            ' table without a key, calling Fill twice doubles its rows.
                            sdaAdapter.Fill(dsDataSet, "SaleProductRefunds")
                        End Using
                    End Using
                    ' If an exception occurs before this line, the End Using disposal still closes
                    ' the connection.
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                mtoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtoTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '''<summary>
    ''' Fills an existing strongly typed DataSet, sorting it to the designated order.
    ''' </summary>
    ''' <param name="dsDataSet"></param>
    Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String)
        ' No WHERE clause is built, so every row of the table is loaded in the requested order.
        Using mtoTrace As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"
                ' strOrderBy is inserted as SQL text, so it must be a valid ORDER BY list.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' Connection handling is the same as in Fill: a connection of its own, opened and
                ' closed around the single query.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            sdaAdapter.Fill(dsDataSet, "SaleProductRefunds")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                mtoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtoTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '''<summary>
    ''' Fills an existing strongly typed DataSet.
    ''' </summary>
    ''' <param name="dsDataSet"></param>
    ''' <param name="aspParams"></param>
    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, ByVal ParamArray aspParams() As SqlParameter)
        ' Combines the parameter-to-WHERE rule of GetDataSet with Fill's own connection. Any
        ' DataSet can be passed, not only clsDsSaleProductRefunds, because the parameter is typed
        ' as System.Data.DataSet.
        Using mtoTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim aslWhere As New List(Of String)
                strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                'Add all of the parameters to the WHERE string
                For Each spParam As SqlParameter In aspParams
                    If Not (spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                'Append the WHERE statement if need be
                If aslWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 60
                        ' The parameters are attached only after the WHERE text is complete, so
                        ' every placeholder in it has a matching parameter.
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            ' Only matching rows are added, and rows already in the table stay, so
                            ' successive calls with different filters accumulate their results.
                            sdaAdapter.Fill(dsDataSet, "SaleProductRefunds")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                mtoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtoTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '''<summary>
    ''' Fills an existing strongly typed DataSet, sorting it to the designated order.
    ''' </summary>
    ''' <param name="dsDataSet"></param>
    ''' <param name="aspParams"></param>
    Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        ' Sorting controls only the order in which this call adds rows. Rows already in the table
        ' keep their positions, and new ones follow them.
        Using mtoTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim aslWhere As New List(Of String)
                strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                'Add all of the parameters to the WHERE string
                For Each spParam As SqlParameter In aspParams
                    If Not (spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                'Append the WHERE statement if need be
                If aslWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If

                ' As in the unfiltered FillSort, strOrderBy follows the WHERE clause, and Nothing
                ' or "" becomes "(SELECT NULL)".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            sdaAdapter.Fill(dsDataSet, "SaleProductRefunds")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                mtoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtoTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '''<summary>
    ''' Fills an existing strongly typed DataSet with records matching the parameters provided, using the SQL "Like" operator.
    ''' </summary>
    ''' <param name="dsDataSet"></param>
    ''' <param name="aspParams"></param>
    Friend Shared Sub FillLike(ByVal dsDataSet As System.Data.DataSet, ByVal ParamArray aspParams() As SqlParameter)
        ' The LIKE counterpart of the parameter-array Fill: the same own connection and the same
        ' accumulation into the existing table.
        Using mtoTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim aslWhere As New List(Of String)
                strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                'Add all of the parameters to the WHERE string
                For Each spParam As SqlParameter In aspParams
                    If Not (spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The same type test as the Like getters, so "@SaleProductID" = 12 followed by
                    ' "@RefundReason" = "%late%" gives "[SaleProductID] = @SaleProductID AND
                    ' [RefundReason] LIKE @RefundReason". Conditions appear in the order the
                    ' parameters were passed.
                    If TypeOf spParam.Value Is String Then
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                'Append the WHERE statement if need be
                If aslWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scmCommand As New SqlCommand(strSQL, scConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            sdaAdapter.Fill(dsDataSet, "SaleProductRefunds")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                mtoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                mtoTrace.Exception(ex)
                ' The wrapped message uses the "clsDbSaleProductRefunds.Fill" prefix shared by all
                ' the Fill overloads, so the InnerException is where the original error detail
                ' remains.
                Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
End Class
