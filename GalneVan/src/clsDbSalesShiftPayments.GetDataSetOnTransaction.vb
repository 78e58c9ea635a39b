Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesShiftPayments

#Region " Selections "

    ''' <summary>
    ''' Returns a typed datatable of clsDtSalesShiftPayments with records selected according to the provided 
    ''' WHERE parameters ordered in the specified order. Strings are selected for only part using LIKE. If 
    ''' the transaction parameter is Nothing, then no transaction is used.
    ''' </summary>
    ''' <param name="strOrderBy">Text of the ORDER BY clause.</param>
    ''' <param name="scConnection">A reference to the open SqlConnection object to use for this query.</param>
    ''' <param name="stTransaction">An optional reference to a SqlTransaciton object to use, or Nothing.</param>
    ''' <param name="aspParams">Field name, Value pairs for the WHERE clause. ie("@fldChars", strVal)</param>
    ''' <returns>clsDtSalesShiftPayments</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter) _
    As clsDtSalesShiftPayments
        ' The trace object spans the whole call, including the failure path, and is closed when
        ' the Using ends.
        Using tTrace As New modPerformance.TraceObject

            Dim dt As clsDtSalesShiftPayments

            Try
                'Build the SQL command text
                Dim strSQL As String
                Dim lsWhere As New List(Of String)
                ' The XML literal keeps the long SQL on one line and Value returns the plain text,
                ' so a "<" or "&" in the SQL would need XML escaping.
                strSQL = <SQL>SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]</SQL>.Value
                For Each spParam As SqlParameter In aspParams
                    ' The column name is taken from the parameter name. It must be "@" plus the
                    ' exact column name: "@fldPaymentID" yields "[fldPaymentID] = @fldPaymentID".
                    ' This throw sits inside the Try, so the Catch below wraps it in a second
                    ' ApplicationException.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        ' Only a Value whose runtime type is String gets LIKE. Numbers, dates and
                        ' DBNull fall through to "=". No wildcards are added, so the caller puts
                        ' "%" or "_" into the value; a value without them matches as "=" would.
                        lsWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Trim("@") strips "@" from both ends of the name. A Value of DBNull.Value
                        ' still produces "=", which matches no row under the default ANSI_NULLS
                        ' setting.
                        lsWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Conditions are joined with AND, so every parameter must match. With no
                ' parameters there is no WHERE and every row is returned.
                If lsWhere.Count > 0 Then strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")
                ' strOrderBy is inserted as text, not as a parameter, so it must be a valid ORDER
                ' BY list such as "[fldPaymentID] DESC".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' When the connection has a pending local transaction, SqlCommand will not run
                ' unless that transaction is passed here. Nothing is accepted only when no
                ' transaction is open.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Sixty seconds, double the SqlCommand default of 30.
                    scCommand.CommandTimeout = 60
                    ' The caller's SqlParameter objects join this command's collection. A
                    ' SqlParameter can belong to only one collection at a time, so each call needs
                    ' parameters not already added to another command.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        'Fill the DataSet
                        dt = New clsDtSalesShiftPayments
                        ' Fill uses the caller's connection and leaves an open connection open.
                        ' Zero matches give an empty table, not Nothing.
                        sdaAdapter.Fill(dt)
                    End Using
                End Using
            Catch taex As Threading.ThreadAbortException
                ' Caught apart from the general handler so an abort is rethrown unchanged instead
                ' of being wrapped. Throw keeps the original stack trace.
                tTrace.Exception(taex)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                ' The original exception stays as InnerException, and its message is repeated
                ' after the method prefix.
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try

            ' Reached only after Fill succeeds, since every failure path throws. The Using
            ' disposes tTrace on both paths.
            Return dt
        End Using
    End Function

