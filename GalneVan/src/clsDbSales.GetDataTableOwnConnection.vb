' Reads rows of the Sales table through ADO.NET, always selecting the same fixed list of 26
' columns and returning them as a single typed row, a typed table or a typed data set. Each method
' builds its SQL text and may add a WHERE clause built from caller-supplied SqlParameter objects
' (an exact match, or LIKE for string values in the Like variants) and an ORDER BY. It then opens
' its own short-lived connection from modGlobals.g_strConnectionString, fills the result through a
' SqlDataAdapter, and closes the connection. No connection, command or other state is shared
' between calls, so the methods can be called in any order. Every failure is logged through a
' TraceObject and rethrown as an ApplicationException that wraps the original, except thread
' aborts, which pass through unchanged.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSales
#Region "Get Data"

    ''' <summary>
    ''' Returns a DataRow object filled with the data from the first matching row, or Nothing, based on the search criteria.
    ''' </summary>
    ''' <param name="aspParams"></param>
    ''' <returns></returns>
    ''' <remarks>This method will trap any exceptions and throw new ApplicationExceptions containing descriptive error information.</remarks>
    Friend Shared Function GetDataRowLike(ParamArray aspParams() As SqlParameter) As clsDrSales

        ' The trace object spans the whole method, including the Return, so it is disposed only
        ' after the result has been computed, and also on every exception path.
        Using tpm As New TraceObject

            ' This stays Nothing unless the query returns at least one row, so Nothing is the
            ' result when no row matches.
            Dim dr As clsDrSales = Nothing
            Try
                Dim strSQL As String
                ' The adapter matches result columns to the table's columns by name. This column
                ' list is repeated word for word in every method below, so adding or renaming a
                ' column means changing every copy.
                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]" +
                    ", [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]" +
                    ", [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]" +
                    ", [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID]" +
                    ", [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold]" +
                    ", [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]" +
                    ", [fldSaleTaxTotal], [fldSaleExported], [SaleNotes]" +
                    ", [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID]" +
                    ", [LastExportError], [SmsOrderID] FROM [Sales]"

                ' Add a where clause based on the parameters passed into this method
                Dim lstWhere As New List(Of String)
                ' With no parameters the loop adds nothing and the query covers the whole table.
                ' With no ORDER BY, the method then returns whichever row the server sends first.
                For Each param As SqlParameter In aspParams
                    ' The parameter name does two jobs: it is the placeholder in the SQL, and with
                    ' the at-sign trimmed it is the column name. So "@fldCustomerID" must match a
                    ' real column in Sales, or the server rejects the statement.
                    If Not param.ParameterName.StartsWith("@") Then
                        ' This throw sits inside the Try, so the generic Catch below wraps it
                        ' again. Callers see an ApplicationException whose inner exception carries
                        ' this message.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + param.ParameterName)
                    End If

                    ' Since this could be a "like" statement, special case strings
                    If TypeOf param.Value Is String Then
                        ' String values are compared with LIKE, so the caller puts any wildcards
                        ' into the value itself. For example, "@fldSalePostcode" with the value
                        ' "AB1%" becomes "[fldSalePostcode] LIKE @fldSalePostcode" and matches
                        ' every postcode starting with AB1. A string without wildcards acts as an
                        ' equality test, except that characters such as _ and [ keep their LIKE
                        ' meaning.
                        lstWhere.Add("[" + param.ParameterName.Trim("@"c) + "] LIKE " + param.ParameterName)
                    Else
                        ' Any value that is not a String gets a plain equality test, including
                        ' numbers, dates, booleans and DBNull.Value.
                        lstWhere.Add("[" + param.ParameterName.Trim("@"c) + "] = " + param.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    ' Conditions are joined with AND, so every parameter must match. For example,
                    ' a string @fldSalePostcode and an integer @TableID give "WHERE
                    ' [fldSalePostcode] LIKE @fldSalePostcode AND [TableID] = @TableID".
                    strSQL += " WHERE " + Join(lstWhere.ToArray, " AND ")
                End If

                ' Each call opens and disposes its own connection. The only setup needed is the
                ' global connection string being assigned.
                Using cn As New SqlConnection(modGlobals.g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        ' A query that runs longer than sixty seconds raises a SqlException, which
                        ' the generic Catch wraps.
                        cmd.CommandTimeout = 60
                        ' The caller's parameter objects are attached as they are. SqlClient
                        ' refuses a parameter that still belongs to another command's collection,
                        ' so passing the same objects to a second call makes AddRange throw here.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            ' The table is disposed when this block ends, but the row taken from
                            ' it is kept in dr and returned after the block.
                            Using dt As New clsDtSales
                                ' The connection is already open, so Fill uses it as it is and
                                ' leaves it open afterwards.
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    ' Only the first row is kept, even when several rows match.
                                    ' The cast relies on the table's rows being clsDrSales, and a
                                    ' failed cast would be wrapped by the generic Catch.
                                    dr = DirectCast(dt.Rows(0), clsDrSales)
                                End If
                            End Using
                        End Using
                    End Using
                    ' Closing here before the Using ends does no harm, since disposing the
                    ' connection would close it anyway.
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' This Catch must stay before the generic one. If the order were reversed, the
                ' abort would be caught there and wrapped as an ApplicationException.
                tpm.Exception(ex)
                ' The abort is rethrown unchanged after logging, so callers do not mistake it for
                ' a data error.
                Throw
            Catch ex As Exception
                tpm.Exception(ex)
                ' This wraps every other failure, such as the parameter-name check above, a bad
                ' column name, a SQL error or a timeout. The original exception becomes the inner
                ' exception and its message is appended to the fixed prefix. The prefix reads
                ' GetDataRow, so log entries from this method and GetDataRow look alike.
                Throw New ApplicationException("clsDbSales.GetDataRow: Error retrieving data from table ""Sales"": " + ex.Message, ex)
            End Try
            ' This returns Nothing when no row matched. The failure paths never reach this line,
            ' because each Catch throws.
            Return dr

        End Using

    End Function

    ''' <summary>
    ''' Returns a DataRow object filled with the data from a single row, or Nothing, given the table's primary key.
    ''' </summary>
    ''' <param name="lngfldSaleID">Primary Key.</param>
    ''' <returns></returns>
    ''' <remarks>This method will trap any exceptions and throw new ApplicationExceptions containing descriptive error information.</remarks>
    Friend Shared Function GetDataRow(ByVal lngfldSaleID As Long) As clsDrSales

        Using tpm As New TraceObject

            Dim dr As clsDrSales = Nothing
            Try
                Dim strSQL As String
                ' The key goes in as the @fldSaleID parameter rather than being formatted into the
                ' text, so the statement text is the same on every call.
                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]" +
                    ", [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]" +
                    ", [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]" +
                    ", [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID]" +
                    ", [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold]" +
                    ", [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]" +
                    ", [fldSaleTaxTotal], [fldSaleExported], [SaleNotes]" +
                    ", [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID]" +
                    ", [LastExportError], [SmsOrderID] FROM [Sales] WHERE [fldSaleID] = @fldSaleID"

                Using cn As New SqlConnection(modGlobals.g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Long argument, which makes
                        ' @fldSaleID a bigint parameter.
                        cmd.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtSales
                                da.Fill(dt)
                                ' If the key matches no row, dr stays Nothing. Otherwise only the
                                ' first returned row is kept.
                                If dt.Rows.Count > 0 Then
                                    dr = DirectCast(dt.Rows(0), clsDrSales)
                                End If
                            End Using
                        End Using
                    End Using
                    ' The connection is closed before the trace object is disposed, so the
                    ' connection is not held while the method finishes.
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tpm.Exception(ex)
                Throw
            Catch ex As Exception
                tpm.Exception(ex)
                ' The original exception is kept as the inner exception, so the SqlException
                ' details stay available to callers.
                Throw New ApplicationException("clsDbSales.GetDataRow: Error retrieving data from table ""Sales"": " + ex.Message, ex)
            End Try
            ' An unknown key returns Nothing rather than throwing, so callers must check for
            ' Nothing before using the row.
            Return dr

        End Using

    End Function

    ''' <summary>
    ''' Returns a DataTable object filled with the data from "Sales".
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>This method will trap any exceptions and throw new ApplicationExceptions containing descriptive error information.</remarks>
    Friend Shared Function GetDataTable() As clsDtSales

        Using tpm As New TraceObject

            ' dt is not assigned where it is declared. Because every Catch throws, the Return is
            ' reached only after dt has been created and filled.
            Dim dt As clsDtSales
            Try
                Dim strSQL As String
                ' There is no WHERE or ORDER BY, so every row of Sales is loaded into memory in
                ' whatever order the server returns them.
                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]" +
                    ", [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]" +
                    ", [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]" +
                    ", [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID]" +
                    ", [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold]" +
                    ", [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]" +
                    ", [fldSaleTaxTotal], [fldSaleExported], [SaleNotes]" +
                    ", [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID]" +
                    ", [LastExportError], [SmsOrderID] FROM [Sales]"

                Using cn As New SqlConnection(modGlobals.g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            ' The table is created only after the connection is open and the
                            ' command exists, so a failed open leaves nothing half-built.
                            dt = New clsDtSales
                            ' If Sales is empty, this returns an empty clsDtSales rather than
                            ' Nothing.
                            da.Fill(dt)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown as it is, as in the other methods.
                tpm.Exception(ex)
                Throw
            Catch ex As Exception
                tpm.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " + ex.Message, ex)
            End Try
            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Returns a DataTable object filled with the data from "Sales".
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>This method will trap any exceptions and throw new ApplicationExceptions containing descriptive error information.</remarks>
    Friend Shared Function GetDataTableSort(strOrderBy As String) As clsDtSales

        Using tpm As New TraceObject

            Dim dt As clsDtSales
            Try
                ' When strOrderBy is Nothing or empty, the text ends with ORDER BY (SELECT NULL).
                ' That is a valid clause that asks for no particular order, so an empty sort
                ' argument still gives a working statement.
                Dim strSQL As String
                ' strOrderBy is added to the SQL text exactly as given, so it must be a valid
                ' ORDER BY list, for example "[fldSaleDateTime] DESC, [fldSaleID]".
                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]" +
                    ", [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]" +
                    ", [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]" +
                    ", [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID]" +
                    ", [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold]" +
                    ", [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]" +
                    ", [fldSaleTaxTotal], [fldSaleExported], [SaleNotes]" +
                    ", [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID]" +
                    ", [LastExportError], [SmsOrderID] FROM [Sales] ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As New SqlConnection(modGlobals.g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        ' The command timeout is sixty seconds here too. Sorting the whole table
                        ' on the server counts toward that limit.
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtSales
                            ' The adapter adds rows to the table in the order the server returns
                            ' them, so the requested sort appears as the table's row order.
                            da.Fill(dt)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tpm.Exception(ex)
                Throw
            Catch ex As Exception
                tpm.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " + ex.Message, ex)
            End Try
            ' The result holds every row of Sales, sorted as requested or in server order when no
            ' sort was given.
            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Returns a DataTable object filled with the data from a "Sales" based on the search criteria.
    ''' </summary>
    ''' <param name="aspParams"></param>
    ''' <returns></returns>
    ''' <remarks>This method will trap any exceptions and throw new ApplicationExceptions containing descriptive error information.</remarks>
    Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtSales

        Using tpm As New TraceObject

            Dim dt As clsDtSales
            Try
                Dim strSQL As String
                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]" +
                    ", [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]" +
                    ", [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]" +
                    ", [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID]" +
                    ", [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold]" +
                    ", [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]" +
                    ", [fldSaleTaxTotal], [fldSaleExported], [SaleNotes]" +
                    ", [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID]" +
                    ", [LastExportError], [SmsOrderID] FROM [Sales]"

                ' Add a where clause based on the parameters passed into this method
                Dim lstWhere As New List(Of String)
                ' In this overload every parameter, string or not, becomes an equality test.
                ' Wildcard characters such as % in a string value are therefore compared as
                ' literal characters.
                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + param.ParameterName)
                    End If
                    ' Trim removes at-signs from both ends of the name, so "@fldSaleID" becomes
                    ' the column "[fldSaleID]" with "@fldSaleID" as its placeholder.
                    lstWhere.Add("[" + param.ParameterName.Trim("@"c) + "] = " + param.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    ' With an empty parameter list no WHERE clause is added, and this overload
                    ' returns the whole table, just like GetDataTable().
                    strSQL += " WHERE " + Join(lstWhere.ToArray, " AND ")
                End If

                Using cn As New SqlConnection(modGlobals.g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 60
                        ' The parameters are attached after the text is built, so each placeholder
                        ' named in the WHERE clause has a matching parameter on the command.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtSales
                            da.Fill(dt)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tpm.Exception(ex)
                Throw
            Catch ex As Exception
                tpm.Exception(ex)
                ' The parameter-name check above also ends up here, wrapped a second time under
                ' the same fixed prefix.
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " + ex.Message, ex)
            End Try
            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Returns a DataTable object filled with the data from a "Sales" based on the search criteria.
    ''' </summary>
    ''' <param name="strOrderBy"></param>
    ''' <param name="aspParams"></param>
    ''' <returns></returns>
    ''' <remarks>This method will trap any exceptions and throw new ApplicationExceptions containing descriptive error information.</remarks>
    Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtSales

        Using tpm As New TraceObject

            Dim dt As clsDtSales
            Try
                Dim strSQL As String
                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]" +
                    ", [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]" +
                    ", [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]" +
                    ", [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID]" +
                    ", [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold]" +
                    ", [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]" +
                    ", [fldSaleTaxTotal], [fldSaleExported], [SaleNotes]" +
                    ", [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID]" +
                    ", [LastExportError], [SmsOrderID] FROM [Sales]"

                ' Add a where clause based on the parameters passed into this method
                Dim lstWhere As New List(Of String)
                ' The filter is built the same way as in GetDataTable with parameters: the same
                ' at-sign check and AND-joined equality tests.
                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + param.ParameterName)
                    End If
                    ' Each condition compares the column with its own parameter, so two parameters
                    ' for the same column both have to hold.
                    lstWhere.Add("[" + param.ParameterName.Trim("@"c) + "] = " + param.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL += " WHERE " + Join(lstWhere.ToArray, " AND ")
                End If

                ' SQL requires ORDER BY after WHERE, which is why the sort is appended only once
                ' the filter is in place. An empty strOrderBy falls back to (SELECT NULL).
                strSQL += " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As New SqlConnection(modGlobals.g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 60
                        ' Only parameters that passed the at-sign check reach this point. A bad
                        ' name throws before any connection is opened.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtSales
                            da.Fill(dt)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tpm.Exception(ex)
                Throw
            Catch ex As Exception
                tpm.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " + ex.Message, ex)
            End Try
            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Returns a DataTable object filled with the data from a "Sales" based on the search criteria.
    ''' </summary>
    ''' <param name="aspParams"></param>
    ''' <returns></returns>
    ''' <remarks>This method will trap any exceptions and throw new ApplicationExceptions containing descriptive error information.</remarks>
    Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtSales

        Using tpm As New TraceObject

            Dim dt As clsDtSales
            Try
                Dim strSQL As String
                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]" +
                    ", [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]" +
                    ", [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]" +
                    ", [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID]" +
                    ", [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold]" +
                    ", [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]" +
                    ", [fldSaleTaxTotal], [fldSaleExported], [SaleNotes]" +
                    ", [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID]" +
                    ", [LastExportError], [SmsOrderID] FROM [Sales]"

                ' Add a where clause based on the parameters passed into this method
                Dim lstWhere As New List(Of String)
                ' This is the LIKE variant. Its result is a whole table of every matching row, not
                ' just the first one as in GetDataRowLike.
                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + param.ParameterName)
                    End If

                    ' Since this could be a "like" statement, special case strings
                    If TypeOf param.Value Is String Then
                        ' For example, "@SaleNotes" with the value "%refund%" matches every sale
                        ' whose notes contain "refund" anywhere.
                        lstWhere.Add("[" + param.ParameterName.Trim("@"c) + "] LIKE " + param.ParameterName)
                    Else
                        ' Non-string values still need an exact match, so numeric or date criteria
                        ' never act as patterns.
                        lstWhere.Add("[" + param.ParameterName.Trim("@"c) + "] = " + param.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    ' An empty parameter list leaves the query unfiltered and returns every row.
                    strSQL += " WHERE " + Join(lstWhere.ToArray, " AND ")
                End If

                Using cn As New SqlConnection(modGlobals.g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtSales
                            ' A search that matches nothing returns an empty table rather than
                            ' Nothing.
                            da.Fill(dt)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tpm.Exception(ex)
                Throw
            Catch ex As Exception
                tpm.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " + ex.Message, ex)
            End Try
            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Returns a DataTable object filled with the data from a "Sales" based on the search criteria.
    ''' </summary>
    ''' <param name="strOrderBy"></param>
    ''' <param name="aspParams"></param>
    ''' <returns></returns>
    ''' <remarks>This method will trap any exceptions and throw new ApplicationExceptions containing descriptive error information.</remarks>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtSales

        Using tpm As New TraceObject

            Dim dt As clsDtSales
            Try
                Dim strSQL As String
                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]" +
                    ", [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]" +
                    ", [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]" +
                    ", [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID]" +
                    ", [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold]" +
                    ", [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]" +
                    ", [fldSaleTaxTotal], [fldSaleExported], [SaleNotes]" +
                    ", [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID]" +
                    ", [LastExportError], [SmsOrderID] FROM [Sales]"

                ' Add a where clause based on the parameters passed into this method
                Dim lstWhere As New List(Of String)
                ' Filtering works as in GetDataTableLike: string values become LIKE tests and
                ' other values become equality tests, all joined with AND.
                For Each param As SqlParameter In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + param.ParameterName)
                    End If

                    ' Since this could be a "like" statement, special case strings
                    If TypeOf param.Value Is String Then
                        ' Wildcards come only from the value, so a string with no % or _ matches
                        ' only the same text.
                        lstWhere.Add("[" + param.ParameterName.Trim("@"c) + "] LIKE " + param.ParameterName)
                    Else
                        lstWhere.Add("[" + param.ParameterName.Trim("@"c) + "] = " + param.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL += " WHERE " + Join(lstWhere.ToArray, " AND ")
                End If

                ' The sort is appended after the WHERE clause.
                strSQL += " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As New SqlConnection(modGlobals.g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtSales
                            ' The rows arrive already sorted, so the table keeps the requested
                            ' order without sorting again on the client.
                            da.Fill(dt)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tpm.Exception(ex)
                Throw
            Catch ex As Exception
                tpm.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " + ex.Message, ex)
            End Try
            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Returns a DataTable object filled with the data from a single row in "Sales", or Nothing, given the table's primary key.
    ''' </summary>
    ''' <param name="lngfldSaleID">Primary Key.</param>
    ''' <returns></returns>
    ''' <remarks>This method will trap any exceptions and throw new ApplicationExceptions containing descriptive error information.</remarks>
    Friend Shared Function GetDataTable(ByVal lngfldSaleID As Long) As clsDtSales

        Using tpm As New TraceObject

            ' dt is assigned only inside the Try. The Return below is reached only after a
            ' successful Fill, because both Catch blocks throw.
            Dim dt As clsDtSales
            Try
                Dim strSQL As String
                ' The key is bound through @fldSaleID as a bigint parameter, as in GetDataRow, but
                ' here the whole result table is returned rather than a single row.
                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]" +
                    ", [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]" +
                    ", [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]" +
                    ", [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID]" +
                    ", [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold]" +
                    ", [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]" +
                    ", [fldSaleTaxTotal], [fldSaleExported], [SaleNotes]" +
                    ", [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID]" +
                    ", [LastExportError], [SmsOrderID] FROM [Sales] WHERE [fldSaleID] = @fldSaleID"

                Using cn As New SqlConnection(modGlobals.g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 60
                        ' AddWithValue turns the Long into a bigint parameter, so the value is not
                        ' converted to text in the statement.
                        cmd.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtSales
                            ' If no row has this key, the result is an empty table, not Nothing,
                            ' because dt is created before Fill runs.
                            da.Fill(dt)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tpm.Exception(ex)
                Throw
            Catch ex As Exception
                tpm.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " + ex.Message, ex)
            End Try
            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Returns a DataTable object filled with the data from a single row in "Sales", or Nothing, given the table's primary key.
    ''' </summary>
    ''' <param name="lngfldSaleID">Primary Key.</param>
    ''' <returns></returns>
    ''' <remarks>This method will trap any exceptions and throw new ApplicationExceptions containing descriptive error information.</remarks>
    Friend Shared Function GetDataTableSort(strOrderBy As String, ByVal lngfldSaleID As Long) As clsDtSales

        Using tpm As New TraceObject

            Dim dt As clsDtSales
            Try
                Dim strSQL As String
                ' The key filter comes before ORDER BY, so the sort only orders the rows that
                ' share this fldSaleID value. An empty strOrderBy again falls back to (SELECT
                ' NULL).
                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]" +
                    ", [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]" +
                    ", [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]" +
                    ", [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID]" +
                    ", [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold]" +
                    ", [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]" +
                    ", [fldSaleTaxTotal], [fldSaleExported], [SaleNotes]" +
                    ", [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID]" +
                    ", [LastExportError], [SmsOrderID] FROM [Sales] WHERE [fldSaleID] = @fldSaleID ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As New SqlConnection(modGlobals.g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 60
                        ' The key is the only parameter, and strOrderBy is placed directly into
                        ' the text rather than being bound as a parameter.
                        cmd.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtSales
                            da.Fill(dt)
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tpm.Exception(ex)
                Throw
            Catch ex As Exception
                tpm.Exception(ex)
                ' Failures from the sort text, such as an unknown column name, surface here as a
                ' wrapped SqlException.
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " + ex.Message, ex)
            End Try
            Return dt

        End Using

    End Function

    ''' <summary>
    ''' Returns a DataSet object filled with the data from "Sales".
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>This method will trap any exceptions and throw new ApplicationExceptions containing descriptive error information.</remarks>
    Friend Shared Function GetDataSet() As clsDsSales

        Using tpm As New TraceObject

            ' ds is assigned only after the connection is open, so every failure leaves the method
            ' through a Catch instead of returning a partly built set.
            Dim ds As clsDsSales
            Try
                Dim strSQL As String
                ' The query is the same unfiltered, unsorted SELECT used by GetDataTable(), but
                ' the rows are loaded into a data set.
                strSQL = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode]" +
                    ", [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID]" +
                    ", [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]" +
                    ", [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID]" +
                    ", [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold]" +
                    ", [fldSalePostcode], [fldSaleComplete], [fldSaleInTender]" +
                    ", [fldSaleTaxTotal], [fldSaleExported], [SaleNotes]" +
                    ", [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID]" +
                    ", [LastExportError], [SmsOrderID] FROM [Sales]"

                Using cn As New SqlConnection(modGlobals.g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            ds = New clsDsSales
                            ' Filling with the name "Sales" loads the rows into the data set's
                            ' table of that name, creating that table if the set has none. Result
                            ' columns map onto it by name.
                            da.Fill(ds, "Sales")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tpm.Exception(ex)
                Throw
            Catch ex As Exception
                tpm.Exception(ex)
                ' This prefix names GetDataSet, so failures from this method can be told apart in
                ' logs from the table-returning methods.
                Throw New ApplicationException("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " + ex.Message, ex)
            End Try
            ' The data set is returned with its Sales table filled. It is empty but never Nothing
            ' when Sales has no rows.
            Return ds

        End Using

    End Function

#End Region


End Class
