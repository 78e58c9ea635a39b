' Reads rows of the PosPaymentsTransaction table through SqlClient and returns them as the typed
' dataset, data table or single data row types of this class family. The GetDataSet group opens
' and closes its own connection from modGlobals.g_strConnectionString, while the GetDataRow and
' GetDataTable groups run on a connection the caller supplies and leave that connection's lifetime
' to the caller. Filters come either from a primary-key Guid or from a list of SqlParameter
' objects whose names become column names in a WHERE clause. Sort expressions pass through
' CheckOrderBy before they are appended to the SQL text. Every method runs inside a
' modPerformance.TraceObject, reports any exception to it, and rethrows the failure as an
' ApplicationException carrying the method name and the inner exception, except thread aborts,
' which pass through as themselves.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosPaymentsTransaction

#Region " Database-level functions "

#Region " Core functions "

    ' Accepts only column names, brackets, commas, dots and ASC/DESC keywords in a sort expression
    Private Shared Sub CheckOrderBy(ByVal strOrderBy As String)
        ' A Nothing sort expression skips the pattern test entirely, and the callers then
        ' substitute their default ordering; any other value, the empty string included, is tested
        ' against g_strOrderByListPattern.
        If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            ' Callers concatenate the expression into the SQL text without parameterising it, so
            ' it must pass this test first; the throw happens inside their Try blocks, so callers
            ' see this message wrapped in their own ApplicationException.
            Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        End If
    End Sub

