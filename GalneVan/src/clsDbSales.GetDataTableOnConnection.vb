' Reads rows from the Sales table over a SqlConnection supplied by the caller, and returns the
' first matching row as a clsDrSales, all matching rows as a clsDtSales, or everything as a
' clsDsSales. Every method starts from the same fixed SELECT list. Some methods add a WHERE clause
' built from the names of the SqlParameters passed in, using equality, or LIKE for string values
' in the Like variants. The Sort variants add an ORDER BY that CheckSalesOrderBy has validated.
' The query then runs through a SqlDataAdapter with a 60-second timeout. Failures are logged on a
' TraceObject and rethrown as ApplicationException, except thread aborts, which pass through
' unchanged; no state is kept between calls.
Partial Public NotInheritable Class clsDbSales
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection,
                                       ParamArray aspParams() As SqlClient.SqlParameter) As clsDrSales
        ' The trace object lives for the whole call and is disposed when the method returns or
        ' throws; both catch blocks report the exception to it before rethrowing.
        Using tpPerformanceLog As New TraceObject
            Dim drSales As clsDrSales = Nothing
            Try

                ' Fill matches result columns to clsDtSales columns by name, so this list and the
                ' typed table must agree. With the adapter's default settings, a selected column
                ' the table lacks is added to it instead of being rejected.
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " &
                                                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " &
                                                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], " &
                                                "[fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], " &
                                                "[fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " &
                                                "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " &
                                                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], " &
                                                "[TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " &
                                                "FROM [Sales]"

                Dim aList As New List(Of String)
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' This check runs inside the Try, so the generic handler below wraps it again.
                    ' The caller then sees an outer ApplicationException whose message starts with
                    ' "clsDbSales.GetDataRow: Error retrieving data" and that carries this
                    ' exception as its InnerException.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The column name comes from the parameter name with '@' trimmed from both
                    ' ends, so "@fldSalePostcode" becomes "[fldSalePostcode] = @fldSalePostcode".
                    ' A parameter name must therefore be spelled exactly like a Sales column.
                    aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With no parameters, no WHERE is added and the query reads the whole table; the
                ' method then returns whichever row the server sends first, because there is no
                ' ORDER BY.
                If aList.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                ' Create SQL Command
                Using sqlcCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    ' This is sixty seconds for the whole command, double the provider's default
                    ' of 30 seconds.
                    sqlcCommand.CommandTimeout = 60
                    ' The parameter objects are attached only after the SQL text is built, and
                    ' their names must match the placeholders written above. A SqlParameter that
                    ' already belongs to another command's collection makes AddRange throw, so
                    ' callers should pass fresh parameter objects on every call.
                    sqlcCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(sqlcCommand)
                        Using dtSales As New clsDtSales
                            ' Fill opens the connection if it is closed and closes it again
                            ' afterwards, but leaves an already-open connection open. The caller
                            ' can therefore pass the connection in either state and keeps
                            ' ownership of it.
                            sdaDataAdapter.Fill(dtSales)
                            ' An empty result leaves drSales as Nothing, so callers must test for
                            ' Nothing before using the row.
                            If (dtSales.Rows.Count > 0) Then
                                ' The cast relies on clsDtSales creating clsDrSales rows;
                                ' otherwise an InvalidCastException is raised and the generic
                                ' handler wraps it.
                                drSales = CType(dtSales.Rows(0), clsDrSales)
                            End If
                        End Using
                    End Using
                End Using

            Catch thrAbort As Threading.ThreadAbortException
                ' Thread aborts are caught before the general handler so they are rethrown as they
                ' are, with their stack kept, instead of being wrapped in ApplicationException.
                tpPerformanceLog.Exception(thrAbort)
                Throw
            Catch ex As Exception
                tpPerformanceLog.Exception(ex)
                ' The original exception is kept as InnerException, and its message is appended to
                ' a prefix naming the method and the table.
                Throw New ApplicationException("clsDbSales.GetDataRow: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            ' This line is reached only on success, because both catch blocks end by throwing.
            Return drSales
        End Using
    End Function
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection,
                                                ParamArray aspParams() As SqlClient.SqlParameter) As clsDrSales
        Using tpPerformanceLog As New TraceObject
            Dim drSales As clsDrSales = Nothing
            Try

                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " &
                                                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " &
                                                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], " &
                                                "[fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], " &
                                                "[fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " &
                                                "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " &
                                                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], " &
                                                "[TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " &
                                                "FROM [Sales]"

                Dim aList As New List(Of String)
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only values that are actually String take the LIKE branch. Nothing, DBNull,
                    ' numbers and dates all fall through to equality. A % or _ inside a string
                    ' value is read as a wildcard, and a string with no wildcard matches as a
                    ' plain comparison.
                    If TypeOf spParam.Value Is String Then
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' All conditions are joined with AND, so two parameters such as "@fldSaleComplete"
                ' and "@fldCustomerID" give "WHERE [fldSaleComplete] = @fldSaleComplete AND
                ' [fldCustomerID] = @fldCustomerID".
                If aList.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                ' Create SQL Command
                Using sqlcCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    sqlcCommand.CommandTimeout = 60
                    sqlcCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(sqlcCommand)
                        Using dtSales As New clsDtSales
                            sdaDataAdapter.Fill(dtSales)
                            ' Several rows can match a LIKE pattern, and only the first one the
                            ' server returns is kept.
                            If (dtSales.Rows.Count > 0) Then
                                drSales = CType(dtSales.Rows(0), clsDrSales)
                            End If
                        End Using
                    End Using
                End Using

            Catch thrAbort As Threading.ThreadAbortException
                tpPerformanceLog.Exception(thrAbort)
                Throw
            Catch ex As Exception
                tpPerformanceLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataRow: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            Return drSales
        End Using
    End Function

    ''' <summary>
    ''' Looks up one sale by fldSaleID through a fixed WHERE clause. A call with a Long second
    ''' argument binds to this overload instead of the ParamArray one, and the result is Nothing
    ''' when the ID does not exist.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection,
                                       ByVal lngfldSaleID As Long) As clsDrSales
        Using tpPerformanceLog As New TraceObject
            Dim drSales As clsDrSales = Nothing
            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " &
                                                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " &
                                                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], " &
                                                "[fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], " &
                                                "[fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " &
                                                "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " &
                                                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], " &
                                                "[TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " &
                                                "FROM [Sales] WHERE [fldSaleID] = @fldSaleID"


                ' Create SQL Command
                Using sqlcCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    sqlcCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Long argument, so the parameter is
                    ' sent as bigint.
                    sqlcCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(sqlcCommand)
                        Using dtSales As New clsDtSales
                            sdaDataAdapter.Fill(dtSales)
                            If (dtSales.Rows.Count > 0) Then
                                drSales = CType(dtSales.Rows(0), clsDrSales)
                            End If
                        End Using
                    End Using
                End Using

            Catch thrAbort As Threading.ThreadAbortException
                tpPerformanceLog.Exception(thrAbort)
                Throw
            Catch ex As Exception
                tpPerformanceLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataRow: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            Return drSales
        End Using
    End Function


    ''' <summary>
    ''' Reads every row of Sales in server order. When the table is empty it returns an empty
    ''' clsDtSales, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection) As clsDtSales
        Using tpPerformanceLog As New TraceObject
            Dim dtArgSales As clsDtSales
            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " &
                                                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " &
                                                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], " &
                                                "[fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], " &
                                                "[fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " &
                                                "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " &
                                                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], " &
                                                "[TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " &
                                                "FROM [Sales]"

                ' Create SQL Command
                Using sqlcCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    sqlcCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(sqlcCommand)
                        ' The table is created without a Using block because it is handed to the
                        ' caller, who becomes responsible for disposing it.
                        dtArgSales = New clsDtSales
                        sdaDataAdapter.Fill(dtArgSales)
                    End Using
                End Using


            Catch thrAbort As Threading.ThreadAbortException
                tpPerformanceLog.Exception(thrAbort)
                Throw
            Catch ex As Exception
                tpPerformanceLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            ' dtArgSales has no initial value, but every failure path throws, so this line always
            ' returns the table filled above.
            Return dtArgSales
        End Using
    End Function
    ''' <summary>
    ''' Returns all sales sorted by a caller-supplied ORDER BY text, such as "fldSaleDateTime DESC,
    ''' fldSaleID".
    ''' </summary>
    Friend Shared Function GetDataTableSort(
                                    ByVal strOrderBy As String,
                                    ByVal scConnection As SqlClient.SqlConnection) As clsDtSales
        Using tpPerformanceLog As New TraceObject
            Dim dtArgSales As clsDtSales
            Try
                ' CheckSalesOrderBy runs while the string is being built, so an invalid sort text
                ' throws before any command is created. That ArgumentException is then wrapped by
                ' the generic handler into an ApplicationException.
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " &
                                                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " &
                                                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], " &
                                                "[fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], " &
                                                "[fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " &
                                                "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " &
                                                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], " &
                                                "[TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " &
                                                "FROM [Sales] ORDER BY " & CheckSalesOrderBy(strOrderBy)

                ' Create SQL Command
                Using sqlcCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    sqlcCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(sqlcCommand)
                        dtArgSales = New clsDtSales
                        sdaDataAdapter.Fill(dtArgSales)
                    End Using
                End Using


            Catch thrAbort As Threading.ThreadAbortException
                tpPerformanceLog.Exception(thrAbort)
                Throw
            Catch ex As Exception
                tpPerformanceLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            Return dtArgSales
        End Using
    End Function


    ''' <summary>
    ''' Returns every row whose columns equal the supplied parameters, joined with AND. With no
    ''' parameters this behaves like the connection-only GetDataTable, and with no matches it
    ''' returns an empty table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection,
                                         ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSales
        Using tpPerformanceLog As New TraceObject
            Dim dtArgSales As clsDtSales
            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " &
                                                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " &
                                                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], " &
                                                "[fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], " &
                                                "[fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " &
                                                "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " &
                                                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], " &
                                                "[TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " &
                                                "FROM [Sales]"

                Dim aList As New List(Of String)
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If aList.Count > 0 Then
                    ' For example, "@fldSalesShiftID" = 7 and "@fldSaleExported" = False produce
                    ' "FROM [Sales] WHERE [fldSalesShiftID] = @fldSalesShiftID AND
                    ' [fldSaleExported] = @fldSaleExported".
                    strSql = strSql & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                ' Create SQL Command
                Using sqlcCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    sqlcCommand.CommandTimeout = 60
                    sqlcCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(sqlcCommand)
                        dtArgSales = New clsDtSales
                        sdaDataAdapter.Fill(dtArgSales)
                    End Using
                End Using

            Catch thrAbort As Threading.ThreadAbortException
                tpPerformanceLog.Exception(thrAbort)
                Throw
            Catch ex As Exception
                tpPerformanceLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            Return dtArgSales
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter of the parameter-list GetDataTable with a validated sort order.
    ''' </summary>
    Friend Shared Function GetDataTableSort(
                                  ByVal strOrderBy As String,
                                  ByVal scConnection As SqlClient.SqlConnection,
                                  ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSales
        Using tpPerformanceLog As New TraceObject
            Dim dtArgSales As clsDtSales
            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " &
                                                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " &
                                                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], " &
                                                "[fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], " &
                                                "[fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " &
                                                "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " &
                                                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], " &
                                                "[TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " &
                                                "FROM [Sales]"

                Dim aList As New List(Of String)
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If aList.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                ' The ORDER BY is appended only after the optional WHERE because SQL requires that
                ' order. It is added even when no parameters were given, so the result is then the
                ' whole table, sorted.
                strSql = strSql & " ORDER BY " & CheckSalesOrderBy(strOrderBy)

                ' Create SQL Command
                Using sqlcCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    sqlcCommand.CommandTimeout = 60
                    sqlcCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(sqlcCommand)
                        dtArgSales = New clsDtSales
                        sdaDataAdapter.Fill(dtArgSales)
                    End Using
                End Using


            Catch thrAbort As Threading.ThreadAbortException
                tpPerformanceLog.Exception(thrAbort)
                Throw
            Catch ex As Exception
                tpPerformanceLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            Return dtArgSales
        End Using
    End Function


    ''' <summary>
    ''' Returns all rows that match the supplied parameters, using LIKE for string values and
    ''' equality for everything else.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection,
                                             ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSales
        Using tpPerformanceLog As New TraceObject
            Dim dtArgSales As clsDtSales
            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " &
                                                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " &
                                                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], " &
                                                "[fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], " &
                                                "[fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " &
                                                "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " &
                                                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], " &
                                                "[TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " &
                                                "FROM [Sales]"

                Dim aList As New List(Of String)
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        ' For example, "@SaleNotes" = "%refund%" adds "[SaleNotes] LIKE
                        ' @SaleNotes", which keeps sales whose notes contain "refund" anywhere.
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If aList.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                ' Create SQL Command
                Using sqlcCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    sqlcCommand.CommandTimeout = 60
                    sqlcCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(sqlcCommand)
                        dtArgSales = New clsDtSales
                        sdaDataAdapter.Fill(dtArgSales)
                    End Using
                End Using

            Catch thrAbort As Threading.ThreadAbortException
                tpPerformanceLog.Exception(thrAbort)
                Throw
            Catch ex As Exception
                tpPerformanceLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            Return dtArgSales
        End Using
    End Function
    ''' <summary>
    ''' Adds a validated ORDER BY to the LIKE filtering of GetDataTableLike, so pattern searches
    ''' come back in a fixed order.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(
                                   ByVal strOrderBy As String,
                                   ByVal scConnection As SqlClient.SqlConnection,
                                   ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSales
        Using tpPerformanceLog As New TraceObject
            Dim dtArgSales As clsDtSales
            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " &
                                      "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " &
                                      "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], " &
                                      "[fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], " &
                                      "[fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " &
                                      "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " &
                                      "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], " &
                                      "[TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " &
                                      "FROM [Sales]"

                Dim aList As New List(Of String)
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    If TypeOf spParam.Value Is String Then
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If aList.Count > 0 Then
                    strSql = strSql & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                ' The sort text is validated and appended after the WHERE clause. A failed check
                ' raises ArgumentException before the query runs, and the handler below wraps it.
                strSql = strSql & " ORDER BY " & CheckSalesOrderBy(strOrderBy)

                ' Create SQL Command
                Using sqlcCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    sqlcCommand.CommandTimeout = 60
                    sqlcCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(sqlcCommand)
                        dtArgSales = New clsDtSales
                        sdaDataAdapter.Fill(dtArgSales)
                    End Using
                End Using

            Catch thrAbort As Threading.ThreadAbortException
                tpPerformanceLog.Exception(thrAbort)
                Throw
            Catch ex As Exception
                tpPerformanceLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            Return dtArgSales
        End Using
    End Function

    ''' <summary>
    ''' Returns the sales with the given fldSaleID as a table instead of a single row, so the caller
    ''' receives an empty table, not Nothing, when the ID is absent.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldSaleID As Long) As clsDtSales
        Using tpPerformanceLog As New TraceObject
            Dim dtArgSales As clsDtSales
            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " &
                                                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " &
                                                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], " &
                                                "[fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], " &
                                                "[fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " &
                                                "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " &
                                                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], " &
                                                "[TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " &
                                                "FROM [Sales] WHERE [fldSaleID] = @fldSaleID"


                ' Create SQL Command
                Using sqlcCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    sqlcCommand.CommandTimeout = 60
                    sqlcCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(sqlcCommand)
                        dtArgSales = New clsDtSales
                        sdaDataAdapter.Fill(dtArgSales)
                    End Using
                End Using

            Catch thrAbort As Threading.ThreadAbortException
                tpPerformanceLog.Exception(thrAbort)
                Throw
            Catch ex As Exception
                tpPerformanceLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try

            Return dtArgSales
        End Using
    End Function

    ''' <summary>
    ''' Filters by fldSaleID with the same fixed WHERE as the ID overloads and then applies the
    ''' validated sort order.
    ''' </summary>
    Friend Shared Function GetDataTableSort(
                                         ByVal strOrderBy As String,
                                         ByVal scConnection As SqlClient.SqlConnection,
                                         ByVal lngfldSaleID As Long) As clsDtSales
        Using tpPerformanceLog As New TraceObject
            Dim dtArgSales As clsDtSales
            Try
                ' The ORDER BY follows the fixed WHERE clause directly, and the text is checked
                ' before the command is built.
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " &
                                                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " &
                                                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], " &
                                                "[fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], " &
                                                "[fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " &
                                                "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " &
                                                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], " &
                                                "[TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " &
                                                "FROM [Sales] WHERE [fldSaleID] = @fldSaleID ORDER BY " & CheckSalesOrderBy(strOrderBy)


                ' Create SQL Command
                Using sqlcCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    sqlcCommand.CommandTimeout = 60
                    sqlcCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(sqlcCommand)
                        dtArgSales = New clsDtSales
                        sdaDataAdapter.Fill(dtArgSales)
                    End Using
                End Using

            Catch thrAbort As Threading.ThreadAbortException
                tpPerformanceLog.Exception(thrAbort)
                Throw
            Catch ex As Exception
                tpPerformanceLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try

            Return dtArgSales
        End Using
    End Function

    ''' <summary>
    ''' Loads the whole Sales table into a new clsDsSales instead of a standalone table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As clsDsSales
        Using tpPerformanceLog As New TraceObject
            Dim dsArgSales As clsDsSales
            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " &
                                                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " &
                                                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], " &
                                                "[fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], " &
                                                "[fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], " &
                                                "[fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " &
                                                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], " &
                                                "[TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID] " &
                                                "FROM [Sales]"

                ' Create SQL Command
                Using sqlcCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    sqlcCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(sqlcCommand)
                        dsArgSales = New clsDsSales()
                        ' Passing "Sales" makes Fill load the rows into the dataset table with
                        ' that name, creating the table if the dataset has none by that name.
                        sdaDataAdapter.Fill(dsArgSales, "Sales")
                    End Using
                End Using

            Catch thrAbort As Threading.ThreadAbortException
                tpPerformanceLog.Exception(thrAbort)
                Throw
            Catch ex As Exception
                tpPerformanceLog.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            Return dsArgSales
        End Using
    End Function

    ' Accepts only a list of column names, each optionally followed by ASC or DESC
    Private Shared Function CheckSalesOrderBy(ByVal strOrderBy As String) As String
        ' Accepts one or more items separated by commas. Each item is a word-character name,
        ' optionally in brackets, optionally with one dotted part, and optionally followed by ASC
        ' or DESC, which IgnoreCase also allows in lower case. For example, "fldSaleDateTime desc,
        ' [fldSaleID]" passes, while "LEN(fldSalePostcode)" fails because parentheses are not
        ' allowed.
        Const strPattern As String = "^\s*\[?\w+\]?(\.\[?\w+\]?)?(\s+(ASC|DESC))?(\s*,\s*\[?\w+\]?(\.\[?\w+\]?)?(\s+(ASC|DESC))?)*\s*$"
        ' The Nothing test comes first and OrElse short-circuits, because Regex.IsMatch throws
        ' ArgumentNullException on a null input. An empty or blank string also fails, since the
        ' pattern requires at least one name.
        If strOrderBy Is Nothing OrElse Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, strPattern, Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' A text that passes is returned unchanged, including any surrounding whitespace, and is
        ' inserted straight into the SQL after "ORDER BY".
        Return strOrderBy
    End Function


End Class
