' Reads rows from the Sales table into datasets through ADO.NET. One group of methods runs on a
' connection and transaction supplied by the caller and returns a new clsDsSales. The Fill group
' opens its own connection from g_strConnectionString and loads rows into a DataSet the caller
' passes in. Filters come either as a single sale ID or as SqlParameters whose names, without the
' '@', name the columns: the Like variants compare string values with LIKE, and the Sort variants
' append an ORDER BY. Every method runs inside a TraceObject and logs exceptions. It rethrows a
' ThreadAbortException unchanged and wraps any other failure in an ApplicationException that keeps
' the original as its inner exception.
Partial Public NotInheritable Class clsDbSales
    ''' <summary>
    ''' Runs on the caller's connection and transaction, so it sees that transaction's own
    ''' uncommitted changes; when stTransaction is not Nothing it must belong to scConnection.
    ''' Calling with no parameters returns every row in Sales.
    ''' </summary>
    Friend Shared Function GetDataSet(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSales
        ' The TraceObject lasts for the whole call and receives the exception logging from both
        ' Catch blocks below.
        Using trace As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lststrWhere As New List(Of String)

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"
                ' Each parameter name doubles as the column name. For example "@fldCustomerID"
                ' becomes "[fldCustomerID] = @fldCustomerID", and a second parameter adds " AND
                ' [fldSalesShiftID] = @fldSalesShiftID". Only the value travels as a parameter;
                ' the name is pasted into the SQL text.
                For Each aspParam In aspParams
                    ' This check throws inside the Try, so the caller receives it wrapped in the
                    ' ApplicationException built by the general Catch below.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Trim strips '@' from both ends of the name and the brackets quote it as an
                    ' identifier; a name that is not a Sales column fails at the server when the
                    ' command runs.
                    lststrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                ' With zero parameters the list stays empty and no WHERE is added, so the query is
                ' unfiltered.
                If lststrWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lststrWhere.ToArray, " AND ")
                End If

                ' Giving the command stTransaction is needed when the connection has a pending
                ' local transaction; without it SqlClient refuses to execute the command.
                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' Sixty seconds, double the SqlCommand default of 30.
                    cmd.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are attached to this command, so the
                    ' caller should build new ones for each call rather than reuse them across
                    ' commands.
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim ds As New clsDsSales
                        ' Fill opens the connection itself if it is closed and restores that state
                        ' afterwards. Rows land in the clsDsSales table named "Sales", and an
                        ' empty table comes back when nothing matches.
                        da.Fill(ds, "Sales")
                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters like the parameter form of GetDataSet and then adds an ORDER BY. strOrderBy comes
    ''' first because a ParamArray must be the last parameter.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSales
        Using trace As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lststrWhere As New List(Of String)

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    lststrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                If lststrWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lststrWhere.ToArray, " AND ")
                End If
                ' strOrderBy goes into the SQL text as written, so it must be a valid column list
                ' such as "[fldSaleDateTime] DESC".
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim ds As New clsDsSales
                        da.Fill(ds, "Sales")
                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Works like the parameter form of GetDataSet, except that string values are compared with
    ''' LIKE. The caller puts any wildcards in the value, for example "%smith%" for
    ''' fldSaleHoldComment.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSales
        Using trace As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lststrWhere As New List(Of String)

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' The test is on the value's runtime type: a String value yields LIKE, while
                    ' numbers, dates and DBNull.Value yield "=". A string with no wildcard
                    ' characters matches under LIKE much as it would under "=".
                    If TypeOf aspParam.Value Is String Then
                        lststrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        ' A DBNull.Value here produces "= @name", which matches no rows under the
                        ' default ANSI_NULLS setting.
                        lststrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If lststrWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lststrWhere.ToArray, " AND ")
                End If

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim ds As New clsDsSales
                        da.Fill(ds, "Sales")
                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE filtering of GetDataSetLike with the ORDER BY handling of GetDataSetSort.
    ''' SQL requires WHERE before ORDER BY, so the sort text is appended only after the filter.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSales
        Using trace As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lststrWhere As New List(Of String)

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    If TypeOf aspParam.Value Is String Then
                        lststrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lststrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If lststrWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lststrWhere.ToArray, " AND ")
                End If
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim ds As New clsDsSales
                        da.Fill(ds, "Sales")
                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' This overload is chosen when a Long is passed instead of SqlParameters. It filters on
    ''' fldSaleID alone and returns an empty dataset when no sale has that ID.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ByVal lngfldSaleID As Long) As clsDsSales
        Using trace As New TraceObject
            Try
                Dim strSQL As String

                ' The literal @fldSaleID placeholder must match the name given to AddWithValue
                ' below; renaming one without the other breaks the command.
                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales] WHERE [fldSaleID] = @fldSaleID"
                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Long argument, so the value is
                    ' sent as bigint.
                    cmd.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim ds As New clsDsSales
                        da.Fill(ds, "Sales")
                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same query as GetDataSet with a sale ID; only the prefix of the wrapped error
    ''' message differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ByVal lngfldSaleID As Long) As clsDsSales
        Using trace As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales] WHERE [fldSaleID] = @fldSaleID"
                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim ds As New clsDsSales
                        da.Fill(ds, "Sales")
                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetRecord: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the same text as the parameter form of GetDataSet. The result is a whole dataset, so
    ''' a filter that matches several rows returns all of them, not a single record.
    ''' </summary>
    Friend Shared Function GetRecord(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSales
        Using trace As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lststrWhere As New List(Of String)

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Equality only; GetRecordLike is the variant that pattern-matches string
                    ' values.
                    lststrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                If lststrWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lststrWhere.ToArray, " AND ")
                End If

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim ds As New clsDsSales
                        da.Fill(ds, "Sales")
                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetRecord: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Uses the same LIKE-or-equals rule as GetDataSetLike and reports errors under the GetRecord
    ''' prefix.
    ''' </summary>
    Friend Shared Function GetRecordLike(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSales
        Using trace As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lststrWhere As New List(Of String)

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    If TypeOf aspParam.Value Is String Then
                        lststrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lststrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If lststrWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lststrWhere.ToArray, " AND ")
                End If

                Using cmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    cmd.Parameters.AddRange(aspParams)
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim ds As New clsDsSales
                        da.Fill(ds, "Sales")
                        Return ds
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetRecord: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Unlike the methods above, it opens its own connection from g_strConnectionString outside any
    ''' transaction. It loads every Sales row into the caller's DataSet instead of returning a new
    ''' one, and any DataSet type is accepted.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet)
        Using trace As New TraceObject
            Try
                Dim strSQL As String

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmd As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmd.CommandTimeout = 60
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            ' Fill adds rows to the "Sales" table in dsDataSet, creating that
                            ' table if it is absent. Where the table has a primary key, rows with
                            ' a matching key are refreshed instead of duplicated.
                            da.Fill(dsDataSet, "Sales")
                        End Using
                    End Using
                    ' Disposing the connection at End Using would close it as well; this explicit
                    ' Close runs only on the success path.
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same as Fill but sorted. The dataset comes first and strOrderBy second, the reverse of
    ''' GetDataSetSort, because this method has no ParamArray.
    ''' </summary>
    Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String)
        Using trace As New TraceObject
            Try
                Dim strSQL As String

                ' An empty or Nothing strOrderBy falls back to "(SELECT NULL)" as in the
                ' transaction methods; any other value goes into the SQL text unchanged.
                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmd As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmd.CommandTimeout = 60
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            da.Fill(dsDataSet, "Sales")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Builds the same equality WHERE clause as GetDataSet but runs it on its own connection with
    ''' no transaction, adding the matching rows to dsDataSet.
    ''' </summary>
    Friend Shared Sub Fill(dsDataSet As DataSet, ParamArray aspParams() As SqlClient.SqlParameter)
        Using trace As New TraceObject
            Try
                Dim strSQL As String
                Dim aspParam As SqlClient.SqlParameter
                Dim lststrWhere As New List(Of String)

                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Uses the same name-to-column mapping as above, so "@fldSaleComplete" filters
                    ' on [fldSaleComplete].
                    lststrWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                If lststrWhere.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lststrWhere.ToArray, " AND ")
                End If

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmd As New SqlClient.SqlCommand(strSQL, scConnection)
                        cmd.CommandTimeout = 60
                        ' The WHERE text already refers to each parameter by name, so each
                        ' placeholder finds its value by name when the command runs.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            da.Fill(dsDataSet, "Sales")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' The message prefix reads "clsDbSales.Fill" for both Fill overloads and for
                ' FillSort.
                Throw New ApplicationException("clsDbSales.Fill: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