#Region " GetDataSet methods "

    ' Returns record requested based on Primary Keys and sort order
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String _
                                          , ByVal guidTransactionGuid As System.Guid) As clsDsPosPaymentsTransaction

        ' The trace object spans the whole call, including the Return, and its Exception method is
        ' told about every failure before that failure leaves the method.
        Using performaceTrace As New modPerformance.TraceObject

            ' Assigned only inside the Try; every path that reaches the Return has filled it,
            ' because each failure leaves by a Throw.
            Dim dsReturn As clsDsPosPaymentsTransaction

            Try

                ' Validated before any SQL is built or a connection is opened, so a rejected sort
                ' order costs no round trip to the server.
                CheckOrderBy(strOrderBy)
                ' ORDER BY (SELECT NULL) is the T-SQL idiom for a syntactically complete clause
                ' that imposes no real ordering, used when no sort is given; for example,
                ' strOrderBy "[TransactionTimestamp] DESC" makes the query end "WHERE
                ' [TransactionGuid] = @TransactionGuid ORDER BY [TransactionTimestamp] DESC".
                Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' This method owns its connection: it is created from the global connection string
                ' and disposed by the Using block even when Fill throws.
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' CommandTimeout is in seconds, so a query running longer than a minute
                        ' fails with a SqlException, which the general catch below wraps.
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the parameter type from the Guid, which gives a
                        ' uniqueidentifier parameter compared against the key column.
                        scCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsReturn = New clsDsPosPaymentsTransaction
                            ' Rows go into the dataset's table named PosPaymentsTransaction; when
                            ' no row matches the key, the dataset is still returned with that
                            ' table empty, not Nothing.
                            sdaAdapter.Fill(dsReturn, "PosPaymentsTransaction")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch x As System.Threading.ThreadAbortException

                ' Caught separately so that a thread abort is recorded but rethrown as itself
                ' rather than wrapped; wrapping it would hide its type from callers, and the
                ' runtime re-raises it at the end of the catch anyway.
                performaceTrace.Exception(x)
                Throw

            Catch x As Exception

                performaceTrace.Exception(x)
                ' The original exception is kept as InnerException and its message is appended
                ' after the method prefix, so a timeout, for instance, reads as the prefix
                ' followed by the SqlClient timeout text.
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & x.Message, x)

            End Try

            Return dsReturn

        End Using

    End Function


    ' Returns record requested based on Primary Keys
    Friend Shared Function GetRecord(ByVal guidTransactionGuid As System.Guid) As clsDsPosPaymentsTransaction

        ' Same connection, timeout and error handling as GetDataSetSort, but with no ORDER BY
        ' clause and no sort check.
        Using performaceTrace As New modPerformance.TraceObject

            Dim dsReturn As clsDsPosPaymentsTransaction

            Try

                Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid"
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsReturn = New clsDsPosPaymentsTransaction
                            ' A missing key yields a dataset whose table has no rows, so callers
                            ' must test the row count rather than test for Nothing.
                            sdaAdapter.Fill(dsReturn, "PosPaymentsTransaction")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch x As System.Threading.ThreadAbortException

                performaceTrace.Exception(x)
                Throw

            Catch x As Exception

                performaceTrace.Exception(x)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetRecord: Error retrieving data from table ""PosPaymentsTransaction"": " & x.Message, x)

            End Try

            Return dsReturn

        End Using

    End Function


    ' Returns record requested based on User-selected query string
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsPosPaymentsTransaction
        ' Based on monMyGeneration's GetDataSet method using User-selected query

        Using performaceTrace As New modPerformance.TraceObject

            Dim dsReturn As clsDsPosPaymentsTransaction

            Try

                Dim aspParam As SqlParameter
                ' Collects one condition per parameter, each of the form "[name] = @name", so
                ' parameter names must match column names of PosPaymentsTransaction exactly.
                Dim astrParams As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
                ' ParamArray gives an empty array when called with no arguments; the loop then
                ' adds nothing, and the query returns the whole table.
                For Each aspParam In aspParams
                    ' This exception is raised inside the Try, so the caller receives it wrapped
                    ' by the general catch below, with this text after the GetRecord prefix.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name, so "@TransactionSaleID" becomes
                    ' "[TransactionSaleID] = @TransactionSaleID"; the name is spliced into the SQL
                    ' text, while only the value travels as a parameter.
                    astrParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next
                If astrParams.Count > 0 Then
                    ' Conditions are joined with AND, so parameters @TransactionSaleID and
                    ' @TransactionReversed give " WHERE [TransactionSaleID] = @TransactionSaleID
                    ' AND [TransactionReversed] = @TransactionReversed"; the leading space
                    ' separates the clause from the table name.
                    strSQL += " WHERE " & Join(astrParams.ToArray, " AND ")
                End If
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The caller's own SqlParameter objects are attached to this command, so
                        ' their values and declared types are used as given; SqlClient will not
                        ' add a parameter already held by a different command's collection, so
                        ' reusing the same instances elsewhere can fail.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsReturn = New clsDsPosPaymentsTransaction
                            ' Fills the dataset's table with every matching row; unlike the
                            ' GetDataRow methods, all matches are kept.
                            sdaAdapter.Fill(dsReturn, "PosPaymentsTransaction")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch x As System.Threading.ThreadAbortException

                performaceTrace.Exception(x)
                Throw

            Catch x As Exception

                performaceTrace.Exception(x)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetRecord: Error retrieving data from table ""PosPaymentsTransaction"": " & x.Message, x)

            End Try

            Return dsReturn

        End Using

    End Function


    ' Returns record requested based on User-selected query string
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsPosPaymentsTransaction
        ' Based on monMyGeneration's GetDataSet method using User-selected query

        Using performaceTrace As New modPerformance.TraceObject

            Dim dsReturn As clsDsPosPaymentsTransaction

            Try

                Dim aspParam As SqlParameter
                Dim astrParams As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
                ' Same clause building as GetRecord, except that the operator depends on the
                ' runtime type of each parameter's Value.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ElseIf TypeOf aspParam.Value Is String Then
                        astrParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        ' Numbers, Guids, dates, booleans, DBNull.Value and a Nothing value all
                        ' land here, because TypeOf ... Is String is False for each of them.
                        astrParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If astrParams.Count > 0 Then
                    strSQL += " WHERE " & Join(astrParams.ToArray, " AND ")
                End If
                Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsReturn = New clsDsPosPaymentsTransaction
                            sdaAdapter.Fill(dsReturn, "PosPaymentsTransaction")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch x As System.Threading.ThreadAbortException

                performaceTrace.Exception(x)
                Throw

            Catch x As Exception

                performaceTrace.Exception(x)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetRecord: Error retrieving data from table ""PosPaymentsTransaction"": " & x.Message, x)

            End Try

            Return dsReturn

        End Using

    End Function


#End Region