#Region " By Primary Key "

    ''' <summary>
    ''' Returns a typed datatable of clsDtSalesShiftPayments containing exactly one or zero records according to 
    ''' the provided Primary Key. If the transaction parameter is Nothing, then no transaction is used.
    ''' </summary>
    ''' <param name="scConnection">A reference to the open SqlConnection object to use for this query.</param>
    ''' <param name="stTransaction">An optional reference to a SqlTransaciton object to use, or Nothing.</param>
    ''' <param name="lngfldSalesShiftID">&lt;fldSalesShiftID, bigint,&gt;</param>
    ''' <param name="lngfldPaymentID">&lt;fldPaymentID, bigint,&gt;</param>
    ''' <returns>clsDtSalesShiftPayments</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTable( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal lngfldSalesShiftID As Long, _
        ByVal lngfldPaymentID As Long) _
    As clsDtSalesShiftPayments
        Using tTrace As New modPerformance.TraceObject

            Dim dt As clsDtSalesShiftPayments

            Try
                ' Both parts of the composite key must match. The key columns are bigint.
                Dim strSQL As String = <SQL>SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID</SQL>.Value
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' AddWithValue with a Long infers SqlDbType.BigInt, matching the bigint key
                    ' columns.
                    scCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                    scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        'Fill the DataSet
                        dt = New clsDtSalesShiftPayments
                        ' Fills the typed table directly, so no source table name mapping is
                        ' involved.
                        sdaAdapter.Fill(dt)
                    End Using
                End Using
            Catch taex As Threading.ThreadAbortException
                tTrace.Exception(taex)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try

            Return dt
        End Using
    End Function


    ''' <summary>
    ''' Returns a typed datatable of clsDtSalesShiftPayments containing exactly one or zero records according to 
    ''' the provided Primary Key ordered by the specified order. If the transaction parameter is Nothing, then 
    ''' no transaction is used.
    ''' </summary>
    ''' <param name="strOrderBy">Text of the ORDER BY clause.</param>
    ''' <param name="scConnection">A reference to the open SqlConnection object to use for this query.</param>
    ''' <param name="stTransaction">An optional reference to a SqlTransaciton object to use, or Nothing.</param>
    ''' <param name="lngfldSalesShiftID">&lt;fldSalesShiftID, bigint,&gt;</param>
    ''' <param name="lngfldPaymentID">&lt;fldPaymentID, bigint,&gt;</param>
    ''' <returns>clsDtSalesShiftPayments</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal lngfldSalesShiftID As Long, _
        ByVal lngfldPaymentID As Long) _
    As clsDtSalesShiftPayments
        Using tTrace As New modPerformance.TraceObject

            Dim dt As clsDtSalesShiftPayments

            Try
                ' strOrderBy follows the fixed ORDER BY keyword verbatim. For a key lookup it only
                ' has to be valid SQL; it cannot change which rows match.
                Dim strSQL As String = <SQL>SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID ORDER BY </SQL>.Value & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                    scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        'Fill the DataSet
                        dt = New clsDtSalesShiftPayments
                        sdaAdapter.Fill(dt)
                    End Using
                End Using
            Catch taex As Threading.ThreadAbortException
                tTrace.Exception(taex)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try

            Return dt
        End Using
    End Function

#End Region

