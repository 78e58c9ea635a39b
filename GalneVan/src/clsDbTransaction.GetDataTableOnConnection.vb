Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTransaction

#Region " Methods - Data - Select Many "

#Region " Methods - Data - Select Many - Table "

    ''' <summary>
    ''' Queries the database and returns a strongly-typed data table containing the selected data.
    ''' </summary>
    ''' <param name="strOrderBy">Sort data table by this field when parameter is not empty.</param>
    ''' <param name="scConnection">Specifies the SqlConnection to the database.</param>
    ''' <returns>Strongly-typed data table containing selected data.</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTableSort( _
                        ByVal strOrderBy As String, _
                            ByVal scConnection As SqlClient.SqlConnection)  _
                                As clsDtTransaction

        ' Every failure inside passes through tm.Exception before it leaves, whether it is
        ' rethrown as it is or wrapped.
        Using tm As New modPerformance.TraceObject
            Try

                ' strOrderBy is appended verbatim after ORDER BY, so it must be a SQL
                ' sort list such as "[fldTransactionDateTime] DESC, [fldTransactionID]".
                Dim strSQL As String = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] ORDER BY " & _
                        If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdToExecute As SqlClient.SqlCommand = _
                                New SqlClient.SqlCommand(strSQL, scConnection)

                    ' This allows sixty seconds against the SqlCommand default of 30; an
                    ' unfiltered read returns every row of the table.
                    cmdToExecute.CommandTimeout = 60
                    Using adapter As New SqlClient.SqlDataAdapter(cmdToExecute)
                        Dim dt As New clsDtTransaction

                        ' Fill opens the connection if it is closed and closes it again
                        ' afterwards, and leaves an already open connection open, so scConnection
                        ' stays with the caller either way. Rows are matched to the typed table's
                        ' columns by name, so the column names in the SELECT must stay identical
                        ' to those of clsDtTransaction.
                        adapter.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch xTA As Threading.ThreadAbortException
                ' This is caught ahead of the general handler so an aborting thread is recorded
                ' and rethrown as the same exception instead of being wrapped in
                ' ApplicationException.
                tm.Exception(xTA)
                Throw
            Catch Ex As Exception
                ' Every other failure leaves as ApplicationException, with the original as
                ' InnerException and its message appended to the method prefix.
                tm.Exception(Ex)
                Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & Ex.Message, Ex)
            End Try
        End Using

    End Function


    ''' <summary>
    ''' Queries the database and returns a strongly-typed data table containing the selected data.
    ''' </summary>
    ''' <param name="scConnection">Specifies the SqlConnection to the database.</param>
    ''' <param name="aspParams">Parameter value(s) used as criteria in query.</param>
    ''' <returns>Strongly-typed data set containing selected data.</returns>
    ''' <remarks>SQL parameter name pattern: "@" + column name.</remarks>
    Friend Shared Function GetDataTable( _
                        ByVal scConnection As SqlClient.SqlConnection, _
                            ByVal ParamArray aspParams() As SqlClient.SqlParameter)  _
                                As clsDtTransaction

        ' This builds one equality term per parameter, so the parameter names decide which columns
        ' are filtered and their values what those columns must equal.
        Using tm As New modPerformance.TraceObject
            Try

                Dim strSQL As String
                Dim lstWhereClause As New List(Of String)

                strSQL = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"

                For Each spParam As SqlParameter In aspParams
                    ' The name is checked before any SQL is built. The exception is thrown inside
                    ' the Try, so callers see it wrapped, with this text after the GetDataTable
                    ' prefix.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim removes '@' from both ends of the name to get the column. Example:
                    ' "@fldProductCode" gives "[fldProductCode] = @fldProductCode". A DBNull value
                    ' builds a comparison with NULL, which matches no row under the default
                    ' ANSI_NULLS setting.
                    lstWhereClause.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' A ParamArray called with no parameters is an empty array, not Nothing. Then no
                ' term is added, no WHERE is appended, and every row of the table comes back.
                If lstWhereClause.Count > 0 Then
                    ' Terms are joined with AND, so every criterion must hold. Example:
                    ' @fldProductCode and @fldGradeCode give " WHERE [fldProductCode] =
                    ' @fldProductCode AND [fldGradeCode] = @fldGradeCode".
                    strSQL &= " WHERE " & Join(lstWhereClause.ToArray, " AND ")
                End If

                Using cmdToExecute As SqlClient.SqlCommand = _
                                New SqlClient.SqlCommand(strSQL, scConnection)

                    cmdToExecute.CommandTimeout = 60
                    ' The same objects named in the WHERE clause are attached here, so every
                    ' placeholder has a value. ADO.NET refuses a SqlParameter that already belongs
                    ' to another command's collection, and nothing here detaches them, so each
                    ' call needs fresh SqlParameter objects.
                    cmdToExecute.Parameters.AddRange(aspParams)

                    Using adapter As New SqlClient.SqlDataAdapter(cmdToExecute)
                        Dim dt As New clsDtTransaction
                        ' Fill the DataSet.
                        adapter.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch xTA As Threading.ThreadAbortException
                tm.Exception(xTA)
                Throw
            Catch Ex As Exception
                tm.Exception(Ex)
                Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & Ex.Message, Ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Queries the database and returns a strongly-typed data table containing the selected data.
    ''' </summary>
    ''' <param name="strOrderBy">Sort data table by this field when parameter is not empty.</param>
    ''' <param name="scConnection">Specifies the SqlConnection to the database.</param>
    ''' <param name="aspParams">Parameter value(s) used as criteria in query.</param>
    ''' <returns>Strongly-typed data set containing selected data.</returns>
    ''' <remarks>SQL parameter name pattern: "@" + column name.</remarks>
    Friend Shared Function GetDataTableSort( _
                        ByVal strOrderBy As String, _
                            ByVal scConnection As SqlClient.SqlConnection, _
                                ByVal ParamArray aspParams() As SqlClient.SqlParameter)  _
                                    As clsDtTransaction

        ' This filters as GetDataTable with parameters does and then sorts; the WHERE terms are
        ' built first and ORDER BY is appended after them.
        Using tm As New modPerformance.TraceObject
            Try

                Dim strSQL As String
                Dim lstWhereClause As New List(Of String)

                strSQL = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstWhereClause.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If lstWhereClause.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhereClause.ToArray, " AND ")
                End If

                ' ORDER BY has to follow the WHERE clause in SQL, so it is appended only once the
                ' criteria are in place. The same rule for strOrderBy applies as in the
                ' unfiltered overload.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdToExecute As SqlClient.SqlCommand = _
                                New SqlClient.SqlCommand(strSQL, scConnection)

                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddRange(aspParams)

                    Using adapter As New SqlClient.SqlDataAdapter(cmdToExecute)
                        Dim dt As New clsDtTransaction
                        ' Fill the DataSet.
                        adapter.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch xTA As Threading.ThreadAbortException
                tm.Exception(xTA)
                Throw
            Catch Ex As Exception
                tm.Exception(Ex)
                Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & Ex.Message, Ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Queries the database and returns a strongly-typed data table containing the selected data.
    ''' </summary>
    ''' <param name="scConnection">Specifies the SqlConnection to the database.</param>
    ''' <param name="aspParams">Parameter value(s) used as criteria in query.</param>
    ''' <returns>Strongly-typed data set containing selected data.</returns>
    ''' <remarks>SQL parameter name pattern: "@" + column name.</remarks>
    Friend Shared Function GetDataTableLike( _
                        ByVal scConnection As SqlClient.SqlConnection, _
                            ByVal ParamArray aspParams() As SqlClient.SqlParameter)  _
                                    As clsDtTransaction

        ' The operator depends on each parameter's Value type: String values get LIKE and
        ' everything else gets =.
        Using tm As New modPerformance.TraceObject
            Try

                Dim strSQL As String
                Dim lstWhereClause As New List(Of String)

                strSQL = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' No wildcard is added, so the caller puts % or _ into the value itself.
                    ' Example: Value "AB%" on "@fldProductEAN" gives "[fldProductEAN] LIKE
                    ' @fldProductEAN" and matches every EAN starting with AB.
                    If TypeOf spParam.Value Is String Then
                        lstWhereClause.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Numbers, dates, Booleans and DBNull use plain equality, so one call can
                        ' mix pattern and exact criteria, all joined with AND.
                        lstWhereClause.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhereClause.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhereClause.ToArray, " AND ")
                End If

                Using cmdToExecute As SqlClient.SqlCommand = _
                                New SqlClient.SqlCommand(strSQL, scConnection)

                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddRange(aspParams)

                    Using adapter As New SqlClient.SqlDataAdapter(cmdToExecute)
                        Dim dt As New clsDtTransaction
                        ' Fill the DataSet.
                        adapter.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch xTA As Threading.ThreadAbortException
                tm.Exception(xTA)
                Throw
            Catch Ex As Exception
                tm.Exception(Ex)
                Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & Ex.Message, Ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Queries the database and returns a strongly-typed data table containing the selected data.
    ''' </summary>
    ''' <param name="strOrderBy">Sort data table by this field when parameter is not empty.</param>
    ''' <param name="scConnection">Specifies the SqlConnection to the database.</param>
    ''' <param name="aspParams">Parameter value(s) used as criteria in query.</param>
    ''' <returns>Strongly-typed data set containing selected data.</returns>
    ''' <remarks>SQL parameter name pattern: "@" + column name.</remarks>
    Friend Shared Function GetDataTableLikeSort( _
                        ByVal strOrderBy As String, _
                            ByVal scConnection As SqlClient.SqlConnection, _
                                ByVal ParamArray aspParams() As SqlClient.SqlParameter)  _
                                        As clsDtTransaction

        ' This combines the LIKE filter of GetDataTableLike with the trailing sort of
        ' GetDataTableSort.
        Using tm As New modPerformance.TraceObject
            Try

                Dim strSQL As String
                Dim lstWhereClause As New List(Of String)

                strSQL = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        lstWhereClause.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhereClause.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhereClause.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhereClause.ToArray, " AND ")
                End If

                ' ORDER BY is appended after the mixed LIKE and equality terms, and strOrderBy
                ' must be a sort list.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdToExecute As SqlClient.SqlCommand = _
                                New SqlClient.SqlCommand(strSQL, scConnection)

                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddRange(aspParams)

                    Using adapter As New SqlClient.SqlDataAdapter(cmdToExecute)
                        Dim dt As New clsDtTransaction
                        ' Fill the DataSet.
                        adapter.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch xTA As Threading.ThreadAbortException
                tm.Exception(xTA)
                Throw
            Catch Ex As Exception
                tm.Exception(Ex)
                Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & Ex.Message, Ex)
            End Try
        End Using

    End Function

