Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbTransaction

#Region "Methods"

    '***********************************************************************
    ''' <summary>
    ''' The GetDataSetLike method returns rows from the Transaction table.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to be used.</param>
    ''' <param name="aspParams">Nothing => Retrieve all records in the table.
    ''' An array of one or more SqlParameters will return those records that satisfy the search criteria.
    ''' Searching with an Item of type String will compare using the SQL 'LIKE' clause.
    ''' Otherwise, the SQL '=' operator will be used to compare the Item with the table column value.
    ''' All SqlParameters are 'AND'ed together.</param>
    ''' <returns>DsTransaction object.</returns>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsTransaction

        'Instrument method.
        Using objTrace As New TraceObject

            Dim dsTransaction As clsDsTransaction
            Dim strSql As String
            Dim strWhereList As New List(Of String)

            Try


                'Build Select statement.
                strSql = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
                'Add Where clause (using named parameters)
                For Each spParam As SqlParameter In aspParams
                    ' The column name is taken from the parameter name, so "@fldProductCode"
                    ' becomes "[fldProductCode] LIKE @fldProductCode" and each name must match a
                    ' column of Transaction. Trim strips "@" from both ends of the name. This
                    ' Throw is inside the Try, so the caller receives it wrapped by the general
                    ' catch below, with this message kept in InnerException.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Only a value whose runtime type is String gets LIKE, so %, _ and [ ] inside
                    ' it act as pattern characters. A parameter holding DBNull.Value or Nothing is
                    ' not a String and is compared with "=".
                    If TypeOf spParam.Value Is String Then
                        'Use 'LIKE' for strings.
                        strWhereList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        'Use '=' for anything else.
                        strWhereList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' With no parameters the list stays empty, no WHERE is added and every row of
                ' Transaction is returned. Otherwise all conditions must hold, e.g. two parameters
                ' give "WHERE [a] LIKE @a AND [b] = @b".
                If strWhereList.Count > 0 Then strSql &= " WHERE " & Join(strWhereList.ToArray, " AND ")

                'Execute command.
                Using sqlCommand As New SqlCommand(strSql, scConnection)
                    ' The timeout is in seconds, so a query still running after one minute fails
                    ' and is reported through the wrapped ApplicationException.
                    sqlCommand.CommandTimeout = 60
                    'If there are parameters, append them to the command.
                    sqlCommand.Parameters.AddRange(aspParams)
                    ' Each passed SqlParameter now belongs to this command's collection. ADO.NET
                    ' will not add a parameter that is already held by another collection, so
                    ' callers should build new parameter objects for every call rather than reuse
                    ' them.
                    Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                        dsTransaction = New clsDsTransaction
                        ' Fill opens scConnection if it is closed and closes it again afterwards;
                        ' an already open connection is left open. When nothing matches, a data
                        ' set object is still returned, with no rows.
                        sqlDataAdapter.Fill(dsTransaction, "Transaction")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' The abort is traced and then rethrown unchanged, so it is never wrapped as an
                ' ApplicationException. The runtime would re-raise it at the end of this catch
                ' block in any case.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Every other failure is wrapped with the original kept as InnerException. Callers
                ' can catch ApplicationException alone and still inspect the SQL error.
                Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try

            ' This line is reached only after Fill succeeded, because both catch blocks rethrow. A
            ' partly filled data set is therefore never returned.
            Return dsTransaction

        End Using

    End Function

    '***********************************************************************
    ''' <summary>
    ''' The GetDataSetLikeSort method returns rows from the Transaction table.
    ''' </summary>
    ''' <param name="strOrderBy">A CSV string indicating the sort order of the recordset.
    ''' E.g. "Column1, Column2 DESC, Column3, Column4 DESC"</param>
    ''' <param name="scConnection">The SqlConnection to be used.</param>
    ''' <param name="aspParams">Nothing => Retrieve all records in the table.
    ''' An array of one or more SqlParameters will return those records that satisfy the search criteria.
    ''' Searching with an Item of type String will compare using the SQL 'LIKE' clause.
    ''' Otherwise, the SQL '=' operator will be used to compare the Item with the table column value.
    ''' All SqlParameters are 'AND'ed together.</param>
    ''' <returns>DsTransaction object.</returns>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsTransaction

        'Instrument method.
        Using objTrace As New TraceObject

            ' The filter rules are the same as in GetDataSetLike, followed by a caller-supplied
            ' ORDER BY.
            Dim dsTransaction As clsDsTransaction
            Dim strSql As String
            Dim strWhereList As New List(Of String)

            Try

                'Build Select statement.
                strSql = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
                'Add Where clause (using named parameters)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        'Use 'LIKE' for strings.
                        strWhereList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        'Use '=' for anything else.
                        strWhereList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' The WHERE clause must be appended before ORDER BY to keep the clauses in valid
                ' SQL order.
                If strWhereList.Count > 0 Then strSql &= " WHERE " & Join(strWhereList.ToArray, " AND ")
                'Only column names, brackets, dots, commas and spaces are allowed in the sort order.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                ' The pattern only limits which characters may appear. "fldTransactionDateTime
                ' DESC, [fldBatchID]" passes, while a quote or a semicolon fails. The sort text
                ' cannot be sent as a parameter, which is why it is concatenated.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Execute command.
                Using sqlCommand As New SqlCommand(strSql, scConnection)
                    sqlCommand.CommandTimeout = 60
                    'If there are parameters, append them to the command.
                    sqlCommand.Parameters.AddRange(aspParams)
                    Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                        dsTransaction = New clsDsTransaction
                        sqlDataAdapter.Fill(dsTransaction, "Transaction")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try

            Return dsTransaction

        End Using

    End Function

    '***********************************************************************
    ''' <summary>
    ''' The GetDataSet method returns the rows from the Transaction table that have a matching fldTransactionID.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to be used.</param>
    ''' <param name="lngfldTransactionID">Select which records have a matching fldTransactionID.</param>
    ''' <returns>DsTransaction object.</returns>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal lngfldTransactionID As Long) As clsDsTransaction

        '***********************************************
        'Uses all zero based records and fields.
        '***********************************************

        'Instrument method.
        Using objTrace As New TraceObject

            ' This returns the rows whose fldTransactionID equals the given value, and the data
            ' set holds zero rows when none match.
            Dim dsTransaction As clsDsTransaction
            Dim strSql As String

            Try

                'Build Select statement.
                strSql = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] WHERE [fldTransactionID] = @fldTransactionID"

                'Execute command.
                Using sqlCommand As New SqlCommand(strSql, scConnection)
                    sqlCommand.CommandTimeout = 60
                    ' AddWithValue infers BigInt from the Long value. The name must equal the
                    ' placeholder written into strSql.
                    sqlCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                    Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                        dsTransaction = New clsDsTransaction
                        sqlDataAdapter.Fill(dsTransaction, "Transaction")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try

            Return dsTransaction

        End Using

    End Function

    '***********************************************************************
    ''' <summary>
    ''' The GetDataSetSort method returns rows from the Transaction table.
    ''' </summary>
    ''' <param name="strOrderBy">A CSV string indicating the sort order of the recordset.
    ''' E.g. "Column1, Column2 DESC, Column3, Column4 DESC"</param>
    ''' <param name="scConnection">The SqlConnection to be used.</param>
    ''' <param name="lngfldTransactionID">Select which records have a matching fldTransactionID.</param>
    ''' <returns>DsTransaction object.</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldTransactionID As Long) As clsDsTransaction

        '***********************************************
        'Uses all zero based records and fields.
        '***********************************************

        'Instrument method.
        Using objTrace As New TraceObject

            Dim dsTransaction As clsDsTransaction
            Dim strSql As String

            ' The sort order is validated before any SQL text is built. A rejected value throws
            ' inside the Try, so the caller sees it wrapped by the general catch below.
            Try

                'Only column names, brackets, dots, commas and spaces are allowed in the sort order.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                'Build Select statement.
                strSql = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] WHERE [fldTransactionID] = @fldTransactionID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Execute command.
                Using sqlCommand As New SqlCommand(strSql, scConnection)
                    ' The sort text is already fixed in strSql; only the ID travels as a
                    ' parameter.
                    sqlCommand.CommandTimeout = 60
                    sqlCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                    Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                        dsTransaction = New clsDsTransaction
                        sqlDataAdapter.Fill(dsTransaction, "Transaction")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try

            Return dsTransaction

        End Using

    End Function

    '***********************************************************************
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal lngfldTransactionID As Long) As clsDsTransaction

        'Instrument method.
        Using objTrace As New TraceObject

            ' This runs the same query as GetDataSet. It returns a whole data set, not a single
            ' row, and the set is empty when the ID is absent.
            Dim dsTransaction As clsDsTransaction
            Dim strSql As String

            Try

                'Build Select statement.
                strSql = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] WHERE [fldTransactionID] = @fldTransactionID"

                'Execute command.
                Using sqlCommand As New SqlCommand(strSql, scConnection)
                    sqlCommand.CommandTimeout = 60
                    sqlCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                    Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                        dsTransaction = New clsDsTransaction
                        sqlDataAdapter.Fill(dsTransaction, "Transaction")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.GetRecord: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try

            Return dsTransaction

        End Using

    End Function

    '***********************************************************************
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsTransaction

        'Instrument method.
        Using objTrace As New TraceObject

            Dim dsTransaction As clsDsTransaction
            Dim strSql As String
            Dim strWhereList As New List(Of String)

            Try


                'Build Select statement.
                strSql = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
                'Add Where clause (using named parameters)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Every parameter is compared with "=", string values included, so % and _
                    ' have no wildcard meaning here. GetRecordLike is the LIKE variant.
                    strWhereList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If strWhereList.Count > 0 Then strSql &= " WHERE " & Join(strWhereList.ToArray, " AND ")

                'Execute command.
                Using sqlCommand As New SqlCommand(strSql, scConnection)
                    sqlCommand.CommandTimeout = 60
                    'If there are parameters, append them to the command.
                    sqlCommand.Parameters.AddRange(aspParams)
                    Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                        dsTransaction = New clsDsTransaction
                        sqlDataAdapter.Fill(dsTransaction, "Transaction")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.GetRecord: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try

            Return dsTransaction

        End Using

    End Function

    '***********************************************************************
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsTransaction

        'Instrument method.
        Using objTrace As New TraceObject

            ' The filtering is the same as in GetDataSetLike: strings use LIKE, other values use
            ' "=", and all conditions are ANDed.
            Dim dsTransaction As clsDsTransaction
            Dim strSql As String
            Dim strWhereList As New List(Of String)

            Try


                'Build Select statement.
                strSql = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
                'Add Where clause (using named parameters)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        'Use 'LIKE' for strings.
                        strWhereList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        'Use '=' for anything else.
                        strWhereList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If strWhereList.Count > 0 Then strSql &= " WHERE " & Join(strWhereList.ToArray, " AND ")

                'Execute command.
                Using sqlCommand As New SqlCommand(strSql, scConnection)
                    sqlCommand.CommandTimeout = 60
                    'If there are parameters, append them to the command.
                    sqlCommand.Parameters.AddRange(aspParams)
                    Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                        dsTransaction = New clsDsTransaction
                        sqlDataAdapter.Fill(dsTransaction, "Transaction")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.GetRecord: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try

            Return dsTransaction

        End Using

    End Function

    '***********************************************************************
    ''' <summary>
    ''' The GetDataRow method returns a DrTransaction object containing the first row from the Transaction table.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to be used.</param>
    ''' <returns>A DrTransaction object.</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDrTransaction

        'Instrument method.
        Using objTrace As New TraceObject

            ' This overload reads the whole Transaction table to return one row, and returns
            ' Nothing when the table is empty. With no ORDER BY, the server does not guarantee
            ' which row comes first.
            Dim drTransaction As clsDrTransaction = Nothing
            Dim strSql As String

            Try

                'Build Select statement.
                strSql = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"

                'Execute command.
                Using sqlCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    ' If scConnection has a pending local transaction, SqlCommand requires
                    ' stTransaction to be that same transaction. Passing Nothing works only when
                    ' no transaction is open on the connection.
                    sqlCommand.CommandTimeout = 60
                    Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                        Using tbl As New clsDtTransaction
                            ' Fill loads every row the query yields, but only row 0 is handed
                            ' back. That row keeps its Table reference, so the whole filled table
                            ' stays reachable for as long as the caller holds the row.
                            sqlDataAdapter.Fill(tbl)
                            'Take the first row returned.
                            If tbl.Rows.Count > 0 Then
                                'Set the DtXXXX object as a DrXXXX object.
                                ' This row retains a reference to the DtXXXX object holding it.
                                drTransaction = CType(tbl.Rows(0), clsDrTransaction)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.GetDataRow: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try

            ' Nothing means no row was returned, so callers must test for it before reading
            ' fields.
            Return drTransaction

        End Using

    End Function

    '***********************************************************************
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrTransaction

        'Instrument method.
        Using objTrace As New TraceObject

            Dim drTransaction As clsDrTransaction = Nothing
            Dim strSql As String
            Dim strWhereList As New List(Of String)

            Try


                'Build Select statement.
                strSql = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
                'Add Where clause (using named parameters)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The comparison is always "=", string values included. GetDataRowLike is the
                    ' variant that uses LIKE for strings.
                    strWhereList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If strWhereList.Count > 0 Then strSql &= " WHERE " & Join(strWhereList.ToArray, " AND ")

                'Execute command.
                Using sqlCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    ' With no parameters this overload behaves like the unfiltered GetDataRow and
                    ' still reads every row.
                    sqlCommand.CommandTimeout = 60
                    'If there are parameters, append them to the command.
                    sqlCommand.Parameters.AddRange(aspParams)
                    Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                        Using tbl As New clsDtTransaction
                            sqlDataAdapter.Fill(tbl)
                            'Take the first row returned.
                            If tbl.Rows.Count > 0 Then
                                'Set the DtXXXX object as a DrXXXX object.
                                ' This row retains a reference to the DtXXXX object holding it.
                                drTransaction = CType(tbl.Rows(0), clsDrTransaction)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.GetDataRow: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try

            Return drTransaction

        End Using

    End Function

    '***********************************************************************
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrTransaction

        'Instrument method.
        Using objTrace As New TraceObject

            Dim drTransaction As clsDrTransaction = Nothing
            Dim strSql As String
            Dim strWhereList As New List(Of String)

            Try


                'Build Select statement.
                strSql = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
                'Add Where clause (using named parameters)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' String values use LIKE here, so a pattern may match many rows. Only the
                    ' first is returned, and with no ORDER BY which one comes first is not
                    ' guaranteed.
                    If TypeOf spParam.Value Is String Then
                        'Use 'LIKE' for strings.
                        strWhereList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        'Use '=' for anything else.
                        strWhereList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If strWhereList.Count > 0 Then strSql &= " WHERE " & Join(strWhereList.ToArray, " AND ")

                'Execute command.
                Using sqlCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    sqlCommand.CommandTimeout = 60
                    'If there are parameters, append them to the command.
                    sqlCommand.Parameters.AddRange(aspParams)
                    Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                        Using tbl As New clsDtTransaction
                            sqlDataAdapter.Fill(tbl)
                            'Take the first row returned.
                            If tbl.Rows.Count > 0 Then
                                'Set the DtXXXX object as a DrXXXX object.
                                ' This row retains a reference to the DtXXXX object holding it.
                                drTransaction = CType(tbl.Rows(0), clsDrTransaction)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.GetDataRow: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try

            Return drTransaction

        End Using

    End Function

    '***********************************************************************
    ''' <summary>
    ''' The GetDataRow method returns a DrTransaction object containing the first row from the Transaction table.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to be used.</param>
    ''' <param name="lngfldTransactionID">Select which records have a matching fldTransactionID.</param>
    ''' <returns>A DrTransaction object.</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldTransactionID As Long) As clsDrTransaction

        '***********************************************
        'Uses all zero based records and fields.
        '***********************************************

        'Instrument method.
        Using objTrace As New TraceObject

            ' This returns the first row with the given ID, or Nothing. The same transaction rule
            ' applies as in the other GetDataRow overloads.
            Dim drTransaction As clsDrTransaction = Nothing
            Dim strSql As String

            Try

                'Build Select statement.
                strSql = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] WHERE [fldTransactionID] = @fldTransactionID"

                'Execute command.
                Using sqlCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    sqlCommand.CommandTimeout = 60
                    ' The command runs inside stTransaction, so the lookup sees uncommitted
                    ' changes made earlier in that same transaction.
                    sqlCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                    Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
                        Using tbl As New clsDtTransaction
                            sqlDataAdapter.Fill(tbl)
                            'Take the first row returned.
                            If tbl.Rows.Count > 0 Then
                                'Set the DtXXXX object as a DrXXXX object.
                                ' This row retains a reference to the DtXXXX object holding it.
                                drTransaction = CType(tbl.Rows(0), clsDrTransaction)
                            End If
                        End Using
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.GetDataRow: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try

            Return drTransaction

        End Using

    End Function

#End Region

End Class
