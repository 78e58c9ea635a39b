' Reads rows of the Sales table into a typed clsDsSales data set, or a single clsDrSales row, with
' each function building one SELECT over the same twenty-six columns and differing only in the
' WHERE and ORDER BY text it appends. The parameter-driven functions turn each SqlParameter's name
' into a column test, so a parameter named @fldCustomerID both names the column and supplies its
' value. Every function except GetDataRow opens and disposes its own connection from
' g_strConnectionString and returns a disconnected data set; GetDataRow runs on a connection the
' caller supplies. Each function passes failures to its TraceObject and rethrows them: thread
' aborts unchanged, and everything else wrapped in an ApplicationException whose message names the
' function and the Sales table.
Option Explicit On
Option Strict On

Imports GalneVan.modGlobals
Imports GalneVan.modPerformance

Partial Public NotInheritable Class clsDbSales

#Region "GetDataSet and GetRecord Functions"

    ''' <summary>
    ''' Creates and returns a projection of Sales.
    ''' </summary>
    ''' <param name="strOrderBy">The order by clause</param>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsSales

        ' The trace object spans the whole call and is disposed on every exit, normal or
        ' exceptional. Both catch blocks hand it the failure before rethrowing, and the same
        ' pattern repeats in every function below.
        Using tc As New TraceObject

            Try

                ' With a null or empty strOrderBy the statement ends in ORDER BY (SELECT NULL), a
                ' constant that SQL Server accepts but that imposes no order. Any other text is
                ' appended unchanged, so it must be a valid ORDER BY list for Sales, for example
                ' "[fldSaleDateTime] DESC".
                Dim strSelect As String = _
                "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " & _
                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], " & _
                "[fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], " & _
                "[fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " & _
                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], " & _
                "[LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The connection is opened per call, so the caller receives a disconnected data
                ' set and holds no connection afterwards.
                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection _
                (g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSelect, scConnection)
                        ' The value is in seconds and is double the SqlCommand default of thirty.
                        ' A query that runs longer raises a timeout exception, which the general
                        ' catch wraps.
                        scCommand.CommandTimeout = 60

                        Using sdaAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter _
                        (scCommand)

                            ' A fresh typed data set is created on each call. Fill with the name
                            ' "Sales" loads the result into the table of that name, so a query
                            ' with no matches yields a table with zero rows rather than Nothing.
                            GetDataSetSort = New clsDsSales
                            sdaAdapter.Fill(GetDataSetSort, "Sales")
                        End Using
                    End Using

                    ' If Fill throws, this line is skipped, but the enclosing Using still closes
                    ' and disposes the connection.
                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException

                ' This clause must stay above the general one, because catch clauses are tried in
                ' order and the general clause would otherwise wrap the abort in an
                ' ApplicationException.
                tc.Exception(ex1)
                ' A bare Throw keeps the original stack trace. The runtime re-raises a thread
                ' abort at the end of a catch block in any case.
                Throw

            Catch ex As Exception

                tc.Exception(ex)

                ' The original exception is kept as InnerException and its message is appended
                ' after the prefix, so a timeout, for example, shows its own text after the
                ' table-named prefix.
                Throw New ApplicationException _
                ("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Creates and returns a new DataSet.
    ''' </summary>
    ''' <param name="aspParams">Variable number of SqlClient.SqlParameter objects to be used as filters.</param>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsSales

        Using tc As New TraceObject

            Try
                ' Filters collects one condition per parameter, and they are joined with AND, so a
                ' row must satisfy all of them.
                Dim Filters As New Generic.List(Of String)

                Dim strSelect As String = _
                "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " & _
                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], " & _
                "[fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], " & _
                "[fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " & _
                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], " & _
                "[LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

                ' A call with no arguments passes an empty array, so the loop does nothing, no
                ' WHERE is added and every row of Sales is returned.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' Names without '@' are rejected before any SQL is built, because each name
                    ' serves both as the column name and as the placeholder.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException _
                        ("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The column name is the parameter name with its '@' trimmed. So
                    ' @fldCustomerID with value 12 and @fldSaleComplete with value True give
                    ' [fldCustomerID] = @fldCustomerID and [fldSaleComplete] = @fldSaleComplete. A
                    ' name that matches no Sales column fails on execution as an invalid column
                    ' and reaches the general catch.
                    Filters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' For the two filters above, this appends " WHERE [fldCustomerID] = @fldCustomerID
                ' AND [fldSaleComplete] = @fldSaleComplete".
                If Filters.Count > 0 Then strSelect &= " WHERE " & Join(Filters.ToArray, " AND ")

                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection _
                    (g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The same parameter objects that named the columns now supply the values.
                        ' AddRange rejects a parameter already held by another
                        ' SqlParameterCollection, so each call needs parameter objects that are
                        ' not attached to an earlier command.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                            GetDataSet = New clsDsSales
                            sdaAdapter.Fill(GetDataSet, "Sales")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException

                tc.Exception(ex1)
                Throw

            Catch ex As Exception

                tc.Exception(ex)

                Throw New ApplicationException _
                ("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Creates and returns a new DataSet.
    ''' </summary>
    ''' <param name="strOrderBy">Order by clause</param>
    ''' <param name="aspParams">Variable number of SqlClient.SqlParameter objects to be used as filters.</param>
    Friend Shared Function GetDataSetSort( _
        ByVal strOrderBy As String, _
        ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsSales

        Using tc As New TraceObject

            Try
                Dim Filters As New Generic.List(Of String)

                Dim strSelect As String = _
                "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " & _
                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], " & _
                "[fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], " & _
                "[fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " & _
                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], " & _
                "[LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

                ' Filters are built exactly as in the unsorted GetDataSet overload; only the ORDER
                ' BY suffix differs.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException _
                        ("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Filters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If Filters.Count > 0 Then strSelect &= " WHERE " & Join(Filters.ToArray, " AND ")
                ' The sort text is appended after the WHERE clause exactly as given, such as
                ' "[fldSaleDateTime] DESC, [fldSaleID]".
                strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection _
                    (g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Placeholders are bound by name, so the order of the parameter array only
                        ' changes the order of the AND terms, not which rows match or how they are
                        ' sorted.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                            GetDataSetSort = New clsDsSales
                            sdaAdapter.Fill(GetDataSetSort, "Sales")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException

                tc.Exception(ex1)
                Throw

            Catch ex As Exception

                tc.Exception(ex)

                Throw New ApplicationException _
                ("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Creates and returns a new DataSet.
    ''' </summary>
    ''' <param name="aspParams">Variable number of SqlClient.SqlParameter objects to be used as filters.</param>
    ''' <remarks>Note: The SqlParameter variables MUST start with '@', use trailing '%' if required.</remarks>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsSales

        Using tc As New TraceObject

            Try
                Dim Filters As New Generic.List(Of String)

                Dim strSelect As String = _
                "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " & _
                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], " & _
                "[fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], " & _
                "[fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " & _
                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], " & _
                "[LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

                ' Validation and column naming follow the same rule as GetDataSet, but the
                ' comparison operator is chosen per parameter from the runtime type of its Value.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException _
                        ("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Only a String value selects LIKE. So @fldSalePostcode = "AB1%" gives
                    ' [fldSalePostcode] LIKE @fldSalePostcode and matches every postcode starting
                    ' with AB1, while @fldCustomerID = 12 gives [fldCustomerID] = @fldCustomerID.
                    ' Because '%', '_' and '[' in a string are read as pattern characters, a
                    ' caller wanting them literally must escape them.
                    If TypeOf spParam.Value Is String Then
                        Filters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Numbers, dates, booleans and DBNull all take '='. A DBNull value
                        ' compared this way matches no rows under SQL Server's default ANSI_NULLS
                        ' setting.
                        Filters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If Filters.Count > 0 Then strSelect &= " WHERE " & Join(Filters.ToArray, " AND ")

                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection _
                    (g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Values, including LIKE patterns, reach the server as parameter data;
                        ' only the parameter names are spliced into the SQL text.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                            GetDataSetLike = New clsDsSales
                            sdaAdapter.Fill(GetDataSetLike, "Sales")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException

                tc.Exception(ex1)
                Throw

            Catch ex As Exception
                tc.Exception(ex)

                Throw New ApplicationException _
                ("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Creates and returns a new DataSet.
    ''' </summary>
    ''' <param name="strOrderBy">Order by clause</param>
    ''' <param name="aspParams">Variable number of SqlClient.SqlParameter objects to be used as filters.</param>
    ''' <remarks>Note: The SqlParameter variables MUST start with '@', use trailing '%' if required.</remarks>
    Friend Shared Function GetDataSetLikeSort( _
        ByVal strOrderBy As String, _
        ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsSales

        Using tc As New TraceObject

            Try
                Dim Filters As New Generic.List(Of String)

                Dim strSelect As String = _
                "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " & _
                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], " & _
                "[fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], " & _
                "[fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " & _
                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], " & _
                "[LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

                ' Filters are built exactly as GetDataSetLike builds them, and the sort is then
                ' appended as GetDataSetSort appends it.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException _
                        ("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        Filters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        Filters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If Filters.Count > 0 Then strSelect &= " WHERE " & Join(Filters.ToArray, " AND ")
                ' An empty or null strOrderBy leaves the rows in no guaranteed order, as in the
                ' other sorted functions.
                strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection _
                    (g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                            GetDataSetLikeSort = New clsDsSales
                            sdaAdapter.Fill(GetDataSetLikeSort, "Sales")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException

                tc.Exception(ex1)
                Throw

            Catch ex As Exception
                tc.Exception(ex)

                Throw New ApplicationException _
                ("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Creates and returns a new DataSet.
    ''' </summary>
    ''' <param name="lngfldSaleID">fldSaleID value used to select the record.</param>
    Friend Shared Function GetDataSet( _
        ByVal lngfldSaleID As Long) As clsDsSales

        Using tc As New TraceObject

            Try
                ' This is a single equality test on fldSaleID. The Sales table comes back with
                ' zero rows when no sale has that ID, so callers must check its row count before
                ' reading a row.
                Dim strSelect As String = _
                "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " & _
                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], " & _
                "[fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], " & _
                "[fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " & _
                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], " & _
                "[LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales] WHERE [fldSaleID] = @fldSaleID"

                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection _
                (g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Long, which gives a BigInt
                        ' parameter.
                        scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                        Using sdaAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter _
                        (scCommand)

                            GetDataSet = New clsDsSales
                            sdaAdapter.Fill(GetDataSet, "Sales")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException

                tc.Exception(ex1)
                Throw

            Catch ex As Exception

                tc.Exception(ex)

                Throw New ApplicationException _
                ("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Creates and returns a new DataSet.
    ''' </summary>
    ''' <param name="strOrderBy">Order by clause.</param>
    ''' <param name="lngfldSaleID">fldSaleID value used to select the record.</param>
    Friend Shared Function GetDataSetSort( _
        ByVal strOrderBy As String, _
        ByVal lngfldSaleID As Long) As clsDsSales

        Using tc As New TraceObject

            Try
                ' The ORDER BY only affects the result if several rows share one fldSaleID. With
                ' null or empty text it falls back to (SELECT NULL), like the other sorted
                ' functions.
                Dim strSelect As String = _
                "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " & _
                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], " & _
                "[fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], " & _
                "[fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " & _
                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], " & _
                "[LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales] WHERE [fldSaleID] = @fldSaleID ORDER BY " & _
                If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection _
                (g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Binding is identical to GetDataSet(Long), and the same statement is run
                        ' apart from its ORDER BY suffix.
                        scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                        Using sdaAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter _
                        (scCommand)

                            GetDataSetSort = New clsDsSales
                            sdaAdapter.Fill(GetDataSetSort, "Sales")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException

                tc.Exception(ex1)
                Throw

            Catch ex As Exception

                tc.Exception(ex)

                Throw New ApplicationException _
                ("clsDbSales.GetDataSet: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieves from table Sales the record specified by lngfldSaleID and returns it in a clsDsSales object.
    ''' </summary>
    ''' <param name="lngfldSaleID">fldSaleID value used to select the record.</param>
    Friend Shared Function GetRecord( _
        ByVal lngfldSaleID As Long) As clsDsSales

        Using tc As New TraceObject

            Try
                ' This runs the same statement and binding as GetDataSet(Long); the two differ
                ' only in the function name given in the wrapped error message.
                Dim strSelect As String = _
                "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " & _
                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], " & _
                "[fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], " & _
                "[fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " & _
                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], " & _
                "[LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales] WHERE [fldSaleID] = @fldSaleID"

                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection _
                (g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

                        Using sdaAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter _
                        (scCommand)

                            GetRecord = New clsDsSales
                            ' The result is a whole data set, not a row. The record, if one was
                            ' found, is the first row of its Sales table.
                            sdaAdapter.Fill(GetRecord, "Sales")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException

                tc.Exception(ex1)
                Throw

            Catch ex As Exception

                tc.Exception(ex)

                Throw New ApplicationException _
                ("clsDbSales.GetRecord: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    '**************************************************
    '*  This routine was added to the template as an  *
    '* experiment. It is not to be used as there are  *
    '* significant problems with using a variable     *
    '* number of Sql Parameters - It is left here     *
    '* for witness.                                   *
    Friend Shared Function GetRecord( _
        ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsSales

        Using tc As New TraceObject

            Try
                Dim Filters As New Generic.List(Of String)

                Dim strSelect As String = _
                "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " & _
                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], " & _
                "[fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], " & _
                "[fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " & _
                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], " & _
                "[LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

                ' With no parameters no WHERE is built, so despite the name this returns every row
                ' of Sales rather than one record.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException _
                        ("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' It builds the same equality filters as the parameterised GetDataSet, so
                    ' several matching rows can all come back.
                    Filters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If Filters.Count > 0 Then strSelect &= " WHERE " & Join(Filters.ToArray, " AND ")

                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection _
                (g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                            GetRecord = New clsDsSales
                            sdaAdapter.Fill(GetRecord, "Sales")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException

                tc.Exception(ex1)
                Throw

            Catch ex As Exception

                tc.Exception(ex)

                Throw New ApplicationException _
                ("clsDbSales.GetRecord: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    '**************************************************
    '*  This routine was added to the template as an  *
    '* experiment. It is not to be used as there are  *
    '* significant problems with using a variable     *
    '* number of Sql Parameters - It is left here     *
    '* for witness.                                   *
    Friend Shared Function GetRecordLike( _
        ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsSales

        Using tc As New TraceObject

            Try
                Dim Filters As New Generic.List(Of String)

                Dim strSelect As String = _
                "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " & _
                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], " & _
                "[fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], " & _
                "[fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " & _
                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], " & _
                "[LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

                ' LIKE or '=' is chosen per parameter exactly as GetDataSetLike chooses it, so a
                ' string value without wildcards is still matched with LIKE.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException _
                        ("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        Filters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        Filters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If Filters.Count > 0 Then strSelect &= " WHERE " & Join(Filters.ToArray, " AND ")

                Using scConnection As SqlClient.SqlConnection = New SqlClient.SqlConnection _
                (g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                            GetRecordLike = New clsDsSales
                            sdaAdapter.Fill(GetRecordLike, "Sales")
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch ex1 As Threading.ThreadAbortException

                tc.Exception(ex1)
                Throw

            Catch ex As Exception

                tc.Exception(ex)

                Throw New ApplicationException _
                ("clsDbSales.GetRecord: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Loads the Sales table over a connection the caller owns and returns the first row of the
    ''' result as a typed row, or Nothing when the table is empty.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection) As clsDrSales

        Using tc As New TraceObject

            ' The result is set before the Try, so an empty table leaves it as Nothing rather than
            ' a row.
            GetDataRow = Nothing
            Try
                Dim strSelect As String = _
                "SELECT [fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], " & _
                "[fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], " & _
                "[fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], " & _
                "[fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], " & _
                "[fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], " & _
                "[fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], " & _
                "[LoyaltyCardID], [LastExportError], [SmsOrderID] FROM [Sales]"

                ' The command runs on the supplied connection and this function neither closes nor
                ' disposes it. SqlDataAdapter.Fill opens a closed connection for the fill and
                ' closes it again, but leaves an already open one open, so the caller keeps
                ' ownership either way.
                Using scCommand As New SqlClient.SqlCommand(strSelect, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)

                        Using dtTable As New clsDtSales
                            ' Every row of Sales is loaded. With no ORDER BY, which row ends up
                            ' first depends on the order in which the server returns them.
                            sdaAdapter.Fill(dtTable)

                            If dtTable.Rows.Count > 0 Then
                                ' The cast relies on the typed table producing clsDrSales rows;
                                ' any other row type raises InvalidCastException, which the
                                ' general catch wraps.
                                GetDataRow = CType(dtTable.Rows(0), clsDbSales.clsDrSales)
                            End If

                        End Using
                    End Using

                End Using

            Catch ex1 As Threading.ThreadAbortException

                tc.Exception(ex1)
                Throw

            Catch ex As Exception

                tc.Exception(ex)

                ' Failures of the caller's connection, such as one that is Nothing or broken, also
                ' arrive here and are wrapped with the GetDataRow prefix.
                Throw New ApplicationException _
                ("clsDbSales.GetDataRow: Error retrieving data from table ""Sales"": " & ex.Message, ex)
            End Try

        End Using

    End Function

#End Region

End Class
