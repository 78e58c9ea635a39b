Imports System.Data.SqlClient
Imports System.Globalization

Partial Public NotInheritable Class clsDbTRANSACTION

    ''' <summary>
    ''' Retrieves data from table "TRANSACTION" in db, and loads data into given DataSet
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to load data into</param>
    ''' <param name="scConnection">SqlConnection to use to access db</param>
    ''' <param name="stTransaction">SqlTransaction to use to query db</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using objTrace As New modPerformance.TraceObject
            Try
                ' The loaded DataTable gets its columns from this list. The names must match the
                ' database columns exactly as written here.
                Dim strSQL As String = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]"
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    ' The command is given 5 seconds instead of the default 30. A slower query
                    ' fails with a SqlException, which the catch below wraps in an
                    ' ApplicationException.
                    cmdToExecute.CommandTimeout = 5
                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        ' SqlDataAdapter.Fill opens a closed connection and closes it again
                        ' afterwards, but leaves an open one open. Rows are added to the
                        ' "TRANSACTION" table. When that table has a primary key, a row with the
                        ' same key is refreshed; without a key, rows are appended again.
                        daAdapter.Fill(dsDataSet, "TRANSACTION")
                    End Using
                    'End using daAdapter
                End Using
                'End using cmdToExecute
            Catch Threadex As System.Threading.ThreadAbortException
                objTrace.Exception(Threadex)
                ' A thread abort is logged and rethrown unchanged rather than wrapped, so callers
                ' still see a ThreadAbortException.
                Throw

            Catch ex As Exception
                'Loging Exceptional Information :
                objTrace.Exception(ex)
                ' Every other exception is wrapped in an ApplicationException. The original is
                ' kept as InnerException, and its message is added to the text.
                Throw New System.ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Retrieves data from table "TRANSACTION" in db, and loads data into given DataSet, sorted by given order
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to load data into</param>
    ''' <param name="strOrderBy">String containing fields to order by, ie "fldID DESC, fldName ASC"</param>
    ''' <param name="scConnection">SqlConnection to use to access db</param>
    ''' <param name="stTransaction">SqlTransaction to use to query db</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using objTrace As New modPerformance.TraceObject
            Try
                ' strOrderBy is appended to the SQL text unchanged. It must therefore be a
                ' non-empty, valid ORDER BY list of columns in this table. An empty string leaves
                ' "ORDER BY" with nothing after it, and SQL Server rejects the statement.
                Dim strSQL As String = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION] ORDER BY " + strOrderBy
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 5
                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        daAdapter.Fill(dsDataSet, "TRANSACTION")
                    End Using
                    'End using daAdapter
                End Using
                'End using cmdToExecute
            Catch Threadex As System.Threading.ThreadAbortException
                objTrace.Exception(Threadex)
                Throw

            Catch ex As Exception
                'Loging Exceptional Information :
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Retrieves data from table "TRANSACTION" in db, and loads data into given DataSet, filtered by given clause
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to load data into</param>
    ''' <param name="scConnection">SqlConnection to use to access db</param>
    ''' <param name="stTransaction">SqlTransaction to use to query db</param>
    ''' <param name="aspParams">array of SqlParameters containing data to add to WHERE clause</param>
    Friend Shared Sub Fill(ByVal dsDataSet as DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim lstrWhereParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]"
                Dim spParam As SqlParameter
                For Each spParam In aspParams
                    ' This check runs inside the Try block. Its ApplicationException is therefore
                    ' caught below and rethrown wrapped, with the original as InnerException.
                    If (Not (spParam.ParameterName.StartsWith("@"))) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' The column name is taken from the parameter name with the '@' trimmed,
                        ' so "@fldBatchID" filters on [fldBatchID]. The name must match a column
                        ' of TRANSACTION exactly.
                        lstrWhereParams.Add("["& spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' Every condition is joined with AND. For example, two parameters
                ' "@fldProductCode" and "@fldGradeCode" give "WHERE [fldProductCode] =
                ' @fldProductCode AND [fldGradeCode] = @fldGradeCode". With no parameters every
                ' row is loaded.
                If (lstrWhereParams.Count>0) Then strSQL += " WHERE " & Join(lstrWhereParams.ToArray, " AND ")

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 5
                    ' These SqlParameter objects become part of this command's parameter
                    ' collection. A SqlParameter can belong to only one collection at a time, so
                    ' callers should pass fresh parameter objects on each call.
                    cmdToExecute.Parameters.AddRange(aspParams)
                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        daAdapter.Fill(dsDataSet, "TRANSACTION")
                    End Using
                    'End using daAdapter
                End Using
                'End using cmdToExecute
            Catch Threadex As System.Threading.ThreadAbortException
                objTrace.Exception(Threadex)
                Throw

            Catch ex As Exception
                'Loging Exceptional Information :
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Retrieves data from table "TRANSACTION" in db, and loads data into given DataSet, filtered by given clause, and sorted by given order
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to load data into</param>
    ''' <param name="strOrderBy">String containing fields to order by, ie "fldID DESC, fldName ASC"</param>
    ''' <param name="scConnection">SqlConnection to use to access db</param>
    ''' <param name="stTransaction">SqlTransaction to use to query db</param>
    ''' <param name="aspParams">array of SqlParameters containing data to add to WHERE clause</param>
    Friend Shared Sub FillSort(ByVal dsDataSet as DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim lstrWhereParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]"
                Dim spParam As SqlParameter
                For Each spParam In aspParams
                    If (Not (spParam.ParameterName.StartsWith("@"))) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstrWhereParams.Add("["& spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If (lstrWhereParams.Count>0) Then strSQL += " WHERE " & Join(lstrWhereParams.ToArray, " AND ")
                ' ORDER BY has to follow the WHERE clause, so it is appended only after the filter
                ' has been built. strOrderBy is used verbatim and must not be empty.
                strSQL += " ORDER BY " + strOrderBy

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 5
                    cmdToExecute.Parameters.AddRange(aspParams)
                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        daAdapter.Fill(dsDataSet, "TRANSACTION")
                    End Using
                    'End using daAdapter
                End Using
                'End using cmdToExecute
            Catch Threadex As System.Threading.ThreadAbortException
                objTrace.Exception(Threadex)
                Throw

            Catch ex As Exception
                'Loging Exceptional Information :
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' For each param given, generates a WHERE that performs a 'LIKE' for string params, or a '=' for all other param types, then retrieves data from table "TRANSACTION" in db, and loads data into given DataSet, filtered by generated WHERE clause
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to load data into</param>
    ''' <param name="scConnection">SqlConnection to use to access db</param>
    ''' <param name="stTransaction">SqlTransaction to use to query db</param>
    ''' <param name="aspParams">array of SqlParameters containing data to add to WHERE clause</param>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim lstrWhereParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]"
                Dim spParam As SqlParameter
                For Each spParam In aspParams
                    If (Not (spParam.ParameterName.StartsWith("@"))) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Only values whose runtime type is String get LIKE; any other value type
                        ' is compared with "=". LIKE does not add wildcards, so the caller must
                        ' put them in the value itself. For example, "ABC%" matches codes starting
                        ' with ABC, while "ABC" with no wildcard matches only the exact text.
                        If TypeOf spParam.Value Is String Then
                            lstrWhereParams.Add("["& spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            lstrWhereParams.Add("["& spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next

                If (lstrWhereParams.Count>0) Then strSQL += " WHERE " & Join(lstrWhereParams.ToArray, " AND ")

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 5
                    cmdToExecute.Parameters.AddRange(aspParams)
                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        daAdapter.Fill(dsDataSet, "TRANSACTION")
                    End Using
                    'End using daAdapter
                End Using
                'End using cmdToExecute
            Catch Threadex As System.Threading.ThreadAbortException
                objTrace.Exception(Threadex)
                Throw

            Catch ex As Exception
                'Loging Exceptional Information :
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' For each param given, generates a WHERE that performs a 'LIKE' for string params, or a '=' for all other param types, retrieves data from table "TRANSACTION" in db, and loads data into given DataSet, filtered by generated WHERE clause, and sorted by given order
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to load data into</param>
    ''' <param name="strOrderBy">String containing fields to order by, ie "fldID DESC, fldName ASC"</param>
    ''' <param name="scConnection">SqlConnection to use to access db</param>
    ''' <param name="stTransaction">SqlTransaction to use to query db</param>
    ''' <param name="aspParams">array of SqlParameters containing data to add to WHERE clause</param>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim lstrWhereParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION]"
                Dim spParam As SqlParameter
                For Each spParam In aspParams
                    If (Not (spParam.ParameterName.StartsWith("@"))) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' As in FillLike, only String values get LIKE, and any wildcards such as
                        ' "%" or "_" must already be in the value. All other types use "=".
                        If TypeOf spParam.Value Is String Then
                            lstrWhereParams.Add("["& spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            lstrWhereParams.Add("["& spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next

                If (lstrWhereParams.Count>0) Then strSQL += " WHERE " & Join(lstrWhereParams.ToArray, " AND ")
                strSQL += " ORDER BY " + strOrderBy

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 5
                    cmdToExecute.Parameters.AddRange(aspParams)
                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        daAdapter.Fill(dsDataSet, "TRANSACTION")
                    End Using
                    'End using daAdapter
                End Using
                'End using cmdToExecute
            Catch Threadex As System.Threading.ThreadAbortException
                objTrace.Exception(Threadex)
                Throw

            Catch ex As Exception
                'Loging Exceptional Information :
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Retrieves data from table "TRANSACTION" in db, and loads data into given DataSet, filtered on primary key
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to load data into</param>
    ''' <param name="scConnection">SqlConnection to use to access db</param>
    ''' <param name="stTransaction">SqlTransaction to use to query db</param>
    ''' <param name="lngfldTransactionID">Value to load data by (linked to db field "fldTransactionID")</param>
    Friend Shared Sub Fill(ByVal dsDataSet as DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldTransactionID As Long)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], [fldTransactionCustomer], [fldExternalSerial] FROM [TRANSACTION] WHERE [fldTransactionID] = @fldTransactionID"
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 5
                    ' AddWithValue infers the SQL type from the .NET value, and a Long is sent as
                    ' bigint.
                    cmdToExecute.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdToExecute)
                        daAdapter.Fill(dsDataSet, "TRANSACTION")
                    End Using
                    'End using daAdapter
                End Using
                'End using cmdToExecute
            Catch Threadex As System.Threading.ThreadAbortException
                objTrace.Exception(Threadex)
                Throw

            Catch ex As Exception
                'Loging Exceptional Information :
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Deletes data from table "TRANSACTION" in db, filtered on primary key
    ''' </summary>
    ''' <param name="lngfldTransactionID">Value to delete data by (linked to db field "fldTransactionID")</param>
    Friend Shared Sub Delete(ByVal lngfldTransactionID As Long)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "DELETE FROM [TRANSACTION] WHERE [fldTransactionID] = @fldTransactionID"
                ' This opens its own connection from g_strConnectionString. The delete therefore
                ' commits on its own and is not part of any transaction the caller has open.
                Using cnConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, cnConnection)
                        cmdToExecute.CommandTimeout = 5
                        cmdToExecute.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                        cmdToExecute.ExecuteNonQuery()
                    End Using
                    '  End using cmdToExecute
                    cnConnection.Close()
                End Using
                'End using cnConnection
            Catch Threadex As System.Threading.ThreadAbortException
                objTrace.Exception(Threadex)
                Throw

            Catch ex As Exception
                'Loging Exceptional Information :
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbTRANSACTION.Delete: Error deleting data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Deletes data from table "TRANSACTION" in db, filtered by given clause
    ''' </summary>
    ''' <param name="aspParams">array of SqlParameters containing data to add to WHERE clause</param>
    Friend Shared Sub Delete(ByVal ParamArray aspParams As SqlParameter())
        ' This deletes the rows matching all the given column = value pairs, on a connection of
        ' its own that is committed independently of the caller.
        Using objTrace As New modPerformance.TraceObject
            Try

                Dim lstrWhereParams As New List(Of String)
                Dim strSQL As String = "DELETE FROM [TRANSACTION]"
                Dim spParam As SqlParameter
                ' The connection is opened before the parameter names are checked. A bad name
                ' still throws, and the Using block then disposes the connection.
                Using cnConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    For Each spParam In aspParams
                        If (Not (spParam.ParameterName.StartsWith("@"))) Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        Else
                            lstrWhereParams.Add("["& spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    Next

                    ' When aspParams is empty no WHERE is added, so this statement deletes every
                    ' row in the TRANSACTION table.
                    If (lstrWhereParams.Count>0) Then strSQL += " WHERE " & Join(lstrWhereParams.ToArray, " AND ")
                    Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, cnConnection)
                        cmdToExecute.CommandTimeout = 5
                        cmdToExecute.Parameters.AddRange(aspParams)
                        cmdToExecute.ExecuteNonQuery()
                    End Using
                    '  End using cmdToExecute
                    cnConnection.Close()
                End Using
                'End using cnConnection
            Catch Threadex As System.Threading.ThreadAbortException
                objTrace.Exception(Threadex)
                Throw

            Catch ex As Exception
                'Loging Exceptional Information :
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbTRANSACTION.Delete: Error deleting data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Deletes data from table "TRANSACTION" in db, filtered on primary key
    ''' </summary>
    ''' <param name="lngfldTransactionID">Value to delete data by (linked to db field "fldTransactionID")</param>
    ''' <param name="scConnection">SqlConnection to use to access db</param>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal lngfldTransactionID As Long)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "DELETE FROM [TRANSACTION] WHERE [fldTransactionID] = @fldTransactionID"
                ' No transaction is passed, so this overload only works on an open connection with
                ' no pending local transaction. SqlCommand refuses to execute on a connection that
                ' has one unless the command's Transaction is set.
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 5
                    cmdToExecute.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                    cmdToExecute.ExecuteNonQuery()
                End Using
                '  End using cmdToExecute
            Catch Threadex As System.Threading.ThreadAbortException
                objTrace.Exception(Threadex)
                Throw

            Catch ex As Exception
                'Loging Exceptional Information :
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbTRANSACTION.Delete: Error deleting data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes data from table "TRANSACTION" in db, filtered by given clause
    ''' </summary>
    ''' <param name="scConnection">SqlConnection to use to access db</param>
    ''' <param name="aspParams">array of SqlParameters containing data to add to WHERE clause</param>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim lstrWhereParams As New List(Of String)
                Dim strSQL As String = "DELETE FROM [TRANSACTION]"
                Dim spParam As SqlParameter
                For Each spParam In aspParams
                    If (Not (spParam.ParameterName.StartsWith("@"))) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstrWhereParams.Add("["& spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' When aspParams is empty no WHERE is added, so this statement deletes every row
                ' in the TRANSACTION table.
                If (lstrWhereParams.Count>0) Then strSQL += " WHERE " & Join(lstrWhereParams.ToArray, " AND ")
                ' No transaction is passed, so the connection must be open and have no pending
                ' local transaction. Otherwise ExecuteNonQuery throws.
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 5
                    cmdToExecute.Parameters.AddRange(aspParams)
                    cmdToExecute.ExecuteNonQuery()
                End Using
                '  End using cmdToExecute
            Catch Threadex As System.Threading.ThreadAbortException
                objTrace.Exception(Threadex)
                Throw

            Catch ex As Exception
                'Loging Exceptional Information :
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbTRANSACTION.Delete: Error deleting data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes data from table "TRANSACTION" in db, filtered on primary key
    ''' </summary>
    ''' <param name="scConnection">SqlConnection to use to access db</param>
    ''' <param name="stTransaction">SqlTransaction to use to query db</param>
    ''' <param name="lngfldTransactionID">Value to delete data by (linked to db field "fldTransactionID")</param>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldTransactionID As Long)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "DELETE FROM [TRANSACTION] WHERE [fldTransactionID] = @fldTransactionID"
                ' ExecuteNonQuery does not open the connection. scConnection must already be open,
                ' and stTransaction must be the transaction that is active on it, if there is one.
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 5
                    cmdToExecute.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                    cmdToExecute.ExecuteNonQuery()
                End Using
                '  End using cmdToExecute
            Catch Threadex As System.Threading.ThreadAbortException
                objTrace.Exception(Threadex)
                Throw
            Catch ex As Exception
                'Loging Exceptional Information :
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbTRANSACTION.Delete: Error deleting data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes data from table "TRANSACTION" in db, filtered by given clause
    ''' </summary>
    ''' <param name="scConnection">SqlConnection to use to access db</param>
    ''' <param name="stTransaction">SqlTransaction to use to query db</param>
    ''' <param name="aspParams">array of SqlParameters containing data to add to WHERE clause</param>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim lstrWhereParams As New List(Of String)
                Dim strSQL As String = "DELETE FROM [TRANSACTION]"
                Dim spParam As SqlParameter
                For Each spParam In aspParams
                    If (Not (spParam.ParameterName.StartsWith("@"))) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstrWhereParams.Add("["& spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' When aspParams is empty no WHERE is added, so this statement deletes every row
                ' in the TRANSACTION table.
                If (lstrWhereParams.Count>0) Then strSQL += " WHERE " & Join(lstrWhereParams.ToArray, " AND ")
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 5
                    cmdToExecute.Parameters.AddRange(aspParams)
                    cmdToExecute.ExecuteNonQuery()
                End Using
                '  End using cmdToExecute
            Catch Threadex As System.Threading.ThreadAbortException
                objTrace.Exception(Threadex)
                Throw
            Catch ex As Exception
                'Loging Exceptional Information :
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbTRANSACTION.Delete: Error deleting data from table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Localy filters given DataTable for the given parameters using their names as the field's to filter by, and returns the first resulting row or nothing if no rows are selected
    ''' </summary>
    ''' <param name="dtTable">DataTable to filter</param>
    ''' <param name="aspParams">SqlParameters containing name of field to filter by and filter value</param>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtTRANSACTION, ByVal ParamArray aspParams As SqlParameter()) As clsDrTRANSACTION
        ' This builds a DataTable.Select filter from the parameters and searches only rows already
        ' loaded in dtTable. It never queries the database.
        Using objTrace As New modPerformance.TraceObject
            Dim lstrWhereParams As List(Of String) = New List(Of String)()
            Try
                Dim lspParam As SqlParameter
                Dim lasrSelectedRows As clsDrTRANSACTION()
                For Each lspParam In aspParams
                    If (Not (lspParam.ParameterName.StartsWith("@"))) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lspParam.ParameterName)
                    Else
                        ' The String and Boolean tests come before IsNumeric so that those values
                        ' keep their own formatting. A String is quoted and escaped, and a Boolean
                        ' is written as True or False.
                        If TypeOf lspParam.Value Is String Then
                            ' Single quotes are doubled so the value stays inside its quotes in
                            ' the DataTable filter expression. For example, a value of A'B becomes
                            ' fldName = 'A''B'. Substring(1) drops only the first character, the
                            ' '@'.
                            lstrWhereParams.Add(lspParam.ParameterName.Substring(1) & " = '" & CStr(lspParam.Value).Replace("'", "''") & "'")
                        ElseIf TypeOf lspParam.Value Is Boolean Then
                            lstrWhereParams.Add(lspParam.ParameterName.Substring(1) & " = " & CStr(CBool(lspParam.Value)))
                        ElseIf TypeOf lspParam.Value Is DateTime Then
                            lstrWhereParams.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, lspParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", lspParam.Value))
                        ElseIf IsNumeric(lspParam.Value) Then
                            ' The number is formatted with the invariant culture so the decimal
                            ' separator is always '.'. For example, 12.5 becomes
                            ' "fldTransactionPrice = 12.5" even where the local culture would
                            ' write "12,5".
                            lstrWhereParams.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, lspParam.ParameterName.Substring(1) & " = {0}", lspParam.Value))
                        ElseIf TypeOf lspParam.Value Is Guid Then
                            lstrWhereParams.Add(lspParam.ParameterName.Substring(1) & " = '" & lspParam.Value.ToString() & "'")
                        Else
                            ' Any other type stops the lookup. This includes DBNull, so a null
                            ' value can never be used here. A Value of Nothing fails at GetType()
                            ' instead. Either way the error is wrapped by the catch below.
                            Throw New ApplicationException("Cannot select by data type '" & lspParam.Value.GetType().ToString() & "' on field [" & lspParam.ParameterName.Substring(1) & "]")
                        End If
                    End If
                Next lspParam

                ' With no parameters the joined filter is an empty string, and Select then returns
                ' every row of the table. DirectCast only succeeds if Select returns an array
                ' whose element type is clsDrTRANSACTION; holding such rows is not enough.
                lasrSelectedRows = DirectCast(dtTable.Select(String.Join(" AND ", lstrWhereParams.ToArray())), clsDrTRANSACTION())
                If lasrSelectedRows Is Nothing OrElse lasrSelectedRows.Length = 0 Then
                    Return Nothing
                End If

                ' When several rows match, only the first is returned and the others are ignored.
                Return lasrSelectedRows(0)
            Catch Threadex As System.Threading.ThreadAbortException
                ' The abort is rethrown unchanged. Unlike the other methods, this one does not
                ' pass it to objTrace first.
                Throw
            Catch ex As Exception
                'Loging Exceptional Information :
                objTrace.Exception(ex)
                ' Errors from Select are wrapped here with the original as InnerException. These
                ' include a bad column name or a value that cannot be compared with the column
                ' type.
                Throw New System.ApplicationException("clsDbTRANSACTION.LookupDataRowFromTable: Error filtering data in table ""TRANSACTION"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class