#Region " GetDataRow methods "

    ' Returns record requested based on DB connection
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrPosPaymentsTransaction
        ' Based on monMyDataGeneration's GetDataTable method

        Using performaceTrace As New modPerformance.TraceObject

            ' Starts as Nothing so that an empty result yields Nothing rather than a row; callers
            ' must check for Nothing before using it.
            Dim drReturn As clsDrPosPaymentsTransaction = Nothing

            Try

                Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
                ' The connection belongs to the caller and is neither opened, closed nor disposed
                ' here; Fill opens a closed connection for the duration of the query and closes it
                ' again, and leaves an already open connection open.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dt As New clsDtPosPaymentsTransaction
                            sdaAdapter.Fill(dt)
                            ' With no WHERE and no ORDER BY, the row returned is the first one the
                            ' server sends from the whole table, and every other row is read and
                            ' then discarded.
                            If dt.Rows.Count > 0 Then drReturn = CType(dt.Rows(0), clsDrPosPaymentsTransaction)
                        End Using
                    End Using
                End Using

            Catch x As System.Threading.ThreadAbortException

                performaceTrace.Exception(x)
                Throw

            Catch x As Exception

                performaceTrace.Exception(x)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataRow: Error retrieving data from table ""PosPaymentsTransaction"": " & x.Message, x)

            End Try

            Return drReturn

        End Using

    End Function


    ' Returns record requested based on User-selected query string
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection _
                                      , ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDrPosPaymentsTransaction
        ' Based on monMyDataGeneration's GetDataTable method

        Using performaceTrace As New modPerformance.TraceObject

            Dim drReturn As clsDrPosPaymentsTransaction = Nothing

            Try

                Dim aspParam As SqlParameter
                Dim astrParams As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
                ' Builds the same equality WHERE clause as GetRecord; with no parameters, it falls
                ' back to the first row of the whole table, as in the overload above.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    astrParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next
                If astrParams.Count > 0 Then
                    strSQL += " WHERE " & Join(astrParams.ToArray, " AND ")
                End If
                ' Runs on the caller's connection, so if that connection has a pending local
                ' SqlTransaction, SqlClient rejects this command, because it sets no Transaction.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dt As New clsDtPosPaymentsTransaction
                            sdaAdapter.Fill(dt)
                            ' When several rows match, only the first in server order is returned,
                            ' since the query has no ORDER BY.
                            If dt.Rows.Count > 0 Then drReturn = CType(dt.Rows(0), clsDrPosPaymentsTransaction)
                        End Using
                    End Using
                End Using

            Catch x As System.Threading.ThreadAbortException

                performaceTrace.Exception(x)
                Throw

            Catch x As Exception

                performaceTrace.Exception(x)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataRow: Error retrieving data from table ""PosPaymentsTransaction"": " & x.Message, x)

            End Try

            Return drReturn

        End Using

    End Function


    ' Returns record requested based on User-selected query string
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection _
                                          , ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDrPosPaymentsTransaction
        ' Based on monMyDataGeneration's GetDataTable method

        Using performaceTrace As New modPerformance.TraceObject

            Dim drReturn As clsDrPosPaymentsTransaction = Nothing

            Try

                Dim aspParam As SqlParameter
                Dim astrParams As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
                ' Same rule as GetRecordLike, LIKE for string values and equals for everything
                ' else, applied on the caller's connection.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ElseIf TypeOf aspParam.Value Is String Then
                        astrParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If astrParams.Count > 0 Then
                    strSQL += " WHERE " & Join(astrParams.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dt As New clsDtPosPaymentsTransaction
                            sdaAdapter.Fill(dt)
                            ' A pattern such as "%" on a string column matches every non-null
                            ' value, so the first such row would be returned; no match gives
                            ' Nothing.
                            If dt.Rows.Count > 0 Then drReturn = CType(dt.Rows(0), clsDrPosPaymentsTransaction)
                        End Using
                    End Using
                End Using

            Catch x As System.Threading.ThreadAbortException

                performaceTrace.Exception(x)
                Throw

            Catch x As Exception

                performaceTrace.Exception(x)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataRow: Error retrieving data from table ""PosPaymentsTransaction"": " & x.Message, x)

            End Try

            Return drReturn

        End Using

    End Function


    ' Returns record requested based on DB connection and Primary Keys
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection _
                                      , ByVal guidTransactionGuid As System.Guid) As clsDrPosPaymentsTransaction
        ' Based on monMyDataGeneration's GetDataTable method

        Using performaceTrace As New modPerformance.TraceObject

            Dim drReturn As clsDrPosPaymentsTransaction = Nothing

            Try

                Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Unlike the ParamArray overloads, the key is bound under a fixed parameter
                    ' name, so no caller-supplied name reaches the SQL text.
                    scCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dt As New clsDtPosPaymentsTransaction
                            sdaAdapter.Fill(dt)
                            ' Returns Nothing when no row has this key; otherwise it returns the
                            ' first matching row.
                            If dt.Rows.Count > 0 Then drReturn = CType(dt.Rows(0), clsDrPosPaymentsTransaction)
                        End Using
                    End Using
                End Using

            Catch x As System.Threading.ThreadAbortException

                performaceTrace.Exception(x)
                Throw

            Catch x As Exception

                performaceTrace.Exception(x)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataRow: Error retrieving data from table ""PosPaymentsTransaction"": " & x.Message, x)

            End Try

            Return drReturn

        End Using

    End Function

