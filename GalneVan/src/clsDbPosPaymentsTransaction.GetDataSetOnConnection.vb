' Reads rows of the PosPaymentsTransaction table over a SqlConnection the caller supplies, and
' returns them as a typed clsDtPosPaymentsTransaction table or a typed clsDsPosPaymentsTransaction
' dataset. Every function selects the same thirteen columns and narrows the rows in one of three
' ways: not at all, by a single TransactionGuid key, or by a WHERE clause built from the names of
' the SqlParameter objects passed in. The Like variants switch string-valued parameters from = to
' LIKE, and the Sort variants add an ORDER BY. Each call runs a new SqlCommand with a 60-second
' timeout through a SqlDataAdapter and logs any exception through a TraceObject. It then wraps
' that exception in an ApplicationException unless it is a ThreadAbortException. The functions
' keep no shared fields, so they can be called in any order.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPaymentsTransaction

    ''' <summary>
    ''' Returns a typed table of the rows whose columns match every supplied parameter, with String
    ''' values compared by LIKE and all others by equality; with no parameters it returns the whole
    ''' table. Parameter names double as column names, so each name must be '@' followed by a column
    ''' of PosPaymentsTransaction.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPaymentsTransaction
        ' The TraceObject is disposed when the function returns or throws; both catch blocks hand
        ' it the exception first.
        Using oTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim sparam As SqlParameter
                Dim lstWhere As New List(Of String)
                ' Fill matches result columns to the typed table's columns by name; under the
                ' adapter's default MissingSchemaAction, a name the table lacks is added as a new
                ' column rather than rejected.
                strSQL = "SELECT [TransactionGuid], " &
                    "[TransactionSaleID], " &
                    "[TransactionPaymentID], " &
                    "[TransactionAmount], " &
                    "[TransactionAmount2], " &
                    "[TransactonReceipt], " &
                    "[TransactionRef], " &
                    "[TransactionAuthNo], " &
                    "[TransactionTimestamp], " &
                    "[TransactionReversed], " &
                    "[TransactionReversal], " &
                    "[TransactionReversalOf], " &
                    "[TransactionAmountRounded] " &
                    "FROM [PosPaymentsTransaction]"
                ' Each parameter becomes one condition, and its name without the '@' is the column
                ' it filters, so one name decides both the bound variable and the column.
                For Each sparam In aspParams
                    ' This check runs inside the Try, so a badly named parameter reaches the
                    ' caller through the general catch below as an ApplicationException whose
                    ' message starts with the retrieval-error prefix.
                    If Not sparam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sparam.ParameterName)
                    ' Only the runtime type of Value is tested, not SqlDbType: a String selects
                    ' LIKE, while DBNull, numbers, Guids and dates fall through to equality.
                    If TypeOf sparam.Value Is String Then
                        ' Example: '@TransactionRef' holding 'AB%' yields [TransactionRef] LIKE
                        ' @TransactionRef and matches refs starting with AB; wildcards must be in
                        ' the value itself, since none are added here.
                        lstWhere.Add("[" & sparam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sparam.ParameterName)
                    Else
                        ' Example: '@TransactionSaleID' holding an Integer yields
                        ' [TransactionSaleID] = @TransactionSaleID.
                        lstWhere.Add("[" & sparam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sparam.ParameterName)
                    End If
                Next
                ' With an empty ParamArray no WHERE is added and every row of the table is
                ' returned.
                If lstWhere.Count > 0 Then
                    ' Conditions are joined by AND only. For example, '@TransactionSaleID' plus
                    ' '@TransactionRef' gives WHERE [TransactionSaleID] = @TransactionSaleID AND
                    ' [TransactionRef] LIKE @TransactionRef.
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' The connection is used as given: SqlDataAdapter.Fill opens it if it is closed
                ' and closes it again afterwards, but leaves an already open connection open.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' A query running past 60 seconds raises a SqlException, which the general
                    ' catch wraps like any other failure.
                    scCommand.CommandTimeout = 60
                    ' The same parameter objects that produced the WHERE text are bound here, so
                    ' names in the SQL and in the collection agree. A SqlParameter still held by
                    ' another command's collection is rejected with an ArgumentException.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' The result is created before Fill so that Fill loads straight into it;
                        ' it reaches the caller only if Fill completes, since any failure leaves
                        ' through the catch blocks.
                        GetDataTableLike = New clsDtPosPaymentsTransaction
                        ' The cast selects the DataTable overload of Fill; a query matching
                        ' nothing leaves the table with zero rows rather than Nothing.
                        sdaAdapter.Fill(CType(GetDataTableLike, DataTable))
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is logged and then rethrown as is, so that the general catch
                ' below does not turn it into an ApplicationException.
                oTrace.Exception(ex)
                ' Throw with no operand keeps the original stack trace.
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                ' Every other failure, including the '@' check, SQL errors and timeouts, is logged
                ' and rethrown as an ApplicationException that keeps the original as
                ' InnerException and appends its message.
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters exactly as GetDataTableLike does, then sorts by strOrderBy; Nothing or an empty
    ''' string gives rows in no guaranteed order.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPaymentsTransaction
        Using oTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim sparam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [TransactionGuid], " &
                    "[TransactionSaleID], " &
                    "[TransactionPaymentID], " &
                    "[TransactionAmount], " &
                    "[TransactionAmount2], " &
                    "[TransactonReceipt], " &
                    "[TransactionRef], " &
                    "[TransactionAuthNo], " &
                    "[TransactionTimestamp], " &
                    "[TransactionReversed], " &
                    "[TransactionReversal], " &
                    "[TransactionReversalOf], " &
                    "[TransactionAmountRounded] " &
                    "FROM [PosPaymentsTransaction]"
                ' Builds the same WHERE clause as GetDataTableLike: String values use LIKE, others
                ' use =, and the conditions are joined with AND.
                For Each sparam In aspParams
                    If Not sparam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sparam.ParameterName)
                    If TypeOf sparam.Value Is String Then
                        lstWhere.Add("[" & sparam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sparam.ParameterName)
                    Else
                        lstWhere.Add("[" & sparam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sparam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' strOrderBy is appended as raw SQL text, not as a parameter, so it must be a
                ' valid ORDER BY list such as "[TransactionTimestamp] DESC".
                ' It must come
                ' after the WHERE clause.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataTableLikeSort = New clsDtPosPaymentsTransaction
                        ' Fill adds rows in the order the server returns them, so the ORDER BY
                        ' decides the row order of the returned table.
                        sdaAdapter.Fill(CType(GetDataTableLikeSort, DataTable))
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the typed table of rows whose TransactionGuid equals the given value; the key is
    ''' bound as a parameter, not spliced into the SQL text.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal guidTransactionGuid As Guid) As clsDtPosPaymentsTransaction
        Using oTrace As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [TransactionGuid], " &
                    "[TransactionSaleID], " &
                    "[TransactionPaymentID], " &
                    "[TransactionAmount], " &
                    "[TransactionAmount2], " &
                    "[TransactonReceipt], " &
                    "[TransactionRef], " &
                    "[TransactionAuthNo], " &
                    "[TransactionTimestamp], " &
                    "[TransactionReversed], " &
                    "[TransactionReversal], " &
                    "[TransactionReversalOf], " &
                    "[TransactionAmountRounded] " &
                    "FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers SqlDbType.UniqueIdentifier from the Guid value.
                    scCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataTable = New clsDtPosPaymentsTransaction
                        ' No row count is checked: an unknown key gives an empty table, so callers
                        ' must test Rows.Count.
                        sdaAdapter.Fill(CType(GetDataTable, DataTable))
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' The key lookup of GetDataTable with an ORDER BY added; the sort only changes anything when
    ''' the key matches more than one row.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidTransactionGuid As Guid) As clsDtPosPaymentsTransaction
        Using oTrace As New TraceObject
            Try
                Dim strSQL As String
                ' When strOrderBy is Nothing or empty, ORDER BY (SELECT NULL) keeps the statement
                ' valid. ORDER BY needs an expression, a bare literal constant is refused there,
                ' and a subquery returning NULL imposes no order.
                strSQL = "SELECT [TransactionGuid], " &
                    "[TransactionSaleID], " &
                    "[TransactionPaymentID], " &
                    "[TransactionAmount], " &
                    "[TransactionAmount2], " &
                    "[TransactonReceipt], " &
                    "[TransactionRef], " &
                    "[TransactionAuthNo], " &
                    "[TransactionTimestamp], " &
                    "[TransactionReversed], " &
                    "[TransactionReversal], " &
                    "[TransactionReversalOf], " &
                    "[TransactionAmountRounded] " &
                    "FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataTableSort = New clsDtPosPaymentsTransaction
                        sdaAdapter.Fill(CType(GetDataTableSort, DataTable))
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Returns every row of the table, unfiltered, inside a new typed dataset.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsPosPaymentsTransaction
        Using oTrace As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [TransactionGuid], " &
                    "[TransactionSaleID], " &
                    "[TransactionPaymentID], " &
                    "[TransactionAmount], " &
                    "[TransactionAmount2], " &
                    "[TransactonReceipt], " &
                    "[TransactionRef], " &
                    "[TransactionAuthNo], " &
                    "[TransactionTimestamp], " &
                    "[TransactionReversed], " &
                    "[TransactionReversal], " &
                    "[TransactionReversalOf], " &
                    "[TransactionAmountRounded] " &
                    "FROM [PosPaymentsTransaction]"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataSet = New clsDsPosPaymentsTransaction
                        ' This Fill overload loads the rows into the dataset table named
                        ' PosPaymentsTransaction and creates that table if the dataset has none,
                        ' so callers read the rows through that name.
                        sdaAdapter.Fill(CType(GetDataSet, DataSet), "PosPaymentsTransaction")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' The whole-table read of GetDataSet(scConnection), sorted by strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsPosPaymentsTransaction
        Using oTrace As New TraceObject
            Try
                Dim strSQL As String
                ' With no WHERE clause, ORDER BY follows FROM directly; an empty strOrderBy falls
                ' back to (SELECT NULL).
                strSQL = "SELECT [TransactionGuid], " &
                    "[TransactionSaleID], " &
                    "[TransactionPaymentID], " &
                    "[TransactionAmount], " &
                    "[TransactionAmount2], " &
                    "[TransactonReceipt], " &
                    "[TransactionRef], " &
                    "[TransactionAuthNo], " &
                    "[TransactionTimestamp], " &
                    "[TransactionReversed], " &
                    "[TransactionReversal], " &
                    "[TransactionReversalOf], " &
                    "[TransactionAmountRounded] " &
                    "FROM [PosPaymentsTransaction] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataSetSort = New clsDsPosPaymentsTransaction
                        sdaAdapter.Fill(CType(GetDataSetSort, DataSet), "PosPaymentsTransaction")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Unlike the Like variants, every parameter here, strings included, becomes an equality test,
    ''' so '%' and '_' in a string value are matched as literal characters.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPaymentsTransaction
        Using oTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim sparam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [TransactionGuid], " &
                    "[TransactionSaleID], " &
                    "[TransactionPaymentID], " &
                    "[TransactionAmount], " &
                    "[TransactionAmount2], " &
                    "[TransactonReceipt], " &
                    "[TransactionRef], " &
                    "[TransactionAuthNo], " &
                    "[TransactionTimestamp], " &
                    "[TransactionReversed], " &
                    "[TransactionReversal], " &
                    "[TransactionReversalOf], " &
                    "[TransactionAmountRounded] " &
                    "FROM [PosPaymentsTransaction]"
                For Each sparam In aspParams
                    If Not sparam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sparam.ParameterName)
                    ' Example: '@TransactionRef' holding 'AB%' yields [TransactionRef] =
                    ' @TransactionRef and finds only refs equal to the exact text AB%.
                    lstWhere.Add("[" & sparam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sparam.ParameterName)
                Next
                ' No parameters means no WHERE clause, and the dataset receives the whole table.
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataSet = New clsDsPosPaymentsTransaction
                        sdaAdapter.Fill(CType(GetDataSet, DataSet), "PosPaymentsTransaction")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' The equality filter of the parameterised GetDataSet, followed by an ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPaymentsTransaction
        Using oTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim sparam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [TransactionGuid], " &
                    "[TransactionSaleID], " &
                    "[TransactionPaymentID], " &
                    "[TransactionAmount], " &
                    "[TransactionAmount2], " &
                    "[TransactonReceipt], " &
                    "[TransactionRef], " &
                    "[TransactionAuthNo], " &
                    "[TransactionTimestamp], " &
                    "[TransactionReversed], " &
                    "[TransactionReversal], " &
                    "[TransactionReversalOf], " &
                    "[TransactionAmountRounded] " &
                    "FROM [PosPaymentsTransaction]"
                For Each sparam In aspParams
                    If Not sparam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sparam.ParameterName)
                    lstWhere.Add("[" & sparam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sparam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' The ORDER BY goes after the optional WHERE, so the statement reads FROM, then
                ' WHERE, then ORDER BY whether or not parameters were given.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataSetSort = New clsDsPosPaymentsTransaction
                        sdaAdapter.Fill(CType(GetDataSetSort, DataSet), "PosPaymentsTransaction")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' The dataset form of GetDataTableLike: same LIKE-or-equality filter, with rows loaded into
    ''' the dataset's PosPaymentsTransaction table.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPaymentsTransaction
        Using oTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim sparam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [TransactionGuid], " &
                    "[TransactionSaleID], " &
                    "[TransactionPaymentID], " &
                    "[TransactionAmount], " &
                    "[TransactionAmount2], " &
                    "[TransactonReceipt], " &
                    "[TransactionRef], " &
                    "[TransactionAuthNo], " &
                    "[TransactionTimestamp], " &
                    "[TransactionReversed], " &
                    "[TransactionReversal], " &
                    "[TransactionReversalOf], " &
                    "[TransactionAmountRounded] " &
                    "FROM [PosPaymentsTransaction]"
                For Each sparam In aspParams
                    If Not sparam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sparam.ParameterName)
                    ' As in the table variant, the choice rests only on the runtime type of Value;
                    ' a String held in a parameter meant for a non-text column still produces
                    ' LIKE.
                    If TypeOf sparam.Value Is String Then
                        lstWhere.Add("[" & sparam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sparam.ParameterName)
                    Else
                        lstWhere.Add("[" & sparam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sparam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataSetLike = New clsDsPosPaymentsTransaction
                        sdaAdapter.Fill(CType(GetDataSetLike, DataSet), "PosPaymentsTransaction")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE-or-equality filter of GetDataSetLike with the ORDER BY handling of the
    ''' Sort variants.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPaymentsTransaction
        Using oTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim sparam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSQL = "SELECT [TransactionGuid], " &
                    "[TransactionSaleID], " &
                    "[TransactionPaymentID], " &
                    "[TransactionAmount], " &
                    "[TransactionAmount2], " &
                    "[TransactonReceipt], " &
                    "[TransactionRef], " &
                    "[TransactionAuthNo], " &
                    "[TransactionTimestamp], " &
                    "[TransactionReversed], " &
                    "[TransactionReversal], " &
                    "[TransactionReversalOf], " &
                    "[TransactionAmountRounded] " &
                    "FROM [PosPaymentsTransaction]"
                For Each sparam In aspParams
                    If Not sparam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sparam.ParameterName)
                    If TypeOf sparam.Value Is String Then
                        lstWhere.Add("[" & sparam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sparam.ParameterName)
                    Else
                        lstWhere.Add("[" & sparam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sparam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' Example: strOrderBy 'TransactionTimestamp DESC' with one integer parameter
                ' '@TransactionSaleID' gives FROM [PosPaymentsTransaction] WHERE
                ' [TransactionSaleID] = @TransactionSaleID ORDER BY TransactionTimestamp DESC.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataSetLikeSort = New clsDsPosPaymentsTransaction
                        sdaAdapter.Fill(CType(GetDataSetLikeSort, DataSet), "PosPaymentsTransaction")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' The dataset form of the key lookup: the returned dataset's PosPaymentsTransaction table
    ''' holds the matching rows, or none.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal guidTransactionGuid As Guid) As clsDsPosPaymentsTransaction
        Using oTrace As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [TransactionGuid], " &
                    "[TransactionSaleID], " &
                    "[TransactionPaymentID], " &
                    "[TransactionAmount], " &
                    "[TransactionAmount2], " &
                    "[TransactonReceipt], " &
                    "[TransactionRef], " &
                    "[TransactionAuthNo], " &
                    "[TransactionTimestamp], " &
                    "[TransactionReversed], " &
                    "[TransactionReversal], " &
                    "[TransactionReversalOf], " &
                    "[TransactionAmountRounded] " &
                    "FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataSet = New clsDsPosPaymentsTransaction
                        sdaAdapter.Fill(CType(GetDataSet, DataSet), "PosPaymentsTransaction")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidTransactionGuid As Guid) As clsDsPosPaymentsTransaction
        Using oTrace As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [TransactionGuid], " &
                    "[TransactionSaleID], " &
                    "[TransactionPaymentID], " &
                    "[TransactionAmount], " &
                    "[TransactionAmount2], " &
                    "[TransactonReceipt], " &
                    "[TransactionRef], " &
                    "[TransactionAuthNo], " &
                    "[TransactionTimestamp], " &
                    "[TransactionReversed], " &
                    "[TransactionReversal], " &
                    "[TransactionReversalOf], " &
                    "[TransactionAmountRounded] " &
                    "FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetDataSetSort = New clsDsPosPaymentsTransaction
                        sdaAdapter.Fill(CType(GetDataSetSort, DataSet), "PosPaymentsTransaction")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get a clsDsPosPaymentsTransaction with a single record found in table "PosPaymentsTransaction" by [TransactionGuid].
    ''' </summary>
    ''' <param name="scConnection">SqlConnection object to execute the query against.</param>
    ''' <param name="guidTransactionGuid">Value for column "TransactionGuid". Must be a unique and not NULL.</param>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal guidTransactionGuid As Guid) As clsDsPosPaymentsTransaction
        ' Runs the same key query as GetDataSet(scConnection, guidTransactionGuid) and differs
        ' only in the method name in its error text. Nothing here checks the row count, so a
        ' single row depends on the key values being unique, and a missing key yields an empty
        ' table.
        Using oTrace As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [TransactionGuid], " &
                    "[TransactionSaleID], " &
                    "[TransactionPaymentID], " &
                    "[TransactionAmount], " &
                    "[TransactionAmount2], " &
                    "[TransactonReceipt], " &
                    "[TransactionRef], " &
                    "[TransactionAuthNo], " &
                    "[TransactionTimestamp], " &
                    "[TransactionReversed], " &
                    "[TransactionReversal], " &
                    "[TransactionReversalOf], " &
                    "[TransactionAmountRounded] " &
                    "FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid"
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The Guid is always bound, so the query shape never changes between calls.
                    scCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        GetRecord = New clsDsPosPaymentsTransaction
                        ' Rows land in the dataset table named PosPaymentsTransaction, the same
                        ' name the other dataset functions fill.
                        sdaAdapter.Fill(CType(GetRecord, DataSet), "PosPaymentsTransaction")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                oTrace.Exception(ex)
                Throw
            Catch ex As Exception
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetRecord: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function


End Class