#Region " All Records "

    ''' <summary>
    ''' Returns a typed dataset of clsDsSalesShiftPayments containing all records of the table. If the 
    ''' transaction parameter is Nothing, then no transaction is used.
    ''' </summary>
    ''' <param name="scConnection">A reference to the open SqlConnection object to use for this query.</param>
    ''' <param name="stTransaction">An optional reference to a SqlTransaciton object to use, or Nothing.</param>
    ''' <returns>clsDsSalesShiftPayments</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSet( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction) _
    As clsDsSalesShiftPayments
        Using tTrace As New modPerformance.TraceObject

            Dim ds As clsDsSalesShiftPayments

            Try
                ' No WHERE clause, so the whole table is read into memory in one call.
                Dim strSQL As String = <SQL>SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]</SQL>.Value
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        'Fill the DataSet
                        ds = New clsDsSalesShiftPayments
                        ' Rows are mapped to the dataset table named "SalesShiftPayments". If the
                        ' typed dataset had no table by that name, Fill would add a new untyped
                        ' one instead.
                        sdaAdapter.Fill(ds, "SalesShiftPayments")
                    End Using
                End Using
            Catch taex As Threading.ThreadAbortException
                tTrace.Exception(taex)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try

            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Returns a typed dataset of clsDsSalesShiftPayments containing zero or more records ordered by the 
    ''' specified order. If the transaction parameter is Nothing, then no transaction is used.
    ''' </summary>
    ''' <param name="strOrderBy">Text of the ORDER BY clause.</param>
    ''' <param name="scConnection">A reference to the open SqlConnection object to use for this query.</param>
    ''' <param name="stTransaction">An optional reference to a SqlTransaciton object to use, or Nothing.</param>
    ''' <returns>clsDsSalesShiftPayments</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction) _
    As clsDsSalesShiftPayments
        Using tTrace As New modPerformance.TraceObject

            Dim ds As clsDsSalesShiftPayments

            Try
                ' The text is appended verbatim after ORDER BY.
                Dim strSQL As String = <SQL>SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] ORDER BY </SQL>.Value & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        'Fill the DataSet
                        ds = New clsDsSalesShiftPayments
                        sdaAdapter.Fill(ds, "SalesShiftPayments")
                    End Using
                End Using
            Catch taex As Threading.ThreadAbortException
                tTrace.Exception(taex)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try

            Return ds
        End Using
    End Function

#End Region

#Region " Where Records "

    ''' <summary>
    ''' Returns a typed dataset of clsDsSalesShiftPayments containing zero or more records selected according  
    ''' to the provided WHERE parameters. Strings are selected for exact match. If the transaction parameter 
    ''' is Nothing, then no transaction is used.
    ''' </summary>
    ''' <param name="scConnection">A reference to the open SqlConnection object to use for this query.</param>
    ''' <param name="stTransaction">An optional reference to a SqlTransaciton object to use, or Nothing.</param>
    ''' <param name="aspParams">Field name, Value pairs for the WHERE clause. ie("@fldChars", strVal)</param>
    ''' <returns>clsDsSalesShiftPayments</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSet( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter) _
    As clsDsSalesShiftPayments
        Using tTrace As New modPerformance.TraceObject

            Dim ds As clsDsSalesShiftPayments

            Try
                'Build the SQL command text
                Dim strSQL As String
                Dim lsWhere As New List(Of String)
                strSQL = <SQL>SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]</SQL>.Value
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' This overload always uses "=", even for strings, so a "%" in a value is
                    ' compared as a literal character.
                    lsWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                Next
                ' With no parameters the WHERE is omitted and every row is returned.
                If lsWhere.Count > 0 Then strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' Each SqlParameter passed in must not already belong to another command's
                    ' collection.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        'Fill the DataSet
                        ds = New clsDsSalesShiftPayments
                        sdaAdapter.Fill(ds, "SalesShiftPayments")
                    End Using
                End Using
            Catch taex As Threading.ThreadAbortException
                tTrace.Exception(taex)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try

            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Returns a typed dataset of clsDsSalesShiftPayments containing zero or more records selected according  
    ''' to the provided WHERE parameters ordered in the specified order. Strings are selected for exact match. 
    ''' If the transaction parameter is Nothing, then no transaction is used.
    ''' </summary>
    ''' <param name="strOrderBy">Text of the ORDER BY clause.</param>
    ''' <param name="scConnection">A reference to the open SqlConnection object to use for this query.</param>
    ''' <param name="stTransaction">An optional reference to a SqlTransaciton object to use, or Nothing.</param>
    ''' <param name="aspParams">Field name, Value pairs for the WHERE clause. ie("@fldChars", strVal)</param>
    ''' <returns>clsDsSalesShiftPayments</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter) _
    As clsDsSalesShiftPayments
        Using tTrace As New modPerformance.TraceObject

            Dim ds As clsDsSalesShiftPayments

            Try
                'Build the SQL command text
                Dim strSQL As String
                Dim lsWhere As New List(Of String)
                strSQL = <SQL>SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]</SQL>.Value
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Exact match only: strings are compared with "=" here.
                    lsWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                Next
                If lsWhere.Count > 0 Then strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")
                ' ORDER BY is appended after WHERE, the order SQL requires.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        'Fill the DataSet
                        ds = New clsDsSalesShiftPayments
                        sdaAdapter.Fill(ds, "SalesShiftPayments")
                    End Using
                End Using
            Catch taex As Threading.ThreadAbortException
                tTrace.Exception(taex)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try

            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Returns a typed dataset of clsDsSalesShiftPayments containing zero or more records selected according  
    ''' to the provided WHERE parameters. Strings are selected for part using LIKE. If the transaction 
    ''' parameter is Nothing, then no transaction is used.
    ''' </summary>
    ''' <param name="scConnection">A reference to the open SqlConnection object to use for this query.</param>
    ''' <param name="stTransaction">An optional reference to a SqlTransaciton object to use, or Nothing.</param>
    ''' <param name="aspParams">Field name, Value pairs for the WHERE clause. ie("@fldChars", strVal)</param>
    ''' <returns>clsDsSalesShiftPayments</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter) _
    As clsDsSalesShiftPayments
        Using tTrace As New modPerformance.TraceObject

            Dim ds As clsDsSalesShiftPayments

            Try
                'Build the SQL command text
                Dim strSQL As String
                Dim lsWhere As New List(Of String)
                strSQL = <SQL>SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]</SQL>.Value
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' String values get LIKE, with the caller supplying any wildcards; other
                    ' values get "=".
                    If TypeOf spParam.Value Is String Then
                        lsWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        lsWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Conditions are joined with AND; an empty ParamArray returns every row.
                If lsWhere.Count > 0 Then strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        'Fill the DataSet
                        ds = New clsDsSalesShiftPayments
                        sdaAdapter.Fill(ds, "SalesShiftPayments")
                    End Using
                End Using
            Catch taex As Threading.ThreadAbortException
                tTrace.Exception(taex)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try

            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Returns a typed dataset of clsDsSalesShiftPayments containing zero or more records selected according  
    ''' to the provided WHERE parameters ordered in the specified order. Strings are selected for part using 
    ''' LIKE. If the transaction parameter is Nothing, then no transaction is used.
    ''' </summary>
    ''' <param name="strOrderBy">Text of the ORDER BY clause.</param>
    ''' <param name="scConnection">A reference to the open SqlConnection object to use for this query.</param>
    ''' <param name="stTransaction">An optional reference to a SqlTransaciton object to use, or Nothing.</param>
    ''' <param name="aspParams">Field name, Value pairs for the WHERE clause. ie("@fldChars", strVal)</param>
    ''' <returns>clsDsSalesShiftPayments</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter) _
    As clsDsSalesShiftPayments
        Using tTrace As New modPerformance.TraceObject

            Dim ds As clsDsSalesShiftPayments

            Try
                'Build the SQL command text
                Dim strSQL As String
                Dim lsWhere As New List(Of String)
                strSQL = <SQL>SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]</SQL>.Value
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' String values get LIKE; other values, including DBNull, get "=".
                    If TypeOf spParam.Value Is String Then
                        lsWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        lsWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next
                If lsWhere.Count > 0 Then strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")
                ' Appended after the WHERE so the clause order is valid; strOrderBy must not be
                ' empty.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        'Fill the DataSet
                        ds = New clsDsSalesShiftPayments
                        sdaAdapter.Fill(ds, "SalesShiftPayments")
                    End Using
                End Using
            Catch taex As Threading.ThreadAbortException
                tTrace.Exception(taex)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try

            Return ds
        End Using
    End Function

#End Region

#Region " By Primary Key "

    ''' <summary>
    ''' Returns a typed dataset of clsDsSalesShiftPayments containing zero or more records selected according  
    ''' to the provided Primary Key. If the transaction parameter is Nothing, then no transaction is used.
    ''' </summary>
    ''' <param name="scConnection">A reference to the open SqlConnection object to use for this query.</param>
    ''' <param name="stTransaction">An optional reference to a SqlTransaciton object to use, or Nothing.</param>
    ''' <param name="lngfldSalesShiftID">&lt;fldSalesShiftID, bigint,&gt;</param>
    ''' <param name="lngfldPaymentID">&lt;fldPaymentID, bigint,&gt;</param>
    ''' <returns>clsDsSalesShiftPayments</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSet( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal lngfldSalesShiftID As Long, _
        ByVal lngfldPaymentID As Long) _
    As clsDsSalesShiftPayments
        Using tTrace As New modPerformance.TraceObject

            Dim ds As clsDsSalesShiftPayments

            Try
                ' Same composite key filter as the table lookup, but the row lands in the typed
                ' dataset's "SalesShiftPayments" table.
                Dim strSQL As String = <SQL>SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID</SQL>.Value
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                    scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        'Fill the DataSet
                        ds = New clsDsSalesShiftPayments
                        sdaAdapter.Fill(ds, "SalesShiftPayments")
                    End Using
                End Using
            Catch taex As Threading.ThreadAbortException
                tTrace.Exception(taex)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try

            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Returns a typed dataset of clsDsSalesShiftPayments containing exactly one or zero records according to 
    ''' the provided Primary Key. If the transaction parameter is Nothing, then no transaction is used.
    ''' </summary>
    ''' <param name="scConnection">A reference to the open SqlConnection object to use for this query.</param>
    ''' <param name="stTransaction">An optional reference to a SqlTransaciton object to use, or Nothing.</param>
    ''' <param name="lngfldSalesShiftID">&lt;fldSalesShiftID, bigint,&gt;</param>
    ''' <param name="lngfldPaymentID">&lt;fldPaymentID, bigint,&gt;</param>
    ''' <returns>clsDsSalesShiftPayments</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetRecord( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal lngfldSalesShiftID As Long, _
        ByVal lngfldPaymentID As Long) _
    As clsDsSalesShiftPayments
        Using tTrace As New modPerformance.TraceObject

            Dim ds As clsDsSalesShiftPayments

            Try
                ' Same key query as the dataset lookup above. The result is a dataset whose table
                ' holds zero or one row when both key parts match.
                Dim strSQL As String = <SQL>SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID</SQL>.Value
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                    scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        'Fill the DataSet
                        ds = New clsDsSalesShiftPayments
                        sdaAdapter.Fill(ds, "SalesShiftPayments")
                    End Using
                End Using
            Catch taex As Threading.ThreadAbortException
                tTrace.Exception(taex)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                ' The message names GetRecord, so failures here can be told apart from GetDataSet
                ' in traces.
                Throw New ApplicationException("clsDbSalesShiftPayments.GetRecord: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try

            Return ds
        End Using
    End Function

#End Region

#Region " WHERE record(s) "

    ''' <summary>
    ''' Returns a typed dataset of clsDsSalesShiftPayments containing exactly one or zero records selected  
    ''' according to the provided WHERE parameters. Strings are selected for exact match. If the transaction 
    ''' parameter is Nothing, then no transaction is used.
    ''' </summary>
    ''' <param name="scConnection">A reference to the open SqlConnection object to use for this query.</param>
    ''' <param name="stTransaction">An optional reference to a SqlTransaciton object to use, or Nothing.</param>
    ''' <param name="aspParams">Field name, Value pairs for the WHERE clause. ie("@fldChars", strVal)</param>
    ''' <returns>clsDsSalesShiftPayments</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetRecord( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter) _
    As clsDsSalesShiftPayments
        Using tTrace As New modPerformance.TraceObject

            Dim ds As clsDsSalesShiftPayments

            Try
                'Build the SQL command text
                Dim strSQL As String
                Dim lsWhere As New List(Of String)
                strSQL = <SQL>SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]</SQL>.Value
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Nothing here caps the row count. Only filters covering both key columns
                    ' limit it to one row, and no parameters return every row.
                    lsWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                Next
                If lsWhere.Count > 0 Then strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        'Fill the DataSet
                        ds = New clsDsSalesShiftPayments
                        sdaAdapter.Fill(ds, "SalesShiftPayments")
                    End Using
                End Using
            Catch taex As Threading.ThreadAbortException
                tTrace.Exception(taex)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetRecord: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try

            Return ds
        End Using
    End Function

    ''' <summary>
    ''' Returns a typed dataset of clsDsSalesShiftPayments containing exactly one or zero records selected  
    ''' according to the provided WHERE parameters. Strings are selected for part using LIKE. If the transaction 
    ''' parameter is Nothing, then no transaction is used.
    ''' </summary>
    ''' <param name="scConnection">A reference to the open SqlConnection object to use for this query.</param>
    ''' <param name="stTransaction">An optional reference to a SqlTransaciton object to use, or Nothing.</param>
    ''' <param name="aspParams">Field name, Value pairs for the WHERE clause. ie("@fldChars", strVal)</param>
    ''' <returns>clsDsSalesShiftPayments</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal ParamArray aspParams() As SqlParameter) _
    As clsDsSalesShiftPayments
        Using tTrace As New modPerformance.TraceObject

            Dim ds As clsDsSalesShiftPayments

            Try
                'Build the SQL command text
                Dim strSQL As String
                Dim lsWhere As New List(Of String)
                strSQL = <SQL>SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]</SQL>.Value
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A string value containing wildcards can match several rows, so the row count
                    ' depends on the caller's filter.
                    If TypeOf spParam.Value Is String Then
                        lsWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        lsWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next
                If lsWhere.Count > 0 Then strSQL &= " WHERE " & Join(lsWhere.ToArray, " AND ")
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        'Fill the DataSet
                        ds = New clsDsSalesShiftPayments
                        sdaAdapter.Fill(ds, "SalesShiftPayments")
                    End Using
                End Using
            Catch taex As Threading.ThreadAbortException
                tTrace.Exception(taex)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                ' Wrapped with the GetRecord prefix; the original exception stays as
                ' InnerException.
                Throw New ApplicationException("clsDbSalesShiftPayments.GetRecord: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try

            Return ds
        End Using
    End Function

#End Region

#End Region

End Class