#End Region

#Region " GetDataTable methods "

    ' Returns records requested based on DB connection
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPosPaymentsTransaction

        ' Reads the whole table into a new typed table on the caller's connection, in whatever
        ' order the server returns.
        Using performaceTrace As New modPerformance.TraceObject

            Dim dtReturn As clsDtPosPaymentsTransaction

            Try

                Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' An empty PosPaymentsTransaction table yields an empty instance rather
                        ' than Nothing; unlike in the GetDataRow methods, this table is not
                        ' disposed here, so the caller takes ownership of it.
                        dtReturn = New clsDtPosPaymentsTransaction
                        sdaAdapter.Fill(dtReturn)
                    End Using
                End Using

            Catch x As System.Threading.ThreadAbortException

                performaceTrace.Exception(x)
                Throw

            Catch x As Exception

                performaceTrace.Exception(x)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & x.Message, x)

            End Try

            Return dtReturn

        End Using

    End Function


    ' Returns records requested based on DB connection and sort order
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String _
                                            , ByVal scConnection As SqlConnection) As clsDtPosPaymentsTransaction

        Using performaceTrace As New modPerformance.TraceObject

            Dim dtReturn As clsDtPosPaymentsTransaction

            Try

                CheckOrderBy(strOrderBy)
                ' A null or empty strOrderBy falls back to (SELECT NULL), giving the same result
                ' as GetDataTable without a sort; a value such as "[TransactionAmount] DESC,
                ' [TransactionTimestamp]" is appended verbatim.
                Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtReturn = New clsDtPosPaymentsTransaction
                        sdaAdapter.Fill(dtReturn)
                    End Using
                End Using

            Catch x As System.Threading.ThreadAbortException

                performaceTrace.Exception(x)
                Throw

            Catch x As Exception

                performaceTrace.Exception(x)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & x.Message, x)

            End Try

            Return dtReturn

        End Using

    End Function


    ' Returns records requested based on DB connection and User-selected query string
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection _
                                        , ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtPosPaymentsTransaction

        Using performaceTrace As New modPerformance.TraceObject

            Dim dtReturn As clsDtPosPaymentsTransaction

            Try

                Dim aspParam As SqlParameter
                Dim astrParams As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
                ' Same equality clause building as GetRecord, but all matching rows come back in a
                ' table on the caller's connection rather than in a dataset on a new connection.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    astrParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next
                If astrParams.Count > 0 Then
                    strSQL += " WHERE " & Join(astrParams.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtReturn = New clsDtPosPaymentsTransaction
                        sdaAdapter.Fill(dtReturn)
                    End Using
                End Using

            Catch x As System.Threading.ThreadAbortException

                performaceTrace.Exception(x)
                Throw

            Catch x As Exception

                performaceTrace.Exception(x)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & x.Message, x)

            End Try

            Return dtReturn

        End Using

    End Function


    ' Returns records requested based on DB connection, User-selected query string and sort order
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String _
                                            , ByVal scConnection As SqlConnection _
                                            , ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtPosPaymentsTransaction

        Using performaceTrace As New modPerformance.TraceObject

            Dim dtReturn As clsDtPosPaymentsTransaction

            Try

                Dim aspParam As SqlParameter
                Dim astrParams As New System.Collections.Generic.List(Of String)
                Dim strSQL As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    astrParams.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next
                If astrParams.Count > 0 Then
                    strSQL += " WHERE " & Join(astrParams.ToArray, " AND ")
                End If
                ' The sort check comes after the WHERE clause is built, so a bad parameter name is
                ' reported before a bad sort expression; both are raised before any command is
                ' created.
                CheckOrderBy(strOrderBy)
                ' ORDER BY must follow WHERE in T-SQL, so it is appended last; for
                ' @TransactionSaleID with strOrderBy "[TransactionTimestamp]", the query ends "
                ' WHERE [TransactionSaleID] = @TransactionSaleID ORDER BY [TransactionTimestamp]".
                strSQL += " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtReturn = New clsDtPosPaymentsTransaction
                        sdaAdapter.Fill(dtReturn)
                    End Using
                End Using

            Catch x As System.Threading.ThreadAbortException

                performaceTrace.Exception(x)
                Throw

            Catch x As Exception

                performaceTrace.Exception(x)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & x.Message, x)

            End Try

            Return dtReturn

        End Using

    End Function

#End Region

#End Region

#End Region

End Class
