' Reads rows of the Sales table through a caller-supplied SqlConnection and SqlTransaction, and
' returns a single typed row, a typed table or a typed dataset. Each method builds a SELECT over
' the same 26-column list. It may add a WHERE clause, built either from SqlParameter names or from
' a fixed fldSaleID filter, and may append a raw ORDER BY, before a SqlDataAdapter fills the
' result. Each method opens a TraceObject scope and reports failures to it. A ThreadAbortException
' is rethrown unchanged, and any other exception is wrapped in an ApplicationException that keeps
' the original as its inner exception. The methods are Shared and hold no state between calls; the
' connection and transaction stay with the caller.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbSales
#Region "Data Access"

#Region "Row Retrieval"
    ''' <summary>
    ''' Returns the first Sales row that matches every parameter, or Nothing when none match. Each
    ''' parameter's name, minus its '@', is used as a column name. String values are compared with
    ''' LIKE and all other values with '=', and the conditions are joined with AND. With no
    ''' parameters there is no WHERE clause, so the first row of the whole table comes back. There
    ''' is no ORDER BY, so when several rows match, SQL Server decides which one is first.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrSales
        ' The trace scope encloses the whole body, including the Return, so it is disposed on
        ' every exit path, normal or by exception, after the Catch blocks have reported to it.
        Using ptTrace As New TraceObject
            ' Stays Nothing unless the fill finds at least one row; this Nothing is the method's
            ' no-match result, not an error.
            Dim drSale As clsDrSales = Nothing
            ' Everything that can fail, including the checks on parameter names, sits inside this
            ' Try, so a failure leaves the method only in one of the two forms the handlers below
            ' produce.
            Try
                Dim strCommand As String, param As SqlParameter
                ' Holds one condition per parameter, in the order the caller passed them, so the
                ' WHERE text lists them in that same order.
                Dim lstWhere As New List(Of String)
                ' Each method in this class carries its own copy of this column list. The adapter
                ' matches result columns to the typed table's columns by name, so a column that is
                ' added or renamed has to be changed in every copy.
                strCommand = "SELECT " & _
                        "[fldSaleID], " & _
                        "[fldSaleDateTime], " & _
                        "[fldOperatorCode], " & _
                        "[fldCustomerID], " & _
                        "[fldSaleMoneyReceived], " & _
                        "[fldDiscountResonID], " & _
                        "[fldDiscountTypeID], " & _
                        "[fldSaleDiscount], " & _
                        "[fldSaleInvoiceNumber], " & _
                        "[fldSaleMarkDown], " & _
                        "[fldSaleComputerName], " & _
                        "[fldSalesShiftID], " & _
                        "[fldSaleGrandTotalEx], " & _
                        "[fldSaleHoldComment], " & _
                        "[fldSaledHold], " & _
                        "[fldSalePostcode], " & _
                        "[fldSaleComplete], " & _
                        "[fldSaleInTender], " & _
                        "[fldSaleTaxTotal], " & _
                        "[fldSaleExported], " & _
                        "[SaleNotes], " & _
                        "[SaleInTenderTimestampUtc], " & _
                        "[TableID], " & _
                        "[LoyaltyCardID], " & _
                        "[LastExportError], " & _
                        "[SmsOrderID] " & _
                        "FROM [Sales]"
                'Build the WHERE clause
                For Each param In aspParams
                    ' The '@' check is inside the Try, so this exception is caught by the general
                    ' handler below and wrapped once more. A parameter named 'fldCustomerID'
                    ' therefore surfaces as an ApplicationException whose message starts
                    ' 'clsDbSales.GetDataRow: Error retrieving data from table "Sales": Parameter
                    ' name missing leading '@'.'
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    Else
                        ' The operator is chosen from the runtime type of Value, not from the
                        ' parameter's SqlDbType. A String gives LIKE; anything else, such as
                        ' numbers, dates, booleans or DBNull.Value, gives '='. A DBNull value
                        ' therefore produces '= @name', which matches no row under SQL Server's
                        ' default ANSI_NULLS setting.
                        If TypeOf param.Value Is String Then
                            ' Trim removes '@' from both ends of the name, so
                            ' '@fldSaleInvoiceNumber' with the value 'INV1%' yields
                            ' '[fldSaleInvoiceNumber] LIKE @fldSaleInvoiceNumber'. No wildcards
                            ' are added here, so a value containing no % or _ matches only text
                            ' equal to it.
                            lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                        Else
                            ' For example, '@fldCustomerID' with the Long value 42 yields
                            ' '[fldCustomerID] = @fldCustomerID'. The value itself stays in the
                            ' parameter and never enters the SQL text.
                            lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                        End If
                    End If
                Next
                ' Take two parameters, @fldCustomerID = 42 and @fldSaleHoldComment = 'cold%'. They
                ' append ' WHERE [fldCustomerID] = @fldCustomerID AND [fldSaleHoldComment] LIKE
                ' @fldSaleHoldComment', and the leading space keeps this apart from 'FROM
                ' [Sales]'.
                If lstWhere.Count > 0 Then
                    strCommand &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                'Execute the query
                Using command As New SqlCommand(strCommand, scConnection, stTransaction)
                    ' CommandTimeout is in seconds, so the query may run for up to one minute
                    ' before a timeout SqlException is raised. That is twice SqlCommand's default
                    ' of 30 seconds, and the handler below wraps the timeout like any other error.
                    command.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are attached, so every placeholder
                    ' written into the WHERE text has a value under the same name. A SqlParameter
                    ' can belong to only one command's parameter collection at a time.
                    command.Parameters.AddRange(aspParams)
                    ' Fill opens the connection if it is closed and closes it again afterwards. An
                    ' already open connection, which a pending transaction requires, is left open.
                    Using adapter As New SqlDataAdapter(command)
                        ' The table only carries the fill result. It is disposed when this block
                        ' ends, and only its first row is handed back.
                        Using dtSales As New clsDtSales
                            'Load records into data table
                            adapter.Fill(dtSales)
                            'If we got a match, build the class and populate it
                            If dtSales.Rows.Count > 0 Then
                                ' Any further matching rows are dropped along with the table.
                                drSale = dtSales.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A ThreadAbortException is reported and then rethrown with its own type, so it is
                ' not hidden inside the ApplicationException built by the next handler.
                ptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                ' Any other failure is wrapped with the original kept as InnerException, so
                ' callers can still reach the SqlException and its error number. This covers the
                ' '@' check above, a SQL syntax error and a timeout.
                Throw New ApplicationException("clsDbSales.GetDataRow: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            ' Reached only when no exception escaped, so the result is either the first matching
            ' row or Nothing.
            Return drSale
        End Using
    End Function
    ''' <summary>
    ''' Looks up one sale by its fldSaleID and returns that row, or Nothing when no sale has the ID.
    ''' Unlike GetDataRowLike, the filter is fixed and exact, so the caller passes a plain Long
    ''' instead of building a SqlParameter.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSaleID As Long) As clsDrSales
        Using ptTrace As New TraceObject
            Dim drSale As clsDrSales = Nothing
            Try
                'Build the SQL query to retrieve the record
                Dim strCommand As String = "SELECT " & _
                                                "[fldSaleID], " & _
                                                "[fldSaleDateTime], " & _
                                                "[fldOperatorCode], " & _
                                                "[fldCustomerID], " & _
                                                "[fldSaleMoneyReceived], " & _
                                                "[fldDiscountResonID], " & _
                                                "[fldDiscountTypeID], " & _
                                                "[fldSaleDiscount], " & _
                                                "[fldSaleInvoiceNumber], " & _
                                                "[fldSaleMarkDown], " & _
                                                "[fldSaleComputerName], " & _
                                                "[fldSalesShiftID], " & _
                                                "[fldSaleGrandTotalEx], " & _
                                                "[fldSaleHoldComment], " & _
                                                "[fldSaledHold], " & _
                                                "[fldSalePostcode], " & _
                                                "[fldSaleComplete], " & _
                                                "[fldSaleInTender], " & _
                                                "[fldSaleTaxTotal], " & _
                                                "[fldSaleExported], " & _
                                                "[SaleNotes], " & _
                                                "[SaleInTenderTimestampUtc], " & _
                                                "[TableID], " & _
                                                "[LoyaltyCardID], " & _
                                                "[LastExportError], " & _
                                                "[SmsOrderID] " & _
                                                "FROM [Sales] " & _
                                                "WHERE [fldSaleID] = @fldSaleID"
                'Execute the query
                Using command As New SqlCommand(strCommand, scConnection, stTransaction)
                    ' stTransaction must be the transaction pending on scConnection, if there is
                    ' one. SqlClient rejects a command whose transaction does not match the
                    ' connection's, and that error comes back wrapped by the handler below.
                    command.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the .NET type, so the Long is sent as
                    ' bigint. For ID 1005 the server runs WHERE [fldSaleID] = @fldSaleID with
                    ' @fldSaleID set to 1005, and the query text is the same for every ID.
                    command.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    Using adapter As New SqlDataAdapter(command)
                        Using dtSales As New clsDtSales
                            'Load records into data table
                            adapter.Fill(dtSales)
                            'If we got a match, build the class and populate it
                            If dtSales.Rows.Count > 0 Then
                                ' If more than one row shared the same fldSaleID, only the first
                                ' returned by the server would be kept.
                                drSale = dtSales.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataRow: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            Return drSale
        End Using
    End Function
