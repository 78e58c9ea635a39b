Imports System.Data.SqlClient
Imports GalneVan.modPerformance


Partial Public NotInheritable Class clsDbTransaction

#Region "'Transaction' Table Select Methods"

#Region "Multiple Rows Select Methods"

    ''' <summary>
    ''' Fills the given dataset with data from the database. The SELECT command is made using the values given to the parameters in the array of SqlParameters provided in aspParams.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to be filled.</param>
    ''' <param name="aspParams">An array of SqlParameters containing the necessary parameters. All provided parameters will be joined by ANDs. For a given string parameter the escape character remains the same as T-SQL, i.e. [ means to escape character ] and ' or ] are doubled to indicate a literal. To Fill a dataset with all rows use the overloaded method without the aspParams variable.</param>
    ''' <remarks>Error when retrieving a row will return an error and will disrupt retrieval of subsequent rows. If this is not desired, perform a normal Fill instead.</remarks>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        ' Builds a filter from the parameters. Each parameter name without its '@' must be a
        ' column of [Transaction]. String values are matched with LIKE and all other values with
        ' =. A new connection is opened and disposed within this call.
        Using e As New TraceObject
            Try
                Dim strSelect As String
                Dim asParams As New List(Of String)
                strSelect = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
                For Each sp As SqlParameter In aspParams
                    ' This check runs inside the Try, so the ApplicationException thrown here is
                    ' caught by the general Catch below and wrapped again. Callers see it as the
                    ' InnerException.
                    If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    If TypeOf sp.Value Is String Then
                        ' The column name comes from the parameter name. For example,
                        ' '@fldProductCode' with value 'AB%' becomes '[fldProductCode] LIKE
                        ' @fldProductCode'. LIKE treats % and _ as wildcards, so a string with
                        ' neither matches only equal text. Trim removes '@' from both ends of the
                        ' name.
                        asParams.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        ' Non-string values, DBNull included, are compared with =. Under SQL
                        ' Server's default ANSI_NULLS setting, '= NULL' is never true, so a DBNull
                        ' value returns no rows rather than the rows whose column is NULL.
                        asParams.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                ' With no parameters, no WHERE is added and every row of the table is read. Two
                ' parameters give '... WHERE [a] LIKE @a AND [b] = @b'.
                If asParams.Count > 0 Then strSelect &= " WHERE " & Join(asParams.ToArray, " AND ")

                ' Using disposes, and so closes, the connection even when Open or Fill throws.
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cm As New SqlCommand(strSelect, cn)
                        ' The timeout is in seconds, twice the SqlCommand default of 30.
                        cm.CommandTimeout = 60
                        ' The same SqlParameter objects named in the WHERE text are placed on the
                        ' command. An SqlParameter can belong to only one command's collection at
                        ' a time, so one still attached to another command makes AddRange throw.
                        cm.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cm)
                            ' Rows are added to the 'Transaction' table of the data set, which is
                            ' created if absent. Rows already in it are not cleared first.
                            da.Fill(dsDataSet, "Transaction")
                        End Using
                    End Using
                    ' This runs only when Fill succeeds. If Fill throws, disposal at End Using
                    ' closes the connection instead.
                    cn.Close()
                End Using
            Catch x As System.Threading.ThreadAbortException
                ' A thread abort is logged and rethrown unchanged rather than wrapped in an
                ' ApplicationException. This Catch must stay above Catch x As Exception, because
                ' the first matching Catch is the one used.
                e.Exception(x)
                Throw
            Catch x As Exception
                e.Exception(x)
                ' Every other failure, including the name check and SQL errors, reaches the caller
                ' as an ApplicationException with the original as InnerException. The message text
                ' names Fill for every overload in this file.
                Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & x.Message, x)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the given dataset with data from the database, sorted by the column names given in strOrderBy. The SELECT command is made using the values given to the parameters in the array of SqlParameters provided in aspParams.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to be filled.</param>
    ''' <param name="strOrderBy">Order by statement, with parameters to order by separated by commas, without the text ORDER BY, i.e. &quot;[fldExampleID]&quot; or &quot;[fldExampleName] DESC, [fldExampleRate]&quot;</param>
    ''' <param name="aspParams">An array of SqlParameters containing the necessary parameters. All provided parameters will be joined by ANDs. For a given string parameter the escape character remains the same as T-SQL, i.e. [ means to escape character ] and ' or ] are doubled to indicate a literal. To Fill a dataset with all rows use the overloaded method without the aspParams variable.</param>
    ''' <remarks>Error when retrieving a row will return an error and will disrupt retrieval of subsequent rows. If this is not desired, perform a normal Fill instead.</remarks>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        ' Applies the same LIKE/= filter rules as FillLike, then adds an ORDER BY.
        Using e As New TraceObject
            Try
                Dim strSelect As String
                Dim asParams As New List(Of String)
                strSelect = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
                For Each sp As SqlParameter In aspParams
                    If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    If TypeOf sp.Value Is String Then
                        asParams.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        asParams.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                If asParams.Count > 0 Then strSelect &= " WHERE " & Join(asParams.ToArray, " AND ")
                ' strOrderBy is inserted as written and must be a valid ORDER BY list for this
                ' SELECT.
                strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cm As New SqlCommand(strSelect, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cm)
                            da.Fill(dsDataSet, "Transaction")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch x As System.Threading.ThreadAbortException
                ' A thread abort passes through unwrapped, as in FillLike.
                e.Exception(x)
                Throw
            Catch x As Exception
                e.Exception(x)
                ' Any other error is wrapped with the original as InnerException.
                Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & x.Message, x)
            End Try
        End Using
    End Sub

#End Region '"Multiple Rows Select Methods"

#Region "Single Row Select Methods"

    ''' <summary>
    ''' Fills the given dataset with data from the database row matched by the primary key. A new connection is made to the database.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to be filled.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal lngfldTransactionID As Long)
        ' Reads the row whose fldTransactionID equals the given value. When no row matches, the
        ' data set is left as it was and no error is raised.
        Using e As New TraceObject
            Try
                Dim strSelect As String
                ' The column list is identical in every method here, so all overloads fill the
                ' 'Transaction' table with the same columns. A column added or renamed must be
                ' changed in every copy, or a later Fill into the same data set adds the differing
                ' columns to the existing table.
                strSelect = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] WHERE [fldTransactionID] = @fldTransactionID"
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cm As New SqlCommand(strSelect, cn)
                        cm.CommandTimeout = 60
                        ' A Long value is sent as a bigint parameter.
                        cm.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                        Using da As New SqlDataAdapter(cm)
                            da.Fill(dsDataSet, "Transaction")
                        End Using
                    End Using
                    ' This is skipped if Fill throws; disposal closes the connection either way.
                    cn.Close()
                End Using
            Catch x As System.Threading.ThreadAbortException
                e.Exception(x)
                ' A thread abort passes through unwrapped.
                Throw
            Catch x As Exception
                e.Exception(x)
                Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & x.Message, x)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the given dataset with data from the database row matched by the primary key, sorted by the column names given in strOrderBy. A new connection is made to the database.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to be filled.</param>
    ''' <param name="strOrderBy">Order by statement, with parameters to order by separated by commas, without the text ORDER BY, i.e. "[fldExampleID]" or "[fldExampleName] DESC, [fldExampleRate]"</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal lngfldTransactionID As Long)
        ' Reads the row with the given ID, with strOrderBy appended.
        Using e As New TraceObject
            Try
                Dim strSelect As String
                ' The ORDER BY list is still parsed by the server, so it must name valid columns
                ' even though the filter is on a single ID.
                strSelect = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] WHERE [fldTransactionID] = @fldTransactionID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cm As New SqlCommand(strSelect, cn)
                        cm.CommandTimeout = 60
                        cm.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                        Using da As New SqlDataAdapter(cm)
                            da.Fill(dsDataSet, "Transaction")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch x As System.Threading.ThreadAbortException
                e.Exception(x)
                ' A thread abort passes through unwrapped.
                Throw
            Catch x As Exception
                e.Exception(x)
                Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & x.Message, x)
            End Try
        End Using
    End Sub