#End Region

#Region " Methods - Data - Select Many - Table (Primary Keys) "

    ''' <summary>
    ''' Queries the database and returns a strongly-typed data table containing the selected data.
    ''' </summary>
    ''' <param name="scConnection">Specifies the SqlConnection to the database.</param>
    ''' <param name="lngfldTransactionID">Value for fldTransactionID.</param>
    ''' <returns>Strongly-typed data set containing selected data.</returns>
    ''' <remarks>Do not use when a column name or database object name contains unusual characters like spaces! See GetDataTable(SqlConnection, ParamArray SqlParameter[]) and set database column names and object names so that they are entirely with upper case and lower case letters, digits, and underscores.</remarks>
    Friend Shared Function GetDataTable( _
                        ByVal scConnection As SqlClient.SqlConnection, _
                            ByVal lngfldTransactionID As Int64)  _
                                    As clsDtTransaction

        ' This looks rows up by fldTransactionID alone. The result is a table, not a row, so
        ' callers check Rows.Count.
        Using tm As New modPerformance.TraceObject
            Try

                ' The ID is sent as a parameter rather than spliced into the text. When no row has
                ' this ID, the table comes back empty rather than Nothing.
                Dim strSQL As String = _
                        "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] WHERE [fldTransactionID] = @fldTransactionID"

                Using cmdToExecute As SqlClient.SqlCommand = _
                                New SqlClient.SqlCommand(strSQL, scConnection)

                    cmdToExecute.CommandTimeout = 60

                    ' AddWithValue infers the SQL type from the Int64 argument, so the value is
                    ' sent as bigint.
                    cmdToExecute.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

                    Using adapter As New SqlClient.SqlDataAdapter(cmdToExecute)
                        Dim dt As New clsDtTransaction
                        ' Fill the DataSet.
                        adapter.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch xTA As Threading.ThreadAbortException
                tm.Exception(xTA)
                Throw
            Catch Ex As Exception
                tm.Exception(Ex)
                Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & Ex.Message, Ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Queries the database and returns a strongly-typed data table containing the selected data.
    ''' </summary>
    ''' <param name="strOrderBy">Sort data table by this field when parameter is not empty.</param>
    ''' <param name="scConnection">Specifies the SqlConnection to the database.</param>
    ''' <param name="lngfldTransactionID">Value for fldTransactionID.</param>
    ''' <returns>Strongly-typed data set containing selected data.</returns>
    ''' <remarks>Do not use when a column name or database object name contains unusual characters like spaces! See GetDataTable(SqlConnection, ParamArray SqlParameter[]) and set database column names and object names so that they are entirely with upper case and lower case letters, digits, and underscores.</remarks>
    Friend Shared Function GetDataTableSort( _
                        ByVal strOrderBy As String, _
                            ByVal scConnection As SqlClient.SqlConnection, _
                                ByVal lngfldTransactionID As Int64)  _
                                            As clsDtTransaction

        Using tm As New modPerformance.TraceObject
            Try

                ' ORDER BY follows the fixed WHERE on the ID.
                Dim strSQL As String = _
                        "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] WHERE [fldTransactionID] = @fldTransactionID ORDER BY " & _
                        If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdToExecute As SqlClient.SqlCommand = _
                                New SqlClient.SqlCommand(strSQL, scConnection)

                    cmdToExecute.CommandTimeout = 60

                    cmdToExecute.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

                    Using adapter As New SqlClient.SqlDataAdapter(cmdToExecute)
                        Dim dt As New clsDtTransaction
                        ' Fill the DataSet.
                        adapter.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch xTA As Threading.ThreadAbortException
                tm.Exception(xTA)
                Throw
            Catch Ex As Exception
                tm.Exception(Ex)
                Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & Ex.Message, Ex)
            End Try
        End Using

    End Function

#End Region

#Region " Methods - Data - Select Many - DataSet "

    ''' <summary>
    ''' Queries the database and returns a strongly-typed data set containing the selected data.
    ''' </summary>
    ''' <param name="scConnection">Specifies the SqlConnection to the database.</param>
    ''' <returns>Strongly-typed data set containing selected data.</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSet( _
                            ByVal scConnection As SqlClient.SqlConnection)  _
                                    As clsDsTransaction

        ' This returns the whole table inside the typed data set, with no filter and no sort.
        Using tm As New modPerformance.TraceObject
            Try

                ' Without a WHERE clause, the data set receives every row of Transaction.
                Dim strSQL As String = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"

                Using cmdToExecute As SqlClient.SqlCommand = _
                                New SqlClient.SqlCommand(strSQL, scConnection)

                    cmdToExecute.CommandTimeout = 60

                    Using adapter As New SqlClient.SqlDataAdapter(cmdToExecute)
                        ' Fill with the source name "Transaction" puts the rows into the data
                        ' set's table of that name. If clsDsTransaction had no table by that name,
                        ' Fill would add a new untyped one, so the name must match the typed
                        ' table.
                        Dim ds As New clsDsTransaction
                        ' Fill the DataSet.
                        adapter.Fill(ds, "Transaction")
                        Return ds
                    End Using
                End Using

            Catch xTA As Threading.ThreadAbortException
                tm.Exception(xTA)
                Throw
            Catch Ex As Exception
                tm.Exception(Ex)
                Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & Ex.Message, Ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Queries the database and returns a strongly-typed data set containing the selected data.
    ''' </summary>
    ''' <param name="strOrderBy">Sort data set by this field when parameter is not empty.</param>
    ''' <param name="scConnection">Specifies the SqlConnection to the database.</param>
    ''' <returns>Strongly-typed data set containing selected data.</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSetSort( _
                        ByVal strOrderBy As String, _
                            ByVal scConnection As SqlClient.SqlConnection)  _
                                As clsDsTransaction

        Using tm As New modPerformance.TraceObject
            Try

                Dim strSQL As String = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] ORDER BY " & _
                        If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdToExecute As SqlClient.SqlCommand = _
                                New SqlClient.SqlCommand(strSQL, scConnection)

                    cmdToExecute.CommandTimeout = 60

                    Using adapter As New SqlClient.SqlDataAdapter(cmdToExecute)
                        Dim ds As New clsDsTransaction
                        ' Fill the DataSet.
                        adapter.Fill(ds, "Transaction")
                        Return ds
                    End Using
                End Using

            Catch xTA As Threading.ThreadAbortException
                tm.Exception(xTA)
                Throw
            Catch Ex As Exception
                tm.Exception(Ex)
                Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & Ex.Message, Ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Queries the database and returns a strongly-typed data set containing the selected data.
    ''' </summary>
    ''' <param name="scConnection">Specifies the SqlConnection to the database.</param>
    ''' <param name="aspParams">Parameter value(s) used as criteria in query.</param>
    ''' <returns>Strongly-typed data set containing selected data.</returns>
    ''' <remarks>SQL parameter name pattern: "@" + column name.</remarks>
    Friend Shared Function GetDataSet( _
                            ByVal scConnection As SqlClient.SqlConnection, _
                                ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
                                    As clsDsTransaction

        ' This applies the same equality filter as GetDataTable with parameters, but the rows come
        ' back inside clsDsTransaction under the table name Transaction.
        Using tm As New modPerformance.TraceObject
            Try

                Dim strSQL As String
                Dim lstWhereClause As New List(Of String)

                strSQL = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstWhereClause.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If lstWhereClause.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhereClause.ToArray, " AND ")
                End If

                Using cmdToExecute As SqlClient.SqlCommand = _
                                New SqlClient.SqlCommand(strSQL, scConnection)

                    cmdToExecute.CommandTimeout = 60
                    ' The same rule holds as in the table overloads: pass fresh SqlParameter
                    ' objects on each call.
                    cmdToExecute.Parameters.AddRange(aspParams)

                    Using adapter As New SqlClient.SqlDataAdapter(cmdToExecute)
                        Dim ds As New clsDsTransaction
                        ' Fill the DataSet.
                        adapter.Fill(ds, "Transaction")
                        Return ds
                    End Using
                End Using

            Catch xTA As Threading.ThreadAbortException
                tm.Exception(xTA)
                Throw
            Catch Ex As Exception
                tm.Exception(Ex)
                Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & Ex.Message, Ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Queries the database and returns a strongly-typed data set containing the selected data.
    ''' </summary>
    ''' <param name="strOrderBy">Sort data set by this field when parameter is not empty.</param>
    ''' <param name="scConnection">Specifies the SqlConnection to the database.</param>
    ''' <param name="aspParams">Parameter value(s) used as criteria in query.</param>
    ''' <returns>Strongly-typed data set containing selected data.</returns>
    ''' <remarks>SQL parameter name pattern: "@" + column name.</remarks>
    Friend Shared Function GetDataSetSort( _
                            ByVal strOrderBy As String, _
                                ByVal scConnection As SqlClient.SqlConnection, _
                                    ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
                                        As clsDsTransaction

        ' Equality terms come first, then the sort; both the '@' prefix rule and the
        ' strOrderBy rule apply.
        Using tm As New modPerformance.TraceObject
            Try

                Dim strSQL As String
                Dim lstWhereClause As New List(Of String)

                strSQL = _
                    "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstWhereClause.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If lstWhereClause.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhereClause.ToArray, " AND ")
                End If

                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdToExecute As SqlClient.SqlCommand = _
                                New SqlClient.SqlCommand(strSQL, scConnection)

                    cmdToExecute.CommandTimeout = 60
                    cmdToExecute.Parameters.AddRange(aspParams)

                    Using adapter As New SqlClient.SqlDataAdapter(cmdToExecute)
                        Dim ds As New clsDsTransaction
                        ' Fill the DataSet.
                        adapter.Fill(ds, "Transaction")
                        Return ds
                    End Using
                End Using

            Catch xTA As Threading.ThreadAbortException
                tm.Exception(xTA)
                Throw
            Catch Ex As Exception
                tm.Exception(Ex)
                Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & Ex.Message, Ex)
            End Try
        End Using

    End Function

#End Region

#End Region

End Class