#End Region

#Region "Table Retrieval"
    ''' <summary>
    ''' Returns every row of Sales in no guaranteed order. A call written as GetDataTable(conn,
    ''' tran) binds to this overload rather than the ParamArray one, because Visual Basic prefers a
    ''' candidate that needs no ParamArray expansion. Both produce the same SQL in that case.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtSales
        Using ptTrace As New TraceObject
            ' Left unassigned until the fill. Every failing path leaves by an exception, so the
            ' Return below only ever sees a table that was created.
            Dim dtSales As clsDtSales
            Try
                'Build the SQL query to retrieve all the records from the table
                Dim strCommand As String = "SELECT " & _
                                                "[fldSaleID], " & _
                                                "[fldSaleDateTime], " & _
                                                "[fldOperatorCode], " & _
                                                "[fldCustomerID], " & _
                                                "[fldSaleMoneyReceived], " & _
                                                "[fldDiscountResonID], " & _
                                                "[fldDiscountTypeID], " & _
                                                "[fldSaleDiscount], " & _
                                                "[fldSaleInvoiceNumber], " & _
                                                "[fldSaleMarkDown], " & _
                                                "[fldSaleComputerName], " & _
                                                "[fldSalesShiftID], " & _
                                                "[fldSaleGrandTotalEx], " & _
                                                "[fldSaleHoldComment], " & _
                                                "[fldSaledHold], " & _
                                                "[fldSalePostcode], " & _
                                                "[fldSaleComplete], " & _
                                                "[fldSaleInTender], " & _
                                                "[fldSaleTaxTotal], " & _
                                                "[fldSaleExported], " & _
                                                "[SaleNotes], " & _
                                                "[SaleInTenderTimestampUtc], " & _
                                                "[TableID], " & _
                                                "[LoyaltyCardID], " & _
                                                "[LastExportError], " & _
                                                "[SmsOrderID] " & _
                                                "FROM [Sales]"
                'Execute the query
                Using command As New SqlCommand(strCommand, scConnection, stTransaction)
                    command.CommandTimeout = 60
                    Using adapter As New SqlDataAdapter(command)
                        ' The table is created here and not disposed, because it passes to the
                        ' caller. An empty Sales table yields an empty clsDtSales, never Nothing.
                        dtSales = New clsDtSales
                        'Load records into data table
                        adapter.Fill(dtSales)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                ' The original exception stays reachable as InnerException, whatever text the
                ' message carries.
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            Return dtSales
        End Using
    End Function
    ''' <summary>
    ''' Returns every sale sorted by strOrderBy, which is appended to the query as raw SQL text. It
    ''' must therefore be a complete ORDER BY list such as "[fldSaleDateTime] DESC".
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtSales
        Using ptTrace As New TraceObject
            Dim dtSales As clsDtSales
            ' When strOrderBy is Nothing or empty, the query ends 'ORDER BY (SELECT NULL)'. SQL
            ' Server accepts this as a valid clause that sets no particular order, so the result
            ' then behaves like GetDataTable's.
            Try
                'Build the SQL query to retrieve all the records from the table
                Dim strCommand As String = "SELECT " & _
                                                "[fldSaleID], " & _
                                                "[fldSaleDateTime], " & _
                                                "[fldOperatorCode], " & _
                                                "[fldCustomerID], " & _
                                                "[fldSaleMoneyReceived], " & _
                                                "[fldDiscountResonID], " & _
                                                "[fldDiscountTypeID], " & _
                                                "[fldSaleDiscount], " & _
                                                "[fldSaleInvoiceNumber], " & _
                                                "[fldSaleMarkDown], " & _
                                                "[fldSaleComputerName], " & _
                                                "[fldSalesShiftID], " & _
                                                "[fldSaleGrandTotalEx], " & _
                                                "[fldSaleHoldComment], " & _
                                                "[fldSaledHold], " & _
                                                "[fldSalePostcode], " & _
                                                "[fldSaleComplete], " & _
                                                "[fldSaleInTender], " & _
                                                "[fldSaleTaxTotal], " & _
                                                "[fldSaleExported], " & _
                                                "[SaleNotes], " & _
                                                "[SaleInTenderTimestampUtc], " & _
                                                "[TableID], " & _
                                                "[LoyaltyCardID], " & _
                                                "[LastExportError], " & _
                                                "[SmsOrderID] " & _
                                                "FROM [Sales] " & _
                                                "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                'Execute the query
                Using command As New SqlCommand(strCommand, scConnection, stTransaction)
                    ' strOrderBy is part of the command text, not a parameter. A misspelled column
                    ' in it fails only when the server compiles the query, and the resulting
                    ' SqlException arrives wrapped by the handler below.
                    command.CommandTimeout = 60
                    Using adapter As New SqlDataAdapter(command)
                        dtSales = New clsDtSales
                        'Load records into data table
                        adapter.Fill(dtSales)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            Return dtSales
        End Using
    End Function
    ''' <summary>
    ''' Returns every Sales row that matches all the given parameters, using '=' whatever the
    ''' value's type. A String value is therefore matched literally, with any % treated as a plain
    ''' character, unlike in GetDataTableLike. Each parameter name, minus '@', must be a column of
    ''' Sales; with no parameters the whole table is returned.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtSales
        Using ptTrace As New TraceObject
            Dim dtSales As clsDtSales
            Try
                Dim strCommand As String, param As SqlParameter
                Dim lstWhere As New List(Of String)
                'Build the SQL query to retrieve the matching the specified parameters
                strCommand = "SELECT " & _
                                        "[fldSaleID], " & _
                                        "[fldSaleDateTime], " & _
                                        "[fldOperatorCode], " & _
                                        "[fldCustomerID], " & _
                                        "[fldSaleMoneyReceived], " & _
                                        "[fldDiscountResonID], " & _
                                        "[fldDiscountTypeID], " & _
                                        "[fldSaleDiscount], " & _
                                        "[fldSaleInvoiceNumber], " & _
                                        "[fldSaleMarkDown], " & _
                                        "[fldSaleComputerName], " & _
                                        "[fldSalesShiftID], " & _
                                        "[fldSaleGrandTotalEx], " & _
                                        "[fldSaleHoldComment], " & _
                                        "[fldSaledHold], " & _
                                        "[fldSalePostcode], " & _
                                        "[fldSaleComplete], " & _
                                        "[fldSaleInTender], " & _
                                        "[fldSaleTaxTotal], " & _
                                        "[fldSaleExported], " & _
                                        "[SaleNotes], " & _
                                        "[SaleInTenderTimestampUtc], " & _
                                        "[TableID], " & _
                                        "[LoyaltyCardID], " & _
                                        "[LastExportError], " & _
                                        "[SmsOrderID] " & _
                                        "FROM [Sales]"
                'Build the WHERE clause
                For Each param In aspParams
                    ' As in the other filtered methods, a name without '@' is rejected before any
                    ' SQL is sent, and the rejection is itself wrapped by the general handler.
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    Else
                        ' '@fldSalesShiftID' with value 7 gives '[fldSalesShiftID] =
                        ' @fldSalesShiftID'. A String such as '@fldSalePostcode' with 'AB1 2CD'
                        ' gives '[fldSalePostcode] = @fldSalePostcode', compared exactly.
                        lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    ' Conditions are combined only with AND, so an OR between columns cannot be
                    ' expressed through this method.
                    strCommand &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                'Execute the query
                Using command As New SqlCommand(strCommand, scConnection, stTransaction)
                    command.CommandTimeout = 60
                    command.Parameters.AddRange(aspParams)
                    Using adapter As New SqlDataAdapter(command)
                        dtSales = New clsDtSales
                        'Load records into data table
                        adapter.Fill(dtSales)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                ' Same wrapping as the other methods: the SqlException or the '@' error is kept as
                ' InnerException.
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            Return dtSales
        End Using
    End Function
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtSales
        Using ptTrace As New TraceObject
            Dim dtSales As clsDtSales
            Try
                Dim strCommand As String, param As SqlParameter
                Dim lstWhere As New List(Of String)
                'Build the SQL query to retrieve the matching the specified parameters
                strCommand = "SELECT " & _
                                        "[fldSaleID], " & _
                                        "[fldSaleDateTime], " & _
                                        "[fldOperatorCode], " & _
                                        "[fldCustomerID], " & _
                                        "[fldSaleMoneyReceived], " & _
                                        "[fldDiscountResonID], " & _
                                        "[fldDiscountTypeID], " & _
                                        "[fldSaleDiscount], " & _
                                        "[fldSaleInvoiceNumber], " & _
                                        "[fldSaleMarkDown], " & _
                                        "[fldSaleComputerName], " & _
                                        "[fldSalesShiftID], " & _
                                        "[fldSaleGrandTotalEx], " & _
                                        "[fldSaleHoldComment], " & _
                                        "[fldSaledHold], " & _
                                        "[fldSalePostcode], " & _
                                        "[fldSaleComplete], " & _
                                        "[fldSaleInTender], " & _
                                        "[fldSaleTaxTotal], " & _
                                        "[fldSaleExported], " & _
                                        "[SaleNotes], " & _
                                        "[SaleInTenderTimestampUtc], " & _
                                        "[TableID], " & _
                                        "[LoyaltyCardID], " & _
                                        "[LastExportError], " & _
                                        "[SmsOrderID] " & _
                                        "FROM [Sales]"
                'Build the WHERE clause
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    Else
                        ' Here every value gets '=', String values included, so no wildcard
                        ' matching happens in this method.
                        lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    ' WHERE is appended before ORDER BY. With @fldSaleComplete = True and an empty
                    ' strOrderBy, the command ends ' WHERE [fldSaleComplete] = @fldSaleComplete
                    ' ORDER BY (SELECT NULL)'.
                    strCommand &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                'Add the order by
                strCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                'Execute the query
                Using command As New SqlCommand(strCommand, scConnection, stTransaction)
                    command.CommandTimeout = 60
                    ' Parameters are attached after the text is final. Their order on the command
                    ' does not matter, because SqlClient binds them to the placeholders by name.
                    command.Parameters.AddRange(aspParams)
                    Using adapter As New SqlDataAdapter(command)
                        dtSales = New clsDtSales
                        'Load records into data table
                        adapter.Fill(dtSales)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            Return dtSales
        End Using
    End Function
    ''' <summary>
    ''' Uses the same filter rules as GetDataRowLike but returns every matching row in a table
    ''' instead of only the first. Partial text matches come from wildcards the caller puts in the
    ''' value, such as '%smith%'. No match gives an empty table, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtSales
        Using ptTrace As New TraceObject
            Dim dtSales As clsDtSales
            Try
                Dim strCommand As String, param As SqlParameter
                Dim lstWhere As New List(Of String)
                'Build the SQL query to retrieve the matching the specified parameters
                strCommand = "SELECT " & _
                                        "[fldSaleID], " & _
                                        "[fldSaleDateTime], " & _
                                        "[fldOperatorCode], " & _
                                        "[fldCustomerID], " & _
                                        "[fldSaleMoneyReceived], " & _
                                        "[fldDiscountResonID], " & _
                                        "[fldDiscountTypeID], " & _
                                        "[fldSaleDiscount], " & _
                                        "[fldSaleInvoiceNumber], " & _
                                        "[fldSaleMarkDown], " & _
                                        "[fldSaleComputerName], " & _
                                        "[fldSalesShiftID], " & _
                                        "[fldSaleGrandTotalEx], " & _
                                        "[fldSaleHoldComment], " & _
                                        "[fldSaledHold], " & _
                                        "[fldSalePostcode], " & _
                                        "[fldSaleComplete], " & _
                                        "[fldSaleInTender], " & _
                                        "[fldSaleTaxTotal], " & _
                                        "[fldSaleExported], " & _
                                        "[SaleNotes], " & _
                                        "[SaleInTenderTimestampUtc], " & _
                                        "[TableID], " & _
                                        "[LoyaltyCardID], " & _
                                        "[LastExportError], " & _
                                        "[SmsOrderID] " & _
                                        "FROM [Sales]"
                'Build the WHERE clause
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    Else
                        ' Because the test is on the value's type, a number held in a String, such
                        ' as '42', takes the LIKE branch, while the Integer 42 takes '='.
                        If TypeOf param.Value Is String Then
                            lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                        Else
                            lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                        End If
                    End If
                Next
                ' An empty parameter list leaves the query unfiltered, so the whole table is read.
                If lstWhere.Count > 0 Then
                    strCommand &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                'Execute the query
                Using command As New SqlCommand(strCommand, scConnection, stTransaction)
                    command.CommandTimeout = 60
                    command.Parameters.AddRange(aspParams)
                    Using adapter As New SqlDataAdapter(command)
                        dtSales = New clsDtSales
                        'Load records into data table
                        adapter.Fill(dtSales)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            Return dtSales
        End Using
    End Function
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtSales
        Using ptTrace As New TraceObject
            Dim dtSales As clsDtSales
            Try
                Dim strCommand As String, param As SqlParameter
                Dim lstWhere As New List(Of String)
                'Build the SQL query to retrieve the matching the specified parameters
                strCommand = "SELECT " & _
                                        "[fldSaleID], " & _
                                        "[fldSaleDateTime], " & _
                                        "[fldOperatorCode], " & _
                                        "[fldCustomerID], " & _
                                        "[fldSaleMoneyReceived], " & _
                                        "[fldDiscountResonID], " & _
                                        "[fldDiscountTypeID], " & _
                                        "[fldSaleDiscount], " & _
                                        "[fldSaleInvoiceNumber], " & _
                                        "[fldSaleMarkDown], " & _
                                        "[fldSaleComputerName], " & _
                                        "[fldSalesShiftID], " & _
                                        "[fldSaleGrandTotalEx], " & _
                                        "[fldSaleHoldComment], " & _
                                        "[fldSaledHold], " & _
                                        "[fldSalePostcode], " & _
                                        "[fldSaleComplete], " & _
                                        "[fldSaleInTender], " & _
                                        "[fldSaleTaxTotal], " & _
                                        "[fldSaleExported], " & _
                                        "[SaleNotes], " & _
                                        "[SaleInTenderTimestampUtc], " & _
                                        "[TableID], " & _
                                        "[LoyaltyCardID], " & _
                                        "[LastExportError], " & _
                                        "[SmsOrderID] " & _
                                        "FROM [Sales]"
                'Build the WHERE clause
                For Each param In aspParams
                    If Not param.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    Else
                        ' Same operator rule as GetDataTableLike: the String type of the value,
                        ' not the column, decides between LIKE and '='.
                        If TypeOf param.Value Is String Then
                            lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                        Else
                            lstWhere.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                        End If
                    End If
                Next
                ' The WHERE clause is joined before ORDER BY is appended, to keep the clause order
                ' SQL Server requires.
                If lstWhere.Count > 0 Then
                    strCommand &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If
                'Add the order by
                strCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                'Execute the query
                Using command As New SqlCommand(strCommand, scConnection, stTransaction)
                    command.CommandTimeout = 60
                    ' The same parameter objects named in the WHERE text supply its values. An
                    ' empty strOrderBy leaves only the filter to decide which rows come back, not
                    ' their order.
                    command.Parameters.AddRange(aspParams)
                    Using adapter As New SqlDataAdapter(command)
                        dtSales = New clsDtSales
                        'Load records into data table
                        adapter.Fill(dtSales)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            Return dtSales
        End Using
    End Function
#End Region

#Region "Table Retrieval with Parent"
    ''' <summary>
    ''' Returns the sales whose fldSaleID equals the given value, as a table rather than a single
    ''' row. For a missing ID the table is empty instead of Nothing, which is how it differs from
    ''' GetDataRow. An Integer argument widens to Long and selects this overload, while SqlParameter
    ''' arguments select the ParamArray one.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSaleID As Long) As clsDtSales
        Using ptTrace As New TraceObject
            Dim dtSales As clsDtSales
            Try
                'Build the SQL query to retrieve the records matching the sale ID
                Dim strCommand As String = "SELECT " & _
                                                "[fldSaleID], " & _
                                                "[fldSaleDateTime], " & _
                                                "[fldOperatorCode], " & _
                                                "[fldCustomerID], " & _
                                                "[fldSaleMoneyReceived], " & _
                                                "[fldDiscountResonID], " & _
                                                "[fldDiscountTypeID], " & _
                                                "[fldSaleDiscount], " & _
                                                "[fldSaleInvoiceNumber], " & _
                                                "[fldSaleMarkDown], " & _
                                                "[fldSaleComputerName], " & _
                                                "[fldSalesShiftID], " & _
                                                "[fldSaleGrandTotalEx], " & _
                                                "[fldSaleHoldComment], " & _
                                                "[fldSaledHold], " & _
                                                "[fldSalePostcode], " & _
                                                "[fldSaleComplete], " & _
                                                "[fldSaleInTender], " & _
                                                "[fldSaleTaxTotal], " & _
                                                "[fldSaleExported], " & _
                                                "[SaleNotes], " & _
                                                "[SaleInTenderTimestampUtc], " & _
                                                "[TableID], " & _
                                                "[LoyaltyCardID], " & _
                                                "[LastExportError], " & _
                                                "[SmsOrderID] " & _
                                                "FROM [Sales] WHERE [fldSaleID] = @fldSaleID"
                'Execute the query
                Using command As New SqlCommand(strCommand, scConnection, stTransaction)
                    command.CommandTimeout = 60
                    ' The ID travels as a bigint parameter, as in GetDataRow, so only its value
                    ' changes between calls.
                    command.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    Using adapter As New SqlDataAdapter(command)
                        dtSales = New clsDtSales
                        'Load records into data table
                        adapter.Fill(dtSales)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            Return dtSales
        End Using
    End Function
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSaleID As Long) As clsDtSales
        Using ptTrace As New TraceObject
            Dim dtSales As clsDtSales
            Try
                'Build the SQL query to retrieve the records matching the sale ID
                Dim strCommand As String = "SELECT " & _
                                                "[fldSaleID], " & _
                                                "[fldSaleDateTime], " & _
                                                "[fldOperatorCode], " & _
                                                "[fldCustomerID], " & _
                                                "[fldSaleMoneyReceived], " & _
                                                "[fldDiscountResonID], " & _
                                                "[fldDiscountTypeID], " & _
                                                "[fldSaleDiscount], " & _
                                                "[fldSaleInvoiceNumber], " & _
                                                "[fldSaleMarkDown], " & _
                                                "[fldSaleComputerName], " & _
                                                "[fldSalesShiftID], " & _
                                                "[fldSaleGrandTotalEx], " & _
                                                "[fldSaleHoldComment], " & _
                                                "[fldSaledHold], " & _
                                                "[fldSalePostcode], " & _
                                                "[fldSaleComplete], " & _
                                                "[fldSaleInTender], " & _
                                                "[fldSaleTaxTotal], " & _
                                                "[fldSaleExported], " & _
                                                "[SaleNotes], " & _
                                                "[SaleInTenderTimestampUtc], " & _
                                                "[TableID], " & _
                                                "[LoyaltyCardID], " & _
                                                "[LastExportError], " & _
                                                "[SmsOrderID] " & _
                                                "FROM [Sales] WHERE [fldSaleID] = @fldSaleID " & _
                                                "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                'Execute the query
                Using command As New SqlCommand(strCommand, scConnection, stTransaction)
                    ' The one-minute limit covers the filter and the sort together.
                    command.CommandTimeout = 60
                    command.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    Using adapter As New SqlDataAdapter(command)
                        dtSales = New clsDtSales
                        'Load records into data table
                        adapter.Fill(dtSales)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataTable: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            Return dtSales
        End Using
    End Function
#End Region

#Region "Dataset Retrieval"
    ''' <summary>
    ''' Reads the whole Sales table, as GetDataTable does, but returns it inside a new clsDsSales
    ''' instead of a bare table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsSales
        Using ptTrace As New TraceObject
            Dim dsSales As clsDsSales
            Try
                'Build the SQL query to retrieve all the records from the table
                Dim strCommand As String = "SELECT " & _
                                                "[fldSaleID], " & _
                                                "[fldSaleDateTime], " & _
                                                "[fldOperatorCode], " & _
                                                "[fldCustomerID], " & _
                                                "[fldSaleMoneyReceived], " & _
                                                "[fldDiscountResonID], " & _
                                                "[fldDiscountTypeID], " & _
                                                "[fldSaleDiscount], " & _
                                                "[fldSaleInvoiceNumber], " & _
                                                "[fldSaleMarkDown], " & _
                                                "[fldSaleComputerName], " & _
                                                "[fldSalesShiftID], " & _
                                                "[fldSaleGrandTotalEx], " & _
                                                "[fldSaleHoldComment], " & _
                                                "[fldSaledHold], " & _
                                                "[fldSalePostcode], " & _
                                                "[fldSaleComplete], " & _
                                                "[fldSaleInTender], " & _
                                                "[fldSaleTaxTotal], " & _
                                                "[fldSaleExported], " & _
                                                "[SaleNotes], " & _
                                                "[SaleInTenderTimestampUtc], " & _
                                                "[TableID], " & _
                                                "[LoyaltyCardID], " & _
                                                "[LastExportError], " & _
                                                "[SmsOrderID] " & _
                                                "FROM [Sales]"
                'Execute the query
                Using command As New SqlCommand(strCommand, scConnection, stTransaction)
                    command.CommandTimeout = 60
                    Using adapter As New SqlDataAdapter(command)
                        ' Fill is given the source table name 'Sales'. Under the adapter's default
                        ' mappings, rows go into the dataset table named 'Sales', and Fill creates
                        ' that table if the dataset has none by that name.
                        dsSales = New clsDsSales
                        'Load records into data set
                        adapter.Fill(dsSales, "Sales")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                ' The message here names GetDataSet, and the inner exception still carries the
                ' original error.
                Throw New ApplicationException("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            Return dsSales
        End Using
    End Function
    ''' <summary>
    ''' Same as GetDataSet but with the caller's ORDER BY, or '(SELECT NULL)' when strOrderBy is
    ''' empty. Fill adds rows to the 'Sales' table of the dataset in the order the server returns
    ''' them.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsSales
        Using ptTrace As New TraceObject
            Dim dsSales As clsDsSales
            Try
                'Build the SQL query to retrieve all the records from the table
                Dim strCommand As String = "SELECT " & _
                                                "[fldSaleID], " & _
                                                "[fldSaleDateTime], " & _
                                                "[fldOperatorCode], " & _
                                                "[fldCustomerID], " & _
                                                "[fldSaleMoneyReceived], " & _
                                                "[fldDiscountResonID], " & _
                                                "[fldDiscountTypeID], " & _
                                                "[fldSaleDiscount], " & _
                                                "[fldSaleInvoiceNumber], " & _
                                                "[fldSaleMarkDown], " & _
                                                "[fldSaleComputerName], " & _
                                                "[fldSalesShiftID], " & _
                                                "[fldSaleGrandTotalEx], " & _
                                                "[fldSaleHoldComment], " & _
                                                "[fldSaledHold], " & _
                                                "[fldSalePostcode], " & _
                                                "[fldSaleComplete], " & _
                                                "[fldSaleInTender], " & _
                                                "[fldSaleTaxTotal], " & _
                                                "[fldSaleExported], " & _
                                                "[SaleNotes], " & _
                                                "[SaleInTenderTimestampUtc], " & _
                                                "[TableID], " & _
                                                "[LoyaltyCardID], " & _
                                                "[LastExportError], " & _
                                                "[SmsOrderID] " & _
                                                "FROM [Sales] " & _
                                                "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                'Execute the query
                Using command As New SqlCommand(strCommand, scConnection, stTransaction)
                    command.CommandTimeout = 60
                    Using adapter As New SqlDataAdapter(command)
                        dsSales = New clsDsSales
                        'Load records into data set
                        adapter.Fill(dsSales, "Sales")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ptTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptTrace.Exception(ex)
                Throw New ApplicationException("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try
            ' Ownership of the dataset passes to the caller, and nothing here keeps a reference to
            ' it.
            Return dsSales
        End Using
    End Function
#End Region

#End Region

End Class