#End Region '"Single Row Select Methods"

#End Region '"'Transaction' Table Select Methods"

#Region "'Transaction' Table Select Methods with SqlConnection"

#Region "Multiple Rows Select Methods"

    ''' <summary>
    ''' Fills the given dataset with data from the database. Use the given SqlConnection to make a database connection.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to be filled.</param>
    ''' <param name="scConnection">The SqlConnection to be used. Make sure this is opened.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        ' Reads every row of the table, unfiltered, on the caller's connection. This method does
        ' not dispose the connection; it stays with the caller.
        Using e As New TraceObject
            Try
                Dim strSelect As String
                strSelect = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
                ' cm.Transaction is never set, so if the caller has begun a SqlTransaction on this
                ' connection, SqlClient refuses to run the command. SqlDataAdapter.Fill opens a
                ' closed connection itself and closes it again afterwards. An open connection is
                ' left open.
                Using cm As New SqlCommand(strSelect, scConnection)
                    ' The timeout is 60 seconds, as in every method here.
                    cm.CommandTimeout = 60
                    Using da As New SqlDataAdapter(cm)
                        da.Fill(dsDataSet, "Transaction")
                    End Using
                End Using
            Catch x As System.Threading.ThreadAbortException
                e.Exception(x)
                ' A thread abort passes through unwrapped.
                Throw
            Catch x As Exception
                e.Exception(x)
                Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & x.Message, x)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the given dataset with data from the database, sorted by the column names given in strOrderBy. Use the given SqlConnection to make a database connection.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to be filled.</param>
    ''' <param name="strOrderBy">Order by statement, with parameters to order by separated by commas, without the text ORDER BY, i.e. "[fldExampleID]" or "[fldExampleName] DESC, [fldExampleRate]"</param>
    ''' <param name="scConnection">The SqlConnection to be used. Make sure this is opened.</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
        ' Reads all rows on the caller's connection, ordered by strOrderBy.
        Using e As New TraceObject
            Try
                Dim strSelect As String
                ' strOrderBy is appended as written.
                strSelect = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cm As New SqlCommand(strSelect, scConnection)
                    cm.CommandTimeout = 60
                    Using da As New SqlDataAdapter(cm)
                        da.Fill(dsDataSet, "Transaction")
                    End Using
                End Using
            Catch x As System.Threading.ThreadAbortException
                e.Exception(x)
                ' A thread abort passes through unwrapped.
                Throw
            Catch x As Exception
                e.Exception(x)
                Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & x.Message, x)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the given dataset with data from the database. Use the given SqlConnection to make a database connection.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to be filled.</param>
    ''' <param name="scConnection">The SqlConnection to be used. Make sure this is opened.</param>
    ''' <param name="aspParams">An array of SqlParameters containing the necessary parameters. All provided parameters will be joined by ANDs. For a given string parameter the escape character remains the same as T-SQL, i.e. [ means to escape character ] and ' or ] are doubled to indicate a literal.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Unlike FillLike, every parameter here, strings included, is compared with =. A % or _ in
        ' a string value is matched as a literal character rather than a wildcard.
        Using e As New TraceObject
            Try
                Dim strSelect As String
                Dim asParams As New List(Of String)
                strSelect = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
                For Each sp As SqlParameter In aspParams
                    ' The thrown ApplicationException is caught below and wrapped again.
                    If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' For example, '@fldOperatorCode' becomes '[fldOperatorCode] =
                    ' @fldOperatorCode'. A name that is not a column of [Transaction] fails only
                    ' when the command runs, not here.
                    asParams.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                ' Passing no parameters gives no WHERE, so the whole table is read, as in the
                ' overload without aspParams.
                If asParams.Count > 0 Then strSelect &= " WHERE " & Join(asParams.ToArray, " AND ")
                Using cm As New SqlCommand(strSelect, scConnection)
                    cm.CommandTimeout = 60
                    ' Each parameter can be attached to only one command at a time.
                    cm.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cm)
                        da.Fill(dsDataSet, "Transaction")
                    End Using
                End Using
            Catch x As System.Threading.ThreadAbortException
                e.Exception(x)
                ' A thread abort passes through unwrapped.
                Throw
            Catch x As Exception
                e.Exception(x)
                Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & x.Message, x)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the given dataset with data from the database, sorted by the column names given in strOrderBy. Use the given SqlConnection to make a database connection.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to be filled.</param>
    ''' <param name="strOrderBy">Order by statement, with parameters to order by separated by commas, without the text ORDER BY, i.e. "[fldExampleID]" or "[fldExampleName] DESC, [fldExampleRate]"</param>
    ''' <param name="scConnection">The SqlConnection to be used. Make sure this is opened.</param>
    ''' <param name="aspParams">An array of SqlParameters containing the necessary parameters. All provided parameters will be joined by ANDs. For a given string parameter the escape character remains the same as T-SQL, i.e. [ means to escape character ] and ' or ] are doubled to indicate a literal.</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Applies the equality-only filter of the overload above, then ORDER BY strOrderBy, on the
        ' caller's connection.
        Using e As New TraceObject
            Try
                Dim strSelect As String
                Dim asParams As New List(Of String)
                strSelect = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
                For Each sp As SqlParameter In aspParams
                    If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' Strings are compared with = here too, so wildcards are literal.
                    asParams.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                If asParams.Count > 0 Then strSelect &= " WHERE " & Join(asParams.ToArray, " AND ")
                ' ORDER BY must come after WHERE, so it is appended only once the filter is in
                ' place.
                strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cm As New SqlCommand(strSelect, scConnection)
                    cm.CommandTimeout = 60
                    cm.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cm)
                        da.Fill(dsDataSet, "Transaction")
                    End Using
                End Using
            Catch x As System.Threading.ThreadAbortException
                e.Exception(x)
                ' A thread abort passes through unwrapped.
                Throw
            Catch x As Exception
                e.Exception(x)
                Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & x.Message, x)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the given dataset with data from the database. The SELECT command is made using the values given to the parameters in the array of SqlParameters provided in aspParams. Use the given SqlConnection to make a database connection.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to be filled.</param>
    ''' <param name="scConnection">The SqlConnection to be used. Make sure this is opened.</param>
    ''' <param name="aspParams">An array of SqlParameters containing the necessary parameters. All provided parameters will be joined by ANDs. For a given string parameter the escape character remains the same as T-SQL, i.e. [ means to escape character ] and ' or ] are doubled to indicate a literal. To Fill a dataset with all rows use the overloaded method without the aspParams variable.</param>
    ''' <remarks>Error when retrieving a row will return an error and will disrupt retrieval of subsequent rows. If this is not desired, perform a normal Fill instead.</remarks>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Uses the same LIKE/= rules as the FillLike that opens its own connection, but runs on
        ' the caller's connection, which this method neither opens nor disposes.
        Using e As New TraceObject
            Try
                Dim strSelect As String
                Dim asParams As New List(Of String)
                strSelect = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
                For Each sp As SqlParameter In aspParams
                    If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    If TypeOf sp.Value Is String Then
                        ' A string value is matched with LIKE, so % and _ act as wildcards.
                        asParams.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        ' A DBNull value lands here, and '= NULL' matches no rows under the
                        ' default ANSI_NULLS setting.
                        asParams.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                If asParams.Count > 0 Then strSelect &= " WHERE " & Join(asParams.ToArray, " AND ")

                Using cm As New SqlCommand(strSelect, scConnection)
                    cm.CommandTimeout = 60
                    ' Each parameter can be attached to only one command at a time.
                    cm.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cm)
                        da.Fill(dsDataSet, "Transaction")
                    End Using
                End Using
            Catch x As System.Threading.ThreadAbortException
                e.Exception(x)
                ' A thread abort passes through unwrapped.
                Throw
            Catch x As Exception
                e.Exception(x)
                Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & x.Message, x)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the given dataset with data from the database, sorted by the column names given in strOrderBy. The SELECT command is made using the values given to the parameters in the array of SqlParameters provided in aspParams. Use the given SqlConnection to make a database connection.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to be filled.</param>
    ''' <param name="strOrderBy">Order by statement, with parameters to order by separated by commas, without the text ORDER BY, i.e. &quot;[fldExampleID]&quot; or &quot;[fldExampleName] DESC, [fldExampleRate]&quot;</param>
    ''' <param name="scConnection">The SqlConnection to be used. Make sure this is opened.</param>
    ''' <param name="aspParams">An array of SqlParameters containing the necessary parameters. All provided parameters will be joined by ANDs. For a given string parameter the escape character remains the same as T-SQL, i.e. [ means to escape character ] and ' or ] are doubled to indicate a literal. To Fill a dataset with all rows use the overloaded method without the aspParams variable.</param>
    ''' <remarks>Error when retrieving a row will return an error and will disrupt retrieval of subsequent rows. If this is not desired, perform a normal Fill instead.</remarks>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        ' Applies the LIKE/= filter, then ORDER BY strOrderBy, on the caller's connection.
        Using e As New TraceObject
            Try
                Dim strSelect As String
                Dim asParams As New List(Of String)
                strSelect = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
                For Each sp As SqlParameter In aspParams
                    If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    If TypeOf sp.Value Is String Then
                        asParams.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        asParams.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                If asParams.Count > 0 Then strSelect &= " WHERE " & Join(asParams.ToArray, " AND ")
                ' This must follow the WHERE clause.
                strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cm As New SqlCommand(strSelect, scConnection)
                    cm.CommandTimeout = 60
                    cm.Parameters.AddRange(aspParams)
                    Using da As New SqlDataAdapter(cm)
                        da.Fill(dsDataSet, "Transaction")
                    End Using
                End Using
            Catch x As System.Threading.ThreadAbortException
                e.Exception(x)
                ' A thread abort passes through unwrapped.
                Throw
            Catch x As Exception
                e.Exception(x)
                Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & x.Message, x)
            End Try
        End Using
    End Sub

#End Region '"Multiple Rows Select Methods"

#Region "Single Row Select Methods"

    ''' <summary>
    ''' Fills the given dataset with data from the database row matched by the primary key. Use the given SqlConnection to make a database connection.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to be filled.</param>
    ''' <param name="scConnection">The SqlConnection to be used. Make sure this is opened.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal lngfldTransactionID As Long)
        ' Reads a single row by ID on the caller's connection. When no row matches, the data set
        ' is unchanged and no error is raised.
        Using e As New TraceObject
            Try
                Dim strSelect As String
                strSelect = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] WHERE [fldTransactionID] = @fldTransactionID"
                Using cm As New SqlCommand(strSelect, scConnection)
                    cm.CommandTimeout = 60
                    ' A Long value is sent as a bigint parameter.
                    cm.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                    Using da As New SqlDataAdapter(cm)
                        da.Fill(dsDataSet, "Transaction")
                    End Using
                End Using
            Catch x As System.Threading.ThreadAbortException
                e.Exception(x)
                ' A thread abort passes through unwrapped.
                Throw
            Catch x As Exception
                e.Exception(x)
                Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & x.Message, x)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the given dataset with data from the database row matched by the primary key, sorted by the column names given in strOrderBy. Use the given SqlConnection to make a database connection.
    ''' </summary>
    ''' <param name="dsDataSet">The DataSet to be filled.</param>
    ''' <param name="strOrderBy">Order by statement, with parameters to order by separated by commas, without the text ORDER BY, i.e. "[fldExampleID]" or "[fldExampleName] DESC, [fldExampleRate]"</param>
    ''' <param name="scConnection">The SqlConnection to be used. Make sure this is opened.</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldTransactionID As Long)
        ' Reads the row with the given ID on the caller's connection, with strOrderBy appended.
        Using e As New TraceObject
            Try
                Dim strSelect As String
                ' strOrderBy must still be a valid column list even though the filter selects by
                ' ID.
                strSelect = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] WHERE [fldTransactionID] = @fldTransactionID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cm As New SqlCommand(strSelect, scConnection)
                    cm.CommandTimeout = 60
                    cm.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                    Using da As New SqlDataAdapter(cm)
                        da.Fill(dsDataSet, "Transaction")
                    End Using
                End Using
            Catch x As System.Threading.ThreadAbortException
                e.Exception(x)
                ' A thread abort passes through unwrapped.
                Throw
            Catch x As Exception
                e.Exception(x)
                ' Any other error is wrapped with the original as InnerException.
                Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & x.Message, x)
            End Try
        End Using
    End Sub

#End Region '"Single Row Select Methods"

#End Region '"'Transaction' Table Select Methods with SqlConnection"

End Class
