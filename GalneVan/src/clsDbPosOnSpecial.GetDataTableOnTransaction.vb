' Reads rows of the PosOnSpecial table into a typed dataset, a typed data table, or a single typed
' row. Every method builds one SELECT over the same seven columns and runs it through its own
' SqlCommand and SqlDataAdapter with a 60-second timeout. Some add a fixed [ID] filter, a WHERE
' clause built from caller-supplied parameters, or an ORDER BY. The dataset readers use the
' connection alone, while the row and table readers also take a SqlTransaction so they can run on
' a connection with a pending transaction. No state is kept between calls: each call wraps its
' work in a TraceObject, rethrows ThreadAbortException unchanged and wraps any other failure in an
' ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosOnSpecial

#Region " Data Read - Data Set "

    ''' <summary>Retrieves data from the PosOnSpecial table and loads into a clsDsPosOnSpecial dataset object.</summary>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection object</param>
    ''' <param name="intID">Value for the ID column</param>
    ''' <returns>clsDsPosOnSpecial object</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal intID As Int32) As clsDsPosOnSpecial
        ' The TraceObject spans the whole call, and Using disposes it on every exit: after a
        ' normal Return and after either Catch block rethrows. Each Catch hands it the exception
        ' before rethrowing.
        Using objPerformance As New TraceObject()
            Try
                ' The query filters on [ID] only. An intID with no match still returns a dataset,
                ' whose PosOnSpecial table simply holds zero rows.
                Dim strSQL As String = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
                    "FROM [PosOnSpecial] WHERE [ID] = @ID"

                ' No transaction is set on this command, so SqlClient refuses to run it on a
                ' connection that has a pending SqlTransaction. Code inside a transaction has to
                ' use the GetDataRow or GetDataTable overloads that accept one.
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Int32 argument, so @ID is sent as
                    ' an int parameter. For example, intID = 42 is compared as WHERE [ID] = @ID
                    ' with @ID = 42, and no value text is spliced into the statement.
                    cmdSelect.Parameters.AddWithValue("@ID", intID)

                    ' Fill opens scConnection itself if it is closed and closes it again
                    ' afterwards; an already open connection is left open. The caller therefore
                    ' decides the connection's lifetime.
                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsPosOnSpecial()
                        ' The source table name "PosOnSpecial" makes Fill load into the dataset
                        ' table of that name, creating such a table if the dataset lacks one.
                        daAdapter.Fill(dsDataSet, "PosOnSpecial")
                        ' Returning from inside the Using blocks still disposes the adapter and
                        ' the command before control leaves the method. The dataset is not
                        ' disposed and passes to the caller.
                        Return dsDataSet
                    End Using

                End Using

            Catch thr As Threading.ThreadAbortException
                ' Thread aborts are recorded and rethrown as they are, so they never turn into the
                ' ApplicationException built by the next Catch.
                objPerformance.Exception(thr)
                Throw

            Catch ex As Exception
                objPerformance.Exception(ex)
                ' Any other failure becomes an ApplicationException whose message carries a method
                ' label, the table name and the original message. The original exception is kept
                ' as InnerException, so its stack trace is still available.
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table """ & _
                    "PosOnSpecial" & """: " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Retrieves data from the PosOnSpecial table and loads into a clsDsPosOnSpecial dataset object.</summary>
    ''' <param name="strOrderBy">"ORDER BY" clause</param>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection object</param>
    ''' <param name="intID">Value for the ID column</param>
    ''' <returns>clsDsPosOnSpecial object</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intID As Int32) As clsDsPosOnSpecial
        Using objPerformance As New TraceObject()
            Try
                ' strOrderBy is appended to the SQL text as written, so it must be a complete
                ' ORDER BY list such as "[DateStart] DESC". Nothing or "" falls back to ORDER BY
                ' (SELECT NULL), which keeps the statement valid while imposing no particular
                ' order.
                Dim strSQL As String = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
                    "FROM [PosOnSpecial] WHERE [ID] = @ID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' Parameter binding, timeout and fill target are the same as in GetDataSet;
                    ' only the ORDER BY tail of the statement differs.
                    cmdSelect.Parameters.AddWithValue("@ID", intID)

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsPosOnSpecial()
                        daAdapter.Fill(dsDataSet, "PosOnSpecial")
                        Return dsDataSet
                    End Using

                End Using

            Catch thr As Threading.ThreadAbortException
                objPerformance.Exception(thr)
                Throw

            Catch ex As Exception
                objPerformance.Exception(ex)
                ' Failures are logged and wrapped exactly as in GetDataSet, with the same message
                ' prefix, so the text alone does not tell the two methods apart.
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table """ & _
                    "PosOnSpecial" & """: " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Retrieves data from the PosOnSpecial table and loads into a clsDsPosOnSpecial dataset object.</summary>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection object</param>
    ''' <param name="intID">Value for the ID column</param>
    ''' <returns>clsDsPosOnSpecial object</returns>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal intID As Int32) As clsDsPosOnSpecial
        Using objPerformance As New TraceObject()
            Try
                ' This runs the same query as GetDataSet(scConnection, intID) and returns the same
                ' shape: a dataset whose PosOnSpecial table holds the rows with that ID, or none.
                Dim strSQL As String = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
                    "FROM [PosOnSpecial] WHERE [ID] = @ID"

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddWithValue("@ID", intID)

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsPosOnSpecial()
                        daAdapter.Fill(dsDataSet, "PosOnSpecial")
                        Return dsDataSet
                    End Using

                End Using

            Catch thr As Threading.ThreadAbortException
                objPerformance.Exception(thr)
                Throw

            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetRecord: Error retrieving data from table """ & _
                    "PosOnSpecial" & """: " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Retrieves data based on parameters.</summary>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection object</param>
    ''' <param name="aspParams">Array of SqlParameter objects</param>
    ''' <returns>clsDsPosOnSpecial object</returns>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDsPosOnSpecial

        Using objPerformance As New TraceObject()
            Try
                Dim strSQL As String
                Dim lstWhere As New Generic.List(Of String)

                ' The base SELECT starts without a WHERE clause; filters are appended only after
                ' every parameter name has passed the '@' check.
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
                    "FROM [PosOnSpecial]"

                ' Each parameter name doubles as a column name: "@ProductCode" becomes
                ' "[ProductCode] = @ProductCode". After the '@' is removed, every name must
                ' therefore match a PosOnSpecial column.
                For Each spParam As SqlParameter In aspParams
                    ' The check runs inside Try, so this ApplicationException is caught below and
                    ' wrapped again. A parameter named "Enabled" surfaces as a message starting
                    ' "clsDbPosOnSpecial.GetRecord: Error retrieving data from table" and ending
                    ' "Parameter name missing leading '@'. Parameter: Enabled".
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim strips '@' characters from both ends of the name, so "@ID" yields the
                    ' bracketed column text "[ID]" while the placeholder keeps its '@'.
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                ' With no parameters the list stays empty and no WHERE is added, so the call
                ' returns every row. With @ProductCode and @Enabled, the clause reads WHERE
                ' [ProductCode] = @ProductCode AND [Enabled] = @Enabled.
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are attached, not copies. SqlClient
                    ' rejects a parameter object already held by another command's collection, so
                    ' pass objects that are not attached to another command.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsPosOnSpecial()
                        daAdapter.Fill(dsDataSet, "PosOnSpecial")
                        Return dsDataSet
                    End Using

                End Using

            Catch thr As Threading.ThreadAbortException
                objPerformance.Exception(thr)
                Throw

            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetRecord: Error retrieving data from table """ & _
                    "PosOnSpecial" & """: " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Retrieves data based on parameters.</summary>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection object</param>
    ''' <param name="aspParams">Array of SqlParameter objects</param>
    ''' <returns>clsDsPosOnSpecial object</returns>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDsPosOnSpecial

        Using objPerformance As New TraceObject()
            Try
                Dim strSQL As String
                Dim lstWhere As New Generic.List(Of String)

                ' The statement is built as in GetRecord; only the comparison operator chosen per
                ' parameter differs.
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
                    "FROM [PosOnSpecial]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values are compared with LIKE, so the caller supplies any wildcards:
                    ' Value "AB%" finds product codes starting with AB. A string without wildcard
                    ' characters must match the whole column value. Every non-string value,
                    ' including Nothing and DBNull, keeps the "=" comparison.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If

                Next

                If lstWhere.Count > 0 Then
                    ' Mixed operators are joined with AND. For @ProductCode = "AB%" and @Enabled =
                    ' True, the clause is WHERE [ProductCode] LIKE @ProductCode AND [Enabled] =
                    ' @Enabled.
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 60
                    ' The parameter objects are bound here exactly as in GetRecord, under the same
                    ' rule that they must not belong to another command's collection.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dsDataSet As New clsDsPosOnSpecial()
                        daAdapter.Fill(dsDataSet, "PosOnSpecial")
                        Return dsDataSet
                    End Using

                End Using

            Catch thr As Threading.ThreadAbortException
                objPerformance.Exception(thr)
                Throw

            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetRecord: Error retrieving data from table """ & _
                    "PosOnSpecial" & """: " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#Region " Data Read - Data Row "

    ''' <summary>Retrieves the first record of the table.</summary>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection object</param>
    ''' <param name="stTransaction">System.Data.SqlClient.SqlTransaction object</param>
    ''' <returns>clsDbPosOnSpecial.clsDrPosOnSpecial object</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbPosOnSpecial.clsDrPosOnSpecial
        Using objPerformance As New TraceObject()
            ' drDataRow is declared outside Try so it outlives the Using blocks and can be
            ' returned after them. It stays Nothing when the query finds no rows.
            Dim drDataRow As clsDrPosOnSpecial = Nothing

            Try
                Dim strSQL As String

                ' There is no WHERE and no ORDER BY, so the whole table is read and only the first
                ' row loaded is kept. SQL Server does not guarantee which row comes first without
                ' an ORDER BY.
                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
                    "FROM [PosOnSpecial]"

                ' Passing stTransaction enlists the command in the caller's transaction, which
                ' SqlClient requires when the connection has one pending. The query then sees that
                ' transaction's own uncommitted changes. Nothing is accepted when the connection
                ' has no transaction.
                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Using dtDataTable As New clsDtPosOnSpecial()
                            ' Fill is called without a table name, so rows load straight into this
                            ' typed clsDtPosOnSpecial instance rather than into a dataset.
                            daAdapter.Fill(dtDataTable)

                            ' An empty result leaves drDataRow as Nothing rather than raising an
                            ' error, so callers must test the return value for Nothing.
                            If dtDataTable.Rows.Count > 0 Then
                                drDataRow = dtDataTable.Rows(0)
                            End If

                        End Using
                    End Using

                End Using

            Catch thr As Threading.ThreadAbortException
                objPerformance.Exception(thr)
                Throw

            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataRow: Error retrieving data from table """ & _
                    "PosOnSpecial" & """: " & ex.Message, ex)
            End Try

            Return drDataRow
        End Using
    End Function

    ''' <summary>Retrieves data based on parameters.</summary>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection object</param>
    ''' <param name="stTransaction">System.Data.SqlClient.SqlTransaction object</param>
    ''' <param name="aspParams">Array of SqlParameter objects</param>
    ''' <returns>clsDbPosOnSpecial.clsDrPosOnSpecial object</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDbPosOnSpecial.clsDrPosOnSpecial

        Using objPerformance As New TraceObject()
            Dim drDataRow As clsDrPosOnSpecial = Nothing

            Try
                Dim strSQL As String
                Dim lstWhere As New Generic.List(Of String)

                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
                    "FROM [PosOnSpecial]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The filter follows the same mapping as GetRecord: "@ProductCode" gives
                    ' "[ProductCode] = @ProductCode", and several parameters are combined with
                    ' AND.
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                ' This command runs inside stTransaction, so it can be used on a connection that
                ' is in the middle of a transaction.
                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Using dtDataTable As New clsDtPosOnSpecial()
                            daAdapter.Fill(dtDataTable)

                            ' When several rows match, only the first one returned is kept and the
                            ' others are dropped. The parameters must narrow the filter to one row
                            ' if a particular row is wanted.
                            If dtDataTable.Rows.Count > 0 Then
                                drDataRow = dtDataTable.Rows(0)
                            End If

                        End Using
                    End Using

                End Using

            Catch thr As Threading.ThreadAbortException
                objPerformance.Exception(thr)
                Throw

            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataRow: Error retrieving data from table """ & _
                    "PosOnSpecial" & """: " & ex.Message, ex)
            End Try

            Return drDataRow
        End Using
    End Function

    ''' <summary>Retrieves data based on parameters.</summary>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection object</param>
    ''' <param name="stTransaction">System.Data.SqlClient.SqlTransaction object</param>
    ''' <param name="aspParams">Array of SqlParameter objects</param>
    ''' <returns>clsDbPosOnSpecial.clsDrPosOnSpecial object</returns>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDbPosOnSpecial.clsDrPosOnSpecial

        Using objPerformance As New TraceObject()
            Dim drDataRow As clsDrPosOnSpecial = Nothing

            Try
                Dim strSQL As String
                Dim lstWhere As New Generic.List(Of String)

                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
                    "FROM [PosOnSpecial]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values become LIKE patterns here too. A pattern such as "AB%" can
                    ' match many rows, yet only the first one returned, in no guaranteed order,
                    ' comes back.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' With no parameters this degrades to the unfiltered read: the first row of the
                ' whole table, or Nothing when the table is empty.
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Using dtDataTable As New clsDtPosOnSpecial()
                            daAdapter.Fill(dtDataTable)

                            If dtDataTable.Rows.Count > 0 Then
                                drDataRow = dtDataTable.Rows(0)
                            End If

                        End Using
                    End Using

                End Using

            Catch thr As Threading.ThreadAbortException
                objPerformance.Exception(thr)
                Throw

            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataRow: Error retrieving data from table """ & _
                    "PosOnSpecial" & """: " & ex.Message, ex)
            End Try

            Return drDataRow
        End Using
    End Function

    ''' <summary>Retrieves data based on value of primary key.</summary>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection object</param>
    ''' <param name="stTransaction">System.Data.SqlClient.SqlTransaction object</param>
    ''' <param name="intID">Value for the ID column</param>
    ''' <returns>clsDbPosOnSpecial.clsDrPosOnSpecial object</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intID As Int32) As clsDbPosOnSpecial.clsDrPosOnSpecial
        Using objPerformance As New TraceObject()
            Dim drDataRow As clsDrPosOnSpecial = Nothing


            Try
                ' The [ID] filter is bound from intID just as in GetDataSet, but this version runs
                ' inside the caller's transaction.
                Dim strSQL As String = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
                    "FROM [PosOnSpecial] WHERE [ID] = @ID"

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddWithValue("@ID", intID)

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Using dtDataTable As New clsDtPosOnSpecial()
                            daAdapter.Fill(dtDataTable)

                            ' No matching ID gives Nothing; otherwise the first row loaded for
                            ' that ID is returned.
                            If dtDataTable.Rows.Count > 0 Then
                                drDataRow = dtDataTable.Rows(0)
                            End If

                        End Using
                    End Using

                End Using

            Catch thr As Threading.ThreadAbortException
                objPerformance.Exception(thr)
                Throw

            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataRow: Error retrieving data from table """ & _
                    "PosOnSpecial" & """: " & ex.Message, ex)
            End Try

            ' The return happens after the Using blocks, so the command, adapter and temporary
            ' table have already been disposed when the row reaches the caller.
            Return drDataRow
        End Using
    End Function

#End Region

#Region " Data Read - Data Table "

    ''' <summary>Retrieves all records and returns clsDtPosOnSpecial object.</summary>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection object</param>
    ''' <param name="stTransaction">System.Data.SqlClient.SqlTransaction object</param>
    ''' <returns>clsDtPosOnSpecial object</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbPosOnSpecial.clsDtPosOnSpecial
        Using objPerformance As New TraceObject()
            Try
                ' Every row is read with no filter. The new typed table passes to the caller and
                ' is not disposed here, unlike the temporary table in GetDataRow.
                Dim strSQL As String = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
                    "FROM [PosOnSpecial]"

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dtDataTable As New clsDtPosOnSpecial()
                        ' Fill loads directly into the typed table, so its column definitions
                        ' receive the seven selected columns.
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using

                End Using

            Catch thr As Threading.ThreadAbortException
                objPerformance.Exception(thr)
                Throw

            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table """ & _
                    "PosOnSpecial" & """: " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Retrieves all records and returns clsDtPosOnSpecial object.</summary>
    ''' <param name="strOrderBy">"ORDER BY" clause</param>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection object</param>
    ''' <param name="stTransaction">System.Data.SqlClient.SqlTransaction object</param>
    ''' <returns>clsDtPosOnSpecial object</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbPosOnSpecial.clsDtPosOnSpecial
        Using objPerformance As New TraceObject()
            Try
                ' strOrderBy is spliced in verbatim after ORDER BY, with (SELECT NULL) standing in
                ' when it is Nothing or "" so the statement stays valid.
                Dim strSQL As String = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
                    "FROM [PosOnSpecial] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dtDataTable As New clsDtPosOnSpecial()
                        daAdapter.Fill(dtDataTable)
                        ' The returned table keeps the row order produced by the ORDER BY.
                        Return dtDataTable
                    End Using

                End Using

            Catch thr As Threading.ThreadAbortException
                objPerformance.Exception(thr)
                Throw

            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table """ & _
                    "PosOnSpecial" & """: " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Retrieves all records and returns clsDtPosOnSpecial object.</summary>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection object</param>
    ''' <param name="stTransaction">System.Data.SqlClient.SqlTransaction object</param>
    ''' <param name="aspParams">Array of SqlParameter objects</param>
    ''' <returns>clsDtPosOnSpecial object</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDbPosOnSpecial.clsDtPosOnSpecial

        Using objPerformance As New TraceObject()
            Try
                Dim strSQL As String
                Dim lstWhere As New Generic.List(Of String)

                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
                    "FROM [PosOnSpecial]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Equality filters are built as in GetRecord; an empty parameter array returns
                    ' the whole table, the same as the overload without parameters.
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    ' The bound parameter objects must match the placeholders just generated,
                    ' which holds because both come from the same ParameterName values.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dtDataTable As New clsDtPosOnSpecial()
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using

                End Using

            Catch thr As Threading.ThreadAbortException
                objPerformance.Exception(thr)
                Throw

            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table """ & _
                    "PosOnSpecial" & """: " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Retrieves all records and returns clsDtPosOnSpecial object.</summary>
    ''' <param name="strOrderBy">"ORDER BY" clause</param>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection object</param>
    ''' <param name="stTransaction">System.Data.SqlClient.SqlTransaction object</param>
    ''' <param name="aspParams">Array of SqlParameter objects</param>
    ''' <returns>clsDtPosOnSpecial object</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter) As clsDbPosOnSpecial.clsDtPosOnSpecial

        Using objPerformance As New TraceObject()
            Try
                Dim strSQL As String
                Dim lstWhere As New Generic.List(Of String)

                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
                    "FROM [PosOnSpecial]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                ' ORDER BY is appended only after the optional WHERE, because T-SQL requires WHERE
                ' first. For example, @Enabled with "[DateStart]" gives "... WHERE [Enabled] =
                ' @Enabled ORDER BY [DateStart]".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dtDataTable As New clsDtPosOnSpecial()
                        ' Fill keeps the server's sorted order as it adds rows to the typed table.
                        daAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using

                End Using

            Catch thr As Threading.ThreadAbortException
                objPerformance.Exception(thr)
                Throw

            Catch ex As Exception
                objPerformance.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table """ & _
                    "PosOnSpecial" & """: " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Retrieves all records and returns clsDtPosOnSpecial object.</summary>
    ''' <param name="scConnection">System.Data.SqlClient.SqlConnection object</param>
    ''' <param name="stTransaction">System.Data.SqlClient.SqlTransaction object</param>
    ''' <param name="aspParams">Array of SqlParameter objects</param>
    ''' <returns>clsDtPosOnSpecial object</returns>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDbPosOnSpecial.clsDtPosOnSpecial

        Using objPerformance As New TraceObject()
            Try
                Dim strSQL As String
                Dim lstWhere As New Generic.List(Of String)

                strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] " & _
                    "FROM [PosOnSpecial]"

                For Each spParam As SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values become LIKE comparisons and all other values use "=", so a
                    ' caller can mix a pattern on [ProductCode] with an exact [Enabled] or [ID]
                    ' match.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstWhere.Count > 0 Then
                    ' Conditions are joined with AND, so each added parameter narrows the result
                    ' further; with none, every row is returned.
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                Using cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlDataAdapter(cmdSelect)
                        Dim dtDataTable As New clsDtPosOnSpecial()
                        daAdapter.Fill(dtDataTable)
                        ' The filled table passes to the caller, holding zero or more matching
                        ' rows; an empty table, not Nothing, signals no match.
                        Return dtDataTable
                    End Using

                End Using

            Catch thr As Threading.ThreadAbortException
                objPerformance.Exception(thr)
                Throw

            Catch ex As Exception
                objPerformance.Exception(ex)
                ' Wrapping follows the same pattern as the other readers, keeping the original
                ' exception as InnerException beneath the method label and table name.
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table """ & _
                    "PosOnSpecial" & """: " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

End Class
