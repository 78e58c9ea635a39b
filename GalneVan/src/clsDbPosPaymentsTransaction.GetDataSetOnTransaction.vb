' Reads rows from the PosPaymentsTransaction table over a connection and transaction that the
' caller supplies, and returns them as a typed table (clsDtPosPaymentsTransaction) or a typed data
' set (clsDsPosPaymentsTransaction). The overloads differ in two ways: the filter they apply, and
' whether they add an ORDER BY. The filter is either none, a single TransactionGuid, or a list of
' SqlParameters whose names double as column names. Every method builds its SQL text, runs it
' through a SqlCommand and a SqlDataAdapter with a 60-second timeout, and returns a freshly filled
' object. Failures are reported to a modPerformance.TraceObject and then rethrown. The methods
' share no state, so each call stands alone, and the caller keeps ownership of the connection and
' the transaction.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPaymentsTransaction

    ''' <summary>
    ''' Returns the matching rows as a typed table. Each parameter becomes a WHERE condition: string
    ''' values are matched with LIKE and all other values with equality. The conditions are followed
    ''' by an ORDER BY built from strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPaymentsTransaction
        ' The trace object wraps the whole Try, including both Catch blocks, so it is still alive
        ' when trace.Exception records a failure. It is disposed only after any rethrow has left
        ' the block.
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim strWhereFields As New List(Of String)
                ' Every query in this class selects the same 13 columns in the same order. Fill
                ' matches result columns to the typed table's columns by name, so the bracketed
                ' names here, including TransactonReceipt, must stay exactly as they appear in the
                ' table.
                strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
                ' An empty aspParams array leaves strWhereFields empty, so no WHERE clause is
                ' added and every row in the table is returned.
                For Each spParam As SqlParameter In aspParams
                    ' This exception is raised inside the Try, so the general Catch below wraps it
                    ' a second time in another ApplicationException. The caller sees this message
                    ' only through InnerException.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Only values whose runtime type is String get LIKE. A parameter whose Value
                    ' is Nothing, DBNull or any non-string type falls through to the equality
                    ' branch.
                    If TypeOf spParam.Value Is String Then
                        ' The parameter name, stripped of '@', is used as the column name. For
                        ' example, "@TransactionRef" with value "AB%" produces "[TransactionRef]
                        ' LIKE @TransactionRef", which matches every reference that starts with
                        ' AB. Trim removes '@' from both ends of the name.
                        strWhereFields.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' For non-string values, the condition is equality. For example,
                        ' "@TransactionSaleID" with an integer value produces "[TransactionSaleID]
                        ' = @TransactionSaleID".
                        strWhereFields.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' The conditions are joined with AND, in the order the parameters were passed. For
                ' example, two parameters give " WHERE [A] = @A AND [B] LIKE @B", so a row must
                ' satisfy every condition.
                If strWhereFields.Count > 0 Then strSql &= " WHERE " & Join(strWhereFields.ToArray, " AND ")
                ' strOrderBy is appended as given, so it must be a valid ORDER BY list
                ' such as "[TransactionTimestamp] DESC".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' Passing stTransaction makes the command run inside the caller's transaction.
                ' ADO.NET requires that transaction to belong to scConnection, and to be supplied
                ' whenever the connection has one pending.
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    ' CommandTimeout is in seconds, so a query running longer than one minute
                    ' fails. That failure reaches the general Catch.
                    scmCommand.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are attached to this command. A
                    ' parameter that already belongs to another command's collection is rejected,
                    ' so callers should pass new parameter objects on each call.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dt As New clsDtPosPaymentsTransaction
                        ' If scConnection is closed, Fill opens it and closes it again afterwards.
                        ' If it is already open, it stays open. When nothing matches, the returned
                        ' table is empty rather than Nothing.
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A ThreadAbortException is recorded and rethrown unchanged, so it is not wrapped
                ' in an ApplicationException like other errors.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Every other error is rethrown as an ApplicationException. Its message starts
                ' with the fixed prefix text, the driver's message is appended, and the original
                ' exception is kept as InnerException.
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the rows whose TransactionGuid equals guidTransactionGuid, as a typed table in
    ''' unspecified order. If no row matches, the table is empty.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidTransactionGuid As Guid) As clsDtPosPaymentsTransaction
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSql As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid"
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Guid argument, so the value is
                    ' sent as a uniqueidentifier rather than as text.
                    scmCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dt As New clsDtPosPaymentsTransaction
                        ' Fill adds rows to the new typed table directly, without going through a
                        ' table name mapping.
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same filter as GetDataTable by TransactionGuid, plus an ORDER BY taken from strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidTransactionGuid As Guid) As clsDtPosPaymentsTransaction
        Using trace As New modPerformance.TraceObject
            Try
                ' strOrderBy is concatenated into the SQL unchanged, so it must be a
                ' valid ORDER BY list.
                Dim strSql As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' This is the only parameter. The Guid comes from a typed argument and is not
                    ' concatenated into the SQL.
                    scmCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim dt As New clsDtPosPaymentsTransaction
                        sdaAdapter.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns every row of the table inside a typed data set, with no filter and no ordering.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPosPaymentsTransaction
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSql As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim ds As New clsDsPosPaymentsTransaction
                        ' The source table name "PosPaymentsTransaction" tells Fill which table in
                        ' the data set receives the rows. Without it, the rows would go to a
                        ' default-named table.
                        sdaAdapter.Fill(ds, "PosPaymentsTransaction")
                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns every row inside a typed data set, ordered by strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPosPaymentsTransaction
        Using trace As New modPerformance.TraceObject
            Try
                ' SQL Server rejects a bare constant in ORDER BY, but it accepts the subquery
                ' (SELECT NULL). That keeps the statement valid when strOrderBy is Nothing or
                ' empty; the rows then come back in no guaranteed order.
                Dim strSql As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim ds As New clsDsPosPaymentsTransaction
                        sdaAdapter.Fill(ds, "PosPaymentsTransaction")
                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the matching rows in a typed data set. Unlike the Like variants, every parameter is
    ''' compared with equality, strings included, so a value such as "AB%" matches only that literal
    ''' text.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPaymentsTransaction
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim strWhereFields As New List(Of String)
                strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' For example, "@TransactionPaymentID" produces "[TransactionPaymentID] =
                    ' @TransactionPaymentID". The parameter name must match a column of
                    ' PosPaymentsTransaction, or the server rejects the query.
                    strWhereFields.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters this overload behaves like the unfiltered GetDataSet and
                ' returns all rows.
                If strWhereFields.Count > 0 Then strSql &= " WHERE " & Join(strWhereFields.ToArray, " AND ")
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim ds As New clsDsPosPaymentsTransaction
                        sdaAdapter.Fill(ds, "PosPaymentsTransaction")
                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Equality filter as in the parameter overload of GetDataSet, followed by an ORDER BY taken
    ''' from strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPaymentsTransaction
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim strWhereFields As New List(Of String)
                strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    strWhereFields.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If strWhereFields.Count > 0 Then strSql &= " WHERE " & Join(strWhereFields.ToArray, " AND ")
                ' ORDER BY has to come after the optional WHERE clause, which is why it is
                ' appended only after the parameter loop has finished.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim ds As New clsDsPosPaymentsTransaction
                        sdaAdapter.Fill(ds, "PosPaymentsTransaction")
                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the matching rows in a typed data set, with no ordering. String parameters are
    ''' matched with LIKE, so the SQL wildcards % and _ in their values act as patterns, while all
    ''' other types use equality.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPaymentsTransaction
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim strWhereFields As New List(Of String)
                strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        ' For example, "@TransactionAuthNo" with "12_4" produces
                        ' "[TransactionAuthNo] LIKE @TransactionAuthNo", which matches any
                        ' four-character value of the form 12?4.
                        strWhereFields.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        strWhereFields.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Without parameters there is no WHERE clause, so the whole table is read.
                If strWhereFields.Count > 0 Then strSql &= " WHERE " & Join(strWhereFields.ToArray, " AND ")
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim ds As New clsDsPosPaymentsTransaction
                        sdaAdapter.Fill(ds, "PosPaymentsTransaction")
                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Pattern filter as in GetDataSetLike, plus ORDER BY with strOrderBy appended as given.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPaymentsTransaction
        ' Same trace scope, parameter checks and error wrapping as the other overloads. The only
        ' difference from GetDataSetLike is the ORDER BY appended after the conditions.
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim strWhereFields As New List(Of String)
                strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The LIKE-or-equality choice depends on each value's runtime type, so the
                    ' same column can be pattern-matched in one call and compared exactly in
                    ' another.
                    If TypeOf spParam.Value Is String Then
                        strWhereFields.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        strWhereFields.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If strWhereFields.Count > 0 Then strSql &= " WHERE " & Join(strWhereFields.ToArray, " AND ")
                ' An empty strOrderBy falls back to (SELECT NULL), so the row order is then
                ' unspecified.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' The same parameter objects used to build the WHERE text are attached here,
                    ' so each placeholder in the SQL has a matching parameter value.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim ds As New clsDsPosPaymentsTransaction
                        sdaAdapter.Fill(ds, "PosPaymentsTransaction")
                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the rows whose TransactionGuid equals guidTransactionGuid, inside a typed data set.
    ''' If nothing matches, the data set's table is empty.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidTransactionGuid As Guid) As clsDsPosPaymentsTransaction
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSql As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid"
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim ds As New clsDsPosPaymentsTransaction
                        ' The rows go into the table named PosPaymentsTransaction inside the new
                        ' data set.
                        sdaAdapter.Fill(ds, "PosPaymentsTransaction")
                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same query as the TransactionGuid overload of GetDataSet and returns a typed data
    ''' set, not a single row. Callers read the match from the PosPaymentsTransaction table and must
    ''' handle that table being empty.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidTransactionGuid As Guid) As clsDsPosPaymentsTransaction
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSql As String = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid"
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' The Guid is sent as a typed uniqueidentifier parameter, so any Guid value,
                    ' including Guid.Empty, simply filters by that value.
                    scmCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim ds As New clsDsPosPaymentsTransaction
                        ' Fill returns the number of rows added, but that count is discarded here,
                        ' so callers check the table's row count instead.
                        sdaAdapter.Fill(ds, "PosPaymentsTransaction")
                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetRecord: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a typed data set filtered by equality on each parameter, with the conditions joined
    ''' by AND. With no parameters it returns the whole table.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPaymentsTransaction
        Using trace As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim strWhereFields As New List(Of String)
                strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded] FROM [PosPaymentsTransaction]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A parameter named without a leading '@' is rejected above before any SQL is
                    ' sent. A correctly named parameter becomes "[Column] = @Column".
                    strWhereFields.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If strWhereFields.Count > 0 Then strSql &= " WHERE " & Join(strWhereFields.ToArray, " AND ")
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' The parameters are attached only after the WHERE text is complete. The names
                    ' in the SQL and in the collection come from the same objects, so they always
                    ' match.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Dim ds As New clsDsPosPaymentsTransaction
                        sdaAdapter.Fill(ds, "PosPaymentsTransaction")
                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' The wrapped message is prefixed with GetRecord, so errors from either GetRecord
                ' overload can be told apart from GetDataSet errors in logs.
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetRecord: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
