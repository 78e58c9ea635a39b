Imports System.Text.RegularExpressions
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTRANSACTION

    '==========================================================================
    ' METHODS:	Retrieval by unique index and/or foreign key
    '==========================================================================

    ''' <summary>
    ''' Retrieves data into a clsDsTRANSACTION from table "TRANSACTION" using the supplied transaction and connection objects, ordering by the supplied field name string and filtering on the supplied parameters
    ''' </summary>
    ''' <param name="strOrderBy">A string containing a valid field name optionally followed by the keywords ASC or DESC, to specify the ordering</param>
    ''' <param name="scConnection">An OPEN SqlConnection object</param>
    ''' <param name="stTransaction">An SqlTransaction object or NOTHING if the connection is not performing a transaction</param>
    ''' <param name="aspParams">An array of zero or more parameter objects to filter the query by, each compared for equality with the field of the same name. These parameters will be concatenated into an "AND ..." expression if more than one is provided</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsTRANSACTION

        ' Runs on the caller's connection and transaction. Each filter here is an equality test,
        ' unlike the Like variants, and the result is sorted by the checked ORDER BY text.
        Using objPerformanceTracer As New TraceObject()

            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter

                ' Construct the SQL
                Dim astrWhere As New List(Of String)
                ' TRANSACTION is bracketed because it is a T-SQL reserved word. Fill maps result
                ' columns to the dataset table by name, so the names listed here must match that
                ' table's columns exactly as spelt.
                strSQL = "SELECT [fldTransactionID], " & _
                    "[fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                    "[fldPackageCode], [fldTransactionDateTime], " & _
                    "[fldTransactionExpiryOffset], [fldTransactionExpiryDate], " & _
                    "[fldTransactionPieces], [fldTransactionNetWeight], " & _
                    "[fldTransactionExport], [fldOperatorCode], " & _
                    "[fldTransactionCarton], " & _
                    "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                    "[fldTransactionPC], " & _
                    "[fldBatchID], " & _
                    "[fldTrasnactionMark], " & _
                    "[fldTrasnactionNote], " & _
                    "[fldTransactionSupplier], " & _
                    "[fldTransactionTareWeight], " & _
                    "[fldTransactionPrice], " & _
                    "[fldTransactionCustomer], " & _
                    "[fldExternalSerial] " & _
                    "FROM [TRANSACTION]"
                For Each aspParam In aspParams
                    ' The '@' is required because one name serves both as the SQL placeholder and,
                    ' once stripped, as the column name. This exception is raised inside the Try,
                    ' so callers receive it as the InnerException of the wrapping
                    ' ApplicationException.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' The column name is the parameter name with its '@' removed, so
                    ' "@fldProductCode" yields "[fldProductCode] = @fldProductCode". Trim strips
                    ' '@' from both ends of the name. The name is not checked against the selected
                    ' columns, and an unknown column fails only when the query runs.
                    astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next aspParam
                ' With no parameters the WHERE clause is left off and every row in the table is
                ' returned. Several filters are joined with AND in the order they were given.
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If
                ' ORDER BY cannot be parameterised, so the checked text is appended directly.
                ' CheckOrderBy runs here, before the command is built, so a rejected clause never
                ' reaches the server.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                ' stTransaction must be the transaction currently open on scConnection, or Nothing
                ' when there is none. ADO.NET refuses to run a command that lacks it on a
                ' connection with a pending local transaction. The connection belongs to the
                ' caller and is not closed here.
                Using sqlInsert As New SqlCommand(strSQL, scConnection, stTransaction)

                    ' 5 second delay if timeout
                    sqlInsert.CommandTimeout = 5

                    Dim pcoParams As SqlParameterCollection = sqlInsert.Parameters
                    ' The caller's own SqlParameter objects are attached to this command. A
                    ' parameter can belong to only one SqlParameterCollection at a time, so
                    ' parameters already added to another command cause AddRange to throw
                    ' ArgumentException. Pass new parameter objects on each call.
                    pcoParams.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(sqlInsert)

                        GetDataSetSort = New clsDsTRANSACTION
                        ' The dataset is created before Fill, so a clsDsTRANSACTION is returned
                        ' even when no row matches, with an empty TRANSACTION table. If Fill
                        ' throws, the catch below wraps the error and no dataset is returned.
                        sdaAdapter.Fill(GetDataSetSort, "TRANSACTION")

                    End Using      ' sdaAdapter

                End Using       ' sqlInsert

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                ' ThreadAbortException is caught ahead of the general handler and rethrown
                ' unchanged, so an abort is never turned into an ApplicationException.
                objPerformanceTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception
                objPerformanceTracer.Exception(exError)
                ' Every other failure, including a command timeout after 5 seconds and SQL errors
                ' such as an unknown column, is rethrown as ApplicationException with the original
                ' exception kept as InnerException.
                Throw New ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try

        End Using       ' objPerformanceTracer

    End Function

    ''' <summary>
    ''' Retrieves data into a clsDsTRANSACTION from table "TRANSACTION" using the supplied transaction and connection objects and filtering on the supplied parameters
    ''' </summary>
    ''' <param name="scConnection">An OPEN SqlConnection object</param>
    ''' <param name="stTransaction">An SqlTransaction object or NOTHING if the connection is not performing a transaction</param>
    ''' <param name="aspParams">An array of zero or more parameter objects to filter the query by. Parameters with string values use the LIKE comparison whereas other types use an equality comparison. These parameters will be concatenated into an "AND ..." expression if more than one is provided</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsTRANSACTION

        ' Same query as GetDataSetSort without ORDER BY, so row order is whatever the server
        ' returns. String-valued filters use LIKE.
        Using objPerformanceTracer As New TraceObject()

            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter

                ' Construct the SQL
                Dim astrWhere As New List(Of String)
                strSQL = "SELECT [fldTransactionID], " & _
                    "[fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                    "[fldPackageCode], [fldTransactionDateTime], " & _
                    "[fldTransactionExpiryOffset], [fldTransactionExpiryDate], " & _
                    "[fldTransactionPieces], [fldTransactionNetWeight], " & _
                    "[fldTransactionExport], [fldOperatorCode], " & _
                    "[fldTransactionCarton], " & _
                    "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                    "[fldTransactionPC], " & _
                    "[fldBatchID], " & _
                    "[fldTrasnactionMark], " & _
                    "[fldTrasnactionNote], " & _
                    "[fldTransactionSupplier], " & _
                    "[fldTransactionTareWeight], " & _
                    "[fldTransactionPrice], " & _
                    "[fldTransactionCustomer], " & _
                    "[fldExternalSerial] " & _
                    "FROM [TRANSACTION]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' The choice follows the runtime type of Value, not the parameter's DbType.
                    ' Any String value becomes a LIKE, even one without wildcards, so the caller
                    ' supplies '%' or '_' where wanted; for example, "@fldProductEAN" set to
                    ' "501%" matches EANs beginning with 501. A DBNull value or no value at all is
                    ' not a String and takes the equality branch.
                    If TypeOf aspParam.Value Is String Then
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next aspParam
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If

                Using sqlInsert As New SqlCommand(strSQL, scConnection, stTransaction)

                    ' 5 second delay if timeout
                    sqlInsert.CommandTimeout = 5

                    Dim pcoParams As SqlParameterCollection = sqlInsert.Parameters
                    pcoParams.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(sqlInsert)

                        GetDataSetLike = New clsDsTRANSACTION
                        sdaAdapter.Fill(GetDataSetLike, "TRANSACTION")

                    End Using      ' sdaAdapter

                End Using       ' sqlInsert

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                objPerformanceTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception
                objPerformanceTracer.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try

        End Using       ' objPerformanceTracer

    End Function

    ''' <summary>
    ''' Retrieves data into a clsDsTRANSACTION from table "TRANSACTION" using the supplied transaction and connection objects, ordering by the supplied field name string and filtering on the supplied parameters
    ''' </summary>
    ''' <param name="strOrderBy">A string containing a valid field name optionally followed by the keywords ASC or DESC, to specify the ordering</param>
    ''' <param name="scConnection">An OPEN SqlConnection object</param>
    ''' <param name="stTransaction">An SqlTransaction object or NOTHING if the connection is not performing a transaction</param>
    ''' <param name="aspParams">An array of zero or more parameter objects to filter the query by. Parameters with string values use the LIKE comparison whereas other types use an equality comparison. These parameters will be concatenated into an "AND ..." expression if more than one is provided</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsTRANSACTION

        ' Combines the LIKE filtering of GetDataSetLike with the checked ORDER BY of
        ' GetDataSetSort.
        Using objPerformanceTracer As New TraceObject()

            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter

                ' Construct the SQL
                Dim astrWhere As New List(Of String)
                strSQL = "SELECT [fldTransactionID], " & _
                    "[fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                    "[fldPackageCode], [fldTransactionDateTime], " & _
                    "[fldTransactionExpiryOffset], [fldTransactionExpiryDate], " & _
                    "[fldTransactionPieces], [fldTransactionNetWeight], " & _
                    "[fldTransactionExport], [fldOperatorCode], " & _
                    "[fldTransactionCarton], " & _
                    "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                    "[fldTransactionPC], " & _
                    "[fldBatchID], " & _
                    "[fldTrasnactionMark], " & _
                    "[fldTrasnactionNote], " & _
                    "[fldTransactionSupplier], " & _
                    "[fldTransactionTareWeight], " & _
                    "[fldTransactionPrice], " & _
                    "[fldTransactionCustomer], " & _
                    "[fldExternalSerial] " & _
                    "FROM [TRANSACTION]"
                ' The '@' rule, the column naming and the LIKE-versus-equality choice are the same
                ' as in GetDataSetLike.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    If TypeOf aspParam.Value Is String Then
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next aspParam
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If
                ' The clause is checked before the command is created, so an invalid sort string
                ' throws without touching the connection.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using sqlInsert As New SqlCommand(strSQL, scConnection, stTransaction)

                    ' 5 second delay if timeout
                    sqlInsert.CommandTimeout = 5

                    Dim pcoParams As SqlParameterCollection = sqlInsert.Parameters
                    ' As in GetDataSetSort, the caller's parameter objects become members of this
                    ' command's collection and cannot be reused in another command.
                    pcoParams.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(sqlInsert)

                        GetDataSetLikeSort = New clsDsTRANSACTION
                        sdaAdapter.Fill(GetDataSetLikeSort, "TRANSACTION")

                    End Using      ' sdaAdapter

                End Using       ' sqlInsert

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                objPerformanceTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception
                objPerformanceTracer.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try

        End Using       ' objPerformanceTracer

    End Function

    ''' <summary>
    ''' Retrieves data into a clsDsTRANSACTION from table "TRANSACTION" using the supplied transaction and connection objects
    ''' </summary>
    ''' <param name="scConnection">An OPEN SqlConnection object</param>
    ''' <param name="stTransaction">An SqlTransaction object or NOTHING if the connection is not performing a transaction</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal lngfldTransactionID As Long) As clsDsTRANSACTION

        ' Filters only on fldTransactionID. With no match the returned dataset's table is empty
        ' rather than Nothing.
        Using objPerformanceTracer As New TraceObject()

            Try
                ' Construct the SQL
                Dim strSQL As String = "SELECT [fldTransactionID], " & _
                    "[fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                    "[fldPackageCode], [fldTransactionDateTime], " & _
                    "[fldTransactionExpiryOffset], [fldTransactionExpiryDate], " & _
                    "[fldTransactionPieces], [fldTransactionNetWeight], " & _
                    "[fldTransactionExport], [fldOperatorCode], " & _
                    "[fldTransactionCarton], " & _
                    "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                    "[fldTransactionPC], " & _
                    "[fldBatchID], " & _
                    "[fldTrasnactionMark], " & _
                    "[fldTrasnactionNote], " & _
                    "[fldTransactionSupplier], " & _
                    "[fldTransactionTareWeight], " & _
                    "[fldTransactionPrice], " & _
                    "[fldTransactionCustomer], " & _
                    "[fldExternalSerial] " & _
                    "FROM [TRANSACTION] " & _
                    "WHERE [fldTransactionID] = @fldTransactionID"

                Using sqlInsert As New SqlCommand(strSQL, scConnection, stTransaction)

                    ' 5 second delay if timeout
                    sqlInsert.CommandTimeout = 5

                    With sqlInsert.Parameters
                        ' AddWithValue infers bigint from the Long. The name here must stay
                        ' identical to the placeholder in the WHERE text above.
                        .AddWithValue("@fldTransactionID", lngfldTransactionID)
                    End With

                    Using sdaAdapter As New SqlDataAdapter(sqlInsert)

                        GetDataSet = New clsDsTRANSACTION
                        sdaAdapter.Fill(GetDataSet, "TRANSACTION")

                    End Using      ' sdaAdapter

                End Using       ' sqlInsert

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                objPerformanceTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception
                objPerformanceTracer.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try

        End Using       ' objPerformanceTracer

    End Function    ' GetDataSet

    ''' <summary>
    ''' Retrieves a row from the "TRANSACTION" table into a clsDsTRANSACTION
    ''' </summary>
    ''' <param name="scConnection">An OPEN SqlConnection object</param>
    ''' <param name="stTransaction">An SqlTransaction object or NOTHING if the connection is not performing a transaction</param>
    ''' <param name="lngfldTransactionID"> Value for field fldTransactionID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection,
        ByVal stTransaction As SqlTransaction,
        ByVal lngfldTransactionID As Long) As clsDsTRANSACTION

        ' Builds the same query as GetDataSet by ID; only the wording of the error message
        ' differs.
        Using objPerformanceTracer As New TraceObject()

            Try
                ' Construct the SQL
                Dim strSQL As String = "SELECT [fldTransactionID], " & _
                    "[fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                    "[fldPackageCode], [fldTransactionDateTime], " & _
                    "[fldTransactionExpiryOffset], [fldTransactionExpiryDate], " & _
                    "[fldTransactionPieces], [fldTransactionNetWeight], " & _
                    "[fldTransactionExport], [fldOperatorCode], " & _
                    "[fldTransactionCarton], " & _
                    "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                    "[fldTransactionPC], " & _
                    "[fldBatchID], " & _
                    "[fldTrasnactionMark], " & _
                    "[fldTrasnactionNote], " & _
                    "[fldTransactionSupplier], " & _
                    "[fldTransactionTareWeight], " & _
                    "[fldTransactionPrice], " & _
                    "[fldTransactionCustomer], " & _
                    "[fldExternalSerial] " & _
                    "FROM [TRANSACTION] " & _
                    "WHERE [fldTransactionID] = @fldTransactionID"

                Using sqlInsert As New SqlCommand(strSQL, scConnection, stTransaction)

                    ' 5 second delay if timeout
                    sqlInsert.CommandTimeout = 5

                    With sqlInsert.Parameters
                        ' The name must match the placeholder in the WHERE text; a mismatch fails
                        ' at execution, not here.
                        .AddWithValue("@fldTransactionID", lngfldTransactionID)
                    End With

                    Using sdaAdapter As New SqlDataAdapter(sqlInsert)

                        GetRecord = New clsDsTRANSACTION
                        sdaAdapter.Fill(GetRecord, "TRANSACTION")

                    End Using      ' sdaAdapter

                End Using       ' sqlInsert

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                objPerformanceTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception
                objPerformanceTracer.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.GetRecord: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try

        End Using       ' objPerformanceTracer

    End Function    ' GetRecord

    ''' <summary>
    ''' Retrieves data into a clsDsTRANSACTION from table "TRANSACTION" using the supplied transaction and connection objects and filtering on the supplied parameters
    ''' </summary>
    ''' <param name="scConnection">An OPEN SqlConnection object</param>
    ''' <param name="stTransaction">An SqlTransaction object or NOTHING if the connection is not performing a transaction</param>
    ''' <param name="aspParams">An array of zero or more parameter objects to filter the query by, each compared for equality with the field of the same name. These parameters will be concatenated into an "AND ..." expression if more than one is provided</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsTRANSACTION

        ' Equality filters on the caller's connection and transaction, with no sort. Despite the
        ' name, every matching row is returned, not just one.
        Using objPerformanceTracer As New TraceObject()

            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter

                ' Construct the SQL
                Dim astrWhere As New List(Of String)
                strSQL = "SELECT [fldTransactionID], " & _
                    "[fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                    "[fldPackageCode], [fldTransactionDateTime], " & _
                    "[fldTransactionExpiryOffset], [fldTransactionExpiryDate], " & _
                    "[fldTransactionPieces], [fldTransactionNetWeight], " & _
                    "[fldTransactionExport], [fldOperatorCode], " & _
                    "[fldTransactionCarton], " & _
                    "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                    "[fldTransactionPC], " & _
                    "[fldBatchID], " & _
                    "[fldTrasnactionMark], " & _
                    "[fldTrasnactionNote], " & _
                    "[fldTransactionSupplier], " & _
                    "[fldTransactionTareWeight], " & _
                    "[fldTransactionPrice], " & _
                    "[fldTransactionCustomer], " & _
                    "[fldExternalSerial] " & _
                    "FROM [TRANSACTION]"
                ' Same '@' check and column naming as GetDataSetSort; every filter is an equality
                ' test.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next aspParam
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If

                Using sqlInsert As New SqlCommand(strSQL, scConnection, stTransaction)

                    ' 5 second delay if timeout
                    sqlInsert.CommandTimeout = 5

                    Dim pcoParams As SqlParameterCollection = sqlInsert.Parameters
                    ' The caller's parameter objects are attached, so they cannot already belong
                    ' to another command's collection.
                    pcoParams.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(sqlInsert)

                        GetRecord = New clsDsTRANSACTION
                        sdaAdapter.Fill(GetRecord, "TRANSACTION")

                    End Using      ' sdaAdapter

                End Using       ' sqlInsert

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                objPerformanceTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception
                objPerformanceTracer.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.GetRecord: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try

        End Using       ' objPerformanceTracer

    End Function

    ''' <summary>
    ''' Retrieves data into a clsDsTRANSACTION from table "TRANSACTION" using the supplied transaction and connection objects and filtering on the supplied parameters
    ''' </summary>
    ''' <param name="scConnection">An OPEN SqlConnection object</param>
    ''' <param name="stTransaction">An SqlTransaction object or NOTHING if the connection is not performing a transaction</param>
    ''' <param name="aspParams">An array of zero or more parameter objects to filter the query by. Parameters with string values use the LIKE comparison whereas other types use an equality comparison. These parameters will be concatenated into an "AND ..." expression if more than one is provided</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsTRANSACTION

        ' Same as GetDataSetLike, so String values use LIKE and need their own wildcards; every
        ' matching row is returned.
        Using objPerformanceTracer As New TraceObject()

            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter

                ' Construct the SQL
                Dim astrWhere As New List(Of String)
                strSQL = "SELECT [fldTransactionID], " & _
                    "[fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                    "[fldPackageCode], [fldTransactionDateTime], " & _
                    "[fldTransactionExpiryOffset], [fldTransactionExpiryDate], " & _
                    "[fldTransactionPieces], [fldTransactionNetWeight], " & _
                    "[fldTransactionExport], [fldOperatorCode], " & _
                    "[fldTransactionCarton], " & _
                    "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                    "[fldTransactionPC], " & _
                    "[fldBatchID], " & _
                    "[fldTrasnactionMark], " & _
                    "[fldTrasnactionNote], " & _
                    "[fldTransactionSupplier], " & _
                    "[fldTransactionTareWeight], " & _
                    "[fldTransactionPrice], " & _
                    "[fldTransactionCustomer], " & _
                    "[fldExternalSerial] " & _
                    "FROM [TRANSACTION]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Only the runtime type of Value decides between LIKE and equality, as in
                    ' GetDataSetLike.
                    If TypeOf aspParam.Value Is String Then
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
                    Else
                        astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                    End If
                Next aspParam
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If

                Using sqlInsert As New SqlCommand(strSQL, scConnection, stTransaction)

                    ' 5 second delay if timeout
                    sqlInsert.CommandTimeout = 5

                    Dim pcoParams As SqlParameterCollection = sqlInsert.Parameters
                    ' The caller's parameter objects are attached, so they cannot already belong
                    ' to another command's collection.
                    pcoParams.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(sqlInsert)

                        GetRecordLike = New clsDsTRANSACTION
                        sdaAdapter.Fill(GetRecordLike, "TRANSACTION")

                    End Using      ' sdaAdapter

                End Using       ' sqlInsert

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                objPerformanceTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception
                objPerformanceTracer.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.GetRecord: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try

        End Using       ' objPerformanceTracer

    End Function

    '==========================================================================
    ' FILL METHODS: These open their own connection using the global
    '		connection string and fill the supplied DataSet
    '==========================================================================
    ''' <summary>
    ''' Fill a clsDsTRANSACTION with a 'select *'
    ''' </summary>
    ''' <param name="dsDataSet">clsDsTRANSACTION to be filled</param>
    ''' <remarks></remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)

        ' Reads the whole table with no filter or sort, into the caller's dataset rather than a
        ' new one.
        Using objPerformanceTracer As New TraceObject()

            Try
                ' Construct the SQL
                Dim strSQL As String = "SELECT [fldTransactionID], " & _
                    "[fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                    "[fldPackageCode], [fldTransactionDateTime], " & _
                    "[fldTransactionExpiryOffset], [fldTransactionExpiryDate], " & _
                    "[fldTransactionPieces], [fldTransactionNetWeight], " & _
                    "[fldTransactionExport], [fldOperatorCode], " & _
                    "[fldTransactionCarton], " & _
                    "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                    "[fldTransactionPC], " & _
                    "[fldBatchID], " & _
                    "[fldTrasnactionMark], " & _
                    "[fldTrasnactionNote], " & _
                    "[fldTransactionSupplier], " & _
                    "[fldTransactionTareWeight], " & _
                    "[fldTransactionPrice], " & _
                    "[fldTransactionCustomer], " & _
                    "[fldExternalSerial] " & _
                    "FROM [TRANSACTION]"

                ' The Fill methods open and dispose their own connection from
                ' g_strConnectionString, so they take no transaction and always run outside any
                ' transaction the caller holds.
                Using sqlInsert As New SqlConnection(g_strConnectionString)
                    sqlInsert.Open()

                    Using cmdSelect As New SqlCommand(strSQL, sqlInsert)

                        ' 5 second delay if timeout
                        cmdSelect.CommandTimeout = 5

                        Using sdaAdapter As New SqlDataAdapter(cmdSelect)
                            ' Fill adds to the caller's dataset rather than replacing it. The
                            ' TRANSACTION table is created if it is absent and existing rows stay;
                            ' when that table has a primary key, incoming rows with a matching key
                            ' refresh the existing row instead of being added.
                            sdaAdapter.Fill(dsDataSet, "TRANSACTION")
                        End Using      ' sdaAdapter

                    End Using       ' cmdSelect

                    sqlInsert.Close()
                End Using       ' sqlInsert

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                objPerformanceTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception
                objPerformanceTracer.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try

        End Using       ' objPerformanceTracer

    End Sub

    ''' <summary>
    ''' Fill a clsDsTRANSACTION with a 'select *'
    ''' </summary>
    ''' <param name="dsDataSet">clsDsTRANSACTION to be filled</param>
    ''' <param name="strOrderBy">A string containing a valid field name optionally followed by the keywords ASC or DESC, to specify the ordering</param>
    ''' <remarks></remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)

        ' The ORDER BY text is checked while the SQL string is built, before the connection is
        ' opened, so an invalid clause costs no connection.
        Using objPerformanceTracer As New TraceObject()

            Try
                ' Construct the SQL
                Dim strSQL As String = "SELECT [fldTransactionID], " & _
                    "[fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                    "[fldPackageCode], [fldTransactionDateTime], " & _
                    "[fldTransactionExpiryOffset], [fldTransactionExpiryDate], " & _
                    "[fldTransactionPieces], [fldTransactionNetWeight], " & _
                    "[fldTransactionExport], [fldOperatorCode], " & _
                    "[fldTransactionCarton], " & _
                    "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                    "[fldTransactionPC], " & _
                    "[fldBatchID], " & _
                    "[fldTrasnactionMark], " & _
                    "[fldTrasnactionNote], " & _
                    "[fldTransactionSupplier], " & _
                    "[fldTransactionTareWeight], " & _
                    "[fldTransactionPrice], " & _
                    "[fldTransactionCustomer], " & _
                    "[fldExternalSerial] " & _
                    "FROM [TRANSACTION] " & _
                    "ORDER BY " & CheckOrderBy(strOrderBy)

                Using sqlInsert As New SqlConnection(g_strConnectionString)
                    sqlInsert.Open()

                    Using cmdSelect As New SqlCommand(strSQL, sqlInsert)

                        ' 5 second delay if timeout
                        cmdSelect.CommandTimeout = 5

                        Using sdaAdapter As New SqlDataAdapter(cmdSelect)
                            ' Rows are added to whatever the TRANSACTION table of dsDataSet
                            ' already holds, in the requested order.
                            sdaAdapter.Fill(dsDataSet, "TRANSACTION")
                        End Using      ' sdaAdapter

                    End Using       ' cmdSelect

                    sqlInsert.Close()
                End Using       ' sqlInsert

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                objPerformanceTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception
                objPerformanceTracer.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try

        End Using       ' objPerformanceTracer

    End Sub

    ''' <summary>
    ''' Fill a clsDsTRANSACTION with a 'select *'
    ''' </summary>
    ''' <param name="dsDataSet">clsDsTRANSACTION to be filled</param>
    ''' <param name="aspParams">An array of zero or more parameter objects to filter the query by, each compared for equality with the field of the same name. These parameters will be concatenated into an "AND ..." expression if more than one is provided</param>
    ''' <remarks></remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)

        ' Equality filters on a private connection. With no parameters every row is read, exactly
        ' as in Fill without parameters.
        Using objPerformanceTracer As New TraceObject()

            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter

                ' Construct the SQL
                Dim astrWhere As New List(Of String)
                strSQL = "SELECT [fldTransactionID], " & _
                    "[fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                    "[fldPackageCode], [fldTransactionDateTime], " & _
                    "[fldTransactionExpiryOffset], [fldTransactionExpiryDate], " & _
                    "[fldTransactionPieces], [fldTransactionNetWeight], " & _
                    "[fldTransactionExport], [fldOperatorCode], " & _
                    "[fldTransactionCarton], " & _
                    "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                    "[fldTransactionPC], " & _
                    "[fldBatchID], " & _
                    "[fldTrasnactionMark], " & _
                    "[fldTrasnactionNote], " & _
                    "[fldTransactionSupplier], " & _
                    "[fldTransactionTareWeight], " & _
                    "[fldTransactionPrice], " & _
                    "[fldTransactionCustomer], " & _
                    "[fldExternalSerial] " & _
                    "FROM [TRANSACTION]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' The column name is the parameter name without its '@', as in GetDataSetSort.
                    astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next aspParam
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If

                Using sqlInsert As New SqlConnection(g_strConnectionString)
                    sqlInsert.Open()

                    Using cmdSelect As New SqlCommand(strSQL, sqlInsert)

                        ' 5 second delay if timeout
                        cmdSelect.CommandTimeout = 5

                        Dim pcoParams As SqlParameterCollection = cmdSelect.Parameters
                        ' The caller's parameter objects are attached to this command and cannot
                        ' already belong to another command's collection.
                        pcoParams.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(cmdSelect)
                            sdaAdapter.Fill(dsDataSet, "TRANSACTION")
                        End Using      ' sdaAdapter

                    End Using       ' cmdSelect

                    sqlInsert.Close()
                End Using       ' sqlInsert

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                objPerformanceTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception
                objPerformanceTracer.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try

        End Using       ' objPerformanceTracer

    End Sub

    ''' <summary>
    ''' Fill a clsDsTRANSACTION with a 'select *'
    ''' </summary>
    ''' <param name="dsDataSet">clsDsTRANSACTION to be filled</param>
    ''' <param name="strOrderBy">A string containing a valid field name optionally followed by the keywords ASC or DESC, to specify the ordering</param>
    ''' <param name="aspParams">An array of zero or more parameter objects to filter the query by, each compared for equality with the field of the same name. These parameters will be concatenated into an "AND ..." expression if more than one is provided</param>
    ''' <remarks></remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)

        ' Equality filters plus the checked sort, on a private connection outside any caller
        ' transaction.
        Using objPerformanceTracer As New TraceObject()

            Try
                Dim strSQL As String
                Dim aspParam As SqlParameter

                ' Construct the SQL
                Dim astrWhere As New List(Of String)
                strSQL = "SELECT [fldTransactionID], " & _
                    "[fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
                    "[fldPackageCode], [fldTransactionDateTime], " & _
                    "[fldTransactionExpiryOffset], [fldTransactionExpiryDate], " & _
                    "[fldTransactionPieces], [fldTransactionNetWeight], " & _
                    "[fldTransactionExport], [fldOperatorCode], " & _
                    "[fldTransactionCarton], " & _
                    "[fldProductEAN], [fldTransactionStateID], [fldTransactionSold], " & _
                    "[fldTransactionPC], " & _
                    "[fldBatchID], " & _
                    "[fldTrasnactionMark], " & _
                    "[fldTrasnactionNote], " & _
                    "[fldTransactionSupplier], " & _
                    "[fldTransactionTareWeight], " & _
                    "[fldTransactionPrice], " & _
                    "[fldTransactionCustomer], " & _
                    "[fldExternalSerial] " & _
                    "FROM [TRANSACTION]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    astrWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
                Next aspParam
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If
                ' Checked before the connection is opened, so a rejected clause throws without
                ' connecting.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using sqlInsert As New SqlConnection(g_strConnectionString)
                    sqlInsert.Open()

                    Using cmdSelect As New SqlCommand(strSQL, sqlInsert)

                        ' 5 second delay if timeout
                        cmdSelect.CommandTimeout = 5

                        Dim pcoParams As SqlParameterCollection = cmdSelect.Parameters
                        ' The caller's parameter objects are attached to this command and cannot
                        ' already belong to another command's collection.
                        pcoParams.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(cmdSelect)
                            sdaAdapter.Fill(dsDataSet, "TRANSACTION")
                        End Using      ' sdaAdapter

                    End Using       ' cmdSelect

                    sqlInsert.Close()
                End Using       ' sqlInsert

            Catch exThreadAbortException As System.Threading.ThreadAbortException
                objPerformanceTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception
                objPerformanceTracer.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTION.Fill: Error retrieving data from table ""TRANSACTION"": " & exError.Message, exError)

            End Try

        End Using       ' objPerformanceTracer

    End Sub

    ''' <summary>
    ''' Rejects an ORDER BY clause that is anything but a list of field names, each with an optional ASC or DESC
    ''' </summary>
    ''' <param name="strOrderBy">The ORDER BY clause to check</param>
    ''' <returns>The unchanged clause</returns>
    ''' <remarks></remarks>
    Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
        ' Only a comma-separated list of column names, each plain or bracketed, optionally dotted
        ' and followed by ASC or DESC, passes. For example, "fldTransactionDateTime DESC,
        ' [fldTransactionID]" is accepted, while anything holding a semicolon, quote, parenthesis,
        ' "--" or a further word is rejected. The pattern does not check that the names are real
        ' columns, so an unknown name fails later when the query runs.
        If Not String.IsNullOrEmpty(strOrderBy) AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            ' This is thrown before any command exists. The calling method's general catch then
            ' wraps it in a second ApplicationException.
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' A null or empty clause skips the pattern check and is returned unchanged.
        Return strOrderBy
    End Function

End Class
