Imports System.Data.SqlClient
Imports System.Globalization

Partial Public NotInheritable Class clsDbSalesPayments

    ''' <summary>
    ''' Create a DataAdapter and fill a specified DataSet with records from specified table
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill</param>
    ''' <param name="strOrderBy">List of fields to order results by</param>
    ''' <param name="scConnection">SqlConnection attached to calling transaction</param>
    ''' <param name="stTransaction">Calling transaction (if any)</param>
    ''' <param name="aspParams">An array of parameters containing SQL parameter name and required parameter value. Fields are all combined using AND</param>
    Friend Shared Sub FillSort(dsDataSet As System.Data.DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        Using objPerfTrace As New TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQLWhere As String, strSQL As String
                Dim spParam As SqlParameter
                strSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                For Each spParam In aspParams
                    ' Checked before any SQL is built, because the name serves as both column name
                    ' and placeholder.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The column is the parameter name without '@', so "@fldSaleID" becomes
                    ' "[fldSaleID] = @fldSaleID". Parameter names must therefore match column
                    ' names exactly.
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters strSQLWhere stays Nothing, which & treats as an empty string,
                ' so the query returns every row.
                If lstWhere.Count > 0 Then strSQLWhere = " WHERE " & Join(lstWhere.ToArray, " AND ")
                ' strOrderBy is appended verbatim, so it must be a column list.
                strSQL = strSQL & strSQLWhere & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scmSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Sixty seconds, double the SqlCommand default of 30.
                    scmSelect.CommandTimeout = 60
                    ' The caller's own parameter objects are attached to this command.
                    ' SqlParameterCollection refuses a parameter already held by another command,
                    ' so build fresh ones for each call.
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        ' Fill adds to an existing "SalesPayments" table in the DataSet instead of
                        ' replacing it. When that table has a primary key, rows whose key is
                        ' already present are refreshed rather than duplicated.
                        sdaAdapter.Fill(dsDataSet, "SalesPayments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Rethrown unchanged so the abort is not wrapped into an ApplicationException.
                objPerfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                ' Every other failure is wrapped, with the original kept as InnerException.
                Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Create a DataAdapter and fill a specified DataSet with records from specified table
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill</param>
    ''' <param name="scConnection">SqlConnection attached to calling transaction</param>
    ''' <param name="stTransaction">Calling transaction (if any)</param>
    ''' <param name="aspParams">An array of parameters containing SQL parameter name and required parameter value. Fields are all combined using AND</param>
    Friend Shared Sub FillLike(dsDataSet As System.Data.DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        Using objPerfTrace As New TraceObject
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQLWhere As String, strSQL As String
                Dim spParam As SqlParameter
                strSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' String values are matched with LIKE, so % and _ in the value act as
                    ' wildcards. Any other type is compared with =.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then strSQLWhere = " WHERE " & Join(lstWhere.ToArray, " AND ")
                ' There is no ORDER BY here, so row order is whatever SQL Server returns.
                strSQL = strSQL & strSQLWhere
                Using scmSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "SalesPayments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Create a DataAdapter and fill a specified DataSet with records from specified table
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill</param>
    ''' <param name="strOrderBy">List of fields to order results by</param>
    ''' <param name="scConnection">SqlConnection attached to calling transaction</param>
    ''' <param name="stTransaction">Calling transaction (if any)</param>
    ''' <param name="aspParams">An array of parameters containing SQL parameter name and required parameter value. Fields are all combined using AND</param>
    Friend Shared Sub FillLikeSort(dsDataSet As System.Data.DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        Using objPerfTrace As New TraceObject()
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQLWhere As String, strSQL As String
                Dim spParam As SqlParameter
                strSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then strSQLWhere = " WHERE " & Join(lstWhere.ToArray, " AND ")
                ' Same LIKE rules as FillLike, followed by the caller's ORDER BY list.
                strSQL = strSQL & strSQLWhere & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scmSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "SalesPayments")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Create a DataAdapter and fill a specified DataSet with records from specified table
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill</param>
    ''' <param name="scConnection">SqlConnection attached to calling transaction</param>
    ''' <param name="stTransaction">Calling transaction (if any)</param>
    ''' <param name="lngfldSaleID">Value of field SaleID to narrow search</param>
    ''' <param name="lngfldPaymentID">Value of field PaymentID to narrow search</param>
    Friend Shared Sub Fill(dsDataSet As System.Data.DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldSaleID As Int64, lngfldPaymentID As Int64)
        Using objPerfTrace As New TraceObject
            Try
                Dim strSQL As String
                ' Both key values are required; this overload always filters on the pair.
                strSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"
                Using scmSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 60
                    ' AddWithValue infers BigInt from Int64, matching the typed parameters built
                    ' by ParamfldSaleID and ParamfldPaymentID.
                    scmSelect.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    scmSelect.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaAdapter As New SqlDataAdapter(scmSelect)
                        sdaAdapter.Fill(dsDataSet, "SalesPayments")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Create a SqlCommand and delete records from the database based on primary key(s) with its own sql connection
    ''' </summary>
    ''' <param name="lngfldSaleID">Value of field SaleID to identify which records to delete</param>
    ''' <param name="lngfldPaymentID">Value of field PaymentID to identify which records to delete</param>
    Friend Shared Sub Delete(lngfldSaleID As Int64, lngfldPaymentID As Int64)
        Using objPerfTrace As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "DELETE FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"
                ' Uses its own connection, so the delete commits by itself and cannot join a
                ' caller's transaction.
                Using scnConnection As New SqlConnection(g_strConnectionString)
                    scnConnection.Open()
                    Using scmDelete As New SqlCommand(strSQL, scnConnection)
                        scmDelete.CommandTimeout = 60
                        scmDelete.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                        scmDelete.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                        scmDelete.ExecuteNonQuery()
                    End Using
                    scnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Delete: Error deleting data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Create a SqlCommand from parameters and delete records from the database based on primary key(s) with its own sql connection
    ''' </summary>
    ''' <param name="aspParams">An array of parameters containing SQL parameter name and required parameter value. Fields are all combined using AND</param>
    Friend Shared Sub Delete(ParamArray aspParams() As SqlParameter)
        Using objPerfTrace As New TraceObject
            Try
                Dim strSQLWhere As String, strSQL As String
                Dim lstWhere As New List(Of String)
                Dim spParam As SqlParameter
                strSQL = "DELETE FROM [SalesPayments]"
                Using scnConnection As New SqlConnection(g_strConnectionString)
                    scnConnection.Open()
                    For Each spParam In aspParams
                        If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    Next
                    ' With no parameters there is no WHERE clause, and every row in SalesPayments
                    ' is deleted.
                    If lstWhere.Count > 0 Then strSQLWhere = " WHERE " & Join(lstWhere.ToArray, " AND ")
                    strSQL = strSQL & strSQLWhere
                    Using scmDelete As New SqlCommand(strSQL, scnConnection)
                        scmDelete.CommandTimeout = 60
                        scmDelete.Parameters.AddRange(aspParams)
                        scmDelete.ExecuteNonQuery()
                    End Using
                    scnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Delete: Error deleting data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Create a SqlCommand and delete records from the database based on primary key(s)
    ''' </summary>
    ''' <param name="scConnection">An open and available SqlConnection object</param>
    ''' <param name="lngfldSaleID">Value of field SaleID to identify which records to delete</param>
    ''' <param name="lngfldPaymentID">Value of field PaymentID to identify which records to delete</param>
    Friend Shared Sub Delete(scConnection As SqlConnection, lngfldSaleID As Int64, lngfldPaymentID As Int64)
        Using objPerfTrace As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "DELETE FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"
                ' No transaction is passed, so scConnection must have no pending transaction.
                ' SqlCommand refuses to run on a connection that has one unless the command is
                ' enlisted in it.
                Using scmDelete As New SqlCommand(strSQL, scConnection)
                    scmDelete.CommandTimeout = 60
                    scmDelete.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    scmDelete.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    scmDelete.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Delete: Error deleting data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Create a SqlCommand and delete records from the database based on query parameters
    ''' </summary>
    ''' <param name="scConnection">An open and available SqlConnection object</param>
    ''' <param name="aspParams">An array of parameters containing SQL parameter name and required parameter value. Fields are all combined using AND</param>
    Friend Shared Sub Delete(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)
        Using objPerfTrace As New TraceObject
            Try
                Dim strSQLWhere As String, strSQL As String
                Dim lstWhere As New List(Of String)
                Dim spParam As SqlParameter
                strSQL = "DELETE FROM [SalesPayments]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Empty aspParams leaves no WHERE clause, which deletes every row.
                If lstWhere.Count > 0 Then strSQLWhere = " WHERE " & Join(lstWhere.ToArray, " AND ")
                strSQL = strSQL & strSQLWhere
                Using scmDelete As New SqlCommand(strSQL, scConnection)
                    scmDelete.CommandTimeout = 60
                    scmDelete.Parameters.AddRange(aspParams)
                    scmDelete.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Delete: Error deleting data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Create a SqlCommand and delete records from a database based on primary key(s) part of a transaction.
    ''' </summary>
    ''' <param name="scConnection">An open and available SqlConnection object</param>
    ''' <param name="stTransaction">An existing transaction object to attach the delete to</param>
    ''' <param name="lngfldSaleID">Value of field SaleID to identify which records to delete</param>
    ''' <param name="lngfldPaymentID">Value of field PaymentID to identify which records to delete</param>
    Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldSaleID As Int64, lngfldPaymentID As Int64)
        Using objPerfTrace As New TraceObject
            Try
                Dim strSQL As String
                strSQL = "DELETE FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"
                ' The command is enlisted in stTransaction, so the delete commits or rolls back
                ' together with the caller's work.
                Using scmDelete As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmDelete.CommandTimeout = 60
                    scmDelete.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    scmDelete.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    scmDelete.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Delete: Error deleting data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Create a SqlCommand and delete records from a database based on query parameters.
    ''' </summary>
    ''' <param name="scConnection">An open and available SqlConnection object</param>
    ''' <param name="stTransaction">An existing transaction object to attach the delete to</param>
    ''' <param name="aspParams">An array of parameters containing SQL parameter name and required parameter value. Fields are all combined using AND</param>
    Friend Shared Sub Delete(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)
        Using objPerfTrace As New TraceObject
            Try
                Dim strSQLWhere As String, strSQL As String
                Dim lstWhere As New List(Of String)
                Dim spParam As SqlParameter
                strSQL = "DELETE FROM [SalesPayments]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then strSQLWhere = " WHERE " & Join(lstWhere.ToArray, " AND ")
                strSQL = strSQL & strSQLWhere
                Using scmDelete As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmDelete.CommandTimeout = 60
                    scmDelete.Parameters.AddRange(aspParams)
                    scmDelete.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.Delete: Error deleting data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Read in a single row of data for a selected primary key.
    ''' </summary>
    ''' <param name="dtTable">An object containing all the data table for performing a lookup.</param>
    ''' <param name="aspParams">An array of parameters containing SQL parameter name and required parameter value. Fields are all combined using AND</param>
    ''' <returns>A data row, or Nothing if no row is returned by the SQL query</returns>
    Friend Shared Function LookupDataRowFromTable(dtTable As clsDtSalesPayments, ParamArray aspParams() As SqlParameter) As clsDrSalesPayments
        Using objPerfTrace As New TraceObject
            Dim lstWhere As New List(Of String)
            Try
                Dim drResult() As clsDrSalesPayments
                For Each spParam As SqlParameter In aspParams
                    ' The column name is the parameter name minus its first character, written
                    ' without brackets, so it must be a plain identifier such as fldSaleID.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        ' String values go in single quotes with embedded quotes doubled, so it's
                        ' becomes 'it''s'. This test comes before IsNumeric so a numeric-looking
                        ' string such as "42" stays quoted.
                        lstWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        ' Boolean is tested before the numeric branch so it is written as True or
                        ' False, which Select reads as boolean literals.
                        lstWhere.Add(spParam.ParameterName.Substring(1) & " = " & CBool(spParam.Value))
                    ElseIf TypeOf spParam.Value Is Date Then
                        ' Dates are wrapped in # and formatted with the invariant culture, so the
                        ' literal has the same month and day order whatever the machine's regional
                        ' settings.
                        lstWhere.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        ' Invariant number formatting keeps the decimal separator a period, so
                        ' 12.5 is written as 12.5 and never 12,5 on a comma-decimal locale.
                        lstWhere.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is System.Guid Then
                        ' Guid values are compared as quoted strings in their default hyphenated
                        ' form.
                        lstWhere.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        ' Any other value type, including DBNull, lands here and fails the whole
                        ' lookup.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                ' The filter is DataTable.Select expression syntax, not T-SQL, so values are
                ' written in as literals rather than bound. With no parameters the filter is empty
                ' and Select returns every row.
                drResult = dtTable.Select(String.Join(" AND ", lstWhere.ToArray))
                ' No match returns Nothing rather than throwing.
                If drResult Is Nothing OrElse drResult.Length = 0 Then Return Nothing
                ' When several rows match, only the first row Select returns is kept.
                Return drResult(0)
            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.LookupDataRowFromTable: Error filtering data in table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Read in a set of records from an in-memory data table in an object
    ''' </summary>
    ''' <param name="dtTable">An object containing all the data table for performing a lookup.</param>
    ''' <param name="aspParams">An array of parameters containing SQL parameter name and required parameter value. Fields are all combined using AND</param>
    ''' <returns>A data table object containing zero or more rows. Never returns null.</returns>
    Friend Shared Function LookupDataTableFromTable(dtTable As clsDtSalesPayments, ParamArray aspParams() As SqlParameter) As clsDtSalesPayments
        Using objPerfTrace As New TraceObject
            Dim lstWhere As New List(Of String)
            Try
                Dim drResult() As clsDrSalesPayments, drReturn As clsDrSalesPayments, dtReturn As New clsDtSalesPayments
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        lstWhere.Add(spParam.ParameterName.Substring(1) & " = " & CBool(spParam.Value))
                    ElseIf TypeOf spParam.Value Is Date Then
                        lstWhere.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        lstWhere.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is System.Guid Then
                        lstWhere.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                drResult = dtTable.Select(String.Join(" AND ", lstWhere.ToArray))
                If Not drResult Is Nothing Then
                    For Each drReturn In drResult
                        ' ImportRow copies each row's values and row state, so edits to the
                        ' returned table do not change the rows in dtTable.
                        dtReturn.ImportRow(drReturn)
                    Next
                End If
                ' Always a new table, empty when nothing matches.
                Return dtReturn
            Catch ex As Threading.ThreadAbortException
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.LookupDataTableFromTable: Error filtering data in table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Create a parameter for field fldSaleID
    ''' </summary>
    ''' <param name="lngfldSaleID">Value to assign to parameter</param>
    ''' <returns>A SqlParameter object ready to add to an SqlCommand object</returns>
    Friend Shared Function ParamfldSaleID(lngfldSaleID As Int64) As SqlParameter
        Dim spReturn As New SqlParameter
        spReturn.ParameterName = "@fldSaleID"
        ' Typed explicitly as BigInt so nothing is inferred from the value. The name matches the
        ' column, as the WHERE builders above require.
        spReturn.SqlDbType = SqlDbType.BigInt
        spReturn.Value = lngfldSaleID
        Return spReturn
    End Function

    ''' <summary>
    ''' Create a parameter for field fldPaymentID
    ''' </summary>
    ''' <param name="lngfldPaymentID">Value to assign to parameter</param>
    ''' <returns>A SqlParameter object ready to add to an SqlCommand object</returns>
    Friend Shared Function ParamfldPaymentID(lngfldPaymentID As Int64) As SqlParameter
        Dim spReturn As New SqlParameter
        spReturn.ParameterName = "@fldPaymentID"
        spReturn.SqlDbType = SqlDbType.BigInt
        spReturn.Value = lngfldPaymentID
        Return spReturn
    End Function

    ''' <summary>
    ''' Create a parameter for field fldPaymentAmount
    ''' </summary>
    ''' <param name="decfldPaymentAmount">Value to assign to parameter</param>
    ''' <returns>A SqlParameter object ready to add to an SqlCommand object</returns>
    Friend Shared Function ParamfldPaymentAmount(decfldPaymentAmount As Decimal) As SqlParameter
        Dim spReturn As New SqlParameter
        spReturn.ParameterName = "@fldPaymentAmount"
        ' Money stores four decimal places over a range of about plus or minus 922 trillion.
        spReturn.SqlDbType = SqlDbType.Money
        spReturn.Value = decfldPaymentAmount
        Return spReturn
    End Function

    ''' <summary>
    ''' Get total value of Money datatype returned grouped by numeric or datetime field
    ''' </summary>
    ''' <param name="lngfldSaleID">Numeric or datetime field to group by to calculate total Money value</param>
    Friend Shared Function GetTotal(lngfldSaleID As Int64) As Decimal
        Using objPerfTrace As New TraceObject
            Dim strSQL As String, decReturn As Decimal
            Try
                ' Totals one sale's payments only. With no GROUP BY, SUM always returns exactly
                ' one row for ExecuteScalar to read.
                strSQL = "SELECT ISNULL(SUM([fldPaymentAmount]), 0) FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID"
                Using scnConnection As New SqlConnection(g_strConnectionString)
                    scnConnection.Open()
                    Using scmSelect As New SqlCommand(strSQL, scnConnection)
                        ' No CommandTimeout is set, so the SqlCommand default of 30 seconds
                        ' applies, unlike the 60 used elsewhere.
                        scmSelect.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                        decReturn = CDec(scmSelect.ExecuteScalar)
                    End Using
                    scnConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetTotal: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
            ' Reached only after a successful read, because every failure rethrows.
            Return decReturn
        End Using
    End Function

    ''' <summary>
    ''' Get total value of Money datatype returned grouped by numeric or datetime field
    ''' </summary>
    ''' <param name="scConnection">An available SqlConnection object</param>
    ''' <param name="lngfldSaleID">Numeric or datetime field to group by to calculate total Money value</param>
    Friend Shared Function GetTotal(scConnection As SqlConnection, lngfldSaleID As Int64) As Decimal
        Using objPerfTrace As New TraceObject
            Dim strSQL As String, decReturn As Decimal
            Try
                strSQL = "SELECT ISNULL(SUM([fldPaymentAmount]), 0) FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID"
                ' scConnection must already be open, and since no transaction is passed, it must
                ' have none pending.
                Using scmSelect As New SqlCommand(strSQL, scConnection)
                    scmSelect.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    decReturn = CDec(scmSelect.ExecuteScalar)
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetTotal: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
            Return decReturn
        End Using
    End Function

    ''' <summary>
    ''' Get total value of Money datatype returned grouped by numeric or datetime field
    ''' </summary>
    ''' <param name="scConnection">An available SqlConnection object</param>
    ''' <param name="stTransaction">An existing transaction object to attach the fill command to</param>
    ''' <param name="lngfldSaleID">Numeric or datetime field to group by to calculate total Money value</param>
    Friend Shared Function GetTotal(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldSaleID As Int64) As Decimal
        Using objPerfTrace As New TraceObject
            Dim strSQL As String, decReturn As Decimal
            Try
                strSQL = "SELECT ISNULL(SUM([fldPaymentAmount]), 0) FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID"
                ' Enlisted in stTransaction, so the sum includes rows the caller's transaction has
                ' inserted or deleted but not yet committed.
                Using scmSelect As New SqlCommand(strSQL, scConnection, stTransaction)
                    scmSelect.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    decReturn = CDec(scmSelect.ExecuteScalar)
                End Using
            Catch ex As Threading.ThreadAbortException
                objPerfTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objPerfTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetTotal: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
            Return decReturn
        End Using
    End Function

End Class
